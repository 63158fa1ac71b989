' Looks up personnel reference data through the shared ADO connection CR77LibLogin.HSIS.BDConexao:
' a person's lotação, both current and from its history, the edit mask for a field, external
' registration numbers, the mão de obra linked to a lotação, and the names of banks, agencies,
' areas and cost centres. Each method builds a SQL string, runs it, reads the first row or walks
' the rows, and closes the recordset in a shared exit block. Failures become sentinel results: "",
' False, 0, 1 or -1, with outputs reset. Some methods report the error through oErr.CR_TrataErros,
' and those using On Error Resume Next skip it silently. CR_fGetLotHistPessoa and
' CR_fGetLotProxHist use the same date as opposite bounds, so together they give the entry in
' force on a date and the date of the next change. CR_fGetMatrOuPessoa also leaves the matched
' name in the shared field mvarNomePessoa.
Partial Class o77CRLib

    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetLotacaoPessoa
    ' Purpose   : Busca Lotação do Colaborador - CD_Pessoa_Func
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetLotacaoPessoa(ByVal pCodPessoa As Integer, _
                        ByVal pEmp As String, _
                        ByRef pCodLot As String, ByRef pNomeLot As String) As Boolean
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        ' The outputs are cleared first, so a person with no matching row comes back with empty
        ' code and name and still returns True; False marks only the error path.
        CR_fGetLotacaoPessoa = False
        pCodLot = ""
        pNomeLot = ""

        mSQL = "SELECT lotCodLotacao, lotDenominacao "
        mSQL = mSQL & " FROM PESSOA_FUNC, LOTACAO "
        mSQL = mSQL & " WHERE pfuCodLotacao=lotCodLotacao"
        ' Text values go in as quoted literals with each single quote doubled, so O'X becomes O''X
        ' and stays one literal; the numeric person code is concatenated as is.
        mSQL = mSQL & " AND lotCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND pfuCodPessoa = " & pCodPessoa

        ' Only the first row is read, so if the join returns several rows for the person the rest
        ' are ignored.
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If Not rs.EOF Then
            pCodLot = rs.Fields("lotCodlotacao").Value
            pNomeLot = rs.Fields("lotDenominacao").Value
        End If

        CR_fGetLotacaoPessoa = True

' The exit block is reached both by falling through on success and by Resume from the error
' handler, so the recordset is closed on both paths.
TrataSaida:
        ' The TypeOf test skips Close when Execute failed and rs was never assigned.
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If

        rs = Nothing

        Exit Function

TrataErro:
        ' Reports the failure with ErrorToString() text, then resets both outputs so the caller
        ' never gets a code without its name.
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Lotação do Coloaborador")

        pCodLot = ""
        pNomeLot = ""
        CR_fGetLotacaoPessoa = False
        ' Resume clears the pending error and continues at the cleanup label instead of leaving
        ' with the recordset still open.
        Resume TrataSaida

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetLotHistPessoa
    ' Purpose   : Busca Lotação do Colaborador na tabela de histórico de lotação - CD_Hist_Lotacao
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetLotHistPessoa(ByVal pCodPessoa As Integer, _
                        ByVal pDataF As String, _
                        ByRef pCodLot As String, _
                        ByRef pNomeLot As String, _
                        ByRef pDataHist As String) As Boolean

        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        ' The company filter below comes from CR77Lib.P_EmpLotac, not from a parameter, so every
        ' caller is held to that company.
        CR_fGetLotHistPessoa = False
        pCodLot = ""
        pNomeLot = ""
        pDataHist = ""

        mSQL = "SELECT hltDataEntrada,hltCodLotacao,lotDenominacao "
        mSQL = mSQL & " FROM HIST_LOTACAO,LOTACAO "
        mSQL = mSQL & " WHERE hltCodLotacao=lotCodLotacao"
        mSQL = mSQL & " AND lotCodEmpresa='" & Replace(CR77Lib.P_EmpLotac, "'", "''") & "'"
        mSQL = mSQL & " AND hltCodPessoa = " & pCodPessoa
        ' CR_FormatData renders pDataF in the syntax of the database class in BDClasse. The <=
        ' comparison includes an entry made on the date itself.
        mSQL = mSQL & " AND hltDataEntrada <= " & oLib.CR_FormatData(pDataF, CR77LibLogin.HSIS.BDClasse)

        ' With descending order the first row is the latest entry on or before pDataF. Example:
        ' entries on day 1 and day 10, pDataF day 7, returns the day 1 entry; pDataF day 10
        ' returns the day 10 entry.
        mSQL = mSQL & " ORDER BY hltDataEntrada DESC"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If Not rs.EOF Then
            pCodLot = rs.Fields("hltCodLotacao").Value
            pNomeLot = rs.Fields("lotDenominacao").Value
            ' pDataHist receives the field value converted to String, so its text form depends on
            ' that conversion, not on CR_FormatData.
            pDataHist = rs.Fields("hltDataEntrada").Value
        End If

        CR_fGetLotHistPessoa = True

TrataSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If

        rs = Nothing

        Exit Function

TrataErro:
        ' Same reset as the current-lotação lookup, but the report uses Err.Description.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Lotação do Colaborador")

        pCodLot = ""
        pNomeLot = ""
        pDataHist = ""
        CR_fGetLotHistPessoa = False
        Resume TrataSaida

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetLotProxHist
    ' Purpose   : Busca próxima data na tabela de histórico de lotação - CD_Hist_Lotacao
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetLotProxHist(ByVal pCodPessoa As Integer, _
                        ByVal pDataF As String, _
                        ByRef pDataHist As String) As Boolean

        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        CR_fGetLotProxHist = False
        pDataHist = ""

        ' There is no join to LOTACAO and no company filter here, so any later history entry of
        ' the person counts.
        mSQL = "SELECT hltDataEntrada "
        mSQL = mSQL & " FROM HIST_LOTACAO "
        mSQL = mSQL & " WHERE"
        mSQL = mSQL & " hltCodPessoa = " & pCodPessoa
        ' Strict > excludes an entry on pDataF itself, the opposite bound of the <= in
        ' CR_fGetLotHistPessoa. Example: entries on day 1 and day 10, pDataF day 7 gives day 10;
        ' pDataF day 10 gives the entry after that, if any.
        mSQL = mSQL & " AND hltDataEntrada > " & oLib.CR_FormatData(pDataF, CR77LibLogin.HSIS.BDClasse)

        ' Ascending order makes the first row the nearest later change. True with an empty
        ' pDataHist means the lotação has not changed since pDataF.
        mSQL = mSQL & " ORDER BY hltDataEntrada ASC"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If Not rs.EOF Then
            pDataHist = rs.Fields("hltDataEntrada").Value
        End If

        CR_fGetLotProxHist = True

TrataSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If

        rs = Nothing

        Exit Function

