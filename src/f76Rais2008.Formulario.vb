' Builds the output file for a RAIS submission and gathers the data that goes into it. fGravaRAIS
' writes one 550-character record per call, picked from the shared record texts by type, and
' counts the type 1 and type 2 records it writes. Form_Load points the data objects at the shared
' connection, applies the edit masks and increments the shared open-form counter, which
' Form_Unload decrements. fPesqFil fills the shared address and phone fields from the FILIAL table
' and can retry across the unified companies. The handlers follow one error pattern, where the
' error service's return code chooses retry, skip or failure.
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6FileMethods

Partial Friend Class f76Rais2008
	Inherits VBLibrary.VB6Form
	
	
	
    ''' <summary>
    ''' Returns 0 on success and -1 when the error handler does not resume. A type other than 0, 1,
    ''' 2 or 9 writes nothing and still returns 0. The 550-character fixed string pads short record
    ''' text with spaces and cuts longer text, so every line has the same width.
    ''' </summary>
    Private Function fGravaRAIS(ByRef pTpReg As Short) As Short
        Dim I_Ret As Short
        Dim vLinha As VBLibrary.VB6FixedString

        'Declara uma variável com o tamanho da linha de registro
        'para ajuste.
        vLinha = New VBLibrary.VB6FixedString(550)
        On Error GoTo Trata_Erro

        Select Case pTpReg
            Case 0
                vLinha.Value = Reg0Tx
                FilePrintLine6(ArqMagto, vLinha.Value)
            Case 1
                vLinha.Value = Reg1Tx
                FilePrintLine6(ArqMagto, vLinha.Value)

                ' Only types 1 and 2 are counted; header type 0 and trailer type 9 are not.
                vr_Tp1_Tot = vr_Tp1_Tot + 1
            Case 2
                vLinha.Value = Reg2Tx
                FilePrintLine6(ArqMagto, vLinha.Value)

                vr_Tp2_Tot = vr_Tp2_Tot + 1
            Case 9
                vLinha.Value = Reg9Tx
                FilePrintLine6(ArqMagto, vLinha.Value)
        End Select

        fGravaRAIS = 0
labExit:
        Exit Function

Trata_Erro:
        ' A return of 4 repeats the failing statement and a return of 5 skips it; any other code
        ' returns -1.
        I_Ret = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Gravação RAIS")
        Select Case I_Ret
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGravaRAIS = -1
        Resume labExit
End Function

    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
	Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
    ' Show(0) opens the report form modeless, so the hourglass only covers its loading.
    f76RaisEspImp.Show(0)
	Me.Refresh()
    Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
End Sub

    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        ' -----------------     BOTÕES DA TOOLBAR     --------------------
        Dim I_Ret As Short
        On Error GoTo Trata_Erro

        ' Only the "SAI" key does anything: it unloads the form.
        Select Case button.Key
            Case "SAI"
                Unload6(Me)
        End Select

        Exit Sub

Trata_Erro:

        I_Ret = oErr.CR_ExibeErros(Err.Number, Err.Description, 16)

        Exit Sub
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        Call setaHelpContextID(Me)

        Me.Icon = FMDI.Icon
        Me.Top = 50
        Me.Left = 200

        ' The string passed to CR_SetBarra sets the state of the toolbar buttons.
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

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

        ' The global option can only be used when the restriction check returns zero.
        If oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        sCodEmp = HSIS.CodEmpresa

        lblRacaCor.Caption = ""
        opTpPess(0).Value = True
        Call sCarregaTpPess(lstTpPes, 4)
        ' The mirror report controls appear for this single custom ID only.
        If HSIS.CustomID = "CST0004" Then
            lblEspelho.Visible = True
            cmdRelEsp.Visible = True
            ShpEspelho.Visible = True
        Else
            lblEspelho.Visible = False
            cmdRelEsp.Visible = False
            ShpEspelho.Visible = False
        End If

        ' Incremented before the mask checks, so an early Exit Sub still leaves the count raised
        ' until Form_Unload lowers it.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1

        ' Obtém as mascaras para edição
        If oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            Call oErr.CR_Msg(30, 64, "Crítica")
            Me.cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCGC.Mask = CGCMask
        End If

        If oModObj.CR_fGetMascEdicao(5, "global", CEImask, CeiFormat) > 0 Then
            Call oErr.CR_Msg(31, 64, "Crítica")
            Me.cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCEI.Mask = CEImask

        End If

        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            Call oErr.CR_Msg(32, 64, "Crítica")
            Me.cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCPF.Mask = CPFMask
            txeCpfRespEntrega.Mask = CPFMask
        End If

        If oModObj.CR_fGetMascEdicao(12, "global", CodMnIBGEmask, CodMnIBGEformat) > 0 Then
            Call oErr.CR_Msg(34, 64, "Crítica")
            Me.cmdGeraRAIS.Enabled = False
            Exit Sub
        Else
            txeCodMunIBGE.Mask = CodMnIBGEmask
        End If

        oAudit.CR_Registra("RAIS")

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' Errors are ignored here so every release step runs and the counter is still decremented.
        On Error Resume Next

        ChDrive(HSIS.Drive)

        dset = Nothing
        dsetvt = Nothing
        dsetrat = Nothing
        dsetrai = Nothing

        oRais = Nothing
        oRaisTrab = Nothing

        oEstCUs = Nothing

        DoEvents6()
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        'verifica quantos formularios estao abertos
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1

    End Sub

    ''' <summary>
    ''' Returns 0 when the branch exists and its phone is valid; otherwise it shows a message and
    ''' returns -1.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Short) As Short
        Dim szSQL As String = ""
        Dim I_Ret As Short
        Dim rs As ADODB.Recordset
        Dim vUnif As Short
        Dim TelCtrl As String = ""
        Dim X_Emp As String = ""

        On Error GoTo Trata_Erro

        ' Placeholder values stay in the shared fields if the lookup fails before they are filled.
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

        '---------------------------------------------------------------
        'a principio eh sempre a da empresa logada
        X_Emp = sCodEmp
        vUnif = 0
