' Form that prints a DIRF mirror report. Form_Load loads the branch list and the CGC and CPF edit
' formats into the shared fields, so it must run before printing. The IMPRIME toolbar button calls
' sImprime, which checks the inputs, turns those formats into print masks and builds a selection
' formula from the company, branch, identification and retention code. sImprime then picks a
' report file and runs it. The picklist fills txCdRetIR, and FormChamador, set before load,
' decides whether Frame4 is shown.
Option Strict Off
Option Explicit On
Friend Class f76DirfEspRRAImp
	Inherits VBLibrary.VB6Form
	''' <summary>
	''' Replaced by a new instance in Form_Load, unless Form_Load exits early on a mask error.
	''' </summary>
	Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios
	''' <summary>
	''' Form_Load hides Frame4 for 0 and shows it for 1; any other value leaves Frame4 as designed.
	''' </summary>
	Private iFormChamador As Short
	Dim maskImpCPF As String = ""
	Dim maskImpFilial As String = ""
	''' <summary>
	''' Filled by CR_fGetMascEdicao in Form_Load. The Format values feed the print masks, and the
	''' Mask values go into txeIdentificacao on focus.
	''' </summary>
	Dim CPFFormat As String = ""
	Dim CPFMask As String = ""
	Dim CGCFormat As String = ""
	Dim CGCMask As String = ""
	
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		InitializeComponents()
	End Sub
	
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub InitializeComponents()
		MyBase.ObjectIsInitializing = True
		InitializeComponent()
		optRel = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {optRel_001, optRel_000})
		OptOrdem = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {OptOrdem_001, OptOrdem_000})
		opTpPessoa = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpPessoa_001, opTpPessoa_000})
		optOpc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {optOpc_002, optOpc_001, optOpc_000})
		opCodImp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opCodImp_000, opCodImp_001})
		MyBase.ObjectIsInitializing = False
	End Sub
	
	''' <summary>
	''' Errors jump to TrataErro, and both paths restore the mouse pointer at Saida.
	''' </summary>
	Private Sub sImprime()
		
		On Error GoTo TrataErro
		
		Dim iResposta As Short
		Dim iJ As Short
		Dim txSelect As String
		
		' Filtering by retention code needs a code, so focus goes to the picklist button.
		If opCodImp(1).Value Then
			If Trim(txCdRetIR.Text) = "" Then
				iResposta = CR77Lib.oErr.CR_Msg(293, vbInformation, "Crítica")
				cmdPLst.SetFocus()
				Exit Sub
			End If
		End If
		
		' Filtering by a single identification needs a value.
		If optOpc(2).Value Then
			If Trim(CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeIdentificacao))) = "" Then
				iResposta = CR77Lib.oErr.CR_Msg(24, vbInformation, "Crítica")
				txeIdentificacao.SetFocus()
				Exit Sub
			End If
		End If
		
		
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		
		
		
		'montando a mascara da fialial
		maskImpFilial = ""
		maskImpCPF = ""
		' Each format is read up to 30 characters or the first space. "@" becomes "X", "\" is
		' dropped and the rest is copied. For example "@@@\.@@@-@@" gives "XXX.XXX-XX". Past the
		' end, Mid returns an empty string, so nothing more is added.
		iJ = 1
		Do While iJ <= 30
			If Mid(CGCFormat, iJ, 1) = " " Then
				Exit Do
			Else
				If Mid(CGCFormat, iJ, 1) = "@" Then
					maskImpFilial = maskImpFilial & "X"
				Else
					If Mid(CGCFormat, iJ, 1) = "\" Then
						'Não colocar nada
					Else
						maskImpFilial = maskImpFilial & Mid(CGCFormat, iJ, 1)
					End If
				End If
			End If
			iJ = iJ + 1
		Loop 
		iJ = 1
		Do While iJ <= 30
			If Mid(CPFFormat, iJ, 1) = " " Then
				Exit Do
			Else
				If Mid(CPFFormat, iJ, 1) = "@" Then
					maskImpCPF = maskImpCPF & "X"
				Else
					If Mid(CPFFormat, iJ, 1) = "\" Then
						'Não colocar nada
					Else
						maskImpCPF = maskImpCPF & Mid(CPFFormat, iJ, 1)
					End If
				End If
			End If
			iJ = iJ + 1
		Loop 
		
		' Logs on with the shared connection data before the report is run.
		Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)
		
		txSelect = ""
		' Code "1889" switches the filter to the DIRF_RRA table and later the report file to
		' "rresrr"; every other code uses DIRF.
		If txCdRetIR.Text = "1889" Then
			txSelect = "{DIRF_RRA.drfCodEmpresa} = '" & CR77LibLogin.HSIS.CodEmpresa & "'"
		Else
			txSelect = "{DIRF.drfCodEmpresa} = '" & CR77LibLogin.HSIS.CodEmpresa & "'"
		End If
		
		If txCdRetIR.Text = "1889" Then
			If optOpc(1).Value = True Then
				' Val reads only the leading number of the combo text, so "12 - Centro" filters
				' branch 12.
				txSelect = txSelect & " AND {DIRF_RRA.drfNroFilial} = " & Val(cbFilial.Text)
			Else
				If optOpc(2).Value = True Then
					txSelect = txSelect & " AND {DIRF_RRA.drfNroFilial} = " & Val(cbFilial.Text)
					If opTpPessoa(0).Value = True Then
						' Single quotes are doubled so the typed value stays inside the formula
						' string literal.
						txSelect = txSelect & " AND {DIRF_RRA.drfIdentificacao} = '" & Replace(CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeIdentificacao)), "'", "''") & "'"
					Else
						txSelect = txSelect & " AND {DIRF_RRA.drfIdentificacao} = '" & Replace(CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeIdentificacao)), "'", "''") & "'"
					End If
				End If
			End If
			If opCodImp(1).Value = True Then
				txSelect = txSelect & " AND {DIRF_RRA.drfCodRetencao} = '" & txCdRetIR.Text & "'"
			End If
		Else
			If optOpc(1).Value = True Then
				txSelect = txSelect & " AND {DIRF.drfNroFilial} = " & Val(cbFilial.Text)
			Else
				If optOpc(2).Value = True Then
					txSelect = txSelect & " AND {DIRF.drfNroFilial} = " & Val(cbFilial.Text)
					If opTpPessoa(0).Value = True Then
						txSelect = txSelect & " AND {DIRF.drfIdentificacao} = '" & Replace(CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeIdentificacao)), "'", "''") & "'"
					Else
						txSelect = txSelect & " AND {DIRF.drfIdentificacao} = '" & Replace(CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeIdentificacao)), "'", "''") & "'"
					End If
				End If
			End If
			If opCodImp(1).Value = True Then
				txSelect = txSelect & " AND {DIRF.drfCodRetencao} = '" & txCdRetIR.Text & "'"
			End If
		End If
		
		' The formula combines the company with the optional branch, identification and
		' retention-code filters.
		Report1.SelectionFormula = txSelect
		
		' Formula slots 0 to 3 carry the company name, both masks and the sort order.
		Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 0) 'Empresa Emitente
		Report1.SetFormula("maskImpCPF= '" & maskImpCPF & "'", 1)
		Report1.SetFormula("maskImpFilial= '" & maskImpFilial & "'", 2)
		
		If OptOrdem(0).Value Then 'Alfabética
			Report1.SetFormula("OrdemEmissao= 'ALFA'", 3)
		Else
			Report1.SetFormula("OrdemEmissao= 'NUM'", 3)
		End If
		
		If txCdRetIR.Text = "1889" Then
			Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rresrr", False, 0)
		Else
			' iResposta is reused as the index of the checked optRel. It starts at 0 and is
			' changed only on the early exits above, so with no option checked, "rresdf" is used.
			For iJ = 0 To optRel.Count - 1
				If optRel(iJ).Value Then
					iResposta = iJ
					Exit For
				End If
			Next iJ
			Select Case iResposta
				Case 0
					Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rresdf", False, 0)
				Case 1
					Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rresdi", False, 0)
			End Select
		End If
		
		
		' A false result from Action(1) means the report failed, and its own error code and
		' message are shown.
		If Not Report1.Action(1) Then
			iResposta = CR77Lib.oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
		End If
		
		
Saida: 
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
		Exit Sub
		
TrataErro: 
		iResposta = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Impressão", 0)
		Resume Saida
		
	End Sub
	
	''' <summary>
	''' The hourglass is reset in PL1_Change or PL1_TrapError once the picklist answers.
	''' </summary>
	Private Sub cmdPLst_Click() Handles cmdPLst.Click
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
		PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
		PL1.Tipo = CRPLst80.crEnumTipoPickList.stPickList 'tipo de pick selecionado
		PL1.Titulo = "Cód. de Retenção IRRF" 'titulo apresentado no picklist
		PL1.Sql = "CDRETIR"
		PL1.Ativa() 'carrega o Pick
	End Sub
	
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
		
		On Error GoTo TrataErro
		
		' Keys other than "SAI" and "IMPRIME" are ignored.
		Select Case button.Key
			
			Case "SAI"
				
				VBLibrary.VB6Methods.Unload6(Me)
				
			Case "IMPRIME"
				
				sImprime()
				
		End Select
		
		Exit Sub
		
