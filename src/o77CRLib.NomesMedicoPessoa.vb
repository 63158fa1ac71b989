' Looks up single descriptive values (names, document numbers, types, counts, observations and a
' presence flag) by key through the shared connection HSIS.BDConexao. Each method builds its own
' SQL by concatenation, runs it, reads only the first row and closes the recordset in a common
' exit block. When there is no row or an error occurs, each method returns a fallback, and the
' fallback differs by method: "", "0", 0, -1 or the code that was passed in. CR_fGetNomePessoa
' also writes the class fields mvarNomePessoa and mvarNroMatricula. CR_fGetNomeRub reads
' mvarCodEmpTab for its company filter, and CR_f77GetMatrESocial changes its columns and fallbacks
' according to CR77Lib.I_TpMatrESocial.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Math
Imports CRAtu80

Partial Friend Class o77CRLib

    '========================================================================
    ' Retorna o Nome de um médico (CR_fGetNomeMedico)
    '========================================================================
    Public Function CR_fGetNomeMedico(pEmp As String, pCodMedico As Integer) As String
        ' Any error in building the query, executing it or reading the field jumps to Trata_Erro,
        ' which forces "" and resumes at Trata_Fim so the recordset is still closed. Assigning a
        ' DBNull smdNomeMedico to the String result also raises, so a doctor with a null name
        ' comes back as "".
        On Error GoTo Trata_Erro
        Dim mSQL As String
        Dim rsAUX As ADODB.Recordset
        mSQL = "SELECT * FROM SAU_MEDICO "
        CR_fGetNomeMedico = ""
        ' Single quotes in the company code are doubled so the value stays inside its SQL literal,
        ' while the integer doctor code is appended bare. For example, company A'B with doctor 15
        ' gives WHERE smdCodempresa = 'A''B' AND smdCodMedico = 15.
        mSQL = mSQL & " WHERE smdCodempresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND smdCodMedico = " & pCodMedico
        rsAUX = HSIS.BDConexao.Execute(mSQL)
        ' Only the first matching row is read; with no match, the "" set above stands.
        If Not rsAUX.EOF Then
            CR_fGetNomeMedico = rsAUX.Fields("smdNomeMedico").Value
        End If
Trata_Fim:
        ' If Execute failed, rsAUX was never assigned and is still Nothing, so this check avoids
        ' calling Close on it.
        If rsAUX IsNot Nothing Then rsAUX.Close()
        rsAUX = Nothing
        Exit Function
Trata_Erro:
        CR_fGetNomeMedico = ""
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna o CPF de um médico (CR_fGetCpfMedico)
    '========================================================================
    Public Function CR_fGetCpfMedico(pEmp As String, pCodMedico As Integer) As String
        ' Same query, error path and null behaviour as CR_fGetNomeMedico; only the returned
        ' column, smdCPFNumeroDigito, differs.
        On Error GoTo Trata_Erro
        Dim mSQL As String
        Dim rsAUX As ADODB.Recordset
        mSQL = "SELECT * FROM SAU_MEDICO "
        CR_fGetCpfMedico = ""
        mSQL = mSQL & " WHERE smdCodempresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND smdCodMedico = " & pCodMedico
        rsAUX = HSIS.BDConexao.Execute(mSQL)
        If Not rsAUX.EOF Then
            CR_fGetCpfMedico = rsAUX.Fields("smdCPFNumeroDigito").Value
        End If
Trata_Fim:
        If rsAUX IsNot Nothing Then rsAUX.Close()
        rsAUX = Nothing
        Exit Function
Trata_Erro:
        CR_fGetCpfMedico = ""
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna o Nis de um médico (CR_fGetNisMedico)
    '========================================================================
    Public Function CR_fGetNisMedico(pEmp As String, pCodMedico As Integer) As String
        ' Same query, error path and null behaviour as CR_fGetNomeMedico; only the returned
        ' column, smdNIS, differs.
        On Error GoTo Trata_Erro
        Dim mSQL As String
        Dim rsAUX As ADODB.Recordset
        mSQL = "SELECT * FROM SAU_MEDICO "
        CR_fGetNisMedico = ""
        mSQL = mSQL & " WHERE smdCodempresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND smdCodMedico = " & pCodMedico
        rsAUX = HSIS.BDConexao.Execute(mSQL)
        If Not rsAUX.EOF Then
            CR_fGetNisMedico = rsAUX.Fields("smdNIS").Value
        End If
