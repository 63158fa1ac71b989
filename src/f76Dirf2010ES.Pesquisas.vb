' Looks up company and branch data for the DIRF export and checks the form's input fields.
' fPesqFil fills form-level name, address, phone and fax fields for one branch, and fPesqPrDirfEmp
' reads the responsible branch (company parameter 25). fPesqPrDirfFil sizes vtRegRec and vtSitEst
' by the highest branch number, then fills them from branch parameters 14 and 15. When the
' unified-processing box is ticked, the lookups walk the company codes in tbEmpUnif. The three
' lookups return True (nonzero) on failure, after a message, and close their recordsets at
' TerminaFunc; the event handlers set masks, build the year's date range, check CPF digits and
' format amounts.
Option Strict Off
Option Explicit On
Partial Friend Class f76Dirf2010ES
	Inherits VBLibrary.VB6Form
	'*** Programa para LAYOUT DIRF 02/2009 ***
	'---------------------------------------------------------------------------------------------------
	'027749 - Agosto/2004 - DIRF Cadastro Opção de efetuar consistências CPF
	'---------------------------------------------------------------------------------------------------
	'=== 054884 === 06/05/2011 ===
	'========================================================================
	'Variáveis para o CPF
	'=============================================
	Private Function fPesqFil(ByRef PNroFilial As Object) As Short
		'--------------------------------------------------------------------------------
		Dim oRs As ADODB.Recordset
		Dim Sql As String
		Dim iRetorno, ipos As Short
		Dim nroTelefone, nroFax As String
		Dim CodEmpAux As String
		On Error GoTo TrataErro
		' The output fields are reset before the query, so values from an earlier branch do not
		' carry over into this one.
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
		' Searching starts with sCodEmp. ipos remembers how far the fallback has gone through
		' tbEmpUnif.
		CodEmpAux = sCodEmp
		ipos = 0

' This label is the re-entry point for each fallback attempt, which runs with the next company
' code in CodEmpAux.
ProcFil:
		Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(CodEmpAux, "'", "''") & "'"
		' The branch number is appended unquoted, so filNroFilial is compared as a number.
		Sql = Sql & " AND filNroFilial = " & PNroFilial
		oRs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

		If oRs.EOF Then
			If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
				VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & CodEmpAux & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				fPesqFil = True
				GoTo TerminaFunc
			Else
				' The loop body never runs more than once per pass: it takes tbEmpUnif(ipos+1) and
				' jumps back to ProcFil, keeping ipos. With UBound 3, it tries sCodEmp, then
				' entries 1, 2 and 3, and then falls through to the message.
				For ipos = ipos + 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
					CodEmpAux = tbEmpUnif(ipos)
					GoTo ProcFil
				Next ipos

				' The message shows the last company code tried, not sCodEmp.
				VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & CodEmpAux & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				fPesqFil = True
				GoTo TerminaFunc
			End If
		End If

		nomeFilial = Trim(CStr(oRs.Fields("filNomeFilial").Value))
		cpfRespCNPJ = Trim(CStr(oRs.Fields("filCPFNumero").Value))
		' The street line is the code text that CR_fGetCodPteCarac returns for TPLOGRAD, followed
		' by a space and filEndRua.
		rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & oRs.Fields("filCodTipoLogradouro").Value, 0)
		rua = rua & " " & oRs.Fields("filEndRua").Value
		numero = oRs.Fields("filEndNumero").Value
		complem = oRs.Fields("filEndComplem").Value
		bairro = oRs.Fields("filEndBairro").Value
		cep = oRs.Fields("filEndCEP").Value
		cidade = oRs.Fields("filEndCidade").Value
		estado = oRs.Fields("filEndEstado").Value
		nroTelefone = Trim(CStr(oRs.Fields("filTelefone").Value))
		'------------- Telefone
		ipos = InStr(nroTelefone, "-")
		If ipos = 0 Then
			iRetorno = CR77Lib.oErr.CR_Msg(374, 16, "DIRF") ' quadro não preenchido
			fPesqFil = True
			GoTo TerminaFunc
		ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(nroTelefone, 1, ipos - 1)) Then
			iRetorno = CR77Lib.oErr.CR_Msg(374, 16, "DIRf") ' erro Quadro 1
			fPesqFil = True
			GoTo TerminaFunc
		ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(nroTelefone, ipos + 1, VBLibrary.VB6Methods.Len6(nroTelefone))) Then
			iRetorno = CR77Lib.oErr.CR_Msg(374, 16, "DIRF") ' erro Quadro 1
			fPesqFil = True
			GoTo TerminaFunc
		End If
		dddtelef = Mid(nroTelefone, 1, ipos - 1)
		Telefone = Mid(nroTelefone, ipos + 1, VBLibrary.VB6Methods.Len6(nroTelefone))
		' The fax is optional: a null fax becomes "0". A present fax must pass the same hyphen
		' checks as the phone, but only the part after the hyphen is kept.
		If Not IsDBNull(oRs.Fields("filFax").Value) Then
			nroFax = Trim(CStr(oRs.Fields("filFax").Value))
			'---------------- FAX
			ipos = InStr(nroFax, "-")
			If ipos = 0 Then
				iRetorno = CR77Lib.oErr.CR_Msg(375, 16, "DIRF") ' quadro não preenchido
				fPesqFil = True
				GoTo TerminaFunc
			ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(nroFax, 1, ipos - 1)) Then
				iRetorno = CR77Lib.oErr.CR_Msg(375, 16, "DIRf") ' erro Quadro 1
				fPesqFil = True
				GoTo TerminaFunc
			ElseIf Not VBLibrary.VB6Methods.IsNumeric6(Mid(nroFax, ipos + 1, VBLibrary.VB6Methods.Len6(nroFax))) Then
				iRetorno = CR77Lib.oErr.CR_Msg(375, 16, "DIRF") ' erro Quadro 1
				fPesqFil = True
				GoTo TerminaFunc
			End If
			Fax = Mid(nroFax, ipos + 1, VBLibrary.VB6Methods.Len6(nroFax))
		Else
			Fax = "0"
		End If
		fPesqFil = False