TrataErro: 
		
		Dim tmpErro As Short
		tmpErro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
		
	End Sub

	
	
	Private Sub Form_Load() Handles MyBase.Load


        CR77Lib.setaHelpContextID(Me)


        CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)

        CRTBAR1.CR_SetBarra("0000001")

        CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 0)

        ' If either mask lookup returns a value above 0, the load stops before centering and
        ' report setup. The format fields then stay empty, and sImprime builds empty masks.
        If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            CR77Lib.oErr.CR_Msg(30, vbInformation, "Crítica")
            Exit Sub
        Else
            If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
                CR77Lib.oErr.CR_Msg(30, vbInformation, "Crítica")
                Exit Sub
            End If
        End If

        CR77LibView.CR_s76CenterForm(Me)

        'Inicialização do Relatório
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
	
	
	''' <summary>
	''' Clears the mask and text so that txeIdentificacao_GotFocus applies the mask of the newly
	''' chosen person type.
	''' </summary>
	Private Sub opTpPessoa_Click(ByRef Index As Short)
		txeIdentificacao.Mask = ""
		txeIdentificacao.Text = ""
	End Sub
	
	''' <summary>
	''' A false Status means nothing was chosen, so the retention code is cleared.
	''' </summary>
	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
		If Status = False Then
			txCdRetIR.Text = ""
		Else
			txCdRetIR.Text = CStr(PL1.Retorno1)
		End If
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	''' <summary>
	''' opTpPessoa(0) takes the CPF mask; any other choice takes the CGC mask.
	''' </summary>
	Private Sub txeIdentificacao_GotFocus() Handles txeIdentificacao.GotFocus
		If opTpPessoa(0).Value = True Then
			txeIdentificacao.Mask = CPFMask
		Else
			txeIdentificacao.Mask = CGCMask
		End If
	End Sub

    ''' <summary>
    ''' Must be set before the form loads, since Form_Load reads it.
    ''' </summary>
    Public WriteOnly Property FormChamador() As Short
        Set(ByVal Value As Short)
            iFormChamador = Value
        End Set
    End Property

End Class
