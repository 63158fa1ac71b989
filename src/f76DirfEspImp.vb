' Form for choosing filters and printing the DIRF mirror report. Form_Load fills the branch list,
' reads the user's CNPJ and CPF edit masks into fields and sets up the report manager. The
' toolbar's IMPRIME button calls sImprime, which checks the inputs, turns the edit formats into
' print masks, builds the selection formula and report formulas, picks the report file and runs
' it. The picklist puts the chosen withholding code into txCdRetIR. FormChamador must be set
' before the form loads, because Form_Load reads it to show or hide Frame4.
Option Strict Off
Option Explicit On
Friend Class f76DirfEspImp
    Inherits VBLibrary.VB6Form
    Private Report1 As New CRRelMgr80.CRGerenciadorRelatorios

    ''' <summary>
    ''' Set only through FormChamador and read only in Form_Load: 0 hides Frame4, 1 shows it, and
    ''' any other value leaves Frame4 as it is.
    ''' </summary>
    Private iFormChamador As Short

    ''' <summary>
    ''' Print masks rebuilt from CPFFormat and CGCFormat on every sImprime call and passed to the
    ''' report as formulas 1 and 2.
    ''' </summary>
    Private maskImpCPF As String = ""
    Private maskImpFilial As String = ""

    'Mascaras de CPF e CNPJ
    Dim CPFFormat As String = ""
    ''' <summary>
    ''' Filled in Form_Load by CR_fGetMascEdicao (code 4 for CNPJ, 6 for CPF); the Mask values go on
    ''' txeIdentificacao when it gets focus, and the Format values feed the print masks.
    ''' </summary>
    Dim CPFMask As String = ""
    Dim CGCFormat As String = ""
    Dim CGCMask As String = ""

    '=========================================================================
    ' Metodo : sImprime
    ' Finalidade : Envia para impressao
    '=========================================================================
    Private Sub sImprime()
        On Error GoTo TrataErro

        Dim c As Short
        Dim sFiltro As String = ""
        Dim iResp As Short
        Dim I As Short
        Dim sMsg As String

        '
        ' Se o usuario escolher imprimir um determinado codigo de retencao
        ' e nao estiver especificado qual, exibe msg e volta para o cmdCodRetIR
        '---------------------------------------------------------------------
        If opCodImp(1).Value = True Then
            ' A blank code sends focus to the picklist button rather than the text box, so the
            ' user picks a code.
            If Trim(txCdRetIR.Text) = "" Then
                iResp = oErr.CR_Msg(293, vbInformation, "Crítica")
                cmdPLst.SetFocus()
                Exit Sub
            End If
        End If
        '
        ' Se o usuario escolher imprimir por beneficiario especificado e
        ' nao estiver especificado qual, exibe msg e volta para o txeIdentificacao
        '------------------------------------------------------------------------
        If optOpc(2).Value = True Then
            If Trim(CRLib80.CRBiblioteca.GetTextBoxValue(txeIdentificacao)) = "" Then
                iResp = oErr.CR_Msg(24, vbInformation, "Crítica")
                txeIdentificacao.SetFocus()
                Exit Sub
            End If
        End If

        '
        ' Seta a ampulheta
        '-----------------
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' Pega o formato da Mascara CNPJ do usuario
        maskImpFilial = ""
        maskImpCPF = ""
        ' Each "@" becomes "X", each "\" is dropped but the character after it is kept, and the
        ' loop stops at the first space or after 30 characters; e.g. "@@.@@@\-@@" gives
        ' "XX.XXX-XX". Past the end of the string, Mid returns "", which adds nothing.
        For c = 1 To 30
            sMsg = Mid(CGCFormat, c, 1)
            If sMsg = " " Then Exit For
            If sMsg = "@" Then
                maskImpFilial = maskImpFilial & "X"
            ElseIf sMsg <> "\" Then
                maskImpFilial = maskImpFilial & Mid(CGCFormat, c, 1)
            End If
        Next c
        '
        ' Pega o formato da Mascara CPF do usuario
        For c = 1 To 30
            sMsg = Mid(CPFFormat, c, 1)
            If sMsg = " " Then Exit For
            If sMsg = "@" Then
                maskImpCPF = maskImpCPF & "X"
            ElseIf sMsg <> "\" Then
                maskImpCPF = maskImpCPF & Mid(CPFFormat, c, 1)
            End If
        Next c

        '
        ' selection formula
        '------------------
        Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)
        ' Text values have single quotes doubled so they stay inside the formula's quoted
        ' literals; the branch number goes through Val, so an empty combo gives 0.
        sFiltro = "{DIRF.drfCodEmpresa} = '" & CR77LibLogin.HSIS.CodEmpresa & "'"
        If optOpc(1).Value = True Then
            sFiltro = sFiltro & " AND {DIRF.drfNroFilial} = " & Val(cbFilial.Text)
        ElseIf optOpc(2).Value = True Then
            sFiltro = sFiltro & " AND {DIRF.drfNroFilial} = " & Val(cbFilial.Text)
            ' Both branches add the same clause; the person type only changes which mask
            ' txeIdentificacao_GotFocus applies.
            If opTpPessoa(0).Value Then
                sFiltro = CStr(sFiltro & " AND {DIRF.drfIdentificacao} = '" & Replace(CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeIdentificacao)), "'", "''") & "'")
            Else
                sFiltro = CStr(sFiltro & " AND {DIRF.drfIdentificacao} = '" & Replace(CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeIdentificacao)), "'", "''") & "'")
            End If
        End If
        If opCodImp(1).Value = True Then
            sFiltro = sFiltro & " AND {DIRF.drfCodRetencao} = '" & Replace(txCdRetIR.Text, "'", "''") & "'"
        End If
        Report1.SelectionFormula = sFiltro
        '
        ' FORMULAS
        '---------------------------
        Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 0)
        ' Formula com o formato da Mascara CPF
        Report1.SetFormula("maskImpCPF= '" & maskImpCPF & "'", 1)
        ' Formula com o formato da Mascara CNPJ
        Report1.SetFormula("maskImpFilial= '" & maskImpFilial & "'", 2)
        If OptOrdem(0).Value = True Then
            Report1.SetFormula("OrdemEmissao= 'ALFA'", 3)
        Else
            Report1.SetFormula("OrdemEmissao= 'NUM'", 3)
        End If
        ' iResp still holds its default 0 here, because the earlier message paths exit, so if no
        ' optRel option is checked the detailed report (case 0) is used.
        For I = 0 To optRel.Count - 1
            If optRel(I).Value = True Then
                iResp = I
                Exit For
            End If
        Next I
        Select Case iResp
            Case 0
                'DIRF detalhada
                Report1.ReportFileName = (CR77Lib.CR_f76MontaNomeExterno("rresdf", False, 0))
            Case 1
                'DIRF detalhada - isentos
                Report1.ReportFileName = (CR77Lib.CR_f76MontaNomeExterno("rresdi", False, 0))
        End Select

        '
        ' Imprime o relatorio
        '--------------------
        If Report1.Action(1) = False Then
            iResp = CShort(oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, vbCritical, "Impressão", 0))
        End If
        '
        ' Seta a apontador de mouse como ponteiro
        '----------------------------------------