' Success and every failure path end here, so the recordset is closed exactly once.
TerminaFunc:
		If Not oRs Is Nothing Then
			oRs.Close()
		End If
		oRs = Nothing
		Sql = ""
		Exit Function

TrataErro:
		' A CR_TrataErros result of 4 retries the failing statement, and 5 skips to the next one.
		' Any other result marks failure and leaves through TerminaFunc.
		iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
		Select Case iRetorno
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqFil = True
		Resume TerminaFunc
	End Function
	'=========
	Private Function fPesqPrDirfEmp() As Short
		'--------------------------------------------------------------------------------
		Dim iRetorno As Short
		Dim Sql As String
		Dim oRs As ADODB.Recordset
		On Error GoTo TrataErro
		filial_resp = ""
		Sql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Sql = Sql & " AND parEmpNroSequencial = 25"
		oRs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		' Only sequence 25 is selected, so if several rows came back, the last one's value would
		' win.
		Do While Not oRs.EOF
			Select Case oRs.Fields("parEmpNroSequencial").Value
				Case 25
					'=== Filial Responsável.
					filial_resp = Trim(CStr(oRs.Fields("parEmpConteudoParam").Value))
			End Select
			oRs.MoveNext()
		Loop
		' A missing row or a blank value both leave filial_resp empty. Either one fails with
		' message 376.
		If filial_resp = "" Then
			iRetorno = CR77Lib.oErr.CR_Msg(376, 16, "DIRF")
			fPesqPrDirfEmp = True
			GoTo TerminaFunc
		End If
		fPesqPrDirfEmp = False
TerminaFunc:
		If Not oRs Is Nothing Then
			oRs.Close()
		End If
		oRs = Nothing
		Sql = ""
		Exit Function
