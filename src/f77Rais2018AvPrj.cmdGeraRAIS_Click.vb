' Generates the RAIS output file for the logged-in company or, with chkGlobal checked, for each
' company in the user's restriction list. After validating the form tabs and choosing a target
' file, each company goes through four phases. Workers from MATRICULA_EXTERNA and
' HIST_MOVIMENTACAO are saved through oRaisTrab. Each worker then becomes one oRais row per
' distinct vínculo code, branches without workers get negative rows, and the RAIS rows are written
' through fGeraReg0, fGeraReg1, fGeraReg2 and fGeraReg9. Form-level arrays and dates are read
' right after the helper calls that precede them, SAIDA is the single exit, and TROCA_DISQ splits
' output across files.
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6VariantMethods

Partial Friend Class f77Rais2018AvPrj
	Inherits VBLibrary.VB6Form
	
	Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click
		' Serves as a return stack for the TROCA_DISQ block: the caller pushes a code and jumps
		' there, and RETORNA pops that code to choose the label to jump back to. Code 1 returns to
		' NOVO_DISQ.
		Dim stkRetorno As New Stack(Of Integer)
10000:
		Dim iRet, iRetFunc, iInd, iInd2, iQtdTpPess As Short
		Dim sAux As String = ""
10005:
		Dim sNomeArq As String = ""
		Dim iPrimReg As Short
		Dim dblSalContr As Double
		Dim sNumCart As String = ""
		Dim sSql As String = ""
10010:
10015:
10020:
10025:
10030:
10035:
10040:
		' iArqAberto is -1 while ArqMagto is open, so every path that closes the file can test it
		' first. iCancelado becomes -1 when the user cancels a disk swap. iNroDisq counts output
		' files starting at 1 and decides how TRATA_ERRO reacts to drive errors.
		Dim iArqAberto, iCancelado, iNroDisq As Short
		Dim lQtdReg As Integer
		' Percentage per processed row, recomputed before each phase as 100 divided by that
		' phase's row count. For example, 400 rows give 0.25, so the 100th row reports 25 percent.
		Dim sngFator As Single
		Dim lContReg As Integer
		Dim sFrom As String = ""
10045:
10050:
10055:
		Dim bAchou As Boolean
		Dim sCPF As String = ""
10060:
		Dim sParGlobal As String = ""
10065:
10070:
10075:
		Dim iVinc, iMesVinc As Short
		Dim vDtRef As Object = Nothing
10080:
10085:
		Dim bRet As Boolean
		Dim sLotacao As String = ""
10090:
		Dim sLotacao2 As String = ""
10095:
		Dim vDtLotacao As Object = Nothing
10100:
		Dim sParFil As String = ""
10105:
10110:
10115:
		Dim iMesFim, iMesIni As Short
		Dim vDtIni As Object = Nothing
10120:
10125:
10130:
10135:
10140:
		Dim bAfast As Boolean
		Dim iMaxDias, iIndMax As Short
		Dim dblValor As Double
		Dim sSind1 As String = ""
10145:
10150:
		Dim dblValor2 As Double
		Dim sSind2 As String = ""
10155:
		' Fixed buffer of 52 characters, the same width the name is cut to before it is stored in
		' oRais.
		Dim fsNome As VB6FixedString = New VB6FixedString(52)
10160:
		Dim sNomeSemAcento As String = ""
10165:
10170:
		Dim rsResc As ADODB.Recordset
		Dim vDtResc As Object = Nothing
10175:
		Dim vDtFimAviso As Object = Nothing
10180:
		Dim vDtCorte As Object = Nothing
10185:
		Dim sCodHorario As String = ""
10190:
10195:
10200:
		' From here any runtime error jumps to TRATA_ERRO, which can retry the failing statement,
		' skip it, restart the file choice or leave through SAIDA. The numeric labels let Erl
		' report where the failure happened.
		On Error GoTo TRATA_ERRO
10205:
		Dim iTipoJornada, iTpRegJor As Short
		' The lowest accepted reference year depends on the customer: CST0090 accepts 2011 and
		' every other customer 2012, and the upper bound is 9999 for both. A failure shows the
		' message, returns to the first tab and focuses the year box.
		If CR77LibLogin.HSIS.CustomID = "CST0090" Then
10210:
			If Val(txeAnoRef.Text) < 2011 Or Val(txeAnoRef.Text) > 9999 Then
10215:
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10220:
				SSTab1.Tab = 0
10225:
				txeAnoRef.SetFocus()
10230:
				Exit Sub
10235:
			End If
10240:
		Else
10245:
			If Val(txeAnoRef.Text) < 2012 Or Val(txeAnoRef.Text) > 9999 Then
10250:
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10255:
				SSTab1.Tab = 0
10260:
				txeAnoRef.SetFocus()
10265:
				Exit Sub
10270:
			End If
10275:
		End If
10280:
		' The retification date is required only when the second retification option is selected.
		' With the first option the date box is not checked.
		If opRaisRetif(1).Value Then
10285:
			If Not IsDate6(txeDtRetif.Text) Then
10290:
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10295:
				SSTab1.Tab = 0
10300:
				txeDtRetif.SetFocus()
10305:
				Exit Sub
10310:
			End If
10315:
		End If
10320:
		' One of the two PAT participation options must be chosen, because later opPartPAT(0)
		' decides whether every vínculo or only flagged workers are counted in vtVincRais.
		If Not opPartPAT(0).Value And Not opPartPAT(1).Value Then
10325:
			MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", MsgBoxStyle.Information, "Crítica")
10330:
			SSTab1.Tab = 0
10335:
			Exit Sub
10340:
		End If
10345:
		' The value must be numeric and non-zero because it is the base of Lim5SM.
		If Not IsNumeric6(txVal.Text) Or Val(txVal.Text) = 0 Then
10350:
			iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10355:
			SSTab1.Tab = 0
10360:
			txVal.SetFocus()
10365:
			Exit Sub
10370:
		End If
10375:
		' Five times the typed value, e.g. 1000 gives 5000. A vínculo whose contract salary is
		' strictly above this is counted in VincAc5SM, and otherwise in Vinc5SM.
		Lim5SM = CDbl(txVal.Text) * 5
10380:
		' With the second group option a group denomination must already be filled. Focus goes to
		' the list button that fills it, not to the text box.
		If opGrupo(1).Value Then
10385:
			If Trim(txDenomGrupo.Text) = "" Then
10390:
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10395:
				SSTab1.Tab = 0
10400:
				cmdPLst(4).SetFocus()
10405:
				Exit Sub
10410:
			End If
10415:
		End If
10420:
		' With the first group option the group code is fixed at 8. Otherwise vrCodGrupo keeps the
		' value set by the group selection.
		If opGrupo(0).Value Then
10425:
			vrCodGrupo = 8
10430:
		End If
10435:
		' Collects the codes of the selected person types into vtTpPess from index 1. iQtdTpPess
		' ends as their count and drives the OR filters on pesTipoPessoa in the phase 1 and phase
		' 2 queries.
		iQtdTpPess = 0
10440:
		For iInd = 0 To lstTpPes.ListCount - 1
10445:
			If lstTpPes.Selected(iInd) Then
10450:
				sAux = lstTpPes.List(iInd)
10455:
				iInd2 = InStr(sAux, "-")
10460:
				' Keeps only the text before the first hyphen, so an item "01-Empregado" yields
				' "01".
				sAux = Strings.Left(sAux, iInd2 - 1)
10465:
				iQtdTpPess = iQtdTpPess + 1
10470:
				vtTpPess(iQtdTpPess) = sAux
10475:
			End If
10480:
		Next iInd
10485:
		' At least one person type is required, because the closing parenthesis added after each
		' pesTipoPessoa loop needs the opening one that the first type writes.
		If iQtdTpPess = 0 Then
10490:
			iRet = CR77Lib.oErr.CR_Msg(264, 64, "Crítica")
10495:
			SSTab1.Tab = 1
10500:
			Exit Sub
10505:
		End If
10510:
		If Not IsDate6(Trim(txeDtGeracao.Text)) Then
10515:
			iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10520:
			SSTab1.Tab = 1
10525:
			txeDtGeracao.SetFocus()
10530:
			Exit Sub
10535:
		End If
10540:
		' The responsible party's inscription type is one of four options. The branch below checks
		' that the box matching the chosen option is filled.
		If Not opTpPess(0).Value And Not opTpPess(1).Value And Not opTpPess(2).Value And Not opTpPess(3).Value Then
10545:
			MsgBox6("Selecione o tipo de inscrição do responsável!", MsgBoxStyle.Information, "Crítica")
10550:
			SSTab1.Tab = 2
10555:
			Exit Sub
10560:
		End If
10565:
		' Options 0, 1 and 2 require the CNPJ box (txeCGC), the CEI box and the CPF box, and the
		' final Else covers the fourth option with the CAEPF box.
		If opTpPess(0).Value Then
10570:
			If CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
10575:
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10580:
				SSTab1.Tab = 2
10585:
				txeCGC.SetFocus()
10590:
				Exit Sub
10595:
			End If
10600:
		ElseIf opTpPess(1).Value Then
10605:
			If CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI) = "" Then
10610:
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10615:
				SSTab1.Tab = 2
10620:
				txeCEI.SetFocus()
10625:
				Exit Sub
10630:
			End If
10635:
		ElseIf opTpPess(2).Value Then
10640:
			If CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF) = "" Then
10645:
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10650:
				SSTab1.Tab = 2
10655:
				txeCPF.SetFocus()
10660:
				Exit Sub
10665:
			End If
10670:
			' An 11-digit CPF is checked with CR_fCalcDgCPF. A failed check, or any other length,
			' only asks for confirmation, so on Yes the generation goes on with the CPF as typed.
			sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
10675:
			If Len6(sCPF) = 11 Then
10680:
				If Not oLib.CR_fCalcDgCPF(sCPF) Then
10685:
					If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
10690:
						SSTab1.Tab = 2
10695:
						txeCPF.SetFocus()
10700:
						Exit Sub
10705:
					End If
10710:
				End If
10715:
			Else
10720:
				If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
10725:
					SSTab1.Tab = 2
10730:
					txeCPF.SetFocus()
10735:
					Exit Sub
10740:
				End If
10745:
			End If
		Else
			' Here the box value is read through Cr77Lib.oModObj instead of CRLib80, but the rule
			' is the same: an empty CAEPF stops the generation.
			If Cr77Lib.oModObj.GetTextBoxValue(txeCAEPF) = "" Then
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 2
				txeCAEPF.SetFocus()
				Exit Sub
			End If
10750:
		End If
10755:
		If Trim(txNomeResp.Text) = "" Then
10760:
			iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10765:
			SSTab1.Tab = 2
10770:
			txNomeResp.SetFocus()
10775:
			Exit Sub
10780:
		End If
10785:
		If Trim(txEndRua.Text) = "" Then
10790:
			iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10795:
			SSTab1.Tab = 2
10800:
			txEndRua.SetFocus()
10805:
			Exit Sub
10810:
		End If
10815:
		' The state is optional. When typed, it is uppercased in the box itself and must have a
		' description in the ESTADO table of CR_fGetDescrCarac.
		If Trim(txEndEstado.Text) <> "" Then
10820:
			txEndEstado.Text = UCase(txEndEstado.Text)
10825:
			If Cr77Lib.oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
10830:
				iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10835:
				SSTab1.Tab = 2
10840:
				txEndEstado.SetFocus()
10845:
				Exit Sub
10850:
			End If
10855:
		End If
10860:
		' The phone must be written as area code, hyphen and number, with both parts numeric. The
		' position of the first hyphen splits it.
		iInd = InStr(txTelefone.Text, "-")
10865:
		If iInd = 0 Then
10870:
			iRet = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
10875:
			SSTab1.Tab = 2
10880:
			txTelefone.SetFocus()
10885:
			Exit Sub
10890:
		End If
10895:
		If Not IsNumeric6(Mid(txTelefone.Text, 1, iInd - 1)) Then
10900:
			iRet = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
10905:
			SSTab1.Tab = 2
10910:
			txTelefone.SetFocus()
10915:
			Exit Sub
10920:
		End If
10925:
		If Not IsNumeric6(Mid(txTelefone.Text, iInd + 1, Len6(txTelefone.Text))) Then
10930:
			iRet = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
10935:
			SSTab1.Tab = 2
10940:
			txTelefone.SetFocus()
10945:
			Exit Sub
10950:
		End If
10955:
		' For "11-12345678" the hyphen is at 4, so DDDTelefone gets "11" and NroTelefone
		' "12345678". Passing the full text length to Mid simply takes the rest of the text.
		DDDTelefone = Mid(txTelefone.Text, 1, iInd - 1)
10960:
		NroTelefone = Mid(txTelefone.Text, iInd + 1, Len6(txTelefone.Text))
10965:
		' The person who delivers the file needs a CPF, checked like the responsible CPF: a failed
		' check digit or a length other than 11 is accepted only after confirmation.
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega) = "" Then
10970:
			iRet = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
10975:
			SSTab1.Tab = 2
10980:
			txeCpfRespEntrega.SetFocus()
10985:
			Exit Sub
10990:
		End If
10995:
		sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega)
11000:
		If Len6(sCPF) = 11 Then
11005:
			If Not oLib.CR_fCalcDgCPF(sCPF) Then
