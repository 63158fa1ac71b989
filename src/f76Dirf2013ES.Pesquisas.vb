' Looks up branch and company records in the database and stores the results in form-level fields
' and arrays that later processing uses. Branch lookups start with the form's company, sCodEmp.
' When the unification checkbox is ticked, they also search the companies in tbEmpUnif, one after
' another. The Short lookups return 0 on success and -1 on failure, and fPesqCgcCompl returns
' "-1". Each one closes its recordsets at the Libera label. Each passes runtime errors to
' oErr.CR_TrataErros, which decides whether to retry, skip or fail. The remaining handlers react
' to option clicks, picklist results, focus changes and form unload.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f76Dirf2013ES
    Inherits VBLibrary.VB6Form

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        ' Errors are ignored so that cleanup still runs to the end when a recordset was never
        ' opened or is already closed.
        On Error Resume Next

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Switches the current drive back to HSIS.Drive.
        ChDrive(HSIS.Drive)

        dsethea.Close()
        dsethea = Nothing
        dsetdet.Close()
        dsetdet = Nothing
        Sql = ""

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        ' Lowers the shared I_ProcGeracaoAtivo counter by one each time the form unloads.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1

    End Sub

    ''' <summary>
    ''' Returns the CNPJ or CPF of branch PNroFilial, or "-1" when the branch is not found in any
    ''' searched company or an error occurs. PNroFilial is concatenated into the SQL without quotes,
    ''' so it must be numeric.
    ''' </summary>
    Private Function fPesqCgcCompl(ByRef PNroFilial) As String
        Dim sSql As String
        Dim errRetorno As Short
        Dim i As Short
        Dim sCodEmp As String
        Dim dsetFil As ADODB.Recordset

        On Error GoTo TrataErro

        fPesqCgcCompl = ""
        ' Cleared on every call so a caller never sees the previous branch's type. It stays "" on
        ' the EFD path, which does not set it.
        tipoFilial = ""
        sCodEmp = Me.sCodEmp
        i = 0
' The GoTo at the end of the unification loop jumps back here to rerun the query with the next
' company code.
ProximaEmpresa:
        sSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "' and  filNroFilial = " & PNroFilial
        dsetFil = HSIS.BDConexao.Execute(sSql, , 0)
        With dsetFil
            If .EOF Then
                '
                'Se não foi encontrado no cadastro de filiais
                'a da empresa principal procura na das empresas do vetor tbEmpUnif (array)
                '
                If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                    MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmp & "-" & PNroFilial, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Crítica")
                    fPesqCgcCompl = "-1"
                    GoTo Libera
                Else
                    ' The loop body runs at most once per pass because it jumps back to
                    ' ProximaEmpresa, while i keeps its value between passes. With UBound 3 the
                    ' order is: main company, then tbEmpUnif(1), (2) and (3). After that, i + 1
                    ' exceeds the bound, the body is skipped, and the message names the last
                    ' company tried.
                    For i = i + 1 To UBound6(tbEmpUnif, 1)
                        sCodEmp = tbEmpUnif(i)
                        GoTo ProximaEmpresa
                    Next i
                    MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmp & "-" & PNroFilial, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Crítica")
                    fPesqCgcCompl = "-1"
                    GoTo Libera
                End If
            Else
                ' For EFD, the company type decides the field: "1" reads filCGCCompleto, anything
                ' else reads filCPFNumero. Otherwise the choice depends on which field holds data.
                If Me.opTpProc(0).Value = True Then 'EFD
                    If Trim(Me.sTpEmpresa) = "1" Then
                        fPesqCgcCompl = .Fields("filCGCCompleto").Value
                    Else
                        fPesqCgcCompl = .Fields("filCPFNumero").Value
                    End If
                Else
                    ' A null or blank filCGCCompleto falls back to filCPFNumero and marks
                    ' tipoFilial "2". A filled value marks it "1".
                    If Not IsDBNull(.Fields("filCGCCompleto").Value) Then
                        If Trim(.Fields("filCGCCompleto").Value) <> "" Then
                            fPesqCgcCompl = .Fields("filCGCCompleto").Value
                            tipoFilial = "1"
                        Else
                            fPesqCgcCompl = .Fields("filCPFNumero").Value
                            tipoFilial = "2"
                        End If
                    Else
                        fPesqCgcCompl = .Fields("filCPFNumero").Value
                        tipoFilial = "2"
                    End If
                End If
            End If
        End With

Libera:
        If Not dsetFil Is Nothing Then dsetFil.Close()
        dsetFil = Nothing
        sSql = ""

        Exit Function

TrataErro:

        ' A return of 4 retries the failing statement and 5 continues after it. Any other value
        ' makes the result "-1" and releases the recordset.
        errRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaCgcFilial: " & PNroFilial)
        Select Case errRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqCgcCompl = "-1"
        Resume Libera

    End Function

    ''' <summary>
    ''' Fills the form-level name, address and phone fields for branch PNroFilial. The company
    ''' search order is the same as in fPesqCgcCompl. Returns 0 on success and -1 on a missing
    ''' branch, a badly formatted phone or fax, or an error.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial) As Short
        Dim sSql As String
        Dim errRetorno As Short
        Dim i As Short
        Dim dsetFil As ADODB.Recordset

        On Error GoTo TrataErro

        ' Placeholders are set first, so the fields hold " " or "0" when the lookup fails before
        ' reaching them.
        nomeFilial = " "
        cpfRespCNPJ = " "
        rua = " "
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cidade = " "
        estado = " "
        dddtelef = "0"
        Telefone = "0"
        Fax = "0"

        Dim sTelefone As String, sFax As String
        Dim sCodEmp As String

        sTelefone = ""
        sFax = ""
        sCodEmp = Me.sCodEmp
        i = 0
ProximaEmpresa:

        sSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        sSql = sSql & " AND filNroFilial = " & PNroFilial

        dsetFil = HSIS.BDConexao.Execute(sSql, , 0)
        With dsetFil
            If .EOF Then
                '
                'Se não foi encontrado no cadastro de filiais
                'a da empresa principal procura na das empresas do vetor tbEmpUnif (array)
                '
                If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                    MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmp & "-" & PNroFilial, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Crítica")
                    fPesqFil = -1
                    GoTo Libera
                Else
                    For i = i + 1 To UBound6(tbEmpUnif, 1)
                        sCodEmp = tbEmpUnif(i)
                        GoTo ProximaEmpresa
                    Next i
                    MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmp & "-" & PNroFilial, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Crítica")
                    fPesqFil = -1
                    GoTo Libera
                End If
            Else
                nomeFilial = Trim(.Fields("filNomeFilial").Value)
                cpfRespCNPJ = Trim(.Fields("filCPFNumero").Value)
                ' The street text is the description returned for the TPLOGRAD code, followed by
                ' the street name. Prefixing "" turns a null code into an empty string.
                rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & .Fields("filCodTipoLogradouro").Value, 0)
                rua = rua & " " & .Fields("filEndRua").Value
                numero = .Fields("filEndNumero").Value
                complem = .Fields("filEndComplem").Value
                bairro = .Fields("filEndBairro").Value
                cep = .Fields("filEndCEP").Value
                cidade = .Fields("filEndCidade").Value
                estado = .Fields("filEndEstado").Value

                ' The phone must be stored as "area-number", split at the first hyphen. For
                ' example, "27-33334444" gives i = 3, dddtelef "27" and Telefone "33334444". A
                ' missing hyphen or a non-numeric part shows message 374 and fails.
                sTelefone = Trim(.Fields("filTelefone").Value)

                i = InStr(sTelefone, "-")

                If i = 0 Then
                    errRetorno = oErr.CR_Msg(374, 16, "DIRF")
                    fPesqFil = -1
                    GoTo Libera
                End If

                If Not IsNumeric6(Mid(sTelefone, 1, i - 1)) Then
                    errRetorno = oErr.CR_Msg(374, 16, "DIRf")
                    fPesqFil = -1
                    GoTo Libera
                End If

                If Not IsNumeric6(Mid(sTelefone, i + 1, Len6(sTelefone))) Then
                    errRetorno = oErr.CR_Msg(374, 16, "DIRF")
                    fPesqFil = -1
                    GoTo Libera
                End If
                dddtelef = Mid(sTelefone, 1, i - 1)
                ' Len6 as the length argument makes Mid take everything after the hyphen.
                Telefone = Mid(sTelefone, i + 1, Len6(sTelefone))

                ' A null fax gives "0". A filled fax must follow the phone format (message 375),
                ' but only the part after its hyphen is kept, so the fax area code is discarded.
                If Not IsDBNull(.Fields("filFax").Value) Then
                    sFax = Trim(.Fields("filFax").Value)
                    i = InStr(sFax, "-")
                    If i = 0 Then
                        errRetorno = oErr.CR_Msg(375, 16, "DIRF")
                        fPesqFil = -1
                        GoTo Libera
                    End If

                    If Not IsNumeric6(Mid(sFax, 1, i - 1)) Then
                        errRetorno = oErr.CR_Msg(375, 16, "DIRf")
                        fPesqFil = -1
                        GoTo Libera
                    End If

                    If Not IsNumeric6(Mid(sFax, i + 1, Len6(sFax))) Then
                        errRetorno = oErr.CR_Msg(375, 16, "DIRF")
                        fPesqFil = -1
                        GoTo Libera
                    End If
                    Fax = Mid(sFax, i + 1, Len6(sFax))
                Else
                    Fax = "0"
                End If
                ' 0 is assigned only here, after the phone and fax checks have passed.
                fPesqFil = 0
            End If
        End With

Libera:
        If Not dsetFil Is Nothing Then dsetFil.Close()
        dsetFil = Nothing
        sSql = ""

        Exit Function

TrataErro:

        errRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaFilial: " & PNroFilial)
        Select Case errRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqFil = -1
        Resume Libera

    End Function

    ''' <summary>
    ''' Reads company parameter 25 for sCodEmp into filial_resp and returns 0, or -1 when it is
    ''' missing, blank or an error occurs. If several rows match, the last one read wins. The
    ''' unification list is not consulted.
    ''' </summary>
    Private Function fPesqPrDirfEmp() As Short
        Dim sSql As String
        Dim errRetorno As Short
        Dim dsetPar As ADODB.Recordset

        On Error GoTo TrataErro

        filial_resp = ""

        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        sSql = sSql & " AND parEmpNroSequencial = 25"

        dsetPar = HSIS.BDConexao.Execute(sSql, , 0)
        With dsetPar

            While Not .EOF
                Select Case .Fields("parEmpNroSequencial").Value
                    Case 25
                        filial_resp = Trim(.Fields("parEmpConteudoParam").Value) ' 1 - filial da sede
                End Select
                .MoveNext()
            End While
            ' Covers both cases, no row and a blank value, with message 376.
            If filial_resp = "" Then
                errRetorno = oErr.CR_Msg(376, 16, "DIRF")
                fPesqPrDirfEmp = -1
                GoTo Libera
            End If
            fPesqPrDirfEmp = 0
        End With

