' Gathers the data for a RAIS file and writes its record lines to the open file ArqMagto. Two
' lookups prepare data for a record. fGetSalContr finds a worker's contractual salary, job and CBO
' code as of a date. fPesqFil finds a branch's address and phone. Neither returns the data: both
' leave their results in shared form fields for the record builders to read, and they return 0 on
' success or -1 on failure. fGravaRAIS writes the prepared text for record types 0, 1, 2 and 9.
' Form_Load sets the edit masks that generation needs, and Form_Unload reverses the process
' counter that a complete load raises.
Partial Class f77Rais2017AvPrj
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Set only after Form_Load passes every mask check and raises I_ProcGeracaoAtivo, so
    ''' Form_Unload lowers that counter once, and never for a load that exited early.
    ''' </summary>
    Private bProcAtivoContado As Boolean

    ''' <summary>
    ''' Fills salContr and cboColab for the current dsetrat row as of pdtFimPesq. Returns 0, or -1
    ''' when fGetSalFichaFinanc fails or an error is not resumed.
    ''' </summary>
    Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short
        On Error GoTo Trata_Erro
        salContr = 0
        ' Sorting DataAlteracao in descending order makes the first row the latest salary change
        ' on or before the end date. Later changes are excluded.
        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND DataAlteracao <= " & oLib.CR_FormatData(pdtFimPesq, HSIS.BDClasse)
        Sql = Sql & " ORDER BY DataAlteracao DESC"
        Dim w_dset As ADODB.Recordset = HSIS.BDConexao.Execute(Sql)
        If Not w_dset.EOF Then 'li a rgl_historico_salarial, porém pode não haver
            'histórico, ou o valor do salário não foi preenchido
            If Not IsDBNull(w_dset.Fields("ValorSalario").Value) Then
                ' Prefixing 0 turns an empty value into "0" before formatting. A zero salary is
                ' treated as missing and replaced by salContrFF.
                salContr = oLib.CR_fFormataValor(0 & w_dset.Fields("ValorSalario").Value)
                If salContr = 0 Then
                    If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                        fGetSalContr = -1
                        GoTo L1
                    Else
                        salContr = salContrFF
                    End If
                End If
            Else
                If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                    fGetSalContr = -1
                    GoTo L1
                Else
                    salContr = salContrFF
                End If
            End If
        Else
            ' With no history row, salContrFF is used. Only in this branch does a zero result fall
            ' back further to pffValorSalario.
            If fGetSalFichaFinanc(pdtFimPesq) = -1 Then
                fGetSalContr = -1
                GoTo L1
            Else
                salContr = salContrFF
                If salContr = 0 Then salContr = oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value)
            End If
        End If

        ' The job code follows its own priority: the history CodCargo unless it is null or 0, then
        ' cargoFF if it is not empty, then pffCodCargo.
        Dim w_CodCargo As Object, w_CodEmp As String = ""
        If Not w_dset.EOF Then
            w_CodCargo = If(IsDBNull(w_dset.Fields("CodCargo").Value), 0, w_dset.Fields("CodCargo").Value)
            If w_CodCargo = 0 Then
                If cargoFF <> "" Then
                    w_CodCargo = cargoFF
                Else
                    w_CodCargo = If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
                End If
            End If
        Else
            If cargoFF <> "" Then
                w_CodCargo = cargoFF
            Else
                w_CodCargo = If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), 0, dsetrat.Fields("pffCodCargo").Value)
            End If
        End If
        ' A P_EmpCargo of "000" makes the job lookup use company "000" whatever the history row
        ' holds. Otherwise the row's CodEmpresa is used, or sCodEmp when it is null or there is no
        ' row.
        If P_EmpCargo = "000" Then
            w_CodEmp = "000"
        Else
            If Not w_dset.EOF Then
                If Not IsDBNull(w_dset.Fields("CodEmpresa").Value) Then
                    w_CodEmp = "" & w_dset.Fields("CodEmpresa").Value
                Else
                    w_CodEmp = sCodEmp
                End If
            Else
                w_CodEmp = sCodEmp
            End If
        End If
        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & Replace(CStr(w_CodCargo), "'", "''") & "'"
        Sql = Sql & " AND CodEmpresa = '" & Replace(w_CodEmp, "'", "''") & "'"
        ' The history recordset is kept open until here because its EOF state decides the job and
        ' company fallbacks above.
        If Not w_dset Is Nothing Then w_dset.Close()
        w_dset = Nothing
        w_dset = HSIS.BDConexao.Execute(Sql)
        If Not w_dset.EOF Then
            ' With no matching job row, or a null CodCBO, cboColab becomes the string "0".
            cboColab = If(IsDBNull(w_dset.Fields("CodCBO").Value), "0", w_dset.Fields("CodCBO").Value)
        Else
            cboColab = "0"
        End If

        ' False converts to 0, the success value.
        fGetSalContr = False