TrataErro:
		' Uses the same retry (4) and skip (5) convention as fPesqFil.
		iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
		Select Case iRetorno
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqPrDirfEmp = True
		Resume TerminaFunc
	End Function
	'-------------------------------
	Private Function fFmtVlr13x2(ByVal pValor As String) As String
		'--------------------------------------------------------------------------------
		Dim vlrFinal As String
		Dim inicio As Boolean
		Dim parteDir As String
		Dim parteEsq As String
		Dim Contador As Short
		On Error GoTo Trata_Erro
		' Zero-valued input yields an empty string instead of a string of zeros.
		If CR77Lib.oLib.CR_fFormataValor(pValor) = 0 Then
			fFmtVlr13x2 = ""
			Exit Function
		End If
		' The input is taken as 13 characters: the first 10 and the last 3. Leading zeros are
		' dropped from the first part only. "0000001234567" gives "0000001234" and "567", so the
		' result is "1234567". If all ten are zeros, only the last three digits remain.
		parteDir = Strings.Right(pValor, 3)
		parteEsq = Strings.Left(pValor, 10)
		inicio = True
		vlrFinal = ""
		For Contador = 1 To 10
			If inicio Then
				' With Option Strict Off, each character is converted to a number for this
				' comparison. A non-digit raises an error and lands in Trata_Erro, which returns
				' "".
				If Mid(parteEsq, Contador, 1) <> 0 Then
					vlrFinal = vlrFinal & Mid(parteEsq, Contador, 1)
					inicio = False
				End If
			Else
				vlrFinal = vlrFinal & Mid(parteEsq, Contador, 1)
			End If
		Next
		fFmtVlr13x2 = vlrFinal & parteDir
		Exit Function
Trata_Erro:
		fFmtVlr13x2 = ""
	End Function
	'-----------------------
	Private Function fPesqPrDirfFil() As Short
		'--------------------------------------------------------------------------------
		Dim Contador As Short
		Dim iRetorno As Short
		Dim oRstFil1, oRstFil2 As ADODB.Recordset
		On Error GoTo TrataErro
		Dim pRegRecInvalido, pSitEstInvalida As Short
		Dim vrRegRec, vrSitEst As String
		pRegRecInvalido = 0
		pSitEstInvalida = 0
		vrRegRec = ""
		vrSitEst = ""
		' The result starts as success, and only the checks below switch it to failure.
		fPesqPrDirfFil = False
		' The first query gets the highest branch number across the selected companies. In unified
		' mode the filter becomes "(filCodEmpresa = 'A' OR filCodEmpresa = 'B')".
		Sql = "SELECT Max(filNroFilial) AS M"
		Sql = Sql & " FROM FILIAL WHERE"

		If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			For Contador = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If Contador = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(Contador), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(Contador), "'", "''") & "'"
				End If
			Next
			Sql = Sql & " )"
		End If
		oRstFil1 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

		If Not oRstFil1.EOF AndAlso Not IsDBNull(oRstFil1.Fields("M").Value) Then
			' The arrays are indexed directly by branch number, so M = 12 gives indexes 0 to 12.
			' ReDim without Preserve discards earlier contents.
			ReDim vtRegRec(oRstFil1.Fields("M").Value)
			'=== 054884 === 06/05/2011 ===
			ReDim vtSitEst(oRstFil1.Fields("M").Value)
			'========================================================================
		Else
			' No branches (or a null maximum) stops the process with message 149 before any
			' parameter is read.
			iRetorno = CR77Lib.oErr.CR_Msg(149, 16, "Crítica")
			fPesqPrDirfFil = True
			GoTo TerminaFunc
		End If
		Sql = "SELECT *"
		Sql = Sql & " FROM FILIAL WHERE"
		If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			For Contador = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If Contador = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(Contador), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(Contador), "'", "''") & "'"
				End If
			Next
			Sql = Sql & " )"
		End If
		Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
		' The max-query recordset is closed before the variable is reused for the branch list.
		oRstFil1.Close()
		oRstFil1 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

		' Each branch is visited in company and branch order. Entries are keyed only by branch
		' number, so in unified mode a later company's branch with the same number overwrites an
		' earlier one.
		Do While Not oRstFil1.EOF
			Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
			Sql = Sql & " parFilCodEmpresa = '" & Replace("" & oRstFil1.Fields("filCodEmpresa").Value, "'", "''") & "'"
			Sql = Sql & " AND parFilNroFilial = " & oRstFil1.Fields("FilNroFilial").Value
			Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
			' The previous branch's parameter recordset is closed before the next one is opened.
			If Not oRstFil2 Is Nothing AndAlso oRstFil2.State = ADODB.ObjectStateEnum.adStateOpen Then
				oRstFil2.Close()
			End If
			oRstFil2 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
			'--------------------- 06/05/2011 ---------------------------------------------------
			If oRstFil2.EOF Then
				If opRegRec(1).Value = True Then
					' 295 = Nro DIRF Registro de Retificação inexistente
					'     %s Documento não entregue: RECUPERADO
					iRetorno = CR77Lib.oErr.CR_Msg(295, 64, "DIRF")
					fPesqPrDirfFil = True
					pRegRecInvalido = 0
					pSitEstInvalida = 0
					GoTo TerminaFunc
				Else
					If opSitEst(3).Value = True Then
						iRetorno = CR77Lib.oErr.CR_Msg(296, 64, "DIRF")
						fPesqPrDirfFil = True
						pRegRecInvalido = 0
						pSitEstInvalida = 0
						GoTo TerminaFunc
					End If
				End If

			End If
			'========================= 054884 - 06/05/2011 ================================
			Do While Not oRstFil2.EOF
				Select Case oRstFil2.Fields("parFilNroSequencial").Value
					Case 14
						vrRegRec = Trim(CStr(oRstFil2.Fields("parFilConteudoParam").Value))
					Case 15
						vrSitEst = Trim(CStr(oRstFil2.Fields("parFilConteudoParam").Value))
				End Select
				oRstFil2.MoveNext()
				VBLibrary.VB6Methods.DoEvents6()
			Loop
			'Próxima filial
			If opRegRec(1).Value = True Then
				' When retification is selected, parameter 14 must be present and numeric. The
				' first invalid branch sets the flag and leaves the loop, so later branches are
				' not checked.
				If vrRegRec = "" Or Not VBLibrary.VB6Methods.IsNumeric6(vrRegRec) Then
					pRegRecInvalido = -1
					Exit Do
				End If
				vtRegRec(oRstFil1.Fields("FilNroFilial").Value) = Val(vrRegRec)
			End If
			If opSitEst(3).Value Then
				' Parameter 15 must be O, R, E or N, and E is stored as R. Because parameter 14 is
				' checked first and exits the loop, only one of the two flags can be set.
				If vrSitEst <> "O" And vrSitEst <> "R" And vrSitEst <> "E" And vrSitEst <> "N" Then
					pSitEstInvalida = -1
					Exit Do
				Else
					If vrSitEst = "E" Then
						vtSitEst(oRstFil1.Fields("FilNroFilial").Value) = "R"
					Else
						vtSitEst(oRstFil1.Fields("FilNroFilial").Value) = vrSitEst
					End If
				End If
			End If
			' Both values are cleared so the next branch cannot inherit them when its own row is
			' missing.
			vrRegRec = ""
			vrSitEst = ""
			oRstFil1.MoveNext()
			'Help 26644 - NAO CONGELAR
			VBLibrary.VB6Methods.DoEvents6()
		Loop
		' Invalid values are reported after the loop, with message 295 for the retification number
		' and 296 for the structure situation.
		If pRegRecInvalido = -1 Or pSitEstInvalida = -1 Then
			If pRegRecInvalido = -1 Then
				iRetorno = CR77Lib.oErr.CR_Msg(295, 64, "DIRF") ' registro rec retific=%s inválido
			End If
			If pSitEstInvalida = -1 Then
				iRetorno = CR77Lib.oErr.CR_Msg(296, 64, "DIRF") ' Situação Estrutura Inválida %s
			End If
			fPesqPrDirfFil = True
			GoTo TerminaFunc
		End If
