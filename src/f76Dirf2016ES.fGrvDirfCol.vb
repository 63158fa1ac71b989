Imports VBLibrary.VB6Methods

Partial Class f76Dirf2016ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Folds each payment row's vtDirf values into per-person totals in vtDirfGlo. When the branch,
    ''' retention code or CPF/CNPJ identifier differs from the previous row, or when pPtGrv is
    ''' nonzero, it closes the previous person instead. Matching rows add their columns and count
    ''' column 4 once per payment month per income type through the mesAnt trackers, then clear
    ''' vtDirf and return 0. Closing adds the monthly INSS deductions into column 5, nets column 11
    ''' out of column 6, clamps negatives and sums rows 1 to 13 into row 14. It then zeroes any of
    ''' columns 22, 26, 27 or 28 whose annual total is under txValAnualMinimo, and picks GravaCol or
    ''' NGravaCol by retention code. Errors and failed writes return -1.
    ''' </summary>
    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
10000:  '---------------------------------------------------------------
10005:  '---------------------------------------------------------------
10010:  On Error GoTo L4
        ' Both are Short. e indexes the month row (1 to 12, 13 for the thirteenth-salary row, 14
        ' for the annual total) and f indexes the value column (1 to 260), so vtDirf, vtDirfGlo
        ' and vtDirfAux must have at least 14 by 260 slots.
        Dim e, f As Short
10015:  If pPtGrv = 0 Then
10020:      If Me.opRegRec(0).Value Then
10025:          filialAtu = dsethea.Fields("fihNroFilial").Value
10030:      Else
10035:          filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
10040:      End If
10045:      If pTpPess = 1 Then                           'FISICA
10050:          If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
10055:              identifAtu = ""
10060:          Else
10065:              identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
10070:          End If
10075:      Else                                           'JURIDICA
10080:          If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
10085:              identifAtu = ""
10090:          Else
10095:              identifAtu = dsethea.Fields("pjuCGCCompleto").Value
10100:          End If
10105:      End If
10110:      If filialAtu = filialAnt Then
10115:          If dsethea.Fields("tppCodRetencao").Value = codRetAnt Then
10120:              If identifAtu = identifAnt Then
10125:                  For e = 1 To 13
10130:                      For f = 1 To 3
10135:                          vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
10140:                      Next
10145:                      For f = 5 To 7
10150:                          vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
10155:                      Next
10160:                      vtDirfGlo(e, 11) = vtDirfGlo(e, 11) + vtDirf(e, 11)
10165:                      vtDirfGlo(e, 16) = vtDirfGlo(e, 16) + vtDirf(e, 16)
10170:                      For f = 21 To 30
10175:                          vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
10180:                      Next
10185:                      For f = 31 To 40
10190:                          vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
10195:                      Next
10200:                      For f = 131 To 151 + 10
10205:                          vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
10210:                      Next
10215:                      If e < 13 Then
10220:                          If vtDirf(e, 1) > 0 And RendSal > 0 And vtDirf(e, 4) > 0 Then
10225:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
10230:                                  vtDirfGlo(e, 4) = vtDirfGlo(e, 4) + vtDirf(e, 4)
10235:                                  mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
10240:                              End If
10245:                          End If
10250:                          If vtDirf(e, 1) > 0 And RendFer > 0 And vtDirf(e, 4) > 0 Then
10255:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
10260:                                  vtDirfGlo(e, 4) = vtDirfGlo(e, 4) + vtDirf(e, 4)
10265:                                  mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
10270:                              End If
10275:                          End If
10280:                          If vtDirf(e, 1) > 0 And RendPL > 0 And vtDirf(e, 4) > 0 Then
10285:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
10290:                                  vtDirfGlo(e, 4) = vtDirfGlo(e, 4) + vtDirf(e, 4)
10295:                                  mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
10300:                              End If
10305:                          End If
10310:                          If vtDirf(e, 4) > 0 And (RendSal = 0 And RendFer = 0 And RendPL = 0) Then
10315:                              vtDirfGlo(e, 4) = vtDirf(e, 4)
10320:                          End If
10325:                          If vtDirf(e, 11) > 0 And vtDirf(e, 4) > 0 Then
10330:                              vtDirfGlo(e, 14) = vtDirfGlo(e, 14) + vtDirf(e, 4)
10335:                          End If
10340:                          If vtDirf(e, 31) > 0 And vtDirf(e, 34) > 0 Then
10345:                              vtDirfGlo(e, 34) = vtDirf(e, 34)
10350:                          End If
10355:                      Else
10360:                          If vtDirf(e, 4) > 0 Then
10365:                              vtDirfGlo(e, 4) = vtDirf(e, 4)
10370:                          End If
10375:                      End If
10380:                      vtDirf(e, 1) = 0
10385:                      vtDirf(e, 2) = 0
10390:                      vtDirf(e, 3) = 0
10395:                      vtDirf(e, 4) = 0
10400:                      vtDirf(e, 5) = 0
10405:                      vtDirf(e, 6) = 0
10410:                      vtDirf(e, 7) = 0
10415:                      vtDirf(e, 11) = 0
10420:                      vtDirf(e, 14) = 0
10425:                      vtDirf(e, 16) = 0
10430:                      vtDirf(e, 21) = 0
10435:                      vtDirf(e, 22) = 0
10440:                      vtDirf(e, 23) = 0
10445:                      vtDirf(e, 24) = 0
10450:                      vtDirf(e, 25) = 0
10455:                      vtDirf(e, 26) = 0
10460:                      vtDirf(e, 27) = 0
10465:                      vtDirf(e, 28) = 0
10470:                      vtDirf(e, 29) = 0
10475:                      vtDirf(e, 30) = 0
10480:                      vtDirf(e, 31) = 0
10485:                      vtDirf(e, 32) = 0
10490:                      vtDirf(e, 33) = 0
10495:                      vtDirf(e, 34) = 0
10500:                      vtDirf(e, 35) = 0
10505:                      vtDirf(e, 36) = 0
10510:                      vtDirf(e, 37) = 0
10515:                      vtDirf(e, 38) = 0
10520:                      vtDirf(e, 39) = 0
10525:                      vtDirf(e, 40) = 0
10530:                      For f = 41 To 260
10535:                          vtDirf(e, f) = 0
10540:                      Next
10545:                  Next
10550:                  vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
10555:                  vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
10560:                  DedTotINSS = 0
10565:                  DedParcINSS = 0
10570:                  RendSal = 0
10575:                  RendFer = 0
10580:                  RendPL = 0
10585:                  fGrvDirfCol = 0
10590:                  Exit Function
                    End If
