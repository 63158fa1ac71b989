' Holds shared routines of o77CRLib that read or write database tables through HSIS.BDConexao. Two
' routines fill a list-style object from a query built out of table, column, filter and order
' parts, laying each item out at fixed columns. Others read a dependent's DIRF type, keep or
' delete user/station/module rows in SIS_USUARIO_ESTACAO, and update CAGED, PCD-stability and
' vacancy data. Every routine handles errors with On Error GoTo. Most of them report through oErr
' and close any open recordset at a shared L_Exit label.
Imports ADODB
Imports CRSql80
Imports CRCalUnv80
Imports CRAudit80
Imports CRPLst80
Imports CRResMgr80
Imports System.Math
Imports VBLibrary.VB6Methods
Partial Friend Class o77CRLib

    'cr_f77pCarregaCombos Popula VC com referência para os campos descrição, codigo,filtro e ordem para cada combo passado como parametro para a função
    Public Sub CR_f77pCarregaCboGenerica(ByVal plTabela As String, _
             ByVal plCampoDescricao As String, _
             ByVal plCampoCod1 As String, _
             ByVal plCampoCod2 As String, _
             ByVal plFiltro As String, _
             ByVal plDistinct As Boolean, _
             ByVal plOrdem As String, _
             ByRef plObjeto As Object, _
             Optional ByVal plLinhaBranca As Boolean = False)

        Dim rs As ADODB.Recordset
        Dim vSql As String
        Dim vDescAux As String

        On Error GoTo L_Err

        ' Clearing first makes each call replace the list instead of appending to items from an
        ' earlier load.
        plObjeto.Clear()
        vSql = ""
        vSql = vSql & " SELECT "
        If plDistinct = True Then
            vSql = vSql & " DISTINCT "
        End If

        ' Fixed aliases let the loop read Descricao, Cod1 and Cod2 by name whatever column
        ' expressions the caller passes.
        vSql = vSql & " " & plCampoDescricao & " AS Descricao "

        ' Cod1 and Cod2 are selected only when their names are non-empty, and the loop tests the
        ' same conditions, so it never asks for an alias that was not selected.
        If plCampoCod1 <> "" Then
            vSql = vSql & " ," & plCampoCod1 & " AS Cod1 "
        End If
        If plCampoCod2 <> "" Then
            vSql = vSql & " ," & plCampoCod2 & " AS Cod2 "
        End If

        vSql = vSql & " FROM " & plTabela & " "
        ' The filter is trimmed only for the emptiness test and is appended as given. The caller
        ' passes just the condition, without the WHERE keyword.
        If plFiltro.Trim <> "" Then
            vSql = vSql & " WHERE " & plFiltro & " "
        End If

        If plOrdem <> "" Then
            vSql = vSql & " ORDER BY " & plOrdem & " "
        End If
        rs = HSIS.BDConexao.Execute(vSql, , 0)
        ' The optional blank first item is added only after the query has run, so a failed query
        ' leaves the list empty.
        If plLinhaBranca Then plObjeto.AddItem("")
        Do While Not rs.EOF
            vDescAux = ""
            vDescAux = vDescAux & rs.Fields("Descricao").Value
            If plCampoCod1 <> "" Then
                ' Pads with Space(100 - Len6(...)) so that Cod1 begins at a fixed position. If
                ' Len6 gives the text length, a 3-character description gets 97 spaces and Cod1
                ' starts at column 101.
                vDescAux = vDescAux & Space(100 - Len6(vDescAux)) & rs.Fields("Cod1").Value
            End If
            If plCampoCod2 <> "" Then
                ' Pads again against 200 so that Cod2 begins at a second fixed position, whatever
                ' the length of Cod1.
                vDescAux = vDescAux & Space(200 - Len6(vDescAux)) & rs.Fields("Cod2").Value
            End If
            plObjeto.AddItem(vDescAux)
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        ' The normal path closes the recordset itself and leaves before reaching L_Exit.
        Exit Sub

L_Exit:
        ' rs is still Nothing when the error happened before Execute returned, so Close is called
        ' only on an assigned recordset.
        If rs Is Nothing Then
        Else
            rs.Close()
        End If
        rs = Nothing
        Exit Sub
