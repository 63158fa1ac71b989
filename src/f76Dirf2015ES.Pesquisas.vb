' Looks up branch (FILIAL) and parameter rows over the shared HSIS.BDConexao connection to gather
' the data a DIRF form needs, and handles the form's unload and a few control events. The branch
' lookups start from the form's company sCodEmp and, when chkProcUnif is checked, retry each
' company in tbEmpUnif in turn until a row is found. Results come back through form fields such as
' tipoFilial, the address and phone fields, filial_resp, vtRegRec and vtSitEst, while the
' functions themselves return a 0 or -1 status. Every query function shares one error pattern:
' oErr.CR_TrataErros decides whether to retry the failing statement, skip it, or fail with -1 and
' close the recordset at SaidaOk.
Imports ADODB
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports VBRUN = VBLibrary.VBRUN
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods

Partial Friend Class f76Dirf2015ES
    Inherits VBLibrary.VB6Form
    ''' <summary>
    ''' Runs under On Error Resume Next, so a recordset that was never opened or is already closed
    ''' does not stop the rest of the cleanup. The active-generation counter I_ProcGeracaoAtivo is
    ''' decremented on every unload.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        On Error Resume Next
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        ChDrive(HSIS.Drive)
        dsethea.Close()
        dsethea = Nothing
        dsetdet.Close()
        dsetdet = Nothing
        Sql = ""
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1
    End Sub
    ''' <summary>
    ''' Returns the branch's CNPJ or CPF for PNroFilial, or "-1" when no branch is found or an error
    ''' is neither retried nor ignored. With opTpProc(0) selected, sTpEmpresa decides the result:
    ''' "1" gives filCGCCompleto and any other value gives filCPFNumero, and tipoFilial stays empty.
    ''' Otherwise a non-null, non-blank filCGCCompleto wins and sets tipoFilial to "1"; if there is
    ''' none, the CPF is returned and tipoFilial is set to "2".
    ''' </summary>
    Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String
        Dim Sql As String = ""
        Dim ResErr As Short
        Dim dsetfilial As Recordset
        Dim Empresa As String = ""
        Dim vInd As Short

        On Error GoTo TrataErro

        fPesqCgcCompl = ""
        ' Cleared first so a failed lookup never leaves the previous branch's type in place.
        Me.tipoFilial = ""

        Empresa = Me.sCodEmp
        vInd = 0

Begin:
        ' Apostrophes in the company code are doubled so the literal stays valid SQL; PNroFilial
        ' is written unquoted, as a number.
        Sql = "SELECT * FROM FILIAL WHERE " & "filCodEmpresa = '" & Replace(Empresa, "'", "''") & "' and " & " filNroFilial = " & PNroFilial

        With HSIS.BDConexao
            dsetfilial = .Execute(Sql, , 0)
        End With

        If dsetfilial.EOF Then

            If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                MsgBox6("Filial inexistente no Cadastro de Filiais! " & "PesquisaFilial " & Empresa & "-" & PNroFilial, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                fPesqCgcCompl = "-1"
            Else
                ' The GoTo inside the For leaves the loop after one step, but vInd keeps the index
                ' just used, so the next miss restarts the loop at the following company. With
                ' vInd = 0 the first retry uses tbEmpUnif(1) and the next uses tbEmpUnif(2). Once
                ' vInd + 1 exceeds the upper bound, the body is skipped and the message below is
                ' shown. Index 0 of tbEmpUnif is never tried.
                For vInd = vInd + 1 To UBound6(Me.tbEmpUnif, 1)
                    Empresa = Me.tbEmpUnif(vInd)
                    ' The empty recordset is closed before jumping back, so each retry opens a
                    ' fresh one.
                    dsetfilial.Close()
                    dsetfilial = Nothing
                    GoTo Begin
                Next vInd

                ' Reached only after every unified company has been tried, so Empresa holds the
                ' last code tried.
                MsgBox6("Filial inexistente no Cadastro de Filiais! " & "PesquisaFilial " & Empresa & "-" & PNroFilial, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                fPesqCgcCompl = "-1"
            End If
        Else
            If Me.opTpProc(0).Value = True Then
                If Trim(Me.sTpEmpresa) = "1" Then
                    fPesqCgcCompl = dsetfilial.Fields("filCGCCompleto").Value
                Else
                    fPesqCgcCompl = dsetfilial.Fields("filCPFNumero").Value
                End If
            Else
                ' Null is tested before Trim, so the blank test is never applied to DBNull.
                If Not IsDBNull(dsetfilial.Fields("filCGCCompleto").Value) Then
                    If Trim(dsetfilial.Fields("filCGCCompleto").Value) <> "" Then
                        fPesqCgcCompl = dsetfilial.Fields("filCGCCompleto").Value
                        Me.tipoFilial = "1"
                    Else
                        fPesqCgcCompl = dsetfilial.Fields("filCPFNumero").Value
                        Me.tipoFilial = "2"
                    End If
                Else
                    fPesqCgcCompl = dsetfilial.Fields("filCPFNumero").Value
                    Me.tipoFilial = "2"
                End If
            End If
        End If

SaidaOk:
        If Not dsetfilial Is Nothing Then dsetfilial.Close()
        dsetfilial = Nothing
        Sql = ""
        Exit Function

TrataErro:
        ' The answer from CR_TrataErros drives recovery: vbRetry re-executes the failing statement
        ' and vbIgnore continues after it. Any other answer returns "-1" through the cleanup at
        ' SaidaOk.
        ResErr = oErr.CR_TrataErros(Err.Number, ErrorToString(), Nothing, "PesquisaCgcFilial: " & PNroFilial)
        Select Case ResErr
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqCgcCompl = "-1"
        Resume SaidaOk
    End Function
    ''' <summary>
    ''' Loads the branch's name, CPF, address and phone data into form fields and returns 0 on
    ''' success. It returns -1 when the branch is missing, the phone or fax is malformed, or an
    ''' error is not recovered. It uses the same company fallback through tbEmpUnif as
    ''' fPesqCgcCompl.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Object) As Short
        Dim Sql As String = ""
        Dim ResErr As Short
        Dim dsetfilial As Recordset
        Dim Empresa As String = ""
        Dim vInd As Short
        Dim sTelef As String = ""
        Dim sFax As String = ""

        On Error GoTo TrataErro

        ' Placeholders are written first: a space for text fields and "0" for numeric ones. A
        ' failed lookup therefore leaves placeholders rather than the previous branch's values.
        Me.nomeFilial = " "
        Me.cpfRespCNPJ = " "
        Me.rua = " "
        Me.numero = "0"
        Me.complem = " "
        Me.bairro = " "
        Me.cep = "0"
        Me.cidade = " "
        Me.estado = " "
        Me.dddtelef = "0"
        Me.Telefone = "0"
        Me.Fax = "0"

        Empresa = Me.sCodEmp
        vInd = 0