ProximaEmp:
        '---------------------------------------------------------------

        szSQL = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(X_Emp, "'", "''") & "'"
        szSQL = szSQL & " AND filNroFilial = " & CStr(PNroFilial)

        rs = HSIS.BDConexao.Execute(szSQL, , 0)

        If rs.EOF Then
            If chkProcUnif.Value = 0 Then
                I_Ret = oErr.CR_Msg(378, 16, "Crítica")
                fPesqFil = -1
            Else
                ' The body always jumps back, so each miss moves on by one entry. With an upper
                ' bound of 2, the lookup tries the logged company, then entry 1, then entry 2, and
                ' shows the message after that.
                For vUnif = vUnif + 1 To UBound6(tbEmpUnif) Step 1
                    X_Emp = tbEmpUnif(vUnif)
                    rs.Close()
                    rs = Nothing
                    GoTo ProximaEmp
                Next
                MsgBox6("Filial inexistente no Cadastro de Filiais! RAIS - PesquisaFilial " & X_Emp & "-" & CStr(PNroFilial), MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            End If
        Else
            ' The street is the description of the place-type code followed by the street name.
            rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rs.Fields("filCodTipoLogradouro").Value, 0)
            rua &= " " & rs.Fields("filEndRua").Value
            numero = rs.Fields("filEndNumero").Value
            complem = rs.Fields("filEndComplem").Value
            bairro = rs.Fields("filEndBairro").Value
            cep = rs.Fields("filEndCEP").Value
            cdmunic = rs.Fields("filCodMunIBGE").Value
            cidade = rs.Fields("filEndCidade").Value
            estado = rs.Fields("filEndEstado").Value
            TelCtrl = Trim(rs.Fields("filTelefone").Value)
            ' The phone must be "DDD-number" with both parts numeric. For "11-12345678", the dash
            ' is at position 3, which gives DDD "11" and number "12345678".
            vUnif = InStr(TelCtrl, "-")
            If vUnif = 0 Then
                ' By this point the address fields are already filled, but -1 tells the caller the
                ' phone is unusable.
                I_Ret = oErr.CR_Msg(374, 16, "RAIS Filial: " & CStr(PNroFilial))
                fPesqFil = -1
            ElseIf Not IsNumeric6(Mid(TelCtrl, 1, vUnif - 1)) Then
                I_Ret = oErr.CR_Msg(374, 16, "RAIS Filial: " & CStr(PNroFilial))
                fPesqFil = -1
            ElseIf Not IsNumeric6(Mid(TelCtrl, vUnif + 1, Len6(TelCtrl))) Then
                I_Ret = oErr.CR_Msg(374, 16, "RAIS Filial: " & CStr(PNroFilial))
                fPesqFil = -1
            Else
                DDDTelefone = Mid(TelCtrl, 1, vUnif - 1)
                NroTelefone = Mid(TelCtrl, vUnif + 1, Len6(TelCtrl))
                fPesqFil = 0
            End If

        End If

labExit:
        ' Every exit path passes through here, so the recordset is closed even after an error.
        If Not rs Is Nothing Then rs.Close()
        rs = Nothing
        szSQL = ""
        Exit Function

Trata_Erro:
        ' Same choice as in fGravaRAIS: 4 retries, 5 skips, anything else returns -1.
        I_Ret = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "RAIS Filial: " & CStr(PNroFilial))
        Select Case I_Ret
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fPesqFil = -1
        Resume labExit
    End Function

End Class