Libera:
        If Not dsetPar Is Nothing Then dsetPar.Close()
        dsetPar = Nothing
        sSql = ""

        Exit Function

TrataErro:

        errRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaParâmEmpresa")
        Select Case errRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrDirfEmp = -1
        Resume Libera

    End Function

    ''' <summary>
    ''' Takes a 13-character value, strips leading zeros from its first 10 characters and appends
    ''' the last 3 unchanged. For example, "0000012345678" becomes "12345" &amp; "678" = "12345678".
    ''' If all 10 are zeros, only the last 3 characters remain. A value that CR_fFormataValor rates
    ''' as 0 gives "".
    ''' </summary>
    Private Function fFmtVlr13x2(ByVal pValor As String) As String
        Dim inicio As Boolean
        Dim MontaVlr As String
        Dim parteEsq As String
        Dim parteDir As String

        On Error GoTo SemVlr

        If oLib.CR_fFormataValor(pValor) = 0 Then
            fFmtVlr13x2 = ""
            Exit Function
        End If

        parteDir = VB.Right(pValor, 3)
        parteEsq = VB.Left(pValor, 10)
        inicio = True
        MontaVlr = ""
        For x As Short = 1 To 10
            If inicio Then
                ' Comparing a character with the number 0 forces a numeric conversion. A non-digit
                ' raises an error that jumps to SemVlr and returns "".
                If Mid(parteEsq, x, 1) <> 0 Then
                    MontaVlr = MontaVlr & Mid(parteEsq, x, 1)
                    inicio = False
                End If
            Else
                MontaVlr = MontaVlr & Mid(parteEsq, x, 1)
            End If
        Next x
        fFmtVlr13x2 = MontaVlr & parteDir

        Exit Function
