Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f76Dirf2012ES
	Inherits VBLibrary.VB6Form

	' GERAÇÃO DE ARQUIVO TEXTO P/ DIRF (FORMATO ASCII)

	Private Sub cmdGera_Click() Handles cmdGera.Click

		' pilhaREIE, vi1 to vi4 and the other short scratch variables are reused by many unrelated
		' loops below, so the value of vi1 must be recomputed wherever it is meant as a month.
		Dim pilhaREIE As New Stack(Of Integer)
		Dim vsNomeArq As String = ""
		' vExiste is 0 until the output file is opened and -1 afterwards; the exit path at L13 and
		' the error handler close ArqMagto only when it is -1. vNArq counts output files, and
		' vNReg is set to -1 by TrocaDisq to signal an abort.
		Dim vExiste, vNReg, vNArq, NErr, vi1 As Short
		Dim nTotRegs As Integer
		Dim pctProcess As Single
		Dim iRet, vi2 As Short
		Dim vrDedDep As Double
		Dim vi3 As Short
		Dim vsDrvDest As String = ""
		Dim vrMesAnt, vexp As Short
		Dim nRegs As Integer
		Dim s As String = ""
		Dim vsSelect As String = ""
		Dim vrVlr1 As Double
		Dim vsCGCfornec As String = ""
		Dim vsTitular As String = ""
		Dim vi4, vlMaior18 As Short
		Dim vsCpfTmp As String = ""
		Dim vdDtNscTmp As Object = Nothing
		Dim lgIgual As Boolean
		Dim vsNomeTmp As String = ""
		Dim vdCampoAux As String = ""
		Dim iLn As Short

		' iLn is updated as steps complete so the error handler can report which stage
		' failed.
		On Error GoTo TrataErro
		' Stage 0 covers all the input checks up to the abono confirmation.
		iLn = 0

		'INTEGRAÇÃO COM O MÓDULO DE FOLHA DE PAGAMENTO A PARTIR DO ANO DE 2010
		'***********************************************************************
		If VB.Val(txeAnoRef.Text) < 2010 Or VB.Val(txeAnoRef.Text) > 9999 Then
			' The reference year must lie between 2010 and 9999. Any other value shows message 24
			' and focuses the year on tab 0.
			NErr = oErr.CR_Msg(24, vbInformation, "Crítica")
			SSTab1.Tab = 0
			txeAnoRef.SetFocus()
			Exit Sub
		End If
		'***********************************************************************
		'
		If Me.opGrupo(1).Value Then
			' When the second grouping option is chosen, a group name must already be filled in.
			' Otherwise the user is sent to tab 2 and its list button.
			If Trim(Me.txDenomGrupo.Text) = "" Then
				NErr = oErr.CR_Msg(24, 64, "Crítica")
				SSTab1.Tab = 2
				Me.cmdPLst(4).SetFocus()
				Exit Sub
			End If
		End If

		' The first grouping option forces group code 7. With the other option, vrCodGrupo keeps
		' whatever value it already holds.
		If Me.opGrupo(0).Value Then vrCodGrupo = 7

		If Trim(Me.txNomeResp.Text) = "" Then
			NErr = oErr.CR_Msg(24, vbInformation, "Crítica")
			SSTab1.Tab = 3
			Me.txNomeResp.SetFocus()
			Exit Sub
		End If

		' CPF rule for the person responsible: with 11 digits the check digits are validated. A
		' bad check digit, or any other length, only asks for confirmation, and the run stops
		' unless the answer is Yes.
		s = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCPF))
		If VB6Methods.Len6(s) = 11 Then
			If Not oLib.CR_fCalcDgCPF(s) Then
				If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
					SSTab1.Tab = 3
					Me.txeCPF.SetFocus()
					Exit Sub
				End If
			End If
		Else
			If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
				SSTab1.Tab = 3
				Me.txeCPF.SetFocus()
				Exit Sub
			End If
		End If

		' The phone must be written as area-hyphen-number, and both sides must be numeric. For
		' example "11-5555" gives dddTelefResp "11" and nroTelefResp "5555". Without a hyphen, vi1
		' is 0 and the run stops before Mid is called with a zero length.
		vi1 = InStr(Me.txTel.Text, "-")
		If vi1 = 0 Then
			NErr = oErr.CR_Msg(374, vbCritical, "DIRF")
			SSTab1.Tab = 3
			Me.txTel.SetFocus()
			Exit Sub
		End If
		If Not VB6Methods.IsNumeric6(Mid(Me.txTel.Text, 1, vi1 - 1)) Then
			NErr = oErr.CR_Msg(374, vbCritical, "DIRf")
			SSTab1.Tab = 3
			Me.txTel.SetFocus()
			Exit Sub
		End If
		' Mid with the full text length as its count simply takes everything after the first
		' hyphen.
		If Not VB6Methods.IsNumeric6(Mid(Me.txTel.Text, vi1 + 1, VB6Methods.Len6(Me.txTel.Text))) Then
			NErr = oErr.CR_Msg(374, vbCritical, "DIRF")
			SSTab1.Tab = 3
			Me.txTel.SetFocus()
			Exit Sub
		End If
		dddTelefResp = Mid(Me.txTel.Text, 1, vi1 - 1)
		nroTelefResp = Mid(Me.txTel.Text, vi1 + 1, VB6Methods.Len6(Me.txTel.Text))

		If Trim(Me.txRamalResp.Text) <> "" Then
			If Not VB6Methods.IsNumeric6(Trim(Me.txRamalResp.Text)) Then
				NErr = oErr.CR_Msg(24, vbInformation, "Crítica")
				SSTab1.Tab = 3
				Me.txRamalResp.SetFocus()
				Exit Sub
			End If
		End If

		' The fax is optional. When present it follows the same area-hyphen-number rule, but only
		' the part after the hyphen is kept in nrofaxResp.
		If Trim(Me.txFax.Text) = "" Then
			nrofaxResp = ""
		Else
			vi1 = InStr(Me.txFax.Text, "-")
			If vi1 = 0 Then
				NErr = oErr.CR_Msg(375, vbCritical, "RAIS")
				SSTab1.Tab = 3
				Me.txFax.SetFocus()
				Exit Sub
			End If
			If Not VB6Methods.IsNumeric6(Mid(Me.txFax.Text, 1, vi1 - 1)) Then
				NErr = oErr.CR_Msg(375, vbCritical, "RAIS")
				SSTab1.Tab = 3
				Me.txFax.SetFocus()
				Exit Sub
			End If
			If Not VB6Methods.IsNumeric6(Mid(Me.txFax.Text, vi1 + 1, VB6Methods.Len6(Me.txFax.Text))) Then
				NErr = oErr.CR_Msg(375, vbCritical, "RAIS")
				SSTab1.Tab = 3
				Me.txFax.SetFocus()
				Exit Sub
			End If
			nrofaxResp = Mid(Me.txFax.Text, vi1 + 1, VB6Methods.Len6(Me.txFax.Text))
		End If

		' A declaration situation other than the first option needs a valid event date on tab 4.
		If Me.opSitDecl(0).Value = False Then
			If VB6Methods.IsDate6(Me.txeDataEvento.FormattedText) = False Then
				NErr = oErr.CR_Msg(22, vbCritical, "Crítica")
				SSTab1.Tab = 4
				Me.txeDataEvento.SetFocus()
				Exit Sub
			End If
		End If

		' Same CPF rule as above, applied to the estate representative field on tab 4.
		s = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCpfRespEst))
		If VB6Methods.Len6(s) = 11 Then
			If Not oLib.CR_fCalcDgCPF(s) Then
				If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
					SSTab1.Tab = 4
					Me.txeCpfRespEst.SetFocus()
					Exit Sub
				End If
			End If
		Else
			If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
				SSTab1.Tab = 4
				Me.txeCpfRespEst.SetFocus()
				Exit Sub
			End If
		End If

		' Both amount fields on tab 0 must be numeric before any processing starts.
		If Not VB6Methods.IsNumeric6(txVal.Text) Then
			NErr = oErr.CR_Msg(24, vbInformation, "Crítica")
			SSTab1.Tab = 0
			Me.txVal.SetFocus()
			Exit Sub
		End If
		If Not VB6Methods.IsNumeric6(Me.txValAnualMinimo.Text) Then
			NErr = oErr.CR_Msg(24, vbInformation, "Crítica")
			SSTab1.Tab = 0
			Me.txValAnualMinimo.SetFocus()
			Exit Sub
		End If

		iLn = 1
		' A checked abono option needs an explicit Yes in this dialog. Any other answer returns
		' the user to tab 1.
		If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
			vdCampoAux = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
			vdCampoAux = vdCampoAux & " limites e exigências estabelecidos para declaração na DIRF."
			vdCampoAux = vdCampoAux & " Você confirma a escolha?"
			If VB6Methods.MsgBox6(vdCampoAux, MsgBoxStyle.YesNo, "Abono Pecuniário") <> MsgBoxResult.Yes Then
				SSTab1.Tab = 1
				Exit Sub
			End If
		End If

		SSTab1.Tab = 0

		'Obtém a denominação do subgrupo de rubricas - Outros Rendimentos Isentos
		sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)

		' Subgroup 508 of the chosen group must exist even if it is empty. An empty name from
		' CR_fGetNomeSubGrupo ends the run here.
		If Trim(sDenomOutrRend) = "" Then
			VB6Methods.MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", MsgBoxStyle.Critical, "Geração DIRF")
			Exit Sub
		End If

		' In global mode the company list comes from the security restriction string. A comma is
		' appended so that every code, the last one included, is comma-terminated for the parsing
		' at L3.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
			sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CType(1, CRSegMgr80.crEnumTipoRestricao))
			sListaEmp = sListaEmp & ","
		End If

		iLn = 2
