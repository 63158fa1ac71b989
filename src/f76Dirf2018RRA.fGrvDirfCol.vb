' Builds the per-payee annual figures of a DIRF beneficiary record by merging consecutive rows of
' the dsethea recordset, and writes the finished record through fGravaRegDirf whenever the payee
' changes. The caller's loop and the routine that fills vtDirf share form-level state with it:
' vtDirf, vtDirfGlo, vtDedINSS, the RendSal/RendFer/RendPL flags, the mesAnt* month markers and
' the *Ant keys of the previous row. A row with the same branch, retention code and CPF/CNPJ as
' the previous one is folded into vtDirfGlo. Any other row first closes the previous payee: it
' adjusts, clamps and totals the figures, decides whether to write them, and then starts new
' totals from the current row. A close with an empty identifAnt writes nothing and only moves the
' keys forward.
Option Strict Off
Option Explicit On

Partial Friend Class f76Dirf2018RRA
	Inherits VBLibrary.VB6Form

	''' <summary>
	''' pPtGrv = 0 means a recordset row is being processed; 1 closes the last payee and skips
	''' re-seeding from dsethea. pTpPess = 1 reads the CPF field, and any other value reads the CNPJ
	''' field. The function returns 0 after merging or re-seeding, and -1 when fGravaRegDirf fails
	''' or an error is trapped. vtDirf rows 1 to 13 are months and 13 is the extra month; vtDirfGlo
	''' row 14 holds the year totals. Column 4 is counted once per payment month for each income
	''' kind, tracked through mesAntSal, mesAntFer and mesAntPL. Example: two January rows with
	''' vtDirf(1,4) = 150 and RendSal &gt; 0 add 150 on the first row, while the second row finds
	''' mesAntSal = 1 and adds nothing.
	''' </summary>
	Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
10000:	'***************************************************************************
		'* Esta funcao grava informações de uma Filial/CPF no arquivo texto        *
		'* de geracao da DIRF, registro "Informações do Beneficiário                *
		'***************************************************************************

10005:
10010:		On Error GoTo L4
10015:		Dim W_Cont, W_Cont1 As Short
10020:		If pPtGrv = 0 Then
10025:			If opRegRec(0).Value Then
10030:				filialAtu = ((dsethea.Fields("fihNroFilial").Value))
10035:			Else
10040:				filialAtu = (vtRegRec((dsethea.Fields("fihNroFilial").Value)))
10045:			End If 
10050:			If pTpPess = 1 Then
10055:				If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
10060:					identifAtu = ""
10065:				Else
10070:					identifAtu = (dsethea.Fields("pfiCPFNumeroDigito").Value)
10075:				End If 
10080:			Else
10085:				If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
10090:					identifAtu = ""
10095:				Else
10100:					identifAtu = (dsethea.Fields("pjuCGCCompleto").Value)
10105:				End If 
10110:			End If 
10115:			If filialAtu = filialAnt Then
10120:				If (dsethea.Fields("tppCodRetencao").Value) = codRetAnt Then '* modificação DIRF 2013 (REDMINE850)
					'* modificação DIRF 2007
