' Checks the database for records that already exist or are still pending before the caller
' inserts or changes data. Each method runs one or two ad hoc SQL statements on the shared
' connection CR77LibLogin.ZENTATRA.BDConexao. String arguments are embedded with single quotes
' doubled, and numeric ones are concatenated as they are. Every method uses the same On Error GoTo
' PROC_ERR pattern: all but CR_fUnicoAgrupMatr pass the error to CR77Lib.oErr.CR_TrataErros, a
' failure value is set, and control resumes at PROC_EXIT, which closes any open recordset. Results
' come back as a Boolean, a 0/-1 code, a person code or a string, depending on the method, and the
' three pending-request checks can also build and show a CRGerenciadorResumos summary when the
' search type is 2.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports CRResMgr80
Partial Class o77CRLib


    ''' <summary>
    ''' Removes pCodPessoa from every PESSOA_FUNC row that names it as first or second secretary by
    ''' setting that column to 0. The two UPDATEs are separate statements, so if the second fails
    ''' the first has already been executed and the function returns False. Rows affected are not
    ''' counted, so a person nobody references still yields True.
    ''' </summary>
    Public Function CR_f77SecretariaInic(ByVal pCodPessoa As Long) As Boolean
        Dim sSQL As String = ""
        Dim sTexto As String = ""
        Dim oRs As ADODB.Recordset = Nothing
        Dim nRecs As Long = 0
        ' Starts as False (Nothing for a Boolean) and becomes True only after both statements ran.
        Dim bRet As Boolean = Nothing

        On Error GoTo PROC_ERR
        sSQL = "UPDATE PESSOA_FUNC"
        sSQL += " SET "
        sSQL += " pfuCodSecretaria1 = 0"

        sSQL += " WHERE pfuCodSecretaria1 = " & pCodPessoa

        CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , -1)

        sSQL = "UPDATE PESSOA_FUNC"
        sSQL += " SET "
        sSQL += " pfuCodSecretaria2 = 0"

        sSQL += " WHERE pfuCodSecretaria2 = " & pCodPessoa

        CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , -1)
        bRet = True
PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        CR_f77SecretariaInic = bRet
        Exit Function