L_Err:
        Dim iRet As Short
        ' Any error is shown through oErr and then goes to L_Exit, so plObjeto may keep only the
        ' items added before the failure.
        iRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga das Empresas CarregaCboGenerica", 0)
        Resume L_Exit

    End Sub

    'cr_f77pCarregaCombos Popula VC com referência para os campos descrição, codigo,filtro e ordem para cada combo passado como parametro para a função
    Public Sub CR_f77pCarregaCboGenerica30(ByVal plTabela As String, _
             ByVal plCampoDescricao As String, _
             ByVal plCampoCod1 As String, _
             ByVal plCampoCod2 As String, _
             ByVal plFiltro As String, _
             ByVal plDistinct As Boolean, _
             ByVal plOrdem As String, _
             ByRef plObjeto As Object, _
             Optional ByVal plLinhaBranca As Boolean = False)

        Dim rs As ADODB.Recordset
        Dim vSql As String
        Dim vDescAux As String

        On Error GoTo L_Err

        plObjeto.Clear()
        vSql = ""
        vSql = vSql & " SELECT "
        If plDistinct = True Then
            vSql = vSql & " DISTINCT "
        End If

        vSql = vSql & " " & plCampoDescricao & " AS Descricao "

        If plCampoCod1 <> "" Then
            vSql = vSql & " ," & plCampoCod1 & " AS Cod1 "
        End If
        If plCampoCod2 <> "" Then
            vSql = vSql & " ," & plCampoCod2 & " AS Cod2 "
        End If

        vSql = vSql & " FROM " & plTabela & " "
        If plFiltro.Trim <> "" Then
            vSql = vSql & " WHERE " & plFiltro & " "
        End If

        If plOrdem <> "" Then
            vSql = vSql & " ORDER BY " & plOrdem & " "
        End If
        rs = HSIS.BDConexao.Execute(vSql, , 0)
        If plLinhaBranca Then plObjeto.AddItem("")
        Do While Not rs.EOF
            vDescAux = ""
            ' The comparison is exact and on the whole value, so a description with extra text or
            ' different spacing matches no case and is skipped.
            Select Case rs.Fields("Descricao").Value
                Case "S-1030", _
                     "S-1035", _
                     "S-1040", _
                     "S-1050", _
                     "S-1060", _
                     "S-1080", _
                     "S-1250", _
                     "S-1295", _
                     "S-1300", _
                     "S-2221", _
                     "S-2245", _
                     "S-2250", _
                     "S-2260"


                    vDescAux = vDescAux & rs.Fields("Descricao").Value
                    If plCampoCod1 <> "" Then
                        vDescAux = vDescAux & Space(100 - Len6(vDescAux)) & rs.Fields("Cod1").Value
                    End If
                    If plCampoCod2 <> "" Then
                        vDescAux = vDescAux & Space(200 - Len6(vDescAux)) & rs.Fields("Cod2").Value
                    End If
                    plObjeto.AddItem(vDescAux)
            End Select
            ' MoveNext sits outside the Select Case so that skipped rows still advance the loop
            ' and it cannot stall.
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        Exit Sub

L_Exit:
        If rs Is Nothing Then
        Else
            rs.Close()
        End If
        rs = Nothing
        Exit Sub
