' Drives a RAIS form's events. It loads person types from TIPO_PESSOA into a list and shows one
' identifier frame for the chosen person type. It copies picklist results into fields, sets input
' masks on focus, derives the reference year's first and last dates, and checks state and value
' entries. Database errors go to oErr.CR_TrataErros, whose return code chooses retry, skip or
' cleanup.
Partial Friend Class f77Rais2015
	Inherits VBLibrary.VB6Form

	''' <summary>
	''' Returns six integer digits plus two decimals with no separator, e.g. 1234.5 formats as
	''' "001234.50", giving "001234" &amp; "50" = "00123450"; zero or any error gives "00000000".
	''' </summary>
	Private Function fFmtVlr6x2(pValor As Object) As String
		
		On Error GoTo L0
		
		Dim vrValor As Double
		
		vrValor = oLib.CR_fFormataValor(pValor)
		If vrValor = 0 Then
			fFmtVlr6x2 = "00000000"
			Exit Function
		End If
		
		fFmtVlr6x2 = Strings.Left(VBLibrary.VB6Methods.Format6(vrValor, "000000.00", 0, 0), 6) & Strings.Right(VBLibrary.VB6Methods.Format6(vrValor, "000000.00", 0, 0), 2)
		Exit Function
		
L0: 
		fFmtVlr6x2 = "00000000"
		
	End Function
	
	''' <summary>
	''' Keeps digits in order, e.g. "12.345-6" gives "123456"; blank input returns "0", but
	''' non-blank input without digits returns an empty string.
	''' </summary>
	Private Function fSoNumeros(ByVal pValor As String) As String
		
		Dim viI As Short
		Dim vrValor As String
		Dim vrValCod As String
		Dim vrTam As Short
		
		vrValor = Trim(pValor)
		
		vrTam = VBLibrary.VB6Methods.Len6(vrValor)
		
		vrValCod = ""
		
		If vrTam = 0 Then
			fSoNumeros = "0"
			Exit Function
		End If
		
		For viI = 1 To vrTam
			If Mid(vrValor, viI, 1) >= "0" And Mid(vrValor, viI, 1) <= "9" Then
				vrValCod = vrValCod & Mid(vrValor, viI, 1)
			End If
		Next viI
		
		fSoNumeros = vrValCod
		
	End Function
	
	''' <summary>
	''' Mode 0 filters on tppTipoFisJur = 1, mode 2 loads every row, and mode 4 also requires
	''' tppPesFisCadastro = 1. Each row is listed as "code-denomination", and vtTpPess grows by one
	''' per row.
	''' </summary>
	Private Sub sCarregaTpPess(ByRef pLstTpPess As VBLibrary.VB6ListBox, ByRef pModo As Short)
		
		Dim vrQuery As String
		Dim vrRs As ADODB.Recordset
		Dim viI As Short
		Dim viRetorno As Short
		vrQuery = ""
		
		On Error GoTo L1
		
		Select Case pModo
			Case 0
				vrQuery = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
			Case 2
				vrQuery = "SELECT * FROM TIPO_PESSOA"
			Case 4
				vrQuery = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
		End Select
		
		vrRs = HSIS.BDConexao.Execute(vrQuery)
		viI = 0
		
		Do While Not (vrRs.EOF)
			
			pLstTpPess.AddItem((vrRs.Fields("tppCodTipoPessoa").Value & "-") & vrRs.Fields("tppDenominacao").Value)
			viI = viI + 1
			ReDim Preserve vtTpPess(viI)
			
			vrRs.MoveNext()
		Loop 
		
' Reached both after the loop and after error handling, so the recordset is closed on every exit
' path.
L0: 
		If Not vrRs Is Nothing Then
			vrRs.Close()
			vrRs = Nothing
		End If
		vrQuery = ""
		Exit Sub
		
L1: 
		viRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Tipos de Pessoa - RAIS")
		' Return 4 retries the failing statement, 5 continues after it, and any other value goes
		' to cleanup.
		If viRetorno = 4 Then
			Resume 
		ElseIf viRetorno = 5 Then 
			Resume Next
		End If
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Index is not read; the option values decide, with the first showing the CNPJ frame, the
	''' second the CEI frame and any other the CPF frame.
	''' </summary>
	Private Sub opTpPess_Click(ByRef Index As Short)

		If opTpPess(0).Value = True Then
			frCNPJ.Visible = True
			frCei.Visible = False
			frCPF.Visible = False
		ElseIf opTpPess(1).Value = True Then
			frCNPJ.Visible = False
			frCei.Visible = True
			frCPF.Visible = False
		Else
			frCNPJ.Visible = False
			frCei.Visible = False
			frCPF.Visible = True
		End If

	End Sub

	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
		' A false Status clears the fields tied to picklists 0 and 4; other picklists are left
		' unchanged.
		If Status = False Then
			Select Case Indice
				Case 0
					txRacaCor.Text = ""
					lblRacaCor.Caption = ""
				Case 4
					vrCodGrupo = 0
					txDenomGrupo.Text = ""
			End Select
			Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
			Exit Sub
		End If

		Select Case Indice
			Case 0
				txRacaCor.Text = PL1.Retorno1
				lblRacaCor.Caption = PL1.Retorno2
			Case 1
				txEndEstado.Text = PL1.Retorno1
			Case 4
				' Stores the group code numerically via Val and selects the second group option.
				vrCodGrupo = Val(PL1.Retorno1)
				txDenomGrupo.Text = PL1.Retorno2
				opGrupo.Item(1).Value = True
		End Select

		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub

	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub

	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
		txeAnoRef.Mask = "####"
	End Sub

	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
		
		' Year 2015 gives dtInicio "01/01/2015" and DtFinal "31/12/2015"; an empty year clears
		' both.
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
			dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			dtInicio = VBLibrary.VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
			DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			DtFinal = VBLibrary.VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
		Else
			dtInicio = ""
			DtFinal = ""
		End If

	End Sub

	Private Sub txeDtGeracao_GotFocus() Handles txeDtGeracao.GotFocus
		txeDtGeracao.Mask = "##/##/####"
	End Sub

	Private Sub txeDtRetif_GotFocus() Handles txeDtRetif.GotFocus
		txeDtRetif.Mask = "##/##/####"
	End Sub

	Private Sub txeEndCep_GotFocus() Handles txeEndCep.GotFocus
		txeEndCep.Mask = "#####-###"
	End Sub

	Private Sub txEndEstado_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txEndEstado.KeyDown

		' Only Enter triggers the check; the state is uppercased before lookup, and an unknown
		' code shows message 24 and keeps focus.
		If KeyCode <> 13 Then Exit Sub

		If Trim(txEndEstado.Text) = "" Then Exit Sub

		txEndEstado.Text = UCase(txEndEstado.Text)

		If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
			oErr.CR_Msg(24, 64, "Crítica")
			txEndEstado.SetFocus()
			Exit Sub
		End If

	End Sub

	Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress

		' On Enter, non-numeric text keeps focus; numeric text is formatted, e.g. 1234.5 becomes
		' "1,234.50".
		If KeyAscii = 13 Then
			If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) = False Then
				oErr.CR_Msg(24, 16, "Crítica")
				txVal.SetFocus()
				Exit Sub
			End If
			txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If

	End Sub

	Private Sub txVal_LostFocus() Handles txVal.LostFocus
		' Non-numeric text is left as typed when focus leaves.
		If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) = True Then
			txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If
	End Sub
End Class