TrataErro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Próxima Lotação do Colaborador")

        CR_fGetLotProxHist = False
        Resume TrataSaida

    End Function

    ''' <summary>
    ''' Returns 0 when a mask was found and 1 otherwise. Under On Error Resume Next a failing
    ''' statement is skipped, so errors also end as 1 with empty outputs unless a row was already
    ''' read.
    ''' </summary>
    Public Function CR_fGetMascEdicao(ByVal pNMasc As Short, _
                        ByVal pCrit As String, _
                        ByRef pMascara As String, _
                        ByRef pFormato As String) As Short

        Dim rs As ADODB.Recordset
        Dim rsbco As ADODB.Recordset
        Dim mSQL As String = ""
        Dim pCodBco76 As String = ""

        On Error Resume Next
        ' 1 is the default not-found result; it becomes 0 only where a MASCARA_EDICAO row is read.
        CR_fGetMascEdicao = 1
        pFormato = ""
        pMascara = ""

        mSQL = "SELECT masEdicaoFormat, masEdicaoMask FROM MASCARA_EDICAO "
        mSQL = mSQL & " WHERE masNroCampo=" & pNMasc
        mSQL = mSQL & " AND masCampoDesemp='" & Replace(pCrit, "'", "''") & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
        ' With Resume Next a failed Execute leaves rs unset, so control goes straight to cleanup.
        If rs Is Nothing Then GoTo TrataSaida

        ' The direct match on field number plus criterion is tried first; the bank-agency fallback
        ' runs only when it finds nothing.
        If Not rs.EOF Then
            CR_fGetMascEdicao = 0
            pFormato = rs.Fields("masEdicaoFormat").Value
            pMascara = rs.Fields("masEdicaoMask").Value
        Else
            ' The fallback applies only to mask numbers 1, 2 and 3; any other number with no
            ' direct match returns 1.
            Select Case pNMasc
                Case 1, 2, 3
                    ' CODIGO BACEN
                    pCodBco76 = CR_f76GetNroBanco(pCrit) ' SELECIONA O CODIGO PRETRCB76 BASEADO NO CODIGOBACEN

                    ' Lists the agency codes of the translated bank code in a fixed order, so the
                    ' fallback always tries them in the same sequence.
                    mSQL = "SELECT bcoCodBancoAgencia FROM BANCO_AGENCIA WHERE bcoCodBanco = '" & Replace(pCodBco76, "'", "''") & "'"
                    mSQL = mSQL & " ORDER BY bcoCodBancoAgencia "
                    ' The first recordset is closed before rs is reused for the agency query.
                    rs.Close()
                    rs = Nothing
                    rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
                    Dim n As Short = 0
                    ' The TypeOf test ends the loop when the agency query produced no recordset.
                    Do While TypeOf rs Is ADODB.Recordset AndAlso Not rs.EOF
                        n += 1
                        ' At most ten agencies are tried: the counter reaches 11 on the eleventh
                        ' row and the loop stops with 1. Example: if the only mask is on the
                        ' twelfth agency, the result is 1.
                        If n = 11 Then
                            CR_fGetMascEdicao = 1
                            Exit Do
                        End If
                        mSQL = "SELECT masEdicaoFormat, masEdicaoMask FROM MASCARA_EDICAO "
                        mSQL = mSQL & " WHERE masNroCampo=" & pNMasc
                        ' Each trimmed agency code is used as the criterion, so a mask stored for
                        ' an agency is returned for the whole bank.
                        mSQL = mSQL & " AND masCampoDesemp ='" & Replace(Trim(rs.Fields("bcoCodBancoAgencia").Value), "'", "''") & "'" ' FAZ A BUSCA PARA TERMOS A MESMA SAIDA
                        ' The previous agency's recordset is closed before the next query reuses
                        ' rsbco.
                        If TypeOf rsbco Is ADODB.Recordset Then
                            rsbco.Close()
                        End If
                        rsbco = Nothing
                        rsbco = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
                        ' The first agency that has a mask wins: the result becomes 0 and the loop
                        ' ends without MoveNext.
                        If TypeOf rsbco Is ADODB.Recordset AndAlso Not rsbco.EOF Then
                            CR_fGetMascEdicao = 0
                            pFormato = rsbco.Fields("masEdicaoFormat").Value
                            pMascara = rsbco.Fields("masEdicaoMask").Value
                            Exit Do
                        End If
                        rs.MoveNext()
                    Loop
            End Select
        End If

' Reached by falling through and by the GoTo above; both recordsets are closed when they exist.
TrataSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing

        If TypeOf rsbco Is ADODB.Recordset Then
            rsbco.Close()
        End If

        rsbco = Nothing
    End Function

    ''' <summary>
    ''' Runs the same agency fallback as CR_fGetMascEdicao, but uses pCrit directly as the bank
    ''' code, skips the direct lookup and the code translation, and applies to any mask number.
    ''' Returns 0 found, 1 not found.
    ''' </summary>
    Public Function CR_fGetMascEdicaoCodBcoBacen(ByVal pNMasc As Short, _
                        ByVal pCrit As String, _
                        ByRef pMascara As String, _
                        ByRef pFormato As String) As Short

        Dim rs As ADODB.Recordset
        Dim rsbco As ADODB.Recordset
        Dim mSQL As String = ""
        Dim wCodBco76 As String = ""

        On Error Resume Next
        CR_fGetMascEdicaoCodBcoBacen = 1
        pFormato = ""
        pMascara = ""

        wCodBco76 = pCrit

        mSQL = "SELECT bcoCodBancoAgencia FROM BANCO_AGENCIA WHERE bcoCodBanco = '" & Replace(wCodBco76, "'", "''") & "'"
        mSQL = mSQL & " ORDER BY bcoCodBancoAgencia "
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
        Dim n As Short = 0
        Do While Not rs.EOF
            n += 1
            ' Same limit of ten agencies tried as in CR_fGetMascEdicao.
            If n = 11 Then
                CR_fGetMascEdicaoCodBcoBacen = 1
                Exit Do
            End If
            mSQL = "SELECT masEdicaoFormat, masEdicaoMask FROM MASCARA_EDICAO "
            mSQL = mSQL & " WHERE masNroCampo=" & pNMasc
            mSQL = mSQL & " AND masCampoDesemp ='" & Replace(Trim(rs.Fields("bcoCodBancoAgencia").Value), "'", "''") & "'" ' FAZ A BUSCA PARA TERMOS A MESMA SAIDA
            rsbco = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
            ' The first agency with a row for pNMasc fills both outputs and ends the search.
            If Not rsbco.EOF Then
                CR_fGetMascEdicaoCodBcoBacen = 0
                pFormato = rsbco.Fields("masEdicaoFormat").Value
                pMascara = rsbco.Fields("masEdicaoMask").Value
                Exit Do
            End If
            rs.MoveNext()
        Loop

        ' Closes both recordsets once the loop ends, whether by a match, the limit or the last
        ' row.
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing

        If TypeOf rsbco Is ADODB.Recordset Then
            rsbco.Close()
        End If

        rsbco = Nothing
    End Function

    ' MATRICULA EXTERNA CST0170

    Public Function CR_fGetMatrExterna(ByVal pCodPessoa As Integer) As Integer
        ' Returns the external registration number of the person, or 0 when there is none or any
        ' error occurs, so callers cannot tell the two cases apart.
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        mSQL = "SELECT * FROM MATRICULA_EXTERNA"
        mSQL = mSQL & " WHERE mteCodPessoa = " & pCodPessoa

        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If rs.EOF Then
            CR_fGetMatrExterna = 0
        Else
            ' With no ORDER BY, a person with several rows gets whichever row the provider returns
            ' first.
            CR_fGetMatrExterna = rs.Fields("mteNroMatrExterno").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If

        rs = Nothing
        Exit Function

