Imports VB = Microsoft.VisualBasic
Imports VBFunctions = VBLibrary.VB6Methods
Partial Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form
	
	'*******************************************************************************
	'*         SISTEMA....: * Calculo Trabalhista                                  *  *                    *
	'*******************************************************************************
	'*      PROGRAMA..: f76Dirf2016ES - Parametros                                 *
	'*         OBJETIVO: Parametros para o processamento.                          *
	'*    DATA: Agosto/2016                                                        *
	'*    Observacao:                                                              *
	'*         PARAMETROS.                                                         *
	'*      nParteRel = 1 - Dados Gerais                                           *
	'*      nParteRel = 2 - Ficha A                                                *
	'*      nParteRel = 3 - Ficha B                                                *
	'*      nParteRel = 4 - Ficha D                                                *
	'*      nParteRel = 5 - Ficha E                                                *
	'*      nParteRel = 6 - Ficha F                                                *
	'*      nParteRel = 7 - Ficha J                                                *
	'*      nParteRel = 8 - Ficha K                                                *
	'*      nParteRel = 9 - Ficha N                                                *
	'*      nParteRel = 10- Ficha P                                                *
	'*      nParteRel = 11- Ficha Q                                                *
	'*      nParteRel = 12- Ficha R                                                *
	'*      nParteRel = 13- Ficha S                                                *
	'*      nParteRel = 14- Ficha T                                                *
	'*      nParteRel = 15- Ficha U                                                *
	'*      nParteRel = 16- Ficha W                                                *
	'*      nParteRel = 17- Ficha X                                                *
	'*      nParteRel = 18- Outras Informações                                     *
	'*      nParteRel = 19- Contribuições Sindicais                                *
	'*      nParteRel = 20- Contribuições a Orgãos Públicos                        *
	'*      nParteRel = 21- Operadoras de Plano de Saúde                           *
	'*      nParteRel = 22- Pensão Alimentícia                                     *
	'*      nParteRel = 23- Processada no A                                        *
	'*******************************************************************************
	
	'A inclusão ou retirada de códigos de rendimentos deverá ser manual. Não deverá ser inseridos códigos novos de forma automática, pois se os valores não
	'atingirem o mínimo exigido, todos os valores serão zerados.
	
	
	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
		If Status = True Then
			' Only picklist index 4 is handled. A confirmed pick stores the group code and name; a
			' cancelled one resets both, leaving code 0 and an empty name.
			Select Case Indice
				Case 4
					' Val gives 0 for non-numeric text, which is the same code a cleared pick
					' leaves.
					vrCodGrupo = Val(PL1.Retorno1)
					txDenomGrupo.Text = PL1.Retorno2
					' A confirmed pick also turns on option 1, so the group choice matches the
					' group just picked.
					opGrupo.Item(1).Value = True
			End Select
		Else
			Select Case Indice
				Case 4
					vrCodGrupo = 0
					txDenomGrupo.Text = ""
			End Select
		End If
		' The cursor goes back to default on every change, picked or cleared.
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		' Picklist errors go to the shared handler with style 16, and then the cursor is reset.
		CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
		With txeAnoRef
			' The four-digit mask limits the year before the dates are built from it on LostFocus.
			.Mask = "####"
		End With
	End Sub
	
	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
		
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
			' The first and last days of the year come from the typed year, in day/month order.
			' For example, 2016 gives 01/01/2016 and 31/12/2016.
			dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			dtInicio = VBFunctions.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
			
			DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			DtFinal = VBFunctions.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
		Else
			' With no year, both dates are cleared to empty strings rather than left from an
			' earlier year.
			dtInicio = ""
			DtFinal = ""
		End If
	End Sub
	
	Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
		txeCPF.Mask = CPFMask
		txeCPF.Format = ""
	End Sub
	
	Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
		Dim sCPF As String = ""
		
		' Validation runs only when Enter is pressed, so a CPF left with Tab or a click is not
		' checked here. Any length other than 11 gets the same message 275 as wrong check digits.
		If KeyCode = System.Windows.Forms.Keys.Enter Then
			sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
			If VBFunctions.Len6(sCPF) = 11 Then
				If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
					CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
					txeCPF.SetFocus()
				End If
			Else
				CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
				txeCPF.SetFocus()
			End If
		End If
	End Sub
	
	Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
		txeCpfRespEst.Mask = CPFMask
		txeCpfRespEst.Format = ""
	End Sub
	
	Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
		Dim sCPF As String = ""
		
		If KeyCode = System.Windows.Forms.Keys.Enter Then
			sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
			' This is the same rule as for txeCPF: Enter only, 11 digits and valid check digits.
			If VBFunctions.Len6(sCPF) = 11 Then
				If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
					CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
					txeCpfRespEst.SetFocus()
				End If
			Else
				CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
				txeCpfRespEst.SetFocus()
			End If
		End If
	End Sub
	
	Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
		If KeyAscii = 13 Then
			' On bad input the text is kept and focus stays here, so the user must correct it
			' before moving on with Enter.
			If VBFunctions.IsNumeric6(txVal.Text) = False Then
				CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
				txVal.SetFocus()
				Exit Sub
			End If
			txVal.Text = VBFunctions.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If
	End Sub
	
	Private Sub txVal_LostFocus() Handles txVal.LostFocus
		' Leaving the field formats only numeric text; anything else stays unchanged and shows no
		' message.
		If VBFunctions.IsNumeric6(txVal.Text) = True Then
			txVal.Text = VBFunctions.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If
	End Sub
	
	Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
		If KeyAscii = 13 Then
			If VBFunctions.IsNumeric6(txValAnualMinimo.Text) = False Then
				CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
				txValAnualMinimo.SetFocus()
				Exit Sub
			End If
			txValAnualMinimo.Text = VBFunctions.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
		End If
	End Sub
	
	Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
		If VBFunctions.IsNumeric6(txValAnualMinimo.Text) = True Then
			txValAnualMinimo.Text = VBFunctions.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
		End If
	End Sub
End Class
