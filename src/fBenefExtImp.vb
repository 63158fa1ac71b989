' Prints the external-beneficiaries report using the filters typed on the fBenefExt form.
' Form_Load enables the print button and the third filter option from that form's values. The
' toolbar handler either closes the form or calls sImprime. sImprime turns the company's CGC and
' CPF edit formats into print masks, builds the selection formula, passes report formulas and runs
' the report held in Report1.
Option Strict Off
Option Explicit On

Imports VBLibrary
Partial Friend Class fBenefExtImp
	Inherits VB6Form
	Dim CGCFormat As String = ""
	Dim CGCMask As String = ""
	Dim CPFFormat As String = ""
	Dim CPFMask As String = ""
	Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios

	Private Sub sImprime()

		On Error GoTo trataerro
		Dim i As Short
		Dim sMaskImpFilial As String = ""
		Dim sMaskImpCPF As String = ""
		Dim sFormula As String = ""

		' The first call fills the CGC mask and format and the second fills the CPF ones. A
		' positive return shows a message and leaves before the hourglass is set, so the cursor
		' never changes.
		If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
			CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO30, vbInformation, "Crítica")
			Exit Sub
		End If
		If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
			CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO32, vbInformation, "Crítica")
			Exit Sub
		End If

		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

		' Converts the edit format into a print mask: each "@" becomes "X", a "\" is dropped and
		' the character after it is copied, and the scan stops at the first space or after 30
		' characters. For example, "@@.@@@\-@@" becomes "XX.XXX-XX".
		For i = 1 To 30
			Select Case Mid(CGCFormat, i, 1)
				Case " " : Exit For
				Case "@" : sMaskImpFilial = sMaskImpFilial & "X"
				Case "\" ' Não formata
				Case Else : sMaskImpFilial = sMaskImpFilial & Mid(CGCFormat, i, 1)
			End Select
		Next
		For i = 1 To 30
			Select Case Mid(CPFFormat, i, 1)
				Case " " : Exit For
				Case "@" : sMaskImpCPF = sMaskImpCPF & "X"
				Case "\" ' Não formata
				Case Else : sMaskImpCPF = sMaskImpCPF & Mid(CPFFormat, i, 1)
			End Select
		Next

        Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados() _
                        , CR77Lib.CR_oRegConexao.UserID() _
                        , CR77Lib.CR_oRegConexao.UserPWD())

		' Selection Formula

		sFormula = "{BENEF_EXT_HEADER.behCodEmpresa} = '" & CR77LibLogin.HSIS.CodEmpresa _
					 & "' and {BENEF_EXT_HEADER.behAnoRef} = " & CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(fBenefExt.txeAnoRef))) _
					 & " and {BENEF_EXT_HEADER.behCodRetencao} = '" & Replace(CStr(fBenefExt.txCdRetIR.Text), "'", "''") _
					 & "' and {RUBRICA.rubCodEmpresa} in ['" & CR77Lib.P_EmpRubrica & "', '   ']"
		' Option 1 adds a branch filter and option 2 adds a branch and beneficiary-code filter.
		' With neither option set, the report covers every branch of the company, year and
		' retention code.
		If optOpc(1).Value = True Then

			sFormula = sFormula & " and {BENEF_EXT_HEADER.behNroFilial} = " & CStr(Val(fBenefExt.cbFilial.Text))
		ElseIf optOpc(2).Value = True Then

			sFormula = sFormula & " and {BENEF_EXT_HEADER.behNroFilial} = " & CStr(Val(fBenefExt.cbFilial.Text)) _
					 & " and {BENEF_EXT_HEADER.behCodBenefExt} = " & CStr(Val(fBenefExt.txNroMatric.Text))
		End If

		Report1.SelectionFormula = sFormula

		' Fórmulas

		Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 0)
		' Máscara de impressão de cada Empresa
		Report1.SetFormula("maskImpFilial= '" & sMaskImpFilial & "'", 1)		' Filial
		Report1.SetFormula("maskImpCPF= '" & sMaskImpCPF & "'", 2)

		Report1.SetFormula("AnoBase= " & CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(fBenefExt.txeAnoRef))), 3)

		' Nome do Report

		Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrbnex", False, 0)

		' A failed Action is reported here and does not raise an error, so trataerro does not run.
		If Not Report1.Action(1) Then
			CR77Lib.oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Impressão", 0)
		End If

' Both the normal path and the error handler end here, so the cursor is always restored.
Sai:
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
		Exit Sub
trataerro:
		CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Impressão", 0)
		Resume Sai

	End Sub
	Private Sub CRTBAR1_Clicado(ByVal button As VB6Button) Handles CRTBAR1.Clicado
	' Errors raised inside sImprime are handled by sImprime's own handler, so this handler only
	' sees errors from the dispatch or the unload.
	On Error GoTo trataerro
		Select Case button.Key
			Case "SAI"
				VB6Methods.Unload6(Me)
			Case "IMPRIME"
				sImprime()
		End Select
		Exit Sub
trataerro:
		CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Operação", 0)
	End Sub

	Private Sub Form_Load() Handles MyBase.Load

		CR77Lib.setaHelpContextID(Me)

		CRTBAR1.CR_MostraTitulo(CBool(CR77LibLogin.HSIS.MostraTituloTBar))
		CRTBAR1.CR_SetBarra("0000001")

		' Printing is allowed only when the year has four characters and the retention code is not
		' blank. The second check disables the button for a blank code and re-enables it only when
		' the year is also valid.
		If VB6Methods.Len6(CRLib80.CRBiblioteca.GetTextBoxValue(fBenefExt.txeAnoRef)) <> 4 Then
			CRTBAR1.CR_SetBotao(CRToolBar80.crEnumTBBotoes.crTBIMPRIME, CRToolBar80.crEnumTBBotaoStatus.crBtnDesativado)
		Else
			CRTBAR1.CR_SetBotao(CRToolBar80.crEnumTBBotoes.crTBIMPRIME, CRToolBar80.crEnumTBBotaoStatus.crBtnHabilitado)
		End If
		If Trim(fBenefExt.txCdRetIR.Text) = "" Then
			CRTBAR1.CR_SetBotao(CRToolBar80.crEnumTBBotoes.crTBIMPRIME, CRToolBar80.crEnumTBBotaoStatus.crBtnDesativado)
		ElseIf VB6Methods.Len6(CRLib80.CRBiblioteca.GetTextBoxValue(fBenefExt.txeAnoRef)) = 4 Then
			CRTBAR1.CR_SetBotao(CRToolBar80.crEnumTBBotoes.crTBIMPRIME, CRToolBar80.crEnumTBBotaoStatus.crBtnHabilitado)
		End If
		' Filtering by one beneficiary needs a numeric registration number.
		If Not VB6Methods.IsNumeric6(fBenefExt.txNroMatric.Text) Then
			optOpc(2).Enabled = False
		Else
			optOpc(2).Enabled = True
		End If

		CR77LibView.CR_s76CenterForm(Me)

		' Replaces the instance created with the field, so each load starts with a fresh report
		' manager before the preview is set up.
		Report1 = New CRRelMgr80.CRGerenciadorRelatorios

		CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Beneficiários Externos")

	End Sub

	Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
	End Sub
End Class