TerminaFunc:
		' The state is checked because ADO raises an error when Close is called on a recordset
		' that is already closed.
		If Not oRstFil1 Is Nothing AndAlso oRstFil1.State = ADODB.ObjectStateEnum.adStateOpen Then
			oRstFil1.Close()
		End If
		oRstFil1 = Nothing

		If Not oRstFil2 Is Nothing AndAlso oRstFil2.State = ADODB.ObjectStateEnum.adStateOpen Then
			oRstFil2.Close()
		End If
		oRstFil2 = Nothing
		Exit Function
TrataErro:
		iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmFilial")
		Select Case iRetorno
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqPrDirfFil = True
		Resume TerminaFunc
	End Function
	'
	Private Sub opSitDecl_Click(ByRef Index As Short)
		'--------------------------------------------------------------------------------
		Select Case Index
			' Option 0 clears and disables the event date. Options 1 to 3 only enable it and keep
			' any date already typed.
			Case 0
				'Normal
				txeDataEvento.Text = ""
				txeDataEvento.Enabled = False
			Case 1
				txeDataEvento.Enabled = True
			Case 2
				txeDataEvento.Enabled = True
			Case 3
				' Pedido de RECUPERAÇÃO
				txeDataEvento.Enabled = True
		End Select
	End Sub
	'
	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
		'--------------------------------------------------------------------------------
		If Status = False Then
			Select Case Indice
				Case 4
					vrCodGrupo = 0
					txDenomGrupo.Text = ""
			End Select

			Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
			Exit Sub
		End If

		Select Case Indice
			Case 4
				' Retorno1 gives the group code and Retorno2 its name. Picking a group also
				' selects opGrupo(1).
				vrCodGrupo = Val(PL1.Retorno1)
				txDenomGrupo.Text = CStr(PL1.Retorno2)
				opGrupo(1).Value = True
		End Select
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	'
	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		'--------------------------------------------------------------------------------
		Dim iRetorno As Short
		' Picklist errors go to the shared handler with style 16, and the pointer is reset,
		' because the picklist's own cleanup path may not run.
		iRetorno = CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	'
	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
		'--------------------------------------------------------------------------------
		txeAnoRef.Mask = "####"
	End Sub
	'
	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
		'--------------------------------------------------------------------------------
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
			' A year such as "2010" gives dtInicio "01/01/2010" and DtFinal "31/12/2010". An empty
			' year clears both dates.
			dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			dtInicio = VBLibrary.VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
			DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			DtFinal = VBLibrary.VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
		Else
			dtInicio = ""
			DtFinal = ""
		End If
	End Sub
	Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
		txeCPF.Mask = CPFMask
		' The mask is applied while the field has focus, and Format is cleared so the raw digits
		' are edited.
		txeCPF.Format = ""
	End Sub
	'
	Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
		'--------------------------------------------------------------------------------
		Dim vcpfBenefic As String
		' On Enter, the CPF must have 11 characters and valid check digits per CR_fCalcDgCPF.
		' Otherwise message 275 is shown and focus stays in the field.
		If KeyCode = 13 Then
			vcpfBenefic = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
			If VBLibrary.VB6Methods.Len6(vcpfBenefic) = 11 Then
				If Not CR77Lib.oLib.CR_fCalcDgCPF(vcpfBenefic) Then
					CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
					txeCPF.SetFocus()
				End If
			Else
				CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
				txeCPF.SetFocus()
			End If
		End If
	End Sub
	'
	Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
		'--------------------------------------------------------------------------------
		txeCpfRespEst.Mask = CPFMask
		txeCpfRespEst.Format = ""
	End Sub
	'
	Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
		'--------------------------------------------------------------------------------
		Dim vcpfRespEst As String
		' Applies the same Enter-key CPF check as txeCPF_KeyDown, for the responsible person's
		' CPF.
		If KeyCode = 13 Then
			vcpfRespEst = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
			If VBLibrary.VB6Methods.Len6(vcpfRespEst) = 11 Then
				If Not CR77Lib.oLib.CR_fCalcDgCPF(vcpfRespEst) Then
					CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
					txeCpfRespEst.SetFocus()
				End If
			Else
				CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
				txeCpfRespEst.SetFocus()
			End If
		End If
	End Sub
	'
	Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
		'--------------------------------------------------------------------------------
		Dim iRetorno As Short
		If KeyAscii = 13 Then
			' Enter on a non-numeric value shows message 24 and keeps focus. A numeric value is
			' shown with two decimals and thousands grouping, so 1234.5 becomes 1,234.50 with
			' default separators.
			If Not VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
				'msg: Tem que ser número
				iRetorno = CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
				txVal.SetFocus()
				Exit Sub
			End If
			txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If
	End Sub
	'
	Private Sub txVal_LostFocus() Handles txVal.LostFocus
		'--------------------------------------------------------------------------------
		If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
			txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If
	End Sub
	'
	Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
		'--------------------------------------------------------------------------------
		Dim iRetorno As Short
		If KeyAscii = 13 Then
			' Applies the same Enter-key check and format as txVal_KeyPress, to the minimum annual
			' amount.
			If Not VBLibrary.VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
				'msg: Tem que ser número
				iRetorno = CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
				txValAnualMinimo.SetFocus()
				Exit Sub
			End If
			txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
		End If
	End Sub
	'
	Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
		'--------------------------------------------------------------------------------
		If VBLibrary.VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
			txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
		End If
	End Sub
	'
End Class