Trata_Fim:
        If rsAUX IsNot Nothing Then rsAUX.Close()
        rsAUX = Nothing
        Exit Function
Trata_Erro:
        CR_fGetNisMedico = ""
        Resume Trata_Fim
    End Function


    '========================================================================
    ' Retorna o tipo de profissional de um médico (CR_f77GetTpProfisional)
    '========================================================================
    Public Function CR_f77GetTpProfisional(pEmp As String, pCodMedico As Integer) As Short
        On Error GoTo Trata_Erro

        Dim mSQL As String
        Dim rsAUX As ADODB.Recordset
        mSQL = "SELECT * FROM SAU_MEDICO "
        CR_f77GetTpProfisional = 0

        mSQL = mSQL & " WHERE smdCodempresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND smdCodMedico = " & pCodMedico

        rsAUX = HSIS.BDConexao.Execute(mSQL)

        ' AndAlso makes the field read only when a row exists, and the DBNull test leaves the 0
        ' default in place instead of letting a null reach the Short conversion.
        If Not rsAUX.EOF AndAlso Not IsDBNull(rsAUX.Fields("smdTpProfis").Value) Then
            ' Prefixing "0" builds a string that Option Strict Off converts back to Short. For
            ' example, 3 becomes "03" and then 3.
            CR_f77GetTpProfisional = 0 & rsAUX.Fields("smdTpProfis").Value
        End If

Trata_Fim:
        If rsAUX IsNot Nothing Then rsAUX.Close()
        rsAUX = Nothing
        Exit Function

Trata_Erro:
        CR_f77GetTpProfisional = 0
        Resume Trata_Fim

    End Function

    '========================================================================
    ' Retorna o Nome de uma Pessoa (CR_fGetNomePessoa)
    '========================================================================
    Public Function CR_fGetNomePessoa(pCodPessoa As Long) As String

        Dim SQL As String
        Dim rsAUX As ADODB.Recordset

        SQL = ""

        ' This lookup also records its result in the class fields mvarNomePessoa and
        ' mvarNroMatricula. They are reset to "" and -1 first, so a person with no row never
        ' leaves the previous person's values behind.
        On Error GoTo Trata_Erro
        mvarNomePessoa = ""
        mvarNroMatricula = -1

        ' The numeric person code is appended unquoted.
        SQL = "SELECT pesNomeExtenso,pesMatrExterna FROM PESSOA_PESS "
        SQL = SQL & " WHERE pesCodPessoa = " & pCodPessoa
        rsAUX = HSIS.BDConexao.Execute(SQL)
        If Not rsAUX.EOF Then
            ' Concatenating with "" turns a DBNull name into "" instead of raising.
            mvarNomePessoa = "" & rsAUX.Fields("pesNomeExtenso").Value
            ' Prefixing "0" makes a null external registration read as "0". A stored 457 becomes
            ' "0457" before implicit conversion to the field's type.
            mvarNroMatricula = 0 & rsAUX.Fields("pesMatrExterna").Value
        End If
        CR_fGetNomePessoa = mvarNomePessoa

Trata_Fim:

        If rsAUX IsNot Nothing Then rsAUX.Close()
        rsAUX = Nothing
        Exit Function

Trata_Erro:
        ' Unlike the silent lookups, errors here are reported to CR77Lib.oErr.CR_TrataErros with
        ' the error number and text before "" is returned. The class fields keep whatever was
        ' assigned before the failure.
        CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Get Nome de Pessoa")
        CR_fGetNomePessoa = ""
        Resume Trata_Fim

    End Function

    '========================================================================
    ' Retorna o Nome de um Usuário (CR_fGetNomeUsuario)
    '========================================================================
    Public Function CR_fGetNomeUsuario(pCodUsuario As String) As String
        On Error GoTo Trata_Erro
        Dim vSql As String
        Dim AdoAux As ADODB.Recordset
        vSql = "SELECT Nome FROM SIS_USUARIO "
        CR_fGetNomeUsuario = ""
        ' The user code is a text key, so its quotes are doubled; a missing user returns "", and a
        ' null Nome raises and is turned into "" by the handler.
        vSql = vSql & " WHERE Codigo = '" & Replace(pCodUsuario, "'", "''") & "'"
        AdoAux = HSIS.BDConexao.Execute(vSql)
        If Not AdoAux.EOF Then CR_fGetNomeUsuario = AdoAux.Fields("Nome").Value