' L2 is also the retry point used by the error handler for unready drives and missing paths.
L2:			' Abre caixa de diálogo para salvar arquivo de saída...
		vExiste = 0
		oCmDialog.DialogTitle = "Salva arquivo DIRF como"
		oCmDialog.Filter = "DIRF.TXT"
		oCmDialog.FileName = "DIRF.TXT"
		oCmDialog.InitDir = ""
		' CancelError makes a cancelled dialog raise an error instead of returning, so cancelling
		' jumps to TrataErro.
		oCmDialog.CancelError = True
		oCmDialog.Action = 2
		' Yields and repaints the form after the modal dialog closes, before the long run starts.
		VB6Methods.DoEvents6()
		Me.Refresh()
		vsNomeArq = oCmDialog.FileName
		' Only the first character of the chosen path is tested as the drive letter. Options 0 and
		' 1 reject drives A and B, and option 2 requires one of them.
		vsDrvDest = VB.Left(vsNomeArq, 1)
		If Me.opMgDest(0).Value = True Or Me.opMgDest(1).Value = True Then
			If vsDrvDest = "A" Or vsDrvDest = "B" Then
				NErr = oErr.CR_Msg(279, vbInformation, "Crítica")
				Exit Sub
			End If
		End If
		If Me.opMgDest(2).Value = True Then
			If vsDrvDest <> "A" And vsDrvDest <> "B" Then
				NErr = oErr.CR_Msg(279, vbInformation, "Crítica")
				Exit Sub
			End If
		End If

		iLn = 3
		' An empty file name ends the run quietly, with no file opened.
		If vsNomeArq = "" Then
			Exit Sub
		End If
		' The second media option or the second processing type writes the first file with a
		' ".001" suffix. vNArq starts at 1 for that first file.
		If Me.opMgDest(1).Value = True Or Me.opTpProc(1).Value = True Then
			vsNomeArq = vsNomeArq & ".001"
		End If
		vNArq = 1
		' Open ( arquivos )
		ArqMagto = VB6FileMethods.FreeFile6(0)
		' The file is opened for output, so an existing file of that name is truncated. Errors 71
		' and 76 raised here are handled by TrataErro with a retry at L2.
		VB6FileMethods.FileOpen6(ArqMagto, vsNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 1000)

		' From here on L13 must close ArqMagto.
		vExiste = -1

		MyBase.MousePointer = VBRUN.MousePointerConstants.vbHourglass
		iLn = 4
		' fCargaDedDep must run before phase 1, which multiplies dependent counts by
		' vtDedDep(month). A return of -1 aborts the run through L13.
		iRet = fCargaDedDep()
		If iRet = -1 Then
			GoTo L13
		End If

		'Monta processamento unificado
		'-----------------------------
		iLn = 5
		' fMontaProcUnif fills tbEmpUnif, which every later WHERE clause uses instead of sCodEmp
		' when unified processing is checked.
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
			iRet = fMontaProcUnif()
			If iRet = -1 Then
				GoTo L13
			End If
		End If

		'*****************************************************************************************************************************
		iLn = 6
		' Global mode clears all stored DIRF and occurrence rows once, before the company loop.
		' Single mode clears only the current company at stage 10.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
			oDrfOcor.ExcluiGeral()
			oDrf.ExcluiGeral()
		End If
		' The record counters are reset only here, so in global mode vrRegDisq, vNReg and vrNrSeq
		' keep running across companies unless stage S9 resets them.
		iIndEmp = 0
		iNrEmpProc = 0
		lgOcorr = 0
		vrRegDisq = 0
		vNReg = 0
		vrNrSeq = 0

		'Trata empresas para processamento global
		'----------------------------------------
		iLn = 7