10125:				If identifAtu = identifAnt Then
10130:					For W_Cont = 1 To 13
10135:						For W_Cont1 = 1 To 3
10140:							vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
10145:						Next 
10150:						For W_Cont1 = 5 To 7
10155:							vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
10160:						Next 
10165:						vtDirfGlo(W_Cont, 11) = vtDirfGlo(W_Cont, 11) + vtDirf(W_Cont, 11)
10170:						vtDirfGlo(W_Cont, 16) = vtDirfGlo(W_Cont, 16) + vtDirf(W_Cont, 16)
10175:						For W_Cont1 = 21 To 30
10180:							vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
10185:						Next 
10190:						For W_Cont1 = 31 To 40
10195:							vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
10200:						Next 
10205:						For W_Cont1 = 51 To 120
10210:							vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
10215:						Next 
10220:						For W_Cont1 = 131 To 161
10225:							vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
10230:						Next 
10235:						For W_Cont1 = 170 To 260
10240:							vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
10245:						Next 
10250:						If W_Cont < 13 Then
10255:							If (vtDirf(W_Cont, 1) > 0) And (RendSal > 0) And (vtDirf(W_Cont, 4) > 0) Then
10260:								If Month((dsethea.Fields("fihDataPagto").Value)) <> mesAntSal Then
10265:									vtDirfGlo(W_Cont, 4) = vtDirfGlo(W_Cont, 4) + vtDirf(W_Cont, 4)
10270:									mesAntSal = Month((dsethea.Fields("fihDataPagto").Value))
10275:								End If 
10280:							End If 
10285:							If (vtDirf(W_Cont, 1) > 0) And (RendFer > 0) And (vtDirf(W_Cont, 4) > 0) Then
10290:								If Month((dsethea.Fields("fihDataPagto").Value)) <> mesAntFer Then
10295:									vtDirfGlo(W_Cont, 4) = vtDirfGlo(W_Cont, 4) + vtDirf(W_Cont, 4)
10300:									mesAntFer = Month((dsethea.Fields("fihDataPagto").Value))
10305:								End If 
10310:							End If 
10315:							If (vtDirf(W_Cont, 1) > 0) And (RendPL > 0) And (vtDirf(W_Cont, 4) > 0) Then
10320:								If Month((dsethea.Fields("fihDataPagto").Value)) <> mesAntPL Then
10325:									vtDirfGlo(W_Cont, 4) = vtDirfGlo(W_Cont, 4) + vtDirf(W_Cont, 4)
10330:									mesAntPL = Month((dsethea.Fields("fihDataPagto").Value))
10335:								End If 
10340:							End If 
10345:							If (vtDirf(W_Cont, 4) > 0) And (RendSal = 0) And (RendFer = 0) And (RendPL = 0) Then
10350:								vtDirfGlo(W_Cont, 4) = vtDirf(W_Cont, 4)
10355:							End If 
10360:							If (vtDirf(W_Cont, 11) > 0) And (vtDirf(W_Cont, 4) > 0) Then
10365:								vtDirfGlo(W_Cont, 14) = vtDirfGlo(W_Cont, 14) + vtDirf(W_Cont, 4)
10370:							End If 
10375:							If (vtDirf(W_Cont, 31) > 0) And (vtDirf(W_Cont, 34) > 0) Then
10380:								vtDirfGlo(W_Cont, 34) = vtDirf(W_Cont, 34)
10385:							End If 
10390:						Else
10395:							If (vtDirf(W_Cont, 4) > 0) Then
10400:								vtDirfGlo(W_Cont, 4) = vtDirf(W_Cont, 4)
10405:							End If 
10410:						End If 
10415:						vtDirf(W_Cont, 1) = 0
10420:						vtDirf(W_Cont, 2) = 0
10425:						vtDirf(W_Cont, 3) = 0
10430:						vtDirf(W_Cont, 4) = 0
10435:						vtDirf(W_Cont, 5) = 0
10440:						vtDirf(W_Cont, 6) = 0
10445:						vtDirf(W_Cont, 7) = 0
10450:						vtDirf(W_Cont, 11) = 0
10455:						vtDirf(W_Cont, 14) = 0
10460:						vtDirf(W_Cont, 16) = 0
10465:						vtDirf(W_Cont, 21) = 0
10470:						vtDirf(W_Cont, 22) = 0
10475:						vtDirf(W_Cont, 23) = 0
10480:						vtDirf(W_Cont, 24) = 0
10485:						vtDirf(W_Cont, 25) = 0
10490:						vtDirf(W_Cont, 26) = 0
10495:						vtDirf(W_Cont, 27) = 0
10500:						vtDirf(W_Cont, 28) = 0
10505:						vtDirf(W_Cont, 29) = 0
10510:						vtDirf(W_Cont, 30) = 0
10515:						vtDirf(W_Cont, 31) = 0
10520:						vtDirf(W_Cont, 32) = 0
10525:						vtDirf(W_Cont, 33) = 0
10530:						vtDirf(W_Cont, 34) = 0
10535:						vtDirf(W_Cont, 35) = 0
10540:						vtDirf(W_Cont, 36) = 0
10545:						vtDirf(W_Cont, 37) = 0
10550:						vtDirf(W_Cont, 38) = 0
10555:						vtDirf(W_Cont, 39) = 0
10560:						vtDirf(W_Cont, 40) = 0
10565:						For W_Cont1 = 41 To 260
10570:							vtDirf(W_Cont, W_Cont1) = 0
10575:						Next 
10580:					Next 
10585:					vtDedINSS(1, Month((dsethea.Fields("fihDataPagto").Value))) = vtDedINSS(1, Month((dsethea.Fields("fihDataPagto").Value))) + DedTotINSS
10590:					vtDedINSS(2, Month((dsethea.Fields("fihDataPagto").Value))) = vtDedINSS(2, Month((dsethea.Fields("fihDataPagto").Value))) + DedParcINSS
10595:					DedTotINSS = 0
10600:					DedParcINSS = 0
10605:					RendSal = 0
10610:					RendFer = 0
10615:					RendPL = 0
10620:					fGrvDirfCol = 0
10625:					Exit Function
10630:				End If 
                    'fim modificação DIRF 2007