Trata_Fim:
        If AdoAux IsNot Nothing Then AdoAux.Close()
        AdoAux = Nothing
        Exit Function
Trata_Erro:
        CR_fGetNomeUsuario = ""
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna se um candidato teve presença em reunião na CIPA. 
    '========================================================================
    Public Function CR_fGetPresencaPessoa(pCodPessoa As Int64, ByVal pDataReuniao As String) As String
        Dim SQL As String
        Dim rsAuxiliar As ADODB.Recordset

        SQL = ""

        On Error GoTo Trata_Erro
        SQL = "SELECT crcPresenca FROM SAU_CIPA_REUNIAO_CONVOC "
        SQL &= " WHERE crcCodPessoa = " & pCodPessoa
        ' The formatted date is appended without quotes, so whatever CR_FormatData returns for
        ' HSIS.BDClasse must already be a complete SQL date expression.
        SQL &= " AND crcDataReuniao = " & CR77Lib.oLib.CR_FormatData(pDataReuniao, HSIS.BDClasse)
        rsAuxiliar = HSIS.BDConexao.Execute(SQL)
        ' With no matching convocation row, neither branch runs and the result is never assigned,
        ' so the caller receives Nothing rather than "".
        If Not rsAuxiliar.EOF Then
            ' Only a stored value of 1 maps to "Sim"; any other value, such as 0, gives "Não".
            If rsAuxiliar.Fields("crcPresenca").Value = 1 Then
                CR_fGetPresencaPessoa = "Sim"
            Else
                CR_fGetPresencaPessoa = "Não"
            End If
        End If
Trata_Fim:
        If rsAuxiliar IsNot Nothing Then rsAuxiliar.Close()
        rsAuxiliar = Nothing
        Exit Function
Trata_Erro:
        CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Get Nome de Pessoa")
        CR_fGetPresencaPessoa = ""
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna Nome do Plano de Contas
    '========================================================================
    Public Function CR_fGetNomePlContas(pEmp As String, pCodPlContas As String) As String
        Dim mSQL As String
        Dim rsAUX As ADODB.Recordset
        mSQL = ""
        ' With Resume Next, a failing statement is skipped and execution carries on with the next
        ' one, rather than jumping to a handler.
        On Error Resume Next
        mSQL = "SELECT * FROM TIPO_PLANO WHERE "
        mSQL = mSQL & "tplCodEmpresa = '" & Replace(pEmp, "'", "''") & "' and "
        mSQL = mSQL & "tplCodPlanoContas = '" & Replace(pCodPlContas, "'", "''") & "'"
        rsAUX = HSIS.BDConexao.Execute(mSQL)
        ' When no plan matches company and code, the code itself is returned as the name. For
        ' example, an unknown "PC01" returns "PC01".
        If rsAUX.EOF Then
            CR_fGetNomePlContas = pCodPlContas
        Else
            CR_fGetNomePlContas = rsAUX.Fields("tplDenominacao").Value
        End If
        If Not rsAUX Is Nothing Then rsAUX.Close()
        rsAUX = Nothing
        mSQL = ""
    End Function

    '========================================================================
    ' Retorna o Nome de um projeto (CR_fGetNomeProjeto)
    '========================================================================
    Public Function CR_fGetNomeProjeto(pCodProjeto As String) As String
        Dim vSql As String
        Dim AdoAux As ADODB.Recordset
        vSql = ""

        On Error GoTo Trata_Erro
        vSql = "SELECT * FROM PROJETO "
        ' A project is keyed by its code alone, with no company filter; a missing project and an
        ' error both return "".
        vSql = vSql & " WHERE prjCodProjeto = '" & Replace(pCodProjeto, "'", "''") & "'"
        AdoAux = HSIS.BDConexao.Execute(vSql)
        If AdoAux.EOF Then
            CR_fGetNomeProjeto = ""
        Else
            CR_fGetNomeProjeto = AdoAux.Fields("prjDenominacao").Value
        End If