Begin:
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(Empresa, "'", "''") & "'"
        Sql = Sql & " AND filNroFilial = " & PNroFilial

        With HSIS.BDConexao
            dsetfilial = .Execute(Sql, , 0)
        End With
        If dsetfilial.EOF Then
            If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & Empresa & "-" & PNroFilial, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                fPesqFil = -1
            Else
                For vInd = vInd + 1 To UBound6(Me.tbEmpUnif, 1)
                    Empresa = Me.tbEmpUnif(vInd)
                    dsetfilial.Close()
                    dsetfilial = Nothing
                    GoTo Begin
                Next vInd

                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & Empresa & "-" & PNroFilial, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                fPesqFil = -1
            End If
        Else
            Me.nomeFilial = Trim(dsetfilial.Fields("filNomeFilial").Value)
            Me.cpfRespCNPJ = Trim(dsetfilial.Fields("filCPFNumero").Value)
            ' The street line is the description CR_fGetCodPteCarac returns for the TPLOGRAD code,
            ' then a space, then filEndRua. Prefixing "" turns a null code into an empty string.
            Me.rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsetfilial.Fields("filCodTipoLogradouro").Value, 0)
            Me.rua = Me.rua & " " & dsetfilial.Fields("filEndRua").Value
            Me.numero = dsetfilial.Fields("filEndNumero").Value
            Me.complem = dsetfilial.Fields("filEndComplem").Value
            Me.bairro = dsetfilial.Fields("filEndBairro").Value
            Me.cep = dsetfilial.Fields("filEndCEP").Value
            Me.cidade = dsetfilial.Fields("filEndCidade").Value
            Me.estado = dsetfilial.Fields("filEndEstado").Value
            sTelef = Trim(dsetfilial.Fields("filTelefone").Value)
            ' The phone must be an area code, a hyphen and a number, with both parts numeric. For
            ' example, "27-33334444" gives vInd = 3, dddtelef "27" and Telefone "33334444". A
            ' missing hyphen or a non-numeric part shows message 374 and returns -1. Mid with
            ' length Len6(sTelef) simply takes the rest of the string.
            vInd = InStr(sTelef, "-")

            If vInd = 0 Then
                ResErr = oErr.CR_Msg(374, 16, "DIRF")
                fPesqFil = -1
                GoTo SaidaOk
            End If
            If Not IsNumeric6(Mid(sTelef, 1, vInd - 1)) Then
                ResErr = oErr.CR_Msg(374, 16, "DIRf")
                fPesqFil = -1
                GoTo SaidaOk
            End If
            If Not IsNumeric6(Mid(sTelef, vInd + 1, Len6(sTelef))) Then
                ResErr = oErr.CR_Msg(374, 16, "DIRF")
                fPesqFil = -1
                GoTo SaidaOk
            End If
            Me.dddtelef = Mid(sTelef, 1, vInd - 1)
            Me.Telefone = Mid(sTelef, vInd + 1, Len6(sTelef))

            ' Fax is optional, and a null column leaves Fax as "0". When present, it is validated
            ' like the phone, with message 375 on failure. Only the part after the hyphen is kept;
            ' the area code is discarded.
            If Not IsDBNull(dsetfilial.Fields("filFax").Value) Then
                sFax = Trim(dsetfilial.Fields("filFax").Value)
                vInd = InStr(sFax, "-")
                If vInd = 0 Then
                    ResErr = oErr.CR_Msg(375, 16, "DIRF")
                    fPesqFil = -1
                    GoTo SaidaOk
                End If
                If Not IsNumeric6(Mid(sFax, 1, vInd - 1)) Then
                    ResErr = oErr.CR_Msg(375, 16, "DIRf")
                    fPesqFil = -1
                    GoTo SaidaOk
                End If
                If Not IsNumeric6(Mid(sFax, vInd + 1, Len6(sFax))) Then
                    ResErr = oErr.CR_Msg(375, 16, "DIRF")
                    fPesqFil = -1
                    GoTo SaidaOk
                End If
                Me.Fax = Mid(sFax, vInd + 1, Len6(sFax))
            Else
                Me.Fax = "0"
            End If
            ' Success is set only here; every failure path above has already set -1 and jumped to
            ' SaidaOk.
            fPesqFil = 0
        End If