10635:				End If '* modificação DIRF 2013 (REDMINE850)
10640:			End If 
10645:		End If 
10650:		For W_Cont = 1 To 12
10655:			If vtDedINSS(1, W_Cont) >= 0 Then
10660:				vtDirfGlo(W_Cont, 5) = vtDirfGlo(W_Cont, 5) + vtDedINSS(1, W_Cont)
10665:			Else
10670:				vtDirfGlo(W_Cont, 5) = vtDirfGlo(W_Cont, 5) + vtDedINSS(2, W_Cont)
10675:			End If 
10680:		Next 
10685:		For W_Cont = 1 To 12
10690:			vtDedINSS(1, W_Cont) = 0
10695:			vtDedINSS(2, W_Cont) = 0
10700:		Next 
10705:		mesAntSal = 0
10710:		mesAntFer = 0
10715:		mesAntPL = 0
10720:		mesAntSalDD = 0
10725:		mesAntFerDD = 0
10730:		mesAntPLDD = 0
10735:		mes13SalDD = 0
10740:		For W_Cont = 1 To 13
10745:			If vtDirfGlo(W_Cont, 16) > 0 Then 'trunca Irrf mês a mês
10750:				If vtDirfGlo(W_Cont, 11) > 0 Then '9 remuneração 13o
10755:					vtDirfGlo(W_Cont, 6) = vtDirfGlo(W_Cont, 6) - vtDirfGlo(W_Cont, 11) 'deduc 13o do Irrf
10760:					If vtDirfGlo(W_Cont, 6) < 0 Then
10765:						vtDirfGlo(W_Cont, 6) = 0
10770:					End If 
10775:					vtDirfGlo(W_Cont, 6) = VBLibrary.VB6Methods.Format6((vtDirfGlo(W_Cont, 6)), "#,##0.00", 0, 0)
10780:				End If 
10785:			End If 
10790:		Next 
10795:		If (CR77LibLogin.HSIS.CustomID = "CST0041") Or (CR77LibLogin.HSIS.CustomID = "CST0057") Then
10800:			For W_Cont = 1 To 13
10805:				If vtDirfGlo(W_Cont, 1) < 0 Then
10810:					vtDirfGlo(W_Cont, 1) = 0
10815:				End If 
10820:				If vtDirfGlo(W_Cont, 2) < 0 Then
10825:					vtDirfGlo(W_Cont, 2) = 0
10830:				End If 
10835:				If vtDirfGlo(W_Cont, 3) < 0 Then
10840:					vtDirfGlo(W_Cont, 3) = 0
10845:				End If 
10850:				If vtDirfGlo(W_Cont, 4) < 0 Then
10855:					vtDirfGlo(W_Cont, 4) = 0
10860:				End If 
10865:				If vtDirfGlo(W_Cont, 5) < 0 Then
10870:					vtDirfGlo(W_Cont, 5) = 0
10875:				End If 
10880:				If vtDirfGlo(W_Cont, 6) < 0 Then
10885:					vtDirfGlo(W_Cont, 6) = 0
10890:				End If 
10895:				If vtDirfGlo(W_Cont, 7) < 0 Then
10900:					vtDirfGlo(W_Cont, 7) = 0
10905:				End If 
10910:				If vtDirfGlo(W_Cont, 11) < 0 Then
10915:					vtDirfGlo(W_Cont, 11) = 0
10920:				End If 
10925:				If vtDirfGlo(W_Cont, 14) < 0 Then
10930:					vtDirfGlo(W_Cont, 14) = 0
10935:				End If 
10940:				If vtDirfGlo(W_Cont, 16) < 0 Then
10945:					vtDirfGlo(W_Cont, 16) = 0
10950:				End If 
10955:				If vtDirfGlo(W_Cont, 21) < 0 Then
10960:					vtDirfGlo(W_Cont, 21) = 0
10965:				End If 
10970:				If vtDirfGlo(W_Cont, 22) < 0 Then
10975:					vtDirfGlo(W_Cont, 22) = 0
10980:				End If 
10985:				If vtDirfGlo(W_Cont, 23) < 0 Then
10990:					vtDirfGlo(W_Cont, 23) = 0
10995:				End If 
11000:				If vtDirfGlo(W_Cont, 24) < 0 Then
11005:					vtDirfGlo(W_Cont, 24) = 0
11010:				End If 
11015:				If vtDirfGlo(W_Cont, 25) < 0 Then
11020:					vtDirfGlo(W_Cont, 25) = 0
11025:				End If 
11030:				If vtDirfGlo(W_Cont, 26) < 0 Then
11035:					vtDirfGlo(W_Cont, 26) = 0
11040:				End If 
11045:				If vtDirfGlo(W_Cont, 27) < 0 Then
11050:					vtDirfGlo(W_Cont, 27) = 0
11055:				End If 
11060:				If vtDirfGlo(W_Cont, 28) < 0 Then
11065:					vtDirfGlo(W_Cont, 28) = 0
11070:				End If 
11075:				If vtDirfGlo(W_Cont, 29) < 0 Then
11080:					vtDirfGlo(W_Cont, 29) = 0
11085:				End If 
11090:				If vtDirfGlo(W_Cont, 30) < 0 Then
11095:					vtDirfGlo(W_Cont, 30) = 0
11100:				End If 
11105:				If vtDirfGlo(W_Cont, 31) < 0 Then
11110:					vtDirfGlo(W_Cont, 31) = 0
11115:				End If 
11120:				If vtDirfGlo(W_Cont, 32) < 0 Then
11125:					vtDirfGlo(W_Cont, 32) = 0
11130:				End If 
11135:				If vtDirfGlo(W_Cont, 33) < 0 Then
11140:					vtDirfGlo(W_Cont, 33) = 0
11145:				End If 
11150:				If vtDirfGlo(W_Cont, 34) < 0 Then
11155:					vtDirfGlo(W_Cont, 34) = 0
11160:				End If 
11165:				If vtDirfGlo(W_Cont, 35) < 0 Then
11170:					vtDirfGlo(W_Cont, 35) = 0
11175:				End If 
11180:				If vtDirfGlo(W_Cont, 36) < 0 Then
11185:					vtDirfGlo(W_Cont, 36) = 0
11190:				End If 
11195:				If vtDirfGlo(W_Cont, 37) < 0 Then
11200:					vtDirfGlo(W_Cont, 37) = 0
11205:				End If 
11210:				If vtDirfGlo(W_Cont, 38) < 0 Then
11215:					vtDirfGlo(W_Cont, 38) = 0
11220:				End If 
11225:				If vtDirfGlo(W_Cont, 39) < 0 Then
11230:					vtDirfGlo(W_Cont, 39) = 0
11235:				End If 
11240:				If vtDirfGlo(W_Cont, 40) < 0 Then
11245:					vtDirfGlo(W_Cont, 40) = 0
11250:				End If 
11255:				For W_Cont1 = 51 To 260
11260:					If vtDirfGlo(W_Cont, W_Cont1) < 0 Then
11265:						vtDirfGlo(W_Cont, W_Cont1) = 0
11270:					End If 
11275:				Next 
11280:			Next 
11285:		Else
11290:			For W_Cont = 1 To 13
11295:				If vtDirfGlo(W_Cont, 1) <= 0 Then
11300:					vtDirfGlo(W_Cont, 1) = 0
11305:					vtDirfGlo(W_Cont, 2) = 0
11310:					vtDirfGlo(W_Cont, 3) = 0
11315:					vtDirfGlo(W_Cont, 4) = 0
11320:					vtDirfGlo(W_Cont, 5) = 0
11325:					vtDirfGlo(W_Cont, 6) = 0
11330:					vtDirfGlo(W_Cont, 7) = 0
11335:					If vtDirfGlo(W_Cont, 11) <= 0 Then
11340:						vtDirfGlo(W_Cont, 11) = 0
11345:						vtDirfGlo(W_Cont, 14) = 0
11350:						vtDirfGlo(W_Cont, 16) = 0
11355:					End If 
11360:				End If 
11365:				If vtDirfGlo(W_Cont, 21) < 0 Then
11370:					vtDirfGlo(W_Cont, 21) = 0
11375:				End If 
11380:				If vtDirfGlo(W_Cont, 22) < 0 Then
11385:					vtDirfGlo(W_Cont, 22) = 0
11390:				End If 
11395:				If vtDirfGlo(W_Cont, 23) < 0 Then
11400:					vtDirfGlo(W_Cont, 23) = 0
11405:				End If 
11410:				If vtDirfGlo(W_Cont, 24) < 0 Then
11415:					vtDirfGlo(W_Cont, 24) = 0
11420:				End If 
11425:				If vtDirfGlo(W_Cont, 25) < 0 Then
11430:					vtDirfGlo(W_Cont, 25) = 0
11435:				End If 
11440:				If vtDirfGlo(W_Cont, 26) < 0 Then
11445:					vtDirfGlo(W_Cont, 26) = 0
11450:				End If 
11455:				If vtDirfGlo(W_Cont, 27) < 0 Then
11460:					vtDirfGlo(W_Cont, 27) = 0
11465:				End If 
11470:				If vtDirfGlo(W_Cont, 28) < 0 Then
11475:					vtDirfGlo(W_Cont, 28) = 0
11480:				End If 
11485:				If vtDirfGlo(W_Cont, 29) < 0 Then
11490:					vtDirfGlo(W_Cont, 29) = 0
11495:				End If 
11500:				If vtDirfGlo(W_Cont, 30) < 0 Then
11505:					vtDirfGlo(W_Cont, 30) = 0
11510:				End If 
11515:				If vtDirfGlo(W_Cont, 31) < 0 Then
11520:					vtDirfGlo(W_Cont, 31) = 0
11525:				End If 
11530:				If vtDirfGlo(W_Cont, 32) < 0 Then
11535:					vtDirfGlo(W_Cont, 32) = 0
11540:				End If 
11545:				If vtDirfGlo(W_Cont, 33) < 0 Then
11550:					vtDirfGlo(W_Cont, 33) = 0
11555:				End If 
11560:				If vtDirfGlo(W_Cont, 34) < 0 Then
11565:					vtDirfGlo(W_Cont, 34) = 0
11570:				End If 
11575:				If vtDirfGlo(W_Cont, 35) < 0 Then
11580:					vtDirfGlo(W_Cont, 35) = 0
11585:				End If 
11590:				If vtDirfGlo(W_Cont, 36) < 0 Then
11595:					vtDirfGlo(W_Cont, 36) = 0
11600:				End If 
11605:				If vtDirfGlo(W_Cont, 37) < 0 Then
11610:					vtDirfGlo(W_Cont, 37) = 0
11615:				End If 
11620:				If vtDirfGlo(W_Cont, 38) < 0 Then
11625:					vtDirfGlo(W_Cont, 38) = 0
11630:				End If 
11635:				If vtDirfGlo(W_Cont, 39) < 0 Then
11640:					vtDirfGlo(W_Cont, 39) = 0
11645:				End If 
11650:				If vtDirfGlo(W_Cont, 40) < 0 Then
11655:					vtDirfGlo(W_Cont, 40) = 0
11660:				End If 
11665:				For W_Cont1 = 51 To 260
11670:					If vtDirfGlo(W_Cont, W_Cont1) < 0 Then
11675:						vtDirfGlo(W_Cont, W_Cont1) = 0
11680:					End If 
11685:				Next 
11690:			Next 
11695:		End If 
11700:		For W_Cont = 1 To 13
11705:			For W_Cont1 = 1 To 7
11710:				vtDirfGlo(14, W_Cont1) = vtDirfGlo(14, W_Cont1) + vtDirfGlo(W_Cont, W_Cont1)
11715:			Next 
11720:			vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(W_Cont, 11)
11725:			vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(W_Cont, 14)
11730:			vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(W_Cont, 16)
11735:			vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(W_Cont, 21)
11740:			vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(W_Cont, 22)
11745:			vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(W_Cont, 23)
11750:			vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(W_Cont, 24)
11755:			vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(W_Cont, 25)
11760:			vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(W_Cont, 26)
11765:			vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(W_Cont, 27)
11770:			vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(W_Cont, 28)
11775:			vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(W_Cont, 29)
11780:			vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(W_Cont, 30)
11785:			vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(W_Cont, 31)
11790:			vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(W_Cont, 32)
11795:			vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(W_Cont, 33)
11800:			vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(W_Cont, 34)
11805:			vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(W_Cont, 35)
11810:			vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(W_Cont, 36)
11815:			vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(W_Cont, 37)
11820:			vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(W_Cont, 38)
11825:			vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(W_Cont, 39)
11830:			vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(W_Cont, 40)
11835:			For W_Cont1 = 51 To 260
11840:				vtDirfGlo(14, W_Cont1) = vtDirfGlo(14, W_Cont1) + vtDirfGlo(W_Cont, W_Cont1)
11845:			Next 
11850:		Next 
11855:		If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
11860:			For W_Cont1 = 1 To 14
11865:				vtDirfGlo(W_Cont1, 22) = 0
11870:			Next 
11875:		End If
11880:		If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
11885:			For W_Cont1 = 1 To 14
11890:				vtDirfGlo(W_Cont1, 26) = 0
11895:			Next 
11900:		End If
11905:		If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
11910:			For W_Cont1 = 1 To 14
11915:				vtDirfGlo(W_Cont1, 27) = 0
11920:			Next 
11925:		End If
		'************************************************************
		' Solução FNC122612 - Inicio                             *
		'************************************************************