Trata_Fim:
        If AdoAux IsNot Nothing Then AdoAux.Close()
        AdoAux = Nothing
        Exit Function
Trata_Erro:
        CR_fGetNomeProjeto = ""
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna o Nome de uma Atividade (CR_fGetNomeProjetoAtividade)
    '========================================================================
    Public Function CR_fGetNomeProjetoAtividade(pCodProjeto As String, ByVal pCodAtividade As String) As String
        Dim vSql As String
        Dim AdoAux As ADODB.Recordset
        vSql = ""

        On Error GoTo Trata_Erro
        vSql = "SELECT * FROM PROJETO_ATIVIDADE "
        ' An activity is matched by both project code and activity code, so the same activity code
        ' under another project is not found.
        vSql = vSql & " WHERE CodProjeto = '" & Replace(pCodProjeto, "'", "''") & "'"
        vSql = vSql & " AND CodAtividade = '" & Replace(pCodAtividade, "'", "''") & "'"
        AdoAux = HSIS.BDConexao.Execute(vSql)
        If AdoAux.EOF Then
            CR_fGetNomeProjetoAtividade = ""
        Else
            CR_fGetNomeProjetoAtividade = AdoAux.Fields("Denominacao").Value
        End If
Trata_Fim:
        If AdoAux IsNot Nothing Then AdoAux.Close()
        AdoAux = Nothing
        Exit Function
Trata_Erro:
        CR_fGetNomeProjetoAtividade = ""
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna o Nome de um time (espelho do Projeto_time)  CR_fGetNomeProjetoTime
    '========================================================================
    Public Function CR_fGetNomeProjetoTime(pCodTime As String) As String
        Dim vSql As String
        Dim AdoAux As ADODB.Recordset
        vSql = ""

        On Error GoTo Trata_Erro
        vSql = "SELECT * FROM PROJETO_TIME "
        ' A team is keyed only by its code; a null Denominacao raises on assignment and the
        ' handler returns "".
        vSql = vSql & " WHERE CodTime = '" & Replace(pCodTime, "'", "''") & "'"
        AdoAux = HSIS.BDConexao.Execute(vSql)
        If AdoAux.EOF Then
            CR_fGetNomeProjetoTime = ""
        Else
            CR_fGetNomeProjetoTime = AdoAux.Fields("Denominacao").Value
        End If
Trata_Fim:
        If AdoAux IsNot Nothing Then AdoAux.Close()
        AdoAux = Nothing
        Exit Function
Trata_Erro:
        CR_fGetNomeProjetoTime = ""
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna o Nome de uma Rubrica
    '========================================================================
    Public Function CR_fGetNomeRub(pRubCod As Int64) As String

        Dim SQL As String
        Dim rsAUX As ADODB.Recordset

        SQL = ""
        On Error GoTo Trata_Erro

        ' DEFINICAO DO SQL
        CR_fGetNomeRub = ""

        SQL = "SELECT rubDenominacao "
        SQL &= " FROM RUBRICA "
        ' The company comes from the class field mvarCodEmpTab, not from a parameter, so that
        ' field must hold the intended company before this call.
        SQL &= " WHERE rubCodEmpresa ='" & Replace(mvarCodEmpTab, "'", "''") & "'"
        ' The numeric rubric code is appended unquoted.
        SQL &= " AND rubCodigoRubrica = " & pRubCod

        rsAUX = HSIS.BDConexao.Execute(SQL)

        If Not rsAUX.EOF Then
            CR_fGetNomeRub = rsAUX.Fields("rubDenominacao").Value
        End If

Trata_Fim:

        If rsAUX IsNot Nothing Then rsAUX.Close()
        rsAUX = Nothing
        Exit Function