10600:          End If
10605:      End If
10610:  End If
10615:  For e = 1 To 12
10620:      If vtDedINSS(1, e) >= 0 Then
10625:          vtDirfGlo(e, 5) = vtDirfGlo(e, 5) + vtDedINSS(1, e)
10630:      Else
10635:          vtDirfGlo(e, 5) = vtDirfGlo(e, 5) + vtDedINSS(2, e)
10640:      End If
10645:  Next
10650:  For e = 1 To 12
10655:      vtDedINSS(1, e) = 0
10660:      vtDedINSS(2, e) = 0
10665:  Next
10670:  mesAntSal = 0
10675:  mesAntFer = 0
10680:  mesAntPL = 0
10685:  mesAntSalDD = 0
10690:  mesAntFerDD = 0
10695:  mesAntPLDD = 0
10700:  mes13SalDD = 0
10705:  For e = 1 To 13
10710:      If vtDirfGlo(e, 16) > 0 Then
10715:          If vtDirfGlo(e, 11) > 0 Then
10720:              vtDirfGlo(e, 6) = vtDirfGlo(e, 6) - vtDirfGlo(e, 11)
10725:              If vtDirfGlo(e, 6) < 0 Then
10730:                  vtDirfGlo(e, 6) = 0
10735:              End If
10740:              vtDirfGlo(e, 6) = Format6(vtDirfGlo(e, 6), "#,##0.00", 0, 0)
10745:          End If
10750:      End If
10755:  Next
10760:  If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
10765:      For e = 1 To 13
10770:          If vtDirfGlo(e, 1) < 0 Then
10775:              vtDirfGlo(e, 1) = 0
10780:          End If
10785:          If vtDirfGlo(e, 2) < 0 Then
10790:              vtDirfGlo(e, 2) = 0
10795:          End If
10800:          If vtDirfGlo(e, 3) < 0 Then
10805:              vtDirfGlo(e, 3) = 0
10810:          End If
10815:          If vtDirfGlo(e, 4) < 0 Then
10820:              vtDirfGlo(e, 4) = 0
10825:          End If
10830:          If vtDirfGlo(e, 5) < 0 Then
10835:              vtDirfGlo(e, 5) = 0
10840:          End If
10845:          If vtDirfGlo(e, 6) < 0 Then
10850:              vtDirfGlo(e, 6) = 0
10855:          End If
10860:          If vtDirfGlo(e, 7) < 0 Then
10865:              vtDirfGlo(e, 7) = 0
10870:          End If
10875:          If vtDirfGlo(e, 11) < 0 Then
10880:              vtDirfGlo(e, 11) = 0
10885:          End If
10890:          If vtDirfGlo(e, 14) < 0 Then
10895:              vtDirfGlo(e, 14) = 0
10900:          End If
10905:          If vtDirfGlo(e, 16) < 0 Then
10910:              vtDirfGlo(e, 16) = 0
10915:          End If
10920:          If vtDirfGlo(e, 21) < 0 Then
10925:              vtDirfGlo(e, 21) = 0
10930:          End If
10935:          If vtDirfGlo(e, 22) < 0 Then
10940:              vtDirfGlo(e, 22) = 0
10945:          End If
10950:          If vtDirfGlo(e, 23) < 0 Then
10955:              vtDirfGlo(e, 23) = 0
10960:          End If
10965:          If vtDirfGlo(e, 24) < 0 Then
10970:              vtDirfGlo(e, 24) = 0
10975:          End If
10980:          If vtDirfGlo(e, 25) < 0 Then
10985:              vtDirfGlo(e, 25) = 0
10990:          End If
10995:          If vtDirfGlo(e, 26) < 0 Then
11000:              vtDirfGlo(e, 26) = 0
11005:          End If
11010:          If vtDirfGlo(e, 27) < 0 Then
11015:              vtDirfGlo(e, 27) = 0
11020:          End If
11025:          If vtDirfGlo(e, 28) < 0 Then
11030:              vtDirfGlo(e, 28) = 0
11035:          End If
11040:          If vtDirfGlo(e, 29) < 0 Then
11045:              vtDirfGlo(e, 29) = 0
11050:          End If
11055:          If vtDirfGlo(e, 30) < 0 Then
11060:              vtDirfGlo(e, 30) = 0
11065:          End If
11070:          If vtDirfGlo(e, 31) < 0 Then
11075:              vtDirfGlo(e, 31) = 0
11080:          End If
11085:          If vtDirfGlo(e, 32) < 0 Then
11090:              vtDirfGlo(e, 32) = 0
11095:          End If
11100:          If vtDirfGlo(e, 33) < 0 Then
11105:              vtDirfGlo(e, 33) = 0
11110:          End If
11115:          If vtDirfGlo(e, 34) < 0 Then
11120:              vtDirfGlo(e, 34) = 0
11125:          End If
11130:          If vtDirfGlo(e, 35) < 0 Then
11135:              vtDirfGlo(e, 35) = 0
11140:          End If
11145:          If vtDirfGlo(e, 36) < 0 Then
11150:              vtDirfGlo(e, 36) = 0
11155:          End If
11160:          If vtDirfGlo(e, 37) < 0 Then
11165:              vtDirfGlo(e, 37) = 0
11170:          End If
11175:          If vtDirfGlo(e, 38) < 0 Then
11180:              vtDirfGlo(e, 38) = 0
11185:          End If
11190:          If vtDirfGlo(e, 39) < 0 Then
11195:              vtDirfGlo(e, 39) = 0
11200:          End If
11205:          If vtDirfGlo(e, 40) < 0 Then
11210:              vtDirfGlo(e, 40) = 0
11215:          End If
11220:          For f = 51 To 260
11225:              If vtDirfGlo(e, f) < 0 Then
11230:                  vtDirfGlo(e, f) = 0
11235:              End If
11240:          Next
11245:      Next
11250:  Else
11255:      For e = 1 To 13
11260:          If vtDirfGlo(e, 1) <= 0 Then
11265:              vtDirfGlo(e, 1) = 0
11270:              vtDirfGlo(e, 2) = 0
11275:              vtDirfGlo(e, 3) = 0
11280:              vtDirfGlo(e, 4) = 0
11285:              vtDirfGlo(e, 5) = 0
11290:              vtDirfGlo(e, 6) = 0
11295:              vtDirfGlo(e, 7) = 0
11300:              If vtDirfGlo(e, 11) <= 0 Then
11305:                  vtDirfGlo(e, 11) = 0
11310:                  vtDirfGlo(e, 14) = 0
11315:                  vtDirfGlo(e, 16) = 0
11320:              End If
11325:          End If
11330:          If vtDirfGlo(e, 21) < 0 Then
11335:              vtDirfGlo(e, 21) = 0
11340:          End If
11345:          If vtDirfGlo(e, 22) < 0 Then
11350:              vtDirfGlo(e, 22) = 0
11355:          End If
11360:          If vtDirfGlo(e, 23) < 0 Then
11365:              vtDirfGlo(e, 23) = 0
11370:          End If
11375:          If vtDirfGlo(e, 24) < 0 Then
11380:              vtDirfGlo(e, 24) = 0
11385:          End If
11390:          If vtDirfGlo(e, 25) < 0 Then
11395:              vtDirfGlo(e, 25) = 0
11400:          End If
11405:          If vtDirfGlo(e, 26) < 0 Then
11410:              vtDirfGlo(e, 26) = 0
11415:          End If
11420:          If vtDirfGlo(e, 27) < 0 Then
11425:              vtDirfGlo(e, 27) = 0
11430:          End If
11435:          If vtDirfGlo(e, 28) < 0 Then
11440:              vtDirfGlo(e, 28) = 0
11445:          End If
11450:          If vtDirfGlo(e, 29) < 0 Then
11455:              vtDirfGlo(e, 29) = 0
11460:          End If
11465:          If vtDirfGlo(e, 30) < 0 Then
11470:              vtDirfGlo(e, 30) = 0
11475:          End If
11480:          If vtDirfGlo(e, 31) < 0 Then
11485:              vtDirfGlo(e, 31) = 0
11490:          End If
11495:          If vtDirfGlo(e, 32) < 0 Then
11500:              vtDirfGlo(e, 32) = 0
11505:          End If
11510:          If vtDirfGlo(e, 33) < 0 Then
11515:              vtDirfGlo(e, 33) = 0
11520:          End If
11525:          If vtDirfGlo(e, 34) < 0 Then
11530:              vtDirfGlo(e, 34) = 0
11535:          End If
11540:          If vtDirfGlo(e, 35) < 0 Then
11545:              vtDirfGlo(e, 35) = 0
11550:          End If
11555:          If vtDirfGlo(e, 36) < 0 Then
11560:              vtDirfGlo(e, 36) = 0
11565:          End If
11570:          If vtDirfGlo(e, 37) < 0 Then
11575:              vtDirfGlo(e, 37) = 0
11580:          End If
11585:          If vtDirfGlo(e, 38) < 0 Then
11590:              vtDirfGlo(e, 38) = 0
11595:          End If
11600:          If vtDirfGlo(e, 39) < 0 Then
11605:              vtDirfGlo(e, 39) = 0
11610:          End If
11615:          If vtDirfGlo(e, 40) < 0 Then
11620:              vtDirfGlo(e, 40) = 0
11625:          End If
11630:          For f = 51 To 260
11635:              If vtDirfGlo(e, f) < 0 Then
11640:                  vtDirfGlo(e, f) = 0
11645:              End If
11650:          Next
11655:      Next
11660:  End If
11665:  For e = 1 To 13
11670:      For f = 1 To 7
11675:          vtDirfGlo(14, f) = vtDirfGlo(14, f) + vtDirfGlo(e, f)
11680:      Next
11685:      vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(e, 11)
11690:      vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(e, 14)
11695:      vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(e, 16)
11700:      vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(e, 21)
11705:      vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(e, 22)
11710:      vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(e, 23)
11715:      vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(e, 24)
11720:      vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(e, 25)
11725:      vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(e, 26)
11730:      vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(e, 27)
11735:      vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(e, 28)
11740:      vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(e, 29)
11745:      vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(e, 30)
11750:      vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(e, 31)
11755:      vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(e, 32)
11760:      vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(e, 33)
11765:      vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(e, 34)
11770:      vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(e, 35)
11775:      vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(e, 36)
11780:      vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(e, 37)
11785:      vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(e, 38)
11790:      vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(e, 39)
11795:      vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(e, 40)
11800:      For f = 51 To 260
11805:          vtDirfGlo(14, f) = vtDirfGlo(14, f) + vtDirfGlo(e, f)
11810:      Next
11815:  Next
11820:  If vtDirfGlo(14, 22) < txValAnualMinimo.Text Then
11825:      For f = 1 To 14
11830:          vtDirfGlo(f, 22) = 0
11835:      Next
11840:  End If
11845:  If vtDirfGlo(14, 26) < txValAnualMinimo.Text Then
11850:      For f = 1 To 14
11855:          vtDirfGlo(f, 26) = 0
11860:      Next
11865:  End If
11870:  If vtDirfGlo(14, 27) < txValAnualMinimo.Text Then
11875:      For f = 1 To 14
11880:          vtDirfGlo(f, 27) = 0
11885:      Next
11890:  End If
11895:  If vtDirfGlo(14, 28) < txValAnualMinimo.Text Then
11900:      For f = 1 To 14
11905:          vtDirfGlo(f, 28) = 0
11910:      Next
11915:  End If
11920:  TotRendIsentos = 0
11925:  For f = 1 To 10
11930:      TotRendIsentos = TotRendIsentos + vtDirfGlo(14, f + 20)
11935:  Next
11940:  For f = 1 To 10
11945:      TotRendIsentos = TotRendIsentos + vtDirfGlo(14, f + 30)
11950:  Next
11955:  If codRetAnt = "0561" Then
11960:      If vtDirfGlo(14, 3) > 0 Then
11965:          GoTo GravaCol
            Else