11010:
				If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
11015:
					SSTab1.Tab = 2
11020:
					txeCpfRespEntrega.SetFocus()
11025:
					Exit Sub
11030:
				End If
11035:
			End If
11040:
		Else
11045:
			If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
11050:
				SSTab1.Tab = 2
11055:
				txeCpfRespEntrega.SetFocus()
11060:
				Exit Sub
11065:
			End If
11070:
		End If
11075:
		' The birth date is validated from FormattedText, that is, with the box mask applied.
		If Not IsDate6(txeDtNascResp.FormattedText) Then
11080:
			iRet = CR77Lib.oErr.CR_Msg(22, 64, "Crítica")
11085:
			SSTab1.Tab = 2
11090:
			txeDtNascResp.SetFocus()
11095:
			Exit Sub
11100:
		End If
11105:
		' For reference year 2015 the user must choose how the previous year's rescissions with
		' indemnified notice are handled. opProjAvP(0) later moves the rescission cutoff six
		' months back and enables the notice projection check in phase 1.
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 Then
11110:
			If Not opProjAvP(0).Value And Not opProjAvP(1).Value Then
11115:
				MsgBox6("Selecione a forma de processamento das rescisões com aviso prévio indenizado de 2014 com relação à projeção do aviso!", MsgBoxStyle.Information, "Crítica")
11120:
				Exit Sub
11125:
			End If
11130:
		End If
11135:
		' In global mode the company list comes from the security manager's company restriction.
		' The comma appended at the end gives the PROX_EMP parser a terminator after the last
		' code.
		If chkGlobal.Value = 1 Then
11140:
			sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crEmpresa)
11145:
			sListaEmp &= ","
11150:
		End If
11155:
' The error handler resumes here to let the user pick another target after a drive or path error
' on the first disk. The file that error left open is closed first.
SALVA_ARQ:
11160:
		If iArqAberto = -1 Then FileClose6(ArqMagto)
		iArqAberto = 0
11165:
		' The dialog proposes a name built from the reference year, e.g. year 2018 gives
		' RAIS2018.txt, and sets no initial directory.
		oCmDialog.DialogTitle = "Salva arquivo RAIS como"
11170:
		oCmDialog.Filter = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
11175:
		oCmDialog.FileName = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
11180:
		oCmDialog.InitDir = ""
11185:
		' With CancelError set, pressing Cancel raises error 32755, which TRATA_ERRO turns into a
		' quiet exit. Action 2 shows the Save As dialog.
		oCmDialog.CancelError = True
11190:
		oCmDialog.Action = 2
11195:
		DoEvents6()
11200:
		Me.Refresh()
11205:
		sNomeArq = oCmDialog.FileName
11210:
		' The first character of the chosen path is its drive letter. Options 0 and 1 refuse
		' drives A and B, and option 2 requires one of them; a mismatch ends the click without
		' opening a file.
		sAux = Strings.Left(sNomeArq, 1)
11215:
		If opMgDest(0).Value Or opMgDest(1).Value Then
11220:
			If sAux = "A" Or sAux = "B" Then
11225:
				iRet = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
11230:
				Exit Sub
11235:
			End If
11240:
		End If
11245:
		If opMgDest(2).Value Then
11250:
			If sAux <> "A" And sAux <> "B" Then
11255:
				iRet = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
11260:
				Exit Sub
11265:
			End If
11270:
		End If
11275:
		' An empty file name ends the click without opening anything.
		If sNomeArq = "" Then
11280:
			Exit Sub
11285:
		End If
11290:
		' With option 1 the first file gets the suffix ".001". TROCA_DISQ later replaces these
		' three digits with the next file number.
		If opMgDest(1).Value Then
11295:
			sNomeArq = sNomeArq & ".001"
11300:
		End If
11305:
		iNroDisq = 1
11310:
		' A free handle is taken and the file is opened for output, which truncates any existing
		' content. iArqAberto then marks the file for closing at SAIDA or TROCA_DISQ.
		ArqMagto = FreeFile6()
11315:
		FileOpen6(ArqMagto, sNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 584)
11320:
		iArqAberto = -1
11325:
		Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
11330:
		' vtVincRais accumulates PAT counters per branch and vínculo inscription over the whole
		' run, so it is emptied once here, before any company is processed.
		ReDim vtVincRais(0)
11335:
		' In unified mode fMontaProcUnif runs once before the company loop, and a result of -1
		' ends the run. The tables tbEmpUnif, tbEmp, tbFil, tbFilUni and sCodEmpUnif are read only
		' in unified mode, after this call.
		If chkProcUnif.Value = 1 Then
11340:
			iRetFunc = fMontaProcUnif()
11345:
			If iRetFunc = -1 Then GoTo SAIDA
11350:
		End If
11355:
		' In global mode Exclui(1) is called once, before the company loop. Single-company mode
		' instead sets CodEmpresa and calls Exclui(0) at the start of its company, so inside the
		' loop global mode makes no Exclui call.
		If chkGlobal.Value = 1 Then
11360:
			oRaisTrab.Exclui(1)
11365:
			oRais.Exclui(1)
11370:
		End If
11375:
		' iIndEmp is the parse position in sListaEmp, and IdReg0 records whether record 0 has been
		' written. The totals and sequence counters are form-level, so in global mode they run on
		' across companies, while single-company mode resets them again before phase 4.
		iIndEmp = 0
11380:
		iNrEmpProc = 0
11385:
		vr_Tp1_Tot = 0
11390:
		vr_Tp2_Tot = 0
11395:
		vrNrSeq = 0
11400:
		vrRegDisq = 0
11405:
		iCancelado = 0
11410:
		IdReg0 = 0
11415:
		IdReg9 = 0
11420:
' Start of the per-company loop. FIM_EMP jumps back here in global mode, and the parser below
' jumps to FIM_GERACAO when no company is left.
PROX_EMP:
11425:
		' Takes the next code. With sListaEmp "001,002," the first pass has iIndEmp 1, finds the
		' comma at 4, takes "001" and leaves iIndEmp at 4. The next pass starts at 5, finds 8 and
		' takes "002". The third pass starts at 9, finds no comma and ends the generation.
		If chkGlobal.Value = 1 Then
11430:
			iIndEmp += 1
11435:
			iInd = InStr(iIndEmp, sListaEmp, ",")
11440:
			If iInd = 0 Then
11445:
				GoTo FIM_GERACAO
11450:
			End If
11455:
			sCodEmp = Mid(sListaEmp, iIndEmp, iInd - iIndEmp)
11460:
			iNrEmpProc += 1
11465:
			iIndEmp = iInd
11470:
		Else
11475:
			' In single-company mode the code comes from the login and the loop body runs exactly
			' once.
			iNrEmpProc += 1
11480:
			sCodEmp = CR77LibLogin.HSIS.CodEmpresa
11485:
		End If
11490:
		' The call with 2 and 0 starts the progress display for a company and appears again before
		' each phase. The call with 1 after each row reports the phase label and the percentage.
		iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
11495:
		If chkGlobal.Value = 0 Then
11500:
			With oRaisTrab
11505:
				.CodEmpresa = sCodEmp
11510:
				.Exclui(0)
11515:
			End With
11520:
		End If
11525:
		If chkGlobal.Value = 0 Then
11530:
			With oRais
11535:
				.CodEmpresa = sCodEmp
11540:
				.Exclui(0)
11545:
			End With
11550:
		End If
11555:
		' fPesqPrRaisFil runs once per company before any query, and a result of -1 ends the run.
		' NroFil, vtFil and vtPrFil are read after it in the branch checks.
		iRetFunc = fPesqPrRaisFil()
11560:
		If iRetFunc = -1 Then GoTo SAIDA
11565:
		' Rescission cutoff for phase 1. It is six months before dtInicio for years after 2015, or
		' for 2015 with opProjAvP(0); otherwise it is dtInicio itself. Workers dismissed up to six
		' months before the year can then reach the notice projection check below.
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 Then
11570:
			If opProjAvP(0).Value = True Then
11575:
				vDtCorte = DateAdd6("m", -6, dtInicio)
11580:
			Else
11585:
				vDtCorte = dtInicio
11590:
			End If
11595:
		ElseIf CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) > 2015 Then
11600:
			vDtCorte = DateAdd6("m", -6, dtInicio)
11605:
		Else
11610:
			vDtCorte = dtInicio
11615:
		End If
11620:
		' Phase 1 selects persons with an external registration whose functional record flags RAIS
		' participation, whose contract started by DtFinal, and who are either not rescinded or
		' were rescinded on or after vDtCorte. Each string literal is quoted with doubled
		' apostrophes.
		sFrom = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC, PESSOA_PESS"
11625:
		' Unified processing replaces the single company filter with an OR over every code in
		' tbEmpUnif from index 1. The OR is wrapped in parentheses so the following ANDs apply to
		' the whole group.
		If chkProcUnif.Value = 0 Then
11630:
			sFrom &= " WHERE mteCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
11635:
		Else
11640:
			For iInd = 1 To UBound6(tbEmpUnif)
11645:
				If iInd = 1 Then
11650:
					sFrom &= " WHERE (mteCodEmpresa = '" & Replace(tbEmpUnif(iInd), "'", "''") & "'"
11655:
				Else
11660:
					sFrom &= " OR mteCodEmpresa = '" & Replace(tbEmpUnif(iInd), "'", "''") & "'"
11665:
				End If
11670:
			Next iInd
11675:
			sFrom &= ")"
11680:
		End If
11685:
		sFrom = sFrom & " AND mteCodPessoa = pesCodPessoa"
11690:
		sFrom = sFrom & " AND pesCodPessoa = pfuCodPessoa"
11695:
		sFrom = sFrom & " AND pfuCodPessoa = pffCodPessoa"
11700:
		sFrom = sFrom & " AND pffRAISPartcipa = 1"
11705:
		' Date bounds are formatted by CR_FormatData for the database class of the open
		' connection, so the SQL date syntax follows that database.
		sFrom = sFrom & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
11710:
		sFrom = sFrom & " AND (pffDtRescisao >= " & oLib.CR_FormatData(vDtCorte, CR77LibLogin.HSIS.BDClasse)
11715:
		sFrom = sFrom & " OR  pffDtRescisao is Null)"
11720:
		For iInd = 1 To iQtdTpPess
11725:
			If iInd = 1 Then
11730:
				sFrom = sFrom & " AND (pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
11735:
			Else
11740:
				sFrom = sFrom & " OR pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
11745:
			End If
11750:
		Next iInd
11755:
		sFrom = sFrom & ")"
11760:
		lQtdReg = 0
11765:
		' The COUNT uses the same FROM and WHERE as the main query, so the percentage matches the
		' rows actually read.
		sSql = "SELECT Count(*) AS C" & sFrom
11770:
		dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
11775:
		lQtdReg = dset.Fields("c").Value
11780:
		If lQtdReg > 0 Then
11785:
			' If the count is zero, sngFator and lContReg keep their previous values, and the loop
			' below has no rows to report.
			sngFator = CSng(100 / lQtdReg)
11790:
			lContReg = 0
11795:
		End If
11800:
		' Rows come ordered by branch and person, so saved rows and progress follow that order.
		sSql = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno, pffDtRescisao" & sFrom
11805:
		sSql = sSql & " ORDER BY mteNroFilial, mteCodPessoa ASC"
11810:
		dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
11815:
		iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
11820:
		Do While Not dset.EOF
11825:
			' Notice projection: for a rescinded worker in 2015 with opProjAvP(0), or in any later
			' year, SELECAO_RESCISAO decides whether the contract still reaches into the reference
			' year. The worker is skipped when the projected end of notice is on or before
			' dtInicio.
			If Not IsDBNull(dset.Fields("pffDtRescisao").Value) Then
11830:
				If (CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 And opProjAvP(0).Value) Or CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) > 2015 Then
11835:
					sFrom = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dset.Fields("mteCodPessoa").Value
11840:
					rsResc = CR77LibLogin.HSIS.BDConexao.Execute(sFrom)
11845:
					If Not rsResc.EOF Then
11850:
						If Not IsDBNull(rsResc.Fields("rscDataRescisao").Value) Then
11855:
							If rsResc.Fields("rscAvisoIndenizado").Value = 1 Then
11860:
								vDtResc = "" & rsResc.Fields("rscDataRescisao").Value
11865:
								' With indemnified notice, the end is the rescission date plus the
								' notice days minus one, so a 30-day notice ends on the 29th day
								' after the rescission. Without indemnified notice, the rescission
								' date itself is the end.
								vDtFimAviso = DateAdd6("d", CDbl(rsResc.Fields("rscNroDiasAviso").Value - 1), vDtResc)
11870:
							Else
11875:
								vDtFimAviso = "" & rsResc.Fields("rscDataRescisao").Value
11880:
							End If
11885:
							' DateDiff from the end to dtInicio is zero or positive when the end
							' falls on or before dtInicio. An end 13 days before dtInicio gives 13
							' and the worker is skipped. An end 17 days after gives -17 and the
							' worker stays.
							If DateDiff6("d", vDtFimAviso, dtInicio) >= 0 Then
11890:
								GoTo SEG_PESS
11895:
							End If
11900:
						End If
11905:
					End If
11910:
				End If
11915:
			End If