Trata_Erro:
        CR_fGetNomeRub = ""
        Resume Trata_Fim

    End Function

    '========================================================================
    ' Retorna o Nome de um Sindicato
    '========================================================================
    Public Function CR_fGetNomeSind(pCodSind As String) As String
        Dim mSQL As String
        Dim rsaux As ADODB.Recordset
        mSQL = ""
        ' Errors are skipped under Resume Next. If Execute fails, rsaux stays Nothing, and the EOF
        ' and Close calls below raise errors that are also skipped.
        On Error Resume Next
        CR_fGetNomeSind = ""
        mSQL = "SELECT * FROM SINDICATO WHERE "
        mSQL = mSQL & "sinCodSindicato = '" & Replace(pCodSind, "'", "''") & "'"
        rsaux = HSIS.BDConexao.Execute(mSQL)
        If Not rsaux.EOF Then
            CR_fGetNomeSind = rsaux.Fields("sinNomeSindicato").Value
        End If
        rsaux.Close()
        rsaux = Nothing
        mSQL = ""
    End Function

    '========================================================================
    ' Retorna o Nome de um Sindicato
    '========================================================================
    Public Function CR_fGetNomeSindicato(pCodSind As String) As String
        ' Performs the same lookup as CR_fGetNomeSind, but selects only the name column.
        On Error Resume Next
        Dim mSQL As String
        Dim rsAux As ADODB.Recordset
        ' DEFINICAO DO SQL
        mSQL = "SELECT sinNomeSindicato FROM SINDICATO "
        mSQL = mSQL & " WHERE sinCodSindicato = '" & Replace(pCodSind, "'", "''") & "'"
        rsAux = HSIS.BDConexao.Execute(mSQL)
        If rsAux.EOF Then
            CR_fGetNomeSindicato = ""
        Else
            CR_fGetNomeSindicato = rsAux.Fields("sinNomeSindicato").Value
        End If

        If Not rsAux Is Nothing Then rsAux.Close()
        rsAux = Nothing

    End Function

    '========================================================================
    ' Retorna o Nome de um SubGrupo
    '========================================================================
    Public Function CR_fGetNomeSubGrupo(ByVal pEmp As String, pCodGrupo As Int64, pCodSubGrupo As Int64) As String
        Dim mSQL As String
        Dim rsAux As ADODB.Recordset
        mSQL = ""
        On Error Resume Next
        ' The subgroup is matched on company, group and subgroup together; both numeric codes are
        ' appended unquoted.
        mSQL = "SELECT * FROM GRUPAMENTO"
        mSQL = mSQL & " WHERE gsgCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND gsgCodGrupo = " & pCodGrupo
        mSQL = mSQL & " AND gsgCodSubGrupo = " & pCodSubGrupo
        rsAux = HSIS.BDConexao.Execute(mSQL)
        If rsAux.EOF Then
            CR_fGetNomeSubGrupo = ""
        Else
            CR_fGetNomeSubGrupo = rsAux.Fields("gsgDenomGrupamento").Value
        End If
        If Not rsAux Is Nothing Then rsAux.Close()
        rsAux = Nothing
    End Function

    '========================================================================
    ' Retorna o Nome de um Tipo de Dependente
    '========================================================================
    Public Function CR_fGetNomeTipoDependente(pCodTpDep As String) As String

        Dim SQL As String
        Dim rsAUX As ADODB.Recordset

        SQL = ""

        On Error GoTo Trata_Erro
        ' DEFINICAO DO SQL
        CR_fGetNomeTipoDependente = ""

        SQL = "SELECT * FROM TIPO_DEPEND "
        ' The dependent type is a text key; when nothing matches, the "" assigned above is
        ' returned.
        SQL = SQL & " WHERE tdpTipoDepend = '" & Replace(pCodTpDep, "'", "''") & "'"
        rsAUX = HSIS.BDConexao.Execute(SQL)
        If Not rsAUX.EOF Then
            CR_fGetNomeTipoDependente = rsAUX.Fields("tdpDescTpDepend").Value
        End If

Trata_Fim:

        If rsAUX IsNot Nothing Then rsAUX.Close()
        rsAUX = Nothing
        Exit Function

