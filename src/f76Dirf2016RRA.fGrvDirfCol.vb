Imports VBLibrary

Partial Friend Class f76Dirf2016RRA
    Inherits VB6Form

    ''' <summary>
    ''' Called once per fetched record with pPtGrv = 0, and with pPtGrv = 1 to close the last payee.
    ''' Returns 0 on success and True (-1) when the write or any step fails.
    ''' </summary>
    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        ' Row index. Rows 1 to 12 are months, row 13 is an extra row with its own column 4 rule,
        ' and row 14 holds the yearly totals.
        Dim nl As Short
        ' Column index, 1 to 260. In the minimum checks it indexes rows 1 to 14 instead, and for
        ' vtDirfRRA it is the slot index 0 to 9.
        Dim nc As Short
10010:  On Error GoTo TrataErro
10015:  If pPtGrv = 0 Then
10020:      If opRegRec(0).Value Then
10025:          filialAtu = dsethea.Fields("fihNroFilial").Value
10030:      Else
10035:          filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
10040:      End If
10045:      If pTpPess = 1 Then
10050:          If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
10055:              identifAtu = ""
10060:          Else
10065:              identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
10070:          End If
10075:      Else
10080:          If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
10085:              identifAtu = ""
10090:          Else
10095:              identifAtu = dsethea.Fields("pjuCGCCompleto").Value
10100:          End If
10105:      End If
10110:      If filialAtu = filialAnt Then
10115:          If dsethea.Fields("tppCodRetencao").Value = codRetAnt Then
10120:              If identifAtu = identifAnt Then
10125:                  For nl = 1 To 13
10130:                      For nc = 1 To 3
10135:                          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
10140:                      Next
10145:                      For nc = 5 To 7
10150:                          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
10155:                      Next
10160:                      vtDirfGlo(nl, 11) = vtDirfGlo(nl, 11) + vtDirf(nl, 11)
10165:                      vtDirfGlo(nl, 16) = vtDirfGlo(nl, 16) + vtDirf(nl, 16)
10170:                      For nc = 21 To 30
10175:                          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
10180:                      Next
10185:                      For nc = 31 To 40
10190:                          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
10195:                      Next
10200:                      For nc = 51 To 120
10205:                          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
10210:                      Next
10215:                      For nc = 131 To 161
10220:                          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
10225:                      Next
10230:                      For nc = 170 To 260
10235:                          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
10240:                      Next
10245:                      If nl < 13 Then
10250:                          If vtDirf(nl, 1) > 0 And RendSal > 0 And vtDirf(nl, 4) > 0 Then
10255:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
10260:                                  vtDirfGlo(nl, 4) = vtDirfGlo(nl, 4) + vtDirf(nl, 4)
10265:                                  mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
10270:                              End If
10275:                          End If
10280:                          If vtDirf(nl, 1) > 0 And RendFer > 0 And vtDirf(nl, 4) > 0 Then
10285:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
10290:                                  vtDirfGlo(nl, 4) = vtDirfGlo(nl, 4) + vtDirf(nl, 4)
10295:                                  mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
10300:                              End If
10305:                          End If
10310:                          If vtDirf(nl, 1) > 0 And RendPL > 0 And vtDirf(nl, 4) > 0 Then
10315:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
10320:                                  vtDirfGlo(nl, 4) = vtDirfGlo(nl, 4) + vtDirf(nl, 4)
10325:                                  mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
10330:                              End If
10335:                          End If
10340:                          If vtDirf(nl, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
10345:                              vtDirfGlo(nl, 4) = vtDirf(nl, 4)
10350:                          End If
10355:                          If vtDirf(nl, 11) > 0 And vtDirf(nl, 4) > 0 Then
10360:                              vtDirfGlo(nl, 14) = vtDirfGlo(nl, 14) + vtDirf(nl, 4)
10365:                          End If
10370:                          If vtDirf(nl, 31) > 0 And vtDirf(nl, 34) > 0 Then
10375:                              vtDirfGlo(nl, 34) = vtDirf(nl, 34)
10380:                          End If
10385:                      Else
10390:                          If vtDirf(nl, 4) > 0 Then
10395:                              vtDirfGlo(nl, 4) = vtDirf(nl, 4)
10400:                          End If
10405:                      End If
10410:                      vtDirf(nl, 1) = 0
10415:                      vtDirf(nl, 2) = 0
10420:                      vtDirf(nl, 3) = 0
10425:                      vtDirf(nl, 4) = 0
10430:                      vtDirf(nl, 5) = 0
10435:                      vtDirf(nl, 6) = 0
10440:                      vtDirf(nl, 7) = 0
10445:                      vtDirf(nl, 11) = 0
10450:                      vtDirf(nl, 14) = 0
10455:                      vtDirf(nl, 16) = 0
10460:                      vtDirf(nl, 21) = 0
10465:                      vtDirf(nl, 22) = 0
10470:                      vtDirf(nl, 23) = 0
10475:                      vtDirf(nl, 24) = 0
10480:                      vtDirf(nl, 25) = 0
10485:                      vtDirf(nl, 26) = 0
10490:                      vtDirf(nl, 27) = 0
10495:                      vtDirf(nl, 28) = 0
10500:                      vtDirf(nl, 29) = 0
10505:                      vtDirf(nl, 30) = 0
10510:                      vtDirf(nl, 31) = 0
10515:                      vtDirf(nl, 32) = 0
10520:                      vtDirf(nl, 33) = 0
10525:                      vtDirf(nl, 34) = 0
10530:                      vtDirf(nl, 35) = 0
10535:                      vtDirf(nl, 36) = 0
10540:                      vtDirf(nl, 37) = 0
10545:                      vtDirf(nl, 38) = 0
10550:                      vtDirf(nl, 39) = 0
10555:                      vtDirf(nl, 40) = 0
10560:                      For nc = 41 To 260
10565:                          vtDirf(nl, nc) = 0
10570:                      Next
10575:                  Next
10580:                  vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
10585:                  vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
10590:                  DedTotINSS = 0
10595:                  DedParcINSS = 0
10600:                  RendSal = 0
10605:                  RendFer = 0
10610:                  RendPL = 0
10615:                  fGrvDirfCol = 0
10620:                  Exit Function
10625:              End If
10630:          End If
10635:      End If
10640:  End If

10645:  For nl = 1 To 12
10650:      If vtDedINSS(1, nl) >= 0 Then
10655:          vtDirfGlo(nl, 5) = vtDirfGlo(nl, 5) + vtDedINSS(1, nl)
10660:      Else
10665:          vtDirfGlo(nl, 5) = vtDirfGlo(nl, 5) + vtDedINSS(2, nl)
10670:      End If
10675:  Next
10680:  For nl = 1 To 12
10685:      vtDedINSS(1, nl) = 0
10690:      vtDedINSS(2, nl) = 0
10695:  Next
10700:  mesAntSal = 0
10705:  mesAntFer = 0
10710:  mesAntPL = 0
10715:  mesAntSalDD = 0
10720:  mesAntFerDD = 0
10725:  mesAntPLDD = 0
10730:  mes13SalDD = 0

10735:  For nl = 1 To 13
10740:      If vtDirfGlo(nl, 16) > 0 Then   ' Desconto IR
10745:          If vtDirfGlo(nl, 11) > 0 Then
10750:              vtDirfGlo(nl, 6) = vtDirfGlo(nl, 6) - vtDirfGlo(nl, 11)
10755:              If vtDirfGlo(nl, 6) < 0 Then
10760:                  vtDirfGlo(nl, 6) = 0
10765:              End If
10770:              vtDirfGlo(nl, 6) = VB6Methods.Format6(vtDirfGlo(nl, 6), "#,##0.00", 0, 0)
10775:          End If
10780:      End If
10785:  Next

10790:  If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
10795:      For nl = 1 To 13
10800:          If vtDirfGlo(nl, 1) < 0 Then
10805:              vtDirfGlo(nl, 1) = 0
10810:          End If
10815:          If vtDirfGlo(nl, 2) < 0 Then
10820:              vtDirfGlo(nl, 2) = 0
10825:          End If
10830:          If vtDirfGlo(nl, 3) < 0 Then
10835:              vtDirfGlo(nl, 3) = 0
10840:          End If
10845:          If vtDirfGlo(nl, 4) < 0 Then
10850:              vtDirfGlo(nl, 4) = 0
10855:          End If
10860:          If vtDirfGlo(nl, 5) < 0 Then
10865:              vtDirfGlo(nl, 5) = 0
10870:          End If
10875:          If vtDirfGlo(nl, 6) < 0 Then
10880:              vtDirfGlo(nl, 6) = 0
10885:          End If
10890:          If vtDirfGlo(nl, 7) < 0 Then
10895:              vtDirfGlo(nl, 7) = 0
10900:          End If
10905:          If vtDirfGlo(nl, 11) < 0 Then
10910:              vtDirfGlo(nl, 11) = 0
10915:          End If
10920:          If vtDirfGlo(nl, 14) < 0 Then
10925:              vtDirfGlo(nl, 14) = 0
10930:          End If
10935:          If vtDirfGlo(nl, 16) < 0 Then
10940:              vtDirfGlo(nl, 16) = 0
10945:          End If
10950:          If vtDirfGlo(nl, 21) < 0 Then
10955:              vtDirfGlo(nl, 21) = 0
10960:          End If
10965:          If vtDirfGlo(nl, 22) < 0 Then
10970:              vtDirfGlo(nl, 22) = 0
10975:          End If
10980:          If vtDirfGlo(nl, 23) < 0 Then
10985:              vtDirfGlo(nl, 23) = 0
10990:          End If
10995:          If vtDirfGlo(nl, 24) < 0 Then
11000:              vtDirfGlo(nl, 24) = 0
11005:          End If
11010:          If vtDirfGlo(nl, 25) < 0 Then
11015:              vtDirfGlo(nl, 25) = 0
11020:          End If
11025:          If vtDirfGlo(nl, 26) < 0 Then
11030:              vtDirfGlo(nl, 26) = 0
11035:          End If
11040:          If vtDirfGlo(nl, 27) < 0 Then
11045:              vtDirfGlo(nl, 27) = 0
11050:          End If
11055:          If vtDirfGlo(nl, 28) < 0 Then
11060:              vtDirfGlo(nl, 28) = 0
11065:          End If
11070:          If vtDirfGlo(nl, 29) < 0 Then
11075:              vtDirfGlo(nl, 29) = 0
11080:          End If
11085:          If vtDirfGlo(nl, 30) < 0 Then
11090:              vtDirfGlo(nl, 30) = 0
11095:          End If
11100:          If vtDirfGlo(nl, 31) < 0 Then
11105:              vtDirfGlo(nl, 31) = 0
11110:          End If
11115:          If vtDirfGlo(nl, 32) < 0 Then
11120:              vtDirfGlo(nl, 32) = 0
11125:          End If
11130:          If vtDirfGlo(nl, 33) < 0 Then
11135:              vtDirfGlo(nl, 33) = 0
11140:          End If
11145:          If vtDirfGlo(nl, 34) < 0 Then
11150:              vtDirfGlo(nl, 34) = 0
11155:          End If
11160:          If vtDirfGlo(nl, 35) < 0 Then
11165:              vtDirfGlo(nl, 35) = 0
11170:          End If
11175:          If vtDirfGlo(nl, 36) < 0 Then
11180:              vtDirfGlo(nl, 36) = 0
11185:          End If
11190:          If vtDirfGlo(nl, 37) < 0 Then
11195:              vtDirfGlo(nl, 37) = 0
11200:          End If
11205:          If vtDirfGlo(nl, 38) < 0 Then
11210:              vtDirfGlo(nl, 38) = 0
11215:          End If
11220:          If vtDirfGlo(nl, 39) < 0 Then
11225:              vtDirfGlo(nl, 39) = 0
11230:          End If
11235:          If vtDirfGlo(nl, 40) < 0 Then
11240:              vtDirfGlo(nl, 40) = 0
11245:          End If
11250:          For nc = 51 To 260
11255:              If vtDirfGlo(nl, nc) < 0 Then
11260:                  vtDirfGlo(nl, nc) = 0
11265:              End If
11270:          Next
11275:      Next
11280:  Else
11285:      For nl = 1 To 13
11290:          If vtDirfGlo(nl, 1) <= 0 Then
11295:              vtDirfGlo(nl, 1) = 0
11300:              vtDirfGlo(nl, 2) = 0
11305:              vtDirfGlo(nl, 3) = 0
11310:              vtDirfGlo(nl, 4) = 0
11315:              vtDirfGlo(nl, 5) = 0
11320:              vtDirfGlo(nl, 6) = 0
11325:              vtDirfGlo(nl, 7) = 0
11330:              If vtDirfGlo(nl, 11) <= 0 Then
11335:                  vtDirfGlo(nl, 11) = 0
11340:                  vtDirfGlo(nl, 14) = 0
11345:                  vtDirfGlo(nl, 16) = 0
11350:              End If
11355:          End If
11360:          If vtDirfGlo(nl, 21) < 0 Then
11365:              vtDirfGlo(nl, 21) = 0
11370:          End If
11375:          If vtDirfGlo(nl, 22) < 0 Then
11380:              vtDirfGlo(nl, 22) = 0
11385:          End If
11390:          If vtDirfGlo(nl, 23) < 0 Then
11395:              vtDirfGlo(nl, 23) = 0
11400:          End If
11405:          If vtDirfGlo(nl, 24) < 0 Then
11410:              vtDirfGlo(nl, 24) = 0
11415:          End If
11420:          If vtDirfGlo(nl, 25) < 0 Then
11425:              vtDirfGlo(nl, 25) = 0
11430:          End If
11435:          If vtDirfGlo(nl, 26) < 0 Then
11440:              vtDirfGlo(nl, 26) = 0
11445:          End If
11450:          If vtDirfGlo(nl, 27) < 0 Then
11455:              vtDirfGlo(nl, 27) = 0
11460:          End If
11465:          If vtDirfGlo(nl, 28) < 0 Then
11470:              vtDirfGlo(nl, 28) = 0
11475:          End If
11480:          If vtDirfGlo(nl, 29) < 0 Then
11485:              vtDirfGlo(nl, 29) = 0
11490:          End If
11495:          If vtDirfGlo(nl, 30) < 0 Then
11500:              vtDirfGlo(nl, 30) = 0
11505:          End If
11510:          If vtDirfGlo(nl, 31) < 0 Then
11515:              vtDirfGlo(nl, 31) = 0
11520:          End If
11525:          If vtDirfGlo(nl, 32) < 0 Then
11530:              vtDirfGlo(nl, 32) = 0
11535:          End If
11540:          If vtDirfGlo(nl, 33) < 0 Then
11545:              vtDirfGlo(nl, 33) = 0
11550:          End If
11555:          If vtDirfGlo(nl, 34) < 0 Then
11560:              vtDirfGlo(nl, 34) = 0
11565:          End If
11570:          If vtDirfGlo(nl, 35) < 0 Then
11575:              vtDirfGlo(nl, 35) = 0
11580:          End If
11585:          If vtDirfGlo(nl, 36) < 0 Then
11590:              vtDirfGlo(nl, 36) = 0
11595:          End If
11600:          If vtDirfGlo(nl, 37) < 0 Then
11605:              vtDirfGlo(nl, 37) = 0
11610:          End If
11615:          If vtDirfGlo(nl, 38) < 0 Then
11620:              vtDirfGlo(nl, 38) = 0
11625:          End If
11630:          If vtDirfGlo(nl, 39) < 0 Then
11635:              vtDirfGlo(nl, 39) = 0
11640:          End If
11645:          If vtDirfGlo(nl, 40) < 0 Then
11650:              vtDirfGlo(nl, 40) = 0
11655:          End If
11660:          For nc = 51 To 260
11665:              If vtDirfGlo(nl, nc) < 0 Then
11670:                  vtDirfGlo(nl, nc) = 0
11675:              End If
11680:          Next
11685:      Next
11690:  End If

11695:  For nl = 1 To 13
11700:      For nc = 1 To 7
11705:          vtDirfGlo(14, nc) = vtDirfGlo(14, nc) + vtDirfGlo(nl, nc)
11710:      Next
11715:      vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(nl, 11)
11720:      vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(nl, 14)
11725:      vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(nl, 16)
11730:      vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(nl, 21)
11735:      vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(nl, 22)
11740:      vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(nl, 23)
11745:      vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(nl, 24)
11750:      vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(nl, 25)
11755:      vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(nl, 26)
11760:      vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(nl, 27)
11765:      vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(nl, 28)
11770:      vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(nl, 29)
11775:      vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(nl, 30)
11780:      vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(nl, 31)
11785:      vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(nl, 32)
11790:      vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(nl, 33)
11795:      vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(nl, 34)
11800:      vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(nl, 35)
11805:      vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(nl, 36)
11810:      vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(nl, 37)
11815:      vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(nl, 38)
11820:      vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(nl, 39)
11825:      vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(nl, 40)
11830:      For nc = 51 To 260
11835:          vtDirfGlo(14, nc) = vtDirfGlo(14, nc) + vtDirfGlo(nl, nc)
11840:      Next
11845:  Next
11850:  If vtDirfGlo(14, 22) < txValAnualMinimo.Text Then
11855:      For nc = 1 To 14
11860:          vtDirfGlo(nc, 22) = 0
11865:      Next
11870:  End If
11875:  If vtDirfGlo(14, 26) < txValAnualMinimo.Text Then
11880:      For nc = 1 To 14
11885:          vtDirfGlo(nc, 26) = 0
11890:      Next
11895:  End If
11900:  If vtDirfGlo(14, 27) < txValAnualMinimo.Text Then
11905:      For nc = 1 To 14
11910:          vtDirfGlo(nc, 27) = 0
11915:      Next
11920:  End If
11925:  If vtDirfGlo(14, 28) < txValAnualMinimo.Text Then
11930:      For nc = 1 To 14
11935:          vtDirfGlo(nc, 28) = 0
11940:      Next
11945:  End If

11950:  TotRendIsentos = 0
        ' TotRRA must start at 0 on every call, because it is summed fresh from row 14 columns 50
        ' to 59. Row 14 holds only the payee being closed: it is zeroed when the next payee
        ' starts. Any nonzero TotRRA keeps the payee, sending it to CalculaManter. This holds in
        ' every retention branch except code "0561" with chkExigSusp checked, which looks only at
        ' columns 1 and 11. For example, suppose row 14 column 52 totals 1500.00 and every other
        ' tested total is 0, under a code other than "0561", "0588" or "3208". Then TotRRA = 1500,
        ' and the record is still written.
        TotRRA = 0

11955:  For nc = 1 To 10
11960:      TotRendIsentos = TotRendIsentos + vtDirfGlo(14, 20 + nc)
11965:  Next
11970:  For nc = 1 To 10
11975:      TotRendIsentos = TotRendIsentos + vtDirfGlo(14, 30 + nc)
11980:  Next
11985:  For nc = 50 To 59
11990:      TotRRA = TotRRA + vtDirfGlo(14, nc)
11995:  Next

12000:  If codRetAnt = "0561" Then
12005:      If vtDirfGlo(14, 3) > 0 Then
12010:          GoTo CalculaManter
12015:      End If
12020:      If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
12025:          If vtDirfGlo(14, 1) >= txValAnualMinimo.Text Then
12030:              GoTo CalculaManter
12035:          End If
12040:          If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
12045:              If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
12050:                  GoTo CalculaManter
12055:              End If
12060:              If TotRRA <> 0 Then
12065:                  GoTo CalculaManter
12070:              End If
12075:              GoTo imprimeLimpar
12080:          Else
12095:              If TotRendIsentos <> 0 Then
12100:                  GoTo CalculaManter
12105:              End If
12110:              If TotRRA <> 0 Then
12115:                  GoTo CalculaManter
12120:              End If
12125:              GoTo imprimeLimpar
12130:          End If
12145:      Else
12150:          If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= txValAnualMinimo.Text Then
12155:              GoTo CalculaManter
12160:          End If
12165:          If vtDirfGlo(14, 11) > 0 Then
12170:              GoTo CalculaManter
12175:          End If
12180:          GoTo imprimeLimpar
12185:      End If
12190:  ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
12195:      If vtDirfGlo(14, 3) > 0 Then
12200:          GoTo CalculaManter
12205:      End If
12210:      If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
12215:          If vtDirfGlo(14, 1) > txVal.Text Then
12220:              GoTo CalculaManter
12225:          Else
12230:              If TotRendIsentos <> 0 Then
12235:                  GoTo CalculaManter
12240:              End If
12245:              If TotRRA <> 0 Then
12250:                  GoTo CalculaManter
12255:              End If
12260:              GoTo imprimeLimpar
12265:          End If
12275:      Else
12280:          If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > txVal.Text Then
12285:              GoTo CalculaManter
12290:          End If
12295:          If vtDirfGlo(14, 11) > 0 Then
12300:              GoTo CalculaManter
12305:          End If
12310:          If TotRRA <> 0 Then
12315:              GoTo CalculaManter
12320:          End If
12325:          GoTo imprimeLimpar
12330:      End If

12340:  Else
12345:      If vtDirfGlo(14, 3) > 0 Then
12350:          GoTo CalculaManter
12355:      Else
12360:          If vtDirfGlo(14, 1) > 0 Then
12365:              GoTo CalculaManter
12370:          Else
12375:              If TotRendIsentos <> 0 Then
12380:                  GoTo CalculaManter
12385:              Else
12390:                  If TotRRA <> 0 Then
12395:                      GoTo CalculaManter
12400:                  Else
12405:                      GoTo imprimeLimpar
12410:                  End If
12415:              End If
12420:          End If
12425:      End If
        End If
' This label is reached only when the payee is kept. With chkExigSusp on, monthly columns 1 to 7
' and 21 to 260 of vtDirfGlo are cleared, while columns 11, 14 and 16 and the row 14 totals already
' summed are left as they are.
CalculaManter:
12430:  If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbChecked Then
12435:      For nl = 1 To 13
12440:          vtDirfGlo(nl, 1) = 0
12445:          vtDirfGlo(nl, 2) = 0
12450:          vtDirfGlo(nl, 3) = 0
12455:          vtDirfGlo(nl, 4) = 0
12460:          vtDirfGlo(nl, 5) = 0
12465:          vtDirfGlo(nl, 6) = 0
12470:          vtDirfGlo(nl, 7) = 0
12475:          vtDirfGlo(nl, 21) = 0
12480:          vtDirfGlo(nl, 22) = 0
12485:          vtDirfGlo(nl, 23) = 0
12490:          vtDirfGlo(nl, 24) = 0
12495:          vtDirfGlo(nl, 25) = 0
12500:          vtDirfGlo(nl, 26) = 0
12505:          vtDirfGlo(nl, 27) = 0
12510:          vtDirfGlo(nl, 28) = 0
12515:          vtDirfGlo(nl, 29) = 0
12520:          vtDirfGlo(nl, 30) = 0
12525:          vtDirfGlo(nl, 31) = 0
12530:          vtDirfGlo(nl, 32) = 0
12535:          vtDirfGlo(nl, 33) = 0
12540:          vtDirfGlo(nl, 34) = 0
12545:          vtDirfGlo(nl, 35) = 0
12550:          vtDirfGlo(nl, 36) = 0
12555:          vtDirfGlo(nl, 37) = 0
12560:          vtDirfGlo(nl, 38) = 0
12565:          vtDirfGlo(nl, 39) = 0
12570:          vtDirfGlo(nl, 40) = 0
12575:          For nc = 41 To 260
12580:              vtDirfGlo(nl, nc) = 0
12585:          Next
12590:      Next
12595:  End If
12600:  If identifAnt = "" Then
12605:      GoTo imprimeLimpar
12610:  End If
12615:  For nl = 1 To 14
12620:      For nc = 1 To 260
12625:          vtDirfAux(nl, nc) = 0
12630:      Next
12635:  Next
12640:  If Not fGravaRegDirf(pTpPess) Then
12645:      VB6Methods.MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & CStr(matrExtAnt) & " Lin.: " & CStr(NROLINHAERRO), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Erro Geração DIRF")
12650:      fGrvDirfCol = True
12655:      Exit Function
12660:  End If
12665:  VB6Methods.DoEvents6()

' This label is also reached for skipped payees. pPtGrv = 1 stops here, so the last payee is
' closed without starting a new one from the current record. Any other pPtGrv value continues.
imprimeLimpar:
12675:  If pPtGrv = 1 Then
12680:      Exit Function
12685:  End If
12690:  filialAnt = filialAtu
12695:  codRetAnt = dsethea.Fields("tppCodRetencao").Value
12700:  codPesAnt = dsethea.Fields("fihCodPessoa").Value
12705:  nomeAnt = dsethea.Fields("mteNomeExtenso").Value
12710:  matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
12715:  If pTpPess = 1 Then
12720:      If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
12725:          identifAnt = ""
12730:      Else
12735:          identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
12740:      End If
12745:  Else
12750:      If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
12755:          identifAnt = ""
12760:      Else
12765:          identifAnt = dsethea.Fields("pjuCGCCompleto").Value
12770:      End If
12775:  End If
12780:  identifAtu = identifAnt
12785:  For nl = 1 To 14
12790:      For nc = 1 To 260
12795:          vtDirfGlo(nl, nc) = 0
12800:      Next
12805:  Next
        ' Iniciar Vetor DIRFRRA Sempre Que Muda de Pessoa
12810:  For nc = 0 To 9
12815:      vtDirfRRA(nc).CodRetencao = ""
12820:      vtDirfRRA(nc).DeclPagador = ""
12825:      vtDirfRRA(nc).IdTpAdv = ""
12830:      vtDirfRRA(nc).InscrAdv = ""
12835:      vtDirfRRA(nc).NomeAdv = ""
12840:      vtDirfRRA(nc).NroProcesso = ""
12845:      vtDirfRRA(nc).VrPgAdv = ""
12850:  Next
12855:  For nl = 1 To 13
12860:      For nc = 1 To 3
12865:          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
12870:      Next
12875:      For nc = 5 To 7
12880:          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
12885:      Next
12890:      vtDirfGlo(nl, 11) = vtDirfGlo(nl, 11) + vtDirf(nl, 11)
12895:      vtDirfGlo(nl, 16) = vtDirfGlo(nl, 16) + vtDirf(nl, 16)
12900:      For nc = 21 To 30
12905:          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
12910:      Next
12915:      For nc = 31 To 40
12920:          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
12925:      Next
12930:      For nc = 51 To 120
12935:          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
12940:      Next
12945:      For nc = 131 To 161
12950:          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
12955:      Next
12960:      For nc = 170 To 260
12965:          vtDirfGlo(nl, nc) = vtDirfGlo(nl, nc) + vtDirf(nl, nc)
12970:      Next
12975:      If nl < 13 Then
12980:          If vtDirf(nl, 1) > 0 And RendSal > 0 And vtDirf(nl, 4) > 0 Then
12985:              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
12990:                  vtDirfGlo(nl, 4) = vtDirfGlo(nl, 4) + vtDirf(nl, 4)
12995:                  mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
13000:              End If
13005:          End If
13010:          If vtDirf(nl, 1) > 0 And RendFer > 0 And vtDirf(nl, 4) > 0 Then
13015:              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
13020:                  vtDirfGlo(nl, 4) = vtDirfGlo(nl, 4) + vtDirf(nl, 4)
13025:                  mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
13030:              End If
13035:          End If
13040:          If vtDirf(nl, 1) > 0 And RendPL > 0 And vtDirf(nl, 4) > 0 Then
13045:              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
13050:                  vtDirfGlo(nl, 4) = vtDirfGlo(nl, 4) + vtDirf(nl, 4)
13055:                  mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
13060:              End If
13065:          End If
13070:          If vtDirf(nl, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
13075:              vtDirfGlo(nl, 4) = vtDirf(nl, 4)
13080:          End If
13085:          If vtDirf(nl, 11) > 0 And vtDirf(nl, 4) > 0 Then
13090:              vtDirfGlo(nl, 14) = vtDirfGlo(nl, 14) + vtDirf(nl, 4)
13095:          End If
13100:          If vtDirf(nl, 31) > 0 And vtDirf(nl, 34) > 0 Then
13105:              vtDirfGlo(nl, 34) = vtDirf(nl, 34)
13110:          End If
13115:      Else
13120:          If vtDirf(nl, 4) > 0 Then
13125:              vtDirfGlo(nl, 4) = vtDirf(nl, 4)
13130:          End If
13135:      End If
13140:      vtDirf(nl, 1) = 0
13145:      vtDirf(nl, 2) = 0
13150:      vtDirf(nl, 3) = 0
13155:      vtDirf(nl, 4) = 0
13160:      vtDirf(nl, 5) = 0
13165:      vtDirf(nl, 6) = 0
13170:      vtDirf(nl, 7) = 0
13175:      vtDirf(nl, 11) = 0
13180:      vtDirf(nl, 14) = 0
13185:      vtDirf(nl, 16) = 0
13190:      vtDirf(nl, 21) = 0
13195:      vtDirf(nl, 22) = 0
13200:      vtDirf(nl, 23) = 0
13205:      vtDirf(nl, 24) = 0
13210:      vtDirf(nl, 25) = 0
13215:      vtDirf(nl, 26) = 0
13220:      vtDirf(nl, 27) = 0
13225:      vtDirf(nl, 28) = 0
13230:      vtDirf(nl, 29) = 0
13235:      vtDirf(nl, 30) = 0
13240:      vtDirf(nl, 31) = 0
13245:      vtDirf(nl, 32) = 0
13250:      vtDirf(nl, 33) = 0
13255:      vtDirf(nl, 34) = 0
13260:      vtDirf(nl, 35) = 0
13265:      vtDirf(nl, 36) = 0
13270:      vtDirf(nl, 37) = 0
13275:      vtDirf(nl, 38) = 0
13280:      vtDirf(nl, 39) = 0
13285:      vtDirf(nl, 40) = 0
13290:      For nc = 41 To 260
13295:          vtDirf(nl, nc) = 0
13300:      Next
13305:  Next
13310:  vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
13315:  vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
13320:  DedTotINSS = 0
13325:  DedParcINSS = 0
13330:  RendSal = 0
13335:  RendFer = 0
13340:  RendPL = 0

13345:  fGrvDirfCol = 0
13350:
13355:  Exit Function
' Any runtime error is reported with the line label from Erl, and the function returns True.
' Resume continues at the Exit Function line, so no further step of this call runs.
TrataErro:
13365:  CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & CStr(matrExtAnt) & " Lin.: " & CStr(Erl()))
13370:  fGrvDirfCol = True
13375:  Resume 13355
    End Function
End Class