11920:
			' With opSitEst(1), each worker's branch must exist in the branch tables. A missing
			' branch stops the whole run with a message, and a branch whose parameter column 9 is
			' "N" has its workers skipped.
			If opSitEst(1).Value Then
11925:
				If chkProcUnif.Value = 0 Then
11930:
					For iInd = 1 To NroFil
11935:
						' When no branch matches, the For loop leaves iInd at NroFil + 1, which is
						' how the check below detects a missing branch.
						If vtFil(iInd) = dset.Fields("mteNroFilial").Value Then
11940:
							Exit For
11945:
						End If
11950:
					Next iInd
11955:
					If iInd > NroFil Then
11960:
						MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
11965:
						GoTo SAIDA
11970:
					End If
11975:
					If vtPrFil(iInd, 9) = "N" Then
11980:
						GoTo SEG_PESS
11985:
					End If
11990:
				Else
11995:
					' In unified mode the lookup uses the company and branch pair in tbEmp and
					' tbFil. The index found is then used with vtPrFil.
					For iInd = 1 To UBound6(tbEmp)
12000:
						If dset.Fields("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields("mteNroFilial").Value = tbFil(iInd) Then
12005:
							Exit For
12010:
						End If
12015:
					Next iInd
12020:
					If iInd > UBound6(tbEmp) Then
12025:
						MsgBox6("Filial Inexistente! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical, "RAIS")
12030:
						GoTo SAIDA
12035:
					End If
12040:
					If vtPrFil(iInd, 9) = "N" Then
12045:
						GoTo SEG_PESS
12050:
					End If
12055:
				End If
12060:
			End If
12065:
			' A worker with an entry-type movement (CE, FE, IE or TE) for this company and branch
			' dated after DtFinal is not saved in phase 1. That leaves the worker to the
			' history-based selection of phase 2.
			sFrom = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value
12070:
			If chkProcUnif.Value = 0 Then
12075:
				sFrom = sFrom & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'" & " and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
12080:
			Else
12085:
				' In unified mode the history is searched under sCodEmpUnif, and the branch is
				' translated through tbFilUni. A company and branch pair without a mapping stops
				' the run with the H1 message.
				sFrom = sFrom & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
12090:
				bAchou = False
12095:
				For iInd = 1 To UBound6(tbEmp)
12100:
					If dset.Fields("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields("mteNroFilial").Value = tbFil(iInd) Then
12105:
						sFrom = sFrom & " AND hmvNroFilial = " & tbFilUni(iInd)
12110:
						bAchou = True
12115:
					End If
12120:
				Next iInd
12125:
				If Not bAchou Then
12130:
					MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
12135:
					GoTo SAIDA
12140:
				End If
12145:
			End If
12150:
			sFrom = sFrom & " AND hmvDataMovimentacao > " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
12155:
			sFrom = sFrom & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12160:
			sFrom = sFrom & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
12165:
			sFrom = sFrom & " ORDER BY hmvDataMovimentacao DESC"
12170:
			dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sFrom)
12175:
			' Any row found is enough to skip. The descending order only affects which row comes
			' first.
			If Not dsetvt.EOF Then
12180:
				GoTo SEG_PESS
12185:
			End If
12190:
			' Saves the worker in RAIS_TRAB with origin "C"; in unified mode NroFilial is the
			' unified branch. A true Retorno after Salva ends the run.
			With oRaisTrab
12195:
				.CodEmpresa = sCodEmp
12200:
				If chkProcUnif.Value = 0 Then
12205:
					.NroFilial = dset.Fields("mteNroFilial").Value
12210:
				Else
12215:
					bAchou = False
12220:
					For iInd = 1 To UBound6(tbEmp)
12225:
						If dset.Fields("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields("mteNroFilial").Value = tbFil(iInd) Then
12230:
							.NroFilial = tbFilUni(iInd)
12235:
							bAchou = True
12240:
						End If
12245:
					Next iInd
12250:
					If Not bAchou Then
12255:
						MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
12260:
						GoTo SAIDA
12265:
					End If
12270:
				End If
12275:
				.CodPessoa = dset.Fields("mteCodPessoa").Value
12280:
				.Origem = "C"
12285:
				.Salva()
12290:
				If .Retorno Then
12295:
					GoTo SAIDA
12300:
				End If
12305:
			End With
12310:
' Reached both after saving and whenever a worker is skipped, so the progress count advances once
' per row read.
SEG_PESS:
12315:
			lContReg = lContReg + 1
12320:
			iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/4", CShort(lContReg * sngFator))
12325:
			dset.MoveNext()
12330:
			DoEvents6()
12335:
		Loop
12340:
		' Phase 2 reads the movement history. It takes entry movements on or before DtFinal, or
		' exit movements (CS, FS, IS, TS) on or after dtInicio, with the same participation,
		' contract and person type filters as phase 1. Here the rescission cutoff is dtInicio
		' instead of vDtCorte.
		sFrom = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
12345:
		sFrom = sFrom & " PESSOA_PESS"
12350:
		If chkProcUnif.Value = 0 Then
12355:
			sFrom = sFrom & " WHERE hmvCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
12360:
		Else
12365:
			sFrom = sFrom & " WHERE hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
12370:
		End If
12375:
		sFrom = sFrom & " AND hmvCodPessoa = pesCodPessoa"
12380:
		sFrom = sFrom & " AND pesCodPessoa = pfuCodPessoa"
12385:
		sFrom = sFrom & " AND pfuCodPessoa = pffCodPessoa"
12390:
		sFrom = sFrom & " AND pffRAISPartcipa = 1"
12395:
		sFrom = sFrom & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
12400:
		sFrom = sFrom & " AND (pffDtRescisao >= " & oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
12405:
		sFrom = sFrom & " OR  pffDtRescisao is Null)"
12410:
		sFrom = sFrom & " AND ((hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
12415:
		sFrom = sFrom & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12420:
		sFrom = sFrom & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"
12425:
		sFrom = sFrom & " OR (hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
12430:
		sFrom = sFrom & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
12435:
		sFrom = sFrom & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"
12440:
		For iInd = 1 To iQtdTpPess
12445:
			If iInd = 1 Then
12450:
				sFrom = sFrom & " AND (pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
12455:
			Else
12460:
				sFrom = sFrom & " OR pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
12465:
			End If
12470:
		Next iInd
12475:
		sFrom = sFrom & ")"
12480:
		lQtdReg = 0
12485:
		sSql = "SELECT Count(*) AS C" & sFrom
12490:
		dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
12495:
		lQtdReg = dset.Fields("c").Value
12500:
		If lQtdReg > 0 Then
12505:
			sngFator = CSng(100 / lQtdReg)
12510:
			lContReg = 0
12515:
		End If
12520:
		sSql = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna" & sFrom
12525:
		sSql = sSql & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"
12530:
		dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
12535:
		iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
12540:
		Do While Not dset.EOF
12545:
			' In this phase the branch check always uses vtFil and vtPrFil, also in unified mode.
			' A branch flagged "N" sends the row to PROX_HIST.
			If opSitEst(1).Value Then
12550:
				For iInd = 1 To NroFil
12555:
					If vtFil(iInd) = dset.Fields("hmvNroFilial").Value Then
12560:
						Exit For
12565:
					End If
12570:
				Next iInd
12575:
				If iInd > NroFil Then
12580:
					MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields("hmvNroFilial").Value & " (Matr." & dset.Fields("pesMatrExterna").Value & ")", MsgBoxStyle.Critical, "RAIS")
12585:
					GoTo SAIDA
12590:
				End If
12595:
				If vtPrFil(iInd, 9) = "N" Then
12600:
					GoTo PROX_HIST
12605:
				End If
12610:
			End If
12615:
			' Dates are compared as yyyy/mm/dd strings, which sort in date order. Given the query,
			' a row dated before dtInicio is an entry. It is kept only when no later entry
			' movement exists, so the most recent entry before the year is the one recorded.
			If Format6(dset.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
12620:
				sFrom = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value
12625:
				If chkProcUnif.Value = 0 Then
12630:
					sFrom = sFrom & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
12635:
				Else
12640:
					sFrom = sFrom & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
12645:
				End If
12650:
				sFrom = sFrom & " AND hmvDataMovimentacao > " & oLib.CR_FormatData(dset.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
12655:
				sFrom = sFrom & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12660:
				sFrom = sFrom & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
12665:
				sFrom = sFrom & " ORDER BY hmvDataMovimentacao DESC"
12670:
				dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sFrom)
12675:
				If Not dsetvt.EOF Then
12680:
					GoTo PROX_HIST
12685:
				End If
12690:
			End If
12695:
			' RegJaExiste keeps a second RAIS_TRAB row from being saved for the company, branch
			' and person just set, whether the first came from phase 1 or from an earlier history
			' row. New rows get origin "H".
			With oRaisTrab
12700:
				.CodEmpresa = sCodEmp
12705:
				.NroFilial = dset.Fields("hmvNroFilial").Value
12710:
				.CodPessoa = dset.Fields("hmvCodPessoa").Value
12715:
				If Not .RegJaExiste() Then
12720:
					.Origem = "H"
12725:
					.Salva()
12730:
					If .Retorno Then
12735:
						GoTo SAIDA
12740:
					End If
12745:
				End If
12750:
			End With
12755:
' Reached after saving, after a duplicate and after a skip, so progress advances once per history
' row.
PROX_HIST:
12760:
			lContReg = lContReg + 1
12765:
			iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/4", CShort(lContReg * sngFator))
12770:
			dset.MoveNext()
12775:
		Loop
12780:
		' Phase 3 joins every RAIS_TRAB row of the company with person, physical person,
		' functional, company and branch data, and with the schedule group for weekly hours. The
		' schedule join is an inner join, so a worker whose pffCodHorario has no RGL_HORARIO row
		' under company "000" is not read.
		sFrom = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
12785:
		sFrom = sFrom & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
12790:
		sFrom = sFrom & " WHERE  ratCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
12795:
		sFrom = sFrom & " AND ratCodPessoa = pesCodPessoa"
12800:
		sFrom = sFrom & " AND pesCodPessoa = pfuCodPessoa"
12805:
		sFrom = sFrom & " AND pfuCodPessoa = pffCodPessoa"
12810:
		sFrom = sFrom & " AND pffCodPessoa = pfiCodPessoa"
12815:
		sFrom = sFrom & " AND pffCodHorario = H.CodHorario"
12820:
		sFrom = sFrom & " AND H.CodEmpresa = '" & "000" & "'"
12825:
		sFrom = sFrom & " AND H.CodEmpresa = GH.CodEmpresa"
12830:
		sFrom = sFrom & " AND H.CodGrupo = GH.CodGrupo"
12835:
		sFrom = sFrom & " AND ratCodEmpresa = empCodEmpresa"
12840:
		sFrom = sFrom & " AND ratCodEmpresa = filCodEmpresa"
12845:
		sFrom = sFrom & " AND ratNroFilial = filNroFilial"
12850:
		lQtdReg = 0
12855:
		sSql = "SELECT Count(*) AS C" & sFrom
12860:
		dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
12865:
		lQtdReg = dsetrat.Fields("c").Value
12870:
		If lQtdReg > 0 Then
12875:
			sngFator = CSng(100 / lQtdReg)
12880:
			lContReg = 0
12885:
		End If
12890:
		sSql = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
12895:
		sSql = sSql & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
12900:
		sSql = sSql & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
12905:
		sSql = sSql & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
12910:
		sSql = sSql & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
12915:
		sSql = sSql & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
12920:
		sSql = sSql & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
12925:
		sSql = sSql & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
12930:
		sSql = sSql & " pffRacaCor,"
12935:
		sSql = sSql & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
12940:
		sSql = sSql & sFrom
12945:
		sSql = sSql & " ORDER BY ratNroFilial, ratCodPessoa ASC"
12950:
		dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
12955:
		' vtFilEx marks, by branch number, which branches got at least one worker in this phase.
		' It is cleared for numbers 1 to 9999 for each company and read afterwards to write
		' negative declarations.
		For iInd = 1 To 9999
12960:
			vtFilEx(iInd) = 0
12965:
		Next iInd
12970:
		iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
12975:
		Do While Not dsetrat.EOF
12980:
			' fGetRemun runs for each worker before any field is filled. vtRaisGlo, vtVinc,
			' vtVincSind, vtVincDifCod, vtVincDifInscr, vtVincCodGRPS and iNroVincDif are read
			' after it, and a result of -1 ends the run.
			iRetFunc = fGetRemun()
12985:
			If iRetFunc = -1 Then GoTo SAIDA
12990:
			' The branch number is used directly as the index, so it must lie within the 1 to 9999
			' range cleared above.
			vtFilEx(dsetrat.Fields("ratNroFilial").Value) = 1 'Filial c/ vinculo rais
12995:
			iVinc = 0
13000:
			' Writes one oRais row per distinct vínculo, with iVinc running from 1 to iNroVincDif.
			' With no vínculos the loop leaves at once for PROX_TRAB.
			Do
13005:
				iVinc = iVinc + 1
13010:
				If iVinc > iNroVincDif Then
13015:
					GoTo PROX_TRAB
13020:
				End If
13025:
				With oRais
13030:
					.CodEmpresa = sCodEmp
13035:
					.NroFilial = dsetrat.Fields("ratNroFilial").Value
13040:
					.CodPessoa = dsetrat.Fields("ratCodPessoa").Value
13045:
					.Negativa = 0
13050:
					' PIS, and later CPF, are written as 11 digits, with "00000000000" when the
					' field is null.
					.PisPasep = If(IsDBNull(dsetrat.Fields("pfiPISNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiPISNumeroDigito").Value, "00000000000"))
13055:
					fsNome.Value = Trim(CStr(dsetrat.Fields("pesNomeExtenso").Value))
13060:
					' The name is trimmed, stripped of accents and cut to 52 characters.
					sNomeSemAcento = oLib.CR_fEliminaAcentos(fsNome.Value, False)
13065:
					.Nome = Mid(Trim(sNomeSemAcento), 1, 52)
13070:
					' The birth date becomes day, month and four-digit year without separators, so
					' day 5 of month 3 gives "0503" followed by the year.
					.DtNasc = Format6(Day(CDate(dsetrat.Fields("pfiDataNascim").Value)), "00") & Format6(Month(CDate(dsetrat.Fields("pfiDataNascim").Value)), "00") & Format6(Year(CDate(dsetrat.Fields("pfiDataNascim").Value)), "0000")
13075:
					.Nacion = If(IsDBNull(dsetrat.Fields("pfiNacionalidade").Value), "00", dsetrat.Fields("pfiNacionalidade").Value)
13080:
					' The arrival year is filled only for a nationality other than "10" that has
					' an arrival date. Every other case gives "0000".
					If IsDBNull(dsetrat.Fields("pfiNacionalidade").Value) OrElse Trim(CStr(dsetrat.Fields("pfiNacionalidade").Value)) <> "10" Then
13085:
						If Not IsDBNull(dsetrat.Fields("pfiDtChegada").Value) Then
13090:
							.AnoCheg = Format6(Year(CDate(dsetrat.Fields("pfiDtChegada").Value)), "0000")
13095:
						Else
13100:
							.AnoCheg = "0000"
13105:
						End If
13110:
					Else
13115:
						.AnoCheg = "0000"
13120:
					End If
13125:
					' Codes are translated through fGetCodRAIS. A null source, or a source with no
					' RAIS code, gives "0".
					If Not IsDBNull(dsetrat.Fields("pfiGrauInstrucao").Value) Then
13130:
						vrCodRAIS = fGetCodRAIS("GRAUINST", dsetrat.Fields("pfiGrauInstrucao").Value)
13135:
						If Trim(vrCodRAIS) = "" Then
13140:
							.GrauInstr = "0"
13145:
						Else
13150:
							.GrauInstr = vrCodRAIS
13155:
						End If
13160:
					Else
13165:
						.GrauInstr = "0"
13170:
					End If
13175:
					.CPF = If(IsDBNull(dsetrat.Fields("pfiCPFNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiCPFNumeroDigito").Value, "00000000000"))
13180:
					If Not IsDBNull(dsetrat.Fields("pfiCTPSNumero").Value) Then
13185:
						' The CTPS number passes through Val, which keeps only the leading numeric
						' part without leading zeros. It is then cut to its first 8 characters or
						' left-padded with zeros, so "1234" becomes "00001234". The series follows
						' the same rule with 5 characters.
						sNumCart = CStr(Val(dsetrat.Fields("pfiCTPSNumero").Value))
13190:
						iRet = Len6(sNumCart)
13195:
						If iRet > 8 Then
13200:
							.NumCart = Strings.Left(sNumCart, 8)
13205:
						Else
13210:
							.NumCart = Strings.Right("00000000" & sNumCart, 8)
13215:
						End If
13220:
					Else
13225:
						.NumCart = "00000000"
13230:
					End If
13235:
					If Not IsDBNull(dsetrat.Fields("pfiCTPSSerie").Value) Then
13240:
						sNumCart = CStr(Val(dsetrat.Fields("pfiCTPSSerie").Value))
13245:
						iRet = Len6(sNumCart)
13250:
						If iRet > 5 Then
13255:
							.SerieCart = Strings.Left(sNumCart, 5)
13260:
						Else
13265:
							.SerieCart = Strings.Right("00000" & sNumCart, 5)
13270:
						End If
13275:
					Else
13280:
						.SerieCart = "00000"
13285:
					End If
13290:
					' Admission: a vínculo with an all-zero inscription, or the first vínculo,
					' takes fGetDtEntr. Later vínculos start in the first month whose vtVinc code
					' matches, with admission type "04" and the current company and branch as the
					' previous ones.
					If vtVincDifInscr(iVinc) = String6(14, "0") Then
13295:
						iRetFunc = fGetDtEntr()
13300:
					Else
13305:
						If iVinc = 1 Then
13310:
							iRetFunc = fGetDtEntr()
13315:
						Else
13320:
							iMesVinc = 0
13325:
							' The search stops at the first match, so iMesVinc is the earliest
							' month of this vínculo. Zero means no month matched, and the code
							' falls back to fGetDtEntr.
							For iInd = 1 To 12
13330:
								If vtVinc(iInd) = vtVincDifCod(iVinc) Then
13335:
									iMesVinc = iInd
13340:
									Exit For
13345:
								End If
13350:
							Next iInd
13355:
							If iMesVinc Then
13360:
								' Builds the last day of that month, e.g. "31/03" plus the year
								' for month 3. This date is used for the lotação history lookup.
								vDtRef = Format6(CStr(oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text))) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13365:
								bRet = oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vDtRef, sLotacao, sLotacao2, vDtLotacao)
13370:
								If bRet And vDtLotacao <> "" Then
13375:
									vDtRef = Format6("01/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13380:
									' A lotação dated on or after the first of the month becomes
									' the admission date, so day 15 of month 3 gives "1503" plus
									' the year. An earlier lotação, or none, gives the first of
									' the month.
									If Format6(vDtLotacao, "yyyy/mm/dd") >= Format6(vDtRef, "yyyy/mm/dd") Then
13385:
										.dtAdm = Format6(Day(CDate(vDtLotacao)), "00") & Format6(Month(CDate(vDtLotacao)), "00") & Format6(Year(CDate(vDtLotacao)), "0000")
13390:
										.TpAdm = "04"
13395:
										.CodEmpresaAnt = sCodEmp
13400:
										.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
13405:
									Else
13410:
										.dtAdm = "01" & Format6(Month(CDate(vDtRef)), "00") & Format6(Year(CDate(vDtRef)), "0000")
13415:
										.TpAdm = "04"
13420:
										.CodEmpresaAnt = sCodEmp
13425:
										.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
13430:
									End If
13435:
								Else
13440:
									.dtAdm = "01" & Format6(Month(CDate(vDtRef)), "00") & Format6(Year(CDate(vDtRef)), "0000")
13445:
									.TpAdm = "04"
13450:
									.CodEmpresaAnt = sCodEmp
13455:
									.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
13460:
								End If
13465:
							Else
13470:
								iRetFunc = fGetDtEntr()
13475:
							End If
13480:
						End If
13485:
					End If
13490:
					' On the paths that assign dates directly, iRetFunc still holds a value that
					' has already passed this check.
					If iRetFunc = -1 Then GoTo SAIDA
13495:
					If Not IsDBNull(dsetrat.Fields("pffRAISTpSalario").Value) Then
13500:
						vrCodRAIS = fGetCodRAIS("TPSLRAIS", dsetrat.Fields("pffRAISTpSalario").Value)
13505:
						If Trim(vrCodRAIS) = "" Then
13510:
							.TipoSal = "0"
13515:
						Else
13520:
							.TipoSal = vrCodRAIS
13525:
						End If
13530:
					Else
13535:
						.TipoSal = "0"
13540:
					End If
13545:
					' Weekly hours come from CHSemanal of the schedule group, formatted to two
					' digits, with "00" when null.
					If IsDBNull(dsetrat.Fields("CHSemanal").Value) Then
13550:
						.Horas = "00"
13555:
					Else
13560:
						.Horas = Format6(oLib.CR_fFormataValor(dsetrat.Fields("CHSemanal").Value), "00")
13565:
					End If
13570:
					If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
13575:
						vrCodRAIS = fGetCodRAIS("VINCRAIS", dsetrat.Fields("pffRAISTpVinculo").Value)
13580:
						If Trim(vrCodRAIS) = "" Then
13585:
							.VincEmpr = "00"
13590:
						Else
13595:
							.VincEmpr = Format6(vrCodRAIS, "00")
13600:
						End If
13605:
					Else
13610:
						.VincEmpr = "00"
13615:
					End If
13620:
					' A non-null FGTS option date gives "1" with that date's month and year.
					' Without one the option is "2" with zeros.
					If Not IsDBNull(dsetrat.Fields("pffFGTSDtOpcao").Value) Then
13625:
						.Opcao = "1"
13630:
						.MesOpcao = Format6(Month(CDate(dsetrat.Fields("pffFGTSDtOpcao").Value)), "00")
13635:
						.AnoOpcao = Format6(Year(CDate(dsetrat.Fields("pffFGTSDtOpcao").Value)), "0000")
13640:
					Else
13645:
						.Opcao = "2"
13650:
						.MesOpcao = "00"
13655:
						.AnoOpcao = "0000"
13660:
					End If
13665:
					' Dismissal mirrors admission: an all-zero inscription, or the last vínculo,
					' takes fGetDtDeslg. Earlier vínculos end in the last month whose code
					' matches, with cause "31".
					If vtVincDifInscr(iVinc) = String6(14, "0") Then
13670:
						iRetFunc = fGetDtDeslg()
13675:
					Else
13680:
						If iVinc = iNroVincDif Then
13685:
							iRetFunc = fGetDtDeslg()
13690:
						Else
13695:
							iMesVinc = 0
13700:
							' There is no Exit For here, so iMesVinc ends as the last matching
							' month, unlike the admission search.
							For iInd = 1 To 12
13705:
								If vtVinc(iInd) = vtVincDifCod(iVinc) Then
13710:
									iMesVinc = iInd
13715:
								End If
13720:
							Next iInd
13725:
							If iMesVinc Then
13730:
								vDtRef = Format6(CStr(oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text))) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13735:
								' The lotação is looked up on the first day after that month, so
								' month 6 looks at day 1 of month 7.
								vDtRef = DateAdd6("d", 1, vDtRef)
13740:
								bRet = oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vDtRef, sLotacao, sLotacao2, vDtLotacao)