Trata_Erro:
        CR_fGetNomeTipoDependente = ""
        Resume Trata_Fim

    End Function

    '========================================================================
    '  Retorna o Nome do Tipo de Pessoa (espelho do TBL_TIPO_PESSOAS)
    '
    '       pCodTpPes
    '========================================================================
    '========================================================================
    Public Function CR_fGetNomeTipoPessoa(pCodTpPes As String) As String

        Dim SQL As String
        Dim rsAUX As ADODB.Recordset

        SQL = ""

        On Error GoTo Trata_Erro
        ' DEFINICAO DO SQL
        CR_fGetNomeTipoPessoa = ""

        SQL = "SELECT * FROM TIPO_PESSOA "
        ' The person type is a text key; a null tppDenominacao raises and ends as "" through the
        ' handler.
        SQL = SQL & " WHERE tppCodTipoPessoa = '" & Replace(pCodTpPes, "'", "''") & "'"
        rsAUX = HSIS.BDConexao.Execute(SQL)
        If Not rsAUX.EOF Then
            CR_fGetNomeTipoPessoa = rsAUX.Fields("tppDenominacao").Value
        End If

Trata_Fim:

        If rsAUX IsNot Nothing Then rsAUX.Close()
        rsAUX = Nothing
        Exit Function

Trata_Erro:
        CR_fGetNomeTipoPessoa = ""
        Resume Trata_Fim

    End Function

    '========================================================================
    ' Retorna o Nome de um Tipo de Questão - Programação Rotinas Úteis
    '========================================================================
    Public Function CR_fGetNomeTpQuestao(pTipoQuestao As Short) As String
        Dim mSQL As String
        Dim rsAux As ADODB.Recordset
        mSQL = ""
        On Error GoTo Trata_Erro
        CR_fGetNomeTpQuestao = ""
        mSQL = "SELECT * FROM SAU_TPQUESTAO"
        mSQL = mSQL & " WHERE "
        ' The Short question type is appended unquoted.
        mSQL = mSQL & " stqTipoQuestao = " & pTipoQuestao
        rsAux = HSIS.BDConexao.Execute(mSQL)
        If Not rsAux.EOF Then
            CR_fGetNomeTpQuestao = rsAux.Fields("stqDenominacao").Value
        End If
Trata_Fim:
        If rsAux IsNot Nothing Then rsAux.Close()
        rsAux = Nothing
        Exit Function
Trata_Erro:
        CR_fGetNomeTpQuestao = ""
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna o Número de Pontos do Benefício  a partir do Cod Pessoa
    ' Chamadas:   RGU0639
    '========================================================================
    Public Function CR_fGetNroPontosBenef(pCodPessoa As Integer) As Short
        Dim SQL As String
        Dim rsSelect As ADODB.Recordset

        SQL = ""

        On Error GoTo labTrataErro

        SQL = "SELECT pffNroPontosBeneficio FROM PESSOA_FIS_FUNC "
        SQL = SQL & " WHERE pffCodPessoa = " & pCodPessoa

        rsSelect = HSIS.BDConexao.Execute(SQL)
        ' The 0 default is set only after Execute; if Execute raises, the handler supplies the 0
        ' instead.
        CR_fGetNroPontosBenef = 0
        If Not rsSelect.EOF Then
            ' Val reads the leading digits of "0" & value, so 12 gives Val("012") = 12 and a null
            ' gives Val("0") = 0. The resulting Double is then narrowed to Short, and a value
            ' outside the Short range raises, which the handler reports before returning 0.
            CR_fGetNroPontosBenef = Val(0 & rsSelect.Fields("pffNroPontosBeneficio").Value)
        End If

labTrataFim:

        If rsSelect IsNot Nothing Then rsSelect.Close()
        rsSelect = Nothing
        SQL = ""

        Exit Function