11975:          If chkExigSusp.Value = 0 Then
11980:              If vtDirfGlo(14, 1) >= txValAnualMinimo.Text Then
11985:                  GoTo GravaCol
                    Else
11995:                  If chkTratamAbono.Value = 1 Then
12000:                      If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
12005:                          GoTo GravaCol
                            Else
12015:                          GoTo NGravaCol
                            End If
                        Else
12030:                      If TotRendIsentos <> 0 Then
12035:                          GoTo GravaCol
                            Else
12045:                          GoTo NGravaCol
                            End If
                        End If
                    End If
                Else
12065:              If (vtDirfGlo(14, 1) + vtDirfGlo(14, 11)) >= txValAnualMinimo.Text Then
12070:                  GoTo GravaCol
                    Else
12080:                  If vtDirfGlo(14, 11) > 0 Then
12085:                      GoTo GravaCol
                        Else
12095:                      GoTo NGravaCol
                        End If
                    End If
                End If
            End If
        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
12110:      If vtDirfGlo(14, 3) > 0 Then
12115:          GoTo GravaCol
            Else
12125:          If chkExigSusp.Value = 0 Then
12130:              If vtDirfGlo(14, 1) > txVal.Text Then
12135:                  GoTo GravaCol
                    Else
12145:                  If TotRendIsentos <> 0 Then
12150:                      GoTo GravaCol
                        Else