L3:
		' Each global pass takes the next comma-delimited code. With "001,002,": the first pass
		' starts at 1, finds the comma at 4 and takes "001", leaving iIndEmp at 4. The second pass
		' starts at 5 and takes "002". The third pass starts at 9, InStr returns 0, and control
		' goes to L10.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
			iIndEmp = iIndEmp + 1
			vi1 = InStr(iIndEmp, sListaEmp, ",")
			If vi1 = 0 Then
				GoTo L10
			End If
			sCodEmp = Mid(sListaEmp, iIndEmp, vi1 - iIndEmp)
			iNrEmpProc = iNrEmpProc + 1
			iIndEmp = vi1
		Else
			' Without global mode this block runs once, for the logged-in company.
			iNrEmpProc = iNrEmpProc + 1
			sCodEmp = HSIS.CodEmpresa
		End If
		iLn = 8
		'*****************************************************************************************************************************

		NErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando..." & "Empresa " & sCodEmp, "", 0)
		' fPesqPrDirfEmp and fPesqPrDirfFil load company and branch parameters used by the later
		' phases. Each helper returns -1 on failure, which resets progress and exits through L13.
		iRet = fPesqPrDirfEmp()
		If iRet = -1 Then
			CR_sResetProgresso()
			GoTo L13
		End If

		iLn = 9
		iRet = fPesqPrDirfFil()
		If iRet = -1 Then
			CR_sResetProgresso()
			GoTo L13
		End If

		iLn = 10
		' In single-company mode the previous DIRF and occurrence rows of this company are
		' removed, so rerunning replaces rather than duplicates them.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			oDrfOcor.CodEmpresa = sCodEmp
			oDrfOcor.Exclui()
			oDrf.CodEmpresa = sCodEmp
			oDrf.Exclui(0)
			lgOcorr = 0
		End If

		' Phase 1: payroll headers of individuals (tppTipoFisJur = 1) with a retention code, paid
		' between dtInicio and DtFinal, for people whose contract started by DtFinal.
		iLn = 11
		'
		Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
		Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
		' In unified mode the company filter becomes a parenthesised OR list. With two companies A
		' and B it reads " WHERE (fihCodEmpresa = 'A' OR fihCodEmpresa = 'B')".
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
		Else
			For vi1 = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If vi1 = 1 Then
					Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(vi1) & "'"
				Else
					Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(vi1) & "'"
				End If
			Next vi1
			Sql = Sql & ")"
		End If
		Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
		Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
		Sql = Sql & " AND tflCodEmpresa = '" & P_EmpTpFolha & "'"
		Sql = Sql & " AND tppCodRetencao is Not Null"
		Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pfiCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
		Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		Sql = Sql & " AND tppTipoFisJur = 1"
		Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		' One customer ID excludes a fixed list of secondary payroll types. The same filter is
		' repeated in phase 2 and in the health-plan query.
		If HSIS.CustomID = "CST0071" Then
			Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
		End If

		' The count uses the same FROM/WHERE as the data query. "0 &" turns a Null count into "0",
		' and a count such as 37 into "037", which converts to 37. A zero count skips the whole
		' phase, so the first-row reads below never see an empty recordset.
		nTotRegs = 0
		vsSelect = "SELECT Count(*) AS C" & Sql
		dsethea = HSIS.BDConexao.Execute(vsSelect)
		iLn = 12
		If Not (dsethea.EOF) Then
			nTotRegs = 0 & dsethea.Fields("c").Value
		End If
		If nTotRegs = 0 Then
			GoTo L12
		End If

		iLn = 13
		' Each record advances the bar by 100 / total. With 400 headers, pctProcess is 0.25, and
		' after 200 records the bar shows 50.
		pctProcess = 100 / nTotRegs
		nRegs = 0
		vsSelect = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
		vsSelect = vsSelect & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
		vsSelect = vsSelect & " PESSOA_FISICA.pfiCPFNumeroDigito"
		vsSelect = vsSelect & Sql
		' The order groups rows by company, retention code, CPF and person. Consecutive rows of
		' one person therefore reach fGrvDirfCol together.
		vsSelect = vsSelect & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
		vsSelect = vsSelect & " fihCodPessoa, fihDataPagto ASC"
		dsethea = HSIS.BDConexao.Execute(vsSelect)
		'-------------------------------------------------------------------------------------------------------------
		iLn = 14
		NErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando..." & "Empresa " & sCodEmp, "", 0)
		iLn = 15
		' The first option reports the header's own branch number. Otherwise the branch is mapped
		' through vtRegRec.
		If opRegRec(0).Value = True Then
			filialAtu = dsethea.Fields("fihNroFilial").Value
		Else
			filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
		End If
		iLn = 16
		' The previous-row variables are seeded from the first row, so at loop start they hold
		' that row's branch, retention code, person, name, registration and CPF.
		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("tppCodRetencao").Value
		codPesAnt = dsethea.Fields("fihCodPessoa").Value
		nomeAnt = dsethea.Fields("mteNomeExtenso").Value
		matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
		If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
			identifAnt = ""
		Else
			identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
		End If
		identifAtu = identifAnt
		' vtDirfGlo (14×30) and the month carry-over fields are cleared once per phase, while
		' vtDirf is cleared for every header row.
		For vi1 = 1 To 14
			For vi2 = 1 To 30
				vtDirfGlo(vi1, vi2) = 0
			Next vi2
		Next vi1
		For vi1 = 1 To 12
			vtDedINSS(1, vi1) = 0
			vtDedINSS(2, vi1) = 0
		Next vi1
		DedTotINSS = 0
		DedParcINSS = 0
		RendSal = 0
		RendFer = 0
		RendPL = 0
		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0

		iLn = 17
		Do Until dsethea.EOF
			' A header without CPF records an occurrence through fGravaOccor(1) and skips to L4,
			' so it still counts towards progress.
			If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
				'Gera ocorrência de CPF inválido
				iRet = fGravaOccor(1)
				If iRet = -1 Then
					CR_sResetProgresso()
					GoTo L13
				End If
				GoTo L4
			End If

			'Define se empresa é processada em função da situação do estabelecimento
			iLn = 18
			' With the fourth establishment option, branches flagged "N" in vtSitEst are skipped.
			If opSitEst(3).Value Then
				If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
					GoTo L4
				End If
			End If

			iLn = 19
			' Sums every rubric of this payroll header by subgroup of the chosen group, applying
			' each rubric's multiply/divide factors. For BDClasse 4 the amount is cast to double
			' first.
			Sql = "SELECT grrCodSubGrupo,"
			If HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
			Else
				Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
			End If
			Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
			Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
			Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
			Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
			Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
			Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
			Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
			Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY grrCodSubGrupo"
			Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
			dsetdet = HSIS.BDConexao.Execute(Sql)

			' Rows 1 to 12 of vtDirf are months and row 13 is the 13th-salary row. Columns 1 to 20
			' come from 2xx/3xx subgroups and columns 21 to 30 from 5xx subgroups.
			For vi1 = 1 To 13
				For vi2 = 1 To 30
					vtDirf(vi1, vi2) = 0
				Next vi2
			Next vi1
			vrDedDep = 0
			DedTotINSS = 0
			DedParcINSS = 0
			RendSal = 0
			RendFer = 0
			RendPL = 0

			iLn = 20
			Do While dsetdet.EOF = False
				' "0 &" makes a Null sum read as "0" before CR_fFormataValor converts it.
				vrVlr1 = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
				' Subgroups 101 to 106 go to scalar fields rather than the grid. The three income
				' fields 104 to 106 clamp negative sums to 0.
				If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then

					vrDedDep = vrVlr1

				Else
					If dsetdet.Fields("grrCodSubGrupo").Value = 102 Then

						DedTotINSS = vrVlr1

					Else
						If dsetdet.Fields("grrCodSubGrupo").Value = 103 Then

							DedParcINSS = vrVlr1

						Else
							If dsetdet.Fields("grrCodSubGrupo").Value = 104 Then

								RendSal = If(vrVlr1 > 0, vrVlr1, 0)

							Else
								If dsetdet.Fields("grrCodSubGrupo").Value = 105 Then

									RendFer = If(vrVlr1 > 0, vrVlr1, 0)

								Else
									If dsetdet.Fields("grrCodSubGrupo").Value = 106 Then

										RendPL = If(vrVlr1 > 0, vrVlr1, 0)

									Else
										' Other subgroups are split by digits. For example 205
										' formats as "205", so the hundreds digit is 2 and the
										' column is 5, giving vtDirf(payment month, 5). 3xx goes
										' to row 13, and 503 goes to column 23 of the payment
										' month. Other hundreds digits are ignored.
										vi1 = Month(dsethea.Fields("fihDataPagto").Value)
										vi2 = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
										vi3 = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))

										If vi3 = 2 Then
											vtDirf(vi1, vi2) = vrVlr1
										Else
											If vi3 = 3 Then
												vtDirf(13, vi2) = vrVlr1
											Else
												If vi3 = 5 Then
													vtDirf(vi1, vi2 + 20) = vrVlr1
												End If
											End If
										End If

									End If
								End If
							End If
						End If
					End If
				End If
				iLn = 21
				dsetdet.MoveNext()
			Loop
			' Finaliza a empresa FICHAFINANC_HEADER
			iLn = 22
			' vi1 was overwritten by the grid loops, so the payment month is read again here.
			vi1 = Month(dsethea.Fields("fihDataPagto").Value)
			iLn = 23
			' For payroll type 4 the payment month's columns 1, 2, 3, 5, 6 and 7 are added into
			' row 13 and cleared. A 1000 in vtDirf(12, 1) becomes +1000 in vtDirf(13, 1), and
			' vtDirf(12, 1) becomes 0. Column 4 is left out because it is filled right after.
			If dsethea.Fields("tflTipoFolha").Value = 4 Then
				vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(vi1, 1)
				vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(vi1, 2)
				vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(vi1, 3)
				vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(vi1, 5)
				vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(vi1, 6)
				vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(vi1, 7)
				vtDirf(vi1, 1) = 0
				vtDirf(vi1, 2) = 0
				vtDirf(vi1, 3) = 0
				vtDirf(vi1, 5) = 0
				vtDirf(vi1, 6) = 0
				vtDirf(vi1, 7) = 0
				RendSal = 0
				RendFer = 0
				RendPL = 0
			End If
			iLn = 24
			' Without a subgroup 101 amount, the dependent deduction is the header's dependent
			' count times vtDedDep for the payment month. Two dependents with a table value of 100
			' give 200.
			If (vrDedDep = 0) And (dsethea.Fields("fihDepIRRF").Value <> 0) Then
				vrDedDep = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
			End If
			iLn = 25
			' The deduction goes into column 4 only for rows whose column 1 is positive.
			If vtDirf(vi1, 1) > 0 Then
				vtDirf(vi1, 4) = vrDedDep
			End If
			If vtDirf(13, 1) > 0 Then
				vtDirf(13, 4) = vrDedDep
			End If
			iLn = 26
			' fGrvDirfCol(0, 1) receives this header's grid. The first argument is 0 inside the
			' loop and 1 for the call after the loop.
			iRet = fGrvDirfCol(0, 1)
			If iRet = -1 Then
				CR_sResetProgresso()
				GoTo L13
			End If