11930:		If chkTratamOutrRendIsentos.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then 'outros rendimentos isentos
			' Column 28 gets the same annual-minimum cut as columns 22, 26 and 27 only when this
			' box is checked; otherwise it is kept at any amount. If the row-14 total is below the
			' minimum, every month and the total row are zeroed, so the record carries no value in
			' that column. Example: a minimum of 20000 and a total of 1800 zero rows 1 to 14. Text
			' in txValAnualMinimo that CDbl cannot convert raises an error, which jumps to L4.
			If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
11935:				For W_Cont1 = 1 To 14
11940:					vtDirfGlo(W_Cont1, 28) = 0
11945:				Next 
			End If
11950:		End If
11955:		TotRendIsentos = 0
11960:		For W_Cont1 = 1 To 10 ' abreviada
11965:			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, W_Cont1 + 20)
11970:		Next 
11975:		For W_Cont1 = 1 To 10 ' abreviada
11980:			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, W_Cont1 + 30)
11985:		Next 
		' TotRendIsentos adds the row-14 columns 21 to 40, and TotRRA adds the row-14 columns 50
		' to 59. They are the last tests in the decision below, which keeps the payee if withheld
		' tax (column 3), taxable income against the minimum, or either of these two sums is
		' non-zero. Otherwise it jumps to L1 and the payee is dropped. Code 0561 compares against
		' txValAnualMinimo, codes 0588 and 3208 compare against txVal, and any other code compares
		' against zero. Example: code 0561 with column 3 = 0, column 1 = 500 below the minimum,
		' and both sums 0 is skipped.
		TotRRA = 0