TrataErro:
        CR_fGetMatrExterna = 0
        Resume TrateSaida
    End Function
    Public Function CR_fGetMatrInicial(ByVal pEmp As String, _
                           ByVal pFilCh As Short, _
                           ByVal pFilial As Short, _
                           ByVal pCdAgr As String, _
                           ByVal pCand As Short, _
                           ByVal pDemit As Boolean) As Integer

        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        ' MIN always yields one row, and it holds NULL when nothing matches, so the IsDBNull
        ' branch is the usual not-found path.
        mSQL = "SELECT Min(mteNroMatrExterno) as M FROM MATRICULA_EXTERNA "
        mSQL = mSQL & " WHERE mteCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND mteNroFilialChave = " & pFilCh
        ' A pFilial of zero or less drops the filial filter and searches every filial under the
        ' key filial.
        If pFilial > 0 Then
            mSQL = mSQL & " AND mteNroFilial = " & pFilial
        End If
        mSQL = mSQL & " AND mteCodAgrupMatr = '" & Replace(pCdAgr, "'", "''") & "'"
        mSQL = mSQL & " AND mteCandidato =" & pCand
        ' Unless pDemit is True, rows whose last situation is '3' are left out of the minimum.
        If Not pDemit Then
            mSQL = mSQL & " AND mteUltSituacao<>'3'"
        End If
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
        ' Returns 1 when nothing matches, -1 on error, otherwise the lowest number. Example:
        ' numbers 105, 102 and 230 give 102.
        If rs.EOF Then
            CR_fGetMatrInicial = 1
        ElseIf IsDBNull(rs.Fields("M").Value) Then
            CR_fGetMatrInicial = 1
        Else
            CR_fGetMatrInicial = rs.Fields("M").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If

        rs = Nothing
        Exit Function