L4:
			'Atualiza a barra de progresso
			nRegs = nRegs + 1
			' The progress percentage is truncated to Short. With pctProcess 0.25 and 3 records,
			' 0.75 becomes 1.
			NErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/6", CShort(nRegs * pctProcess))
			iLn = 27
			dsethea.MoveNext()
		Loop

		'Finaliza o último colaborador
		'-----------------------------
		iRet = fGrvDirfCol(1, 1)
		If iRet = -1 Then
			CR_sResetProgresso()
			GoTo L13
		End If

' Phase 2: the same flow for legal-entity people (tppTipoFisJur = 2), keyed by pjuCGCCompleto
' instead of CPF. This phase joins no payroll type table and has no deduction or income subgroups.
L12:
		'********************************************************************************************************************************************************************
		' Contabiliza pró-labore de sócios pessoa jurídica
		'*************************************************
		Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
		Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
		Else
			For vi1 = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If vi1 = 1 Then
					Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(vi1) & "'"
				Else
					Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(vi1) & "'"
				End If
			Next vi1
			Sql = Sql & ")"
		End If
		Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
		Sql = Sql & " AND tppCodRetencao is Not Null"
		Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pjuCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
		Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
		Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		Sql = Sql & " AND tppTipoFisJur = 2"
		Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		If HSIS.CustomID = "CST0071" Then
			Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
		End If

		nTotRegs = 0
		vsSelect = "SELECT Count(*) AS C" & Sql
		dsethea = HSIS.BDConexao.Execute(vsSelect)
		If Not (dsethea.EOF) Then
			nTotRegs = 0 & dsethea.Fields("c").Value
		End If
		' An empty count jumps straight to the external beneficiaries at S5.
		If nTotRegs = 0 Then
			GoTo S5
		End If

		pctProcess = 100 / nTotRegs
		nRegs = 0

		'------------------------------------------------------------------------------------------------------------------
		vsSelect = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
		vsSelect = vsSelect & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
		vsSelect = vsSelect & " PESSOA_JURIDICA.pjuCGCCompleto"
		vsSelect = vsSelect & Sql
		vsSelect = vsSelect & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
		vsSelect = vsSelect & " fihCodPessoa, fihDataPagto ASC"
		dsethea = HSIS.BDConexao.Execute(vsSelect)
		'-------------------------------------------------------------------------------------------------------------
		NErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando..." & "Empresa " & sCodEmp, "", 0)
		If opRegRec(0).Value = True Then
			filialAtu = dsethea.Fields("fihNroFilial").Value
		Else
			filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
		End If
		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("tppCodRetencao").Value
		codPesAnt = dsethea.Fields("fihCodPessoa").Value
		nomeAnt = dsethea.Fields("mteNomeExtenso").Value
		matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
		' An empty CGC seeds identifAnt as "", and rows without CGC are logged as occurrences and
		' skipped at S1.
		If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
			identifAnt = ""
		Else
			identifAnt = dsethea.Fields("pjuCGCCompleto").Value
		End If
		identifAtu = identifAnt
		For vi1 = 1 To 14
			For vi2 = 1 To 30
				vtDirfGlo(vi1, vi2) = 0
			Next vi2
		Next vi1
		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0
		Do Until dsethea.EOF
			If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
				'Gera ocorrência de CGC inválido
				iRet = fGravaOccor(1)
				If iRet = -1 Then
					CR_sResetProgresso()
					GoTo L13
				End If
				GoTo S1
			End If

			'Define se empresa é processada em função da situação do estabelecimento
			If opSitEst(3).Value Then
				If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
					GoTo S1
				End If
			End If

			Sql = "SELECT grrCodSubGrupo,"
			If HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
			Else
				Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
			End If
			Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
			Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
			Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
			Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
			Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
			Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
			Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
			Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY grrCodSubGrupo"
			Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
			dsetdet = HSIS.BDConexao.Execute(Sql)

			' Clears vtDirf for each header, the same as the For loops in phase 1.
			vi1 = 1
			Do Until vi1 > 13
				vi2 = 1
				Do Until vi2 > 30
					vtDirf(vi1, vi2) = 0
					vi2 = vi2 + 1
				Loop
				vi1 = vi1 + 1
			Loop

			Do While dsetdet.EOF = False
				vrVlr1 = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

				' Indica que sao os meses total 13o. e jan a dez
				vi1 = Month(dsethea.Fields("fihDataPagto").Value)

				vi2 = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))

				vi3 = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))

				' Only 2xx subgroups ending in 01 or 03, plus 5xx subgroups, are kept. 3xx, 1xx
				' and other 2xx sums are dropped for legal entities.
				If vi3 = 2 Then

					If (vi2 = 1) Or (vi2 = 3) Then
						vtDirf(vi1, vi2) = vrVlr1
					End If

				Else
					If vi3 = 5 Then
						vtDirf(vi1, vi2 + 20) = vrVlr1
					End If
				End If

				dsetdet.MoveNext()
			Loop

			' Finaliza a empresa FICHAFINANC_HEADER
			iRet = fGrvDirfCol(0, 2)
			' fGrvDirfCol is called with 2 as second argument in this phase, 1 in phase 1.
			If iRet = -1 Then
				CR_sResetProgresso()
				GoTo L13
			End If
S1:
			'Atualiza a barra de progresso
			nRegs = nRegs + 1
			NErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/6", CShort(nRegs * pctProcess))
			dsethea.MoveNext()
		Loop

		iRet = fGrvDirfCol(1, 2)
		If iRet = -1 Then
			CR_sResetProgresso()
			GoTo L13
		End If