11990:		For W_Cont1 = 50 To 59 ' 13cRra
11995:			TotRRA = TotRRA + vtDirfGlo(14, W_Cont1)
12000:		Next 
		'************************************************************
		'Este teste deve observar os seguintes critérios:           *
		'1) Se ha valor de IRFF, INSS, DED.SINDICAL, DED. INSS DEPEND. ou *
		'OUTROS.                                                   *
		'2) Se há isenção de IR                                    *
		'Em ambos os casos considerar o parâmetro VALOR SALÁRIO    *
		'anual mínimo (txValAnualMinimo)                           *
		'************************************************************
12005:		If codRetAnt = "0561" Then 'Alteração DIRF 2017
			' Solução FNC122612 - Fim                              
			' Primeiro tratamento: não gera dirf de empregados que não t
			' nham num ano nenhum valor de imposto de renda nenhum rendimeen
			' to isento e não tenham tido retenção na fonte e não
			' tenha rendimento abaixo da isenção em ano nenhum
12010:			If vtDirfGlo(14, 3) > 0 Then
12015:				'Tem IRFF, grava aquela que já foi encontrada                 *
12020:			Else '*4*
12025:				If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then 'verificar se há retenção do Cod 0561 abaixo do na coluna CAMPO 01=0 para depois apurar se é igual a dirf anterior
12030:					If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then '*2*
12035:						'Ha rendimentos acima da minima tributado, grava aquela que já foi encontrada *
12040:					Else '*3*
						' Solução FNC122612 - Inicio