SaidaOk:
        If Not dsetfilial Is Nothing Then dsetfilial.Close()
        dsetfilial = Nothing
        Sql = ""
        Exit Function

TrataErro:
        ResErr = oErr.CR_TrataErros(Err.Number, ErrorToString(), Nothing, "PesquisaFilial: " & PNroFilial)
        Select Case ResErr
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqFil = -1
        Resume SaidaOk
    End Function
    ''' <summary>
    ''' Reads company parameter 25 into filial_resp and returns 0. It shows message 376 and returns
    ''' -1 when no row exists or the content is blank after trimming. If several rows matched, the
    ''' last one read would win.
    ''' </summary>
    Private Function fPesqPrDirfEmp() As Short
        Dim Sql As String = ""
        Dim dsetpfemp As Recordset
        Dim ResErr As Short

        On Error GoTo TrataErro

        Me.filial_resp = ""
        Sql = "SELECT * FROM PARAMETRO_EMPRESA WHERE " & "parEmpCodEmpresa = '" & Replace(Me.sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parEmpNroSequencial = 25"
        With HSIS.BDConexao
            dsetpfemp = .Execute(Sql, , 0)
        End With

        While Not dsetpfemp.EOF
            Select Case dsetpfemp.Fields("parEmpNroSequencial").Value
                Case 25
                    Me.filial_resp = Trim(dsetpfemp.Fields("parEmpConteudoParam").Value)
            End Select
            dsetpfemp.MoveNext()
        End While
        If Me.filial_resp = "" Then
            ResErr = oErr.CR_Msg(376, 16, "DIRF")
            fPesqPrDirfEmp = -1
            GoTo SaidaOk
        End If
        fPesqPrDirfEmp = 0
SaidaOk:
        If Not dsetpfemp Is Nothing Then dsetpfemp.Close()
        dsetpfemp = Nothing
        Sql = ""
        Exit Function

TrataErro:
        ResErr = oErr.CR_TrataErros(Err.Number, ErrorToString(), Nothing, "PesquisaParâmEmpresa")
        Select Case ResErr
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqPrDirfEmp = -1
        Resume SaidaOk
    End Function
    ''' <summary>
    ''' Turns a fixed-width amount string into its digits without leading zeros. The left 10
    ''' characters are the integer part and the right 3 are the rest, so a 13-character input is
    ''' split exactly. For example, "0000012345678" gives sValor2 "0000012345", sVlrFrac "678" and
    ''' the result "12345678". If all 10 integer characters are zero, the result is just the last 3
    ''' characters.
    ''' </summary>
    Private Function fFmtVlr13x2(ByVal pValor As String) As String
        Dim sValor As String = ""
        Dim vEncontrou As Boolean
        Dim sValor2 As String = ""
        Dim sVlrFrac As String = ""
        Dim s As Short

        On Error GoTo TrataErro

        ' When oLib.CR_fFormataValor gives 0 for the input, an empty string is returned instead of
        ' digits.
        If oLib.CR_fFormataValor(pValor) = 0 Then
            Return ""
        End If
        sVlrFrac = VB.Right(pValor, 3)
        sValor2 = VB.Left(pValor, 10)
        vEncontrou = True
        sValor = ""
        For s = 1 To 10
            If vEncontrou Then
                ' Comparing the character with the number 0 converts it to a number, so a
                ' non-digit raises an error and the handler returns "". vEncontrou stays True only
                ' while leading zeros are being skipped; after that, every character is copied,
                ' inner zeros included.
                If Mid(sValor2, s, 1) <> 0 Then
                    sValor = sValor & Mid(sValor2, s, 1)
                    vEncontrou = False
                End If
            Else
                sValor = sValor & Mid(sValor2, s, 1)
            End If
        Next s

        fFmtVlr13x2 = sValor & sVlrFrac
        Exit Function