13745:
								If bRet And vDtLotacao <> "" Then
13750:
									vDtRef = Format6("01/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13755:
									' If that lotação started after the first of the last month,
									' the vínculo ends the day before it, so a lotação from day 16
									' of month 6 gives "1506". Otherwise the last day of the month
									' is used, "3006". Only day and month are written.
									If Format6(vDtLotacao, "yyyy/mm/dd") > Format6(vDtRef, "yyyy/mm/dd") Then
13760:
										vDtLotacao = DateAdd6("d", -1, vDtLotacao)
13765:
										.DtDeslig = Format6(Day(CDate(vDtLotacao)), "00") & Format6(Month(CDate(vDtLotacao)), "00")
13770:
										.CausaDeslig = "31"
13775:
									Else
13780:
										.DtDeslig = Format6(oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text)), "00") & Format6(Month(CDate(vDtRef)), "00")
13785:
										.CausaDeslig = "31"
13790:
									End If
13795:
								Else
13800:
									.DtDeslig = Format6(oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text)), "00") & Format6(iMesVinc, "00")
13805:
									.CausaDeslig = "31"
13810:
								End If
13815:
							Else
13820:
								iRetFunc = fGetDtDeslg()
13825:
							End If
13830:
						End If
13835:
					End If
13840:
					If iRetFunc = -1 Then GoTo SAIDA
13845:
					' A vínculo that is not the last takes its contract salary at the last day of
					' its last matching month; otherwise dtSaida is used. salContr, cboColab,
					' vlrDiretor and totComis are read after this call.
					If vtVincDifInscr(iVinc) = String6(14, "0") Then
13850:
						iRetFunc = fGetSalContr(dtSaida)
13855:
					Else
13860:
						If iVinc = iNroVincDif Then
13865:
							iRetFunc = fGetSalContr(dtSaida)
13870:
						Else
13875:
							iMesVinc = 0
13880:
							For iInd = 1 To 12
13885:
								If vtVinc(iInd) = vtVincDifCod(iVinc) Then
13890:
									iMesVinc = iInd
13895:
								End If
13900:
							Next iInd
13905:
							If iMesVinc Then
13910:
								vDtRef = Format6(CStr(oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text))) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13915:
								iRetFunc = fGetSalContr(vDtRef)
13920:
							Else
13925:
								iRetFunc = fGetSalContr(dtSaida)
13930:
							End If
13935:
						End If
13940:
					End If
13945:
					If iRetFunc = -1 Then GoTo SAIDA
13950:
					' For a single vínculo, absences are searched from the later of dtEntrada and
					' dtInicio up to dtSaida. For a split vínculo, the range runs from the first
					' day of its first month to the last day of its last month, or over the whole
					' year when no month matches.
					If vtVincDifInscr(iVinc) = String6(14, "0") Then
13955:
						If Format6(dtEntrada, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
13960:
							bAfast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, dtSaida)
13965:
						Else
13970:
							bAfast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtEntrada, dtSaida)
13975:
						End If
13980:
					Else