labTrataErro:

        CR77Lib.oErr.CR_TrataErros(VB.Err.Number, ErrorToString(), 0, "Número de Pontos (Benefício)")
        CR_fGetNroPontosBenef = 0

        Resume labTrataFim

    End Function


    '========================================================================
    ' Retorna o Num registro a partir do Cod Pessoa
    ' Chamadas:   ROT0422
    '========================================================================
    Public Function CR_fGetNroRegistro(pCodPessoa As Int64) As Integer

        Dim mSQL As String
        Dim rsAux As ADODB.Recordset

        mSQL = ""

        On Error GoTo labTrataErro

        mSQL = "SELECT pffNroRegistro FROM PESSOA_FIS_FUNC"
        mSQL = mSQL & " WHERE pffCodPessoa = " & pCodPessoa

        rsAux = HSIS.BDConexao.Execute(mSQL)

        ' -1 marks "no such person" and the error case, which keeps it apart from a real
        ' registration number of 0.
        If rsAux.EOF Then
            CR_fGetNroRegistro = -1
        Else
            CR_fGetNroRegistro = rsAux.Fields("pffNroRegistro").Value
        End If

labTrataFim:

        If rsAux IsNot Nothing Then rsAux.Close()
        rsAux = Nothing

        Exit Function

labTrataErro:
        CR_fGetNroRegistro = -1
        Resume labTrataFim

    End Function

    '========================================================================
    ' Retorna o Esocial a partir do Cod Pessoa
    '========================================================================
    Public Function CR_f77GetMatrESocial(pCodPessoa As Int64) As String
        Dim mSQL As String
        Dim rsAux As ADODB.Recordset
        mSQL = ""
        On Error GoTo Trata_Erro
        mSQL = "SELECT pffESMatrESocial"
        ' Mode 2 adds the text column that the Else branch below reads; mode 1 selects only the
        ' numeric column.
        If CR77Lib.I_TpMatrESocial = 2 Then
            mSQL &= " ,pffESMatrESocialTx "
        End If
        mSQL = mSQL & " FROM PESSOA_FIS_FUNC WHERE pffCodPessoa = " & pCodPessoa
        rsAux = HSIS.BDConexao.Execute(mSQL)
        ' In mode 1, a missing row or a null value gives "0"; otherwise the stored value is
        ' converted to String.
        If CR77Lib.I_TpMatrESocial = 1 Then
            If rsAux.EOF Then
                CR_f77GetMatrESocial = "0"
            Else
                ' ADO looks fields up by name without regard to letter case, so these spellings
                ' match the selected pffESMatrESocial column.
                If IsDBNull(rsAux.Fields("PFFESmatresocial").Value) Then
                    CR_f77GetMatrESocial = "0"
                Else
                    CR_f77GetMatrESocial = rsAux.Fields("PFFESmatresocial").Value
                End If
            End If
        Else
            If rsAux.EOF Then
                CR_f77GetMatrESocial = ""
            Else
                ' In the other modes, concatenating with "" turns a null text registration into
                ' "".
                CR_f77GetMatrESocial = "" & rsAux.Fields("PFFESmatresocialTx").Value
            End If
        End If
Trata_Fim:
        If rsAux IsNot Nothing Then rsAux.Close()
        rsAux = Nothing
        Exit Function
Trata_Erro:
        ' The error fallback follows the same mode rule: "0" for mode 1, "" otherwise.
        If CR77Lib.I_TpMatrESocial = 1 Then
            CR_f77GetMatrESocial = "0"
        Else
            CR_f77GetMatrESocial = ""
        End If
        Resume Trata_Fim
    End Function

    '========================================================================
    ' Retorna o nro de tabelas para o relatório    CR_fGetNroTabRel
    '       pCodIdent   -   Código da Identificação
    '       pCodRelat   -   Código do relatório
    '========================================================================
    Public Function CR_fGetNroTabRel(ByVal pCodIdent As String, ByVal pCodRelat As String) As Short

        Dim vSql As String
        Dim AdoAux As ADODB.Recordset

        On Error GoTo Trata_Erro
        Const cFunc As String = "CR_fGetNroTabRel"

        CR_fGetNroTabRel = 0

        vSql = "SELECT * FROM RELDOC_DETAL "
        ' The report is identified by both the identification code and the detail code.
        vSql = vSql & " WHERE rldCodIdent = '" & Replace(pCodIdent, "'", "''") & "'"
        vSql = vSql & " AND  rldCodDetal = '" & Replace(pCodRelat, "'", "''") & "'"

        AdoAux = HSIS.BDConexao.Execute(vSql)

        If Not AdoAux.EOF Then
            ' A null rldNroTabelas raises when assigned to the Short result, and the handler turns
            ' that into 0.
            CR_fGetNroTabRel = AdoAux.Fields("rldNroTabelas").Value
        End If

