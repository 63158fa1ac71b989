Partial Friend Class f76Dirf2018ES
	Inherits VBLibrary.VB6Form

	''' <summary>
	''' With pPtGrv 0 and the record's branch (from fihNroFilial when opRegRec(0) is set, else
	''' mapped through vtRegRec), tppCodRetencao and identifier (pfiCPFNumeroDigito when pTpPess is
	''' 1, else pjuCGCCompleto) all equal to the previous group's, the record's vtDirf rows are
	''' added into vtDirfGlo and 0 is returned. Any other pPtGrv, or a key change, closes the group
	''' first: months 1 to 12 gain their INSS sum in column 5, from vtDedINSS row 1 unless negative,
	''' then row 2. Where columns 16 and 11 are positive, column 6 loses column 11, floored at zero,
	''' so 1,000.00 less 1,200.00 becomes 0.
	''' </summary>
	Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short

10000:	Dim pnIndLin As Short
10005:	Dim pnIndCol As Short
10010:	On Error GoTo TrataErro
		
10015:	If pPtGrv = 0 Then
10020:		If opRegRec(0).Value Then
10025:			filialAtu = dsethea.Fields("fihNroFilial").Value 
10030:		Else
10035:			filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
10040:		End If
			
10045:		If pTpPess = 1 Then
10050:			If IsDbNull(dsethea.Fields("pfiCPFNumeroDigito").Value)  OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
10055:				identifAtu = ""
10060:			Else
10065:				identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
10070:			End If
10075:		Else
10080:			If IsDbNull(dsethea.Fields("pjuCGCCompleto").Value)  OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
10085:				identifAtu = ""
10090:			Else
10095:				identifAtu = dsethea.Fields("pjuCGCCompleto").Value
10100:			End If
10105:		End If
			
10110:		If filialAtu = filialAnt Then
10115:			If dsethea.Fields("tppCodRetencao").Value = codRetAnt Then
10120:				If identifAtu = identifAnt Then
						
10125:					For pnIndLin = 1 To 13 
							
10130:						For pnIndCol = 1 To 3 
10135:							vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
10140:						Next pnIndCol
							
10145:						For pnIndCol = 5 To 7 
10150:							vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
10155:						Next pnIndCol
							
10160:						vtDirfGlo(pnIndLin, 11) = vtDirfGlo(pnIndLin, 11) + vtDirf(pnIndLin, 11)
							
10165:						vtDirfGlo(pnIndLin, 16) = vtDirfGlo(pnIndLin, 16) + vtDirf(pnIndLin, 16)
							
10170:						For pnIndCol = 21 To 30 
10175:							vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
10180:						Next pnIndCol
							
10185:						For pnIndCol = 31 To 40 
10190:							vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
10195:						Next pnIndCol
							
10200:						For pnIndCol = 131 To 161 
10205:							vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
10210:						Next pnIndCol
							
10215:						If pnIndLin < 13 Then
10220:							If vtDirf(pnIndLin, 1) > 0 And RendSal > 0 And vtDirf(pnIndLin, 4) > 0 Then
10225:								If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
10230:									vtDirfGlo(pnIndLin, 4) = vtDirfGlo(pnIndLin, 4) + vtDirf(pnIndLin, 4)
10235:									mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
10240:								End If
10245:							End If
10250:							If vtDirf(pnIndLin, 1) > 0 And RendFer > 0 And vtDirf(pnIndLin, 4) > 0 Then
10255:								If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
10260:									vtDirfGlo(pnIndLin, 4) = vtDirfGlo(pnIndLin, 4) + vtDirf(pnIndLin, 4)
10265:									mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
10270:								End If
10275:							End If
10280:							If vtDirf(pnIndLin, 1) > 0 And RendPL > 0 And vtDirf(pnIndLin, 4) > 0 Then
10285:								If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
10290:									vtDirfGlo(pnIndLin, 4) = vtDirfGlo(pnIndLin, 4) + vtDirf(pnIndLin, 4)
10295:									mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
10300:								End If
10305:							End If
								
10310:							If vtDirf(pnIndLin, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
10315:								vtDirfGlo(pnIndLin, 4) = vtDirf(pnIndLin, 4)
10320:							End If
								
10325:							If vtDirf(pnIndLin, 11) > 0 And vtDirf(pnIndLin, 4) > 0 Then
10330:								vtDirfGlo(pnIndLin, 14) = vtDirfGlo(pnIndLin, 14) + vtDirf(pnIndLin, 4)
10335:							End If
								
10340:							If vtDirf(pnIndLin, 31) > 0 And vtDirf(pnIndLin, 34) > 0 Then
10345:								vtDirfGlo(pnIndLin, 34) = vtDirf(pnIndLin, 34)
10350:							End If
10355:						Else
10360:							If vtDirf(pnIndLin, 4) > 0 Then
10365:								vtDirfGlo(pnIndLin, 4) = vtDirf(pnIndLin, 4)
10370:							End If
10375:						End If
							
10380:						vtDirf(pnIndLin, 1) = 0 
10385:						vtDirf(pnIndLin, 2) = 0 
10390:						vtDirf(pnIndLin, 3) = 0 
10395:						vtDirf(pnIndLin, 4) = 0 
10400:						vtDirf(pnIndLin, 5) = 0 
10405:						vtDirf(pnIndLin, 6) = 0 
10410:						vtDirf(pnIndLin, 7) = 0 
10415:						vtDirf(pnIndLin, 11) = 0 
10420:						vtDirf(pnIndLin, 14) = 0 
10425:						vtDirf(pnIndLin, 16) = 0 
10430:						vtDirf(pnIndLin, 21) = 0 
10435:						vtDirf(pnIndLin, 22) = 0 
10440:						vtDirf(pnIndLin, 23) = 0 
10445:						vtDirf(pnIndLin, 24) = 0 
10450:						vtDirf(pnIndLin, 25) = 0 
10455:						vtDirf(pnIndLin, 26) = 0 
10460:						vtDirf(pnIndLin, 27) = 0 
10465:						vtDirf(pnIndLin, 28) = 0 
10470:						vtDirf(pnIndLin, 29) = 0 
10475:						vtDirf(pnIndLin, 30) = 0 
10480:						vtDirf(pnIndLin, 31) = 0 
10485:						vtDirf(pnIndLin, 32) = 0 
10490:						vtDirf(pnIndLin, 33) = 0 
10495:						vtDirf(pnIndLin, 34) = 0 
10500:						vtDirf(pnIndLin, 35) = 0 
10505:						vtDirf(pnIndLin, 36) = 0 
10510:						vtDirf(pnIndLin, 37) = 0 
10515:						vtDirf(pnIndLin, 38) = 0 
10520:						vtDirf(pnIndLin, 39) = 0 
10525:						vtDirf(pnIndLin, 40) = 0 
10530:						For pnIndCol = 41 To 260 
10535:							vtDirf(pnIndLin, pnIndCol) = 0 
10540:						Next pnIndCol
10545:					Next pnIndLin
10550:					vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
10555:					vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
10560:					DedTotINSS = 0 
10565:					DedParcINSS = 0 
10570:					RendSal = 0 
10575:					RendFer = 0 
10580:					RendPL = 0 
10585:					fGrvDirfCol = 0 
10590:					Exit Function
10595:				End If
10600:			End If
10605:		End If
10610:	End If
		
10615:	For pnIndLin = 1 To 12 
10620:		If vtDedINSS(1, pnIndLin) >= 0 Then
10625:			vtDirfGlo(pnIndLin, 5) = vtDirfGlo(pnIndLin, 5) + vtDedINSS(1, pnIndLin)
10630:		Else
10635:			vtDirfGlo(pnIndLin, 5) = vtDirfGlo(pnIndLin, 5) + vtDedINSS(2, pnIndLin)
10640:		End If
10645:	Next pnIndLin
		
10650:	For pnIndLin = 1 To 12 
10655:		vtDedINSS(1, pnIndLin) = 0 
10660:		vtDedINSS(2, pnIndLin) = 0 
10665:	Next pnIndLin
		
10670:	mesAntSal = 0 
10675:	mesAntFer = 0 
10680:	mesAntPL = 0 
		
10685:	mesAntSalDD = 0 
10690:	mesAntFerDD = 0 
10695:	mesAntPLDD = 0 
10700:	mes13SalDD = 0 
		
10705:	For pnIndLin = 1 To 13 
10710:		If vtDirfGlo(pnIndLin, 16) > 0 Then
10715:			If vtDirfGlo(pnIndLin, 11) > 0 Then
10720:				vtDirfGlo(pnIndLin, 6) = vtDirfGlo(pnIndLin, 6) - vtDirfGlo(pnIndLin, 11)
10725:				If vtDirfGlo(pnIndLin, 6) < 0 Then
10730:					vtDirfGlo(pnIndLin, 6) = 0 
10735:				End If
10740:				vtDirfGlo(pnIndLin, 6) = VBLibrary.VB6Methods.Format6(vtDirfGlo(pnIndLin, 6), "#,##0.00", 0, 0)
10745:			End If
10750:		End If
10755:	Next pnIndLin
		
10760:	If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
			
10765:		For pnIndLin = 1 To 13 
10770:			If vtDirfGlo(pnIndLin, 1) < 0 Then
10775:				vtDirfGlo(pnIndLin, 1) = 0 
10780:			End If
10785:			If vtDirfGlo(pnIndLin, 2) < 0 Then
10790:				vtDirfGlo(pnIndLin, 2) = 0 
10795:			End If
10800:			If vtDirfGlo(pnIndLin, 3) < 0 Then
10805:				vtDirfGlo(pnIndLin, 3) = 0 
10810:			End If
10815:			If vtDirfGlo(pnIndLin, 4) < 0 Then
10820:				vtDirfGlo(pnIndLin, 4) = 0 
10825:			End If
10830:			If vtDirfGlo(pnIndLin, 5) < 0 Then
10835:				vtDirfGlo(pnIndLin, 5) = 0 
10840:			End If
10845:			If vtDirfGlo(pnIndLin, 6) < 0 Then
10850:				vtDirfGlo(pnIndLin, 6) = 0 
10855:			End If
10860:			If vtDirfGlo(pnIndLin, 7) < 0 Then
10865:				vtDirfGlo(pnIndLin, 7) = 0 
10870:			End If
10875:			If vtDirfGlo(pnIndLin, 11) < 0 Then
10880:				vtDirfGlo(pnIndLin, 11) = 0 
10885:			End If
10890:			If vtDirfGlo(pnIndLin, 14) < 0 Then
10895:				vtDirfGlo(pnIndLin, 14) = 0 
10900:			End If
10905:			If vtDirfGlo(pnIndLin, 16) < 0 Then
10910:				vtDirfGlo(pnIndLin, 16) = 0 
10915:			End If
10920:			If vtDirfGlo(pnIndLin, 21) < 0 Then
10925:				vtDirfGlo(pnIndLin, 21) = 0 
10930:			End If
10935:			If vtDirfGlo(pnIndLin, 22) < 0 Then
10940:				vtDirfGlo(pnIndLin, 22) = 0 
10945:			End If
10950:			If vtDirfGlo(pnIndLin, 23) < 0 Then
10955:				vtDirfGlo(pnIndLin, 23) = 0 
10960:			End If
10965:			If vtDirfGlo(pnIndLin, 24) < 0 Then
10970:				vtDirfGlo(pnIndLin, 24) = 0 
10975:			End If
10980:			If vtDirfGlo(pnIndLin, 25) < 0 Then
10985:				vtDirfGlo(pnIndLin, 25) = 0 
10990:			End If
10995:			If vtDirfGlo(pnIndLin, 26) < 0 Then
11000:				vtDirfGlo(pnIndLin, 26) = 0 
11005:			End If
11010:			If vtDirfGlo(pnIndLin, 27) < 0 Then
11015:				vtDirfGlo(pnIndLin, 27) = 0 
11020:			End If
11025:			If vtDirfGlo(pnIndLin, 28) < 0 Then
11030:				vtDirfGlo(pnIndLin, 28) = 0 
11035:			End If
11040:			If vtDirfGlo(pnIndLin, 29) < 0 Then
11045:				vtDirfGlo(pnIndLin, 29) = 0 
11050:			End If
11055:			If vtDirfGlo(pnIndLin, 30) < 0 Then
11060:				vtDirfGlo(pnIndLin, 30) = 0 
11065:			End If
11070:			If vtDirfGlo(pnIndLin, 31) < 0 Then
11075:				vtDirfGlo(pnIndLin, 31) = 0 
11080:			End If
11085:			If vtDirfGlo(pnIndLin, 32) < 0 Then
11090:				vtDirfGlo(pnIndLin, 32) = 0 
11095:			End If
11100:			If vtDirfGlo(pnIndLin, 33) < 0 Then
11105:				vtDirfGlo(pnIndLin, 33) = 0 
11110:			End If
11115:			If vtDirfGlo(pnIndLin, 34) < 0 Then
11120:				vtDirfGlo(pnIndLin, 34) = 0 
11125:			End If
11130:			If vtDirfGlo(pnIndLin, 35) < 0 Then
11135:				vtDirfGlo(pnIndLin, 35) = 0 
11140:			End If
11145:			If vtDirfGlo(pnIndLin, 36) < 0 Then
11150:				vtDirfGlo(pnIndLin, 36) = 0 
11155:			End If
11160:			If vtDirfGlo(pnIndLin, 37) < 0 Then
11165:				vtDirfGlo(pnIndLin, 37) = 0 
11170:			End If
11175:			If vtDirfGlo(pnIndLin, 38) < 0 Then
11180:				vtDirfGlo(pnIndLin, 38) = 0 
11185:			End If
11190:			If vtDirfGlo(pnIndLin, 39) < 0 Then
11195:				vtDirfGlo(pnIndLin, 39) = 0 
11200:			End If
11205:			If vtDirfGlo(pnIndLin, 40) < 0 Then
11210:				vtDirfGlo(pnIndLin, 40) = 0 
11215:			End If
11220:			For pnIndCol = 51 To 260 
11225:				If vtDirfGlo(pnIndLin, pnIndCol) < 0 Then
11230:					vtDirfGlo(pnIndLin, pnIndCol) = 0 
11235:				End If
11240:			Next pnIndCol
11245:		Next pnIndLin
11250:	Else
			
11255:		For pnIndLin = 1 To 13 
11260:			If vtDirfGlo(pnIndLin, 1) <= 0 Then
11265:				vtDirfGlo(pnIndLin, 1) = 0 
11270:				vtDirfGlo(pnIndLin, 2) = 0 
11275:				vtDirfGlo(pnIndLin, 3) = 0 
11280:				vtDirfGlo(pnIndLin, 4) = 0 
11285:				vtDirfGlo(pnIndLin, 5) = 0 
11290:				vtDirfGlo(pnIndLin, 6) = 0 
11295:				vtDirfGlo(pnIndLin, 7) = 0 
11300:				If vtDirfGlo(pnIndLin, 11) <= 0 Then
11305:					vtDirfGlo(pnIndLin, 11) = 0 
11310:					vtDirfGlo(pnIndLin, 14) = 0 
11315:					vtDirfGlo(pnIndLin, 16) = 0 
11320:				End If
11325:			End If
11330:			If vtDirfGlo(pnIndLin, 21) < 0 Then
11335:				vtDirfGlo(pnIndLin, 21) = 0 
11340:			End If
11345:			If vtDirfGlo(pnIndLin, 22) < 0 Then
11350:				vtDirfGlo(pnIndLin, 22) = 0 
11355:			End If
11360:			If vtDirfGlo(pnIndLin, 23) < 0 Then
11365:				vtDirfGlo(pnIndLin, 23) = 0 
11370:			End If
11375:			If vtDirfGlo(pnIndLin, 24) < 0 Then
11380:				vtDirfGlo(pnIndLin, 24) = 0 
11385:			End If
11390:			If vtDirfGlo(pnIndLin, 25) < 0 Then
11395:				vtDirfGlo(pnIndLin, 25) = 0 
11400:			End If
11405:			If vtDirfGlo(pnIndLin, 26) < 0 Then
11410:				vtDirfGlo(pnIndLin, 26) = 0 
11415:			End If
11420:			If vtDirfGlo(pnIndLin, 27) < 0 Then
11425:				vtDirfGlo(pnIndLin, 27) = 0 
11430:			End If
11435:			If vtDirfGlo(pnIndLin, 28) < 0 Then
11440:				vtDirfGlo(pnIndLin, 28) = 0 
11445:			End If
11450:			If vtDirfGlo(pnIndLin, 29) < 0 Then
11455:				vtDirfGlo(pnIndLin, 29) = 0 
11460:			End If
11465:			If vtDirfGlo(pnIndLin, 30) < 0 Then
11470:				vtDirfGlo(pnIndLin, 30) = 0 
11475:			End If
11480:			If vtDirfGlo(pnIndLin, 31) < 0 Then
11485:				vtDirfGlo(pnIndLin, 31) = 0 
11490:			End If
11495:			If vtDirfGlo(pnIndLin, 32) < 0 Then
11500:				vtDirfGlo(pnIndLin, 32) = 0 
11505:			End If
11510:			If vtDirfGlo(pnIndLin, 33) < 0 Then
11515:				vtDirfGlo(pnIndLin, 33) = 0 
11520:			End If
11525:			If vtDirfGlo(pnIndLin, 34) < 0 Then
11530:				vtDirfGlo(pnIndLin, 34) = 0 
11535:			End If
11540:			If vtDirfGlo(pnIndLin, 35) < 0 Then
11545:				vtDirfGlo(pnIndLin, 35) = 0 
11550:			End If
11555:			If vtDirfGlo(pnIndLin, 36) < 0 Then
11560:				vtDirfGlo(pnIndLin, 36) = 0 
11565:			End If
11570:			If vtDirfGlo(pnIndLin, 37) < 0 Then
11575:				vtDirfGlo(pnIndLin, 37) = 0 
11580:			End If
11585:			If vtDirfGlo(pnIndLin, 38) < 0 Then
11590:				vtDirfGlo(pnIndLin, 38) = 0 
11595:			End If
11600:			If vtDirfGlo(pnIndLin, 39) < 0 Then
11605:				vtDirfGlo(pnIndLin, 39) = 0 
11610:			End If
11615:			If vtDirfGlo(pnIndLin, 40) < 0 Then
11620:				vtDirfGlo(pnIndLin, 40) = 0 
11625:			End If
11630:			For pnIndCol = 51 To 260 
11635:				If vtDirfGlo(pnIndLin, pnIndCol) < 0 Then
11640:					vtDirfGlo(pnIndLin, pnIndCol) = 0 
11645:				End If
11650:			Next pnIndCol
11655:		Next pnIndLin
11660:	End If
		
11665:	For pnIndLin = 1 To 13 
11670:		For pnIndCol = 1 To 7 
11675:			vtDirfGlo(14, pnIndCol) = vtDirfGlo(14, pnIndCol) + vtDirfGlo(pnIndLin, pnIndCol)
11680:		Next pnIndCol
11685:		vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(pnIndLin, 11)
11690:		vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(pnIndLin, 14)
11695:		vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(pnIndLin, 16)
11700:		vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(pnIndLin, 21)
11705:		vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(pnIndLin, 22)
11710:		vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(pnIndLin, 23)
11715:		vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(pnIndLin, 24)
11720:		vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(pnIndLin, 25)
11725:		vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(pnIndLin, 26)
11730:		vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(pnIndLin, 27)
11735:		vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(pnIndLin, 28)
11740:		vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(pnIndLin, 29)
11745:		vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(pnIndLin, 30)
11750:		vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(pnIndLin, 31)
11755:		vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(pnIndLin, 32)
11760:		vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(pnIndLin, 33)
11765:		vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(pnIndLin, 34)
11770:		vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(pnIndLin, 35)
11775:		vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(pnIndLin, 36)
11780:		vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(pnIndLin, 37)
11785:		vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(pnIndLin, 38)
11790:		vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(pnIndLin, 39)
11795:		vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(pnIndLin, 40)
			
11800:		For pnIndCol = 51 To 260 
11805:			vtDirfGlo(14, pnIndCol) = vtDirfGlo(14, pnIndCol) + vtDirfGlo(pnIndLin, pnIndCol)
11810:		Next pnIndCol
11815:	Next pnIndLin
		
11820:	If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
11825:		For pnIndLin = 1 To 14 
11830:			vtDirfGlo(pnIndLin, 22) = 0 
11835:		Next pnIndLin
11840:	End If
		
11845:	If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
11850:		For pnIndLin = 1 To 14 
11855:			vtDirfGlo(pnIndLin, 26) = 0 
11860:		Next pnIndLin
11865:	End If
		
11870:	If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
11875:		For pnIndLin = 1 To 14 
11880:			vtDirfGlo(pnIndLin, 27) = 0 
11885:		Next pnIndLin
11890:	End If
		
11895:	If chkTratamOutrRendIsentos.Value = 1 Then
			' Column 28 takes the annual minimum rule only when chkTratamOutrRendIsentos is
			' ticked, while columns 22, 26 and 27 always do. The test reads the row 14 yearly
			' total, which is built from already floored months, and clears the column in all 14
			' rows. With a minimum of 6,000.00, a yearly 5,999.99 is reported as 0 in every month
			' and in the total. These clearings run before TotRendIsentos sums row 14 columns 21
			' to 40, so a column dropped here can no longer cause the group to be written.
			If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
				' Row 14 here is the sum of rows 1 to 13 after each was floored at zero, so months
				' 3 and 8 at 2,500.00 each give 5,000.00, and under a minimum of 6,000.00 both
				' months and the total become 0.
				For pnIndLin = 1 To 14 
					vtDirfGlo(pnIndLin, 28) = 0 
				Next pnIndLin
			End If
		End If
		
11920:	TotRendIsentos = 0 
11925:	For pnIndCol = 1 To 10 
11930:		TotRendIsentos = TotRendIsentos + vtDirfGlo(14, pnIndCol + 20)
11935:	Next pnIndCol
11940:	For pnIndCol = 1 To 10 
11945:		TotRendIsentos = TotRendIsentos + vtDirfGlo(14, pnIndCol + 30)
11950:	Next pnIndCol
11955:	If codRetAnt = "0561" Then
			' Quando o rendimento Sal,Desp. Viag., 13.Sal. e PL ultrapassar o valor anual minimo,
			' deve ser enviado o cadastro da matriz mesmo sem retencao de I.R.
11960:		If vtDirfGlo(14, 3) > 0 Then
11965:			GoTo GravaGlo
11970:		End If
11975:		If chkExigSusp.Value = 0 Then
11980:			If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
11985:				GoTo GravaGlo
11990:			End If
11995:			If chkTratamAbono.Value = 1 Then 
12000:				If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
12005:					GoTo GravaGlo
12010:				Else
12015:					GoTo LimpGlo
12020:				End If
12025:			Else
12030:				If TotRendIsentos <> 0 Then
12035:					GoTo GravaGlo
12040:				Else
12045:					GoTo LimpGlo
12050:				End If
12055:			End If
12060:		Else
12065:			If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then
12070:				GoTo GravaGlo
12075:			End If
12080:			If vtDirfGlo(14, 11) > 0 Then
12085:				GoTo GravaGlo
12090:			End If
12095:			GoTo LimpGlo
12100:		End If
12105:	ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
			' Quando o rendimento Bruto E.Circulacao, Indenizacao Direitos, Trib.Exclusiva e PL ultrapassar
			' o teto informado deve ser enviado o CADASTRO DA MATRIZ, mesmo sem retencao de I.R.
12110:		If vtDirfGlo(14, 3) > 0 Then
12115:			GoTo GravaGlo
12120:		End If
12125:		If chkExigSusp.Value = 0 Then
12130:			If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
12135:				GoTo GravaGlo
12140:			End If
12145:			If TotRendIsentos <> 0 Then
12150:				GoTo GravaGlo
12155:			Else
12160:				GoTo LimpGlo
12165:			End If
12170:		Else
12175:			If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then
12180:				GoTo GravaGlo
12185:			End If
12190:			If vtDirfGlo(14, 11) > 0 Then
12195:				GoTo GravaGlo
12200:			End If
12205:			GoTo LimpGlo
12210:		End If
12215:	Else
12220:		If vtDirfGlo(14, 3) > 0 Then
12225:			GoTo GravaGlo
12230:		End If
12235:		If vtDirfGlo(14, 1) > 0 Then
12240:			GoTo GravaGlo
12245:		End If
12250:		If TotRendIsentos <> 0 Then
12255:			GoTo GravaGlo
12260:		Else
12265:			GoTo LimpGlo
12270:		End If
12275:	End If
		
12280:
' This point is reached when the retention code calls for a record. For 0561 that means column 3
' above zero, column 1 at or above the annual minimum, or a nonzero exempt total. With
' chkTratamAbono set, that exempt total must also exceed column 23, so 500.00 exempt that is all
' in column 23 is not written. With chkExigSusp set, 0561 instead needs column 1 plus column 11 at
' or above the minimum, or any positive column 11. For 0588 and 3208 the same tests run against
' txVal and need strictly more. Other codes need a positive column 1 or 3, or a nonzero exempt
' total. With chkExigSusp set, columns 1 to 7 and 21 to 260 are cleared in rows 1 to 13 only,
' leaving row 14 and columns 11, 14 and 16 as they are. A group with an empty identifier is never
' written. vtDirfAux is cleared before fGravaRegDirf, and if fGravaRegDirf fails the function
' returns -1 without starting the next group.
GravaGlo:
12285:	If chkExigSusp.Value = 1 Then
12290:		For pnIndLin = 1 To 13 
12295:			vtDirfGlo(pnIndLin, 1) = 0 
12300:			vtDirfGlo(pnIndLin, 2) = 0 
12305:			vtDirfGlo(pnIndLin, 3) = 0 
12310:			vtDirfGlo(pnIndLin, 4) = 0 
12315:			vtDirfGlo(pnIndLin, 5) = 0 
12320:			vtDirfGlo(pnIndLin, 6) = 0 
12325:			vtDirfGlo(pnIndLin, 7) = 0 
12330:			vtDirfGlo(pnIndLin, 21) = 0 
12335:			vtDirfGlo(pnIndLin, 22) = 0 
12340:			vtDirfGlo(pnIndLin, 23) = 0 
12345:			vtDirfGlo(pnIndLin, 24) = 0 
12350:			vtDirfGlo(pnIndLin, 25) = 0 
12355:			vtDirfGlo(pnIndLin, 26) = 0 
12360:			vtDirfGlo(pnIndLin, 27) = 0 
12365:			vtDirfGlo(pnIndLin, 28) = 0 
12370:			vtDirfGlo(pnIndLin, 29) = 0 
12375:			vtDirfGlo(pnIndLin, 30) = 0 
12380:			vtDirfGlo(pnIndLin, 31) = 0 
12385:			vtDirfGlo(pnIndLin, 32) = 0 
12390:			vtDirfGlo(pnIndLin, 33) = 0 
12395:			vtDirfGlo(pnIndLin, 34) = 0 
12400:			vtDirfGlo(pnIndLin, 35) = 0 
12405:			vtDirfGlo(pnIndLin, 36) = 0 
12410:			vtDirfGlo(pnIndLin, 37) = 0 
12415:			vtDirfGlo(pnIndLin, 38) = 0 
12420:			vtDirfGlo(pnIndLin, 39) = 0 
12425:			vtDirfGlo(pnIndLin, 40) = 0 
12430:			For pnIndCol = 41 To 260 
12435:				vtDirfGlo(pnIndLin, pnIndCol) = 0 
12440:			Next pnIndCol
12445:		Next pnIndLin
12450:	End If
		
12455:	If identifAnt = "" Then
12460:		GoTo LimpGlo
12465:	End If
		
12470:	For pnIndLin = 1 To 14 
12475:		For pnIndCol = 1 To 260 
12480:			vtDirfAux(pnIndLin, pnIndCol) = 0 
12485:		Next pnIndCol
12490:	Next pnIndLin
		
12495:	If Not fGravaRegDirf(pTpPess) Then
12500:		VBLibrary.VB6Methods.MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.Critical, "Erro Geração DIRF")
12505:		fGrvDirfCol = -1
12510:		Exit Function
12515:	End If
		
12520:	VBLibrary.VB6Methods.DoEvents6()
12525:
' pPtGrv = 1 only closes the previous group: it leaves here returning 0, the default of an
' unassigned Short, and starts no group from the current record. Any other path makes the current
' record's branch, code, person, name and identifier the previous ones. It then clears all 14 rows
' and 260 columns of vtDirfGlo before seeding them from vtDirf, using the same column 4 rules as
' the adding step. Clearing must come first, or the old totals would carry into the new taxpayer.
' The month trackers were reset when the group closed, so the first month of the new group always
' counts. vtDirf, the INSS month sums and the income flags are reset only after the seed is taken.
LimpGlo: 
12530:	If pPtGrv = 1 Then
12535:		Exit Function
12540:	End If
		
12545:	filialAnt = filialAtu
12550:	codRetAnt = dsethea.Fields("tppCodRetencao").Value 
12555:	codPesAnt = dsethea.Fields("fihCodPessoa").Value 
12560:	nomeAnt = dsethea.Fields("mteNomeExtenso").Value 
12565:	matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value 
		
12570:	If pTpPess = 1 Then
12575:		If IsDbNull(dsethea.Fields("pfiCPFNumeroDigito").Value ) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value ) = "" Then
12580:			identifAnt = ""
12585:		Else
12590:			identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value 
12595:		End If
12600:	Else
12605:		If IsDbNull(dsethea.Fields("pjuCGCCompleto").Value ) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value ) = "" Then
12610:			identifAnt = ""
12615:		Else
12620:			identifAnt = dsethea.Fields("pjuCGCCompleto").Value 
12625:		End If
12630:	End If
		
12635:	identifAtu = identifAnt
		
12640:	For pnIndLin = 1 To 14 
12645:		For pnIndCol = 1 To 260 
12650:			vtDirfGlo(pnIndLin, pnIndCol) = 0 
12655:		Next pnIndCol
12660:	Next pnIndLin
		
12665:	For pnIndLin = 1 To 13 
			
12670:		For pnIndCol = 1 To 3 
12675:			vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
12680:		Next pnIndCol
			
12685:		For pnIndCol = 5 To 7 
12690:			vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
12695:		Next pnIndCol
			
12700:		vtDirfGlo(pnIndLin, 11) = vtDirfGlo(pnIndLin, 11) + vtDirf(pnIndLin, 11)
			
12705:		vtDirfGlo(pnIndLin, 16) = vtDirfGlo(pnIndLin, 16) + vtDirf(pnIndLin, 16)
			
12710:		For pnIndCol = 21 To 30 
12715:			vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
12720:		Next pnIndCol
			
12725:		For pnIndCol = 31 To 40 
12730:			vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
12735:		Next pnIndCol
			
12740:		For pnIndCol = 131 To 161 
12745:			vtDirfGlo(pnIndLin, pnIndCol) = vtDirfGlo(pnIndLin, pnIndCol) + vtDirf(pnIndLin, pnIndCol)
12750:		Next pnIndCol
			
12755:		If pnIndLin < 13 Then
12760:			If vtDirf(pnIndLin, 1) > 0 And RendSal > 0 And vtDirf(pnIndLin, 4) > 0 Then
12765:				If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
12770:					vtDirfGlo(pnIndLin, 4) = vtDirfGlo(pnIndLin, 4) + vtDirf(pnIndLin, 4)
12775:					mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
12780:				End If
12785:			End If
12790:			If vtDirf(pnIndLin, 1) > 0 And RendFer > 0 And vtDirf(pnIndLin, 4) > 0 Then
12795:				If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
12800:					vtDirfGlo(pnIndLin, 4) = vtDirfGlo(pnIndLin, 4) + vtDirf(pnIndLin, 4)
12805:					mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
12810:				End If
12815:			End If
12820:			If vtDirf(pnIndLin, 1) > 0 And RendPL > 0 And vtDirf(pnIndLin, 4) > 0 Then
12825:				If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
12830:					vtDirfGlo(pnIndLin, 4) = vtDirfGlo(pnIndLin, 4) + vtDirf(pnIndLin, 4)
12835:					mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
12840:				End If
12845:			End If
				
12850:			If vtDirf(pnIndLin, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
12855:				vtDirfGlo(pnIndLin, 4) = vtDirf(pnIndLin, 4)
12860:			End If
				
12865:			If vtDirf(pnIndLin, 11) > 0 And vtDirf(pnIndLin, 4) > 0 Then
12870:				vtDirfGlo(pnIndLin, 14) = vtDirfGlo(pnIndLin, 14) + vtDirf(pnIndLin, 4)
12875:			End If
				
12880:			If vtDirf(pnIndLin, 31) > 0 And vtDirf(pnIndLin, 34) > 0 Then
12885:				vtDirfGlo(pnIndLin, 34) = vtDirf(pnIndLin, 34)
12890:			End If
12895:		Else
12900:			If vtDirf(pnIndLin, 4) > 0 Then
12905:				vtDirfGlo(pnIndLin, 4) = vtDirf(pnIndLin, 4)
12910:			End If
12915:		End If
			
12920:		vtDirf(pnIndLin, 1) = 0 
12925:		vtDirf(pnIndLin, 2) = 0 
12930:		vtDirf(pnIndLin, 3) = 0 
12935:		vtDirf(pnIndLin, 4) = 0 
12940:		vtDirf(pnIndLin, 5) = 0 
12945:		vtDirf(pnIndLin, 6) = 0 
12950:		vtDirf(pnIndLin, 7) = 0 
12955:		vtDirf(pnIndLin, 11) = 0 
12960:		vtDirf(pnIndLin, 14) = 0 
12965:		vtDirf(pnIndLin, 16) = 0 
12970:		vtDirf(pnIndLin, 21) = 0 
12975:		vtDirf(pnIndLin, 22) = 0 
12980:		vtDirf(pnIndLin, 23) = 0 
12985:		vtDirf(pnIndLin, 24) = 0 
12990:		vtDirf(pnIndLin, 25) = 0 
12995:		vtDirf(pnIndLin, 26) = 0 
13000:		vtDirf(pnIndLin, 27) = 0 
13005:		vtDirf(pnIndLin, 28) = 0 
13010:		vtDirf(pnIndLin, 29) = 0 
13015:		vtDirf(pnIndLin, 30) = 0 
13020:		vtDirf(pnIndLin, 31) = 0 
13025:		vtDirf(pnIndLin, 32) = 0 
13030:		vtDirf(pnIndLin, 33) = 0 
13035:		vtDirf(pnIndLin, 34) = 0 
13040:		vtDirf(pnIndLin, 35) = 0 
13045:		vtDirf(pnIndLin, 36) = 0 
13050:		vtDirf(pnIndLin, 37) = 0 
13055:		vtDirf(pnIndLin, 38) = 0 
13060:		vtDirf(pnIndLin, 39) = 0 
13065:		vtDirf(pnIndLin, 40) = 0 
13070:		For pnIndCol = 41 To 260 
13075:			vtDirf(pnIndLin, pnIndCol) = 0 
13080:		Next pnIndCol
13085:	Next pnIndLin
13090:	vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
13095:	vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
13100:	DedTotINSS = 0 
13105:	DedParcINSS = 0 
13110:	RendSal = 0 
13115:	RendFer = 0 
13120:	RendPL = 0 
		
13125:	fGrvDirfCol = 0 
13130:
' The error handler resumes here, so the -1 it set is what the caller receives.
ProximoReg: 
13135:	Exit Function
		
13140:
' Erl is the last numbered label passed, so the message names the step that failed. Resume
' ProximoReg leaves with -1. Changes to vtDirf, vtDirfGlo and the previous group keys made before
' the failure are not rolled back.
TrataErro: 
13145:	Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0 , "Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & "Lin.: " & Erl)
13150:	fGrvDirfCol = -1
13155:	Resume ProximoReg
		Resume
		
	End Function
End Class
