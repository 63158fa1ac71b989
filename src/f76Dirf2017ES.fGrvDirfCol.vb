Imports VBLibrary.VB6Methods
Imports VBLibrary.VBRUN.CheckBoxConstants

Partial Class f76Dirf2017ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Groups consecutive dsethea records by branch, withholding code and identifier (CPF when
    ''' pTpPess is 1, otherwise CGC), keeping running totals across calls in vtDirfGlo, vtDirf,
    ''' vtDedINSS and the "Ant" fields. When pPtGrv is 0 and the record matches the previous person,
    ''' it adds vtDirf into vtDirfGlo, clears vtDirf and returns 0. Otherwise it closes the previous
    ''' person: INSS deductions go into column 5, non-positive amounts are zeroed, and rows 1 to 13
    ''' are summed into row 14. Columns 22 and 26 to 28 are dropped below txValAnualMinimo, and
    ''' rules per withholding code decide whether fGravaRegDirf writes the person. Returns 0, or -1
    ''' on failure.
    ''' </summary>
    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short

10000:  Dim NroMes As Short
10005:  Dim NroLin As Short

10010:  On Error GoTo L4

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

10125:                  For NroMes = 1 To 13
                            'Move Mensal Pessoa - Outros anos
                            'informações de getRendimentos
10130:                      For NroLin = 1 To 3
10135:                          vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
10140:                      Next NroLin
10145:                      For NroLin = 5 To 7
10150:                          vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
10155:                      Next NroLin
10160:                      vtDirfGlo(NroMes, 11) = vtDirfGlo(NroMes, 11) + vtDirf(NroMes, 11)
10165:                      vtDirfGlo(NroMes, 16) = vtDirfGlo(NroMes, 16) + vtDirf(NroMes, 16)
                            'informações de getRendimentosIsentos
10170:                      For NroLin = 21 To 30
10175:                          vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
10180:                      Next NroLin
10185:                      For NroLin = 31 To 40
10190:                          vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
10195:                      Next NroLin
                            'informações de getRendimentosSufBenef
10200:                      For NroLin = 131 To 161
10205:                          vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
10210:                      Next NroLin

10215:                      If NroMes < 13 Then
10220:                          If vtDirf(NroMes, 1) > 0 And RendSal > 0 And vtDirf(NroMes, 4) > 0 Then
10225:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
10230:                                  vtDirfGlo(NroMes, 4) = vtDirfGlo(NroMes, 4) + vtDirf(NroMes, 4)
10235:                                  mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
10240:                              End If
10245:                          End If
10250:                          If vtDirf(NroMes, 1) > 0 And RendFer > 0 And vtDirf(NroMes, 4) > 0 Then
10255:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
10260:                                  vtDirfGlo(NroMes, 4) = vtDirfGlo(NroMes, 4) + vtDirf(NroMes, 4)
10265:                                  mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
10270:                              End If
10275:                          End If
10280:                          If vtDirf(NroMes, 1) > 0 And RendPL > 0 And vtDirf(NroMes, 4) > 0 Then
10285:                              If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
10290:                                  vtDirfGlo(NroMes, 4) = vtDirfGlo(NroMes, 4) + vtDirf(NroMes, 4)
10295:                                  mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
10300:                              End If
10305:                          End If
10310:                          If vtDirf(NroMes, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
10315:                              vtDirfGlo(NroMes, 4) = vtDirf(NroMes, 4)
10320:                          End If
10325:                          If vtDirf(NroMes, 11) > 0 And vtDirf(NroMes, 4) > 0 Then
10330:                              vtDirfGlo(NroMes, 14) = vtDirfGlo(NroMes, 14) + vtDirf(NroMes, 4)
10335:                          End If
10340:                          If vtDirf(NroMes, 31) > 0 And vtDirf(NroMes, 34) > 0 Then
10345:                              vtDirfGlo(NroMes, 34) = vtDirf(NroMes, 34)
10350:                          End If
10355:                      Else 'NroMes = 13
10360:                          If vtDirf(NroMes, 4) > 0 Then
10365:                              vtDirfGlo(NroMes, 4) = vtDirf(NroMes, 4)
10370:                          End If
10375:                      End If

10380:                      vtDirf(NroMes, 1) = 0
10385:                      vtDirf(NroMes, 2) = 0
10390:                      vtDirf(NroMes, 3) = 0
10395:                      vtDirf(NroMes, 4) = 0
10400:                      vtDirf(NroMes, 5) = 0
10405:                      vtDirf(NroMes, 6) = 0
10410:                      vtDirf(NroMes, 7) = 0
10415:                      vtDirf(NroMes, 11) = 0
10420:                      vtDirf(NroMes, 14) = 0
10425:                      vtDirf(NroMes, 16) = 0
10430:                      vtDirf(NroMes, 21) = 0
10435:                      vtDirf(NroMes, 22) = 0
10440:                      vtDirf(NroMes, 23) = 0
10445:                      vtDirf(NroMes, 24) = 0
10450:                      vtDirf(NroMes, 25) = 0
10455:                      vtDirf(NroMes, 26) = 0
10460:                      vtDirf(NroMes, 27) = 0
10465:                      vtDirf(NroMes, 28) = 0
10470:                      vtDirf(NroMes, 29) = 0
10475:                      vtDirf(NroMes, 30) = 0
10480:                      vtDirf(NroMes, 31) = 0
10485:                      vtDirf(NroMes, 32) = 0
10490:                      vtDirf(NroMes, 33) = 0
10495:                      vtDirf(NroMes, 34) = 0
10500:                      vtDirf(NroMes, 35) = 0
10505:                      vtDirf(NroMes, 36) = 0
10510:                      vtDirf(NroMes, 37) = 0
10515:                      vtDirf(NroMes, 38) = 0
10520:                      vtDirf(NroMes, 39) = 0
10525:                      vtDirf(NroMes, 40) = 0
10530:                      For NroLin = 41 To 260
10535:                          vtDirf(NroMes, NroLin) = 0
10540:                      Next NroLin
10545:                  Next NroMes

10550:                  vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
10555:                  vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS

10560:                  DedTotINSS = 0
10565:                  DedParcINSS = 0
10570:                  RendSal = 0
10575:                  RendFer = 0
10580:                  RendPL = 0

10585:                  fGrvDirfCol = 0

10590:                  Exit Function

10595:              End If
10600:          End If
10605:      End If
10610:  End If

10615:  For NroMes = 1 To 12
10620:      If vtDedINSS(1, NroMes) >= 0 Then
10625:          vtDirfGlo(NroMes, 5) = vtDirfGlo(NroMes, 5) + vtDedINSS(1, NroMes)
10630:      Else
10635:          vtDirfGlo(NroMes, 5) = vtDirfGlo(NroMes, 5) + vtDedINSS(2, NroMes)
10640:      End If
10645:  Next NroMes

10650:  For NroMes = 1 To 12
10655:      vtDedINSS(1, NroMes) = 0
10660:      vtDedINSS(2, NroMes) = 0
10665:  Next NroMes

10670:  mesAntSal = 0
10675:  mesAntFer = 0
10680:  mesAntPL = 0
10685:  mesAntSalDD = 0
10690:  mesAntFerDD = 0
10695:  mesAntPLDD = 0
10700:  mes13SalDD = 0

10705:  For NroMes = 1 To 13
            'Desconta dedução da base
10710:      If vtDirfGlo(NroMes, 16) > 0 Then
10715:          If vtDirfGlo(NroMes, 11) > 0 Then
10720:              vtDirfGlo(NroMes, 6) = vtDirfGlo(NroMes, 6) - vtDirfGlo(NroMes, 11)
10725:              If vtDirfGlo(NroMes, 6) < 0 Then
10730:                  vtDirfGlo(NroMes, 6) = 0
10735:              End If
10740:              vtDirfGlo(NroMes, 6) = Format6(vtDirfGlo(NroMes, 6), "#,##0.00", 0, 0)
10745:          End If
10750:      End If
10755:  Next NroMes

10760:  If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
10765:      For NroMes = 1 To 13

10770:          If vtDirfGlo(NroMes, 1) < 0 Then
10775:              vtDirfGlo(NroMes, 1) = 0
10780:          End If

10785:          If vtDirfGlo(NroMes, 2) < 0 Then
10790:              vtDirfGlo(NroMes, 2) = 0
10795:          End If

10800:          If vtDirfGlo(NroMes, 3) < 0 Then
10805:              vtDirfGlo(NroMes, 3) = 0
10810:          End If

10815:          If vtDirfGlo(NroMes, 4) < 0 Then
10820:              vtDirfGlo(NroMes, 4) = 0
10825:          End If

10830:          If vtDirfGlo(NroMes, 5) < 0 Then
10835:              vtDirfGlo(NroMes, 5) = 0
10840:          End If

10845:          If vtDirfGlo(NroMes, 6) < 0 Then
10850:              vtDirfGlo(NroMes, 6) = 0
10855:          End If

10860:          If vtDirfGlo(NroMes, 7) < 0 Then
10865:              vtDirfGlo(NroMes, 7) = 0
10870:          End If

10875:          If vtDirfGlo(NroMes, 11) < 0 Then
10880:              vtDirfGlo(NroMes, 11) = 0
10885:          End If

10890:          If vtDirfGlo(NroMes, 14) < 0 Then
10895:              vtDirfGlo(NroMes, 14) = 0
10900:          End If

10905:          If vtDirfGlo(NroMes, 16) < 0 Then
10910:              vtDirfGlo(NroMes, 16) = 0
10915:          End If

10920:          If vtDirfGlo(NroMes, 21) < 0 Then
10925:              vtDirfGlo(NroMes, 21) = 0
10930:          End If

10935:          If vtDirfGlo(NroMes, 22) < 0 Then
10940:              vtDirfGlo(NroMes, 22) = 0
10945:          End If

10950:          If vtDirfGlo(NroMes, 23) < 0 Then
10955:              vtDirfGlo(NroMes, 23) = 0
10960:          End If

10965:          If vtDirfGlo(NroMes, 24) < 0 Then
10970:              vtDirfGlo(NroMes, 24) = 0
10975:          End If

10980:          If vtDirfGlo(NroMes, 25) < 0 Then
10985:              vtDirfGlo(NroMes, 25) = 0
10990:          End If

10995:          If vtDirfGlo(NroMes, 26) < 0 Then
11000:              vtDirfGlo(NroMes, 26) = 0
11005:          End If

11010:          If vtDirfGlo(NroMes, 27) < 0 Then
11015:              vtDirfGlo(NroMes, 27) = 0
11020:          End If

11025:          If vtDirfGlo(NroMes, 28) < 0 Then
11030:              vtDirfGlo(NroMes, 28) = 0
11035:          End If

11040:          If vtDirfGlo(NroMes, 29) < 0 Then
11045:              vtDirfGlo(NroMes, 29) = 0
11050:          End If

11055:          If vtDirfGlo(NroMes, 30) < 0 Then
11060:              vtDirfGlo(NroMes, 30) = 0
11065:          End If

11070:          If vtDirfGlo(NroMes, 31) < 0 Then
11075:              vtDirfGlo(NroMes, 31) = 0
11080:          End If

11085:          If vtDirfGlo(NroMes, 32) < 0 Then
11090:              vtDirfGlo(NroMes, 32) = 0
11095:          End If

11100:          If vtDirfGlo(NroMes, 33) < 0 Then
11105:              vtDirfGlo(NroMes, 33) = 0
11110:          End If

11115:          If vtDirfGlo(NroMes, 34) < 0 Then
11120:              vtDirfGlo(NroMes, 34) = 0
11125:          End If

11130:          If vtDirfGlo(NroMes, 35) < 0 Then
11135:              vtDirfGlo(NroMes, 35) = 0
11140:          End If

11145:          If vtDirfGlo(NroMes, 36) < 0 Then
11150:              vtDirfGlo(NroMes, 36) = 0
11155:          End If

11160:          If vtDirfGlo(NroMes, 37) < 0 Then
11165:              vtDirfGlo(NroMes, 37) = 0
11170:          End If

11175:          If vtDirfGlo(NroMes, 38) < 0 Then
11180:              vtDirfGlo(NroMes, 38) = 0
11185:          End If

11190:          If vtDirfGlo(NroMes, 39) < 0 Then
11195:              vtDirfGlo(NroMes, 39) = 0
11200:          End If

11205:          If vtDirfGlo(NroMes, 40) < 0 Then
11210:              vtDirfGlo(NroMes, 40) = 0
11215:          End If

11220:          For NroLin = 51 To 260
11225:              If vtDirfGlo(NroMes, NroLin) < 0 Then
11230:                  vtDirfGlo(NroMes, NroLin) = 0
11235:              End If
11240:          Next NroLin
11245:      Next NroMes

11250:  Else
            'Soh gta valores positivos
11255:      For NroMes = 1 To 13

11260:          If vtDirfGlo(NroMes, 1) <= 0 Then
11265:              vtDirfGlo(NroMes, 1) = 0
11270:              vtDirfGlo(NroMes, 2) = 0
11275:              vtDirfGlo(NroMes, 3) = 0
11280:              vtDirfGlo(NroMes, 4) = 0
11285:              vtDirfGlo(NroMes, 5) = 0
11290:              vtDirfGlo(NroMes, 6) = 0
11295:              vtDirfGlo(NroMes, 7) = 0
11300:              If vtDirfGlo(NroMes, 11) <= 0 Then
11305:                  vtDirfGlo(NroMes, 11) = 0
11310:                  vtDirfGlo(NroMes, 14) = 0
11315:                  vtDirfGlo(NroMes, 16) = 0
11320:              End If
11325:          End If

11330:          If vtDirfGlo(NroMes, 21) < 0 Then
11335:              vtDirfGlo(NroMes, 21) = 0
11340:          End If

11345:          If vtDirfGlo(NroMes, 22) < 0 Then
11350:              vtDirfGlo(NroMes, 22) = 0
11355:          End If

11360:          If vtDirfGlo(NroMes, 23) < 0 Then
11365:              vtDirfGlo(NroMes, 23) = 0
11370:          End If

11375:          If vtDirfGlo(NroMes, 24) < 0 Then
11380:              vtDirfGlo(NroMes, 24) = 0
11385:          End If

11390:          If vtDirfGlo(NroMes, 25) < 0 Then
11395:              vtDirfGlo(NroMes, 25) = 0
11400:          End If

11405:          If vtDirfGlo(NroMes, 26) < 0 Then
11410:              vtDirfGlo(NroMes, 26) = 0
11415:          End If

11420:          If vtDirfGlo(NroMes, 27) < 0 Then
11425:              vtDirfGlo(NroMes, 27) = 0
11430:          End If

11435:          If vtDirfGlo(NroMes, 28) < 0 Then
11440:              vtDirfGlo(NroMes, 28) = 0
11445:          End If

11450:          If vtDirfGlo(NroMes, 29) < 0 Then
11455:              vtDirfGlo(NroMes, 29) = 0
11460:          End If

11465:          If vtDirfGlo(NroMes, 30) < 0 Then
11470:              vtDirfGlo(NroMes, 30) = 0
11475:          End If

11480:          If vtDirfGlo(NroMes, 31) < 0 Then
11485:              vtDirfGlo(NroMes, 31) = 0
11490:          End If

11495:          If vtDirfGlo(NroMes, 32) < 0 Then
11500:              vtDirfGlo(NroMes, 32) = 0
11505:          End If

11510:          If vtDirfGlo(NroMes, 33) < 0 Then
11515:              vtDirfGlo(NroMes, 33) = 0
11520:          End If

11525:          If vtDirfGlo(NroMes, 34) < 0 Then
11530:              vtDirfGlo(NroMes, 34) = 0
11535:          End If

11540:          If vtDirfGlo(NroMes, 35) < 0 Then
11545:              vtDirfGlo(NroMes, 35) = 0
11550:          End If

11555:          If vtDirfGlo(NroMes, 36) < 0 Then
11560:              vtDirfGlo(NroMes, 36) = 0
11565:          End If

11570:          If vtDirfGlo(NroMes, 37) < 0 Then
11575:              vtDirfGlo(NroMes, 37) = 0
11580:          End If

11585:          If vtDirfGlo(NroMes, 38) < 0 Then
11590:              vtDirfGlo(NroMes, 38) = 0
11595:          End If

11600:          If vtDirfGlo(NroMes, 39) < 0 Then
11605:              vtDirfGlo(NroMes, 39) = 0
11610:          End If

11615:          If vtDirfGlo(NroMes, 40) < 0 Then
11620:              vtDirfGlo(NroMes, 40) = 0
11625:          End If

11630:          For NroLin = 51 To 260
11635:              If vtDirfGlo(NroMes, NroLin) < 0 Then
11640:                  vtDirfGlo(NroMes, NroLin) = 0
11645:              End If
11650:          Next NroLin
11655:      Next NroMes
11660:  End If

        'Copia total movimentações de CPF para vtDirfGlo
11665:  For NroMes = 1 To 13
            'Move Mensal Pessoa - cpf tc03,tc04,tc05
11670:      For NroLin = 1 To 7
11675:          vtDirfGlo(14, NroLin) = vtDirfGlo(14, NroLin) + vtDirfGlo(NroMes, NroLin)
11680:      Next NroLin
11685:      vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(NroMes, 11)
11690:      vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(NroMes, 14)
11695:      vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(NroMes, 16)

11700:      vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(NroMes, 21)
11705:      vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(NroMes, 22)
11710:      vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(NroMes, 23)
11715:      vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(NroMes, 24)
11720:      vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(NroMes, 25)
11725:      vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(NroMes, 26)
11730:      vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(NroMes, 27)
11735:      vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(NroMes, 28)
11740:      vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(NroMes, 29)
11745:      vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(NroMes, 30)
11750:      vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(NroMes, 31)
11755:      vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(NroMes, 32)
11760:      vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(NroMes, 33)
11765:      vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(NroMes, 34)
11770:      vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(NroMes, 35)
11775:      vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(NroMes, 36)
11780:      vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(NroMes, 37)
11785:      vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(NroMes, 38)
11790:      vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(NroMes, 39)
11795:      vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(NroMes, 40)

11800:      For NroLin = 51 To 260
11805:          vtDirfGlo(14, NroLin) = vtDirfGlo(14, NroLin) + vtDirfGlo(NroMes, NroLin)
11810:      Next NroLin
11815:  Next NroMes

        'Recodifica total CPF movimentações (remove cota patronal)
11820:  If vtDirfGlo(14, 22) < txValAnualMinimo.Text Then
11825:      For NroLin = 1 To 14
11830:          vtDirfGlo(NroLin, 22) = 0
11835:      Next NroLin
11840:  End If

11845:  If vtDirfGlo(14, 26) < txValAnualMinimo.Text Then
11850:      For NroLin = 1 To 14
11855:          vtDirfGlo(NroLin, 26) = 0
11860:      Next NroLin
11865:  End If

11870:  If vtDirfGlo(14, 27) < txValAnualMinimo.Text Then
11875:      For NroLin = 1 To 14
11880:          vtDirfGlo(NroLin, 27) = 0
11885:      Next NroLin
11890:  End If

11895:  If vtDirfGlo(14, 28) < txValAnualMinimo.Text Then
11900:      For NroLin = 1 To 14
11905:          vtDirfGlo(NroLin, 28) = 0
11910:      Next NroLin
11915:  End If

11920:  TotRendIsentos = 0
11925:  For NroLin = 1 To 10
11930:      TotRendIsentos += vtDirfGlo(14, NroLin + 20)
11935:  Next NroLin
11940:  For NroLin = 1 To 10
11945:      TotRendIsentos += vtDirfGlo(14, NroLin + 30)
11950:  Next NroLin

11955:  If codRetAnt = "0561" Then
11960:      If vtDirfGlo(14, 3) > 0 Then
11965:          GoTo L0
11970:      End If
11975:      If chkExigSusp.Value = vbUnchecked Then
11980:          If vtDirfGlo(14, 1) >= txValAnualMinimo.Text Then
11985:              GoTo L0
11990:          End If
11995:          If chkTratamAbono.Value = vbChecked Then
12000:              If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
12005:                  GoTo L0
12010:              Else
12015:                  GoTo L1
12020:              End If
12025:          Else
12030:              If TotRendIsentos <> 0 Then
12035:                  GoTo L0
12040:              Else
12045:                  GoTo L1
12050:              End If
12055:          End If
12060:      End If
12065:      If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= txValAnualMinimo.Text Then
12070:          GoTo L0
12075:      End If
12080:      If vtDirfGlo(14, 11) > 0 Then
12085:          GoTo L0
12090:      Else
12095:          GoTo L1
12100:      End If
12105:  ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
12110:      If vtDirfGlo(14, 3) > 0 Then
12115:          GoTo L0
12120:      End If
12125:      If chkExigSusp.Value = vbUnchecked Then
12130:          If vtDirfGlo(14, 1) > txVal.Text Then
12135:              GoTo L0
12140:          End If
12145:          If TotRendIsentos <> 0 Then
12150:              GoTo L0
12155:          Else
12160:              GoTo L1
12165:          End If
12170:      End If
12175:      If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > txVal.Text Then
12180:          GoTo L0
12185:      End If
12190:      If vtDirfGlo(14, 11) > 0 Then
12195:          GoTo L0
12200:      Else
12205:          GoTo L1
12210:      End If
12215:  Else
12220:      If vtDirfGlo(14, 3) > 0 Then
12225:          GoTo L0
12230:      Else
12235:          If vtDirfGlo(14, 1) > 0 Then
12240:              GoTo L0
12245:          End If
12250:          If TotRendIsentos <> 0 Then
12255:              GoTo L0
12260:          Else
12265:              GoTo L1
12270:          End If
12275:      End If
12280:  End If
' Reached only when the previous person qualifies for output. With chkExigSusp checked, columns 1
' to 7 and 21 to 260 are cleared for rows 1 to 13, but the row 14 totals already computed are kept.
' A person whose identifier was empty or null is never written and falls through to L1. vtDirfAux
' must be cleared before fGravaRegDirf runs. On a failed write the function returns -1 before L1,
' so the previous-person state and vtDirfGlo are not replaced by the current record.
L0:
12285:  If chkExigSusp.Value = vbChecked Then
12290:      For NroMes = 1 To 13
                'Move Mensal Pessoa - Outros anos
                'informações de getRendimentos
12295:          vtDirfGlo(NroMes, 1) = 0
12300:          vtDirfGlo(NroMes, 2) = 0
12305:          vtDirfGlo(NroMes, 3) = 0
12310:          vtDirfGlo(NroMes, 4) = 0
12315:          vtDirfGlo(NroMes, 5) = 0
12320:          vtDirfGlo(NroMes, 6) = 0
12325:          vtDirfGlo(NroMes, 7) = 0
                'informações de getRendimentosIsentos
12330:          vtDirfGlo(NroMes, 21) = 0
12335:          vtDirfGlo(NroMes, 22) = 0
12340:          vtDirfGlo(NroMes, 23) = 0
12345:          vtDirfGlo(NroMes, 24) = 0
12350:          vtDirfGlo(NroMes, 25) = 0
12355:          vtDirfGlo(NroMes, 26) = 0
12360:          vtDirfGlo(NroMes, 27) = 0
12365:          vtDirfGlo(NroMes, 28) = 0
12370:          vtDirfGlo(NroMes, 29) = 0
12375:          vtDirfGlo(NroMes, 30) = 0
12380:          vtDirfGlo(NroMes, 31) = 0
12385:          vtDirfGlo(NroMes, 32) = 0
12390:          vtDirfGlo(NroMes, 33) = 0
12395:          vtDirfGlo(NroMes, 34) = 0
12400:          vtDirfGlo(NroMes, 35) = 0
12405:          vtDirfGlo(NroMes, 36) = 0
12410:          vtDirfGlo(NroMes, 37) = 0
12415:          vtDirfGlo(NroMes, 38) = 0
12420:          vtDirfGlo(NroMes, 39) = 0
12425:          vtDirfGlo(NroMes, 40) = 0
                'informações de getRendimentosSufBenef
12430:          For NroLin = 41 To 260
12435:              vtDirfGlo(NroMes, NroLin) = 0
12440:          Next NroLin
12445:      Next NroMes
12450:  End If

12455:  If identifAnt = "" Then
12460:      GoTo L1
12465:  Else

            'Grava saldo no arquivo
            'monta arquivo de saida
12470:      For NroMes = 1 To 14
12475:          For NroLin = 1 To 260
12480:              vtDirfAux(NroMes, NroLin) = 0
12485:          Next NroLin
12490:      Next NroMes

            'grava no arquivo correspondente
12495:      If Not fGravaRegDirf(pTpPess) Then
12500:          MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Erro Geração DIRF")
12505:          fGrvDirfCol = -1
12510:          Exit Function
12515:      End If

12520:      DoEvents6()
12525:  End If

' From here the current record starts a new person. With pPtGrv = 1 the function leaves before
' reading dsethea, and the return value stays at the Short default of 0. Otherwise the "Ant"
' fields are copied from the current record, and identifAtu is set to match so the next call
' compares against the same identifier. vtDirfGlo must be fully cleared for rows 1 to 14 before
' the current vtDirf is moved in, using the same rules as the accumulation step. Afterwards vtDirf
' and the INSS and income flags are zeroed so that the next record adds only its own values. The
' INSS deduction goes into the row for the current record's payment month.
L1:
12530:  If pPtGrv = 1 Then
12535:      Exit Function
12540:  Else

12545:      filialAnt = filialAtu
12550:      codRetAnt = dsethea.Fields("tppCodRetencao").Value
12555:      codPesAnt = dsethea.Fields("fihCodPessoa").Value
12560:      nomeAnt = dsethea.Fields("mteNomeExtenso").Value
12565:      matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
12570:      If pTpPess = 1 Then
12575:          If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
12580:              identifAnt = ""
12585:          Else
12590:              identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
12595:          End If
12600:      Else
12605:          If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
12610:              identifAnt = ""
12615:          Else
12620:              identifAnt = dsethea.Fields("pjuCGCCompleto").Value
12625:          End If
12630:      End If
12635:      identifAtu = identifAnt

            'Inicializa saldo no arquivo global
12640:      For NroMes = 1 To 14
12645:          For NroLin = 1 To 260
12650:              vtDirfGlo(NroMes, NroLin) = 0
12655:          Next NroLin
12660:      Next NroMes

            'ACUMULA VALOR DO MES ANTERIOR NO GLOBAL
12665:      For NroMes = 1 To 13
                'Move Mensal Pessoa - Outros anos
                'informações de getRendimentos
12670:          For NroLin = 1 To 3
12675:              vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
12680:          Next NroLin
12685:          For NroLin = 5 To 7
12690:              vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
12695:          Next NroLin
12700:          vtDirfGlo(NroMes, 11) = vtDirfGlo(NroMes, 11) + vtDirf(NroMes, 11)
12705:          vtDirfGlo(NroMes, 16) = vtDirfGlo(NroMes, 16) + vtDirf(NroMes, 16)
                'informações de getRendimentosIsentos
12710:          For NroLin = 21 To 30
12715:              vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
12720:          Next NroLin
12725:          For NroLin = 31 To 40
12730:              vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
12735:          Next NroLin
                'informações de getRendimentosSufBenef
12740:          For NroLin = 131 To 161
12745:              vtDirfGlo(NroMes, NroLin) = vtDirfGlo(NroMes, NroLin) + vtDirf(NroMes, NroLin)
12750:          Next NroLin

12755:          If NroMes < 13 Then
12760:              If vtDirf(NroMes, 1) > 0 And RendSal > 0 And vtDirf(NroMes, 4) > 0 Then
12765:                  If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
12770:                      vtDirfGlo(NroMes, 4) = vtDirfGlo(NroMes, 4) + vtDirf(NroMes, 4)
12775:                      mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
12780:                  End If
12785:              End If
12790:              If vtDirf(NroMes, 1) > 0 And RendFer > 0 And vtDirf(NroMes, 4) > 0 Then
12795:                  If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
12800:                      vtDirfGlo(NroMes, 4) = vtDirfGlo(NroMes, 4) + vtDirf(NroMes, 4)
12805:                      mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
12810:                  End If
12815:              End If
12820:              If vtDirf(NroMes, 1) > 0 And RendPL > 0 And vtDirf(NroMes, 4) > 0 Then
12825:                  If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
12830:                      vtDirfGlo(NroMes, 4) = vtDirfGlo(NroMes, 4) + vtDirf(NroMes, 4)
12835:                      mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
12840:                  End If
12845:              End If
12850:              If vtDirf(NroMes, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
12855:                  vtDirfGlo(NroMes, 4) = vtDirf(NroMes, 4)
12860:              End If
12865:              If vtDirf(NroMes, 11) > 0 And vtDirf(NroMes, 4) > 0 Then
12870:                  vtDirfGlo(NroMes, 14) = vtDirfGlo(NroMes, 14) + vtDirf(NroMes, 4)
12875:              End If
12880:              If vtDirf(NroMes, 31) > 0 And vtDirf(NroMes, 34) > 0 Then
12885:                  vtDirfGlo(NroMes, 34) = vtDirf(NroMes, 34)
12890:              End If
12895:          Else 'NroMes = 13
12900:              If vtDirf(NroMes, 4) > 0 Then
12905:                  vtDirfGlo(NroMes, 4) = vtDirf(NroMes, 4)
12910:              End If
12915:          End If

12920:          vtDirf(NroMes, 1) = 0
12925:          vtDirf(NroMes, 2) = 0
12930:          vtDirf(NroMes, 3) = 0
12935:          vtDirf(NroMes, 4) = 0
12940:          vtDirf(NroMes, 5) = 0
12945:          vtDirf(NroMes, 6) = 0
12950:          vtDirf(NroMes, 7) = 0
12955:          vtDirf(NroMes, 11) = 0
12960:          vtDirf(NroMes, 14) = 0
12965:          vtDirf(NroMes, 16) = 0
12970:          vtDirf(NroMes, 21) = 0
12975:          vtDirf(NroMes, 22) = 0
12980:          vtDirf(NroMes, 23) = 0
12985:          vtDirf(NroMes, 24) = 0
12990:          vtDirf(NroMes, 25) = 0
12995:          vtDirf(NroMes, 26) = 0
13000:          vtDirf(NroMes, 27) = 0
13005:          vtDirf(NroMes, 28) = 0
13010:          vtDirf(NroMes, 29) = 0
13015:          vtDirf(NroMes, 30) = 0
13020:          vtDirf(NroMes, 31) = 0
13025:          vtDirf(NroMes, 32) = 0
13030:          vtDirf(NroMes, 33) = 0
13035:          vtDirf(NroMes, 34) = 0
13040:          vtDirf(NroMes, 35) = 0
13045:          vtDirf(NroMes, 36) = 0
13050:          vtDirf(NroMes, 37) = 0
13055:          vtDirf(NroMes, 38) = 0
13060:          vtDirf(NroMes, 39) = 0
13065:          vtDirf(NroMes, 40) = 0
13070:          For NroLin = 41 To 260
13075:              vtDirf(NroMes, NroLin) = 0
13080:          Next NroLin
13085:      Next NroMes

13090:      vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
13095:      vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS

13100:      DedTotINSS = 0
13105:      DedParcINSS = 0
13110:      RendSal = 0
13115:      RendFer = 0
13120:      RendPL = 0

13125:      fGrvDirfCol = 0
13130:  End If

' Common exit for the error path. All earlier successful paths set the result or leave it at its
' default before reaching here.
L3:
13135:  Exit Function

' Erl reports the numeric label of the last statement reached, so every statement keeps a unique
' number to locate the failure. The message shows identifAnt and matrExtAnt, which identify the
' previous person rather than necessarily the current record. Resume L3 leaves the function with
' -1.
L4:
13145:  CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & "Lin.: " & Erl)
13150:  fGrvDirfCol = -1
13155:  Resume L3

    End Function

End Class