' Phase 3: external individual beneficiaries (behTipoPessoa = 1) for the typed reference year.
' Their detail rows carry a reference month instead of a payment date.
S5:
		Sql = " FROM BENEF_EXT_HEADER"
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
		Else
			For vi1 = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If vi1 = 1 Then
					Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(vi1) & "'"
				Else
					Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(vi1) & "'"
				End If

			Next vi1
			Sql = Sql & ")"
		End If
		' Val of the year text box. It is the same year validated at the start.
		Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
		Sql = Sql & " AND behTipoPessoa = 1"

		nTotRegs = 0
		vsSelect = "SELECT Count(*) AS C" & Sql
		dsethea = HSIS.BDConexao.Execute(vsSelect)
		If Not (dsethea.EOF) Then

			nTotRegs = 0 & dsethea.Fields("c").Value

		End If

		If nTotRegs = 0 Then
			GoTo S10
		End If

		pctProcess = 100 / nTotRegs
		nRegs = 0

		vsSelect = "SELECT * "
		vsSelect = vsSelect & Sql
		' Sorted by company, branch, retention code, CPF and beneficiary, one header row per
		' beneficiary.
		vsSelect = vsSelect & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
		vsSelect = vsSelect & " behCodBenefExt ASC"
		dsethea = HSIS.BDConexao.Execute(vsSelect)

		'-------------------------------------------------------------------------------------------------------------
		NErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando..." & "Empresa " & sCodEmp, "", 0)
		If opRegRec(0).Value = True Then
			filialAtu = dsethea.Fields("behNroFilial").Value
		Else
			filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
		End If

		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("behCodRetencao").Value
		codPesAnt = dsethea.Fields("behCodBenefExt").Value
		nomeAnt = dsethea.Fields("behNomeBenef").Value
		' External beneficiaries have no external registration, so their beneficiary code is
		' reused as matrExtAnt.
		matrExtAnt = codPesAnt
		If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
			identifAnt = ""
		Else
			identifAnt = dsethea.Fields("behCPF").Value
		End If

		identifAtu = identifAnt

		For vi1 = 1 To 14
			For vi2 = 1 To 30
				vtDirfGlo(vi1, vi2) = 0
			Next vi2
		Next vi1

		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0
		RendSal = 0
		RendFer = 0
		RendPL = 0

		' Rows without CPF log an occurrence with fGravaOccor(2) and skip to S2.
		Do While dsethea.EOF = False
			If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
				'Gera ocorrência de CPF inválido
				iRet = fGravaOccor(2)
				If iRet = -1 Then
					CR_sResetProgresso()
					GoTo L13
				End If
				GoTo S2
			End If

			'Define se empresa é processada em função da situação do estabelecimento
			'-----------------------------------------------------------------------
			If opSitEst(3).Value Then
				If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
					GoTo S2
				End If
			End If

			' The detail is grouped by month and subgroup, so one beneficiary yields rows month by
			' month in ascending order.
			Sql = "SELECT bedMesRef, grrCodSubGrupo,"
			If HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
			Else
				Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
			End If
			Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
			Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
			Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
			Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
			Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
			Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
			Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
			Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
			dsetdet = HSIS.BDConexao.Execute(Sql)

			For vi1 = 1 To 13
				For vi2 = 1 To 30
					vtDirf(vi1, vi2) = 0
				Next vi2
			Next vi1
			vrDedDep = 0
			vrMesAnt = 0
			RendSal = 0
			RendFer = 0
			RendPL = 0


			' iMesBE holds the month currently being filled, or 0 when the beneficiary has no
			' detail rows.
			If dsetdet.EOF = False Then

				iMesBE = dsetdet.Fields("bedMesRef").Value

			Else

				iMesBE = 0
			End If

			Do While dsetdet.EOF = False
				' When the month changes, the grid built so far is passed to fGrvDirfExt(0, 1)
				' before the new month's rows are applied.
				If iMesBE <> dsetdet.Fields("bedMesRef").Value Then

					iRet = fGrvDirfExt(0, 1)
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If

					iMesBE = dsetdet.Fields("bedMesRef").Value
				End If
				' The dependent deduction is per month and restarts whenever bedMesRef changes.
				If dsetdet.Fields("bedMesRef").Value <> vrMesAnt Then
					vrDedDep = 0
				End If
				' Indica que sao os meses total 13 e jan a dez
				vi1 = dsetdet.Fields("bedMesRef").Value

				' Here the month row comes from bedMesRef, not from a payment date.
				vrMesAnt = vi1

				vrVlr1 = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

				' Only subgroups 101 and 104 to 106 are treated as scalars here. 102 and 103 fall
				' through to the digit split like any other code.
				If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then

					vrDedDep = vrVlr1

				Else

					If dsetdet.Fields("grrCodSubGrupo").Value = 104 Then

						RendSal = If(vrVlr1 > 0, vrVlr1, 0)

					Else
						If dsetdet.Fields("grrCodSubGrupo").Value = 105 Then

							RendFer = If(vrVlr1 > 0, vrVlr1, 0)

						Else
							If dsetdet.Fields("grrCodSubGrupo").Value = 106 Then

								RendPL = If(vrVlr1 > 0, vrVlr1, 0)

							Else
								vi2 = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))

								vi3 = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))

								If vi3 = 2 Then

									vtDirf(vi1, vi2) = vrVlr1

								Else
									If vi3 = 3 Then
										vtDirf(13, vi2) = vrVlr1
									Else
										If vi3 = 5 Then
											vtDirf(vi1, vi2 + 20) = vrVlr1
										End If
									End If
								End If
							End If
						End If
					End If
				End If


				' After each row, column 4 of the current month (and of row 13) receives that
				' month's dependent deduction when column 1 is positive.
				If vrMesAnt <> 0 Then
					vi1 = vrMesAnt
					If vtDirf(vi1, 1) > 0 Then
						vtDirf(vi1, 4) = vrDedDep
					End If
					If vtDirf(13, 1) > 0 Then
						vtDirf(13, 4) = vrDedDep
					End If
				End If

				dsetdet.MoveNext()
			Loop
			' Finaliza a empresa BENEF_EXT

			iRet = fGrvDirfExt(0, 1)
			' The last month of each beneficiary is flushed by this call. The call after the loop
			' uses 1 as first argument.
			If iRet = -1 Then
				CR_sResetProgresso()
				GoTo L13
			End If
S2:
			'Atualiza a barra de progresso
			'-----------------------------
			nRegs = nRegs + 1
			NErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/6", nRegs * pctProcess)
			dsethea.MoveNext()
			' Yields on every beneficiary so the form stays responsive during long runs.
			VB6Methods.DoEvents6()

		Loop

		' Finaliza o último colaborador
		iRet = fGrvDirfExt(1, 1)
		If iRet = -1 Then
			CR_sResetProgresso()
			GoTo L13
		End If