SemVlr:
        fFmtVlr13x2 = ""

    End Function

    ''' <summary>
    ''' Loads the per-branch parameters 14 and 15 for every branch of the selected companies.
    ''' Parameter 14 goes into vtRegRec when opRegRec(1) is chosen, and parameter 15 goes into
    ''' vtSitEst when opSitEst(3) is chosen. Both arrays are indexed by branch number. Returns 0, or
    ''' -1 at the first branch with no parameters or an invalid value.
    ''' </summary>
    Private Function fPesqPrDirfFil() As Short
        Dim errRetorno As Short, i As Short
        Dim dsetFil As ADODB.Recordset, dsetParFil As ADODB.Recordset
        Dim pFil1 As String, pFil2 As String
        Dim TemRecuperacao As Short, TemSituacao As Short

        On Error GoTo TrataErro

        TemRecuperacao = 0
        TemSituacao = 0
        pFil1 = "" : pFil2 = ""
        fPesqPrDirfFil = 0

        Sql = "SELECT Max(filNroFilial) AS M"
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            ' Builds "(filCodEmpresa = 'A' OR filCodEmpresa = 'B' )" from the unification list.
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                End If
            Next i
            Sql = Sql & " )"
        End If

        dsetFil = HSIS.BDConexao.Execute(Sql, , 0)
        With dsetFil
            If Not .EOF AndAlso Not IsDBNull(.Fields("M").Value) Then
                ' The arrays are sized by the highest branch number, so any branch number can be
                ' used directly as an index. With unification, equal branch numbers in two
                ' companies share one slot, and the company that sorts later overwrites it.
                ReDim vtRegRec(CInt(.Fields("M").Value))
                ReDim vtSitEst(CInt(.Fields("M").Value))
            Else
                ' When no branch exists, MAX returns null and the function fails with message 149.
                errRetorno = oErr.CR_Msg(149, 16, "Crítica")
                fPesqPrDirfFil = -1
                GoTo Libera
            End If
        End With

        Sql = "SELECT *"
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
                End If
            Next i
            Sql = Sql & " )"
        End If

        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        dsetFil.Close()
        dsetFil = HSIS.BDConexao.Execute(Sql, , 0)
        With dsetFil
            While Not .EOF
                Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
                Sql = Sql & " parFilCodEmpresa = '" & Replace("" & .Fields("filCodEmpresa").Value, "'", "''") & "'"
                Sql = Sql & " AND parFilNroFilial = " & .Fields("FilNroFilial").Value
                Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
                ' The previous branch's recordset is closed before the variable is reused.
                If Not dsetParFil Is Nothing AndAlso dsetParFil.State = ADODB.ObjectStateEnum.adStateOpen Then dsetParFil.Close()
                dsetParFil = HSIS.BDConexao.Execute(Sql, , 0)
                With dsetParFil
                    If .EOF Then
                        ' A branch with neither parameter stops the scan only when the option that
                        ' needs it is selected. In that case its own message names the company and
                        ' branch. Both flags stay 0 so the summary after the loop does not add a
                        ' second message.
                        If opRegRec(1).Value Then
                            errRetorno = oErr.CR_Msg(295, 64, "DIRF  Empresa: " & dsetFil.Fields("filCodEmpresa").Value & " Filial: " & dsetFil.Fields("FilNroFilial").Value)
                            fPesqPrDirfFil = -1
                            TemRecuperacao = 0
                            TemSituacao = 0
                            Exit While
                        End If
                        If opSitEst(3).Value Then
                            errRetorno = oErr.CR_Msg(296, 64, "DIRF  Empresa: " & dsetFil.Fields("filCodEmpresa").Value & " Filial: " & dsetFil.Fields("FilNroFilial").Value)
                            fPesqPrDirfFil = -1
                            TemRecuperacao = 0
                            TemSituacao = 0
                            Exit While
                        End If
                    Else
                        ' If a sequence number appears more than once, the last row read wins.
                        Do While Not .EOF
                            Select Case .Fields("parFilNroSequencial").Value
                                Case 14 : pFil1 = Trim(.Fields("parFilConteudoParam").Value)
                                Case 15 : pFil2 = Trim(.Fields("parFilConteudoParam").Value)
                            End Select
                            .MoveNext()
                            DoEvents6()
                        Loop

                        'Preenche o vetor para armazenar o tipo de regime de Recuperação de Receitas (pFil1)
                        If opRegRec(1).Value Then 'Se recuperação
                            ' Because Or does not short-circuit, both tests always run. An empty
                            ' or non-numeric value sets the flag, and the summary after the loop
                            ' reports it.
                            If pFil1 = "" Or Not IsNumeric6(pFil1) Then
                                TemRecuperacao = -1 'Não permitir a geração
                                Exit While
                            Else
                                ' Val converts the text to a number, for example "2" becomes 2.
                                vtRegRec(dsetFil.Fields("FilNroFilial").Value) = Val(pFil1)
                            End If
                        End If

                        'Preenche o vetor para armazenar a situação de Alterada (pFil2)
                        If opSitEst(3).Value Then
                            ' Only O, R, E and N are accepted. E is stored as R.
                            If pFil2 <> "O" And pFil2 <> "R" And pFil2 <> "E" And pFil2 <> "N" Then
                                TemSituacao = -1 'Não permitir a geração
                                Exit While
                            Else
                                If pFil2 = "E" Then
                                    vtSitEst(dsetFil.Fields("FilNroFilial").Value) = "R"
                                Else
                                    vtSitEst(dsetFil.Fields("FilNroFilial").Value) = pFil2
                                End If
                            End If
                        End If
                        ' Reset so the next branch does not inherit a value when it lacks one of
                        ' the two parameters.
                        pFil1 = ""
                        pFil2 = ""
                    End If
                End With
                .MoveNext()
                DoEvents6()
            End While
            'Controla se desfaz geracao
            If TemRecuperacao = -1 Or TemSituacao = -1 Then
                If TemRecuperacao = -1 Then
                    errRetorno = oErr.CR_Msg(295, 64, "DIRF")
                End If
                If TemSituacao = -1 Then
                    errRetorno = oErr.CR_Msg(296, 64, "DIRF")
                End If
                fPesqPrDirfFil = -1
            End If
        End With