12045:						If chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
12050:							If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then 'trat.abono - verificar abono de PIS (pagtos anteriores) já que no anterior não calcula abono
12055:								'Tem rendimentos isentos acima da minima, grava aquela que já foi encontrada *
12060:							Else
12065:								If TotRRA <> 0 Then
12070:									'Tem 13 RRA
12075:								Else
12080:									'Esta DIRF não deve ser incluída no arquivo de geração
12085:									GoTo L1
12090:								End If
							End If
12095:						Else
12100:							If TotRendIsentos <> 0 Then
12105:								'Tem rendimentos isentos acima da minima, grava aquela que já foi encontrada *
12110:							Else
12115:								If TotRRA <> 0 Then
12120:									'Tem 13 RRA
12125:								Else
12130:									'Esta DIRF não deve ser incluída no arquivo de geração
12135:									GoTo L1
12140:								End If
12145:							End If
						End If
					End If '*3*
12150:				Else
12155:					If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then '*2*
12160:						'Ha rendimentos acima da minima SOMAndo 13a SAL e TRIBUTADOS, grava aquela que já foi encontrada *
12165:					Else
						'Tem 13 Salar
12170:						If vtDirfGlo(14, 11) > 0 Then
12180:						Else
12185:							'Esta DIRF não deve ser incluída no arquivo de geração
12190:							GoTo L1
						End If
					End If
				End If '*2*
			End If '*4*
		Else
12195:			If codRetAnt = "0588" Or codRetAnt = "3208" Then
12200:				If vtDirfGlo(14, 3) > 0 Then
12205:					'Tem IRFF, grava aquela que já foi encontrada                *
12210:				Else '*4*
12215:					If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
12220:						If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then '*2*
12225:							'Ha rendimentos acima da minima tributado, grava aquela que já foi encontrada *
12230:						Else '*3*
12235:							If TotRendIsentos <> 0 Then
12240:								'Tem rendimentos isentos acima da minima, grava aquela que já foi encontrada *
12245:							Else
12250:								If TotRRA <> 0 Then
12255:									'Tem 13 RRA
12260:								Else
12265:									'Esta DIRF não deve ser incluída no arquivo de geração
12270:									GoTo L1
12275:								End If
							End If
						End If '*3*
12280:					Else
12285:						If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then '*2*
12290:							'Ha rendimentos acima da minima SOMAndo 13a SAL e TRIBUTADOS, grava aquela que já foi encontrada *
12295:						Else
							'Tem 13 Salarial
12300:							If vtDirfGlo(14, 11) > 0 Then
12310:							Else
12315:								If TotRRA <> 0 Then
12320:									'Tem 13 RRA
12325:								Else
12330:									'Esta DIRF não deve ser incluída no arquivo de geração
12335:									GoTo L1
12340:								End If
							End If
						End If '*2*
					End If
				End If '*4*
12345:			Else '*0*
				'Esta parte do else será util apenas no caso de ainda não haver clientes com outros codigos para DIRF
12350:				If vtDirfGlo(14, 3) > 0 Then
12355:					'Tem IRFF, grava aquela que já foi encontrada                *
12360:				Else '*4*
12365:					If vtDirfGlo(14, 1) > 0 Then
12370:						'Ha rendimentos acima da minima tributado, grava aquela que já foi encontrada *
12375:					Else '*3*
12380:						If TotRendIsentos <> 0 Then
12385:							'Tem rendimentos isentos acima da minima, grava aquela que já foi encontrada *
12390:						Else
12395:							If TotRRA <> 0 Then
12400:								'Tem 13 RRA
12405:							Else
12410:								'Esta DIRF não deve ser incluída no arquivo de geração
12415:								GoTo L1
12420:							End If
12425:						End If
					End If '*3*
				End If '*4*
			End If '*0*
12430:		End If 'Alteração DIRF 2017
12435:		If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
12440:			For W_Cont = 1 To 13
12445:				vtDirfGlo(W_Cont, 1) = 0
12450:				vtDirfGlo(W_Cont, 2) = 0
12455:				vtDirfGlo(W_Cont, 3) = 0
12460:				vtDirfGlo(W_Cont, 4) = 0
12465:				vtDirfGlo(W_Cont, 5) = 0
12470:				vtDirfGlo(W_Cont, 6) = 0
12475:				vtDirfGlo(W_Cont, 7) = 0
12480:				vtDirfGlo(W_Cont, 21) = 0
12485:				vtDirfGlo(W_Cont, 22) = 0
12490:				vtDirfGlo(W_Cont, 23) = 0
12495:				vtDirfGlo(W_Cont, 24) = 0
12500:				vtDirfGlo(W_Cont, 25) = 0
12505:				vtDirfGlo(W_Cont, 26) = 0
12510:				vtDirfGlo(W_Cont, 27) = 0
12515:				vtDirfGlo(W_Cont, 28) = 0
12520:				vtDirfGlo(W_Cont, 29) = 0
12525:				vtDirfGlo(W_Cont, 30) = 0
12530:				vtDirfGlo(W_Cont, 31) = 0
12535:				vtDirfGlo(W_Cont, 32) = 0
12540:				vtDirfGlo(W_Cont, 33) = 0
12545:				vtDirfGlo(W_Cont, 34) = 0
12550:				vtDirfGlo(W_Cont, 35) = 0
12555:				vtDirfGlo(W_Cont, 36) = 0
12560:				vtDirfGlo(W_Cont, 37) = 0
12565:				vtDirfGlo(W_Cont, 38) = 0
12570:				vtDirfGlo(W_Cont, 39) = 0
12575:				vtDirfGlo(W_Cont, 40) = 0
12580:				For W_Cont1 = 41 To 260
12585:					vtDirfGlo(W_Cont, W_Cont1) = 0
12590:				Next 
12595:			Next 
12600:		End If
12605:		If identifAnt = "" Then
12615:		Else
12620:			For W_Cont = 1 To 14
12625:				For W_Cont1 = 1 To 260
12630:					vtDirfAux(W_Cont, W_Cont1) = 0
12635:				Next 
12640:			Next 
12645:			If Not fGravaRegDirf(pTpPess) Then
12650:				VBLibrary.VB6Methods.MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & CStr(NROLINHAERRO), MsgBoxStyle.Critical, "Erro Geração DIRF")
12655:				fGrvDirfCol = -1
12660:				Exit Function
12665:			End If
12670:			VBLibrary.VB6Methods.DoEvents6()
		End If