TrataErro:
        fFmtVlr13x2 = ""
    End Function
    ''' <summary>
    ''' Fills vtRegRec and vtSitEst, indexed by branch number, from branch parameters 14 and 15 for
    ''' every branch of the company or of all unified companies, and returns 0 or -1. A parameter is
    ''' required only when its option is selected: opRegRec(1) needs a numeric parameter 14, and
    ''' opSitEst(3) needs parameter 15 to be O, R, E or N. A branch with no parameter rows aborts at
    ''' once with a message naming it. An invalid value stops the scan and is reported once, after
    ''' the loop.
    ''' </summary>
    Private Function fPesqPrDirfFil() As Short
        Dim s As Short
        Dim dsetcertif As Recordset
        Dim dsetfilt As Recordset

        Dim ResErr As Short

        Dim vRegRec As Short
        Dim vSitEst As Short
        Dim vtSitEstAux As String = ""
        Dim vtRegRecAux As String = ""

        On Error GoTo TrataErro

        vRegRec = 0
        vSitEst = 0
        vtSitEstAux = ""
        vtRegRecAux = ""
        fPesqPrDirfFil = 0

        '--Verifica quantidade de filiais existentes ns empresa
        Sql = "SELECT Max(filNroFilial) AS M"
        ' Sql is not declared in this function, so the form-level Sql is built and overwritten
        ' here.
        Sql = Sql & " FROM FILIAL WHERE"
        If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(Me.sCodEmp, "'", "''") & "'"
        Else
            ' In unified mode the company filter becomes a parenthesised OR list, starting from
            ' tbEmpUnif(1).
            For s = 1 To UBound6(Me.tbEmpUnif, 1)
                If s = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(Me.tbEmpUnif(s), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(Me.tbEmpUnif(s), "'", "''") & "'"
                End If
            Next s
            Sql = Sql & " )"
        End If
        With HSIS.BDConexao
            dsetfilt = .Execute(Sql, , 0)
        End With
        If Not dsetfilt.EOF Then
            If Not IsDBNull(dsetfilt.Fields("M").Value) Then
                ' ReDim with the highest branch number M gives slots 0 to M, so each branch number
                ' can be used directly as an index. A null M means there are no branch rows, and
                ' the function fails with message 149.
                ReDim Me.vtRegRec(dsetfilt.Fields("M").Value)
                ReDim Me.vtSitEst(dsetfilt.Fields("M").Value)
            Else
                ResErr = oErr.CR_Msg(149, 16, "Crítica")
                fPesqPrDirfFil = -1
                GoTo SaidaOk
            End If

            Sql = "SELECT *"
            Sql = Sql & " FROM FILIAL WHERE"
            If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                Sql = Sql & "  filCodEmpresa = '" & Replace(Me.sCodEmp, "'", "''") & "'"
            Else
                For s = 1 To UBound6(Me.tbEmpUnif, 1)
                    If s = 1 Then
                        Sql = Sql & " (filCodEmpresa = '" & Replace(Me.tbEmpUnif(s), "'", "''") & "'"
                    Else
                        Sql = Sql & " OR filCodEmpresa = '" & Replace(Me.tbEmpUnif(s), "'", "''") & "'"
                    End If
                Next s
                Sql = Sql & " )"
            End If
            ' Rows are ordered by company, then branch number. Slots are keyed by branch number
            ' alone, so in unified mode a later company's branch with the same number writes to
            ' the same slot as the earlier one.
            Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
            dsetfilt.Close()
            dsetfilt = Nothing
            With HSIS.BDConexao
                dsetfilt = .Execute(Sql, , 0)
            End With
            While Not dsetfilt.EOF
                Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
                Sql = Sql & " parFilCodEmpresa = '" & Replace("" & dsetfilt.Fields("FilCodEmpresa").Value, "'", "''") & "'"
                Sql = Sql & " AND parFilNroFilial = " & dsetfilt.Fields("FilNroFilial").Value
                Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
                ' The previous branch's parameter recordset is closed before the next query; on
                ' the first pass dsetcertif is still Nothing.
                If Not dsetcertif Is Nothing Then dsetcertif.Close()
                dsetcertif = Nothing
                With HSIS.BDConexao
                    dsetcertif = .Execute(Sql, , 0)
                End With
                If dsetcertif.EOF Then
                    If Me.opRegRec(1).Value = True Then
                        ResErr = oErr.CR_Msg(295, 64, "DIRF  Empresa: " & dsetfilt.Fields("FilCodEmpresa").Value & " Filial: " & dsetfilt.Fields("FilNroFilial").Value)
                        fPesqPrDirfFil = -1
                        vRegRec = 0
                        vSitEst = 0
                        GoTo SaidaOk
                    Else
                        If Me.opSitEst(3).Value = True Then
                            ResErr = oErr.CR_Msg(296, 64, "DIRF  Empresa: " & dsetfilt.Fields("FilCodEmpresa").Value & " Filial: " & dsetfilt.Fields("FilNroFilial").Value)
                            fPesqPrDirfFil = -1
                            vRegRec = 0
                            vSitEst = 0
                            GoTo SaidaOk
                        End If
                    End If
                    ' When neither option requires parameters, a branch without rows is skipped.
                    ' The aux values were already reset after the previous branch, so nothing
                    ' carries over into it.
                    GoTo Proximo
                Else
                    While Not dsetcertif.EOF
                        Select Case dsetcertif.Fields("parFilNroSequencial").Value
                            Case 14
                                vtRegRecAux = Trim(dsetcertif.Fields("parFilConteudoParam").Value)
                            Case 15
                                vtSitEstAux = Trim(dsetcertif.Fields("parFilConteudoParam").Value)
                        End Select
                        dsetcertif.MoveNext()
                        DoEvents6()
                    End While
                End If
                If Me.opRegRec(1).Value = True Then
                    If vtRegRecAux = "" Or IsNumeric6(vtRegRecAux) = False Then
                        vRegRec = -1
                        ' Exit While leaves the branch loop, because the inner parameter loop has
                        ' already ended; the flag is reported after the loop.
                        Exit While
                    End If
                    Me.vtRegRec(dsetfilt.Fields("FilNroFilial").Value) = Val(vtRegRecAux)
                End If
                If Me.opSitEst(3).Value = True Then
                    If vtSitEstAux <> "O" And vtSitEstAux <> "R" And vtSitEstAux <> "E" And vtSitEstAux <> "N" Then
                        vSitEst = -1
                        Exit While
                    Else
                        ' E is stored as R, so this scan only ever writes O, R or N into vtSitEst.
                        If vtSitEstAux = "E" Then
                            Me.vtSitEst(dsetfilt.Fields("FilNroFilial").Value) = "R"
                        Else
                            Me.vtSitEst(dsetfilt.Fields("FilNroFilial").Value) = vtSitEstAux
                        End If
                    End If
                End If
                ' Reset per branch, so a branch lacking one of the two rows cannot inherit the
                ' previous branch's value.
                vtRegRecAux = ""
                vtSitEstAux = ""
Proximo:
                dsetfilt.MoveNext()
                ' DoEvents6 lets the form process pending events during both scans.
                DoEvents6()
            End While
            ' Failures found in the loop are reported here with only "DIRF" as context. The
            ' no-rows case above, by contrast, names the company and branch.
            If vRegRec = -1 Or vSitEst = -1 Then
                If vRegRec = -1 Then
                    ResErr = oErr.CR_Msg(295, 64, "DIRF")
                End If
                If vSitEst = -1 Then
                    ResErr = oErr.CR_Msg(296, 64, "DIRF")
                End If
                fPesqPrDirfFil = -1
            End If
        Else
            ResErr = oErr.CR_Msg(149, 16, "Crítica")
            fPesqPrDirfFil = -1
        End If
SaidaOk:
        If Not dsetfilt Is Nothing Then dsetfilt.Close()
        dsetfilt = Nothing
        If Not dsetcertif Is Nothing Then dsetcertif.Close()
        dsetcertif = Nothing
        Exit Function

TrataErro:
        ResErr = oErr.CR_TrataErros(Err.Number, ErrorToString(), Nothing, "PesquisaParâmFilial")
        Select Case ResErr
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqPrDirfFil = -1
        Resume SaidaOk
    End Function
    ''' <summary>
    ''' Option 0 clears and disables the event date. Options 1 to 3 enable it without clearing it,
    ''' so a date typed earlier survives switching among them.
    ''' </summary>
    Private Sub opSitDecl_Click(ByRef Index As Short)
        Select Case Index
            Case 0
                Me.txeDataEvento.Text = ""
                Me.txeDataEvento.Enabled = False
            Case 1
                Me.txeDataEvento.Enabled = True
            Case 2
                Me.txeDataEvento.Enabled = True
            Case 3
                Me.txeDataEvento.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Picklist callback for index 4. A cancelled choice (Status False) clears the group code and
    ''' name. A confirmed choice stores Val(Retorno1) as vrCodGrupo, shows Retorno2 and selects
    ''' opGrupo(1). The pointer is restored on both paths, and other indexes only do that.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        If Status = False Then
            Select Case Indice
                Case 4
                    vrCodGrupo = 0
                    txDenomGrupo.Text = ""
            End Select
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If
        Select Case Indice
            Case 4
                vrCodGrupo = Val(PL1.Retorno1)
                txDenomGrupo.Text = PL1.Retorno2
                opGrupo(1).Value = True
        End Select
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub
    ''' <summary>
    ''' Passes picklist errors to oErr.CR_TrataErros as critical and restores the pointer; the
    ''' returned answer is not acted on.
    ''' </summary>
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        Dim ResErr As Short
        ResErr = oErr.CR_TrataErros(CodErro, Descricao, vbCritical, "Picklist")
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub
    Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
        ' The mask is applied on focus, so the year accepts four digits while it is being edited.
        txeAnoRef.Mask = "####"
    End Sub
End Class