12160:                      GoTo NGravaCol
                        End If
                    End If
                Else
12175:              If (vtDirfGlo(14, 1) + vtDirfGlo(14, 11)) > txVal.Text Then
12180:                  GoTo GravaCol
                    Else
12190:                  If vtDirfGlo(14, 11) > 0 Then
12195:                      GoTo GravaCol
                        Else
12205:                      GoTo NGravaCol
                        End If
                    End If
                End If
            End If
        Else
12220:      If vtDirfGlo(14, 3) > 0 Then
12225:      Else
12235:          If vtDirfGlo(14, 1) > 0 Then
12240:          Else
12250:              If TotRendIsentos <> 0 Then
12255:              Else
12265:                  GoTo NGravaCol
                    End If
                End If
            End If
        End If

' Reached when a person qualifies, including by falling through the last branch when column 3 or 1
' of row 14 is positive or TotRendIsentos is nonzero. With chkExigSusp checked, rows 1 to 13 lose
' columns 1 to 7 and 21 to 260. Columns 11, 14 and 16 and the row 14 totals already summed are
' left as they are. Nothing is written while identifAnt is empty, as on the first row. vtDirfAux
' is cleared before fGravaRegDirf is called. If that call returns False, a message shows
' identifAnt and matrExtAnt, and the function returns -1 without loading the current row.
GravaCol:
12285:  If chkExigSusp.Value = 1 Then
12290:      For e = 1 To 13
12295:          vtDirfGlo(e, 1) = 0
12300:          vtDirfGlo(e, 2) = 0
12305:          vtDirfGlo(e, 3) = 0
12310:          vtDirfGlo(e, 4) = 0
12315:          vtDirfGlo(e, 5) = 0
12320:          vtDirfGlo(e, 6) = 0
12325:          vtDirfGlo(e, 7) = 0
12330:          vtDirfGlo(e, 21) = 0
12335:          vtDirfGlo(e, 22) = 0
12340:          vtDirfGlo(e, 23) = 0
12345:          vtDirfGlo(e, 24) = 0
12350:          vtDirfGlo(e, 25) = 0
12355:          vtDirfGlo(e, 26) = 0
12360:          vtDirfGlo(e, 27) = 0
12365:          vtDirfGlo(e, 28) = 0
12370:          vtDirfGlo(e, 29) = 0
12375:          vtDirfGlo(e, 30) = 0
12380:          vtDirfGlo(e, 31) = 0
12385:          vtDirfGlo(e, 32) = 0
12390:          vtDirfGlo(e, 33) = 0
12395:          vtDirfGlo(e, 34) = 0
12400:          vtDirfGlo(e, 35) = 0
12405:          vtDirfGlo(e, 36) = 0
12410:          vtDirfGlo(e, 37) = 0
12415:          vtDirfGlo(e, 38) = 0
12420:          vtDirfGlo(e, 39) = 0
12425:          vtDirfGlo(e, 40) = 0
12430:          For f = 41 To 260
12435:              vtDirfGlo(e, f) = 0
12440:          Next
12445:      Next
12450:  End If
12455:  If identifAnt = "" Then
12460:  Else
12470:      For e = 1 To 14
12475:          For f = 1 To 260
12480:              vtDirfAux(e, f) = 0
12485:          Next
12490:      Next
12495:      If fGravaRegDirf(pTpPess) = False Then
12500:          MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.Critical, "Erro Geração DIRF")
12505:          fGrvDirfCol = -1
12510:          Exit Function
            End If