PROC_ERR:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Secretária Inicializa Campo")
        bRet = False
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Returns the grouping code only when TIPO_PESSOA holds exactly one distinct tppCodAgrupMatr.
    ''' With none, or with several (e.g. 'A' and 'B', so iRecs ends at 2), it returns "". Errors are
    ''' not reported and also give "", so callers cannot tell a failure from an ambiguous result.
    ''' </summary>
    Public Function CR_fUnicoAgrupMatr() As String
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset
        Dim iRecs As Short = 0
        Dim sTpPess As String = ""

        On Error GoTo PROC_ERR
        CR_fUnicoAgrupMatr = ""

        sSQL = "SELECT Distinct tppCodAgrupMatr FROM TIPO_PESSOA "
        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)
        ' Counts the distinct values while keeping the last one read; that value is used only when
        ' the count ends at 1.
        While Not oRs.EOF
            iRecs = iRecs + 1
            sTpPess = CStr(oRs("tppCodAgrupMatr").Value)
            oRs.MoveNext()
        End While

        If iRecs = 1 Then
            CR_fUnicoAgrupMatr = sTpPess
        End If

PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

PROC_ERR:
        CR_fUnicoAgrupMatr = ""
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' True when a folha type is linked at the same time to the given person type, salary type and
    ''' receipt code. The three link tables are joined on the folha type, e.g. folha 'M' passes only
    ''' if each of the three tables has a matching 'M' row. No company column is filtered, so rows
    ''' of any company count.
    ''' </summary>
    Public Function CR_fVerifFolha(ByVal pTpFolha As String, ByVal pTpPess As String, ByVal pTpSal As String, ByVal pCodReceb As String) As Boolean
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        On Error GoTo PROC_ERR

        sSQL = "SELECT * FROM TIPOFOLHA_TIPOPESSOA, TIPOFOLHA_TIPOSALARIO, TIPOFOLHA_CODRECEB"
        ' Doubling single quotes keeps a value containing an apostrophe inside the SQL string
        ' literal.
        sSQL += " WHERE ttpTipoFolha='" & VB.Replace(pTpFolha, "'", "''") & "'"
        sSQL += " AND ttpTipoFolha=ttsTipoFolha"
        sSQL += " AND ttsTipoFolha=ttcTipoFolha"
        sSQL += " AND ttpTipoPessoa='" & VB.Replace(pTpPess, "'", "''") & "'"
        sSQL += " AND ttsTipoSalario='" & VB.Replace(pTpSal, "'", "''") & "'"
        sSQL += " AND ttcCodRecebimento='" & VB.Replace(pCodReceb, "'", "''") & "'"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        ' Only the existence of a row matters; no column is read.
        If Not oRs.EOF Then
            CR_fVerifFolha = True
        Else
            CR_fVerifFolha = False
        End If

PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        sSQL = ""
        Exit Function

PROC_ERR:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Vínculos Folha")
        CR_fVerifFolha = False
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' True when BASE has a row for the company in which pRubBase is the base rubric and pRubIncid
    ''' the incidence rubric. The rubric codes are numeric and compared unquoted. Swapping the two
    ''' arguments checks the other column pairing.
    ''' </summary>
    Public Function CR_f77VerifBase(ByVal pEmpRubrica As String, ByVal pRubBase As Integer, ByVal pRubIncid As Integer) As Boolean
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        On Error GoTo PROC_ERR
        sSQL = "SELECT * FROM BASE"
        sSQL += " WHERE "
        sSQL += " basCodEmpresa ='" & VB.Replace(pEmpRubrica, "'", "''") & "'"
        sSQL += " AND basCodigoRubricaBase = " & pRubBase
        sSQL += " AND basCodigoRubricaIncid = " & pRubIncid

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If Not oRs.EOF Then
            CR_f77VerifBase = True
        Else
            CR_f77VerifBase = False
        End If

PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        sSQL = ""
        Exit Function

PROC_ERR:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Incidência/Base")
        CR_f77VerifBase = False
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Answers with a Short rather than a Boolean: 0 means the folha type is linked to the person
    ''' type for that company, and -1 means there is no link or an error occurred. Callers should
    ''' compare with 0, since -1 is also the value VB uses for True.
    ''' </summary>
    Public Function CR_fVerifFolhaVincTpPessoa(ByVal pEmpTpFolha As String, ByVal pTpFolha As String, ByVal pTpPessoa As String) As Short
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        On Error GoTo PROC_ERR
        sSQL = "SELECT * FROM TIPOFOLHA_TIPOPESSOA"
        sSQL += " WHERE ttpCodEmpresa='" & VB.Replace(pEmpTpFolha, "'", "''") & "'"
        sSQL += " AND ttpTipoFolha='" & VB.Replace(pTpFolha, "'", "''") & "'"
        sSQL += " AND ttpTipoPessoa='" & VB.Replace(pTpPessoa, "'", "''") & "'"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If Not oRs.EOF Then
            CR_fVerifFolhaVincTpPessoa = 0
        Else
            CR_fVerifFolhaVincTpPessoa = -1
        End If
PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        sSQL = ""
        Exit Function

PROC_ERR:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "FolhaVincTpPessoa")
        CR_fVerifFolhaVincTpPessoa = -1
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Returns the person type linked to the folha type for the company, "" when there is none and
    ''' the string "-1" on error. There is no ORDER BY, so with several linked person types the
    ''' value comes from whichever row the database returns first.
    ''' </summary>
    Public Function CR_f77GetTpPessoaFolha(ByVal pEmpTpFolha As String, ByVal pTpFolha As String) As String
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        On Error GoTo PROC_ERR
        CR_f77GetTpPessoaFolha = ""
        sSQL = "SELECT * FROM TIPOFOLHA_TIPOPESSOA"
        sSQL += " WHERE ttpCodEmpresa='" & VB.Replace(pEmpTpFolha, "'", "''") & "'"
        sSQL += " AND ttpTipoFolha='" & VB.Replace(pTpFolha, "'", "''") & "'"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If Not oRs.EOF Then
            CR_f77GetTpPessoaFolha = CStr(oRs("ttpTipoPessoa").Value)
        End If
PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        sSQL = ""
        Exit Function

PROC_ERR:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "TpPessoaVincFolha")
        CR_f77GetTpPessoaFolha = CStr(-1)
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Looks for another person whose PESSOA_FUNC row has the same current account number. If one
    ''' exists, it returns True and that person's company, branch, person type and external
    ''' matrícula through the ByRef arguments. Excluding pCodPessoa lets a person being edited keep
    ''' their own account without matching themselves.
    ''' </summary>
    Public Function CR_fVerifPreExistCCorrente(ByVal pCCorrente As String, ByVal pCodPessoa As Integer, ByRef pEmp As String, ByRef pNroFilial As Short, ByRef pTipoPessoa As String, ByRef pMatricula As Integer) As Boolean
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        On Error GoTo PROC_ERR

        ' Outputs are cleared first, so a False from no match leaves them empty instead of holding
        ' the caller's earlier values. An error while reading the row can leave some of them
        ' already filled.
        pEmp = "" : pNroFilial = 0 : pTipoPessoa = "" : pMatricula = 0

        CR_fVerifPreExistCCorrente = False

        sSQL = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, pestipopessoa, mteCodPessoa"
        sSQL += " FROM PESSOA_FUNC, MATRICULA_EXTERNA, PESSOA_PESS"
        sSQL += " WHERE mteCodPessoa = pesCodPessoa"
        sSQL += " AND pesCodPessoa = pfuCodPessoa"
        ' The input is trimmed, so ' 1234 ' is looked up as '1234'.
        sSQL += " AND pfuNroDigCCorrente = '" & VB.Replace(VB.Trim(pCCorrente), "'", "''") & "'"
        sSQL += " AND mteCodPessoa <> " & pCodPessoa

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        ' Only the first row is read, so when several other people share the account the outputs
        ' describe just one of them.
        If oRs.EOF Then
            CR_fVerifPreExistCCorrente = False
        Else
            CR_fVerifPreExistCCorrente = True
            pEmp = CStr(oRs("mteCodEmpresa").Value)
            pNroFilial = CShort(oRs("mteNroFilial").Value)
            pTipoPessoa = CStr(oRs("pesTipoPessoa").Value)
            pMatricula = CInt(oRs("mteNroMatrExterno").Value)
        End If

PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

PROC_ERR:
        CR_fVerifPreExistCCorrente = False
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica pré-existência CCorrente")
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Same check as the account lookup, but matched on CPF through PESSOA_FISICA. A person with
    ''' one matrícula in situation '3' and another in any other situation still matches through the
    ''' second one.
    ''' </summary>
    Public Function CR_fVerifPreExistCPF(ByVal pCPF As String, ByVal pCodPessoa As Integer, ByRef pEmp As String, ByRef pNroFilial As Short, ByRef pTipoPessoa As String, ByRef pMatricula As Integer) As Boolean
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        On Error GoTo PROC_ERR

        pEmp = "" : pNroFilial = 0 : pTipoPessoa = "" : pMatricula = 0


        CR_fVerifPreExistCPF = False

        sSQL = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, pestipopessoa"
        sSQL += " FROM PESSOA_FISICA, MATRICULA_EXTERNA, PESSOA_PESS"
        sSQL += " WHERE mteCodPessoa = pesCodPessoa"
        sSQL += " AND pesCodPessoa = pfiCodPessoa"
        sSQL += " AND pfiCPFNumeroDigito = '" & VB.Replace(VB.Trim(pCPF), "'", "''") & "'"
        sSQL += " AND mteCodPessoa <> " & pCodPessoa
        sSQL += " AND mteUltSituacao<>'3'" 'Só verifica se não estiver demitido

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If oRs.EOF Then
            CR_fVerifPreExistCPF = False
        Else
            CR_fVerifPreExistCPF = True
            pEmp = CStr(oRs("mteCodEmpresa").Value)
            pNroFilial = CShort(oRs("mteNroFilial").Value)
            pTipoPessoa = CStr(oRs("pesTipoPessoa").Value)
            pMatricula = CInt(oRs("mteNroMatrExterno").Value)

        End If

PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

PROC_ERR:
        CR_fVerifPreExistCPF = False
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica pré-existência CPF")
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Returns the pfiCodPessoa of a physical person with this PIS, 0 when there is none and -1 on
    ''' error. No person is excluded, so a result equal to the caller's own code means the PIS
    ''' belongs only to that same record.
    ''' </summary>
    Public Function CR_fVerifPreExistPIS(ByVal pPIS As String) As Integer
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        On Error GoTo PROC_ERR
        CR_fVerifPreExistPIS = -1

        sSQL = "SELECT pfiCodPessoa FROM PESSOA_FISICA"
        sSQL += " WHERE pfiPISNumeroDigito = '" & VB.Replace(VB.Trim(pPIS), "'", "''") & "'"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If oRs.EOF Then
            CR_fVerifPreExistPIS = 0
        Else
            CR_fVerifPreExistPIS = CInt(oRs("pfiCodPessoa").Value)
        End If

PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

PROC_ERR:
        CR_fVerifPreExistPIS = -1
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica pré-existência PIS")
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Same contract as the PIS lookup, matched on pfiDINumero: 0 when not found, the person code
    ''' when found and -1 on error. The caller's own record can also match.
    ''' </summary>
    Public Function CR_fVerifPreExistRG(ByVal pRG As String) As Integer
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        On Error GoTo PROC_ERR
        CR_fVerifPreExistRG = -1

        sSQL = "SELECT pfiCodPessoa FROM PESSOA_FISICA"
        sSQL += " WHERE pfiDINumero = '" & VB.Replace(VB.Trim(pRG), "'", "''") & "'"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If oRs.EOF Then
            CR_fVerifPreExistRG = 0
        Else
            CR_fVerifPreExistRG = CInt(oRs("pfiCodPessoa").Value)
        End If

PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

PROC_ERR:
        CR_fVerifPreExistRG = -1
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica pré-existência RG")
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Returns 1 when PES_SOLICITACAO_MOVIMENTO has any request with Situacao 0, and 0 otherwise or
    ''' on error. With pTipoPesquisa 2 it also lists each pending request in a summary named
    ''' SolicMovimentos and shows it; any other value only checks.
    ''' </summary>
    Public Function CR_fVerifSolicitacaoMovimento(ByVal pCodEmpresa As String, ByVal pTipoPesquisa As Short) As Short
        Dim oResumo As CRGerenciadorResumos = Nothing
        On Error GoTo PROC_ERR
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        ' The summary header is written before the query, so it is built even when nothing is
        ' pending; it is displayed only in the branch that found rows.
        If pTipoPesquisa = 2 Then
            oResumo = New CRGerenciadorResumos
            With oResumo
                .CR_DirTemp = CR77LibLogin.ZENTATRA.DiretorioTemp
                .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.crRESNomeArquivoPadrao
                .CR_NomeArquivo = "SolicMovimentos"
                .CR_NroEstacao = CR77LibLogin.ZENTATRA.NroEstacao
                .CR_Titulo = "Relação das Solicitações de movimentos existentes"

                .CR_GravaTexto(CR77LibLogin.ZENTATRA.CodEmpresa & " - " & CR77LibLogin.ZENTATRA.NomeEmpresa)
                .CR_GravaTexto("Existem solicitações pendentes:")
                .CR_GravaTexto("Data da verificação: " & CStr(VB.Today))
                .CR_GravaTexto("Arquivo: SolicMovimentos")
                .CR_GravaTexto("*---------------------------------")
            End With
        End If

        CR_fVerifSolicitacaoMovimento = 0

        sSQL = "SELECT * FROM PES_SOLICITACAO_MOVIMENTO"
        sSQL += " WHERE Situacao = 0"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If oRs.EOF Then
        Else

            If oRs.EOF Then
                CR_fVerifSolicitacaoMovimento = 0
            Else
                CR_fVerifSolicitacaoMovimento = 1
            End If

            If pTipoPesquisa = 2 Then
                While Not oRs.EOF
                    ' Pads the request number to ten characters before the requester's name, e.g.
                    ' '42' gets 8 spaces. CR_fGetNomePessoa is called once per pending row.
                    oResumo.CR_GravaTexto("Número da solicitação: " & oRs("NroSolicitacao").Value & _
                                    VB.Space(10 - VBLibrary.VB6Methods.Len6(oRs("NroSolicitacao").Value)) & _
                                    " Requisitante: " & CR77Lib.oModObj.CR_fGetNomePessoa(CLng(oRs("CodSolicitante").Value)))
                    oRs.MoveNext()
                End While
                ' Shown only after every pending row has been written.
                oResumo.CR_ExibeResumo(True)
            End If
        End If

PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing

        Exit Function

PROC_ERR:
        CR_fVerifSolicitacaoMovimento = 0
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Solicitações de movimento")
        Resume PROC_EXIT
        Resume
    End Function

    ''' <summary>
    ''' Same flow as the movement check, over SOLICITACAO_DEPEND rows with Status 0 and a summary
    ''' named SolicDepends. It returns 1 when any are pending, and 0 otherwise or on error.
    ''' </summary>
    Public Function CR_fVerifSolicitacaoDepend(ByVal pCodEmpresa As String, ByVal pTipoPesquisa As Short) As Short
        Dim oResumo As CRGerenciadorResumos = Nothing
        On Error GoTo PROC_ERR
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        If pTipoPesquisa = 2 Then
            oResumo = New CRGerenciadorResumos
            With oResumo
                .CR_DirTemp = CR77LibLogin.ZENTATRA.DiretorioTemp
                .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.crRESNomeArquivoPadrao
                .CR_NomeArquivo = "SolicDepends"
                .CR_NroEstacao = CR77LibLogin.ZENTATRA.NroEstacao
                .CR_Titulo = "Relação das Solicitações de Inclusão de Dependentes existentes"

                .CR_GravaTexto(CR77LibLogin.ZENTATRA.CodEmpresa & " - " & CR77LibLogin.ZENTATRA.NomeEmpresa)
                .CR_GravaTexto("Existem solicitações pendentes:")
                .CR_GravaTexto("Data da verificação: " & CStr(VB.Today))
                .CR_GravaTexto("Arquivo: SolicDepends")
                .CR_GravaTexto("*---------------------------------")
            End With
        End If

        CR_fVerifSolicitacaoDepend = 0

        sSQL = "SELECT * FROM SOLICITACAO_DEPEND"
        sSQL += " WHERE Status = 0"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If oRs.EOF Then
        Else

            If oRs.EOF Then
                CR_fVerifSolicitacaoDepend = 0
            Else
                CR_fVerifSolicitacaoDepend = 1
            End If

            If pTipoPesquisa = 2 Then
                While Not oRs.EOF
                    oResumo.CR_GravaTexto("Número da solicitação: " & oRs("NroSolicitacao").Value & _
                                    VB.Space(10 - VBLibrary.VB6Methods.Len6(oRs("NroSolicitacao").Value)) & _
                                    " Requisitante: " & CR77Lib.oModObj.CR_fGetNomePessoa(CLng(oRs("CodSolicitante").Value)))
                    oRs.MoveNext()
                End While
                oResumo.CR_ExibeResumo(True)
            End If
        End If


PROC_EXIT:
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

PROC_ERR:
        CR_fVerifSolicitacaoDepend = 0
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Solicitações de Depend")
        Resume PROC_EXIT
        Resume
    End Function

    ''' <summary>
    ''' Returns a level instead of a flag. It is 0 when nothing is pending and 1 when
    ''' RGL_LOG_APROVACAO has rows for company CR77Lib.P_EmpCargo. It is 2 when
    ''' SOLIC_ALTERACAO_SALARIO has requests with sasSituacao 0, whether or not approvals exist,
    ''' e.g. approvals plus pending requests go 1 then 2 and return 2, while approvals alone return
    ''' 1. With pTipoPesquisa 2 both sections go into the SolicAltSalarial summary.
    ''' </summary>
    Public Function CR_fVerifSolicAltSalarial(ByVal pCodEmpresa As String, ByVal pTipoPesquisa As Short) As Short
        Dim oResumo As CRGerenciadorResumos = Nothing
        On Error GoTo PROC_ERR
        Dim iSituac As Short
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset

        If pTipoPesquisa = 2 Then
            oResumo = New CRGerenciadorResumos
            With oResumo
                .CR_DirTemp = CR77LibLogin.ZENTATRA.DiretorioTemp
                .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.crRESNomeArquivoPadrao
                .CR_NomeArquivo = "SolicAltSalarial"
                .CR_NroEstacao = CR77LibLogin.ZENTATRA.NroEstacao
                .CR_Titulo = "Relação das Solicitações de Alt. Salariais existentes"

                .CR_GravaTexto(CR77LibLogin.ZENTATRA.CodEmpresa & " - " & CR77LibLogin.ZENTATRA.NomeEmpresa)
                .CR_GravaTexto("Existem solicitações pendentes:")
                .CR_GravaTexto("Data da verificação: " & CStr(VB.Today))
                .CR_GravaTexto("Arquivo: SolicAltSalarial")
                .CR_GravaTexto("*---------------------------------")
            End With
        End If

        ' The return value is assigned from iSituac in PROC_EXIT, which also runs after PROC_ERR,
        ' so an error returns the level reached before it rather than the 0 set there.
        iSituac = 0

        sSQL = "SELECT * FROM RGL_LOG_APROVACAO "
        sSQL &= " WHERE CodEmpresaCargo = '" & VB.Replace(CR77Lib.P_EmpCargo, "'", "''") & "'"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        If oRs.EOF Then
            iSituac = 0
        Else
            iSituac = 1
            If pTipoPesquisa = 2 Then
                oResumo.CR_GravaTexto("Informações na tela de Aprovações")
            End If
        End If
        ' The EOF test above does not move the cursor, so this loop starts at the first approval
        ' row.
        If pTipoPesquisa = 2 Then
            While Not oRs.EOF
                oResumo.CR_GravaTexto("Requisitado: " & CR77Lib.oModObj.CR_fGetNomePessoa(CLng(oRs("CodPessoa").Value)))
                oRs.MoveNext()
            End While
        End If

        ' The first recordset is closed here before oRs is reused, since PROC_EXIT only closes the
        ' one assigned last.
        oRs.Close()
        oRs = Nothing

        sSQL = "SELECT * FROM SOLIC_ALTERACAO_SALARIO "
        sSQL += " WHERE sasSituacao = 0"

        oRs = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        ' Setting 2 overrides the 1 from the approvals query.
        If Not oRs.EOF Then
            iSituac = 2
            If pTipoPesquisa = 2 Then
                oResumo.CR_GravaTexto("Informações na tela de Solicitações")
            End If
        End If
        If pTipoPesquisa = 2 Then
            While Not oRs.EOF
                oResumo.CR_GravaTexto("Requisitado: " & CR77Lib.oModObj.CR_fGetNomePessoa(CLng(oRs("sasCodRequisitado").Value)) & _
                                      " Requisitante: " & CR77Lib.oModObj.CR_fGetNomePessoa(CLng(oRs("sasCodRequisitante").Value)))
                oRs.MoveNext()
            End While
        End If
        ' The summary is shown only when either query found rows; otherwise the header lines
        ' written at the start are never displayed.
        If pTipoPesquisa = 2 Then
            If iSituac > 0 Then
                oResumo.CR_ExibeResumo(True)
            End If
        End If

PROC_EXIT:
        CR_fVerifSolicAltSalarial = iSituac
        If Not oRs Is Nothing Then oRs.Close()
        oRs = Nothing
        Exit Function

PROC_ERR:
        CR_fVerifSolicAltSalarial = 0
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Solicitações de Alt. Salariais")
        Resume PROC_EXIT
        Resume
    End Function


End Class