' Phase 4: external legal-entity beneficiaries (behTipoPessoa = 2), keyed by behCGC, with the same
' column filter as phase 2.
S10:
		Sql = " FROM BENEF_EXT_HEADER"
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
		Else
			For vi1 = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If vi1 = 1 Then
					Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(vi1) & "'"
				Else
					Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(vi1) & "'"
				End If

			Next vi1
			Sql = Sql & ")"
		End If
		Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
		Sql = Sql & " AND behTipoPessoa = 2"

		nTotRegs = 0
		vsSelect = "SELECT Count(*) AS C" & Sql
		dsethea = HSIS.BDConexao.Execute(vsSelect)
		If Not (dsethea.EOF) Then

			nTotRegs = 0 & dsethea.Fields("c").Value

		End If

		If nTotRegs = 0 Then
			GoTo S9
		End If

		pctProcess = 100 / nTotRegs
		nRegs = 0

		vsSelect = "SELECT * "
		vsSelect = vsSelect & Sql
		vsSelect = vsSelect & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
		vsSelect = vsSelect & " behCodBenefExt ASC"
		dsethea = HSIS.BDConexao.Execute(vsSelect)

		'------------------------------------------------------------------------------------------------------------------
		NErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando..." & "Empresa " & sCodEmp, "", 0)
		If opRegRec(0).Value = True Then
			filialAtu = dsethea.Fields("behNroFilial").Value
		Else
			filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
		End If
		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("behCodRetencao").Value
		codPesAnt = dsethea.Fields("behCodBenefExt").Value
		nomeAnt = dsethea.Fields("behNomeBenef").Value
		matrExtAnt = codPesAnt
		' Rows without CGC are logged with fGravaOccor(2) and skipped at S3.
		If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
			identifAnt = ""
		Else
			identifAnt = dsethea.Fields("behCGC").Value
		End If

		identifAtu = identifAnt

		For vi1 = 1 To 14
			For vi2 = 1 To 30
				vtDirfGlo(vi1, vi2) = 0
			Next vi2
		Next vi1

		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0

		Do While dsethea.EOF = False
			If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
				'Gera ocorrência de CGC inválido
				iRet = fGravaOccor(2)
				If iRet = -1 Then
					CR_sResetProgresso()
					GoTo L13
				End If
				GoTo S3
			End If

			'Define se empresa é processada em função da situação do estabelecimento
			'-----------------------------------------------------------------------
			If opSitEst(3).Value Then
				If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
					GoTo S3
				End If
			End If

			Sql = "SELECT bedMesRef, grrCodSubGrupo,"
			If HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
			Else
				Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
			End If
			Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
			Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
			Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
			Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
			Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
			Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
			Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
			Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"
			Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"
			Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
			dsetdet = HSIS.BDConexao.Execute(Sql)

			For vi1 = 1 To 13
				For vi2 = 1 To 30
					vtDirf(vi1, vi2) = 0
				Next vi2
			Next vi1
			' All months of one beneficiary are written into vtDirf, and fGrvDirfExt(0, 2) is
			' called once per beneficiary, not once per month.
			While dsetdet.EOF = False

				vrVlr1 = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)


				' Indica que sao os meses total 13 e jan a dez
				vi1 = dsetdet.Fields("bedMesRef").Value


				vi2 = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))

				vi3 = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))


				' As in phase 2, only 2xx subgroups ending in 01 or 03 and 5xx subgroups are kept.
				If vi3 = 2 Then

					If (vi2 = 1) Then

						vtDirf(vi1, vi2) = vrVlr1

					Else
						If vi2 = 3 Then
							vtDirf(vi1, vi2) = vrVlr1
						End If
					End If

				Else
					If vi3 = 5 Then
						vtDirf(vi1, vi2 + 20) = vrVlr1
					End If
				End If

				dsetdet.MoveNext()
				VB6Methods.DoEvents6()
			End While



			' Finaliza a empresa BENEF_EXT

			iRet = fGrvDirfExt(0, 2)
			If iRet = -1 Then
				CR_sResetProgresso()
				GoTo L13
			End If
S3:
			'Atualiza a barra de progresso
			nRegs = nRegs + 1
			NErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/6", nRegs * pctProcess)
			dsethea.MoveNext()

		Loop

		' Finaliza o último colaborador
		iRet = fGrvDirfExt(1, 2)
		If iRet = -1 Then
			CR_sResetProgresso()
			GoTo L13
		End If

