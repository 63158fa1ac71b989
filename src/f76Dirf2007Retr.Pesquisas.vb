' Looks up company and branch registration data and per-branch parameters through ADO, and handles
' input on the form's year, CPF, value, declaration-situation and picklist controls. fPesqFil
' fills shared address and phone fields for one branch number. When unified processing is checked,
' it falls back through the company codes in tbEmpUnif. fPesqPrDirfEmp reads company parameter 25
' into filial_resp. fPesqPrDirfFil sizes vtRegRec and vtSitEst by the highest branch number and
' fills them from branch parameters 14 and 15, driven by the selected options. Each lookup returns
' 0 on success or -1 after showing a message, and errors go through oErr.CR_TrataErros before the
' recordsets are closed at SAIDA.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Imports CRLib80.CRBiblioteca
Imports ADODB

Partial Friend Class f76Dirf2007Retr
	Inherits VBLibrary.VB6Form

	''' <summary>
	''' Option arrays read by index: opGrupo(1) is selected when a group is picked, opSitEst(3) and
	''' opRegRec(1) decide which branch parameters fPesqPrDirfFil requires.
	''' </summary>
	Public opGrupo As VB6ControlArray(Of VB6OptionButton)
	Public opSitEst As VB6ControlArray(Of VB6OptionButton)
	Public opRegRec As VB6ControlArray(Of VB6OptionButton)
	''' <summary>
	''' Group code taken from the picklist's first return value; reset to 0 when the pick is
	''' cancelled.
	''' </summary>
	Dim vrCodGrupo As Short
	''' <summary>
	''' Start and end dates of the reference year as dd/mm/yyyy text, or empty when no year is
	''' typed.
	''' </summary>
	Dim dtInicio As Object
	Dim DtFinal As Object
	''' <summary>
	''' Indexed directly by branch number, so both arrays are sized to the highest branch number
	''' found; slots of branches never read stay unset.
	''' </summary>
	Dim vtRegRec() As Object
	Dim vtSitEst() As Object
	''' <summary>
	''' Company codes for unified processing, used from index 1 up to UBound6.
	''' </summary>
	Dim tbEmpUnif() As String
	
	Public WithEvents txeCpfRespEst As VBLibrary.VB6MaskEdBox
	Public WithEvents txeDataEvento As VBLibrary.VB6MaskEdBox
	Public WithEvents PL1 As CRPLst80.PL
	
	''' <summary>
	''' Returns 0 after filling the shared branch fields, or -1 after a message when the branch is
	''' not found or its phone or fax lacks a valid dash-separated format.
	''' </summary>
	Private Function fPesqFil(ByRef PNroFilial As Object) As Short
		
		Dim res As Short
		
		Dim sSql As String
		
		Dim rsConsulta As ADODB.Recordset
		
		Dim MsgRetorno As Short, iCrErrMsgRet As Short
		Dim sRet1 As String
		Dim nPosTraco As Short
		Dim NumRegistros As Short
		Dim tel As String
		Dim sTelefone As String
		Dim sFax As String
		Dim CodEmpCons As String
		Dim CtrlFil As Short
		
		On Error GoTo RotErro
		
		
		' Reset before the lookup so each call starts from placeholders; on an early failure the
		' fields keep these values.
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
		
		
		CodEmpCons = sCodEmp
		
		CtrlFil = 0
TRATA_FILUNIF: 
		sSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(CodEmpCons, "'", "''") & "'"
		sSql = sSql & " AND filNroFilial = " & Val(PNroFilial)
		
		rsConsulta = HSIS.BDConexao.Execute(sSql, , 0)
		
		' With unified processing, a miss retries the same branch number under the next code in
		' tbEmpUnif. Example: with codes 1..3, up to three more queries run before the not-found
		' message.
		If rsConsulta.EOF Then
			If chkProcUnif.Value <> VBRUN.CheckBoxConstants.vbUnchecked Then
				CtrlFil = CtrlFil + 1
				If CtrlFil <= UBound6(tbEmpUnif, 1) Then
					CodEmpCons = tbEmpUnif(CtrlFil)
					rsConsulta.Close()
					rsConsulta = Nothing
					GoTo TRATA_FILUNIF
				Else
					MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & CodEmpCons & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
					fPesqFil = -1
					GoTo SAIDA
				End If
			Else
				MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & CodEmpCons & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				fPesqFil = -1
				GoTo SAIDA
			End If
		End If
		
		nomeFilial = Trim(rsConsulta.Fields("filNomeFilial").Value)
		cpfRespCNPJ = Trim(rsConsulta.Fields("filCPFNumero").Value)
		' The street line is the decoded street-type code followed by the street name.
		rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rsConsulta.Fields("filCodTipoLogradouro").Value, 0)
		rua = rua & " " & rsConsulta.Fields("filEndRua").Value
		numero = rsConsulta.Fields("filEndNumero").Value
		complem = rsConsulta.Fields("filEndComplem").Value
		bairro = rsConsulta.Fields("filEndBairro").Value
		cep = rsConsulta.Fields("filEndCEP").Value
		cidade = rsConsulta.Fields("filEndCidade").Value
		estado = rsConsulta.Fields("filEndEstado").Value
		sTelefone = Trim(rsConsulta.Fields("filTelefone").Value)
		' Phone must be area code, dash, number, both parts numeric. Example: "11-5555" gives
		' dddtelef "11" and Telefone "5555"; a value with no dash fails with message 374.
		nPosTraco = InStr(sTelefone, "-")
		If nPosTraco = 0 Then
			iCrErrMsgRet = oErr.CR_Msg(374, 16, "DIRF")
			fPesqFil = -1
			GoTo SAIDA
		Else
			If Not IsNumeric6(Mid(sTelefone, 1, nPosTraco - 1)) Then
				iCrErrMsgRet = oErr.CR_Msg(374, 16, "DIRf")
				fPesqFil = -1
				GoTo SAIDA
			Else
				If Not IsNumeric6(Mid(sTelefone, nPosTraco + 1, Len6(sTelefone))) Then
					iCrErrMsgRet = oErr.CR_Msg(374, 16, "DIRF")
					fPesqFil = -1
					GoTo SAIDA
				Else
					dddtelef = Mid(sTelefone, 1, nPosTraco - 1)
					Telefone = Mid(sTelefone, nPosTraco + 1, Len6(sTelefone))
				End If
			End If
		End If
		
		' Fax is optional: a null field sets Fax to "0". Otherwise it is checked like the phone,
		' but only the part after the dash is kept.
		If Not IsDBNull(rsConsulta.Fields("filFax").Value) Then
			sFax = Trim(rsConsulta.Fields("filFax").Value)
			nPosTraco = InStr(sFax, "-")
			
			If nPosTraco = 0 Then
				iCrErrMsgRet = oErr.CR_Msg(375, 16, "DIRF")
				fPesqFil = -1
				GoTo SAIDA
			End If
			
			If Not IsNumeric6(Mid(sFax, 1, nPosTraco - 1)) Then
				iCrErrMsgRet = oErr.CR_Msg(375, 16, "DIRf")
				fPesqFil = -1
				GoTo SAIDA
			End If
			
			If Not IsNumeric6(Mid(sFax, nPosTraco + 1, Len6(sFax))) Then
				iCrErrMsgRet = oErr.CR_Msg(375, 16, "DIRF")
				fPesqFil = -1
				GoTo SAIDA
			End If
			
			Fax = Mid(sFax, nPosTraco + 1, Len6(sFax))
		Else
			Fax = "0"
		End If
		
		
		fPesqFil = 0
SAIDA: 
		' Shared exit for success, failure and handled errors, so the recordset is closed on every
		' path that reaches it.
		If Not rsConsulta Is Nothing Then
			rsConsulta.Close()
		End If
		rsConsulta = Nothing
		sSql = ""
		Exit Function
		
RotErro: 
		iCrErrMsgRet = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaFilial: " & PNroFilial)
		' A handler result of 4 retries the failing statement and 5 continues after it; any other
		' result returns -1 through the cleanup.
		Select Case iCrErrMsgRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqFil = -1
		Resume SAIDA
		
	End Function
	
	''' <summary>
	''' Reads company parameter 25 into filial_resp. If the row is missing or blank, it shows
	''' message 376 and returns -1.
	''' </summary>
	Private Function fPesqPrDirfEmp() As Short
		
		Dim sSql As String
		Dim MsgRetorno, CtrlReg, iCrErrMsgRet As Short
		Dim rsConsulta As ADODB.Recordset
		
		On Error GoTo ROTERRO
		
		filial_resp = ""
		
		sSql = "SELECT * FROM PARAMETRO_EMPRESA " & "WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		sSql = sSql & " AND parEmpNroSequencial = 25"
		
		
		rsConsulta = HSIS.BDConexao.Execute(sSql, , 0)
		
		' Only sequence 25 is queried; if several rows came back, the last one's value would win.
		Do While Not rsConsulta.EOF
			Select Case rsConsulta.Fields("parEmpNroSequencial").Value
				Case 25
					filial_resp = Trim(rsConsulta.Fields("parEmpConteudoParam").Value)
			End Select
			rsConsulta.MoveNext()
		Loop 
		
		
		If filial_resp = "" Then
			iCrErrMsgRet = oErr.CR_Msg(376, 16, "DIRF")
			fPesqPrDirfEmp = -1
			GoTo SAIDA
		End If
		
		fPesqPrDirfEmp = 0
		
SAIDA: 
		If Not rsConsulta Is Nothing Then
			rsConsulta.Close()
		End If
		rsConsulta = Nothing
		sSql = ""
		Exit Function
ROTERRO: 
		iCrErrMsgRet = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaParâmEmpresa")
		Select Case iCrErrMsgRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqPrDirfEmp = -1
		Resume SAIDA
		
	End Function
	
	''' <summary>
	''' Builds per-branch arrays from branch parameters 14 and 15, over every company in tbEmpUnif
	''' or only sCodEmp. Returns -1 on the first branch whose required parameter is missing or
	''' invalid.
	''' </summary>
	Private Function fPesqPrDirfFil() As Short
		Dim iCrErrMsgRet, MsgRetorno As Short
		Dim rsConsulta, rsConsulta2 As ADODB.Recordset
		Dim CtrlReg As Short
		Dim CtrlReolg As Short
		Dim CtrlPesq As Short
		Dim sReg, sEstado As String
		Dim reg As Short
		Dim estado As Short
		Dim celRegRec As Short
		Dim CtrlFil As Short
		
		On Error GoTo ROTERRO
		
		
		reg = 0
		estado = 0
		sReg = ""
		sEstado = ""
		fPesqPrDirfFil = 0
		' The highest branch number sizes the arrays. An empty result or null maximum means no
		' branches, reported with message 149.
		Sql = "SELECT Max(filNroFilial) AS M"
		Sql = Sql & " FROM FILIAL WHERE"
		If chkProcUnif.Value <> VBRUN.CheckBoxConstants.vbUnchecked Then
			For CtrlFil = 1 To UBound6(tbEmpUnif, 1)
				If CtrlFil = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(CtrlFil), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(CtrlFil), "'", "''") & "'"
				End If
			Next CtrlFil
			Sql = Sql & " )"
		Else
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		End If
		
		rsConsulta = HSIS.BDConexao.Execute(Sql, , 0)
		
		If Not rsConsulta.EOF AndAlso Not IsDBNull(rsConsulta.Fields("M").Value) Then
			ReDim vtRegRec(rsConsulta.Fields("M").Value)
			ReDim vtSitEst(rsConsulta.Fields("M").Value)
		Else
			iCrErrMsgRet = oErr.CR_Msg(149, VB.vbCritical, "Crítica")
			fPesqPrDirfFil = -1
			GoTo SAIDA
		End If
		
		Sql = "SELECT *"
		Sql = Sql & " FROM FILIAL WHERE"
		If chkProcUnif.Value <> VBRUN.CheckBoxConstants.vbUnchecked Then
			For CtrlFil = 1 To UBound6(tbEmpUnif, 1)
				If CtrlFil = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(CtrlFil), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(CtrlFil), "'", "''") & "'"
				End If
			Next CtrlFil
			Sql = Sql & " )"
		Else
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		End If
		' Ordering by company then branch makes the stop at the first invalid branch
		' deterministic.
		Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
		
		rsConsulta.Close()
		rsConsulta = Nothing
		rsConsulta = HSIS.BDConexao.Execute(Sql, , 0)
		
		Do While Not rsConsulta.EOF
			Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
			Sql = Sql & " parFilCodEmpresa = '" & Replace("" & rsConsulta.Fields("filCodEmpresa").Value, "'", "''") & "'"
			Sql = Sql & " AND parFilNroFilial = " & rsConsulta.Fields("FilNroFilial").Value
			Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
			
			If Not rsConsulta2 Is Nothing Then rsConsulta2.Close()
			rsConsulta2 = Nothing
			rsConsulta2 = HSIS.BDConexao.Execute(Sql, , 0)
			
			' A branch with neither parameter fails immediately if either option needs one. When
			' neither option is set, the jump skips the reading loop and the checks below store
			' nothing.
			If rsConsulta2.EOF Then
				If opRegRec.Item(1).Value = True Then
					iCrErrMsgRet = oErr.CR_Msg(295, VB.vbOKOnly + VB.vbInformation, "DIRF")
					fPesqPrDirfFil = -1
					reg = 0
					estado = 0
					GoTo SAIDA
				Else
					If opSitEst.Item(3).Value = True Then
						iCrErrMsgRet = oErr.CR_Msg(296, VB.vbOKOnly + VB.vbInformation, "DIRF")
						fPesqPrDirfFil = -1
						reg = 0
						estado = 0
						GoTo SAIDA
					Else
						GoTo TRATA_SITUEST
					End If
				End If
			End If
			Do While Not rsConsulta2.EOF
				Select Case rsConsulta2.Fields("parFilNroSequencial").Value
					Case 14
						sReg = Trim(rsConsulta2.Fields("parFilConteudoParam").Value)
					Case 15
						sEstado = Trim(rsConsulta2.Fields("parFilConteudoParam").Value)
				End Select
				rsConsulta2.MoveNext()
				DoEvents6()
			Loop 