' Reached after a write, or by GoTo when the payee is dropped; in both cases vtDedINSS and the
' month markers have already been cleared. With pPtGrv = 1 nothing more runs and the function
' returns 0. Otherwise the current row becomes the new previous key, and vtDirfGlo and the ten
' vtDirfRRA entries are cleared. The row is then folded in with the same column rules as the
' same-payee branch, and its INSS deductions are parked in vtDedINSS under the payment month. This
' order matters: the keys and totals must be replaced before the fold, or the new payee's first
' row would be added to figures that were already written.
L1: 
12675:
12680:	If pPtGrv = 1 Then 'Grava registro do último funcionário e totaliza acumulador Global
12690:	Else
12695:		filialAnt = filialAtu
12700:		codRetAnt = dsethea.Fields("tppCodRetencao").Value '* modificação DIRF 2013 (REDMINE850)
12705:		codPesAnt = dsethea.Fields("fihCodPessoa").Value
12710:		nomeAnt = dsethea.Fields("mteNomeExtenso").Value
12715:		matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
12720:		If pTpPess = 1 Then
12725:			If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
12730:				identifAnt = ""
12735:			Else
12740:				identifAnt = (dsethea.Fields("pfiCPFNumeroDigito").Value)
12745:			End If 
12750:		Else
12755:			If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
12760:				identifAnt = ""
12765:			Else
12770:				identifAnt = (dsethea.Fields("pjuCGCCompleto").Value)
12775:			End If 
12780:		End If 
12785:		identifAtu = identifAnt
12790:		For W_Cont = 1 To 14
12795:			For W_Cont1 = 1 To 260
12800:				vtDirfGlo(W_Cont, W_Cont1) = 0
12805:			Next 
12810:		Next 
12815:		For W_Cont1 = 0 To 9
12820:			vtDirfRRA(W_Cont1).CodRetencao = ""
12825:			vtDirfRRA(W_Cont1).DeclPagador = ""
12830:			vtDirfRRA(W_Cont1).IdTpAdv = ""
12835:			vtDirfRRA(W_Cont1).InscrAdv = ""
12840:			vtDirfRRA(W_Cont1).NomeAdv = ""
12845:			vtDirfRRA(W_Cont1).NroProcesso = ""
12850:			vtDirfRRA(W_Cont1).VrPgAdv = ""
12855:		Next 
12860:		For W_Cont = 1 To 13
12865:			For W_Cont1 = 1 To 3
12870:				vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
12875:			Next 
12880:			For W_Cont1 = 5 To 7
12885:				vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
12890:			Next 
12895:			vtDirfGlo(W_Cont, 11) = vtDirfGlo(W_Cont, 11) + vtDirf(W_Cont, 11)
12900:			vtDirfGlo(W_Cont, 16) = vtDirfGlo(W_Cont, 16) + vtDirf(W_Cont, 16)
12905:			For W_Cont1 = 21 To 30
12910:				vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
12915:			Next 
12920:			For W_Cont1 = 31 To 40
12925:				vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
12930:			Next 
12935:			For W_Cont1 = 51 To 120
12940:				vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
12945:			Next 
12950:			For W_Cont1 = 131 To 161
12955:				vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
12960:			Next 
12965:			For W_Cont1 = 170 To 260
12970:				vtDirfGlo(W_Cont, W_Cont1) = vtDirfGlo(W_Cont, W_Cont1) + vtDirf(W_Cont, W_Cont1)
12975:			Next 
12980:			If W_Cont < 13 Then
12985:				If (vtDirf(W_Cont, 1) > 0) And (RendSal > 0) And (vtDirf(W_Cont, 4) > 0) Then
12990:					If Month((dsethea.Fields("fihDataPagto").Value)) <> mesAntSal Then
12995:						vtDirfGlo(W_Cont, 4) = vtDirfGlo(W_Cont, 4) + vtDirf(W_Cont, 4)
13000:						mesAntSal = Month((dsethea.Fields("fihDataPagto").Value))
13005:					End If 
13010:				End If 
13015:				If (vtDirf(W_Cont, 1) > 0) And (RendFer > 0) And (vtDirf(W_Cont, 4) > 0) Then
13020:					If Month((dsethea.Fields("fihDataPagto").Value)) <> mesAntFer Then
13025:						vtDirfGlo(W_Cont, 4) = vtDirfGlo(W_Cont, 4) + vtDirf(W_Cont, 4)
13030:						mesAntFer = Month((dsethea.Fields("fihDataPagto").Value))
13035:					End If 
13040:				End If 
13045:				If (vtDirf(W_Cont, 1) > 0) And (RendPL > 0) And (vtDirf(W_Cont, 4) > 0) Then
13050:					If Month((dsethea.Fields("fihDataPagto").Value)) <> mesAntPL Then
13055:						vtDirfGlo(W_Cont, 4) = vtDirfGlo(W_Cont, 4) + vtDirf(W_Cont, 4)
13060:						mesAntPL = Month((dsethea.Fields("fihDataPagto").Value))
13065:					End If 
13070:				End If 
13075:				If (vtDirf(W_Cont, 4) > 0) And (RendSal = 0) And (RendFer = 0) And (RendPL = 0) Then
13080:					vtDirfGlo(W_Cont, 4) = vtDirf(W_Cont, 4)
13085:				End If 
13090:				If (vtDirf(W_Cont, 11) > 0) And (vtDirf(W_Cont, 4) > 0) Then
13095:					vtDirfGlo(W_Cont, 14) = vtDirfGlo(W_Cont, 14) + vtDirf(W_Cont, 4)
13100:				End If 
13105:				If (vtDirf(W_Cont, 31) > 0) And (vtDirf(W_Cont, 34) > 0) Then
13110:					vtDirfGlo(W_Cont, 34) = vtDirf(W_Cont, 34)
13115:				End If 
13120:			Else
13125:				If (vtDirf(W_Cont, 4) > 0) Then
13130:					vtDirfGlo(W_Cont, 4) = vtDirf(W_Cont, 4)
13135:				End If 
13140:			End If 
13145:			vtDirf(W_Cont, 1) = 0
13150:			vtDirf(W_Cont, 2) = 0
13155:			vtDirf(W_Cont, 3) = 0
13160:			vtDirf(W_Cont, 4) = 0
13165:			vtDirf(W_Cont, 5) = 0
13170:			vtDirf(W_Cont, 6) = 0
13175:			vtDirf(W_Cont, 7) = 0
13180:			vtDirf(W_Cont, 11) = 0
13185:			vtDirf(W_Cont, 14) = 0
13190:			vtDirf(W_Cont, 16) = 0
13195:			vtDirf(W_Cont, 21) = 0
13200:			vtDirf(W_Cont, 22) = 0
13205:			vtDirf(W_Cont, 23) = 0
13210:			vtDirf(W_Cont, 24) = 0
13215:			vtDirf(W_Cont, 25) = 0
13220:			vtDirf(W_Cont, 26) = 0
13225:			vtDirf(W_Cont, 27) = 0
13230:			vtDirf(W_Cont, 28) = 0
13235:			vtDirf(W_Cont, 29) = 0
13240:			vtDirf(W_Cont, 30) = 0
13245:			vtDirf(W_Cont, 31) = 0
13250:			vtDirf(W_Cont, 32) = 0
13255:			vtDirf(W_Cont, 33) = 0
13260:			vtDirf(W_Cont, 34) = 0
13265:			vtDirf(W_Cont, 35) = 0
13270:			vtDirf(W_Cont, 36) = 0
13275:			vtDirf(W_Cont, 37) = 0
13280:			vtDirf(W_Cont, 38) = 0
13285:			vtDirf(W_Cont, 39) = 0
13290:			vtDirf(W_Cont, 40) = 0
13295:			For W_Cont1 = 41 To 260
13300:				vtDirf(W_Cont, W_Cont1) = 0
13305:			Next 
13310:		Next 
13315:		vtDedINSS(1, Month((dsethea.Fields("fihDataPagto").Value))) = vtDedINSS(1, Month((dsethea.Fields("fihDataPagto").Value))) + DedTotINSS
13320:		vtDedINSS(2, Month((dsethea.Fields("fihDataPagto").Value))) = vtDedINSS(2, Month((dsethea.Fields("fihDataPagto").Value))) + DedParcINSS
13325:		DedTotINSS = 0
13330:		DedParcINSS = 0
13335:		RendSal = 0
13340:		RendFer = 0
13345:		RendPL = 0
13350:		fGrvDirfCol = 0
13355:		Exit Function
	End If 
13360:	Exit Function
' The On Error target. It reports the error number, the description, identifAnt, matrExtAnt and
' Erl() to CR_TrataErros; Erl() gives the numeric label of the failing statement. Whatever
' CR_TrataErros returns is then overwritten, so a trapped error always yields -1. Resume clears
' the error state before leaving, and the shared arrays may be left partly updated.
L4: 
13365:	'UPGRADE_WARNING: Couldn't resolve default property of object fGrvDirfCol. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
13370:	fGrvDirfCol = CR77Lib.oErr.CR_TrataErros(Err().Number, Err().Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & Erl())
13375:	fGrvDirfCol = -1
13380:	Resume L3
' The resume point used only by the error handler; the function ends here returning -1.
L3: 
End Function

End Class