' S9 starts the file-writing phase for the current company. Both recordsets are released first,
' since the next queries reassign them.
S9:
		' FIM... Arquivos temporários
		If dsethea Is Nothing = False Then
			dsethea = Nothing
		End If
		If dsetdet Is Nothing = False Then
			dsetdet = Nothing
		End If
		' Grava o arquivo do DIRF...
		sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)
		' fPesqCgcCompl returns "-1" on failure. That ends the run through L13, here and for each
		' declarant branch below.
		cgcResp = fPesqCgcCompl(filial_resp)
		If Trim(cgcResp) = "-1" Then GoTo L13
		' In single mode the file counters start from zero. In global mode they keep their values
		' from earlier companies.
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			vrRegDisq = 0
			vNReg = 0
			vrNrSeq = 0
		End If
		' vtDirf is cleared and vr_Tp2_Tot reset before fGeraReg2 starts using them.
		For vi1 = 1 To 13
			For vi2 = 1 To 30
				vtDirf(vi1, vi2) = 0
			Next vi2
		Next vi1
		vr_Tp2_Tot = 0
		' Gera Set
		nTotRegs = 0
		' Each pass, in global mode too, reads only the DIRF rows of the current company.
		oDrf.CodEmpresa = sCodEmp
		oDrf.TotalSet = True
		' Counts the stored DIRF rows of this company. Zero shows message 289 and skips the record
		' writing and the health-plan phase.
		nTotRegs = oDrf.CalcNroRegs()

		If nTotRegs = 0 Then
			NErr = oErr.CR_Msg(289, vbCritical, "Crítica")
		Else
			pctProcess = 100 / nTotRegs
			nRegs = 0
			' MontaSet opens the rows. Retorno stays 0 while a current row exists, and LeProximo
			' advances.
			oDrf.MontaSet()
			NErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando..." & "Empresa " & oDrf.CodEmpresa, "", 0)
			vexp = 0
			Do While oDrf.Retorno = 0
				' On the first row, vexp switches to 1. The branch header (fGeraReg1) and the
				' retention code record are written, then S11 writes the row itself.
				If vexp = 0 Then
					vexp = 1
					filial_ant = oDrf.NroFilial
					cdret_ant = oDrf.CodRetencao
					cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
					If Trim(cgcDecl) = "-1" Then GoTo L13
					filialCGCCompleto = cgcDecl
					iRet = fPesqFil(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					iRet = fGeraReg1()
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					iRet = fGeraRegCodReceita(oDrf.CodRetencao)
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					GoTo S11
				End If
				' Quebra de filial
				If oDrf.NroFilial <> filial_ant Then
					' On a branch change the open retention group is closed with fGeraReg3, and a
					' new header and retention record are written for the new branch.
					iRet = fGeraReg3()
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					' Gera Reg6
					If Me.opTpProc(1).Value = True Then
						' With the second processing type, each branch ends its own file. An end
						' record is written, the sequence restarts and TrocaDisq moves to the next
						' file.
						iRet = fGeraRegFimDirf()
						If iRet = -1 Then
							CR_sResetProgresso()
							GoTo L13
						End If
						vrNrSeq = 0
						TrocaDisq(vExiste, NErr, vNReg, vNArq, vsNomeArq)
						' TrocaDisq sets vNReg to -1 to abort, which skips to the report step at
						' L11 with no further records written.
						If vNReg = -1 Then
							GoTo L11
						End If
					End If
					' The branch comparison values and CGC are refreshed for the new branch before
					' its header is written.
					filial_ant = oDrf.NroFilial
					cdret_ant = oDrf.CodRetencao
					cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
					If Trim(cgcDecl) = "-1" Then GoTo L13
					filialCGCCompleto = cgcDecl
					iRet = fPesqFil(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					iRet = fGeraReg1()
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					iRet = fGeraRegCodReceita(oDrf.CodRetencao)
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					GoTo S11
				End If
				' Quebra de codigo de receita
				If oDrf.CodRetencao <> cdret_ant Then
					' When only the retention code changes, the group is closed and a new
					' retention record is written under the same branch header.
					iRet = fGeraReg3()
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					iRet = fGeraRegCodReceita(oDrf.CodRetencao)
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					cdret_ant = oDrf.CodRetencao
				End If
S11:
				' Each stored DIRF row produces one fGeraReg2 record, including the first row of a
				' branch or retention group reached through S11.
				iRet = fGeraReg2()
				If iRet = -1 Then
					CR_sResetProgresso()
					GoTo L13
				End If
				If opMgDest(0).Value = False Then
					' Except for the first media option, a file holding more than 1900 records
					' gets an end record and TrocaDisq continues on the next file.
					If vrRegDisq > 1900 Then
						iRet = fGeraRegFimDirf()
						If iRet = -1 Then
							CR_sResetProgresso()
							GoTo L13
						End If
						TrocaDisq(vExiste, NErr, vNReg, vNArq, vsNomeArq)
						If vNReg = -1 Then
							GoTo L11
						End If
					End If
				End If

				nRegs = nRegs + 1
				'Atualiza a barra de progresso
				'-----------------------------
				NErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/6", nRegs * pctProcess)

				oDrf.LeProximo()

			Loop

			' Closes the last retention group of the company after the read loop ends.
			iRet = fGeraReg3()
			If iRet = -1 Then

				CR_sResetProgresso()
				GoTo L13
			End If


			' The health-plan block runs only when its option is checked.
			If chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbUnchecked Then GoTo S13

			' Health-plan payments for retention code 0561, summed per operator CGC, operator,
			' holder CPF, beneficiary CPF, birth date, person and dependent.
			Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
			Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR"
			Sql = Sql & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO,"
			' Without the general option, the DIRF table is joined so that only holders already
			' stored with code 0561 for this company are included.
			If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
				Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
			Else
				Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
			End If
			If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
				Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
			Else
				For vi1 = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
					If vi1 = 1 Then
						Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(vi1) & "'"
					Else
						Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(vi1) & "'"
					End If
				Next vi1
				Sql = Sql & ")"
			End If
			Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
			Sql = Sql & " AND tppCodRetencao ='0561'"
			Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
			Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
			Sql = Sql & " AND fihCodPessoa = finCodPessoa"
			Sql = Sql & " AND fihDataCompet = finDataCompet"
			Sql = Sql & " AND fihTipoFolha = finTipoFolha"
			Sql = Sql & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
			Sql = Sql & " AND fihDtInicVigencia = finDtInicVigencia"
			Sql = Sql & " AND fihCaracFolha = finCaracFolha"
			Sql = Sql & " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
			Sql = Sql & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
			Sql = Sql & " AND finCodFornecedor = prsCodPrestador"
			' A provider company other than "000" is replaced by the current company. Otherwise
			' providers are read from company "000".
			If P_EmpPrest <> "000" Then
				Sql = Sql & " AND prsCodEmpresa = '" & sCodEmp & "'"
			Else
				Sql = Sql & " AND prsCodEmpresa = '" & P_EmpPrest & "'"
			End If
			If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
				Sql = Sql & " AND drfCodEmpresa = '" & sCodEmp & "'"
				Sql = Sql & " AND finBenefCPFTitular = drfIdentificacao"
				Sql = Sql & " AND drfCodRetencao = '0561'"
			End If
			If HSIS.CustomID = "CST0071" Then
				Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
			End If
			Sql = Sql & " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
			Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"
			Sql = Sql & " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
			Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"
			dsethea = HSIS.BDConexao.Execute(Sql)
			' No rows skips straight to S13.
			If dsethea.EOF = True Then
				GoTo S13
			End If
			NErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando..." & "Empresa " & oDrf.CodEmpresa, "", 0)
			nTotRegs = 0
			' Rows are counted by stepping through the recordset. The query is then executed again
			' at 1386 to restart from the first row.
			While dsethea.EOF = False
				nTotRegs = nTotRegs + 1
				dsethea.MoveNext()
			End While
			pctProcess = 100 / nTotRegs
			nRegs = 0

			dsethea = HSIS.BDConexao.Execute(Sql)

			' The payment indicator record is written once, before the first operator record.
			iRet = fGeraRegIndPagPlanoPrivAssMed()
			If iRet = -1 Then
				CR_sResetProgresso()
				GoTo L13
			End If
			iRet = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
			If iRet = -1 Then
				CR_sResetProgresso()
				GoTo L13
			End If
			' vsCGCfornec and vsTitular hold the group being accumulated. A change of either one
			' ends the group.
			vsCGCfornec = dsethea.Fields("prsCGCCompleto").Value
			vsTitular = dsethea.Fields("finBenefCPFTitular").Value

			' Resetting to (0) and then (1) leaves two empty slots. Slot 1 is the holder and slots
			' 2 and up are dependents.
			ReDim vtRegBenef(0)
			ReDim vtRegBenef(1)
			vi4 = 0
			Do While dsethea.EOF = False
				' Rows of the same holder and operator are folded into vtRegBenef. Other rows end
				' the group in the Else branch.
				If (dsethea.Fields("finBenefCPFTitular").Value = vsTitular) And (vsCGCfornec = dsethea.Fields("prsCGCCompleto").Value) Then
					' A row whose beneficiary CPF equals the holder's CPF adds its value to the
					' holder slot.
					If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then

						vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPF").Value
						vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa((dsethea.Fields("finCodPessoa").Value))
						vtRegBenef(1).Valor = vtRegBenef(1).Valor + (dsethea.Fields("VLR").Value)
						vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
						vtRegBenef(1).RelDepend = ""
						vtRegBenef(1).Proc = 0
					ElseIf IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) = False Then
						' Age at DtFinal is the year difference, less one if that many years after
						' birth still falls after DtFinal. Born in August with DtFinal in June 18
						' years later: DateDiff gives 18, the anniversary sorts after DtFinal, so
						' the age becomes 17.
						vlMaior18 = VB6VariantMethods.DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
						' Compares as "yyyy/mm/dd" strings, which sort in the same order as the
						' dates.
						If VB6Methods.Format6(VB6VariantMethods.DateAdd6("yyyy", vlMaior18, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
							vlMaior18 = vlMaior18 - 1
						End If
						' Age is floored at 0 for birth dates after DtFinal.
						If vlMaior18 < 0 Then
							vlMaior18 = 0
						End If
						' A beneficiary under 18 always gets a dependent slot, with or without
						' CPF.
						If vlMaior18 < 18 Then
							' vi4 below 2 means no dependent yet, so slot 2 is created. Otherwise
							' slots 2 and up are searched for the same CPF, birth date and
							' dependent name.
							If vi4 < 2 Then
								vi4 = 2
								ReDim Preserve vtRegBenef(vi4)
							Else
								lgIgual = False
								' A match reuses that slot so its values add up. Without a match a
								' new slot is appended after the last one.
								For vi1 = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
									vsCpfTmp = "" & dsethea.Fields("finBenefCPF").Value
									vdDtNscTmp = "" & dsethea.Fields("finBenefDataNascimento").Value
									vsNomeTmp = oModObj.CR_fGetNomeDependente((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
									If (vsCpfTmp = vtRegBenef(vi1).CPF) And (vdDtNscTmp = vtRegBenef(vi1).DataNasc) And (vsNomeTmp = vtRegBenef(vi1).Nome) Then
										vi4 = vi1
										lgIgual = True
										Exit For
									End If
								Next vi1
								' The new slot's index becomes the array's new upper bound.
								If lgIgual = False Then
									vi4 = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
									ReDim Preserve vtRegBenef(vi4)
								End If
							End If
							vtRegBenef(vi4).CPF = "" & dsethea.Fields("finBenefCPF").Value
							vtRegBenef(vi4).Nome = oModObj.CR_fGetNomeDependente((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
							vtRegBenef(vi4).Valor = vtRegBenef(vi4).Valor + (dsethea.Fields("VLR").Value)
							vtRegBenef(vi4).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
							vtRegBenef(vi4).RelDepend = oModObj.CR_f77RelDependDIRF((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
							vtRegBenef(vi4).Proc = 0

							' The holder slot is filled with the holder CPF and the person's name
							' even if only dependent rows were seen.
							vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
							vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa((dsethea.Fields("finCodPessoa").Value))
						ElseIf (IsDBNull(dsethea.Fields("finBenefCPF").Value) = False) AndAlso (Trim(dsethea.Fields("finBenefCPF").Value) <> "") Then
							' An adult beneficiary with a CPF is kept as a separate dependent,
							' found or appended as above.
							If vi4 < 2 Then
								vi4 = 2
								ReDim Preserve vtRegBenef(vi4)
							Else
								lgIgual = False
								For vi1 = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
									vsCpfTmp = "" & dsethea.Fields("finBenefCPF").Value
									vdDtNscTmp = "" & dsethea.Fields("finBenefDataNascimento").Value
									vsNomeTmp = oModObj.CR_fGetNomeDependente((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
									If (vsCpfTmp = vtRegBenef(vi1).CPF) And (vdDtNscTmp = vtRegBenef(vi1).DataNasc) And (vsNomeTmp = vtRegBenef(vi1).Nome) Then
										vi4 = vi1
										lgIgual = True
										Exit For
									End If
								Next vi1
								If lgIgual = False Then
									vi4 = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
									ReDim Preserve vtRegBenef(vi4)
								End If
							End If
							vtRegBenef(vi4).CPF = "" & dsethea.Fields("finBenefCPF").Value
							vtRegBenef(vi4).Nome = oModObj.CR_fGetNomeDependente((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
							vtRegBenef(vi4).Valor = vtRegBenef(vi4).Valor + (dsethea.Fields("VLR").Value)
							vtRegBenef(vi4).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
							vtRegBenef(vi4).RelDepend = oModObj.CR_f77RelDependDIRF((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
							vtRegBenef(vi4).Proc = 0

							vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
							vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa((dsethea.Fields("finCodPessoa").Value))
						Else
							' An adult beneficiary without a CPF is added into the holder's total.
							vtRegBenef(1).Valor = vtRegBenef(1).Valor + (dsethea.Fields("VLR").Value)
							vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
							vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa((dsethea.Fields("finCodPessoa").Value))
						End If
					ElseIf (IsDBNull(dsethea.Fields("finBenefCPF").Value) = False) AndAlso (Trim(dsethea.Fields("finBenefCPF").Value) <> "") Then
						' Without a birth date, a beneficiary with a CPF still gets a dependent
						' slot.
						If vi4 < 2 Then
							vi4 = 2
							ReDim Preserve vtRegBenef(vi4)
						Else
							lgIgual = False
							For vi1 = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
								vsCpfTmp = "" & dsethea.Fields("finBenefCPF").Value
								vdDtNscTmp = "" & dsethea.Fields("finBenefDataNascimento").Value
								vsNomeTmp = oModObj.CR_fGetNomeDependente((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
								If (vsCpfTmp = vtRegBenef(vi1).CPF) And (vdDtNscTmp = vtRegBenef(vi1).DataNasc) And (vsNomeTmp = vtRegBenef(vi1).Nome) Then
									vi4 = vi1
									lgIgual = True
									Exit For
								End If
							Next vi1
							If lgIgual = False Then
								vi4 = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
								ReDim Preserve vtRegBenef(vi4)
							End If
						End If
						vtRegBenef(vi4).CPF = "" & dsethea.Fields("finBenefCPF").Value
						vtRegBenef(vi4).Nome = oModObj.CR_fGetNomeDependente((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
						vtRegBenef(vi4).Valor = vtRegBenef(vi4).Valor + (dsethea.Fields("VLR").Value)
						vtRegBenef(vi4).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
						vtRegBenef(vi4).RelDepend = oModObj.CR_f77RelDependDIRF((dsethea.Fields("finCodPessoa").Value), dsethea.Fields("finNroDependente").Value)
						vtRegBenef(vi4).Proc = 0

						vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
						vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa((dsethea.Fields("finCodPessoa").Value))
					Else
						' Without birth date or CPF, the value goes to the holder.
						vtRegBenef(1).Valor = vtRegBenef(1).Valor + (dsethea.Fields("VLR").Value)
						vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
						vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa((dsethea.Fields("finCodPessoa").Value))
					End If
				Else
					' The finished group is written. The holder is switched, and an operator
					' record is written only when the operator CGC also changed.
					iRet = fGeraRegBenefAssMed()
					If iRet = -1 Then
						CR_sResetProgresso()
						GoTo L13
					End If
					vsTitular = dsethea.Fields("finBenefCPFTitular").Value
					If dsethea.Fields("prsCGCCompleto").Value <> vsCGCfornec Then


						iRet = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
						If iRet = -1 Then
							CR_sResetProgresso()
							GoTo L13
						End If
						vsCGCfornec = dsethea.Fields("prsCGCCompleto").Value
					End If

					' The array is reset for the new group.
					ReDim vtRegBenef(0)
					ReDim vtRegBenef(1)
					vi4 = 0
					' Continue Do skips MoveNext, so the row that ended the group is processed
					' again as the first row of the new one.
					Continue Do

				End If


				nRegs = nRegs + 1

				NErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 6/6", nRegs * pctProcess)
				dsethea.MoveNext()
			Loop
			' Writes the last group after the loop ends.
			iRet = fGeraRegBenefAssMed()
			If iRet = -1 Then
				CR_sResetProgresso()
				GoTo L13
			End If
		End If
' In global mode the flow returns to L3 for the next company, and L10 is reached only when the
' list is exhausted.
S13:
		'-----------------------------------------------------------------------------------------------------------
		' FIM do IF

		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then GoTo L3


' The closing record is written once at the end, after every company in global mode.
L10:


		' A failed closing record also ends through L13.
		iRet = fGeraRegFimDirf()
		If iRet = -1 Then
			CR_sResetProgresso()
			GoTo L13
		End If
' L11 is reached after the closing record, or directly when TrocaDisq aborts.
L11:
		CR_sResetProgresso()
		Me.Refresh()
		CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")
		' The occurrence report is printed only when lgOcorr is 1.
		If lgOcorr = 1 Then
			Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
			' Global mode prints every occurrence, and single mode filters the report to the
			' current company.
			If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
				Report1.SelectionFormula = ""
			Else
				Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
			End If
			' Single quotes in the company name are doubled so the report formula string stays
			' valid.
			Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)
			Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)
			If Not Report1.Action(1) Then
				' Tratamento de erro
				NErr = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
			End If
		End If
' Common exit for success and for failures: progress reset, file closed if opened, pointer
' restored.
L13:

		CR_sResetProgresso()
		Me.Refresh()

		' vExiste is -1 only once FileOpen6 has been reached.
		If vExiste = -1 Then
			VB6FileMethods.FileClose6(ArqMagto)
		End If
		MyBase.MousePointer = VBRUN.MousePointerConstants.vbDefault
		Exit Sub

TrataErro:		' Erros...

		' Error 32755 only restores the mouse pointer, and the sub then ends.
		If Err.Number = 32755 Then
			MyBase.MousePointer = VBRUN.MousePointerConstants.vbDefault
		Else
			' Once a second file is in use, errors 71 and 76 show their message and end at L13
			' instead of retrying.
			If vNArq > 1 Then
				If Err.Number = 71 Then
					' "Não preparado
					VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
					GoTo L13
				Else
					If Err.Number = 76 Then
						VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
						GoTo L13
					End If
				End If
			Else
				' For the first file, errors 71 and 76 close any open file and resume at L2, so
				' the user can choose another path and the file is reopened from scratch.
				If Err.Number = 71 Then
					' "Não preparado
					VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
					If vExiste = -1 Then VB6FileMethods.FileClose6(ArqMagto)
					Resume L2
				End If
				If Err.Number = 76 Then
					VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
					If vExiste = -1 Then VB6FileMethods.FileClose6(ArqMagto)
					Resume L2
				End If
			End If
			' Other errors show the iLn stage number. A result of 4 retries the failing
			' line, 5 skips it, and anything else ends at L13.
			NErr = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF Ln.: " & iLn)
			Select Case NErr
				Case 4
					Resume
				Case 5
					Resume Next
			End Select
			Resume L13
			Resume
		End If


	End Sub
End Class