Trata_Fim:

        If AdoAux IsNot Nothing Then
            AdoAux.Close()
        End If
        AdoAux = Nothing
        Exit Function

Trata_Erro:
        CR_fGetNroTabRel = 0
        Resume Trata_Fim

    End Function

    '========================================================================
    ' Retorna Observação do Candidato     CR_fGetObsCandidato
    '========================================================================
    Public Function CR_fGetObsCandidato(pCodPessoa As Integer) As String

        Dim vSql As String
        Dim AdoAux As ADODB.Recordset
        Dim sDado01 As String
        Dim sDado02 As String
        Dim sDado03 As String
        Dim sDado04 As String

        On Error GoTo Trata_Erro
        CR_fGetObsCandidato = ""

        sDado01 = ""
        sDado02 = ""
        sDado03 = ""
        sDado04 = ""

        ' The four observation columns are read in one query and later joined in column order.
        vSql = "SELECT pcaObservacao, pcaObservacao1, pcaObservacao2, pcaObservacao3 FROM PESSOA_CANDIDATO "
        vSql = vSql & " WHERE pcaCodPessoa = " & pCodPessoa
        AdoAux = HSIS.BDConexao.Execute(vSql)
        If Not AdoAux.EOF Then
            ' Each column is null-checked separately, so a null part contributes "" instead of
            ' raising.
            If Not IsDBNull(AdoAux.Fields("pcaObservacao").Value) Then
                sDado01 = Trim(AdoAux.Fields("pcaObservacao").Value)
            End If
            If Not IsDBNull(AdoAux.Fields("pcaObservacao1").Value) Then
                sDado02 = Trim(AdoAux.Fields("pcaObservacao1").Value)
            End If
            If Not IsDBNull(AdoAux.Fields("pcaObservacao2").Value) Then
                sDado03 = Trim(AdoAux.Fields("pcaObservacao2").Value)
            End If
            If Not IsDBNull(AdoAux.Fields("pcaObservacao3").Value) Then
                sDado04 = Trim(AdoAux.Fields("pcaObservacao3").Value)
            End If
            ' The trimmed parts are joined with no separator. For example, "Bom " and " perfil"
            ' become "Bom" and "perfil", giving "Bomperfil".
            CR_fGetObsCandidato = sDado01 + sDado02 + sDado03 + sDado04
        End If

Trata_Fim:

        If AdoAux IsNot Nothing Then AdoAux.Close()
        AdoAux = Nothing
        Exit Function

Trata_Erro:
        CR_fGetObsCandidato = ""
        Resume Trata_Fim

    End Function

    '========================================================================
    ' Retorna Observação da Pessoa Usuária    CR_fGetObsPFU
    '========================================================================
    Public Function CR_fGetObsPFU(pCodPessoa As Integer) As String
        Dim vSql As String
        Dim AdoAux As ADODB.Recordset
        On Error GoTo Trata_Erro
        CR_fGetObsPFU = ""
        vSql = "SELECT pfuObservacao FROM PESSOA_FUNC "
        vSql = vSql & " WHERE pfuCodPessoa = " & pCodPessoa
        AdoAux = HSIS.BDConexao.Execute(vSql)
        If Not AdoAux.EOF Then
            ' A null observation leaves the "" default; otherwise the value is returned trimmed at
            ' both ends.
            If Not IsDBNull(AdoAux.Fields("pfuObservacao").Value) Then
                CR_fGetObsPFU = Trim(AdoAux.Fields("pfuObservacao").Value)
            End If
        End If
Trata_Fim:
        If AdoAux IsNot Nothing Then AdoAux.Close()
        AdoAux = Nothing
        Exit Function
Trata_Erro:
        CR_fGetObsPFU = ""
        Resume Trata_Fim
    End Function


End Class