Libera:
        ' The State checks also cover dsetParFil, which may never have been opened when no branch
        ' row was read.
        If Not dsetFil Is Nothing AndAlso dsetFil.State = ADODB.ObjectStateEnum.adStateOpen Then dsetFil.Close()
        If Not dsetParFil Is Nothing AndAlso dsetParFil.State = ADODB.ObjectStateEnum.adStateOpen Then dsetParFil.Close()
        dsetFil = Nothing
        dsetParFil = Nothing

        Exit Function
TrataErro:
        errRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaParâmFilial")
        Select Case errRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrDirfFil = -1
        Resume Libera
    End Function

    ''' <summary>
    ''' Only "Original" (index 0) clears and locks the event date. Every other situation lets the
    ''' user enter one.
    ''' </summary>
    Private Sub opSitDecl_Click(ByRef Index As Short)

        Select Case Index
            Case 0 'Original
                txeDataEvento.Text = ""
                txeDataEvento.Enabled = False
            Case 1 'Situação Especial
                txeDataEvento.Enabled = True
            Case 2 'Leão
                txeDataEvento.Enabled = True
            Case 3 'Alterada
                txeDataEvento.Enabled = True
        End Select

    End Sub

    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

        If Not Status Then
            ' Both statements after Then belong to the single-line If, so only index 4 resets the
            ' group code and name when the picklist returns no choice.
            If Indice = 4 Then vrCodGrupo = 0 : txDenomGrupo.Text = ""
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        Select Case Indice

            Case 4
                ' Retorno1 holds the group code and Retorno2 the name. Choosing a group also
                ' selects opGrupo(1).
                vrCodGrupo = CShort(Val(PL1.Retorno1))
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo(1).Value = True

        End Select

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub

    ''' <summary>
    ''' Picklist errors are reported through oErr with style 16, and the cursor is reset in case it
    ''' was left as an hourglass.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        ' The four-digit mask is applied when the field gains focus.
        txeAnoRef.Mask = "####"
    End Sub

End Class