L1:
        ' Reached on success, on fallback failure and from the error handler, so the recordset is
        ' closed on every path. The Nothing check covers an error raised before it was opened.
        If Not w_dset Is Nothing Then w_dset.Close()
        w_dset = Nothing
        Sql = ""
        Exit Function
Trata_Erro:
        ' A handler result of 4 retries the failing statement and 5 continues after it. Any other
        ' result returns -1 through L1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetSalContr = -1
        Resume L1
    End Function

    ''' <summary>
    ''' Writes the prepared text for record type pTpReg as one line to ArqMagto. A value other than
    ''' 0, 1, 2 or 9 writes nothing and still returns 0.
    ''' </summary>
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short
        On Error GoTo Trata_ErroPar
        ' Each record's text passes through a 551-character fixed string before it is printed.
        Dim w_Reg As New VBLibrary.VB6FixedString(551)
        Select Case pTpReg
            Case 0
                w_Reg.Value = Reg0Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, w_Reg.Value)
            Case 1
                w_Reg.Value = Reg1Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, w_Reg.Value)
                ' Only type 1 and type 2 lines are counted. The totals live in form-level fields.
                vr_Tp1_Tot = vr_Tp1_Tot + 1
            Case 2
                w_Reg.Value = Reg2Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, w_Reg.Value)
                vr_Tp2_Tot = vr_Tp2_Tot + 1
            Case 9
                w_Reg.Value = Reg9Tx
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, w_Reg.Value)

        End Select
        fGravaRAIS = False
Trata_despar:
        Exit Function