TRATA_SITUEST: 
			
			' When opRegRec(1) is set, parameter 14 must be numeric. Otherwise the walk stops, and
			' message 295 is shown after the loop.
			If opRegRec.Item(1).Value = True Then
				If sReg = "" Or (Not IsNumeric6(sReg)) Then
					reg = -1
					Exit Do
				End If
				vtRegRec(rsConsulta.Fields("FilNroFilial").Value) = Val(sReg)
			End If
			
			If opSitEst.Item(3).Value = True Then
				' When opSitEst(3) is set, parameter 15 must be O, R, E or N. "E" is stored as
				' "R"; the others are stored unchanged.
				If (sEstado <> "O") And (sEstado <> "R") And (sEstado <> "E") And (sEstado <> "N") Then
					estado = -1
					Exit Do
				End If
				If sEstado = "E" Then
					vtSitEst(rsConsulta.Fields("FilNroFilial").Value) = "R"
				Else
					vtSitEst(rsConsulta.Fields("FilNroFilial").Value) = sEstado
				End If
			End If
			' Cleared per branch so a value from the previous branch is never reused.
			sReg = ""
			sEstado = ""
			rsConsulta.MoveNext()
			DoEvents6()
		Loop 
		If reg = -1 Or estado = -1 Then
			If reg = -1 Then
				iCrErrMsgRet = oErr.CR_Msg(295, VB.vbOKOnly + VB.vbInformation, "DIRF")
			End If
			If estado = -1 Then
				iCrErrMsgRet = oErr.CR_Msg(296, VB.vbOKOnly + VB.vbInformation, "DIRF")
			End If
			fPesqPrDirfFil = -1
		End If