13985:
						iMesIni = 0
13990:
						iMesFim = 0
13995:
						For iInd = 1 To 12
14000:
							If vtVinc(iInd) = vtVincDifCod(iVinc) Then
14005:
								If iMesIni = 0 Then
14010:
									iMesIni = iInd
14015:
								End If
14020:
								iMesFim = iInd
14025:
							End If
14030:
						Next iInd
14035:
						If iMesIni <> 0 And iMesFim <> 0 Then
14040:
							vDtIni = Format6("01/" & Format6(iMesIni, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
14045:
							vDtRef = Format6(CStr(oLib.CR_fUltimoDiaMes(iMesFim, CShort(txeAnoRef.Text))) & "/" & Format6(iMesFim, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
14050:
							bAfast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, vDtIni, vDtRef)
14055:
						Else
14060:
							bAfast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, DtFinal)
14065:
						End If
14070:
					End If
14075:
					' All three absence slots start as zeros, so a worker with fewer absences, or
					' none, still gets every field filled.
					.MotAf1 = "00"
14080:
					.DtIniAf1 = "0000"
14085:
					.DtFimAf1 = "0000"
14090:
					.MotAf2 = "00"
14095:
					.DtIniAf2 = "0000"
14100:
					.DtFimAf2 = "0000"
14105:
					.MotAf3 = "00"
14110:
					.DtIniAf3 = "0000"
14115:
					.DtFimAf3 = "0000"
14120:
					.QtdeDiasAf = 0
14125:
					If bAfast Then
14130:
						' With three absences or fewer they are copied in order. With more, the
						' three longest are chosen below.
						If UBound6(vt_RaisAfast) < 4 Then
14135:
							For iInd = 1 To UBound6(vt_RaisAfast)
14140:
								If iInd = 1 Then
14145:
									.MotAf1 = vt_RaisAfast(iInd).MotvoAfa
14150:
									.DtIniAf1 = Format6(Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
14155:
									.DtFimAf1 = Format6(Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
14160:
								ElseIf iInd = 2 Then
14165:
									.MotAf2 = vt_RaisAfast(iInd).MotvoAfa
14170:
									.DtIniAf2 = Format6(Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
14175:
									.DtFimAf2 = Format6(Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
14180:
								ElseIf iInd = 3 Then
14185:
									.MotAf3 = vt_RaisAfast(iInd).MotvoAfa
14190:
									.DtIniAf3 = Format6(Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
14195:
									.DtFimAf3 = Format6(Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
14200:
								End If
14205:
							Next iInd
14210:
						Else
14215:
							' Each of three passes marks the longest absence still unmarked with
							' SituaAfa "1". A tie keeps the earlier absence, since only a strictly
							' greater count replaces it. With durations 10, 40, 5 and 25, the
							' marked entries are the second, the fourth and then the first.
							For iInd = 1 To 3
14220:
								iMaxDias = 0
14225:
								iIndMax = 0
14230:
								For iInd2 = 1 To UBound6(vt_RaisAfast)
14235:
									If vt_RaisAfast(iInd2).SituaAfa = "" Then
14240:
										If vt_RaisAfast(iInd2).QtDiaAfa > iMaxDias Then
14245:
											iMaxDias = vt_RaisAfast(iInd2).QtDiaAfa
14250:
											iIndMax = iInd2
14255:
										End If
14260:
									End If
14265:
								Next iInd2
14270:
								vt_RaisAfast(iIndMax).SituaAfa = "1"
14275:
							Next iInd
14280:
							' The marked absences are then written in their original order, so the
							' example fills the slots with 10, 40 and 25 days.
							iInd = 0
14285:
							For iInd2 = 1 To UBound6(vt_RaisAfast)
14290:
								If vt_RaisAfast(iInd2).SituaAfa = "1" Then
14295:
									iInd = iInd + 1
14300:
									If iInd = 1 Then
14305:
										.MotAf1 = vt_RaisAfast(iInd2).MotvoAfa
14310:
										.DtIniAf1 = Format6(Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
14315:
										.DtFimAf1 = Format6(Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
14320:
									ElseIf iInd = 2 Then
14325:
										.MotAf2 = vt_RaisAfast(iInd2).MotvoAfa
14330:
										.DtIniAf2 = Format6(Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
14335:
										.DtFimAf2 = Format6(Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
14340:
									ElseIf iInd = 3 Then
14345:
										.MotAf3 = vt_RaisAfast(iInd2).MotvoAfa
14350:
										.DtIniAf3 = Format6(Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
14355:
										.DtFimAf3 = Format6(Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & Format6(Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
14360:
									End If
14365:
								End If
14370:
							Next iInd2
14375:
						End If
14380:
						' The day total comes from iTotDiasAfast, not from the three slots.
						.QtdeDiasAf = iTotDiasAfast
14385:
					End If
14390:
					.CBO = If(IsDBNull(cboColab), "000000", Strings.Right(Format6(cboColab, "000000"), 6))
14395:
					dblSalContr = 0
14400:
					' The contract salary starts from salContr. Vínculo type "80" adds vlrDiretor,
					' and commission flag 1 or 2 adds totComis. The sum is both stored and
					' compared with Lim5SM for the PAT counters.
					dblSalContr = salContr
14405:
					If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
14410:
						If dsetrat.Fields("pffRAISTpVinculo").Value = "80" Then
14415:
							dblSalContr = dblSalContr + vlrDiretor
14420:
						End If
14425:
					End If
14430:
					If dsetrat.Fields("pffRAISComissao").Value = 1 Or dsetrat.Fields("pffRAISComissao").Value = 2 Then
14435:
						dblSalContr = dblSalContr + totComis
14440:
					End If
14445:
					.salContr = dblSalContr
14450:
					' Each monthly remuneration comes from column 1 of vtRaisGlo only for months
					' whose vtVinc code equals the current vínculo. Months of another vínculo are
					' zero here and appear in that vínculo's row.
					If vtVinc(1) = vtVincDifCod(iVinc) Then
14455:
						.RemJan = vtRaisGlo(1, 1)
14460:
					Else
14465:
						.RemJan = 0
14470:
					End If
14475:
					If vtVinc(2) = vtVincDifCod(iVinc) Then
14480:
						.RemFev = vtRaisGlo(2, 1)
14485:
					Else
14490:
						.RemFev = 0
14495:
					End If
14500:
					If vtVinc(3) = vtVincDifCod(iVinc) Then
14505:
						.RemMar = vtRaisGlo(3, 1)
14510:
					Else
14515:
						.RemMar = 0
14520:
					End If
14525:
					If vtVinc(4) = vtVincDifCod(iVinc) Then
14530:
						.RemAbr = vtRaisGlo(4, 1)
14535:
					Else
14540:
						.RemAbr = 0
14545:
					End If
14550:
					If vtVinc(5) = vtVincDifCod(iVinc) Then
14555:
						.RemMai = vtRaisGlo(5, 1)
14560:
					Else
14565:
						.RemMai = 0
14570:
					End If
14575:
					If vtVinc(6) = vtVincDifCod(iVinc) Then
14580:
						.RemJun = vtRaisGlo(6, 1)
14585:
					Else
14590:
						.RemJun = 0
14595:
					End If
14600:
					If vtVinc(7) = vtVincDifCod(iVinc) Then
14605:
						.RemJul = vtRaisGlo(7, 1)
14610:
					Else
14615:
						.RemJul = 0
14620:
					End If
14625:
					If vtVinc(8) = vtVincDifCod(iVinc) Then
14630:
						.RemAgo = vtRaisGlo(8, 1)
14635:
					Else
14640:
						.RemAgo = 0
14645:
					End If
14650:
					If vtVinc(9) = vtVincDifCod(iVinc) Then
14655:
						.RemSet = vtRaisGlo(9, 1)
14660:
					Else
14665:
						.RemSet = 0
14670:
					End If
14675:
					If vtVinc(10) = vtVincDifCod(iVinc) Then
14680:
						.RemOut = vtRaisGlo(10, 1)
14685:
					Else
14690:
						.RemOut = 0
14695:
					End If
14700:
					If vtVinc(11) = vtVincDifCod(iVinc) Then
14705:
						.RemNov = vtRaisGlo(11, 1)
14710:
					Else
14715:
						.RemNov = 0
14720:
					End If
14725:
					If vtVinc(12) = vtVincDifCod(iVinc) Then
14730:
						.RemDez = vtRaisGlo(12, 1)
14735:
					Else
14740:
						.RemDez = 0
14745:
					End If
14750:
					' The 13th salary advance and final values add columns 2 and 3 of vtRaisGlo
					' over this vínculo's months.
					totAdt13 = 0
14755:
					tot13Sal = 0
14760:
					For iInd = 1 To 12
14765:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
14770:
							totAdt13 = totAdt13 + vtRaisGlo(iInd, 2)
14775:
							tot13Sal = tot13Sal + vtRaisGlo(iInd, 3)
14780:
						End If
14785:
					Next iInd
14790:
					.RemAd13 = totAdt13
14795:
					.Rem13Sal = tot13Sal
14800:
					' The advance month is written only when an advance exists. It is the worker's
					' own month when set and non-zero, otherwise the form-level mesAdt13, and "00"
					' when there is no advance.
					If totAdt13 Then
14805:
						If Not IsDBNull(dsetrat.Fields("pffRAISMesAdt13Sal").Value) Then
14810:
							If dsetrat.Fields("pffRAISMesAdt13Sal").Value <> 0 Then
14815:
								.MesAd13 = Format6(Trim(dsetrat.Fields("pffRAISMesAdt13Sal").Value), "00")
14820:
							Else
14825:
								.MesAd13 = Format6(mesAdt13, "00")
14830:
							End If
14835:
						Else
14840:
							.MesAd13 = Format6(mesAdt13, "00")
14845:
						End If
14850:
					Else
14855:
						.MesAd13 = String6(2, "0")
14860:
					End If
14865:
					' Branch parameter 24 is read from the group of a vínculo that has an
					' inscription, falling back to the branch when the group returns blank. "S"
					' makes the 13th salary month "99".
					If vtVincDifInscr(iVinc) = String6(14, "0") Then
14870:
						oModObj.CR_CodEmpresa = sCodEmp
14875:
						sParFil = oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
14880:
					Else
14885:
						oModObj.CR_CodEmpresa = sCodEmp
14890:
						sParFil = oModObj.CR_fPesqPrGrp(vtVincCodGRPS(iVinc), 24)
14895:
						If Trim(sParFil) = "" Then
14900:
							sParFil = oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
14905:
						End If
14910:
					End If
14915:
					If tot13Sal Then
14920:
						If Not IsDBNull(dsetrat.Fields("pffRAISMes13Sal").Value) Then
14925:
							If dsetrat.Fields("pffRAISMes13Sal").Value <> 0 Then
14930:
								.mes13Sal = Format6(Trim(dsetrat.Fields("pffRAISMes13Sal").Value), "00")
14935:
							Else
14940:
								If UCase(sParFil) = "S" Then
14945:
									.mes13Sal = "99"
14950:
								Else
14955:
									.mes13Sal = Format6(mes13Sal, "00")
14960:
									' For CST0027, a final 13th month equal to the advance month
									' moves the advance one month back, so both at "12" give an
									' advance month of 11. The zero check keeps the result from
									' going negative.
									If CR77LibLogin.HSIS.CustomID = "CST0027" Then
14965:
										If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
14970:
											.MesAd13 = Val(.MesAd13) - 1
14975:
											If .MesAd13 < 0 Then
14980:
												.MesAd13 = 0
14985:
											End If
14990:
										End If
14995:
									End If
15000:
								End If
15005:
							End If
15010:
						Else
15015:
							If UCase(sParFil) = "S" Then
15020:
								.mes13Sal = "99"
15025:
							Else
15030:
								.mes13Sal = Format6(mes13Sal, "00")
15035:
								If CR77LibLogin.HSIS.CustomID = "CST0027" Then
15040:
									If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
15045:
										.MesAd13 = Val(.MesAd13) - 1
15050:
										If .MesAd13 < 0 Then
15055:
											.MesAd13 = 0
15060:
										End If
15065:
									End If
15070:
								End If
15075:
							End If
15080:
						End If
15085:
					Else
15090:
						.mes13Sal = String6(2, "0")
15095:
					End If
15100:
					' Race/color "0" is written as "1", and other values keep their last
					' character. A null value uses the form default or, when that is empty, a
					' space.
					If Not IsDBNull(dsetrat.Fields("pffRacaCor").Value) Then
15105:
						If Trim(dsetrat.Fields("pffRacaCor").Value) = "0" Then
15110:
							.RacaCor = "1"
15115:
						Else
15120:
							.RacaCor = Strings.Right(Trim(dsetrat.Fields("pffRacaCor").Value), 1)
15125:
						End If
15130:
					Else
15135:
						If txRacaCor.Text <> "" Then
15140:
							.RacaCor = Strings.Right(Trim(txRacaCor.Text), 1)
15145:
						Else
15150:
							.RacaCor = Space(1)
15155:
						End If
15160:
					End If
15165:
					If Not IsDBNull(dsetrat.Fields("pfiDeficFisico").Value) Then
15170:
						' Deficiency codes 2 and 5 map to 6, and codes 0, 3 and 4 map to 0. Any
						' other code takes the TPDEFIC translation of pfiTipoDeficiencia, with a
						' space when there is none. A null deficiency field gives "0".
						Select Case dsetrat.Fields("pfiDeficFisico").Value
							Case 2, 5
15175:
								.DeficFisico = 6
							Case 0, 3, 4
15180:
								.DeficFisico = 0
							Case Else
15185:
								If Not IsDBNull(dsetrat.Fields("pfiTipoDeficiencia").Value) Then
15190:
									vrTipoDefic = fGetCodRAIS("TPDEFIC", dsetrat.Fields("pfiTipoDeficiencia").Value)
15195:
									If Trim(vrTipoDefic) = "" Then
15200:
										.DeficFisico = Space(1)
15205:
									Else
15210:
										.DeficFisico = vrTipoDefic
15215:
									End If
15220:
								Else
15225:
									.DeficFisico = Space(1)
15230:
								End If
15235:
						End Select
15240:
					Else
15245:
						.DeficFisico = "0"
15250:
					End If
15255:
					' Global parameter 9 holds the number of a user field. When it is numeric, the
					' worker's value of that field decides: "S" gives "1", and anything else or no
					' value gives "2". The later global parameters follow the same lookup pattern.
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(9) ' Alvará
15260:
					If Not IsNumeric6(Trim(sParGlobal)) Then
						' Se não estiver setado, considera o cliente sem alvará
						' Chamado 1485
15265:
						.IndAlvara = "2"
15270:
					Else ' Obtem o valor do parametro global.
15275:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15280:
							If UCase(oEstCUs.VcuString) = "S" Then
15285:
								.IndAlvara = "1"
15290:
							Else
15295:
								.IndAlvara = "2"
15300:
							End If
15305:
						Else
15310:
							.IndAlvara = "2"
15315:
						End If
15320:
					End If
15325:
					' Sex code 0 is written as "2" and any other code as "1".
					If dsetrat.Fields("pfiSexo").Value = 0 Then
15330:
						.Sexo = "2"
15335:
					Else
15340:
						.Sexo = "1"
15345:
					End If
15350:
					' Indemnified notice sums column 6 of vtRaisGlo over this vínculo's months.
					AvisoPrevio = 0
15355:
					For iInd = 1 To 12
15360:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
15365:
							AvisoPrevio = AvisoPrevio + vtRaisGlo(iInd, 6)
15370:
						End If
15375:
					Next iInd
15380:
					.AvPrevioInd = AvisoPrevio
15385:
					dblValor = 0
15390:
					For iInd = 1 To 12
15395:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
15400:
							dblValor = dblValor + vtRaisGlo(iInd, 7)
15405:
						End If
15410:
					Next iInd
15415:
					' Each rescission amount sums its vtRaisGlo column, 7 to 11, over the
					' vínculo's months. The user field named by the matching global parameter,
					' when found, replaces that sum rather than adding to it.
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(20) ' Val. Férias Indenizado
15420:
					If IsNumeric6(Trim(sParGlobal)) Then
15425:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15430:
							dblValor = oEstCUs.VcuValorDbl
15435:
						End If
15440:
					End If
15445:
					.ResFerias = dblValor
15450:
					dblValor = 0
15455:
					For iInd = 1 To 12
15460:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
15465:
							dblValor = dblValor + vtRaisGlo(iInd, 8)
15470:
						End If
15475:
					Next iInd
15480:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(21) ' Val. Horas Extras
15485:
					If IsNumeric6(Trim(sParGlobal)) Then
15490:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15495:
							dblValor = oEstCUs.VcuValorDbl
15500:
						End If
15505:
					End If
15510:
					.ResHorExtras = dblValor
15515:
					dblValor = 0
15520:
					' The month counts for overtime and salary increases (parameters 22, 24 and
					' 26) have no monthly column. They start at zero and only the user field's
					' integer value fills them.
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(22) ' Val. HorasExtras Men
15525:
					If IsNumeric6(Trim(sParGlobal)) Then
15530:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15535:
							dblValor = oEstCUs.VcuValorInt
15540:
						End If
15545:
					End If
15550:
					.ResHorExtrasM = dblValor
15555:
					dblValor = 0
15560:
					For iInd = 1 To 12
15565:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
15570:
							dblValor = dblValor + vtRaisGlo(iInd, 9)
15575:
						End If
15580:
					Next iInd
15585:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(23) ' Val. Acres.Salar.
15590:
					If IsNumeric6(Trim(sParGlobal)) Then
15595:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15600:
							dblValor = oEstCUs.VcuValorDbl
15605:
						End If
15610:
					End If
15615:
					.ResAcrSalar = dblValor
15620:
					dblValor = 0
15625:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(24) ' Val. Acres.Salar Men.
15630:
					If IsNumeric6(Trim(sParGlobal)) Then
15635:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15640:
							dblValor = oEstCUs.VcuValorInt
15645:
						End If
15650:
					End If
15655:
					.ResAcrSalarM = dblValor
15660:
					dblValor = 0
15665:
					For iInd = 1 To 12
15670:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
15675:
							dblValor = dblValor + vtRaisGlo(iInd, 10)
15680:
						End If
15685:
					Next iInd
15690:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(25) ' Val. Outr.Acr.Sal
15695:
					If IsNumeric6(Trim(sParGlobal)) Then
15700:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15705:
							dblValor = oEstCUs.VcuValorDbl
15710:
						End If
15715:
					End If
15720:
					.ResOutrAcrSalar = dblValor
15725:
					dblValor = 0
15730:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(26) ' Val. Outr.Acr.Sal.Mens.
15735:
					If IsNumeric6(Trim(sParGlobal)) Then
15740:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15745:
							dblValor = oEstCUs.VcuValorInt
15750:
						End If
15755:
					End If
15760:
					.ResOutrAcrSalarM = dblValor
15765:
					dblValor = 0
15770:
					For iInd = 1 To 12
15775:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
15780:
							dblValor = dblValor + vtRaisGlo(iInd, 11)
15785:
						End If
15790:
					Next iInd
15795:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(27) ' Val. Multa FTGS
15800:
					If IsNumeric6(Trim(sParGlobal)) Then
15805:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
15810:
							dblValor = oEstCUs.VcuValorDbl
15815:
						End If
15820:
					End If
15825:
					.ResMultaFGTS = dblValor
15830:
					dblValor = 0
15835:
					dblValor2 = 0
15840:
					sSind1 = ""
15845:
					sSind2 = ""
15850:
					' Associative contributions (column 12) fill two slots. The first union seen
					' takes slot 1, and its later months add to it. Every other union adds to slot
					' 2, whose CNPJ belongs to the first such union. With unions X, X, Y and Z,
					' slot 1 sums both X months, and slot 2 sums Y and Z under Y's CNPJ.
					For iInd = 1 To 12
15855:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
15860:
							If vtRaisGlo(iInd, 12) Then
15865:
								If sSind1 = "" Then
15870:
									sSind1 = vtVincSind(iInd)
15875:
									dblValor = dblValor + vtRaisGlo(iInd, 12)
15880:
								Else
15885:
									If sSind1 = vtVincSind(iInd) Then
15890:
										dblValor = dblValor + vtRaisGlo(iInd, 12)
15895:
									Else
15900:
										If sSind2 = "" Then
15905:
											sSind2 = vtVincSind(iInd)
15910:
											dblValor2 = dblValor2 + vtRaisGlo(iInd, 12)
15915:
										Else
15920:
											dblValor2 = dblValor2 + vtRaisGlo(iInd, 12)
15925:
										End If
15930:
									End If
15935:
								End If
15940:
							End If
15945:
						End If
15950:
					Next iInd
15955:
					.ValorContrAssociativa1 = dblValor
15960:
					If sSind1 <> "" Then
15965:
						.CNPJContrAssociativa1 = oModObj.CR_fGetCNPJSind(sSind1)
15970:
					Else
15975:
						.CNPJContrAssociativa1 = String6(14, "0")
15980:
					End If
15985:
					.ValorContrAssociativa2 = dblValor2
15990:
					If sSind2 <> "" Then
15995:
						.CNPJContrAssociativa2 = oModObj.CR_fGetCNPJSind(sSind2)
16000:
					Else
16005:
						.CNPJContrAssociativa2 = String6(14, "0")
16010:
					End If
16015:
					' The syndical, assistance and confederative contributions (columns 13, 14 and
					' 15) each total every month of the vínculo. Each takes the CNPJ of the first
					' union with a non-zero value, or 14 zeros when there is none.
					dblValor = 0
16020:
					sSind1 = ""
16025:
					For iInd = 1 To 12
16030:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
16035:
							dblValor = dblValor + vtRaisGlo(iInd, 13)
16040:
							If vtRaisGlo(iInd, 13) Then
16045:
								If sSind1 = "" Then
16050:
									sSind1 = vtVincSind(iInd)
16055:
								End If
16060:
							End If
16065:
						End If
16070:
					Next iInd
16075:
					.ValorContrSindical = dblValor
16080:
					If sSind1 <> "" Then
16085:
						.CNPJContrSindical = oModObj.CR_fGetCNPJSind(sSind1)
16090:
					Else
16095:
						.CNPJContrSindical = String6(14, "0")
16100:
					End If
16105:
					dblValor = 0
16110:
					sSind1 = ""
16115:
					For iInd = 1 To 12
16120:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
16125:
							dblValor = dblValor + vtRaisGlo(iInd, 14)
16130:
							If vtRaisGlo(iInd, 14) Then
16135:
								If sSind1 = "" Then
16140:
									sSind1 = vtVincSind(iInd)
16145:
								End If
16150:
							End If
16155:
						End If
16160:
					Next iInd
16165:
					.ValorContrAssistencial = dblValor
16170:
					If sSind1 <> "" Then
16175:
						.CNPJContrAssistencial = oModObj.CR_fGetCNPJSind(sSind1)
16180:
					Else
16185:
						.CNPJContrAssistencial = String6(14, "0")
16190:
					End If
16195:
					dblValor = 0
16200:
					sSind1 = ""
16205:
					For iInd = 1 To 12
16210:
						If vtVinc(iInd) = vtVincDifCod(iVinc) Then
16215:
							dblValor = dblValor + vtRaisGlo(iInd, 15)
16220:
							If vtRaisGlo(iInd, 15) Then
16225:
								If sSind1 = "" Then
16230:
									sSind1 = vtVincSind(iInd)
16235:
								End If
16240:
							End If
16245:
						End If
16250:
					Next iInd
16255:
					.ValorContrConfederativa = dblValor
16260:
					If sSind1 <> "" Then
16265:
						.CNPJContrConfederativa = oModObj.CR_fGetCNPJSind(sSind1)
16270:
					Else
16275:
						.CNPJContrConfederativa = String6(14, "0")
16280:
					End If
16285:
					' The municipality defaults to seven zeros and is replaced by the trimmed user
					' field of parameter 28 when that field is non-empty.
					.CodMunicipioTrabalho = String6(7, "0")
16290:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(28) ' Localidades
16295:
					If IsNumeric6(Trim(sParGlobal)) Then
16300:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
16305:
							If oEstCUs.VcuString <> "" Then
16310:
								.CodMunicipioTrabalho = oEstCUs.VcuString.Trim
16315:
							End If
16320:
						End If
16325:
					End If
16330:
					' Monthly hours from column 16 are rounded up only when the fraction,
					' formatted to two decimals, exceeds 0.5. So 170.6 gives 171 and 170.5 gives
					' 170. Months of another vínculo are zero.
					If vtVinc(1) = vtVincDifCod(iVinc) Then
16335:
						If Format6(vtRaisGlo(1, 16) - Int(vtRaisGlo(1, 16)), "#,##0.00") > 0.5 Then
16340:
							.HorasTrabJan = Int(vtRaisGlo(1, 16)) + 1
16345:
						Else
16350:
							.HorasTrabJan = Int(vtRaisGlo(1, 16))
16355:
						End If
16360:
					Else
16365:
						.HorasTrabJan = 0
16370:
					End If
16375:
					If vtVinc(2) = vtVincDifCod(iVinc) Then
16380:
						If Format6(vtRaisGlo(2, 16) - Int(vtRaisGlo(2, 16)), "#,##0.00") > 0.5 Then
16385:
							.HorasTrabFev = Int(vtRaisGlo(2, 16)) + 1
16390:
						Else
16395:
							.HorasTrabFev = Int(vtRaisGlo(2, 16))
16400:
						End If
16405:
					Else
16410:
						.HorasTrabFev = 0
16415:
					End If
16420:
					If vtVinc(3) = vtVincDifCod(iVinc) Then
16425:
						If Format6(vtRaisGlo(3, 16) - Int(vtRaisGlo(3, 16)), "#,##0.00") > 0.5 Then
16430:
							.HorasTrabMar = Int(vtRaisGlo(3, 16)) + 1
16435:
						Else
16440:
							.HorasTrabMar = Int(vtRaisGlo(3, 16))
16445:
						End If
16450:
					Else
16455:
						.HorasTrabMar = 0
16460:
					End If
16465:
					If vtVinc(4) = vtVincDifCod(iVinc) Then
16470:
						If Format6(vtRaisGlo(4, 16) - Int(vtRaisGlo(4, 16)), "#,##0.00") > 0.5 Then
16475:
							.HorasTrabAbr = Int(vtRaisGlo(4, 16)) + 1
16480:
						Else
16485:
							.HorasTrabAbr = Int(vtRaisGlo(4, 16))
16490:
						End If
16495:
					Else
16500:
						.HorasTrabAbr = 0
16505:
					End If
16510:
					If vtVinc(5) = vtVincDifCod(iVinc) Then
16515:
						If Format6(vtRaisGlo(5, 16) - Int(vtRaisGlo(5, 16)), "#,##0.00") > 0.5 Then
16520:
							.HorasTrabMai = Int(vtRaisGlo(5, 16)) + 1
16525:
						Else
16530:
							.HorasTrabMai = Int(vtRaisGlo(5, 16))
16535:
						End If
16540:
					Else
16545:
						.HorasTrabMai = 0
16550:
					End If
16555:
					If vtVinc(6) = vtVincDifCod(iVinc) Then
16560:
						If Format6(vtRaisGlo(6, 16) - Int(vtRaisGlo(6, 16)), "#,##0.00") > 0.5 Then
16565:
							.HorasTrabJun = Int(vtRaisGlo(6, 16)) + 1
16570:
						Else
16575:
							.HorasTrabJun = Int(vtRaisGlo(6, 16))
16580:
						End If
16585:
					Else
16590:
						.HorasTrabJun = 0
16595:
					End If
16600:
					If vtVinc(7) = vtVincDifCod(iVinc) Then
16605:
						If Format6(vtRaisGlo(7, 16) - Int(vtRaisGlo(7, 16)), "#,##0.00") > 0.5 Then
16610:
							.HorasTrabJul = Int(vtRaisGlo(7, 16)) + 1
16615:
						Else
16620:
							.HorasTrabJul = Int(vtRaisGlo(7, 16))
16625:
						End If
16630:
					Else
16635:
						.HorasTrabJul = 0
16640:
					End If
16645:
					If vtVinc(8) = vtVincDifCod(iVinc) Then
16650:
						If Format6(vtRaisGlo(8, 16) - Int(vtRaisGlo(8, 16)), "#,##0.00") > 0.5 Then
16655:
							.HorasTrabAgo = Int(vtRaisGlo(8, 16)) + 1
16660:
						Else
16665:
							.HorasTrabAgo = Int(vtRaisGlo(8, 16))
16670:
						End If
16675:
					Else
16680:
						.HorasTrabAgo = 0
16685:
					End If
16690:
					If vtVinc(9) = vtVincDifCod(iVinc) Then
16695:
						If Format6(vtRaisGlo(9, 16) - Int(vtRaisGlo(9, 16)), "#,##0.00") > 0.5 Then
16700:
							.HorasTrabSet = Int(vtRaisGlo(9, 16)) + 1
16705:
						Else
16710:
							.HorasTrabSet = Int(vtRaisGlo(9, 16))
16715:
						End If
16720:
					Else
16725:
						.HorasTrabSet = 0
16730:
					End If
16735:
					If vtVinc(10) = vtVincDifCod(iVinc) Then
16740:
						If Format6(vtRaisGlo(10, 16) - Int(vtRaisGlo(10, 16)), "#,##0.00") > 0.5 Then
16745:
							.HorasTrabOut = Int(vtRaisGlo(10, 16)) + 1
16750:
						Else
16755:
							.HorasTrabOut = Int(vtRaisGlo(10, 16))
16760:
						End If
16765:
					Else
16770:
						.HorasTrabOut = 0
16775:
					End If
16780:
					If vtVinc(11) = vtVincDifCod(iVinc) Then
16785:
						If Format6(vtRaisGlo(11, 16) - Int(vtRaisGlo(11, 16)), "#,##0.00") > 0.5 Then
16790:
							.HorasTrabNov = Int(vtRaisGlo(11, 16)) + 1
16795:
						Else
16800:
							.HorasTrabNov = Int(vtRaisGlo(11, 16))
16805:
						End If
16810:
					Else
16815:
						.HorasTrabNov = 0
16820:
					End If
16825:
					If vtVinc(12) = vtVincDifCod(iVinc) Then
16830:
						If Format6(vtRaisGlo(12, 16) - Int(vtRaisGlo(12, 16)), "#,##0.00") > 0.5 Then
16835:
							.HorasTrabDez = Int(vtRaisGlo(12, 16)) + 1
16840:
						Else
16845:
							.HorasTrabDez = Int(vtRaisGlo(12, 16))
16850:
						End If
16855:
					Else
16860:
						.HorasTrabDez = 0
16865:
					End If
16870:
					' The form option sets the union-member indicator for everyone. Parameter 47's
					' user field, when present, overrides it per worker.
					If opSindical(0).Value Then
16875:
						.IndSindicalizado = "1"
16880:
					Else
16885:
						.IndSindicalizado = "2"
16890:
					End If
16895:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(47) ' Indicador sindicali
16900:
					If IsNumeric6(Trim(sParGlobal)) Then
16905:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
16910:
							If UCase(oEstCUs.VcuString) = "S" Then
16915:
								.IndSindicalizado = "1"
16920:
							Else
16925:
								.IndSindicalizado = "2"
16930:
							End If
16935:
						End If
16940:
					End If
16945:
					' Apprentice indicator, "2" unless parameter 80's user field is "S".
					.VincAprGrav = "2"
16950:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(80) ' Vinc. aprend. grav.
16955:
					If IsNumeric6(Trim(sParGlobal)) Then
16960:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
16965:
							If UCase(oEstCUs.VcuString) = "S" Then
16970:
								.VincAprGrav = "1"
16975:
							Else
16980:
								.VincAprGrav = "2"
16985:
							End If
16990:
						End If
16995:
					End If
17000:
					.IdTrabParcial = "2"
17005:
					' With opIndTrabParcial(0), part-time comes from the worker's schedule, and
					' any non-zero jornada type gives "1". Otherwise only parameter 81's user
					' field can set it.
					If opIndTrabParcial(0).Value Then
17010:
						sCodHorario = oModObj.CR_f76GetCodHorario(dsetrat.Fields("ratCodPessoa").Value)
17015:
						iTipoJornada = oModObj.CR_f77GetTipoJornada(P_EmpHorar, sCodHorario)
17020:
						If iTipoJornada Then
17025:
							.IdTrabParcial = "1"
17030:
						End If
17035:
					Else
17040:
						sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(81) ' Ind. trab. parcial
17045:
						If IsNumeric6(Trim(sParGlobal)) Then
17050:
							If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
17055:
								If UCase(oEstCUs.VcuString) = "S" Then
17060:
									.IdTrabParcial = "1"
17065:
								Else
17070:
									.IdTrabParcial = "2"
17075:
								End If
17080:
							End If
17085:
						End If
17090:
					End If
17095:
					.IdTeletrabalho = "2"
17100:
					' With opIndTeletrabalho(0), telework comes from the regime type, and only
					' type 4 gives "1". Otherwise parameter 82's user field decides.
					If opIndTeletrabalho(0).Value Then
17105:
						iTpRegJor = oModObj.CR_f77GetTpRegJor(dsetrat.Fields("ratCodPessoa").Value)
17110:
						If iTpRegJor = 4 Then
17115:
							.IdTeletrabalho = "1"
17120:
						End If
17125:
					Else
17130:
						sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(82) ' Ind. Teletrabalho
17135:
						If IsNumeric6(Trim(sParGlobal)) Then
17140:
							If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
17145:
								If UCase(oEstCUs.VcuString) = "S" Then
17150:
									.IdTeletrabalho = "1"
17155:
								Else
17160:
									.IdTeletrabalho = "2"
17165:
								End If
17170:
							End If
17175:
						End If
17180:
					End If
17185:
					' Intermittent-work indicator, "2" unless parameter 83's user field is "S".
					.IdTrabInterm = "2"
17190:
					sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(83) ' Ind. Trab. Interm.
17195:
					If IsNumeric6(Trim(sParGlobal)) Then
17200:
						If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
17205:
							If UCase(oEstCUs.VcuString) = "S" Then
17210:
								.IdTrabInterm = "1"
17215:
							Else
17220:
								.IdTrabInterm = "2"
17225:
							End If
17230:
						End If
17235:
					End If
17240:
					.MATRIC = dsetrat.Fields("pesMatrExterna").Value
17245:
					.CodVinc = vtVincDifCod(iVinc)
17250:
					' The main inscription is the branch CNPJ when empTipoEmpresa is "1", and its
					' CEI otherwise, both formatted to 14 digits.
					If dsetrat.Fields("empTipoEmpresa").Value = "1" Then
17255:
						.InscrPrinc = Format6(dsetrat.Fields("filCGCCompleto").Value, "00000000000000")
17260:
					Else
17265:
						.InscrPrinc = Format6(dsetrat.Fields("filCEINumero").Value, "00000000000000")
17270:
					End If
17275:
					.InscrVinc = vtVincDifInscr(iVinc)
17280:
					.CodGRPS = vtVincCodGRPS(iVinc)
17285:
					' PAT counters: with opPartPAT(0) every vínculo is counted. With the other
					' option, only workers whose parameter 8 user field is "S" are counted.
					' Entries are keyed by branch and vínculo inscription.
					If opPartPAT(0).Value Then
17290:
						bRet = False
17295:
						For iInd = 0 To UBound6(vtVincRais)
17300:
							If vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(iInd).InscrVinc = vtVincDifInscr(iVinc) Then
17305:
								bRet = True
17310:
								Exit For
17315:
							End If
17320:
						Next iInd
17325:
						' When no entry matches, the For loop leaves iInd one past the last index.
						' ReDim Preserve then grows the array by one, and iInd points at the new
						' entry used below.
						If Not bRet Then
17330:
							ReDim Preserve vtVincRais(iInd)
17335:
							vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
17340:
							vtVincRais(iInd).InscrVinc = vtVincDifInscr(iVinc)
17345:
						End If
17350:
						' A contract salary above Lim5SM increments VincAc5SM and sets
						' IdVincAc5SM. Otherwise Vinc5SM and IdVinc5SM are used, so a salary equal
						' to the limit counts as not above it.
						If dblSalContr > Lim5SM Then
17355:
							vtVincRais(iInd).VincAc5SM += 1
17360:
							.IdVincAc5SM = 1
17365:
							.IdVinc5SM = 0
17370:
						Else
17375:
							vtVincRais(iInd).Vinc5SM += 1
17380:
							.IdVincAc5SM = 0
17385:
							.IdVinc5SM = 1
17390:
						End If
17395:
					Else
17400:
						sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(8) ' Únicos
17405:
						If IsNumeric6(Trim(sParGlobal)) Then
17410:
							If oEstCUs.BuscaValorCmpUsr(CInt(dsetrat.Fields("ratCodPessoa").Value), CShort(Val(Trim(sParGlobal)))) Then
17415:
								If UCase(oEstCUs.VcuString) = "S" Then
17420:
									bRet = False
17425:
									For iInd = 0 To UBound6(vtVincRais)
17430:
										If vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(iInd).InscrVinc = vtVincDifInscr(iVinc) Then
17435:
											bRet = True
17440:
											Exit For
17445:
										End If
17450:
									Next iInd
17455:
									If Not bRet Then
17460:
										ReDim Preserve vtVincRais(iInd)
17465:
										vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
17470:
										vtVincRais(iInd).InscrVinc = vtVincDifInscr(iVinc)
17475:
									End If
17480:
									If dblSalContr > Lim5SM Then
17485:
										vtVincRais(iInd).VincAc5SM += 1
17490:
										.IdVincAc5SM = 1
17495:
										.IdVinc5SM = 0
17500:
									Else
17505:
										vtVincRais(iInd).Vinc5SM += 1
17510:
										.IdVincAc5SM = 0
17515:
										.IdVinc5SM = 1
17520:
									End If
17525:
								End If
17530:
							End If
17535:
						End If
17540:
					End If
17545:
					' BuscaChave is called on the filled key before Salva(1), and a true Retorno
					' after saving ends the run.
					iRet = .BuscaChave()
17550:
					.Salva(1)
17555:
					If .Retorno Then
17560:
						GoTo SAIDA
17565:
					End If
17570:
				End With
17575:
				DoEvents6()
17580:
			Loop
17585:
' Reached once every vínculo of the worker is written. It advances progress and moves to the next
' RAIS_TRAB row.
PROX_TRAB:
17590:
			lContReg = lContReg + 1
17595:
			iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/4", CShort(lContReg * sngFator))
17600:
			dsetrat.MoveNext()
17605:
		Loop
17610:
		' Negative declarations: each branch of the company that got no worker in phase 3 and has
		' "S" in parameter column 9 receives an oRais row with Negativa 1, person 0 and vínculo
		' code 1.
		If chkProcUnif.Value = 0 Then
17615:
			For iInd = 1 To NroFil
17620:
				If vtFilEx(vtFil(iInd)) = 0 Then
17625:
					For iInd2 = 1 To NroFil
17630:
						If vtFil(iInd2) = iInd Then
17635:
							Exit For
17640:
						End If
17645:
					Next iInd2
17650:
					If vtPrFil(iInd, 9) = "S" Then
17655:
						With oRais
17660:
							.CodEmpresa = sCodEmp
17665:
							.NroFilial = vtFil(iInd)
17670:
							.CodPessoa = 0
17675:
							.Negativa = 1
17680:
							.CodEmpresaAnt = sCodEmp
17685:
							.NroFilialAnt = vtFil(iInd)
17690:
							.CodVinc = 1
17695:
							.InscrPrinc = vtFil(iInd)
17700:
							.InscrVinc = String6(14, "0")
17705:
							.CodGRPS = 0
17710:
							.IdVinc5SM = 0
17715:
							.IdVincAc5SM = 0
17720:
							iRet = .BuscaChave()
17725:
							.Salva(1)
17730:
							If .Retorno Then
17735:
								GoTo SAIDA
17740:
							End If
17745:
						End With
17750:
					End If
17755:
				End If
17760:
				DoEvents6()
17765:
			Next iInd
17770:
		Else
17775:
			' Unified mode walks tbEmp and tests unified branch numbers. Marking vtFilEx after
			' saving gives each unified branch a single negative row, even when several source
			' branches map to it.
			For iInd = 1 To UBound6(tbEmp)
17780:
				If vtFilEx(tbFilUni(iInd)) = 0 Then
17785:
					For iInd2 = 1 To UBound6(tbEmp)
17790:
						If vtFil(iInd2) = iInd Then
17795:
							Exit For
17800:
						End If
17805:
					Next iInd2
17810:
					If vtPrFil(iInd, 9) = "S" Then
17815:
						With oRais
17820:
							.CodEmpresa = sCodEmp
17825:
							.NroFilial = tbFilUni(iInd)
17830:
							.CodPessoa = 0
17835:
							.Negativa = 1
17840:
							.CodEmpresaAnt = sCodEmp
17845:
							.NroFilialAnt = tbFilUni(iInd)
17850:
							.CodVinc = 1
17855:
							.InscrPrinc = vtFil(iInd)
17860:
							.InscrVinc = String6(14, "0")
17865:
							.CodGRPS = 0
17870:
							.IdVinc5SM = 0
17875:
							.IdVincAc5SM = 0
17880:
							iRet = .BuscaChave()
17885:
							.Salva(1)
17890:
							If .Retorno Then
17895:
								GoTo SAIDA
17900:
							End If
17905:
						End With
17910:
						vtFilEx(tbFilUni(iInd)) = 1
17915:
					End If
17920:
				End If
17925:
				DoEvents6()
17930:
			Next iInd
17935:
		End If
17940:
		' Outside global mode, the totals, sequence and per-file counters restart for each
		' company. In global mode they keep running across companies in the same file.
		If chkGlobal.Value = 0 Then
17945:
			vr_Tp1_Tot = 0
17950:
			vr_Tp2_Tot = 0
17955:
			vrNrSeq = 0
17960:
			vrRegDisq = 0
17965:
			iCancelado = 0
17970:
		End If
17975:
		' Phase 4 reads every RAIS row of the company with its company and branch data, ordered by
		' company, branch, vínculo inscription and PIS, so a change of header can be detected by
		' comparing each row with the previous one.
		sFrom = " FROM EMPRESA, FILIAL, RAIS"
17980:
		sFrom = sFrom & " WHERE empCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "' AND"
17985:
		sFrom = sFrom & " empCodEmpresa = filCodEmpresa"
17990:
		sFrom = sFrom & " AND filCodEmpresa = raiCodEmpresa"
17995:
		sFrom = sFrom & " AND filNroFilial = raiNroFilial"
18000:
		lQtdReg = 0
18005:
		sSql = "SELECT Count(raiCodPessoa) AS C" & sFrom
18010:
		dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
18015:
		lQtdReg = dsetrai.Fields("c").Value
18020:
		' A company without any RAIS row shows a message and writes nothing. In global mode the
		' loop goes on with the next company.
		If lQtdReg = 0 Then
18025:
			iRet = CR77Lib.oErr.CR_Msg(289, 64, "Crítica")
18030:
			GoTo FIM_EMP
18035:
		End If
18040:
		If lQtdReg > 0 Then
18045:
			sngFator = CSng(100 / lQtdReg)
18050:
			lContReg = 0
18055:
		End If
18060:
		sSql = "SELECT * " & sFrom
18065:
		sSql = sSql & " ORDER BY raiCodEmpresa, raiNroFilial, "
18070:
		sSql = sSql & " raiInscrVinc, raiPisPasep ASC"
18075:
		dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
18080:
		iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "", 0)
18085:
		' iPrimReg flags that this company has not written a row yet. filial_ant and sVincAnt hold
		' the branch and inscription of the last record 1 written, so a change triggers a new one.
		' iNroPrefixo is reset to -1 here and on each branch change.
		iPrimReg = 0
18090:
		iNroPrefixo = -1
18095:
		sVincAnt = ""
18100:
		filial_ant = 0
18105:
18110:
18115:
		Do While Not dsetrai.EOF
18120:
			If iPrimReg = 0 Then
18125:
				iPrimReg = 1
18130:
				If chkGlobal.Value = 1 Then
18135:
					' In global mode record 0 is written once for the whole file, guarded by
					' IdReg0. In single-company mode each company's first row writes it.
					If IdReg0 = 0 Then
18140:
						iRetFunc = fGeraReg0()
18145:
						If iRetFunc = -1 Then GoTo SAIDA
18150:
						IdReg0 = 1
18155:
					End If
18160:
				Else
18165:
					iRetFunc = fGeraReg0()
18170:
					If iRetFunc = -1 Then GoTo SAIDA
18175:
				End If
18180:
				' Each company's first row writes record 1 and stores the branch, the previous
				' company and branch, and the inscription that later rows are compared with.
				iRetFunc = fGeraReg1()
18185:
				If iRetFunc = -1 Then GoTo SAIDA
18190:
				filial_ant = dsetrai.Fields("raiNroFilial").Value
18195:
				sCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
18200:
				sNroFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
18205:
				sVincAnt = dsetrai.Fields("raiInscrVinc").Value
18210:
			Else
18215:
				' A new branch writes record 1 and resets iNroPrefixo. Within the same branch, a
				' new vínculo inscription also writes record 1 but keeps iNroPrefixo.
				If dsetrai.Fields("raiNroFilial").Value <> filial_ant Then
18220:
					iNroPrefixo = -1
18225:
					iRetFunc = fGeraReg1()
18230:
					If iRetFunc = -1 Then GoTo SAIDA
18235:
					filial_ant = dsetrai.Fields("raiNroFilial").Value
18240:
					sCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
18245:
					sNroFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
18250:
					sVincAnt = dsetrai.Fields("raiInscrVinc").Value
18255:
				Else
18260:
					If dsetrai.Fields("raiInscrVinc").Value <> sVincAnt Then
18265:
						iRetFunc = fGeraReg1()
18270:
						If iRetFunc = -1 Then GoTo SAIDA
18275:
						sCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
18280:
						sNroFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
18285:
						sVincAnt = dsetrai.Fields("raiInscrVinc").Value
18290:
					End If
18295:
				End If
18300:
			End If
18305:
			' Output is split when the last record type is 2, the destination is not option 0, and
			' the current file holds more than 4500 records. The file gets its record 9,
			' TROCA_DISQ opens the next file and, back at NOVO_DISQ, records 0 and 1 are repeated.
			If UltTipo = 2 Then
18310:
				If Not opMgDest(0).Value Then
18315:
					If vrRegDisq > 4500 Then
18320:
						iRetFunc = fGeraReg9()
18325:
						If iRetFunc = -1 Then GoTo SAIDA
18330:
						' Pushing 1 tells RETORNA to jump back to NOVO_DISQ once the next file is
						' ready.
						stkRetorno.Push(1)
						GoTo TROCA_DISQ
NOVO_DISQ:
18335:
						' A cancelled disk swap leaves through SAIDA. The previous file was
						' already closed in TROCA_DISQ, and no new one was opened.
						If iCancelado = -1 Then
18340:
							GoTo SAIDA
18345:
						End If
18350:
						iRetFunc = fGeraReg0()
18355:
						If iRetFunc = -1 Then GoTo SAIDA
18360:
						iRetFunc = fGeraReg1()
18365:
						If iRetFunc = -1 Then GoTo SAIDA
18370:
					End If
18375:
				End If
18380:
			End If
18385:
			' Negative rows have no worker, so only rows with raiNegativa 0 produce a record 2.
			' Negative rows still take part in the record 1 decisions above.
			If dsetrai.Fields("raiNegativa").Value = 0 Then
18390:
				iRetFunc = fGeraReg2()
18395:
				If iRetFunc = -1 Then GoTo SAIDA
18400:
			End If
18405:
			lContReg = lContReg + 1
18410:
			iRet = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "Fase 4/4", CShort(lContReg * sngFator))
18415:
			dsetrai.MoveNext()
18420:
			DoEvents6()
18425:
		Loop
18430:
FIM_EMP:
18435:
		' In global mode the next company is parsed from sListaEmp. Single-company mode falls
		' through to the final record.
		If chkGlobal.Value = 1 Then
18440:
			GoTo PROX_EMP
18445:
		End If
18450:
FIM_GERACAO:
18455:
		' Record 9 closes the last file. It is reached once per run, after all companies.
		iRetFunc = fGeraReg9()
18460:
		If iRetFunc = -1 Then
		Else
18465:
		End If
' Single exit: resets progress, closes ArqMagto if it is still open and restores the pointer. It
' is reached after success, a helper result of -1, a true Retorno, a missing branch or a cancel.
SAIDA:
18470:
		CR77Lib.CR_sResetProgresso()
18475:
		Me.Refresh()
18480:
		If iArqAberto = -1 Then FileClose6(ArqMagto)
18485:
		Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
18490:
		Exit Sub
18495:
TRATA_ERRO:
18500:
		' 32755 is the common dialog's cancel error, raised because CancelError is True.
		' Cancelling the file choice ends the click without a message.
		If Err.Number = 32755 Then
			Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
			Exit Sub
		End If
18505:
		' Drive not ready (71) and path not found (76) restart the file choice only while the
		' first file is in use. On later files they show the message and end the run through
		' SAIDA.
		If iNroDisq > 1 Then
18510:
			If Err.Number = 71 Then
18515:
				MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal " & " Ln.: " & CStr(Erl))
18520:
				GoTo SAIDA
18525:
			End If
18530:
			If Err.Number = 76 Then
18535:
				MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal " & " Ln.: " & CStr(Erl))
18540:
				GoTo SAIDA
18545:
			End If
18550:
		Else
18555:
			If Err.Number = 71 Then
18560:
				MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal " & " Ln.: " & CStr(Erl))
18565:
				Resume SALVA_ARQ ' Nova tentativa
18570:
			End If
18575:
			If Err.Number = 76 Then
18580:
				MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração RAIS: Rotina Principal " & " Ln.: " & CStr(Erl))
18585:
				Resume SALVA_ARQ ' Nova tentativa
18590:
			End If
18595:
		End If
18600:
		' Other errors go to CR_TrataErros with the description and Erl. Retry repeats the failing
		' statement and Ignore continues after it. Any other answer resets progress and leaves
		' through SAIDA.
		iRet = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Rotina Principal " & " Ln.: " & CStr(Erl))
18605:
		Select Case iRet
			Case vbRetry : Resume ' Repete a instrução que causou erro.
			Case vbIgnore : Resume Next ' Volta a execução para a instrução seguinte à instrução que causou erro
		End Select
18610:
18615:
		CR77Lib.CR_sResetProgresso()
18620:
		Resume SAIDA ' Sai NORMALMENTE do procedimento.
18625:
		Resume Next
18630:
' Closes the current file and, for destination option 2, asks for another disk. It then opens the
' next file with the record counter at zero and returns through RETORNA.
TROCA_DISQ:
18635:
		If iArqAberto = -1 Then FileClose6(ArqMagto)
18640:
		iArqAberto = 0
18645:
		If opMgDest(2).Value Then
18650:
			iRet = MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
18655:
			' A result of 2 is Cancel on the OK/Cancel box. iCancelado -1 skips opening a new
			' file, and NOVO_DISQ then leaves through SAIDA.
			If iRet = 2 Then
18660:
				iCancelado = -1
18665:
				GoTo RETORNA
18670:
			Else
18675:
				iCancelado = 0
18680:
			End If
18685:
		Else
18690:
			iCancelado = 0
18695:
		End If
18700:
		iNroDisq += 1
18705:
		' With option 1 the three-digit suffix is replaced by the file number, so a name ending in
		' ".txt.001" becomes one ending in ".txt.002". The other options reuse the same name on
		' the new disk.
		If opMgDest(1).Value Then
18710:
			sNomeArq = Mid(sNomeArq, 1, Len6(sNomeArq) - 3)
18715:
			sNomeArq = sNomeArq & Format6(iNroDisq, "000")
18720:
		End If
18725:
		ArqMagto = FreeFile6()
18730:
		FileOpen6(ArqMagto, sNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
18735:
		iArqAberto = -1
18740:
		' Resetting vrRegDisq makes the 4500-record limit apply to each file separately.
		vrRegDisq = 0
18745:
RETORNA:
		' Pops the code pushed before the jump to TROCA_DISQ and returns to the matching label. An
		' empty stack raises error 3 instead of jumping anywhere.
		If stkRetorno.Count = 0 Then Err.Raise(3)
		Select Case stkRetorno.Pop()
			Case 1 : GoTo NOVO_DISQ
		End Select
	End Sub
End Class