12520:      DoEvents6()
12525:  End If

' Reached both after a write and when the person is skipped. On the final call (pPtGrv = 1) no row
' is loaded, and the return value keeps its default 0. Otherwise the current row becomes the new
' previous key. All 14 rows of vtDirfGlo are cleared, and the row's vtDirf values are moved in
' with the same rules as the matching-key path above. A change in either block must be repeated in
' the other. The month trackers were reset above, so the first row of the new person always counts
' its column 4. identifAtu is set to identifAnt so that both hold the same value for the next
' comparison.
NGravaCol:
12530:  If pPtGrv = 1 Then
12535:  Else
12545:      filialAnt = filialAtu
12550:      codRetAnt = dsethea.Fields("tppCodRetencao").Value
12555:      codPesAnt = dsethea.Fields("fihCodPessoa").Value
12560:      nomeAnt = dsethea.Fields("mteNomeExtenso").Value
12565:      matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
12570:      If pTpPess = 1 Then                           'FISICA
12575:          If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
12580:              identifAnt = ""
12585:          Else
12590:              identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
12595:          End If
12600:      Else                                           'JURIDICA
12605:          If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
12610:              identifAnt = ""
12615:          Else
12620:              identifAnt = dsethea.Fields("pjuCGCCompleto").Value
12625:          End If
12630:      End If
12635:      identifAtu = identifAnt
12640:      For e = 1 To 14
12645:          For f = 1 To 260
12650:              vtDirfGlo(e, f) = 0
12655:          Next
12660:      Next
12665:      For e = 1 To 13
12670:          For f = 1 To 3
12675:              vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
12680:          Next
12685:          For f = 5 To 7
12690:              vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
12695:          Next
12700:          vtDirfGlo(e, 11) = vtDirfGlo(e, 11) + vtDirf(e, 11)
12705:          vtDirfGlo(e, 16) = vtDirfGlo(e, 16) + vtDirf(e, 16)
12710:          For f = 21 To 30
12715:              vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
12720:          Next
12725:          For f = 31 To 40
12730:              vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
12735:          Next
12740:          For f = 131 To 151 + 10
12745:              vtDirfGlo(e, f) = vtDirfGlo(e, f) + vtDirf(e, f)
12750:          Next
12755:          If e < 13 Then
12760:              If vtDirf(e, 1) > 0 And RendSal > 0 And vtDirf(e, 4) > 0 Then
12765:                  If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
12770:                      vtDirfGlo(e, 4) = vtDirfGlo(e, 4) + vtDirf(e, 4)
12775:                      mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
12780:                  End If
12785:              End If
12790:              If vtDirf(e, 1) > 0 And RendFer > 0 And vtDirf(e, 4) > 0 Then
12795:                  If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
12800:                      vtDirfGlo(e, 4) = vtDirfGlo(e, 4) + vtDirf(e, 4)
12805:                      mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
12810:                  End If
12815:              End If
12820:              If vtDirf(e, 1) > 0 And RendPL > 0 And vtDirf(e, 4) > 0 Then
12825:                  If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
12830:                      vtDirfGlo(e, 4) = vtDirfGlo(e, 4) + vtDirf(e, 4)
12835:                      mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
12840:                  End If
12845:              End If
12850:              If vtDirf(e, 4) > 0 And (RendSal = 0 And RendFer = 0 And RendPL = 0) Then
12855:                  vtDirfGlo(e, 4) = vtDirf(e, 4)
12860:              End If
12865:              If vtDirf(e, 11) > 0 And vtDirf(e, 4) > 0 Then
12870:                  vtDirfGlo(e, 14) = vtDirfGlo(e, 14) + vtDirf(e, 4)
12875:              End If
12880:              If vtDirf(e, 31) > 0 And vtDirf(e, 34) > 0 Then
12885:                  vtDirfGlo(e, 34) = vtDirf(e, 34)
12890:              End If
12895:          Else
12900:              If vtDirf(e, 4) > 0 Then
12905:                  vtDirfGlo(e, 4) = vtDirf(e, 4)
12910:              End If
12915:          End If
12920:          vtDirf(e, 1) = 0
12925:          vtDirf(e, 2) = 0
12930:          vtDirf(e, 3) = 0
12935:          vtDirf(e, 4) = 0
12940:          vtDirf(e, 5) = 0
12945:          vtDirf(e, 6) = 0
12950:          vtDirf(e, 7) = 0
12955:          vtDirf(e, 11) = 0
12960:          vtDirf(e, 14) = 0
12965:          vtDirf(e, 16) = 0
12970:          vtDirf(e, 21) = 0
12975:          vtDirf(e, 22) = 0
12980:          vtDirf(e, 23) = 0
12985:          vtDirf(e, 24) = 0
12990:          vtDirf(e, 25) = 0
12995:          vtDirf(e, 26) = 0
13000:          vtDirf(e, 27) = 0
13005:          vtDirf(e, 28) = 0
13010:          vtDirf(e, 29) = 0
13015:          vtDirf(e, 30) = 0
13020:          vtDirf(e, 31) = 0
13025:          vtDirf(e, 32) = 0
13030:          vtDirf(e, 33) = 0
13035:          vtDirf(e, 34) = 0
13040:          vtDirf(e, 35) = 0
13045:          vtDirf(e, 36) = 0
13050:          vtDirf(e, 37) = 0
13055:          vtDirf(e, 38) = 0
13060:          vtDirf(e, 39) = 0
13065:          vtDirf(e, 40) = 0
13070:          For f = 41 To 260
13075:              vtDirf(e, f) = 0
13080:          Next
13085:      Next
13090:      vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
13095:      vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
13100:      DedTotINSS = 0
13105:      DedParcINSS = 0
13110:      RendSal = 0
13115:      RendFer = 0
13120:      RendPL = 0
13125:      fGrvDirfCol = 0
13130:  End If
' Single exit point, also used by the error handler.
L3:
13135:  Exit Function
' Every statement carries a numeric label so that Erl can report where the error happened. The
' message includes the previous key, because that is the person being processed. Resume L3 clears
' the error state before leaving with -1.
L4:
13145:  CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & "Lin.: " & Erl)
13150:  fGrvDirfCol = -1
13155:  Resume L3
    End Function

End Class