SAIDA: 
		If Not rsConsulta Is Nothing Then
			rsConsulta.Close()
		End If
		If Not rsConsulta2 Is Nothing Then
			rsConsulta2.Close()
		End If
		rsConsulta = Nothing
		rsConsulta2 = Nothing
		Exit Function
ROTERRO: 
		iCrErrMsgRet = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaParâmFilial")
		Select Case iCrErrMsgRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqPrDirfFil = -1
		Resume SAIDA
		
	End Function
	
	''' <summary>
	''' Choice 0 clears and disables the event date; choices 1 to 3 enable it and keep any date
	''' already typed.
	''' </summary>
	Private Sub opSitDecl_Click(ByRef Index As Short)
		
		If Index = 0 Then
			txeDataEvento.Text = ""
			txeDataEvento.Enabled = False
		ElseIf Index = 1 Then 
			txeDataEvento.Enabled = True
		ElseIf Index = 2 Then 
			txeDataEvento.Enabled = True
		ElseIf Index = 3 Then 
			txeDataEvento.Enabled = True
		End If
		
		
	End Sub
	
	''' <summary>
	''' Index 4 is the group picklist. A cancelled pick clears the group code and name; a confirmed
	''' pick stores the code and name and selects opGrupo(1). The mouse pointer is restored either
	''' way.
	''' </summary>
	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
		If Status = False Then ' NÃO ESCOLHERAM OPCAO
			If Indice = 4 Then
				vrCodGrupo = 0
				txDenomGrupo.Text = ""
			End If
			Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
		Else ' SE ESCOLHERAM OPCAO
			Select Case Indice
				Case 4 ' Dirf/Ano Base 2007
					vrCodGrupo = Val(PL1.Retorno1)
					txDenomGrupo.Text = PL1.Retorno2
					opGrupo.Item(1).Value = True
			End Select
			Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
		End If
	End Sub
	
	''' <summary>
	''' Picklist errors are reported through the shared error handler, and the busy pointer is
	''' reset.
	''' </summary>
	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
		txeAnoRef.Mask = "####"
	End Sub
	
	''' <summary>
	''' Derives the year's bounds from the typed year. Example: 2007 gives "01/01/2007" and
	''' "31/12/2007"; an empty field clears both.
	''' </summary>
	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
		
		If GetTextBoxValue(txeAnoRef) <> "" Then
			dtInicio = "01/01/" & GetTextBoxValue(txeAnoRef)
			dtInicio = Format6(dtInicio, "dd/mm/yyyy", 0, 0)
			
			DtFinal = "31/12/" & GetTextBoxValue(txeAnoRef)
			DtFinal = Format6(DtFinal, "dd/mm/yyyy", 0, 0)
		Else
			dtInicio = ""
			DtFinal = ""
		End If
		
	End Sub
	
	Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
		txeCPF.Mask = CPFMask
		txeCPF.Format = ""
	End Sub
	
	''' <summary>
	''' On Enter, the CPF must have 11 characters and pass the check-digit test. Otherwise message
	''' 275 is shown and focus returns to the field.
	''' </summary>
	Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
		
		Dim cpf As String
		
		cpf = ""
		If KeyCode = 13 Then
			cpf = GetTextBoxValue(txeCPF)
			If Len6(cpf) = 11 Then
				If Not oLib.CR_fCalcDgCPF(cpf) Then
					oErr.CR_Msg(275, VB.vbOKOnly + VB.vbInformation, "Crítica")
					txeCPF.SetFocus()
					Exit Sub
				End If
			Else
				oErr.CR_Msg(275, VB.vbOKOnly + VB.vbInformation, "Crítica")
				txeCPF.SetFocus()
			End If
		End If
		
	End Sub
	
	Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
		txeCpfRespEst.Mask = CPFMask
		txeCpfRespEst.Format = ""
	End Sub
	
	''' <summary>
	''' Same Enter-key CPF check as txeCPF, applied to the responsible person's CPF.
	''' </summary>
	Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
		
		Dim cpf As String
		
		cpf = ""
		If KeyCode = 13 Then
			cpf = GetTextBoxValue(txeCpfRespEst)
			If Len6(cpf) = 11 Then
				If Not oLib.CR_fCalcDgCPF(cpf) Then
					oErr.CR_Msg(275, VB.vbOKOnly + VB.vbInformation, "Crítica")
					txeCpfRespEst.SetFocus()
					Exit Sub
				End If
			Else
				oErr.CR_Msg(275, VB.vbOKOnly + VB.vbInformation, "Crítica")
				txeCpfRespEst.SetFocus()
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' On Enter, a non-numeric value shows message 24 and keeps focus. A numeric one is reformatted
	''' with thousands grouping and two decimals, e.g. 1234.5 becomes 1,234.50 under the current
	''' locale's separators.
	''' </summary>
	Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
		
		If KeyAscii = 13 Then
			If Not IsNumeric6(txVal.Text) Then
				oErr.CR_Msg(24, 16, "Crítica")
				txVal.SetFocus()
				Exit Sub
			Else
				txVal.Text = Format6(txVal.Text, "#,##0.00", 0, 0)
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Leaving the field reformats numeric values the same way; non-numeric text is left as typed,
	''' with no message.
	''' </summary>
	Private Sub txVal_LostFocus() Handles txVal.LostFocus
		If IsNumeric6(txVal.Text) Then
			txVal.Text = Format6(txVal.Text, "#,##0.00", 0, 0)
		End If
	End Sub
End Class