L_Err:
        Dim iRet As Short
        iRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga das Empresas CarregaCboGenerica30", 0)
        Resume L_Exit

    End Sub

    ''' <summary>
    ''' Returns tdpTipoDepDIRF for one dependent, found by person code and dependent number through
    ''' the join of DEPENDENTE and TIPO_DEPEND. It returns an empty string when no row matches or
    ''' when any error occurs. The error handler only resumes, with no message.
    ''' </summary>
    Public Function CR_f77RelDependDIRF(ByVal pCodPessoa As Integer, _
                                        ByVal pNroDep As Short) As String
        Dim rs As ADODB.Recordset
        Dim vSQL As String
        On Error GoTo L_Err


        CR_f77RelDependDIRF = ""

        vSQL = "SELECT tdpTipoDepDIRF" & _
                " FROM DEPENDENTE, TIPO_DEPEND "
        vSQL = vSQL & " WHERE depCodPessoa=" & pCodPessoa
        vSQL = vSQL & " AND depNroDepend=" & pNroDep
        vSQL = vSQL & " AND depTipoDepend=tdpTipoDepend"

        rs = HSIS.BDConexao.Execute(vSQL, , 0)
        ' Only the first matching row is read.
        If Not rs.EOF Then
            CR_f77RelDependDIRF = rs.Fields("tdpTipoDepDIRF").Value
        End If

' The success path falls through into L_Exit so that the recordset is closed in one place.
L_Exit:
        If rs Is Nothing Then
        Else
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L_Err:
        Resume L_Exit

    End Function

    ''' <summary>
    ''' Deletes the SIS_USUARIO_ESTACAO row for the user, station and module, but only when the
    ''' module option read through oFAD holds a nonzero number. It returns True only after the
    ''' delete has been executed.
    ''' </summary>
    Public Function CR_f77RemoveEntradaModulo(ByVal pUserID As String, _
                                              ByVal pNomeEstacao As String, _
                                              ByVal pNroModulo As Short) As Boolean

        On Error GoTo L_Err

        Dim vEspecifica As String
        Dim vNroEstacoes As Short = 0
        Dim vSql As String

        vSql = ""
        'Verifica a Partida
        oFAD.CR_fGetOpcaoModulo(9, 5, vEspecifica)
        If Trim(vEspecifica) <> "" Then
            If IsNumeric6(Trim(vEspecifica)) Then
                vNroEstacoes = Val(vEspecifica)
            End If
        End If

        ' Leaving here returns the default False. A caller cannot tell this skipped case from a
        ' failure.
        If vNroEstacoes = 0 Then
            Exit Function
        End If

        vSql = "DELETE FROM SIS_USUARIO_ESTACAO "
        ' The statement is written with $[...] and % markers and is run only as the text
        ' oSQL.CR_Traduz generates from it. The user ID is uppercased, as in
        ' CR_f77SalvaEntradaModulo, so the row written there matches the delete here.
        vSql = vSql & " WHERE Codigo=$[" & UCase(pUserID)
        vSql = vSql & "] AND Estacao=$[" & pNomeEstacao
        vSql = vSql & "] AND Modulo=%" & pNroModulo

        With oSQL
            ' When translation fails, error 1019 is shown with the translator message and the
            ' generated SQL, and the function returns False without touching the table.
            If .CR_Traduz(vSql, False) = True Then
                HSIS.BDConexao.Execute(.CR_SQLGerado)
            Else
                oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, 16, "RemoveEntradaModulo", 0)
                Exit Function
            End If
        End With

        Return True

L_Exit:
        Exit Function