TrataErro:
        CR_fGetMatrInicial = -1
        Resume TrateSaida

    End Function

    ''' <summary>
    ''' Returns -1 when nothing matches or an error occurs. On success it also writes the row's full
    ''' name to mvarNomePessoa, which callers read after the call.
    ''' </summary>
    Function CR_fGetMatrOuPessoa(ByVal pCodEmpr As String, _
                                ByVal pFilialChave As Short, _
                                ByVal pCodAgr As String, _
                                ByVal pCand As Short, _
                                ByVal pCodPesq As Long, _
                                ByVal pTipo1 As Short, _
                                ByRef ptipo2 As Short) As Integer
        ' Função genérica que retorna tanto código de pessoa quanto de matrícula
        ' basta indicar qual a saída no parâmetro ptipo2
        '
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        ' For custom ID CST0007 with search type 5, PESSOA_PESS and TIPO_PESSOA are joined in, and
        ' the grouping filter uses the person type's tppCodEspAgrupMatr instead of the row's
        ' mteCodAgrupMatr.
        If mvarCustomID = "CST0007" And pTipo1 = 5 Then
            mSQL = "SELECT MATRICULA_EXTERNA.* FROM MATRICULA_EXTERNA, PESSOA_PESS, TIPO_PESSOA"
            ' When P_InsControleMatricula is 1 the company is always filtered. Otherwise type 5
            ' searches across all companies and other types filter by company.
            If P_InsControleMatricula = 1 Then
                mSQL = mSQL & " WHERE mteCodEmpresa = '" & Replace(pCodEmpr, "'", "''") & "' AND"
            Else
                If pTipo1 = 5 Then
                    mSQL = mSQL & " WHERE"
                Else
                    mSQL = mSQL & " WHERE mteCodEmpresa = '" & Replace(pCodEmpr, "'", "''") & "' AND"
                End If
            End If
            ' Every WHERE branch above ends in WHERE or AND, so the next condition is appended
            ' without a connector.
            mSQL = mSQL & " mteCodPessoa = pesCodPessoa"
            mSQL = mSQL & " AND pesTipoPessoa = tppCodTipoPessoa"
            mSQL = mSQL & " AND mteNroFilialChave = " & pFilialChave
            If P_InsMatriculaPorAgrupamento = 1 Then
                mSQL = mSQL & " AND tppCodEspAgrupMatr='" & Replace(pCodAgr, "'", "''") & "'"
            End If
        Else
            mSQL = "SELECT * FROM MATRICULA_EXTERNA "
            If P_InsControleMatricula = 1 Then
                mSQL = mSQL & " WHERE mteCodEmpresa = '" & Replace(pCodEmpr, "'", "''") & "' AND"
            Else
                If pTipo1 = 5 Then
                    mSQL = mSQL & " WHERE"
                Else
                    mSQL = mSQL & " WHERE mteCodEmpresa = '" & Replace(pCodEmpr, "'", "''") & "' AND"
                End If
            End If
            mSQL = mSQL & " mteNroFilialChave = " & pFilialChave
            If P_InsMatriculaPorAgrupamento = 1 Then
                mSQL = mSQL & " and mteCodAgrupMatr = '" & Replace(pCodAgr, "'", "''") & "'"
            End If
        End If

        ' pTipo1 picks the key: 1, 3 and 5 search by external number, 2 and 4 by person code, and
        ' 3 and 4 also exclude situation '3'. Any other value adds no key, and the first row of
        ' the filtered set is used.
        Select Case pTipo1
            Case 1, 5 ' Código de matrícula/ Número do crachá
                mSQL = mSQL & " and mteNroMatrExterno=" & pCodPesq
            Case 2 ' Código de pessoa
                mSQL = mSQL & " and mteCodPessoa=" & pCodPesq
            Case 3 ' Código de matrícula/ Número do crachá
                mSQL = mSQL & " and mteNroMatrExterno=" & pCodPesq
                mSQL = mSQL & " and mteUltSituacao<>'3'"
            Case 4 ' Código de pessoa e não demitido
                mSQL = mSQL & " and mteCodPessoa=" & pCodPesq
                mSQL = mSQL & " and mteUltSituacao<>'3'"
        End Select

        ' During an inclusion with admission approval on and pCand 0, only rows with candidate 1
        ' are excluded. Otherwise pCand 0 or 1 must match exactly, and pCand 2 or more adds no
        ' candidate filter.
        If I_AprovAdmissao = 1 And pCand = 0 And mvarInclusao = 1 Then ' INSERINDO COND/FUNC OU FUNC
            mSQL = mSQL & " and mteCandidato <> 1"
        ElseIf pCand < 2 Then
            mSQL = mSQL & " and mteCandidato =" & pCand
        End If
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
        If rs.EOF Then
            ' The shared name is cleared along with the -1 result, so a stale name from an earlier
            ' call is not left behind.
            CR_fGetMatrOuPessoa = -1
            mvarNomePessoa = ""
        Else
            ' ptipo2 equal to 1 returns the external number; any other value returns the person
            ' code. Example: pTipo1 4, pCodPesq 123, ptipo2 1 gives the number of person 123's
            ' active registration.
            If ptipo2 = 1 Then
                CR_fGetMatrOuPessoa = rs.Fields("mteNroMatrExterno").Value
            Else ' Quando é tipo 5 e pTipo2 indica que precisa gerar uma matrícula nova
                CR_fGetMatrOuPessoa = rs.Fields("mteCodPessoa").Value
            End If
            mvarNomePessoa = rs.Fields("mteNomeExtenso").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