Trata_ErroPar:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação RAIS")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaRAIS = -1
        Resume Trata_despar
    End Function

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' Shown modeless (style 0), so this form stays usable. The hourglass only covers the
        ' opening.
        f76RaisEspImp.Show(0, Nothing)
        Refresh()
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub CRTBAR1_Clicado(ByVal Button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo Trata_Erro

        ' Only the SAI button is handled. Unloading the form runs Form_Unload.
        Select Case Button.Key
            Case "SAI"
                VBLibrary.VB6Methods.Unload6(Me)
        End Select

        Exit Sub
Trata_Erro:
        Dim iResp As Short = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        Dim objForm As VBLibrary.VB6Form = Me
        setaHelpContextID(objForm)

        Icon = FMDI.Icon
        Top = 50
        Left = 200

        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")
        ' The helper objects get the application's connection and database type, so their queries
        ' run against the same database as this form's.
        With oEstCUs
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With
        oRais = New oRais
        With oRais
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With
        oRaisTrab = New oRaisTrab
        With oRaisTrab
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        ' Global generation can be chosen only when CR_Restricao returns 0.
        If oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        sCodEmp = HSIS.CodEmpresa
        lblRacaCor.Caption = ""

        opTpPess(0).Value = True
        sCarregaTpPess(lstTpPes, 4)

        ' The special report button and its frame appear only for custom ID CST0004.
        If HSIS.CustomID = "CST0004" Then
            cmdRelEsp.Visible = True
            ShpEspelho.Visible = True
        Else
            cmdRelEsp.Visible = False
            ShpEspelho.Visible = False
        End If

        ' A mask lookup that returns a positive code shows a message, disables cmdGeraRAIS and
        ' exits. That also skips the audit entry and the process counter below.
        If oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            oErr.CR_Msg(30, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCGC.Mask = CGCMask

        If oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat) > 0 Then
            oErr.CR_Msg(31, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCEI.Mask = CEImask

        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            oErr.CR_Msg(32, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCPF.Mask = CPFMask
        txeCpfRespEntrega.Mask = CPFMask

        If oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat) > 0 Then
            oErr.CR_Msg(34, 64, "Crítica")
            cmdGeraRAIS.Enabled = False
            Exit Sub
        End If
        txeCodMunIBGE.Mask = CodMnIBGEmask

        oAudit.CR_Registra("RAIS")
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1
        bProcAtivoContado = True
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' Cleanup errors are ignored so that the counter below is still lowered.
        On Error Resume Next

        ChDrive(HSIS.Drive)

        dset = Nothing
        dsetvt = Nothing
        dsetrat = Nothing
        dsetrai = Nothing
        oRais = Nothing
        oRaisTrab = Nothing

        oEstCUs = Nothing

        VBLibrary.VB6Methods.DoEvents6()
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        ' Clearing the default instance makes the next My.Forms access create a new form.
        My.Forms.f77Rais2017AvPrj = Nothing
        If bProcAtivoContado Then
            I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1
            bProcAtivoContado = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the address and phone of branch PNroFilial into form fields. Returns 0, or -1 after a
    ''' message when the branch is not found or its phone cannot be split.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short
        On Error GoTo Trata_ErroPar

        Dim w_dset As ADODB.Recordset
        Dim w_chave As String = ""
        Dim w_codErro As Short
        Dim i As Short
        Dim w_tel, wCodEmp As String

        ' Placeholders are set first, so a failed lookup never leaves the previous branch's values
        ' in the fields.
        rua = " "
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cdmunic = "0"
        cidade = " "
        estado = " "
        DDDTelefone = "0"
        NroTelefone = "0"

        wCodEmp = sCodEmp

        i = 0
' With unified processing, a branch missing under the current company is searched again here under
' the next company in tbEmpUnif.
NovaPesquisa:
        w_chave = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(wCodEmp, "'", "''") & "'"
        w_chave = w_chave & " AND filNroFilial = " & PNroFilial
        w_dset = HSIS.BDConexao.Execute(w_chave)
        If w_dset.EOF Then
            If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                w_codErro = oErr.CR_Msg(378, 16, "Crítica")
                fPesqFil = -1
            Else
                ' The body jumps back at once, so each pass only moves i one step. With UBound 2
                ' the search tries sCodEmp, tbEmpUnif(1) and tbEmpUnif(2), then shows the message
                ' when i + 1 exceeds 2.
                For i = i + 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    wCodEmp = tbEmpUnif(i)
                    w_dset.Close()
                    w_dset = Nothing
                    GoTo NovaPesquisa
                Next i
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! " & "RAIS - PesquisaFilial " & wCodEmp & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            End If
        Else
            ' The street line is the TPLOGRAD description for filCodTipoLogradouro followed by
            ' filEndRua.
            rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & w_dset.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & (" " & w_dset.Fields("filEndRua").Value)
            numero = w_dset.Fields("filEndNumero").Value
            complem = w_dset.Fields("filEndComplem").Value
            bairro = w_dset.Fields("filEndBairro").Value
            cep = w_dset.Fields("filEndCEP").Value
            cdmunic = w_dset.Fields("filCodMunIBGE").Value
            cidade = w_dset.Fields("filEndCidade").Value
            estado = w_dset.Fields("filEndEstado").Value
            w_tel = Trim(w_dset.Fields("filTelefone").Value)
            ' i is reused here as the dash position. For "11-12345678", i is 3, DDDTelefone is
            ' "11" and NroTelefone is "12345678". A missing dash or a non-numeric part fails with
            ' message 374, while the address fields above stay filled.
            i = InStr(w_tel, "-")
            If i = 0 Then
                w_codErro = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(w_tel, 1, i - 1)) Then
                w_codErro = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(w_tel, i + 1, VBLibrary.VB6Methods.Len6(w_tel))) Then
                w_codErro = oErr.CR_Msg(374, 16, "RAIS Filial: " & PNroFilial)
                fPesqFil = -1
            Else
                DDDTelefone = Mid(w_tel, 1, i - 1)
                NroTelefone = Mid(w_tel, i + 1, VBLibrary.VB6Methods.Len6(w_tel))
                fPesqFil = False
            End If
        End If
Trata_despar:
        ' Closes the last recordset on both the normal and the error exit.
        If Not w_dset Is Nothing Then w_dset.Close()
        w_dset = Nothing
        w_chave = ""
        Exit Function

Trata_ErroPar:
        ' A handler result of 4 retries the failing statement and 5 continues after it. Any other
        ' result returns -1.
        w_codErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Filial: " & PNroFilial)
        Select Case w_codErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqFil = -1
        Resume Trata_despar
    End Function


End Class
