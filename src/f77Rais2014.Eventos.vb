' Handles events and helper routines for a RAIS form. It formats amounts as fixed-width digit
' strings and strips non-digits from text. It loads person types from TIPO_PESSOA into a list box
' and shows the CNPJ, CEI or CPF frame that matches the chosen option. It copies or clears
' picklist results in the linked fields and turns the reference year into start and end dates. It
' also checks the state and value fields when Enter is pressed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Friend Class f77Rais2014
	Inherits VB6Form
'DECLARACOES

Private Function fFmtVlr6x2(ByVal pValor As Object) As String
	
	On Error GoTo ErrHandler
	
	Dim wValor As Double
	' The value is formatted to two decimals, then converted to a Double implicitly, which Option
	' Strict Off allows.
	wValor = VB6Methods.Format6(oLib.CR_fFormataValor(pValor), "##################.00", 0, 0)
	If wValor = 0 Then
		fFmtVlr6x2 = "00000000"
	Else
		' The six integer digits and two decimal digits are joined with no separator, so 1234.5
		' gives "001234.50" and then "00123450".
		fFmtVlr6x2 = VB.Left(VB6Methods.Format6(wValor, "000000.00", 0, 0), 6) & VB.Right(VB6Methods.Format6(wValor, "000000.00", 0, 0), 2)
	End If
	
Exit Function

ErrHandler: 
	' Any failure while converting or formatting returns the zero string instead of raising an
	' error.
	fFmtVlr6x2 = "00000000"
	
End Function

Private Function fSoNumeros(ByVal pValor As String) As String
	
	Dim vTrim As String
	Dim vTam As Short
	Dim vAux As Short
	Dim vVal As String
	
	vTrim = Trim(pValor)
	vTam = VB6Methods.Len6(vTrim)
	vVal = ""
	' Blank input returns "0", but non-blank input with no digits returns an empty string;
	' "12.345-6" returns "123456".
	If vTam = 0 Then
		fSoNumeros = "0"
	Else
		For vAux = 1 To vTam
			If Mid(vTrim, vAux, 1) >= "0" And Mid(vTrim, vAux, 1) <= "9" Then
				vVal = vVal & Mid(vTrim, vAux, 1)
			End If
		Next vAux
		fSoNumeros = vVal
	End If
	
End Function

Private Sub sCarregaTpPess(ByRef pLstTpPess As VB6ListBox, ByRef pModo As Short)
	
	Dim wSQL As String
	
	On Error GoTo ErrHandler
	wSQL = ""
	
	' Mode 0 loads physical persons, mode 2 loads every type and mode 4 loads physical persons
	' with a registration; any other mode leaves wSQL empty.
	Select Case pModo
		
		Case 0
			wSQL = "SELECT * FROM TIPO_PESSOA " & "WHERE tppTipoFisJur = 1"
			
		Case 2
			wSQL = "SELECT * FROM TIPO_PESSOA"
			
			'-- OPCAO 4 (TODAS FISICAS COM CADASTRO)
		Case 4
			wSQL = "SELECT * FROM TIPO_PESSOA " & "WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
	End Select
	
	Dim vRS As ADODB.Recordset
	Dim vTotTpPess As Short
	Dim vResp As Short
	
	vRS = HSIS.BDConexao.Execute(wSQL, , 0)
	vTotTpPess = 0
	Do While Not vRS.EOF
		pLstTpPess.AddItem(vRS.Fields("tppCodTipoPessoa").Value & "-" & vRS.Fields("tppDenominacao").Value, -1)
		vTotTpPess = vTotTpPess + 1
		' ReDim Preserve grows vtTpPess by one element per row read and keeps the earlier
		' elements.
		ReDim Preserve vtTpPess(vTotTpPess)
		vRS.MoveNext()
	Loop 
	
SaiSub: 
	If Not vRS Is Nothing Then vRS.Close()
	vRS = Nothing
	wSQL = ""
	Exit Sub
	
ErrHandler: 
	vResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Tipos de Pessoa - RAIS")
	' Response 4 retries the failing statement and 5 skips it; any other response exits through
	' SaiSub, which closes the recordset.
	Select Case vResp
		Case 4
			Resume
		Case 5
			Resume Next
	End Select
	Resume SaiSub
	
End Sub

Private Sub opTpPess_Click(ByRef Index As Short)
	' Exactly one frame is visible: option 0 shows CNPJ, option 1 shows CEI and any other choice
	' shows CPF.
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
	
	' A false status clears the race and group fields; a true status copies the picklist's
	' returned code and description.
	If Status = False Then
		Select Case Indice
			Case 0
				txRacaCor.Text = ""
				lblRacaCor.Caption = ""
			Case 4
				vrCodGrupo = 0
				txDenomGrupo.Text = ""
		End Select
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
	Else
		Select Case Indice
			Case 0
				txRacaCor.Text = PL1.Retorno1
				lblRacaCor.Caption = PL1.Retorno2
			Case 1
				txEndEstado.Text = PL1.Retorno1
			Case 4
				'UPGRADE_WARNING: Val has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				vrCodGrupo = CShort(VB.Val(PL1.Retorno1))
				txDenomGrupo.Text = PL1.Retorno2
				' Picking a group also selects the second group option.
				opGrupo(1).Value = True
		End Select
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
	End If
	
End Sub

Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
	
	oErr.CR_TrataErros(CodErro, Descricao, vbCritical, "Picklist")
	Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
	
End Sub

Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
	txeAnoRef.Mask = "####"
End Sub

Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
	
	If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
		' A year of 2014 gives 01/01/2014 and 31/12/2014 in dd/mm/yyyy.
		dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
		dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
		
		DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
		DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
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
	
	If KeyCode = System.Windows.Forms.Keys.Return Then
		If Trim(txEndEstado.Text) <> "" Then
			txEndEstado.Text = UCase(txEndEstado.Text)
			' The state is uppercased before lookup; an empty description means the code is
			' unknown, so message 24 is shown and focus is returned.
			If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
				Call oErr.CR_Msg(24, vbExclamation, "Crítica")
				txEndEstado.SetFocus()
			End If
		End If
	End If
	
End Sub

Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
	
	If KeyAscii = System.Windows.Forms.Keys.Return Then
		' On Enter, non-numeric text raises message 24; otherwise the text is reformatted with
		' thousands grouping and two decimals.
		If Not IsNumeric(txVal.Text) Then
			Call oErr.CR_Msg(24, vbCritical, "Crítica")
			txVal.SetFocus()
		Else
			txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If
	End If
	
End Sub

Private Sub txVal_LostFocus() Handles txVal.LostFocus
	' On leaving the field, numeric text is reformatted without any message, and other text is
	' left as typed.
	If VB6Methods.IsNumeric6(txVal.Text) Then
		txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
	End If
End Sub
End Class