TrataErro:
        CR_fGetMatrOuPessoa = -1
        Resume TrateSaida

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetMDOPessoa
    ' Purpose   : Busca Mão de Obra (Time) de uma Lotação
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetMDOPessoa(ByVal pEmp As String, _
                        ByVal pCodLot As String, _
                        ByRef pCodMDO As String, _
                        ByRef pDenomMDO As String) As Boolean

        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset
        Dim nVezes As Short

        On Error GoTo TrataErro

        CR_fGetMDOPessoa = False
        pCodMDO = ""
        pDenomMDO = ""

        ' Joins each lotação-to-MDO link with MAOOBRA to get the MDO name.
        mSQL = "SELECT * FROM LOTACAO_MDO, MAOOBRA"
        mSQL = mSQL & " WHERE "
        mSQL = mSQL & " lmoCodMaoObra = MAOOBRA.cadCodDetAssunto"
        mSQL = mSQL & " AND lmoCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND lmoCodLotacao = '" & Replace(pCodLot, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If Not rs.EOF Then
            nVezes = 0
            ' Every row is visited to count them; the outputs keep the values of the last row.
            Do While Not rs.EOF
                nVezes += 1
                ' Prefixing "" turns a Null field into an empty string instead of a conversion
                ' error.
                pCodMDO = "" & rs.Fields("lmoCodMaoObra").Value
                pDenomMDO = "" & rs.Fields("cadDenominacao").Value
                CR_fGetMDOPessoa = True
                rs.MoveNext()
            Loop
            ' One row yields its code and name. With several rows both outputs are cleared but the
            ' result stays True, so True with an empty code means several MDOs and False means
            ' none or an error.
            If nVezes > 1 Then ' Tem mais de uma MDO
                pCodMDO = ""
                pDenomMDO = ""
                CR_fGetMDOPessoa = True
            End If
        End If

TrataSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

TrataErro:
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Mão de Obra da Lotação")

        pCodMDO = ""
        pDenomMDO = ""
        CR_fGetMDOPessoa = False
        Resume TrataSaida

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetMDOValida
    ' Purpose   : Valida Mão de Obra (Time) de uma Lotação
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetMDOValida(ByVal pEmp As String, _
                        ByVal pCodLot As String, _
                        ByVal pCodMDO As String) As Boolean

        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        CR_fGetMDOValida = False

        mSQL = "SELECT * FROM LOTACAO_MDO, MAOOBRA"
        mSQL = mSQL & " WHERE lmoCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND lmoCodLotacao = '" & Replace(pCodLot, "'", "''") & "'"
        mSQL = mSQL & " AND lmoCodMaoObra = '" & Replace(pCodMDO, "'", "''") & "'"
        ' Unlike CR_fGetMDOPessoa, the join to MAOOBRA here is on lmoCodTime, so the link counts
        ' only when a MAOOBRA row matches that column.
        mSQL = mSQL & " AND lmoCodTime = cadCodDetAssunto"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        ' Any matching row makes the combination valid; the row's contents are not read.
        If Not rs.EOF Then
            CR_fGetMDOValida = True
        End If

TrataSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

TrataErro:
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Valida Mão de Obra da Lotação")
        CR_fGetMDOValida = False
        Resume TrataSaida

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetNomeAgencia
    ' Purpose   : Busca Nome da Agência Bancária
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetNomeAgencia(ByVal pCodBanco As String) As String
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        ' Resume Next skips any failing statement silently, so errors come back as the empty
        ' string set next.
        On Error Resume Next
        CR_fGetNomeAgencia = ""

        ' The key is the combined bank-agency code, the same one CR_fGetNomeBanco uses, so both
        ' names come from one BANCO_AGENCIA row.
        mSQL = "SELECT * FROM BANCO_AGENCIA WHERE bcoCodBancoAgencia = '" & Replace(pCodBanco, "'", "''") & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If Not rs.EOF Then
            CR_fGetNomeAgencia = rs.Fields("bcoNomeAgencia").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing
        mSQL = ""
        Exit Function

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetNomeBanco
    ' Purpose   : Busca Nome do Banco
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetNomeBanco(ByVal pCodBanco As String) As String
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error Resume Next
        CR_fGetNomeBanco = ""

        ' Same row as the agency lookup; only the bank-name column is returned.
        mSQL = "SELECT * FROM BANCO_AGENCIA WHERE bcoCodBancoAgencia = '" & Replace(pCodBanco, "'", "''") & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If Not rs.EOF Then
            CR_fGetNomeBanco = rs.Fields("bcoNomeBanco").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing
        mSQL = ""
        Exit Function

    End Function


    Public Function CR_fGetNomeBancoAtivo(ByVal pCodBanco As String) As String

        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error Resume Next
        CR_fGetNomeBancoAtivo = ""

        mSQL = "SELECT * FROM BANCO_AGENCIA WHERE bcoCodBancoAgencia = '" & Replace(pCodBanco, "'", "''") & "'"
        ' A bcoHabilitado of 0 or Null counts as active; any other value leaves the result "".
        mSQL = mSQL & " AND (bcoHabilitado = 0 OR bcoHabilitado Is Null)"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If Not rs.EOF Then
            CR_fGetNomeBancoAtivo = rs.Fields("bcoNomeBanco").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing
        mSQL = ""
        Exit Function

    End Function


    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetNomeCadArea
    ' Purpose   : Busca Nome / Denominação da Área
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetNomeCadArea(ByVal pEmp As String, _
                            ByVal pCodArea As String) As String
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        ' Returns "" both when no area matches and when an error occurs; nothing is reported.
        CR_fGetNomeCadArea = ""

        mSQL = "SELECT * FROM CAD_AREA "
        mSQL = mSQL & " WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " AND CodArea = '" & Replace(pCodArea, "'", "''") & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If Not rs.EOF Then
            ' Reads the Denominacao column of the first matching area.
            CR_fGetNomeCadArea = rs.Fields("Denominacao").Value
        End If

TrataSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If

        rs = Nothing

        Exit Function

TrataErro:
        CR_fGetNomeCadArea = ""
        Resume TrataSaida

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CR_fGetNomeCCusto
    ' Purpose   : Busca Nome do Centro de Custo
    '---------------------------------------------------------------------------------------
    '
    Public Function CR_fGetNomeCCusto(ByVal pEmp As String, _
                            ByVal pCodCCusto As String) As String
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro
        mSQL = "SELECT * FROM CENTRO_CUSTO "
        mSQL = mSQL & " WHERE ccuCodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
        mSQL = mSQL & " AND ccuCodCentroCusto = '" & Replace(pCodCCusto, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
        ' An empty string means no cost centre matched; errors also return "" through the handler.
        If rs.EOF Then
            CR_fGetNomeCCusto = ""
        Else
            CR_fGetNomeCCusto = rs.Fields("ccuDenominacao").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

TrataErro:
        CR_fGetNomeCCusto = ""
        Resume TrateSaida

    End Function

    Public Function CR_f77GetNomeCCustoDescr(ByVal pEmp As String, _
                                              ByVal pCodCCusto As String) As String
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        ' EMPRESA_DESCRITOR maps pEmp to the company that owns its cost centres. Example: a
        ' descriptor row for company A with dcrCodEmpCCusto B looks the code up among B's cost
        ' centres.
        mSQL = "SELECT * FROM CENTRO_CUSTO, EMPRESA_DESCRITOR "
        mSQL = mSQL & " WHERE dcrCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        mSQL = mSQL & " And dcrCodEmpCCusto = ccuCodEmpresa"
        mSQL = mSQL & " AND ccuCodCentroCusto = '" & Replace(pCodCCusto, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
        If rs.EOF Then
            CR_f77GetNomeCCustoDescr = ""
        Else
            ' The first matching row is used, since the join can return several.
            CR_f77GetNomeCCustoDescr = rs.Fields("ccuDenominacao").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If

        rs = Nothing
        Exit Function

TrataErro:
        CR_f77GetNomeCCustoDescr = ""
        Resume TrateSaida

    End Function

    Public Function CR_f77GetNomeCCusto(ByVal pEmp As String, _
                          ByVal pCodCCusto As String) As String
        Dim mSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        ' Same query and result rules as CR_fGetNomeCCusto: filtered by pEmp directly, with no
        ' descriptor mapping.
        mSQL = "SELECT * FROM CENTRO_CUSTO "
        mSQL = mSQL & " WHERE ccuCodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
        mSQL = mSQL & " AND ccuCodCentroCusto = '" & Replace(pCodCCusto, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL)

        If rs.EOF Then
            CR_f77GetNomeCCusto = ""
        Else
            ' "" on no match or error, otherwise the cost-centre denomination.
            CR_f77GetNomeCCusto = rs.Fields("ccuDenominacao").Value
        End If

TrateSaida:
        If TypeOf rs Is ADODB.Recordset Then
            rs.Close()
        End If

        rs = Nothing
        Exit Function

TrataErro:
        CR_f77GetNomeCCusto = ""
        Resume TrateSaida

    End Function

End Class