LabelSai:
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        Exit Sub
        '
TrataErro:
        iResp = CShort(oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical, "Impressão", 0))
        Resume LabelSai
    End Sub


    '=========================================================================
    ' Metodo : cmdPLst_Click
    ' Finalidade : Dispara a picklist do Cód. de Retenção IR
    '=========================================================================
    Private Sub cmdPLst_Click() Handles cmdPLst.Click
        ' The hourglass set here is cleared in PL1_Change or PL1_TrapError when the picklist
        ' reports back.
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
        PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        PL1.Tipo = CRPLst80.crEnumTipoPickList.crTPPersonalizado
        PL1.Titulo = "Cód. de Retenção IRRF"
        PL1.Sql = "CDRETIR"
        PL1.Ativa()
    End Sub


    '=========================================================================
    ' Metodo : CRTBAR1_Clicado
    ' Finalidade : Tratamento de ToolBar
    '=========================================================================
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo TrataErro

        ' "SAI" unloads the form and "IMPRIME" prints; any other key does nothing.
        Select Case button.Key
            Case "SAI" : VBLibrary.VB6Methods.Unload6(Me)
            Case "IMPRIME" : sImprime()
        End Select
        Exit Sub

TrataErro:
        Dim iResp As Short
        iResp = CShort(oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical, "Operação", 0))
    End Sub


    '=========================================================================
    ' Metodo : Form_Load
    ' Finalidade : carrega form
    '=========================================================================
    Private Sub Form_Load() Handles MyBase.Load
        '
        ' Seta os helps do form
        '--------------------
        CR77Lib.setaHelpContextID(Me)
        '
        ' Titulo de janela
        '-----------------
        CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)

        CRTBAR1.CR_SetBarra("0000001")

        ' preenche codigo de filial
        CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 0)

        ' Pega o formato da Mascara do usuario
        If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            oErr.CR_Msg(30, vbInformation, "Crítica")
            Exit Sub
        End If

        ' Pega o formato da Mascara do usuario
        If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            oErr.CR_Msg(30, vbInformation, "Crítica")
            Exit Sub
        End If
        '
        ' Coloca o form com foco e centralizado
        '---------------------------------------
        CR77LibView.CR_s76CenterForm(Me)

        ' Replaces the instance created by the field initializer before the preview settings are
        ' applied.
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Espelho DIRF")

        Select Case iFormChamador
            Case 0
                Frame4.Visible = False
            Case 1
                Frame4.Visible = True
        End Select
    End Sub


    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
    End Sub


    Private Sub opTpPessoa_Click(ByRef Index As Short)
        ' Clears the old mask and value when the person type changes, so a CPF is not left under a
        ' CNPJ mask or the reverse; the new mask is applied on the next GotFocus.
        txeIdentificacao.Mask = ""
        txeIdentificacao.Text = ""
    End Sub


    '=========================================================================
    ' Metodo : PL1_Change
    ' Finalidade : Change do Pick-List
    '=========================================================================
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        ' Status False means nothing was chosen, so any earlier code is cleared rather than kept.
        If Not Status Then
            txCdRetIR.Text = ""
        Else
            txCdRetIR.Text = PL1.Retorno1
        End If
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub


    '=========================================================================
    ' Metodo : PL1_TrapError
    ' Finalidade : Erros da pick-list
    '=========================================================================
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        ' Restoring the pointer here matches PL1_Change, since only one of the two events ends the
        ' picklist call.
        oErr.CR_TrataErros(CodErro, Descricao, vbCritical, "Picklist")
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub


    Private Sub txeIdentificacao_GotFocus() Handles txeIdentificacao.GotFocus
        ' Option 0 is a person, so it gets the CPF mask; otherwise it gets the CNPJ mask.
        If opTpPessoa(0).Value Then
            txeIdentificacao.Mask = CPFMask
        Else
            txeIdentificacao.Mask = CGCMask
        End If
    End Sub

    ''' <summary>
    ''' Write-only; it must be set before Load, since Form_Load is the only reader.
    ''' </summary>
    Public WriteOnly Property FormChamador() As Short
        Set(ByVal Value As Short)
            iFormChamador = Value
        End Set
    End Property
End Class