L_Err:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "RemoveEntradaModulo", 0)
        CR_f77RemoveEntradaModulo = False
        Resume L_Exit

    End Function

    ''' <summary>
    ''' Registers a user/station/module entry in SIS_USUARIO_ESTACAO. It is skipped when the module
    ''' option gives 0 or the module number is 0. It first selects any existing row and builds an
    ''' INSERT only when none is found, then returns True after the second statement runs.
    ''' </summary>
    Public Function CR_f77SalvaEntradaModulo(ByVal pUserID As String, _
                                             ByVal pNomeEstacao As String, _
                                             ByVal pNroModulo As Short) As Boolean

        Dim rs As Recordset

        On Error GoTo L_Err

        Dim vSql As String
        Dim vEspecifica As String
        Dim vNroEstacoes As Short = 0

        vSql = ""
        vEspecifica = ""
        'Verifica a Partida
        oFAD.CR_fGetOpcaoModulo(9, 5, vEspecifica)
        If Trim(vEspecifica) <> "" Then
            If IsNumeric6(Trim(vEspecifica)) Then
                vNroEstacoes = Val(vEspecifica)
            End If
        End If
        If vNroEstacoes = 0 Then
            GoTo L_Exit
        End If
        ' Module 0 is never registered. Leaving here returns False, the same result as a skipped
        ' or failed call.
        If pNroModulo = 0 Then
            GoTo L_Exit
        End If

        vSql = "SELECT * FROM SIS_USUARIO_ESTACAO "
        vSql = vSql & " WHERE Codigo=$[" & UCase(pUserID)
        vSql = vSql & "] AND Estacao=$[" & pNomeEstacao
        vSql = vSql & "] AND Modulo=%" & pNroModulo

        With oSQL
            If .CR_Traduz(vSql, False) = True Then
                ' rs is assigned only here. The earlier jumps to L_Exit leave it Nothing, which
                ' the check at L_Exit allows for.
                rs = HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)
            Else
                oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, 16, "SalvaEntradaModulo", 0)
                GoTo L_Exit
            End If
        End With

        If rs.EOF Then
            ' The VALUES list relies on the table's column order: user code, station, then module.
            vSql = "INSERT INTO SIS_USUARIO_ESTACAO VALUES("
            vSql = vSql & "$[" & UCase(pUserID)
            vSql = vSql & "],$[" & pNomeEstacao
            vSql = vSql & "],%" & pNroModulo & ")"
        End If

        With oSQL
            If .CR_Traduz(vSql, False) = True Then
                HSIS.BDConexao.Execute(.CR_SQLGerado)
            Else
                oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, 16, "SalvaEntradaModulo", 0)
                GoTo L_Exit
            End If
        End With

        ' True is reached only after both statements ran without error or translation failure.
        CR_f77SalvaEntradaModulo = True

L_Exit:
        If rs Is Nothing Then
        Else
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L_Err:
        oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "SalvaEntradaModulo", 0)
        CR_f77SalvaEntradaModulo = False
        Resume L_Exit

    End Function
    ''' <summary>
    ''' Sets the CAGED unemployment-insurance flag and registration date on PESSOA_FIS_FUNC for one
    ''' person. The date column becomes NULL whenever pDtRegistro is not a valid date.
    ''' </summary>
    Public Function CR_f77SetComplementoCAGED(ByVal pCodPessoa As Integer, _
                                               ByVal pSegDesemprego As Short, _
                                               ByVal pDtRegistro As String) As Boolean

        On Error GoTo L_Err

        Dim vSql As String

        vSql = "UPDATE PESSOA_FIS_FUNC"

        CR_f77SetComplementoCAGED = False

        vSql = vSql & " SET pffCAGEDSegDesemprego = " & pSegDesemprego
        If IsDate6(pDtRegistro) Then
            ' The date literal comes from oLib.CR_FormatDataEdit with mvarTipoBanco, so its form
            ' follows the database type in use.
            vSql = vSql & ",pffCAGEDDtRegistro= " & oLib.CR_FormatDataEdit(pDtRegistro, mvarTipoBanco, "")
        Else
            vSql = vSql & ",pffCAGEDDtRegistro = NULL"
        End If
        ' No affected-row count is checked, so an unknown person code still returns True.
        vSql = vSql & " WHERE pffCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(vSql)

        Return True

L_Exit:
        Exit Function
L_Err:
        Dim iRet As Short
        iRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Complemento CAGED", 0)
        Resume L_Exit

    End Function

    Public Function CR_fVerifaCAGEDSegDes(ByVal pCodEmpresa As String, _
                                          ByVal pTipoPesquisa As Short) As Short
        '----------------------------------------------------------------------------------------------------------------
        'Objetivo:      .: Verifica se existem colaboradores com CAGED de seguro-desemprego pendente
        '               .:
        '----------------------------------------------------------------------------------------------------------------
        'Parâmetro(s):
        'pCodEmpresa:       Codigo da empresa
        'pTipoPesquisa:   1 - Apenas Verifica se Existe Algum Empregado com CAGED Pendente
        '                 2 - Verifica e Leva para Lista Detalhadamente os Empregados
        '----------------------------------------------------------------------------------------------------------------
        'Retornos:
        'Função:            (0) Não achou pendência
        '                   (1) Tem pendência
        '----------------------------------------------------------------------------------------------------------------
        'Arquivos:      .: MATRICULA_EXTERNA
        '               .: PESSOA_FIS_FUNC
        '----------------------------------------------------------------------------------------------------------------

        Dim rs As ADODB.Recordset
        Dim vSql As String
        Dim oResumo As CRResMgr80.CRGerenciadorResumos


        On Error GoTo L_Err

        ' Only the type 1 branch ever sets 1. The type 2 branch lists the employees but leaves the
        ' return value at 0.
        CR_fVerifaCAGEDSegDes = 0

        ' The report object is set up and its header lines written before the query runs, so they
        ' come first in the output. The crrnaUsarTitulo format is used with the title.
        If pTipoPesquisa = 2 Then
            'Define oResumo
            oResumo = New CRResMgr80.CRGerenciadorResumos
            With oResumo
                .CR_DirTemp = HSIS.DiretorioTemp
                .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.crrnaUsarTitulo
                .CR_NomeArquivo = "CAGEDSegDes"
                .CR_NroEstacao = HSIS.NroEstacao
                .CR_Titulo = "Relação de colaboradores"
                .CR_GravaTexto(HSIS.CodEmpresa & " - " & HSIS.NomeEmpresa)
                .CR_GravaTexto("Falta gerar o CAGED para os seguintes colaboradores:")
                .CR_GravaTexto("Arquivo: CAGEDSegDes")
                .CR_GravaTexto("*---------------------------------------")
            End With
        End If

        If pTipoPesquisa = 1 Then

            ' Type 1 only needs to know whether a row exists, so it selects a single column and
            ' tests EOF.
            vSql = "SELECT mteCodPessoa"
            vSql = vSql & " FROM MATRICULA_EXTERNA, PESSOA_FIS_FUNC"
            ' Doubling single quotes keeps a company code that contains a quote inside the string
            ' literal.
            vSql = vSql & " WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            vSql = vSql & " AND mteCodPessoa = pffCodPessoa"
            ' Both branches apply the same two conditions, mteUltSituacao other than '3' and
            ' pffCagedSegDesemprego = 2, so the yes/no check and the detailed list agree.
            vSql = vSql & " AND mteUltSituacao<>'3'"
            vSql = vSql & " AND pffCagedSegDesemprego=2"

            rs = HSIS.BDConexao.Execute(vSql, , 0)
            If Not rs.EOF Then
                CR_fVerifaCAGEDSegDes = 1
            Else
                CR_fVerifaCAGEDSegDes = 0
            End If

        Else
            ' The detailed branch also joins PESSOA_FUNC and PESSOA_PESS to get lotação and person
            ' type, ordered by branch and then by name.
            vSql = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, mteNomeExtenso, pfuCodLotacao, pesTipoPessoa, pfuDtTerminoContrato, pfuDtTermProrrogContr"
            vSql = vSql & " FROM MATRICULA_EXTERNA,  PESSOA_FUNC, PESSOA_PESS, PESSOA_FIS_FUNC "
            vSql = vSql & " WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            vSql = vSql & " AND mteCodPessoa = pfuCodPessoa"
            vSql = vSql & " AND mteCodPessoa = pesCodPessoa"
            vSql = vSql & " AND mteCodPessoa = pffCodPessoa"
            vSql = vSql & " AND mteUltSituacao<>'3'"
            vSql = vSql & " AND pffCagedSegDesemprego=2"
            vSql = vSql & " ORDER BY mteNroFilial, mteNomeExtenso ASC"

            rs = HSIS.BDConexao.Execute(vSql, , 0)
            ' The report is shown only when at least one row is found. With no rows nothing is
            ' displayed.
            If Not rs.EOF Then
                Do While Not rs.EOF

                    ' Each line reads "Fil.: <branch> <registration> <type>-<name> (Lot.:
                    ' <lotação>)". The branch is formatted with "0000" and the registration with
                    ' "@@@@@@@@@@" through Format6.
                    oResumo.CR_GravaTexto("Fil.: " & Format6(rs.Fields("mteNroFilial").Value, "0000", 0, 0) & Space(1) & Format6(rs.Fields("mteNroMatrExterno").Value, "@@@@@@@@@@", 0, 0) & " " & rs.Fields("pesTipoPessoa").Value & "-" & rs.Fields("mteNomeExtenso").Value & " (Lot.: " & rs.Fields("pfuCodLotacao").Value & ")")
                    rs.MoveNext()

                Loop
                oResumo.CR_ExibeResumo(True)
            End If

        End If

L_Exit:
        If rs Is Nothing Then
        Else
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L_Err:
        ' On error the result is 0, the same value as "no pending", and the error goes to
        ' CR_TrataErros with no message box flag.
        CR_fVerifaCAGEDSegDes = 0
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Contratos a Vencer")
        Resume L_Exit
    End Function

    ''' <summary>
    ''' Writes the end date of a disabled employee's job stability to PESSOA_FISICA for one person.
    ''' For example, "" or "abc" fails IsDate6 and clears the column to NULL.
    ''' </summary>
    Public Function CR_f77SetEstabilidadePCD(ByVal pCodPessoa As Integer, _
                                           ByVal pEstabilidadePCD As String) As Boolean

        On Error GoTo L_Err

        'Rotina que grava a data do fim da estabilidade do portador de deficiência
        Dim vSql As String

        vSql = "UPDATE PESSOA_FISICA"

        CR_f77SetEstabilidadePCD = False

        If IsDate6(pEstabilidadePCD) Then
            ' The literal is formatted for the current database type through
            ' oLib.CR_FormatDataEdit, as in CR_f77SetComplementoCAGED.
            vSql = vSql & " SET pfiEstabilidadePCD = " & oLib.CR_FormatDataEdit(pEstabilidadePCD, mvarTipoBanco, "")
        Else
            vSql = vSql & " SET pfiEstabilidadePCD = NULL"
        End If
        ' As in the CAGED update, no row count is checked, so True is returned even when no person
        ' matches.
        vSql = vSql & " WHERE pfiCodPessoa = " & pCodPessoa

        HSIS.BDConexao.Execute(vSql)

        Return True

L_Exit:
        Exit Function
L_Err:
        Dim iRet As Short
        iRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Estabilidade PCD", 0)
        Resume L_Exit

    End Function

    '****************************************************************************************
    'OBJETIVO:      Buscar o Nro de uma vaga para uma pessoa.
    '               É necessário que a pessoa tenha se candidatado para a vaga
    '****************************************************************************************
    'Parâmetro(s)   .: pCodEmpresa - Codigo da Empresa da Pessoa
    '               :  pCodPessoa - Pessoa que se candidatou para a Vaga
    '****************************************************************************************
    'Retorno(s):    .: Nro da Vaga Ocupando
    '               :  pNroVagaRet = 0 - a Pessoa não está Ocupando
    '               :  pNroVagaRet = Nro da vaga
    '****************************************************************************************
    'Arquivos:      .: CES_QL_VAGA
    '               :  CES_QL_VAGA_OCUPACAO
    '****************************************************************************************
    Public Function CR_f77VagaQuadroVagasBuscaVagaOcupante(ByVal pCodEmpresa As String, _
                                                ByVal pCodPessoa As Integer, _
                                                ByRef pNroVagaRet As Integer, _
                                                Optional ByRef pNroRequisicao As Integer = 0) As Boolean

        Dim rs As Recordset
        Dim vSql As String

        On Error GoTo L_Err

        ' Runs two queries. The first finds the person's most recent occupied vacancy, and the
        ' second checks that this person is still the latest occupant of that vacancy.
        vSql = "SELECT VO.NroVaga FROM CES_QL_VAGA_OCUPACAO VO, CES_QL_VAGA VA"

        ' True is set at the start, and only the error handler changes it to False. Finding no
        ' vacancy still returns True, with pNroVagaRet set to 0.
        CR_f77VagaQuadroVagasBuscaVagaOcupante = True

        vSql = vSql & " WHERE VO.CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"
        vSql = vSql & " AND VO.CodPessoa=" & pCodPessoa
        vSql = vSql & " AND VO.CodEmpresa=VA.CodEmpresa"
        vSql = vSql & " AND VO.NroVaga=VA.NroVaga"
        ' Only vacancies flagged Ocupada = 1 count.
        vSql = vSql & " AND VA.Ocupada=1"

        ' The requisition filter is added only when HSIS.CustomID equals that value and
        ' pNroRequisicao is nonzero. With the default 0 the filter is left out.
        Select Case HSIS.CustomID

            Case "SELVENO0085"
                If pNroRequisicao <> 0 Then
                    vSql = vSql & " AND VO.NroRequisicao=" & pNroRequisicao
                End If

            Case Else

        End Select

        ' Descending order makes the first row the most recent occupation.
        vSql = vSql & " ORDER BY VO.DataOcupacao DESC"

        rs = HSIS.BDConexao.Execute(vSql, , 0)

        If rs.EOF Then
            pNroVagaRet = 0
        Else
            pNroVagaRet = rs.Fields("NroVaga").Value
            ' For example, person 10 once occupied vacancy 5 and person 22 occupied it later. The
            ' latest CodPessoa is 22, which differs from 10, so pNroVagaRet goes back to 0.
            vSql = "SELECT CodPessoa FROM CES_QL_VAGA_OCUPACAO"
            vSql = vSql & " WHERE CodEmpresa='" & Replace(pCodEmpresa, "'", "''") & "'"

            vSql = vSql & " AND NroVaga=" & pNroVagaRet
            Select Case HSIS.CustomID
                Case "SELVENO0085"
                    If pNroRequisicao <> 0 Then
                        vSql = vSql & " AND NroRequisicao=" & pNroRequisicao
                    End If

                Case Else

            End Select
            vSql = vSql & " ORDER BY DataOcupacao DESC"

            ' The first recordset is closed before rs is reassigned. L_Exit closes the second one.
            rs.Close()
            rs = Nothing
            rs = HSIS.BDConexao.Execute(vSql, , 0)
            If Not rs.EOF Then
                If rs.Fields("CodPessoa").Value <> pCodPessoa Then
                    pNroVagaRet = 0
                End If
            Else
                pNroVagaRet = 0
            End If
        End If

' Both the success path and the error path end here, so whichever recordset rs holds is closed.
L_Exit:
        If rs Is Nothing Then
        Else
            rs.Close()
        End If
        rs = Nothing

        Exit Function
L_Err:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "BuscaVagaOcupante")
        CR_f77VagaQuadroVagasBuscaVagaOcupante = False
        Resume L_Exit

    End Function

End Class
