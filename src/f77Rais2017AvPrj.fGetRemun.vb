' Builds the RAIS remuneration figures for the worker on the current row of dsetrat, for the
' period dtInicio to DtFinal. It selects that worker's pay headers for the period and sums each
' header's detail rubrics by subgroup of grouping vrCodGrupo into the month-by-subgroup matrix
' vtRais. The non-negative result is then added into vtRaisGlo. Along the way it numbers the
' worker's distinct links and records, per month, the link, union, schedule, hours per day and
' salary type in the vtVinc arrays. After the loop it derives the 13th-salary, commission,
' director, notice and overall totals from vtRaisGlo, all kept in fields declared outside this
' function.
Partial Friend Class f77Rais2017AvPrj
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Returns 0 on success, including when the worker has no headers in range, in which case the
	''' totals stay zero. Returns -1 when the error handler does not resume, or when unified
	''' processing finds no company and branch unified into the worker's branch; a message is shown
	''' first in that case. With chkProcUnif checked, the header query ORs one company/branch pair
	''' for each tbEmp entry whose tbFilUni equals the worker's branch. After a header's rubrics are
	''' placed, sheet type 4 moves column 1 into column 3, and type 5 or secondary sheet 0701 moves
	''' column 1 into column 2.
	''' </summary>
	Private Function fGetRemun() As Short
		
10000:	On Error GoTo TrataErro
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'''''  Emissão da RAIS - Preparação das informações de remuneração        '''''
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		
		''''''''''''''''''''''''''''''''''''
		'''''  DECLARÇÂO DE VARIÀVEIS  '''''
		''''''''''''''''''''''''''''''''''''
10005:	Dim dsetGlo As ADODB.Recordset
10010:	Dim dset As ADODB.Recordset
		
10015:	Dim vi As Short
		Dim vj As Short
		Dim vk As Short
		' wMes and vk both hold the month of the header's effective date, while vMes starts from
		' that month but may be moved to the notice-end month or to 0.
		Dim wMes As Short
		Dim wGuia As Short
		
10020:	Dim vMes As Short
		' The subgroup code is the column index into vtRais, and codes of 17 and above are
		' ignored. Codes 3 and 6 to 11 go to row vMes and are dropped when vMes is 0. Other codes
		' on a termination sheet (type 2) are dropped when the notice start is before dtInicio.
		Dim vCodSuGru As Short
10025:	Dim vVlr As Double
		' Subgroup 16 stores the reference sum instead of the monetary sum. For CST0027 it is
		' zeroed when the header starts after the last day of the dismissal month, e.g. dismissal
		' 10/03 gives cutoff 31/03, so a header starting 01/04 adds nothing.
		Dim vRef As Double
		
10030:	Dim dDataIniAviso As Object
10035:	Dim dDataFimAviso As Object
		
10040:	Dim i As Short
10045:	Dim j As Short
10050:	Dim wVinc As Short
10055:	Dim vtiFolha() As Short
10060:	Dim dDataRescisao As Object
10065:	Dim iDiaRsc As Short
10070:	Dim iMesRsc As Short
10075:	Dim iAnoRsc As Short
10080:	Dim vMeses As Short
10085:	Dim iRetErro As Short
10090:	Dim dsetHC As ADODB.Recordset
10095:	Dim nExist As Object
		
		''''''''''''''''''''''''''''''''''''''''''''''''''
		'''''  Início da Preparação das Informações  '''''
		''''''''''''''''''''''''''''''''''''''''''''''''''
		
		'Inicializa vetor de rubricas
10100:	For vi = 1 To 12
10105:		For vj = 1 To 20
10110:			vtRaisGlo(vi, vj) = 0 'Vetor que recebe todos os Adiantamentos do ano sem agrupamento
10115:
			Next vj
10120:		vtVinc(vi) = 0 'Vetor que indica o vinculo em que ocorreu a transferencia
10125:		vtVincDifCod(vi) = -1 'Vetor que indica os vinculos com diferentes GRPS-CEI
10130:		vtVincDifInscr(vi) = "" 'Vetor que indica o CEI do Recolimento (vinculos diferentes)
10135:		vtVincCodGRPS(vi) = 0 'Vetor que indica o Código da GRPS do vinculo
10140:		vtVincSind(vi) = "" 'Vetor que indica o sindicato do vinculo
10145:		vtVincHor(vi) = "" 'Vetor que indica o Horário do vinculo
10150:		vtVincHorDia(vi) = 0 'Vetor que indica o Horário em Horas/Dia do vinculo
10155:		vtVincTpSal(vi) = "" 'Vetor que indica o Tipo de Salário do vinculo
10160:
		Next vi
		
		'Ajusta variável para controlar vínculos Diferentes
10165:	wVinc = -1
10170:	iNroVincDif = 0
		
10175:	totAdt13 = 0
10180:	tot13Sal = 0
10185:	vlrDiretor = 0
10190:	mesAdt13 = 0
10195:	mes13Sal = 0
10200:	totComis = 0
10205:	AvisoPrevio = 0
10210:	totGerColab = 0
		
		
		' Flags, for months 1 to 12, whether any header started in that month; it is read only
		' when the stored RAIS month count is null or zero.
		ReDim vtiFolha(12)
		
		' dsetHC is opened only when the worker has a dismissal date, so every later use sits
		' behind the same test. For year 2015 with opProjAvP(0) chosen, or any later year, nExist
		' becomes the first day of the notice-start month when an indemnified notice starts before
		' dtInicio and ends after it. E.g. dismissal 15/12/2016 with 30 days ends 13/01/2017,
		' which is past 01/01/2017, so nExist is 01/12/2016. The header query then also takes
		' termination sheets starting between nExist and dtInicio.
		If IsDBNull(dsetrat.Fields("pffDtRescisao").Value) = False Then
10215:		Sql = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
			
10220:		dsetHC = HSIS.BDConexao.Execute(Sql)
10225:		nExist = ""
10230:		If ((CR77Lib.oLib.GetTextBoxValue(txeAnoRef) = 2015) And (opProjAvP(0).Value = True)) Or (CR77Lib.oLib.GetTextBoxValue(txeAnoRef) > 2015) Then
10235:			If dsetHC.EOF = False Then
10240:				If IsDBNull(dsetHC.Fields("rscDataRescisao").Value) = False Then
10245:					If dsetHC.Fields("rscAvisoIndenizado").Value = 1 Then
10250:						dDataIniAviso = dsetHC.Fields("rscDataRescisao").Value & ""
10255:						If VBLibrary.VB6VariantMethods.DateDiff6("d", dDataIniAviso, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
10260:							dDataFimAviso = VBLibrary.VB6VariantMethods.DateAdd6("d", dsetHC.Fields("rscNroDiasAviso").Value - 1, dDataIniAviso)
10265:							If VBLibrary.VB6VariantMethods.DateDiff6("d", dDataFimAviso, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
10270:								nExist = VBLibrary.VB6Methods.Format6("01/" & VBLibrary.VB6Methods.Format6(Month(CDate(dDataIniAviso)), "0#", 0, 0) & "/" & Year(CDate(dDataIniAviso)), "dd/mm/yyyy", 0, 0)
10275:
							End If
10280:
						End If
10285:
					End If
10290:
				End If
10295:
			End If
10300:
		End If
			
		End If
		
10305:	Sql = "SELECT * "
10310:	Sql = Sql & " FROM FICHAFINANC_HEADER, TIPOFOLHA, GPRS"
10315:	Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value
10320:	If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
10325:		Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
10330:		Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
10335:
		Else
			''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'''''  Para ler apenas a filial unificadora    '''''
			''''''''''''''''''''''''''''''''''''''''''''''''''''''
10340:		j = 0
10345:		For i = 1 To UBound(tbEmp)
10350:			If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
10355:				j = j + 1
10360:				If j = 1 Then
10365:					Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
10370:					Sql = Sql & " AND fihNroFilial=" & CInt(tbFil(i)) & ")"
10375:
				Else
10380:					Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
10385:					Sql = Sql & " AND fihNroFilial=" & CInt(tbFil(i)) & ")"
10390:
				End If
10395:
			End If
10400:
			Next 
			
10405:		If j = 0 Then
				'Historico de Movimentações Diferentes
10410:			If Trim(CStr(dsetrat.Fields("ratOrigem").Value)) = "H" Then
10415:				VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
10420:
				Else
10425:				VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
10430:
				End If
				
10435:			fGetRemun = -1
10440:			GoTo Finaliza
10445:
			End If
			
10450:		Sql = Sql & ")"
10455:
		End If
		
10460:	Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
10465:	Sql = Sql & " AND tflCodEmpresa = '000'"
10470:	Sql = Sql & " AND ((fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
10475:	Sql = Sql & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, HSIS.BDClasse) & ")"
10480:	If VBLibrary.VB6Methods.IsDate6(nExist) Then
			
10485:		Sql = Sql & " OR (fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(nExist, HSIS.BDClasse)
10490:		Sql = Sql & " AND " & CR77Lib.oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
10495:		Sql = Sql & " AND tflTipoFolha = 2))"
10500:
		Else
10505:		Sql = Sql & ")"
10510:
		End If
		
		
10515:	Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
10520:	Sql = Sql & " AND fihCodGRPS = grpCodGRPS"
10525:	Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
10530:	Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"
10535:	dset = HSIS.BDConexao.Execute(Sql)
		
10540:	If dset.EOF Then
10545:		fGetRemun = 0 'Continua...
10550:		GoTo Finaliza
10555:
		End If
		
10560:	Do While dset.EOF = False
			
			'Verifica em quais meses o vinculo foi alterado
			vtiFolha(Month(dset.Fields("fihDtInicVigencia").Value)) = 1
			
10565:		Sql = "SELECT grrCodSubGrupo,"
			' Sums, per subgroup, each matching detail rubric's monetary and reference values
			' scaled by grrFatorMultipl / grrFatorDivisao, so 300 with factors 1 and 3 adds 100.
			' Detail rows must match the header on person, competence, sheet type, secondary type,
			' effective date and characteristic. Database class 4 casts the columns to double
			' first.
			If HSIS.BDClasse = 4 Then
				Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR,"
				Sql = Sql & " sum(Cast(finValorReferencia as double) * grrFatorMultipl / grrFatorDivisao) AS REF"
			Else
				Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
				Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
			End If
			
10580:		Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
10585:		Sql = Sql & " WHERE grrCodGrupo=" & vrCodGrupo
10590:		Sql = Sql & " AND finCodPessoa = " & dset.Fields("fihCodPessoa").Value
10595:		Sql = Sql & " AND finDataCompet = " & dset.Fields("fihDataCompet").Value
10600:		Sql = Sql & " AND finTipoFolha = '" & Replace(dset.Fields("fihTipoFolha").Value & "", "'", "''") & "'"
10605:		Sql = Sql & " AND finTipoFolhaSecund = '" & Replace(dset.Fields("fihTipoFolhaSecund").Value & "", "'", "''") & "'"
10610:		Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dset.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
10615:		Sql = Sql & " AND finCaracFolha = " & dset.Fields("fihCaracFolha").Value
10620:		Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
10625:		Sql = Sql & " GROUP BY grrCodSubGrupo"
10630:		Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
10635:		dsetGlo = HSIS.BDConexao.Execute(Sql)
			
			'Inicializa vetor com rubricas de um determinado mês
10640:		For vi = 1 To 12
10645:			For vj = 1 To 20
10650:				vtRais(vi, vj) = 0 'Vetor que recebe os Adiantamentos de um Mês, para um GRPS
10655:
				Next vj
10660:
			Next vi
			
			'Se tiver aviso prévio muda o mês de analise para válidar se for pro mês do Aviso Prévio não terá valores
10665:		vMes = Month(dset.Fields("fihDtInicVigencia").Value)
10670:		If dset.Fields("tflTipoFolha").Value = 2 Then
				' On a termination sheet with indemnified notice, the notice ends at pffDtRescisao
				' plus rscNroDiasAviso minus one day. When that end falls after DtFinal, vMes
				' becomes 0; otherwise vMes is the end's month, e.g. dismissal 01/11 with 30 days
				' ends 30/11 and gives 11. The dDataIniAviso set here is the date the storage rule
				' below compares with dtInicio.
				If IsDBNull(dsetrat.Fields("pffDtRescisao").Value) = False Then
					'Existe aviso prévio?
10675:				If dsetHC.EOF = False Then
10680:					If dsetHC.Fields("rscAvisoIndenizado").Value = 1 Then
10685:						dDataIniAviso = dsetrat.Fields("pffDtRescisao").Value & ""
10690:						dDataFimAviso = VBLibrary.VB6VariantMethods.DateAdd6("d", dsetHC.Fields("rscNroDiasAviso").Value - 1, dDataIniAviso)
10695:						If VBLibrary.VB6VariantMethods.DateDiff6("d", dDataFimAviso, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
								'Fim do Aviso antes do fim do ano = informa RAIS normalmente
10700:							vMes = 0
10705:
							Else
10710:							vMes = Month(dDataFimAviso)
10715:
							End If
10720:
						End If
10725:
					End If
				End If
10730:
			End If
			
			'Atualiza vetor de rubricas
10735:		vk = Month(dset.Fields("fihDtInicVigencia").Value)
10740:		Do While dsetGlo.EOF = False
10745:			If IsDBNull(dsetGlo.Fields("VLR").Value) Then
10750:				vVlr = 0
10755:
				Else
10760:				vVlr = CR77Lib.oLib.CR_fFormataValor(dsetGlo.Fields("VLR").Value)
10765:
				End If
				
10770:			If IsDBNull(dsetGlo.Fields("REF").Value) Then
10775:				vRef = 0
10780:
				Else
10785:				vRef = CR77Lib.oLib.CR_fFormataValor(dsetGlo.Fields("REF").Value)
10790:
				End If
				
10795:			wMes = Month(dset.Fields("fihDtInicVigencia").Value)
10800:			vCodSuGru = CShort(dsetGlo.Fields("grrCodSubGrupo").Value)
10805:			If (HSIS.CustomID = "CST0027") And (vCodSuGru = 16) Then
10810:				dDataRescisao = dsetrat.Fields("pffDtRescisao").Value & ""
10815:				If VBLibrary.VB6Methods.IsDate6(dDataRescisao) = True Then
10820:					iDiaRsc = Day(dsetrat.Fields("pffDtRescisao").Value)
10825:					iMesRsc = Month(dsetrat.Fields("pffDtRescisao").Value)
10830:					iAnoRsc = Year(dsetrat.Fields("pffDtRescisao").Value)
10835:					iDiaRsc = CR77Lib.oLib.CR_fUltimoDiaMes(iMesRsc, iAnoRsc)
10840:					dDataRescisao = VBLibrary.VB6Methods.Format6(iDiaRsc & "/" & VBLibrary.VB6Methods.Format6(iMesRsc, "0#", 0, 0) & "/" & iAnoRsc, "dd/mm/yyyy", 0, 0)
10845:					If VBLibrary.VB6VariantMethods.DateDiff6("d", dDataRescisao, dset.Fields("fihDtInicVigencia").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
10850:						vVlr = 0
10855:						vRef = 0
10860:
						End If
10865:
					End If
10870:
				End If
10875:			If vCodSuGru < 17 Then
10880:				If Not (vCodSuGru = 16) And Not (vCodSuGru = 19) Then
10885:					If vCodSuGru = 3 Or vCodSuGru = 6 Or vCodSuGru = 7 Or vCodSuGru = 8 Or vCodSuGru = 9 Or vCodSuGru = 10 Or vCodSuGru = 11 Then 'código de agrupamento personalizado de cliente
10890:						If vMes <> 0 Then
10895:							vtRais(vMes, vCodSuGru) = vVlr
10900:
							Else
10905:
							End If
10910:
						Else
10915:						If dset.Fields("tflTipoFolha").Value = 2 Then
10920:							If VBLibrary.VB6Methods.IsDate6(dDataIniAviso) Then
10925:								If VBLibrary.VB6VariantMethods.DateDiff6("d", dDataIniAviso, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) <= 0 Then
10930:									vtRais(wMes, vCodSuGru) = vVlr
10935:
									End If
10940:
								Else
10945:								vtRais(wMes, vCodSuGru) = vVlr
10950:
								End If
10955:
							Else
10960:							vtRais(wMes, vCodSuGru) = vVlr
10965:
							End If
10970:
						End If
10975:
					Else
10980:					vtRais(wMes, vCodSuGru) = vRef
10985:
					End If
10990:
				End If
				
10995:			dsetGlo.MoveNext()
11000:
			Loop 
			
11005:		If dset.Fields("tflTipoFolha").Value = 4 Then
11010:			For vi = 1 To 12
11015:				vtRais(vi, 3) = vtRais(vi, 3) + vtRais(vi, 1)
11020:				vtRais(vi, 1) = 0
11025:
				Next vi
11030:
			End If
			
11035:		If dset.Fields("tflTipoFolha").Value = 5 Or dset.Fields("fihTipoFolhaSecund").Value = "0701" Then
				
11040:			For vi = 1 To 12
11045:				vtRais(vi, 2) = vtRais(vi, 2) + vtRais(vi, 1)
11050:				vtRais(vi, 1) = 0
11055:
				Next vi
11060:
			End If
			
11065:		For vi = 1 To 12
11070:			For vj = 1 To 20
11075:				If vtRais(vi, vj) < 0 Then
11080:					vtRais(vi, vj) = 0
11085:
					End If
11090:				vtRaisGlo(vi, vj) = vtRaisGlo(vi, vj) + vtRais(vi, vj)
11095:
				Next vj
11100:
			Next vi
			
11105:		If opAgrupColab(0).Value Then
11110:			wGuia = 0
11115:
			Else
				' wGuia is the link key. It is 0 when grouping by employee is chosen, when the
				' collection type is not 2, or when the collection CEI matches the branch's full
				' CGC. Otherwise it is fihCodGrps. Because wVinc starts at -1, the first header always
				' opens link 1. After that, every change of key opens a new link, so keys 0, 0,
				' 57, 0 give links 1, 1, 2, 3.
				If dset.Fields("grpTipoRecolhimento").Value <> 2 Then
11120:				wGuia = 0
11125:
				Else
					If dsetrat.Fields("filCGCCompleto").Value = dset.Fields("grpCodCeiRecolhCei").Value Then
11130:					wGuia = 0
11135:
					Else
11140:					wGuia = dset.Fields("fihCodGrps").Value
11145:
					End If
				End If
			End If
			
11150:		If wGuia <> wVinc Then
11155:			wVinc = wGuia
11160:			iNroVincDif = iNroVincDif + 1
11165:
			End If
			
11170:		vtVinc(vk) = iNroVincDif
11175:		If vMes <> 0 Then
11180:			vtVinc(vMes) = iNroVincDif
11185:
			End If
			
			' Looks for the current link in vtVincDifCod, which was reset to -1 and fills from the
			' front, so the search stops at the first match or the first -1. A new link takes that
			' free slot and its CEI: 14 zeros when wGuia is 0, otherwise grpCodCeiRecolhCei padded
			' to 12 digits. Link numbers grow by one, so link k lands in slot k and
			' vtVincCodGRPS(k) receives its key. Per-month arrays are indexed by header month and
			' vMes, so a later header in the same month overwrites an earlier one.
			Dim bAchou As Boolean
			
11190:		bAchou = False
			
11195:		For vi = 1 To UBound(vtVincDifCod)
11200:			If vtVincDifCod(vi) = iNroVincDif Then
11205:				bAchou = True
11210:				Exit For
11215:
				Else
11220:				If vtVincDifCod(vi) = -1 Then
11225:					Exit For
11230:
					End If
11235:
				End If
11240:
			Next vi
			
11245:		If bAchou = False Then
11250:			vtVincDifCod(vi) = iNroVincDif
				
11255:			If wGuia = 0 Then
11260:				vtVincDifInscr(vi) = VBLibrary.VB6Methods.String6(14, "0")
11265:
				Else
11270:				vtVincDifInscr(vi) = VBLibrary.VB6Methods.Format6(dset.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
11275:
				End If
11280:
			End If
			
11285:		vtVincCodGRPS(vi) = wGuia
11290:		vtVincSind(vk) = dset.Fields("fihCodSindicato").Value
11295:		vtVincHor(vk) = dset.Fields("fihCodHorario").Value
11300:		vtVincHorDia(vk) = CR77Lib.oLib.CR_fFormataValor(dset.Fields("fihHorasDia").Value)
11305:		vtVincTpSal(vk) = dset.Fields("fihTipoSalario").Value
11310:		If vMes <> 0 Then
11315:			vtVincSind(vMes) = dset.Fields("fihCodSindicato").Value
11320:			vtVincHor(vMes) = dset.Fields("fihCodHorario").Value
11325:			vtVincHorDia(vMes) = CR77Lib.oLib.CR_fFormataValor(dset.Fields("fihHorasDia").Value)
11330:			vtVincTpSal(vMes) = dset.Fields("fihTipoSalario").Value
11335:
			End If
11340:		dset.MoveNext()
11345:
		Loop 
		
11350:	For vi = 1 To 12
			
11355:		If vtRaisGlo(vi, 2) <> 0 Then
11360:			mesAdt13 = vi
11365:			totAdt13 = totAdt13 + vtRaisGlo(vi, 2)
11370:
			End If
			
11375:		If vtRaisGlo(vi, 3) <> 0 Then
11380:			mes13Sal = vi
11385:			tot13Sal = tot13Sal + vtRaisGlo(vi, 3)
11390:
			End If
			
11395:		totComis = totComis + vtRaisGlo(vi, 4)
11400:		If vtRaisGlo(vi, 5) <> 0 Then
11405:			vlrDiretor = vtRaisGlo(vi, 5)
11410:
			End If
			'Carrega o Aviso prévio
11415:		AvisoPrevio = AvisoPrevio + vtRaisGlo(vi, 6)
11420:		For vj = 1 To 16
11425:			totGerColab = totGerColab + vtRaisGlo(vi, vj)
11430:
			Next vj
11435:
		Next vi
		
11440:	If IsDBNull(dsetrat.Fields("pffRAISNroMeses").Value) = False Then
11445:		If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
11450:			vMeses = dsetrat.Fields("pffRAISNroMeses").Value
11455:
			Else
11460:			vMeses = 0
				' By this point mesAdt13 and mes13Sal hold the last month with a nonzero column 2
				' or 3, and vlrDiretor holds the last nonzero column 5 rather than a sum.
				' totGerColab adds columns 1 to 16 of every month. A zero stored month count falls
				' back to counting flagged months, e.g. headers starting in March, March and July
				' count 2.
				For vi = 1 To 12
					If vtiFolha(vi) = 1 Then
						vMeses = vMeses + 1
					End If
				Next vi
11465:
			End If
11470:
		Else
11475:		vMeses = 0
			' A null stored month count uses the same fallback. The count divides the year's
			' commission total, e.g. 3000 over 2 months gives 1500 before truncation to two
			' decimals, and a count of 0 is first raised to 1.
			For vi = 1 To 12
				If vtiFolha(vi) = 1 Then
					vMeses = vMeses + 1
				End If
			Next vi
11480:
		End If
		
		
11485:	If vMeses = 0 Then
11490:		vMeses = 1 'Para não abortar no Division by Zero
11495:
		End If
11500:	totComis = totComis / vMeses
11505:	totComis = CR77Lib.oLib.CR_fTrunca(totComis, 2)
		
11510:	fGetRemun = 0
		
11515:
' This point is reached on success, on early return and after an error. It releases the
' recordsets built by the dismissal, header and detail queries.
Finaliza:
		''''''''''''''''''''''
		'''''  FINALIZA  '''''
		''''''''''''''''''''''
11520:	dset = Nothing
11525:	dsetGlo = Nothing
		' dsetHC is Nothing when the worker had no dismissal date, so it is closed only when it
		' exists and is open; the other two recordsets are just released.
		If Not dsetHC Is Nothing Then
			If dsetHC.State = ADODB.ObjectStateEnum.adStateOpen Then dsetHC.Close()
		End If
		dsetHC = Nothing
11530:	Sql = ""
		
11535:	Exit Function
		
11540:
' CR_TrataErros reports the error with the person code, external registration and failing
' statement label. Its result 4 retries the failing statement, 5 continues with the next one, and
' any other value returns -1 through Finaliza.
TrataErro:
11545:	iRetErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Remuneração Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value & " Lin.: " & Erl())
11550:	Select Case iRetErro
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
11555:
11560:	fGetRemun = -1
11565:	Resume Finaliza
11570:	Resume
		
	End Function
End Class
