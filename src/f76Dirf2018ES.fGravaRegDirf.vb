Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports ADODB
Imports CR77Lib
Imports CR77LibLogin
Partial Friend Class f76Dirf2018ES
  Inherits VBLibrary.VB6Form

  ''' <summary>
  ''' Dependent deduction is never summed. Each period takes the new vtDirfGlo value when it is
  ''' non-zero and otherwise keeps the stored value. DedDp14 is then rebuilt as the sum of the 13
  ''' chosen values, not as new total plus stored total. Example: stored 189.59 and new 0 give
  ''' 189.59, while stored 189.59 and new 379.18 give 379.18, not 568.77.
  ''' </summary>
  Public Function fGravaRegDirf(pTpPess As Short) As Boolean
10000:
10005: Dim i As Short
10010: Dim j As Short
10015:
10020: Dim rs1 As Recordset
10025: Dim iRow As Short
10030: Dim iCol As Short
10035: Dim nSomat As Double
10040:
10045: On Error GoTo 15500
10050: With oDrf
10055:   .CodEmpresa = sCodEmp
10060:   .NroFilial = filialAnt
10065:   .CodRetencao = codRetAnt
10070:   If pTpPess = 1 Then 'fisica
10075:     .Identificacao = identifAnt
10080:
         Else 'juridica
10085:     .Identificacao = identifAnt
10090:
         End If

10095:   .TotalSet = False

10100:   .MontaSet()

         'se jah existe o registro da DIRF, entao eh atualizacao
10105:   If .Retorno = 0 Then
10110:     vtDirfAux(1, 1) = .Rend01
10115:     vtDirfAux(2, 1) = .Rend02
10120:     vtDirfAux(3, 1) = .Rend03
10125:     vtDirfAux(4, 1) = .Rend04
10130:     vtDirfAux(5, 1) = .Rend05
10135:     vtDirfAux(6, 1) = .Rend06
10140:     vtDirfAux(7, 1) = .Rend07
10145:     vtDirfAux(8, 1) = .Rend08
10150:     vtDirfAux(9, 1) = .Rend09
10155:     vtDirfAux(10, 1) = .Rend10
10160:     vtDirfAux(11, 1) = .Rend11
10165:     vtDirfAux(12, 1) = .Rend12
10170:     vtDirfAux(13, 1) = .Rend13
10175:     vtDirfAux(14, 1) = .Rend14
10180:     vtDirfAux(1, 2) = .Ded01
10185:     vtDirfAux(2, 2) = .Ded02
10190:     vtDirfAux(3, 2) = .Ded03
10195:     vtDirfAux(4, 2) = .Ded04
10200:     vtDirfAux(5, 2) = .Ded05
10205:     vtDirfAux(6, 2) = .Ded06
10210:     vtDirfAux(7, 2) = .Ded07
10215:     vtDirfAux(8, 2) = .Ded08
10220:     vtDirfAux(9, 2) = .Ded09
10225:     vtDirfAux(10, 2) = .Ded10
10230:     vtDirfAux(11, 2) = .Ded11
10235:     vtDirfAux(12, 2) = .Ded12
10240:     vtDirfAux(13, 2) = .Ded13
10245:     vtDirfAux(14, 2) = .Ded14
10250:     vtDirfAux(1, 3) = .IR01
10255:     vtDirfAux(2, 3) = .IR02
10260:     vtDirfAux(3, 3) = .IR03
10265:     vtDirfAux(4, 3) = .IR04
10270:     vtDirfAux(5, 3) = .IR05
10275:     vtDirfAux(6, 3) = .IR06
10280:     vtDirfAux(7, 3) = .IR07
10285:     vtDirfAux(8, 3) = .IR08
10290:     vtDirfAux(9, 3) = .IR09
10295:     vtDirfAux(10, 3) = .IR10
10300:     vtDirfAux(11, 3) = .IR11
10305:     vtDirfAux(12, 3) = .IR12
10310:     vtDirfAux(13, 3) = .IR13
10315:     vtDirfAux(14, 3) = .IR14
10320:     vtDirfAux(1, 4) = .DedDp01
10325:     vtDirfAux(2, 4) = .DedDp02
10330:     vtDirfAux(3, 4) = .DedDp03
10335:     vtDirfAux(4, 4) = .DedDp04
10340:     vtDirfAux(5, 4) = .DedDp05
10345:     vtDirfAux(6, 4) = .DedDp06
10350:     vtDirfAux(7, 4) = .DedDp07
10355:     vtDirfAux(8, 4) = .DedDp08
10360:     vtDirfAux(9, 4) = .DedDp09
10365:     vtDirfAux(10, 4) = .DedDp10
10370:     vtDirfAux(11, 4) = .DedDp11
10375:     vtDirfAux(12, 4) = .DedDp12
10380:     vtDirfAux(13, 4) = .DedDp13
10385:     vtDirfAux(14, 4) = .DedDp14
10390:     vtDirfAux(1, 5) = .DedPrevOfic01
10395:     vtDirfAux(2, 5) = .DedPrevOfic02
10400:     vtDirfAux(3, 5) = .DedPrevOfic03
10405:     vtDirfAux(4, 5) = .DedPrevOfic04
10410:     vtDirfAux(5, 5) = .DedPrevOfic05
10415:     vtDirfAux(6, 5) = .DedPrevOfic06
10420:     vtDirfAux(7, 5) = .DedPrevOfic07
10425:     vtDirfAux(8, 5) = .DedPrevOfic08
10430:     vtDirfAux(9, 5) = .DedPrevOfic09
10435:     vtDirfAux(10, 5) = .DedPrevOfic10
10440:     vtDirfAux(11, 5) = .DedPrevOfic11
10445:     vtDirfAux(12, 5) = .DedPrevOfic12
10450:     vtDirfAux(13, 5) = .DedPrevOfic13
10455:     vtDirfAux(14, 5) = .DedPrevOfic14
10460:     vtDirfAux(1, 6) = .DedPensaoAl01
10465:     vtDirfAux(2, 6) = .DedPensaoAl02
10470:     vtDirfAux(3, 6) = .DedPensaoAl03
10475:     vtDirfAux(4, 6) = .DedPensaoAl04
10480:     vtDirfAux(5, 6) = .DedPensaoAl05
10485:     vtDirfAux(6, 6) = .DedPensaoAl06
10490:     vtDirfAux(7, 6) = .DedPensaoAl07
10495:     vtDirfAux(8, 6) = .DedPensaoAl08
10500:     vtDirfAux(9, 6) = .DedPensaoAl09
10505:     vtDirfAux(10, 6) = .DedPensaoAl10
10510:     vtDirfAux(11, 6) = .DedPensaoAl11
10515:     vtDirfAux(12, 6) = .DedPensaoAl12
10520:     vtDirfAux(13, 6) = .DedPensaoAl13
10525:     vtDirfAux(14, 6) = .DedPensaoAl14
10530:     vtDirfAux(1, 7) = .DedPrevPriv01
10535:     vtDirfAux(2, 7) = .DedPrevPriv02
10540:     vtDirfAux(3, 7) = .DedPrevPriv03
10545:     vtDirfAux(4, 7) = .DedPrevPriv04
10550:     vtDirfAux(5, 7) = .DedPrevPriv05
10555:     vtDirfAux(6, 7) = .DedPrevPriv06
10560:     vtDirfAux(7, 7) = .DedPrevPriv07
10565:     vtDirfAux(8, 7) = .DedPrevPriv08
10570:     vtDirfAux(9, 7) = .DedPrevPriv09
10575:     vtDirfAux(10, 7) = .DedPrevPriv10
10580:     vtDirfAux(11, 7) = .DedPrevPriv11
10585:     vtDirfAux(12, 7) = .DedPrevPriv12
10590:     vtDirfAux(13, 7) = .DedPrevPriv13
10595:     vtDirfAux(14, 7) = .DedPrevPriv14

10600:     vtDirfAux(1, 21) = .DiariasAjudaCusto01
10605:     vtDirfAux(2, 21) = .DiariasAjudaCusto02
10610:     vtDirfAux(3, 21) = .DiariasAjudaCusto03
10615:     vtDirfAux(4, 21) = .DiariasAjudaCusto04
10620:     vtDirfAux(5, 21) = .DiariasAjudaCusto05
10625:     vtDirfAux(6, 21) = .DiariasAjudaCusto06
10630:     vtDirfAux(7, 21) = .DiariasAjudaCusto07
10635:     vtDirfAux(8, 21) = .DiariasAjudaCusto08
10640:     vtDirfAux(9, 21) = .DiariasAjudaCusto09
10645:     vtDirfAux(10, 21) = .DiariasAjudaCusto10
10650:     vtDirfAux(11, 21) = .DiariasAjudaCusto11
10655:     vtDirfAux(12, 21) = .DiariasAjudaCusto12
10660:     vtDirfAux(13, 21) = .DiariasAjudaCusto13
10665:     vtDirfAux(14, 21) = .DiariasAjudaCusto14
10670:     vtDirfAux(1, 22) = .IndenRescContrTrab01
10675:     vtDirfAux(2, 22) = .IndenRescContrTrab02
10680:     vtDirfAux(3, 22) = .IndenRescContrTrab03
10685:     vtDirfAux(4, 22) = .IndenRescContrTrab04
10690:     vtDirfAux(5, 22) = .IndenRescContrTrab05
10695:     vtDirfAux(6, 22) = .IndenRescContrTrab06
10700:     vtDirfAux(7, 22) = .IndenRescContrTrab07
10705:     vtDirfAux(8, 22) = .IndenRescContrTrab08
10710:     vtDirfAux(9, 22) = .IndenRescContrTrab09
10715:     vtDirfAux(10, 22) = .IndenRescContrTrab10
10720:     vtDirfAux(11, 22) = .IndenRescContrTrab11
10725:     vtDirfAux(12, 22) = .IndenRescContrTrab12
10730:     vtDirfAux(13, 22) = .IndenRescContrTrab13
10735:     vtDirfAux(14, 22) = .IndenRescContrTrab14
10740:     vtDirfAux(1, 23) = .AbonoPecuniario01
10745:     vtDirfAux(2, 23) = .AbonoPecuniario02
10750:     vtDirfAux(3, 23) = .AbonoPecuniario03
10755:     vtDirfAux(4, 23) = .AbonoPecuniario04
10760:     vtDirfAux(5, 23) = .AbonoPecuniario05
10765:     vtDirfAux(6, 23) = .AbonoPecuniario06
10770:     vtDirfAux(7, 23) = .AbonoPecuniario07
10775:     vtDirfAux(8, 23) = .AbonoPecuniario08
10780:     vtDirfAux(9, 23) = .AbonoPecuniario09
10785:     vtDirfAux(10, 23) = .AbonoPecuniario10
10790:     vtDirfAux(11, 23) = .AbonoPecuniario11
10795:     vtDirfAux(12, 23) = .AbonoPecuniario12
10800:     vtDirfAux(13, 23) = .AbonoPecuniario13
10805:     vtDirfAux(14, 23) = .AbonoPecuniario14
10810:     vtDirfAux(1, 24) = .PensaoAposRefor01
10815:     vtDirfAux(2, 24) = .PensaoAposRefor02
10820:     vtDirfAux(3, 24) = .PensaoAposRefor03
10825:     vtDirfAux(4, 24) = .PensaoAposRefor04
10830:     vtDirfAux(5, 24) = .PensaoAposRefor05
10835:     vtDirfAux(6, 24) = .PensaoAposRefor06
10840:     vtDirfAux(7, 24) = .PensaoAposRefor07
10845:     vtDirfAux(8, 24) = .PensaoAposRefor08
10850:     vtDirfAux(9, 24) = .PensaoAposRefor09
10855:     vtDirfAux(10, 24) = .PensaoAposRefor10
10860:     vtDirfAux(11, 24) = .PensaoAposRefor11
10865:     vtDirfAux(12, 24) = .PensaoAposRefor12
10870:     vtDirfAux(13, 24) = .PensaoAposRefor13
10875:     vtDirfAux(14, 24) = .PensaoAposRefor14
10880:     vtDirfAux(1, 25) = .ParcIsentaAposent01
10885:     vtDirfAux(2, 25) = .ParcIsentaAposent02
10890:     vtDirfAux(3, 25) = .ParcIsentaAposent03
10895:     vtDirfAux(4, 25) = .ParcIsentaAposent04
10900:     vtDirfAux(5, 25) = .ParcIsentaAposent05
10905:     vtDirfAux(6, 25) = .ParcIsentaAposent06
10910:     vtDirfAux(7, 25) = .ParcIsentaAposent07
10915:     vtDirfAux(8, 25) = .ParcIsentaAposent08
10920:     vtDirfAux(9, 25) = .ParcIsentaAposent09
10925:     vtDirfAux(10, 25) = .ParcIsentaAposent10
10930:     vtDirfAux(11, 25) = .ParcIsentaAposent11
10935:     vtDirfAux(12, 25) = .ParcIsentaAposent12
10940:     vtDirfAux(13, 25) = .ParcIsentaAposent13
10945:     vtDirfAux(14, 25) = .ParcIsentaAposent14
10950:     vtDirfAux(14, 26) = .LucrosDividPagos1996
10955:     vtDirfAux(14, 27) = .VlrPagTitualSocioEPP
10960:     vtDirfAux(1, 28) = .OutrRendIsentos01
10965:     vtDirfAux(2, 28) = .OutrRendIsentos02
10970:     vtDirfAux(3, 28) = .OutrRendIsentos03
10975:     vtDirfAux(4, 28) = .OutrRendIsentos04
10980:     vtDirfAux(5, 28) = .OutrRendIsentos05
10985:     vtDirfAux(6, 28) = .OutrRendIsentos06
10990:     vtDirfAux(7, 28) = .OutrRendIsentos07
10995:     vtDirfAux(8, 28) = .OutrRendIsentos08
11000:     vtDirfAux(9, 28) = .OutrRendIsentos09
11005:     vtDirfAux(10, 28) = .OutrRendIsentos10
11010:     vtDirfAux(11, 28) = .OutrRendIsentos11
11015:     vtDirfAux(12, 28) = .OutrRendIsentos12
11020:     vtDirfAux(13, 28) = .OutrRendIsentos13
11025:     vtDirfAux(14, 28) = .OutrRendIsentos14
11030:     vtDirfAux(1, 29) = .MedicoResidente01
11035:     vtDirfAux(2, 29) = .MedicoResidente02
11040:     vtDirfAux(3, 29) = .MedicoResidente03
11045:     vtDirfAux(4, 29) = .MedicoResidente04
11050:     vtDirfAux(5, 29) = .MedicoResidente05
11055:     vtDirfAux(6, 29) = .MedicoResidente06
11060:     vtDirfAux(7, 29) = .MedicoResidente07
11065:     vtDirfAux(8, 29) = .MedicoResidente08
11070:     vtDirfAux(9, 29) = .MedicoResidente09
11075:     vtDirfAux(10, 29) = .MedicoResidente10
11080:     vtDirfAux(11, 29) = .MedicoResidente11
11085:     vtDirfAux(12, 29) = .MedicoResidente12
11090:     vtDirfAux(13, 29) = .MedicoResidente13
11095:     vtDirfAux(14, 29) = .MedicoResidente14
11100:     vtDirfAux(1, 30) = .VoluntarioFifa01
11105:     vtDirfAux(2, 30) = .VoluntarioFifa02
11110:     vtDirfAux(3, 30) = .VoluntarioFifa03
11115:     vtDirfAux(4, 30) = .VoluntarioFifa04
11120:     vtDirfAux(5, 30) = .VoluntarioFifa05
11125:     vtDirfAux(6, 30) = .VoluntarioFifa06
11130:     vtDirfAux(7, 30) = .VoluntarioFifa07
11135:     vtDirfAux(8, 30) = .VoluntarioFifa08
11140:     vtDirfAux(9, 30) = .VoluntarioFifa09
11145:     vtDirfAux(10, 30) = .VoluntarioFifa10
11150:     vtDirfAux(11, 30) = .VoluntarioFifa11
11155:     vtDirfAux(12, 30) = .VoluntarioFifa12
11160:     vtDirfAux(13, 30) = .VoluntarioFifa13
11165:     vtDirfAux(14, 30) = .VoluntarioFifa14

11170:     .FechaSetDirf()

11175:     .Exclui(1)
11180:
         End If

         'grava as participacoes areas da pessoa
11185:   .CodEmpresa = sCodEmp
11190:   .NroFilial = filialAnt
11195:   .CodRetencao = codRetAnt
11200:   .TipoPessoa = pTpPess
11205:   If pTpPess = 1 Then 'Fisica
11210:     .Identificacao = identifAnt
11215:
         Else
11220:     .Identificacao = identifAnt
11225:
         End If

11230:   .CodPessoa = codPesAnt
11235:   .NomeBenef = nomeAnt
11240:   .NroMatrExterno = matrExtAnt

         'carrega as participcoes area do mes P
11245:   If chkExigSusp.Value = 0 Then
11250:     .Rend01 = vtDirfGlo(1, 1) + vtDirfAux(1, 1)
11255:     .Rend02 = vtDirfGlo(2, 1) + vtDirfAux(2, 1)
11260:     .Rend03 = vtDirfGlo(3, 1) + vtDirfAux(3, 1)
11265:     .Rend04 = vtDirfGlo(4, 1) + vtDirfAux(4, 1)
11270:     .Rend05 = vtDirfGlo(5, 1) + vtDirfAux(5, 1)
11275:     .Rend06 = vtDirfGlo(6, 1) + vtDirfAux(6, 1)
11280:     .Rend07 = vtDirfGlo(7, 1) + vtDirfAux(7, 1)
11285:     .Rend08 = vtDirfGlo(8, 1) + vtDirfAux(8, 1)
11290:     .Rend09 = vtDirfGlo(9, 1) + vtDirfAux(9, 1)
11295:     .Rend10 = vtDirfGlo(10, 1) + vtDirfAux(10, 1)
11300:     .Rend11 = vtDirfGlo(11, 1) + vtDirfAux(11, 1)
11305:     .Rend12 = vtDirfGlo(12, 1) + vtDirfAux(12, 1)
11310:     .Rend13 = vtDirfGlo(13, 1) + vtDirfAux(13, 1)
11315:     .Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
11320:
         Else
11325:     .Rend01 = vtDirfGlo(1, 11) + vtDirfAux(1, 1)
11330:     .Rend02 = vtDirfGlo(2, 11) + vtDirfAux(2, 1)
11335:     .Rend03 = vtDirfGlo(3, 11) + vtDirfAux(3, 1)
11340:     .Rend04 = vtDirfGlo(4, 11) + vtDirfAux(4, 1)
11345:     .Rend05 = vtDirfGlo(5, 11) + vtDirfAux(5, 1)
11350:     .Rend06 = vtDirfGlo(6, 11) + vtDirfAux(6, 1)
11355:     .Rend07 = vtDirfGlo(7, 11) + vtDirfAux(7, 1)
11360:     .Rend08 = vtDirfGlo(8, 11) + vtDirfAux(8, 1)
11365:     .Rend09 = vtDirfGlo(9, 11) + vtDirfAux(9, 1)
11370:     .Rend10 = vtDirfGlo(10, 11) + vtDirfAux(10, 1)
11375:     .Rend11 = vtDirfGlo(11, 11) + vtDirfAux(11, 1)
11380:     .Rend12 = vtDirfGlo(12, 11) + vtDirfAux(12, 1)
11385:     .Rend13 = vtDirfGlo(13, 11) + vtDirfAux(13, 1)
11390:     .Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
11395:
         End If

11400:   .Ded01 = vtDirfGlo(1, 2) + vtDirfAux(1, 2)
11405:   .Ded02 = vtDirfGlo(2, 2) + vtDirfAux(2, 2)
11410:   .Ded03 = vtDirfGlo(3, 2) + vtDirfAux(3, 2)
11415:   .Ded04 = vtDirfGlo(4, 2) + vtDirfAux(4, 2)
11420:   .Ded05 = vtDirfGlo(5, 2) + vtDirfAux(5, 2)
11425:   .Ded06 = vtDirfGlo(6, 2) + vtDirfAux(6, 2)
11430:   .Ded07 = vtDirfGlo(7, 2) + vtDirfAux(7, 2)
11435:   .Ded08 = vtDirfGlo(8, 2) + vtDirfAux(8, 2)
11440:   .Ded09 = vtDirfGlo(9, 2) + vtDirfAux(9, 2)
11445:   .Ded10 = vtDirfGlo(10, 2) + vtDirfAux(10, 2)
11450:   .Ded11 = vtDirfGlo(11, 2) + vtDirfAux(11, 2)
11455:   .Ded12 = vtDirfGlo(12, 2) + vtDirfAux(12, 2)
11460:   .Ded13 = vtDirfGlo(13, 2) + vtDirfAux(13, 2)
11465:   .Ded14 = vtDirfGlo(14, 2) + vtDirfAux(14, 2)
11470:   .IR01 = vtDirfGlo(1, 3) + vtDirfAux(1, 3)
11475:   .IR02 = vtDirfGlo(2, 3) + vtDirfAux(2, 3)
11480:   .IR03 = vtDirfGlo(3, 3) + vtDirfAux(3, 3)
11485:   .IR04 = vtDirfGlo(4, 3) + vtDirfAux(4, 3)
11490:   .IR05 = vtDirfGlo(5, 3) + vtDirfAux(5, 3)
11495:   .IR06 = vtDirfGlo(6, 3) + vtDirfAux(6, 3)
11500:   .IR07 = vtDirfGlo(7, 3) + vtDirfAux(7, 3)
11505:   .IR08 = vtDirfGlo(8, 3) + vtDirfAux(8, 3)
11510:   .IR09 = vtDirfGlo(9, 3) + vtDirfAux(9, 3)
11515:   .IR10 = vtDirfGlo(10, 3) + vtDirfAux(10, 3)
11520:   .IR11 = vtDirfGlo(11, 3) + vtDirfAux(11, 3)
11525:   .IR12 = vtDirfGlo(12, 3) + vtDirfAux(12, 3)
11530:   .IR13 = vtDirfGlo(13, 3) + vtDirfAux(13, 3)
11535:   .IR14 = vtDirfGlo(14, 3) + vtDirfAux(14, 3)

11540:   If chkExigSusp.Value = 0 Then
11545:     .DedDp01 = IIf(vtDirfGlo(1, 4) = 0, vtDirfAux(1, 4), vtDirfGlo(1, 4))
11550:     .DedDp02 = IIf(vtDirfGlo(2, 4) = 0, vtDirfAux(2, 4), vtDirfGlo(2, 4))
11555:     .DedDp03 = IIf(vtDirfGlo(3, 4) = 0, vtDirfAux(3, 4), vtDirfGlo(3, 4))
11560:     .DedDp04 = IIf(vtDirfGlo(4, 4) = 0, vtDirfAux(4, 4), vtDirfGlo(4, 4))
11565:     .DedDp05 = IIf(vtDirfGlo(5, 4) = 0, vtDirfAux(5, 4), vtDirfGlo(5, 4))
11570:     .DedDp06 = IIf(vtDirfGlo(6, 4) = 0, vtDirfAux(6, 4), vtDirfGlo(6, 4))
11575:     .DedDp07 = IIf(vtDirfGlo(7, 4) = 0, vtDirfAux(7, 4), vtDirfGlo(7, 4))
11580:     .DedDp08 = IIf(vtDirfGlo(8, 4) = 0, vtDirfAux(8, 4), vtDirfGlo(8, 4))
11585:     .DedDp09 = IIf(vtDirfGlo(9, 4) = 0, vtDirfAux(9, 4), vtDirfGlo(9, 4))
11590:     .DedDp10 = IIf(vtDirfGlo(10, 4) = 0, vtDirfAux(10, 4), vtDirfGlo(10, 4))
11595:     .DedDp11 = IIf(vtDirfGlo(11, 4) = 0, vtDirfAux(11, 4), vtDirfGlo(11, 4))
11600:     .DedDp12 = IIf(vtDirfGlo(12, 4) = 0, vtDirfAux(12, 4), vtDirfGlo(12, 4))
11605:     .DedDp13 = IIf(vtDirfGlo(13, 4) = 0, vtDirfAux(13, 4), vtDirfGlo(13, 4))
11610:     nSomat = 0

11615:     For i = 1 To 13
11620:       nSomat = nSomat + IIf(vtDirfGlo(i, 4) = 0, vtDirfAux(i, 4), vtDirfGlo(i, 4))
11625:
           Next i
11630:     .DedDp14 = nSomat

11635:
         Else

11640:     .DedDp01 = IIf(vtDirfGlo(1, 14) = 0, vtDirfAux(1, 4), vtDirfGlo(1, 14))
11645:     .DedDp02 = IIf(vtDirfGlo(2, 14) = 0, vtDirfAux(2, 4), vtDirfGlo(2, 14))
11650:     .DedDp03 = IIf(vtDirfGlo(3, 14) = 0, vtDirfAux(3, 4), vtDirfGlo(3, 14))
11655:     .DedDp04 = IIf(vtDirfGlo(4, 14) = 0, vtDirfAux(4, 4), vtDirfGlo(4, 14))
11660:     .DedDp05 = IIf(vtDirfGlo(5, 14) = 0, vtDirfAux(5, 4), vtDirfGlo(5, 14))
11665:     .DedDp06 = IIf(vtDirfGlo(6, 14) = 0, vtDirfAux(6, 4), vtDirfGlo(6, 14))
11670:     .DedDp07 = IIf(vtDirfGlo(7, 14) = 0, vtDirfAux(7, 4), vtDirfGlo(7, 14))
11675:     .DedDp08 = IIf(vtDirfGlo(8, 14) = 0, vtDirfAux(8, 4), vtDirfGlo(8, 14))
11680:     .DedDp09 = IIf(vtDirfGlo(9, 14) = 0, vtDirfAux(9, 4), vtDirfGlo(9, 14))
11685:     .DedDp10 = IIf(vtDirfGlo(10, 14) = 0, vtDirfAux(10, 4), vtDirfGlo(10, 14))
11690:     .DedDp11 = IIf(vtDirfGlo(11, 14) = 0, vtDirfAux(11, 4), vtDirfGlo(11, 14))
11695:     .DedDp12 = IIf(vtDirfGlo(12, 14) = 0, vtDirfAux(12, 4), vtDirfGlo(12, 14))
11700:     .DedDp13 = IIf(vtDirfGlo(13, 14) = 0, vtDirfAux(13, 4), vtDirfGlo(13, 14))
11705:     nSomat = 0

11710:     For i = 1 To 13
11715:       nSomat = nSomat + IIf(vtDirfGlo(i, 14) = 0, vtDirfAux(i, 4), vtDirfGlo(i, 14))
11720:
           Next i
11725:     .DedDp14 = nSomat

11730:
         End If

11735:   .DedPrevOfic01 = vtDirfGlo(1, 5) + vtDirfAux(1, 5)
11740:   .DedPrevOfic02 = vtDirfGlo(2, 5) + vtDirfAux(2, 5)
11745:   .DedPrevOfic03 = vtDirfGlo(3, 5) + vtDirfAux(3, 5)
11750:   .DedPrevOfic04 = vtDirfGlo(4, 5) + vtDirfAux(4, 5)
11755:   .DedPrevOfic05 = vtDirfGlo(5, 5) + vtDirfAux(5, 5)
11760:   .DedPrevOfic06 = vtDirfGlo(6, 5) + vtDirfAux(6, 5)
11765:   .DedPrevOfic07 = vtDirfGlo(7, 5) + vtDirfAux(7, 5)
11770:   .DedPrevOfic08 = vtDirfGlo(8, 5) + vtDirfAux(8, 5)
11775:   .DedPrevOfic09 = vtDirfGlo(9, 5) + vtDirfAux(9, 5)
11780:   .DedPrevOfic10 = vtDirfGlo(10, 5) + vtDirfAux(10, 5)
11785:   .DedPrevOfic11 = vtDirfGlo(11, 5) + vtDirfAux(11, 5)
11790:   .DedPrevOfic12 = vtDirfGlo(12, 5) + vtDirfAux(12, 5)
11795:   .DedPrevOfic13 = vtDirfGlo(13, 5) + vtDirfAux(13, 5)
11800:   .DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)

11805:   If chkExigSusp.Value = 0 Then
11810:     .DedPensaoAl01 = vtDirfGlo(1, 6) + vtDirfAux(1, 6)
11815:     .DedPensaoAl02 = vtDirfGlo(2, 6) + vtDirfAux(2, 6)
11820:     .DedPensaoAl03 = vtDirfGlo(3, 6) + vtDirfAux(3, 6)
11825:     .DedPensaoAl04 = vtDirfGlo(4, 6) + vtDirfAux(4, 6)
11830:     .DedPensaoAl05 = vtDirfGlo(5, 6) + vtDirfAux(5, 6)
11835:     .DedPensaoAl06 = vtDirfGlo(6, 6) + vtDirfAux(6, 6)
11840:     .DedPensaoAl07 = vtDirfGlo(7, 6) + vtDirfAux(7, 6)
11845:     .DedPensaoAl08 = vtDirfGlo(8, 6) + vtDirfAux(8, 6)
11850:     .DedPensaoAl09 = vtDirfGlo(9, 6) + vtDirfAux(9, 6)
11855:     .DedPensaoAl10 = vtDirfGlo(10, 6) + vtDirfAux(10, 6)
11860:     .DedPensaoAl11 = vtDirfGlo(11, 6) + vtDirfAux(11, 6)
11865:     .DedPensaoAl12 = vtDirfGlo(12, 6) + vtDirfAux(12, 6)
11870:     .DedPensaoAl13 = vtDirfGlo(13, 6) + vtDirfAux(13, 6)
11875:     .DedPensaoAl14 = vtDirfGlo(14, 6) + vtDirfAux(14, 6)
11880:
         Else
11885:     .DedPensaoAl01 = vtDirfGlo(1, 16) + vtDirfAux(1, 6)
11890:     .DedPensaoAl02 = vtDirfGlo(2, 16) + vtDirfAux(2, 6)
11895:     .DedPensaoAl03 = vtDirfGlo(3, 16) + vtDirfAux(3, 6)
11900:     .DedPensaoAl04 = vtDirfGlo(4, 16) + vtDirfAux(4, 6)
11905:     .DedPensaoAl05 = vtDirfGlo(5, 16) + vtDirfAux(5, 6)
11910:     .DedPensaoAl06 = vtDirfGlo(6, 16) + vtDirfAux(6, 6)
11915:     .DedPensaoAl07 = vtDirfGlo(7, 16) + vtDirfAux(7, 6)
11920:     .DedPensaoAl08 = vtDirfGlo(8, 16) + vtDirfAux(8, 6)
11925:     .DedPensaoAl09 = vtDirfGlo(9, 16) + vtDirfAux(9, 6)
11930:     .DedPensaoAl10 = vtDirfGlo(10, 16) + vtDirfAux(10, 6)
11935:     .DedPensaoAl11 = vtDirfGlo(11, 16) + vtDirfAux(11, 6)
11940:     .DedPensaoAl12 = vtDirfGlo(12, 16) + vtDirfAux(12, 6)
11945:     .DedPensaoAl13 = vtDirfGlo(13, 16) + vtDirfAux(13, 6)
11950:     .DedPensaoAl14 = vtDirfGlo(14, 16) + vtDirfAux(14, 6)
11955:
         End If
11960:   .DedPrevPriv01 = vtDirfGlo(1, 7) + vtDirfAux(1, 7)
11965:   .DedPrevPriv02 = vtDirfGlo(2, 7) + vtDirfAux(2, 7)
11970:   .DedPrevPriv03 = vtDirfGlo(3, 7) + vtDirfAux(3, 7)
11975:   .DedPrevPriv04 = vtDirfGlo(4, 7) + vtDirfAux(4, 7)
11980:   .DedPrevPriv05 = vtDirfGlo(5, 7) + vtDirfAux(5, 7)
11985:   .DedPrevPriv06 = vtDirfGlo(6, 7) + vtDirfAux(6, 7)
11990:   .DedPrevPriv07 = vtDirfGlo(7, 7) + vtDirfAux(7, 7)
11995:   .DedPrevPriv08 = vtDirfGlo(8, 7) + vtDirfAux(8, 7)
12000:   .DedPrevPriv09 = vtDirfGlo(9, 7) + vtDirfAux(9, 7)
12005:   .DedPrevPriv10 = vtDirfGlo(10, 7) + vtDirfAux(10, 7)
12010:   .DedPrevPriv11 = vtDirfGlo(11, 7) + vtDirfAux(11, 7)
12015:   .DedPrevPriv12 = vtDirfGlo(12, 7) + vtDirfAux(12, 7)
12020:   .DedPrevPriv13 = vtDirfGlo(13, 7) + vtDirfAux(13, 7)
12025:   .DedPrevPriv14 = vtDirfGlo(14, 7) + vtDirfAux(14, 7)

12030:   .DiariasAjudaCusto01 = vtDirfGlo(1, 21) + vtDirfAux(1, 21)
12035:   .DiariasAjudaCusto02 = vtDirfGlo(2, 21) + vtDirfAux(2, 21)
12040:   .DiariasAjudaCusto03 = vtDirfGlo(3, 21) + vtDirfAux(3, 21)
12045:   .DiariasAjudaCusto04 = vtDirfGlo(4, 21) + vtDirfAux(4, 21)
12050:   .DiariasAjudaCusto05 = vtDirfGlo(5, 21) + vtDirfAux(5, 21)
12055:   .DiariasAjudaCusto06 = vtDirfGlo(6, 21) + vtDirfAux(6, 21)
12060:   .DiariasAjudaCusto07 = vtDirfGlo(7, 21) + vtDirfAux(7, 21)
12065:   .DiariasAjudaCusto08 = vtDirfGlo(8, 21) + vtDirfAux(8, 21)
12070:   .DiariasAjudaCusto09 = vtDirfGlo(9, 21) + vtDirfAux(9, 21)
12075:   .DiariasAjudaCusto10 = vtDirfGlo(10, 21) + vtDirfAux(10, 21)
12080:   .DiariasAjudaCusto11 = vtDirfGlo(11, 21) + vtDirfAux(11, 21)
12085:   .DiariasAjudaCusto12 = vtDirfGlo(12, 21) + vtDirfAux(12, 21)
12090:   .DiariasAjudaCusto13 = vtDirfGlo(13, 21) + vtDirfAux(13, 21)
12095:   .DiariasAjudaCusto14 = vtDirfGlo(14, 21) + vtDirfAux(14, 21)
12100:   .IndenRescContrTrab01 = vtDirfGlo(1, 22) + vtDirfAux(1, 22)
12105:   .IndenRescContrTrab02 = vtDirfGlo(2, 22) + vtDirfAux(2, 22)
12110:   .IndenRescContrTrab03 = vtDirfGlo(3, 22) + vtDirfAux(3, 22)
12115:   .IndenRescContrTrab04 = vtDirfGlo(4, 22) + vtDirfAux(4, 22)
12120:   .IndenRescContrTrab05 = vtDirfGlo(5, 22) + vtDirfAux(5, 22)
12125:   .IndenRescContrTrab06 = vtDirfGlo(6, 22) + vtDirfAux(6, 22)
12130:   .IndenRescContrTrab07 = vtDirfGlo(7, 22) + vtDirfAux(7, 22)
12135:   .IndenRescContrTrab08 = vtDirfGlo(8, 22) + vtDirfAux(8, 22)
12140:   .IndenRescContrTrab09 = vtDirfGlo(9, 22) + vtDirfAux(9, 22)
12145:   .IndenRescContrTrab10 = vtDirfGlo(10, 22) + vtDirfAux(10, 22)
12150:   .IndenRescContrTrab11 = vtDirfGlo(11, 22) + vtDirfAux(11, 22)
12155:   .IndenRescContrTrab12 = vtDirfGlo(12, 22) + vtDirfAux(12, 22)
12160:   .IndenRescContrTrab13 = vtDirfGlo(13, 22) + vtDirfAux(13, 22)
12165:   .IndenRescContrTrab14 = vtDirfGlo(14, 22) + vtDirfAux(14, 22)
12170:   .AbonoPecuniario01 = vtDirfGlo(1, 23) + vtDirfAux(1, 23)
12175:   .AbonoPecuniario02 = vtDirfGlo(2, 23) + vtDirfAux(2, 23)
12180:   .AbonoPecuniario03 = vtDirfGlo(3, 23) + vtDirfAux(3, 23)
12185:   .AbonoPecuniario04 = vtDirfGlo(4, 23) + vtDirfAux(4, 23)
12190:   .AbonoPecuniario05 = vtDirfGlo(5, 23) + vtDirfAux(5, 23)
12195:   .AbonoPecuniario06 = vtDirfGlo(6, 23) + vtDirfAux(6, 23)
12200:   .AbonoPecuniario07 = vtDirfGlo(7, 23) + vtDirfAux(7, 23)
12205:   .AbonoPecuniario08 = vtDirfGlo(8, 23) + vtDirfAux(8, 23)
12210:   .AbonoPecuniario09 = vtDirfGlo(9, 23) + vtDirfAux(9, 23)
12215:   .AbonoPecuniario10 = vtDirfGlo(10, 23) + vtDirfAux(10, 23)
12220:   .AbonoPecuniario11 = vtDirfGlo(11, 23) + vtDirfAux(11, 23)
12225:   .AbonoPecuniario12 = vtDirfGlo(12, 23) + vtDirfAux(12, 23)
12230:   .AbonoPecuniario13 = vtDirfGlo(13, 23) + vtDirfAux(13, 23)
12235:   .AbonoPecuniario14 = vtDirfGlo(14, 23) + vtDirfAux(14, 23)
12240:   .PensaoAposRefor01 = vtDirfGlo(1, 24) + vtDirfAux(1, 24)
12245:   .PensaoAposRefor02 = vtDirfGlo(2, 24) + vtDirfAux(2, 24)
12250:   .PensaoAposRefor03 = vtDirfGlo(3, 24) + vtDirfAux(3, 24)
12255:   .PensaoAposRefor04 = vtDirfGlo(4, 24) + vtDirfAux(4, 24)
12260:   .PensaoAposRefor05 = vtDirfGlo(5, 24) + vtDirfAux(5, 24)
12265:   .PensaoAposRefor06 = vtDirfGlo(6, 24) + vtDirfAux(6, 24)
12270:   .PensaoAposRefor07 = vtDirfGlo(7, 24) + vtDirfAux(7, 24)
12275:   .PensaoAposRefor08 = vtDirfGlo(8, 24) + vtDirfAux(8, 24)
12280:   .PensaoAposRefor09 = vtDirfGlo(9, 24) + vtDirfAux(9, 24)
12285:   .PensaoAposRefor10 = vtDirfGlo(10, 24) + vtDirfAux(10, 24)
12290:   .PensaoAposRefor11 = vtDirfGlo(11, 24) + vtDirfAux(11, 24)
12295:   .PensaoAposRefor12 = vtDirfGlo(12, 24) + vtDirfAux(12, 24)
12300:   .PensaoAposRefor13 = vtDirfGlo(13, 24) + vtDirfAux(13, 24)
12305:   .PensaoAposRefor14 = vtDirfGlo(14, 24) + vtDirfAux(14, 24)
12310:   .ParcIsentaAposent01 = vtDirfGlo(1, 25) + vtDirfAux(1, 25)
12315:   .ParcIsentaAposent02 = vtDirfGlo(2, 25) + vtDirfAux(2, 25)
12320:   .ParcIsentaAposent03 = vtDirfGlo(3, 25) + vtDirfAux(3, 25)
12325:   .ParcIsentaAposent04 = vtDirfGlo(4, 25) + vtDirfAux(4, 25)
12330:   .ParcIsentaAposent05 = vtDirfGlo(5, 25) + vtDirfAux(5, 25)
12335:   .ParcIsentaAposent06 = vtDirfGlo(6, 25) + vtDirfAux(6, 25)
12340:   .ParcIsentaAposent07 = vtDirfGlo(7, 25) + vtDirfAux(7, 25)
12345:   .ParcIsentaAposent08 = vtDirfGlo(8, 25) + vtDirfAux(8, 25)
12350:   .ParcIsentaAposent09 = vtDirfGlo(9, 25) + vtDirfAux(9, 25)
12355:   .ParcIsentaAposent10 = vtDirfGlo(10, 25) + vtDirfAux(10, 25)
12360:   .ParcIsentaAposent11 = vtDirfGlo(11, 25) + vtDirfAux(11, 25)
12365:   .ParcIsentaAposent12 = vtDirfGlo(12, 25) + vtDirfAux(12, 25)
12370:   .ParcIsentaAposent13 = vtDirfGlo(13, 25) + vtDirfAux(13, 25)
12375:   .ParcIsentaAposent14 = vtDirfGlo(14, 25) + vtDirfAux(14, 25)
12380:   .LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
12385:   .VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)
12390:   .OutrRendIsentosDenom = sDenomOutrRend
12395:   .OutrRendIsentos01 = vtDirfGlo(1, 28) + vtDirfAux(1, 28)
12400:   .OutrRendIsentos02 = vtDirfGlo(2, 28) + vtDirfAux(2, 28)
12405:   .OutrRendIsentos03 = vtDirfGlo(3, 28) + vtDirfAux(3, 28)
12410:   .OutrRendIsentos04 = vtDirfGlo(4, 28) + vtDirfAux(4, 28)
12415:   .OutrRendIsentos05 = vtDirfGlo(5, 28) + vtDirfAux(5, 28)
12420:   .OutrRendIsentos06 = vtDirfGlo(6, 28) + vtDirfAux(6, 28)
12425:   .OutrRendIsentos07 = vtDirfGlo(7, 28) + vtDirfAux(7, 28)
12430:   .OutrRendIsentos08 = vtDirfGlo(8, 28) + vtDirfAux(8, 28)
12435:   .OutrRendIsentos09 = vtDirfGlo(9, 28) + vtDirfAux(9, 28)
12440:   .OutrRendIsentos10 = vtDirfGlo(10, 28) + vtDirfAux(10, 28)
12445:   .OutrRendIsentos11 = vtDirfGlo(11, 28) + vtDirfAux(11, 28)
12450:   .OutrRendIsentos12 = vtDirfGlo(12, 28) + vtDirfAux(12, 28)
12455:   .OutrRendIsentos13 = vtDirfGlo(13, 28) + vtDirfAux(13, 28)
12460:   .OutrRendIsentos14 = vtDirfGlo(14, 28) + vtDirfAux(14, 28)
12465:   .MedicoResidente01 = vtDirfGlo(1, 29) + vtDirfAux(1, 29)
12470:   .MedicoResidente02 = vtDirfGlo(2, 29) + vtDirfAux(2, 29)
12475:   .MedicoResidente03 = vtDirfGlo(3, 29) + vtDirfAux(3, 29)
12480:   .MedicoResidente04 = vtDirfGlo(4, 29) + vtDirfAux(4, 29)
12485:   .MedicoResidente05 = vtDirfGlo(5, 29) + vtDirfAux(5, 29)
12490:   .MedicoResidente06 = vtDirfGlo(6, 29) + vtDirfAux(6, 29)
12495:   .MedicoResidente07 = vtDirfGlo(7, 29) + vtDirfAux(7, 29)
12500:   .MedicoResidente08 = vtDirfGlo(8, 29) + vtDirfAux(8, 29)
12505:   .MedicoResidente09 = vtDirfGlo(9, 29) + vtDirfAux(9, 29)
12510:   .MedicoResidente10 = vtDirfGlo(10, 29) + vtDirfAux(10, 29)
12515:   .MedicoResidente11 = vtDirfGlo(11, 29) + vtDirfAux(11, 29)
12520:   .MedicoResidente12 = vtDirfGlo(12, 29) + vtDirfAux(12, 29)
12525:   .MedicoResidente13 = vtDirfGlo(13, 29) + vtDirfAux(13, 29)
12530:   .MedicoResidente14 = vtDirfGlo(14, 29) + vtDirfAux(14, 29)
12535:   .VoluntarioFifa01 = vtDirfGlo(1, 30) + vtDirfAux(1, 30)
12540:   .VoluntarioFifa02 = vtDirfGlo(2, 30) + vtDirfAux(2, 30)
12545:   .VoluntarioFifa03 = vtDirfGlo(3, 30) + vtDirfAux(3, 30)
12550:   .VoluntarioFifa04 = vtDirfGlo(4, 30) + vtDirfAux(4, 30)
12555:   .VoluntarioFifa05 = vtDirfGlo(5, 30) + vtDirfAux(5, 30)
12560:   .VoluntarioFifa06 = vtDirfGlo(6, 30) + vtDirfAux(6, 30)
12565:   .VoluntarioFifa07 = vtDirfGlo(7, 30) + vtDirfAux(7, 30)
12570:   .VoluntarioFifa08 = vtDirfGlo(8, 30) + vtDirfAux(8, 30)
12575:   .VoluntarioFifa09 = vtDirfGlo(9, 30) + vtDirfAux(9, 30)
12580:   .VoluntarioFifa10 = vtDirfGlo(10, 30) + vtDirfAux(10, 30)
12585:   .VoluntarioFifa11 = vtDirfGlo(11, 30) + vtDirfAux(11, 30)
12590:   .VoluntarioFifa12 = vtDirfGlo(12, 30) + vtDirfAux(12, 30)
12595:   .VoluntarioFifa13 = vtDirfGlo(13, 30) + vtDirfAux(13, 30)
12600:   .VoluntarioFifa14 = vtDirfGlo(14, 30) + vtDirfAux(14, 30)

12605:   i = .BuscaChave()

12610:   .Salva(1)

12615:   If .DedPensaoAl14 <> 0 Then
12620:     j = 0

12625:     Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
12630:     Sql += " AND depBenefPenJudic = 1"
12635:     rs1 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
12640:     j = 0 & rs1.Fields("c").Value
           ' The count is read by putting "0" in front of the field value, and Option Strict Off
           ' lets that text convert to the Short j. A count of 2 becomes "02" and then 2. j then
           ' picks how the loop below splits the alimony. With a value of 1, the single dependent
           ' receives the whole alimony. With more than 1, every dependent needs a subgroup, and
           ' the amounts pass through sMoveDepPaSalAux and sMoveDepPaSalDef. The count recordset
           ' is closed here because rs1 is reassigned to the list query next. That query uses the
           ' same WHERE clause, so j normally equals the number of rows the loop visits.
           rs1.Close()

12645:     Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
12650:     Sql += " AND depBenefPenJudic = 1"
12655:     Sql += " ORDER BY depNroDepend ASC"
12660:     rs1 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

12665:     If rs1.EOF Then
12670:       i = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
             ' This branch is reached when no DEPENDENTE row of codPesAnt has depBenefPenJudic =
             ' 1, even though the codRetAnt record carries a non-zero DedPensaoAl14. The
             ' occurrence is logged, and control then jumps to the label 13155. That jump passes
             ' over the loop, the Close after it and the total check, so the recordset has to be
             ' closed here. The codRetAnt summary record was already saved by Salva above and
             ' stays as saved; only its detail records are not written. The label 13155 starts the
             ' 3562 step, so that step and the 5952 step still run after this exit.
             rs1.Close()
12680:       GoTo 13155
12685:
           End If

12690:     nSomat = 0
12695:     Do While Not rs1.EOF

12700:       If IsDBNull(rs1.Fields("depIdDep1").Value) Then
12705:         iIdSubGrupo = 0
12710:
             Else
12715:         iIdSubGrupo = rs1.Fields("depIdDep1").Value
12720:
             End If

12725:       If j > 1 And iIdSubGrupo = 0 Then
12730:         i = fGravaOccorDepPAlim("Há dependente para pensão sobre salário sem indicação de subgrupo. Nro. Dep.: " & rs1.Fields("depNroDepend").Value)
               ' When j is 1, a null depIdDep1 is accepted, because iIdSubGrupo is only tested
               ' when j is above 1. The test comes before the detail lookup, so the failing
               ' dependent's old detail record is neither deleted nor rewritten. Example with j =
               ' 2 in depNroDepend order: dependent 1 has depIdDep1 = 7 and is deleted and
               ' rewritten. Dependent 2 has a null value, so the occurrence is logged and the jump
               ' skips the rest of the loop and the total check. iIdSubGrupo is not declared in
               ' this method, so the last value read stays in it after the call.
               rs1.Close()
12740:         GoTo 13155
12745:
             End If

12750:       oDrfDet.CodEmpresa = sCodEmp
12755:       oDrfDet.NroFilial = filialAnt
12760:       oDrfDet.CodRetencao = codRetAnt
12765:       If pTpPess = 1 Then 'fisica
12770:         oDrfDet.Identificacao = identifAnt
12775:
             Else 'juridica
12780:         oDrfDet.Identificacao = identifAnt
12785:
             End If
12790:       oDrfDet.TpDet = 1 'Pensão sobre o salário
12795:       oDrfDet.NrRRA = 0
12800:       oDrfDet.NrOcr = rs1.Fields("depNroDepend").Value

12805:       oDrfDet.TotalSet = False

12810:       oDrfDet.MontaSet()

             'se ja existe o registro da DIRF, entao exclui
12815:       If oDrfDet.Retorno = 0 Then 'DELETA
12820:         If j = 1 Then
12825:           vtDirfAux(1, 131) = oDrfDet.RTPA01
12830:           vtDirfAux(2, 131) = oDrfDet.RTPA02
12835:           vtDirfAux(3, 131) = oDrfDet.RTPA03
12840:           vtDirfAux(4, 131) = oDrfDet.RTPA04
12845:           vtDirfAux(5, 131) = oDrfDet.RTPA05
12850:           vtDirfAux(6, 131) = oDrfDet.RTPA06
12855:           vtDirfAux(7, 131) = oDrfDet.RTPA07
12860:           vtDirfAux(8, 131) = oDrfDet.RTPA08
12865:           vtDirfAux(9, 131) = oDrfDet.RTPA09
12870:           vtDirfAux(10, 131) = oDrfDet.RTPA10
12875:           vtDirfAux(11, 131) = oDrfDet.RTPA11
12880:           vtDirfAux(12, 131) = oDrfDet.RTPA12
12885:           vtDirfAux(13, 131) = oDrfDet.RTPA13
12890:           vtDirfAux(14, 131) = oDrfDet.RTPA14
12895:
               Else
12900:           sMoveDepPaSalAux()

12905:
               End If
12910:         oDrfDet.Exclui(1)
12915:
             End If

12920:       oDrfDet.CodEmpresa = sCodEmp
12925:       oDrfDet.NroFilial = filialAnt
12930:       oDrfDet.CodRetencao = codRetAnt
12935:       oDrfDet.TipoPessoa = pTpPess
12940:       If pTpPess = 1 Then 'fisica
12945:         oDrfDet.Identificacao = identifAnt
12950:
             Else 'juridica
12955:         oDrfDet.Identificacao = identifAnt
12960:
             End If
12965:       oDrfDet.TpDet = 1 'Pensão sobre o salário
12970:       oDrfDet.NrRRA = 0
12975:       oDrfDet.NrOcr = rs1.Fields("depNroDepend").Value

12980:       oDrfDet.CodPessoa = codPesAnt
12985:       oDrfDet.NomeBenef = nomeAnt
12990:       oDrfDet.NroMatrExterno = matrExtAnt

12995:       oDrfDet.DepCPF = "" & rs1.Fields("depCPFNumeroDigito").Value
13000:       oDrfDet.NomeBenef = "" & rs1.Fields("depNomeDepend").Value
13005:       oDrfDet.DepDtNascto = "" & rs1.Fields("depDataNascDep").Value
13010:       oDrfDet.DepRelacao = CR77Lib.oModObj.CR_f77RelDependDIRF(rs1.Fields("depCodPessoa").Value, rs1.Fields("depNroDepend").Value)

13015:       If j = 1 Then
13020:         oDrfDet.RTPA01 = .DedPensaoAl01
13025:         oDrfDet.RTPA02 = .DedPensaoAl02
13030:         oDrfDet.RTPA03 = .DedPensaoAl03
13035:         oDrfDet.RTPA04 = .DedPensaoAl04
13040:         oDrfDet.RTPA05 = .DedPensaoAl05
13045:         oDrfDet.RTPA06 = .DedPensaoAl06
13050:         oDrfDet.RTPA07 = .DedPensaoAl07
13055:         oDrfDet.RTPA08 = .DedPensaoAl08
13060:         oDrfDet.RTPA09 = .DedPensaoAl09
13065:         oDrfDet.RTPA10 = .DedPensaoAl10
13070:         oDrfDet.RTPA11 = .DedPensaoAl11
13075:         oDrfDet.RTPA12 = .DedPensaoAl12
13080:         oDrfDet.RTPA13 = .DedPensaoAl13
13085:         oDrfDet.RTPA14 = .DedPensaoAl14
13090:         nSomat = nSomat + .DedPensaoAl14
13095:
             Else
13100:         sMoveDepPaSalDef()
13105:         nSomat = nSomat + oDrfDet.RTPA14
13110:
             End If

13115:       i = oDrfDet.BuscaChave()

13120:       oDrfDet.Salva(1)

13125:       rs1.MoveNext()
13130:
           Loop
           ' Each detail record is keyed by the summary key plus TpDet 1, NrRRA 0 and the
           ' dependent number in NrOcr. Only dependents still returned by the list query are
           ' looked up, deleted and rewritten. nSomat adds .DedPensaoAl14 when j is 1, and
           ' otherwise adds oDrfDet.RTPA14 after sMoveDepPaSalDef has run. With j = 1 and one row,
           ' the sum equals the total and nothing is logged. Example: a DedPensaoAl14 of 1000.00
           ' and two dependents whose RTPA14 come out as 600.00 and 300.00 give nSomat of 900.00.
           ' A mismatch is logged, but both detail records stay saved.
           rs1.Close()

13135:     If .DedPensaoAl14 <> nSomat Then
13140:       i = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia Salário por dependente não confere com o valor total assinalado")
13145:
           End If
13150:
         End If

         'agora a pensao alim de PLR (o mesmo para o php)
13155:   For iRow = 1 To 14
13160:     For iCol = 1 To 260
13165:       vtDirfAux(iRow, iCol) = 0
13170:
           Next iCol
13175:
         Next iRow


13180:   .CodEmpresa = sCodEmp
13185:   .NroFilial = filialAnt
13190:   .CodRetencao = "3562"

13195:   If pTpPess = 1 Then 'fisica
13200:     .Identificacao = identifAnt
13205:
         Else 'juridica
13210:     .Identificacao = identifAnt
13215:
         End If

13220:   .TotalSet = False

13225:   .MontaSet()

         'se ja existe o registro da DIRF, entao eh atualizacao
13230:   If .Retorno = 0 Then 'TRUNCA A SOMATORIA (PASSO 1)

13235:     vtDirfAux(1, 31) = .Rend01
13240:     vtDirfAux(2, 31) = .Rend02
13245:     vtDirfAux(3, 31) = .Rend03
13250:     vtDirfAux(4, 31) = .Rend04
13255:     vtDirfAux(5, 31) = .Rend05
13260:     vtDirfAux(6, 31) = .Rend06
13265:     vtDirfAux(7, 31) = .Rend07
13270:     vtDirfAux(8, 31) = .Rend08
13275:     vtDirfAux(9, 31) = .Rend09
13280:     vtDirfAux(10, 31) = .Rend10
13285:     vtDirfAux(11, 31) = .Rend11
13290:     vtDirfAux(12, 31) = .Rend12
13295:     vtDirfAux(13, 31) = .Rend13
13300:     vtDirfAux(14, 31) = .Rend14
13305:     vtDirfAux(1, 32) = .Ded01
13310:     vtDirfAux(2, 32) = .Ded02
13315:     vtDirfAux(3, 32) = .Ded03
13320:     vtDirfAux(4, 32) = .Ded04
13325:     vtDirfAux(5, 32) = .Ded05
13330:     vtDirfAux(6, 32) = .Ded06
13335:     vtDirfAux(7, 32) = .Ded07
13340:     vtDirfAux(8, 32) = .Ded08
13345:     vtDirfAux(9, 32) = .Ded09
13350:     vtDirfAux(10, 32) = .Ded10
13355:     vtDirfAux(11, 32) = .Ded11
13360:     vtDirfAux(12, 32) = .Ded12
13365:     vtDirfAux(13, 32) = .Ded13
13370:     vtDirfAux(14, 32) = .Ded14
13375:     vtDirfAux(1, 33) = .IR01
13380:     vtDirfAux(2, 33) = .IR02
13385:     vtDirfAux(3, 33) = .IR03
13390:     vtDirfAux(4, 33) = .IR04
13395:     vtDirfAux(5, 33) = .IR05
13400:     vtDirfAux(6, 33) = .IR06
13405:     vtDirfAux(7, 33) = .IR07
13410:     vtDirfAux(8, 33) = .IR08
13415:     vtDirfAux(9, 33) = .IR09
13420:     vtDirfAux(10, 33) = .IR10
13425:     vtDirfAux(11, 33) = .IR11
13430:     vtDirfAux(12, 33) = .IR12
13435:     vtDirfAux(13, 33) = .IR13
13440:     vtDirfAux(14, 33) = .IR14
13445:     vtDirfAux(1, 34) = .DedDp01
13450:     vtDirfAux(2, 34) = .DedDp02
13455:     vtDirfAux(3, 34) = .DedDp03
13460:     vtDirfAux(4, 34) = .DedDp04
13465:     vtDirfAux(5, 34) = .DedDp05
13470:     vtDirfAux(6, 34) = .DedDp06
13475:     vtDirfAux(7, 34) = .DedDp07
13480:     vtDirfAux(8, 34) = .DedDp08
13485:     vtDirfAux(9, 34) = .DedDp09
13490:     vtDirfAux(10, 34) = .DedDp10
13495:     vtDirfAux(11, 34) = .DedDp11
13500:     vtDirfAux(12, 34) = .DedDp12
13505:     vtDirfAux(13, 34) = .DedDp13
13510:     vtDirfAux(14, 34) = .DedDp14
13515:     vtDirfAux(1, 35) = .DedPrevOfic01
13520:     vtDirfAux(2, 35) = .DedPrevOfic02
13525:     vtDirfAux(3, 35) = .DedPrevOfic03
13530:     vtDirfAux(4, 35) = .DedPrevOfic04
13535:     vtDirfAux(5, 35) = .DedPrevOfic05
13540:     vtDirfAux(6, 35) = .DedPrevOfic06
13545:     vtDirfAux(7, 35) = .DedPrevOfic07
13550:     vtDirfAux(8, 35) = .DedPrevOfic08
13555:     vtDirfAux(9, 35) = .DedPrevOfic09
13560:     vtDirfAux(10, 35) = .DedPrevOfic10
13565:     vtDirfAux(11, 35) = .DedPrevOfic11
13570:     vtDirfAux(12, 35) = .DedPrevOfic12
13575:     vtDirfAux(13, 35) = .DedPrevOfic13
13580:     vtDirfAux(14, 35) = .DedPrevOfic14
13585:     vtDirfAux(1, 36) = .DedPensaoAl01
13590:     vtDirfAux(2, 36) = .DedPensaoAl02
13595:     vtDirfAux(3, 36) = .DedPensaoAl03
13600:     vtDirfAux(4, 36) = .DedPensaoAl04
13605:     vtDirfAux(5, 36) = .DedPensaoAl05
13610:     vtDirfAux(6, 36) = .DedPensaoAl06
13615:     vtDirfAux(7, 36) = .DedPensaoAl07
13620:     vtDirfAux(8, 36) = .DedPensaoAl08
13625:     vtDirfAux(9, 36) = .DedPensaoAl09
13630:     vtDirfAux(10, 36) = .DedPensaoAl10
13635:     vtDirfAux(11, 36) = .DedPensaoAl11
13640:     vtDirfAux(12, 36) = .DedPensaoAl12
13645:     vtDirfAux(13, 36) = .DedPensaoAl13
13650:     vtDirfAux(14, 36) = .DedPensaoAl14
13655:     vtDirfAux(1, 37) = .DedPrevPriv01
13660:     vtDirfAux(2, 37) = .DedPrevPriv02
13665:     vtDirfAux(3, 37) = .DedPrevPriv03
13670:     vtDirfAux(4, 37) = .DedPrevPriv04
13675:     vtDirfAux(5, 37) = .DedPrevPriv05
13680:     vtDirfAux(6, 37) = .DedPrevPriv06
13685:     vtDirfAux(7, 37) = .DedPrevPriv07
13690:     vtDirfAux(8, 37) = .DedPrevPriv08
13695:     vtDirfAux(9, 37) = .DedPrevPriv09
13700:     vtDirfAux(10, 37) = .DedPrevPriv10
13705:     vtDirfAux(11, 37) = .DedPrevPriv11
13710:     vtDirfAux(12, 37) = .DedPrevPriv12
13715:     vtDirfAux(13, 37) = .DedPrevPriv13
13720:     vtDirfAux(14, 37) = .DedPrevPriv14

13725:     .FechaSetDirf()
           'exclui a cabeca do registro mensal 'zerado'
13730:     .Exclui(1)
13735:
         End If

13740:   If vtDirfGlo(14, 31) + vtDirfAux(14, 31) > 0 Then

           'grava as participacoes areas da pessoa
13745:     .CodEmpresa = sCodEmp
13750:     .NroFilial = filialAnt
13755:     .CodRetencao = "3562"
13760:     .TipoPessoa = pTpPess
13765:     If pTpPess = 1 Then 'Fisica
13770:       .Identificacao = identifAnt
13775:
           Else
13780:       .Identificacao = identifAnt
13785:
           End If

13790:     .CodPessoa = codPesAnt
13795:     .NomeBenef = nomeAnt
13800:     .NroMatrExterno = matrExtAnt

13805:     .Rend01 = vtDirfGlo(1, 31) + vtDirfAux(1, 31)
13810:     .Rend02 = vtDirfGlo(2, 31) + vtDirfAux(2, 31)
13815:     .Rend03 = vtDirfGlo(3, 31) + vtDirfAux(3, 31)
13820:     .Rend04 = vtDirfGlo(4, 31) + vtDirfAux(4, 31)
13825:     .Rend05 = vtDirfGlo(5, 31) + vtDirfAux(5, 31)
13830:     .Rend06 = vtDirfGlo(6, 31) + vtDirfAux(6, 31)
13835:     .Rend07 = vtDirfGlo(7, 31) + vtDirfAux(7, 31)
13840:     .Rend08 = vtDirfGlo(8, 31) + vtDirfAux(8, 31)
13845:     .Rend09 = vtDirfGlo(9, 31) + vtDirfAux(9, 31)
13850:     .Rend10 = vtDirfGlo(10, 31) + vtDirfAux(10, 31)
13855:     .Rend11 = vtDirfGlo(11, 31) + vtDirfAux(11, 31)
13860:     .Rend12 = vtDirfGlo(12, 31) + vtDirfAux(12, 31)
13865:     .Rend13 = vtDirfGlo(13, 31) + vtDirfAux(13, 31)
13870:     .Rend14 = vtDirfGlo(14, 31) + vtDirfAux(14, 31)
13875:     .Ded01 = vtDirfGlo(1, 32) + vtDirfAux(1, 32)
13880:     .Ded02 = vtDirfGlo(2, 32) + vtDirfAux(2, 32)
13885:     .Ded03 = vtDirfGlo(3, 32) + vtDirfAux(3, 32)
13890:     .Ded04 = vtDirfGlo(4, 32) + vtDirfAux(4, 32)
13895:     .Ded05 = vtDirfGlo(5, 32) + vtDirfAux(5, 32)
13900:     .Ded06 = vtDirfGlo(6, 32) + vtDirfAux(6, 32)
13905:     .Ded07 = vtDirfGlo(7, 32) + vtDirfAux(7, 32)
13910:     .Ded08 = vtDirfGlo(8, 32) + vtDirfAux(8, 32)
13915:     .Ded09 = vtDirfGlo(9, 32) + vtDirfAux(9, 32)
13920:     .Ded10 = vtDirfGlo(10, 32) + vtDirfAux(10, 32)
13925:     .Ded11 = vtDirfGlo(11, 32) + vtDirfAux(11, 32)
13930:     .Ded12 = vtDirfGlo(12, 32) + vtDirfAux(12, 32)
13935:     .Ded13 = vtDirfGlo(13, 32) + vtDirfAux(13, 32)
13940:     .Ded14 = vtDirfGlo(14, 32) + vtDirfAux(14, 32)
13945:     .IR01 = vtDirfGlo(1, 33) + vtDirfAux(1, 33)
13950:     .IR02 = vtDirfGlo(2, 33) + vtDirfAux(2, 33)
13955:     .IR03 = vtDirfGlo(3, 33) + vtDirfAux(3, 33)
13960:     .IR04 = vtDirfGlo(4, 33) + vtDirfAux(4, 33)
13965:     .IR05 = vtDirfGlo(5, 33) + vtDirfAux(5, 33)
13970:     .IR06 = vtDirfGlo(6, 33) + vtDirfAux(6, 33)
13975:     .IR07 = vtDirfGlo(7, 33) + vtDirfAux(7, 33)
13980:     .IR08 = vtDirfGlo(8, 33) + vtDirfAux(8, 33)
13985:     .IR09 = vtDirfGlo(9, 33) + vtDirfAux(9, 33)
13990:     .IR10 = vtDirfGlo(10, 33) + vtDirfAux(10, 33)
13995:     .IR11 = vtDirfGlo(11, 33) + vtDirfAux(11, 33)
14000:     .IR12 = vtDirfGlo(12, 33) + vtDirfAux(12, 33)
14005:     .IR13 = vtDirfGlo(13, 33) + vtDirfAux(13, 33)
14010:     .IR14 = vtDirfGlo(14, 33) + vtDirfAux(14, 33)
14015:     For iRow = 1 To 13
14020:       If vtDirfGlo(iRow, 34) > 0 Then
14025:         For iCol = iRow + 1 To 13
14030:           vtDirfGlo(iCol, 34) = 0
14035:
               Next iCol
14040:         Exit For
14045:
             End If
14050:
           Next iRow

14055:     .DedDp01 = IIf(vtDirfGlo(1, 34) = 0, vtDirfAux(1, 34), vtDirfGlo(1, 34))
14060:     .DedDp02 = IIf(vtDirfGlo(2, 34) = 0, vtDirfAux(2, 34), vtDirfGlo(2, 34))
14065:     .DedDp03 = IIf(vtDirfGlo(3, 34) = 0, vtDirfAux(3, 34), vtDirfGlo(3, 34))
14070:     .DedDp04 = IIf(vtDirfGlo(4, 34) = 0, vtDirfAux(4, 34), vtDirfGlo(4, 34))
14075:     .DedDp05 = IIf(vtDirfGlo(5, 34) = 0, vtDirfAux(5, 34), vtDirfGlo(5, 34))
14080:     .DedDp06 = IIf(vtDirfGlo(6, 34) = 0, vtDirfAux(6, 34), vtDirfGlo(6, 34))
14085:     .DedDp07 = IIf(vtDirfGlo(7, 34) = 0, vtDirfAux(7, 34), vtDirfGlo(7, 34))
14090:     .DedDp08 = IIf(vtDirfGlo(8, 34) = 0, vtDirfAux(8, 34), vtDirfGlo(8, 34))
14095:     .DedDp09 = IIf(vtDirfGlo(9, 34) = 0, vtDirfAux(9, 34), vtDirfGlo(9, 34))
14100:     .DedDp10 = IIf(vtDirfGlo(10, 34) = 0, vtDirfAux(10, 34), vtDirfGlo(10, 34))
14105:     .DedDp11 = IIf(vtDirfGlo(11, 34) = 0, vtDirfAux(11, 34), vtDirfGlo(11, 34))
14110:     .DedDp12 = IIf(vtDirfGlo(12, 34) = 0, vtDirfAux(12, 34), vtDirfGlo(12, 34))
14115:     .DedDp13 = IIf(vtDirfGlo(13, 34) = 0, vtDirfAux(13, 34), vtDirfGlo(13, 34))
14120:     nSomat = 0
14125:     For i = 1 To 13
14130:       nSomat = nSomat + IIf(vtDirfGlo(i, 34) = 0, vtDirfAux(i, 34), vtDirfGlo(i, 34))
14135:
           Next i
14140:     .DedDp14 = nSomat
14145:     .DedPrevOfic01 = vtDirfGlo(1, 35) + vtDirfAux(1, 35)
14150:     .DedPrevOfic02 = vtDirfGlo(2, 35) + vtDirfAux(2, 35)
14155:     .DedPrevOfic03 = vtDirfGlo(3, 35) + vtDirfAux(3, 35)
14160:     .DedPrevOfic04 = vtDirfGlo(4, 35) + vtDirfAux(4, 35)
14165:     .DedPrevOfic05 = vtDirfGlo(5, 35) + vtDirfAux(5, 35)
14170:     .DedPrevOfic06 = vtDirfGlo(6, 35) + vtDirfAux(6, 35)
14175:     .DedPrevOfic07 = vtDirfGlo(7, 35) + vtDirfAux(7, 35)
14180:     .DedPrevOfic08 = vtDirfGlo(8, 35) + vtDirfAux(8, 35)
14185:     .DedPrevOfic09 = vtDirfGlo(9, 35) + vtDirfAux(9, 35)
14190:     .DedPrevOfic10 = vtDirfGlo(10, 35) + vtDirfAux(10, 35)
14195:     .DedPrevOfic11 = vtDirfGlo(11, 35) + vtDirfAux(11, 35)
14200:     .DedPrevOfic12 = vtDirfGlo(12, 35) + vtDirfAux(12, 35)
14205:     .DedPrevOfic13 = vtDirfGlo(13, 35) + vtDirfAux(13, 35)
14210:     .DedPrevOfic14 = vtDirfGlo(14, 35) + vtDirfAux(14, 35)
14215:     .DedPensaoAl01 = vtDirfGlo(1, 36) + vtDirfAux(1, 36)
14220:     .DedPensaoAl02 = vtDirfGlo(2, 36) + vtDirfAux(2, 36)
14225:     .DedPensaoAl03 = vtDirfGlo(3, 36) + vtDirfAux(3, 36)
14230:     .DedPensaoAl04 = vtDirfGlo(4, 36) + vtDirfAux(4, 36)
14235:     .DedPensaoAl05 = vtDirfGlo(5, 36) + vtDirfAux(5, 36)
14240:     .DedPensaoAl06 = vtDirfGlo(6, 36) + vtDirfAux(6, 36)
14245:     .DedPensaoAl07 = vtDirfGlo(7, 36) + vtDirfAux(7, 36)
14250:     .DedPensaoAl08 = vtDirfGlo(8, 36) + vtDirfAux(8, 36)
14255:     .DedPensaoAl09 = vtDirfGlo(9, 36) + vtDirfAux(9, 36)
14260:     .DedPensaoAl10 = vtDirfGlo(10, 36) + vtDirfAux(10, 36)
14265:     .DedPensaoAl11 = vtDirfGlo(11, 36) + vtDirfAux(11, 36)
14270:     .DedPensaoAl12 = vtDirfGlo(12, 36) + vtDirfAux(12, 36)
14275:     .DedPensaoAl13 = vtDirfGlo(13, 36) + vtDirfAux(13, 36)
14280:     .DedPensaoAl14 = vtDirfGlo(14, 36) + vtDirfAux(14, 36)
14285:     .DedPrevPriv01 = vtDirfGlo(1, 37) + vtDirfAux(1, 37)
14290:     .DedPrevPriv02 = vtDirfGlo(2, 37) + vtDirfAux(2, 37)
14295:     .DedPrevPriv03 = vtDirfGlo(3, 37) + vtDirfAux(3, 37)
14300:     .DedPrevPriv04 = vtDirfGlo(4, 37) + vtDirfAux(4, 37)
14305:     .DedPrevPriv05 = vtDirfGlo(5, 37) + vtDirfAux(5, 37)
14310:     .DedPrevPriv06 = vtDirfGlo(6, 37) + vtDirfAux(6, 37)
14315:     .DedPrevPriv07 = vtDirfGlo(7, 37) + vtDirfAux(7, 37)
14320:     .DedPrevPriv08 = vtDirfGlo(8, 37) + vtDirfAux(8, 37)
14325:     .DedPrevPriv09 = vtDirfGlo(9, 37) + vtDirfAux(9, 37)
14330:     .DedPrevPriv10 = vtDirfGlo(10, 37) + vtDirfAux(10, 37)
14335:     .DedPrevPriv11 = vtDirfGlo(11, 37) + vtDirfAux(11, 37)
14340:     .DedPrevPriv12 = vtDirfGlo(12, 37) + vtDirfAux(12, 37)
14345:     .DedPrevPriv13 = vtDirfGlo(13, 37) + vtDirfAux(13, 37)
14350:     .DedPrevPriv14 = vtDirfGlo(14, 37) + vtDirfAux(14, 37)

14355:     .DiariasAjudaCusto01 = 0
14360:     .DiariasAjudaCusto02 = 0
14365:     .DiariasAjudaCusto03 = 0
14370:     .DiariasAjudaCusto04 = 0
14375:     .DiariasAjudaCusto05 = 0
14380:     .DiariasAjudaCusto06 = 0
14385:     .DiariasAjudaCusto07 = 0
14390:     .DiariasAjudaCusto08 = 0
14395:     .DiariasAjudaCusto09 = 0
14400:     .DiariasAjudaCusto10 = 0
14405:     .DiariasAjudaCusto11 = 0
14410:     .DiariasAjudaCusto12 = 0
14415:     .DiariasAjudaCusto13 = 0
14420:     .DiariasAjudaCusto14 = 0
14425:     .IndenRescContrTrab01 = 0
14430:     .IndenRescContrTrab02 = 0
14435:     .IndenRescContrTrab03 = 0
14440:     .IndenRescContrTrab04 = 0
14445:     .IndenRescContrTrab05 = 0
14450:     .IndenRescContrTrab06 = 0
14455:     .IndenRescContrTrab07 = 0
14460:     .IndenRescContrTrab08 = 0
14465:     .IndenRescContrTrab09 = 0
14470:     .IndenRescContrTrab10 = 0
14475:     .IndenRescContrTrab11 = 0
14480:     .IndenRescContrTrab12 = 0
14485:     .IndenRescContrTrab13 = 0
14490:     .IndenRescContrTrab14 = 0
14495:     .AbonoPecuniario01 = 0
14500:     .AbonoPecuniario02 = 0
14505:     .AbonoPecuniario03 = 0
14510:     .AbonoPecuniario04 = 0
14515:     .AbonoPecuniario05 = 0
14520:     .AbonoPecuniario06 = 0
14525:     .AbonoPecuniario07 = 0
14530:     .AbonoPecuniario08 = 0
14535:     .AbonoPecuniario09 = 0
14540:     .AbonoPecuniario10 = 0
14545:     .AbonoPecuniario11 = 0
14550:     .AbonoPecuniario12 = 0
14555:     .AbonoPecuniario13 = 0
14560:     .AbonoPecuniario14 = 0
14565:     .PensaoAposRefor01 = 0
14570:     .PensaoAposRefor02 = 0
14575:     .PensaoAposRefor03 = 0
14580:     .PensaoAposRefor04 = 0
14585:     .PensaoAposRefor05 = 0
14590:     .PensaoAposRefor06 = 0
14595:     .PensaoAposRefor07 = 0
14600:     .PensaoAposRefor08 = 0
14605:     .PensaoAposRefor09 = 0
14610:     .PensaoAposRefor10 = 0
14615:     .PensaoAposRefor11 = 0
14620:     .PensaoAposRefor12 = 0
14625:     .PensaoAposRefor13 = 0
14630:     .PensaoAposRefor14 = 0
14635:     .ParcIsentaAposent01 = 0
14640:     .ParcIsentaAposent02 = 0
14645:     .ParcIsentaAposent03 = 0
14650:     .ParcIsentaAposent04 = 0
14655:     .ParcIsentaAposent05 = 0
14660:     .ParcIsentaAposent06 = 0
14665:     .ParcIsentaAposent07 = 0
14670:     .ParcIsentaAposent08 = 0
14675:     .ParcIsentaAposent09 = 0
14680:     .ParcIsentaAposent10 = 0
14685:     .ParcIsentaAposent11 = 0
14690:     .ParcIsentaAposent12 = 0
14695:     .ParcIsentaAposent13 = 0
14700:     .ParcIsentaAposent14 = 0
14705:     .LucrosDividPagos1996 = 0
14710:     .VlrPagTitualSocioEPP = 0
14715:     .OutrRendIsentosDenom = ""
14720:     .OutrRendIsentos01 = 0
14725:     .OutrRendIsentos02 = 0
14730:     .OutrRendIsentos03 = 0
14735:     .OutrRendIsentos04 = 0
14740:     .OutrRendIsentos05 = 0
14745:     .OutrRendIsentos06 = 0
14750:     .OutrRendIsentos07 = 0
14755:     .OutrRendIsentos08 = 0
14760:     .OutrRendIsentos09 = 0
14765:     .OutrRendIsentos10 = 0
14770:     .OutrRendIsentos11 = 0
14775:     .OutrRendIsentos12 = 0
14780:     .OutrRendIsentos13 = 0
14785:     .OutrRendIsentos14 = 0
14790:     .MedicoResidente01 = 0
14795:     .MedicoResidente02 = 0
14800:     .MedicoResidente03 = 0
14805:     .MedicoResidente04 = 0
14810:     .MedicoResidente05 = 0
14815:     .MedicoResidente06 = 0
14820:     .MedicoResidente07 = 0
14825:     .MedicoResidente08 = 0
14830:     .MedicoResidente09 = 0
14835:     .MedicoResidente10 = 0
14840:     .MedicoResidente11 = 0
14845:     .MedicoResidente12 = 0
14850:     .MedicoResidente13 = 0
14855:     .MedicoResidente14 = 0
14860:     .VoluntarioFifa01 = 0
14865:     .VoluntarioFifa02 = 0
14870:     .VoluntarioFifa03 = 0
14875:     .VoluntarioFifa04 = 0
14880:     .VoluntarioFifa05 = 0
14885:     .VoluntarioFifa06 = 0
14890:     .VoluntarioFifa07 = 0
14895:     .VoluntarioFifa08 = 0
14900:     .VoluntarioFifa09 = 0
14905:     .VoluntarioFifa10 = 0
14910:     .VoluntarioFifa11 = 0
14915:     .VoluntarioFifa12 = 0
14920:     .VoluntarioFifa13 = 0
14925:     .VoluntarioFifa14 = 0

14930:     i = .BuscaChave()

14935:     .Salva(1)
14940:     If .DedPensaoAl14 <> 0 Then
14945:       j = 0

14950:       Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
14955:       Sql += " AND depBenefPenJudic = 1"
14960:       rs1 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
14965:       j = 0 & rs1.Fields("c").Value
             ' This second alimony split is reached only when two conditions hold: the 3562 income
             ' total was positive, and the 3562 record just saved has a non-zero DedPensaoAl14.
             ' That amount is vtDirfGlo(14, 36) plus the stored column 36. j is counted again with
             ' the same query and the same "0" & value conversion. The count recordset is closed
             ' before rs1 takes the list query. The detail records written in this loop carry
             ' retention code 3562 and TpDet 2, which sets them apart from the TpDet 1 details of
             ' the codRetAnt step.
             rs1.Close()

14970:       Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
14975:       Sql += " AND depBenefPenJudic = 1"
14980:       Sql += " ORDER BY depNroDepend ASC"
14985:       rs1 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

14990:       If rs1.EOF Then
14995:         i = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
               ' This is the same exit as in the salary split, but the jump goes to the label
               ' 15480, the End If that closes the positive-income test of the 3562 step. The next
               ' statement after that label is the clearing loop of the 5952 step. So the 5952
               ' record is processed after each way out of this block: the no-dependent branch,
               ' the subgroup branch, or the normal end of the loop. The 3562 summary record was
               ' saved before this point and is left as saved.
               rs1.Close()
15005:         GoTo 15480
15010:
             End If

15015:       nSomat = 0
15020:       Do While Not rs1.EOF

15025:         If IsDBNull(rs1.Fields("depIdDep1").Value) Then
15030:           iIdSubGrupo = 0
15035:
               Else
15040:           iIdSubGrupo = rs1.Fields("depIdDep1").Value
15045:
               End If

15050:         If j > 1 And iIdSubGrupo = 0 Then
15055:           i = fGravaOccorDepPAlim("Há dependente para pensão sobre PLR sem indicação de subgrupo. Nro. Dep.: " & rs1.Fields("depNroDepend").Value)
                 ' The PLR subgroup rule mirrors the salary one. A null depIdDep1 only matters
                 ' when j is above 1, and dependents earlier in depNroDepend order have already
                 ' been rewritten when the jump happens. When j is 1, the values of the deleted
                 ' detail record go to column 133 instead of 131. With more dependents, the moves
                 ' go through sMoveDepPaPLRAux and sMoveDepPaPLRDef. Column 131 is cleared at the
                 ' label 13155 and column 133 by the loop that opens the 5952 step, so neither
                 ' column keeps its contents after a normal return.
                 rs1.Close()
15065:           GoTo 15480
15070:
               End If

15075:         oDrfDet.CodEmpresa = sCodEmp
15080:         oDrfDet.NroFilial = filialAnt
15085:         oDrfDet.CodRetencao = "3562"
15090:         If pTpPess = 1 Then 'fisica
15095:           oDrfDet.Identificacao = identifAnt
15100:
               Else 'juridica
15105:           oDrfDet.Identificacao = identifAnt
15110:
               End If
15115:         oDrfDet.TpDet = 2 'Pensão sobre PLR
15120:         oDrfDet.NrRRA = 0
15125:         oDrfDet.NrOcr = rs1.Fields("depNroDepend").Value

15130:         oDrfDet.TotalSet = False

15135:         oDrfDet.MontaSet()

               'se ja existe o registro da DIRF, entao exclui
15140:         If oDrfDet.Retorno = 0 Then 'DELETA
15145:           If j = 1 Then
15150:             vtDirfAux(1, 133) = oDrfDet.RTPA01
15155:             vtDirfAux(2, 133) = oDrfDet.RTPA02
15160:             vtDirfAux(3, 133) = oDrfDet.RTPA03
15165:             vtDirfAux(4, 133) = oDrfDet.RTPA04
15170:             vtDirfAux(5, 133) = oDrfDet.RTPA05
15175:             vtDirfAux(6, 133) = oDrfDet.RTPA06
15180:             vtDirfAux(7, 133) = oDrfDet.RTPA07
15185:             vtDirfAux(8, 133) = oDrfDet.RTPA08
15190:             vtDirfAux(9, 133) = oDrfDet.RTPA09
15195:             vtDirfAux(10, 133) = oDrfDet.RTPA10
15200:             vtDirfAux(11, 133) = oDrfDet.RTPA11
15205:             vtDirfAux(12, 133) = oDrfDet.RTPA12
15210:             vtDirfAux(13, 133) = oDrfDet.RTPA13
15215:             vtDirfAux(14, 133) = oDrfDet.RTPA14
15220:
                 Else
15225:             sMoveDepPaPLRAux()

15230:
                 End If
15235:           oDrfDet.Exclui(1)
15240:
               End If

15245:         oDrfDet.CodEmpresa = sCodEmp
15250:         oDrfDet.NroFilial = filialAnt
15255:         oDrfDet.CodRetencao = "3562"
15260:         oDrfDet.TipoPessoa = pTpPess
15265:         If pTpPess = 1 Then 'fisica
15270:           oDrfDet.Identificacao = identifAnt
15275:
               Else 'juridica
15280:           oDrfDet.Identificacao = identifAnt
15285:
               End If
15290:         oDrfDet.TpDet = 2 'Pensão sobre PLR
15295:         oDrfDet.NrRRA = 0
15300:         oDrfDet.NrOcr = rs1.Fields("depNroDepend").Value

15305:         oDrfDet.CodPessoa = codPesAnt
15310:         oDrfDet.NomeBenef = nomeAnt
15315:         oDrfDet.NroMatrExterno = matrExtAnt

15320:         oDrfDet.DepCPF = "" & rs1.Fields("depCPFNumeroDigito").Value
15325:         oDrfDet.NomeBenef = "" & rs1.Fields("depNomeDepend").Value
15330:         oDrfDet.DepDtNascto = "" & rs1.Fields("depDataNascDep").Value
15335:         oDrfDet.DepRelacao = CR77Lib.oModObj.CR_f77RelDependDIRF(rs1.Fields("depCodPessoa").Value, rs1.Fields("depNroDepend").Value)

15340:         If j = 1 Then
15345:           oDrfDet.RTPA01 = .DedPensaoAl01
15350:           oDrfDet.RTPA02 = .DedPensaoAl02
15355:           oDrfDet.RTPA03 = .DedPensaoAl03
15360:           oDrfDet.RTPA04 = .DedPensaoAl04
15365:           oDrfDet.RTPA05 = .DedPensaoAl05
15370:           oDrfDet.RTPA06 = .DedPensaoAl06
15375:           oDrfDet.RTPA07 = .DedPensaoAl07
15380:           oDrfDet.RTPA08 = .DedPensaoAl08
15385:           oDrfDet.RTPA09 = .DedPensaoAl09
15390:           oDrfDet.RTPA10 = .DedPensaoAl10
15395:           oDrfDet.RTPA11 = .DedPensaoAl11
15400:           oDrfDet.RTPA12 = .DedPensaoAl12
15405:           oDrfDet.RTPA13 = .DedPensaoAl13
15410:           oDrfDet.RTPA14 = .DedPensaoAl14
15415:           nSomat = nSomat + .DedPensaoAl14
15420:
               Else
15425:           sMoveDepPaPLRDef()
15430:           nSomat = nSomat + oDrfDet.RTPA14
15435:
               End If

15440:         i = oDrfDet.BuscaChave()

15445:         oDrfDet.Salva(1)

15450:         rs1.MoveNext()
15455:
             Loop
             ' nSomat was set to 0 again before this loop, so the salary split's sum does not
             ' carry into this check. The comparison uses .DedPensaoAl14 of the 3562 record, which
             ' the loop does not assign. Example: a 3562 DedPensaoAl14 of 250.00 with one
             ' dependent gives nSomat of 250.00, so nothing is logged. With two dependents whose
             ' RTPA14 come out as 200.00 and 100.00, the sum is 300.00, so the PLR mismatch
             ' message is logged. The detail records written in the loop remain either way.
             rs1.Close()

15460:       If .DedPensaoAl14 <> nSomat Then
15465:         i = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia PLR por dependente não confere com o valor total assinalado")
15470:
             End If
15475:
           End If

15480:
         End If

         ' Without a stored record nothing is copied, so the stored side of each sum below is
         ' whatever vtDirfAux holds. Clearing it first makes that side count as 0. The 3562 step
         ' also filled columns 32 and 34 to 37 of this array.
         For iRow = 1 To 14
           ' This loop resets vtDirfAux only. vtDirfGlo keeps whatever the 3562 step left in it,
           ' including that step's change to column 34. When the 3562 income total was positive,
           ' every period from 1 to 13 after the first positive one was set to 0 there. Example:
           ' rows 3 and 5 both at 189.59 leave row 3 at 189.59 and row 5 at 0. Period 5 of the
           ' 3562 record therefore took the stored value instead. Code that reads vtDirfGlo after
           ' this method sees the trimmed column.
           For iCol = 1 To 260
             ' On a normal return, every column except 39 and 40 is 0 again, because this loop
             ' runs after the codRetAnt and 3562 steps. The codRetAnt step of a later call does
             ' not clear the array itself. When its MontaSet finds no stored record, it adds the
             ' new values to columns 1 to 7 and 21 to 30 as they stand. Those columns are then 0,
             ' provided no other code writes vtDirfAux between calls. An exit through the error
             ' handler can leave values from a partly finished call in the array.
             vtDirfAux(iRow, iCol) = 0
           Next iCol
         Next iRow

         ' Statements in this step carry no numeric labels, so Erl() in the handler reports the
         ' last labeled statement run before a failure here.
         .CodEmpresa = sCodEmp
         ' The same sCodEmp, filialAnt and identifAnt key all three summary records and every
         ' detail record written in this method. The codRetAnt, 3562 and 5952 records of one
         ' beneficiary therefore differ only in CodRetencao. A change to how one step fills these
         ' key fields has to be repeated in the other steps. Otherwise a later lookup under the
         ' changed key will not find the records that the earlier writes produced.
         .NroFilial = filialAnt
         ' Third retention code. Its record carries only income and withheld tax.
         .CodRetencao = "5952"
         ' The earlier steps wrap this assignment in a test on pTpPess, but both branches of that
         ' test assign identifAnt, so writing it without the test gives the same key. Example: a
         ' pTpPess of 2 sets Identificacao to identifAnt in the codRetAnt step, in the 3562 step
         ' and here alike.
         .Identificacao = identifAnt

         ' Every MontaSet call in this method, on oDrf and on oDrfDet alike, is preceded by
         ' TotalSet = False after the key fields are set, and Retorno is read right after each
         ' call. A new lookup added here should follow the same order as the three summary lookups
         ' and the two detail lookups.
         .TotalSet = False

         ' Retorno = 0 after this call marks a stored record as found. Only then are its values
         ' copied and the record deleted.
         .MontaSet()

         'se ja existe o registro da DIRF, entao eh atualizacao
         If .Retorno = 0 Then 'TRUNCA A SOMATORIA (PASSO 1)

           ' Stored income goes to column 39 so the rewrite adds it to the new income. Example:
           ' stored Rend05 of 800.00 and vtDirfGlo(5, 39) of 200.00 give Rend05 of 1000.00.
           vtDirfAux(1, 39) = .Rend01
           ' No earlier step of this method writes columns 39 and 40, and the loop above has just
           ' cleared them, so from here on they hold only what this branch copies. Rows 1 to 13
           ' take the stored periods and row 14 takes the stored total. When MontaSet finds no
           ' 5952 record, this branch is skipped and both columns stay 0. Each period of the
           ' rewrite then equals the new value in vtDirfGlo. Example: no stored record and a
           ' vtDirfGlo(7, 39) of 120.00 give a Rend07 of 120.00.
           vtDirfAux(2, 39) = .Rend02
           vtDirfAux(3, 39) = .Rend03
           vtDirfAux(4, 39) = .Rend04
           vtDirfAux(5, 39) = .Rend05
           vtDirfAux(6, 39) = .Rend06
           vtDirfAux(7, 39) = .Rend07
           vtDirfAux(8, 39) = .Rend08
           vtDirfAux(9, 39) = .Rend09
           vtDirfAux(10, 39) = .Rend10
           vtDirfAux(11, 39) = .Rend11
           vtDirfAux(12, 39) = .Rend12
           vtDirfAux(13, 39) = .Rend13
           ' The stored total is copied as it was saved and is not recomputed from Rend01 to
           ' Rend13. It alone stands for the stored record in the positive-total test further
           ' down. Example: a stored record with a Rend14 of 500.00 and a new vtDirfGlo(14, 39) of
           ' 0 still give 500.00. The record is then written again with its stored periods plus
           ' any new periods.
           vtDirfAux(14, 39) = .Rend14
           ' Columns 32 and 34 to 37 are set to 0 and the stored deduction fields are never read.
           ' Any deductions on a stored 5952 record are therefore dropped when it is rewritten.
           vtDirfAux(1, 32) = 0
           vtDirfAux(2, 32) = 0
           vtDirfAux(3, 32) = 0
           vtDirfAux(4, 32) = 0
           vtDirfAux(5, 32) = 0
           vtDirfAux(6, 32) = 0
           vtDirfAux(7, 32) = 0
           vtDirfAux(8, 32) = 0
           vtDirfAux(9, 32) = 0
           vtDirfAux(10, 32) = 0
           vtDirfAux(11, 32) = 0
           vtDirfAux(12, 32) = 0
           vtDirfAux(13, 32) = 0
           vtDirfAux(14, 32) = 0
           ' Stored withheld tax goes to column 40 and is added per period the same way as income.
           vtDirfAux(1, 40) = .IR01
           vtDirfAux(2, 40) = .IR02
           vtDirfAux(3, 40) = .IR03
           vtDirfAux(4, 40) = .IR04
           vtDirfAux(5, 40) = .IR05
           vtDirfAux(6, 40) = .IR06
           vtDirfAux(7, 40) = .IR07
           vtDirfAux(8, 40) = .IR08
           vtDirfAux(9, 40) = .IR09
           vtDirfAux(10, 40) = .IR10
           vtDirfAux(11, 40) = .IR11
           vtDirfAux(12, 40) = .IR12
           vtDirfAux(13, 40) = .IR13
           vtDirfAux(14, 40) = .IR14
           vtDirfAux(1, 34) = 0
           vtDirfAux(2, 34) = 0
           vtDirfAux(3, 34) = 0
           vtDirfAux(4, 34) = 0
           vtDirfAux(5, 34) = 0
           vtDirfAux(6, 34) = 0
           vtDirfAux(7, 34) = 0
           vtDirfAux(8, 34) = 0
           vtDirfAux(9, 34) = 0
           vtDirfAux(10, 34) = 0
           vtDirfAux(11, 34) = 0
           vtDirfAux(12, 34) = 0
           vtDirfAux(13, 34) = 0
           vtDirfAux(14, 34) = 0
           vtDirfAux(1, 35) = 0
           vtDirfAux(2, 35) = 0
           vtDirfAux(3, 35) = 0
           vtDirfAux(4, 35) = 0
           vtDirfAux(5, 35) = 0
           vtDirfAux(6, 35) = 0
           vtDirfAux(7, 35) = 0
           vtDirfAux(8, 35) = 0
           vtDirfAux(9, 35) = 0
           vtDirfAux(10, 35) = 0
           vtDirfAux(11, 35) = 0
           vtDirfAux(12, 35) = 0
           vtDirfAux(13, 35) = 0
           vtDirfAux(14, 35) = 0
           vtDirfAux(1, 36) = 0
           vtDirfAux(2, 36) = 0
           vtDirfAux(3, 36) = 0
           vtDirfAux(4, 36) = 0
           vtDirfAux(5, 36) = 0
           vtDirfAux(6, 36) = 0
           vtDirfAux(7, 36) = 0
           vtDirfAux(8, 36) = 0
           vtDirfAux(9, 36) = 0
           vtDirfAux(10, 36) = 0
           vtDirfAux(11, 36) = 0
           vtDirfAux(12, 36) = 0
           vtDirfAux(13, 36) = 0
           vtDirfAux(14, 36) = 0
           vtDirfAux(1, 37) = 0
           vtDirfAux(2, 37) = 0
           vtDirfAux(3, 37) = 0
           vtDirfAux(4, 37) = 0
           vtDirfAux(5, 37) = 0
           vtDirfAux(6, 37) = 0
           vtDirfAux(7, 37) = 0
           vtDirfAux(8, 37) = 0
           vtDirfAux(9, 37) = 0
           vtDirfAux(10, 37) = 0
           vtDirfAux(11, 37) = 0
           vtDirfAux(12, 37) = 0
           vtDirfAux(13, 37) = 0
           vtDirfAux(14, 37) = 0


           ' FechaSetDirf runs before Exclui, as in the other two steps. After the delete, the
           ' stored income and tax exist only in columns 39 and 40 until Salva runs.
           .FechaSetDirf()
           'exclui a cabeca do registro mensal 'zerado'
           .Exclui(1)
         End If

         ' Only a positive income total is written back. Example: stored Rend14 of 300.00 and
         ' vtDirfGlo(14, 39) of -300.00 give 0, so the stored 5952 record, already deleted above,
         ' is not recreated.
         If vtDirfGlo(14, 39) + vtDirfAux(14, 39) > 0 Then

           'grava as participacoes areas da pessoa
           .CodEmpresa = sCodEmp
           ' The key is assigned again even though it matches the lookup above. This way the write
           ' does not depend on what MontaSet, FechaSetDirf or Exclui left in oDrf. The branch
           ' also runs when no stored 5952 record was found, and oDrf then still carries what the
           ' 3562 step or its lookup left. Setting the key here and every field below before Salva
           ' makes the saved record independent of that earlier content.
           .NroFilial = filialAnt
           ' The full key is set again for the write. TipoPessoa is set only here, not for the
           ' lookup.
           .CodRetencao = "5952"
           ' This is the only place in the 5952 step where pTpPess is used; its value is stored as
           ' given and is not checked. In the codRetAnt and 3562 steps it is stored the same way,
           ' in TipoPessoa and in oDrfDet.TipoPessoa. The tests on it there lead to identifAnt in
           ' both branches.
           .TipoPessoa = pTpPess
           .Identificacao = identifAnt

           ' codPesAnt, nomeAnt and matrExtAnt are the same beneficiary fields written on the
           ' codRetAnt and 3562 summaries, and codPesAnt is also the person filter of both
           ' DEPENDENTE queries. The error handler reads back oDrf.NroFilial and
           ' oDrf.NroMatrExterno as they stand when the failure occurs. A failure earlier in this
           ' step therefore reports the matricula set by the 3562 or codRetAnt step.
           .CodPessoa = codPesAnt
           ' On the summary records, NomeBenef stays nomeAnt. On the detail records, it is first
           ' set to nomeAnt and then replaced by depNomeDepend, so each detail carries the
           ' dependent's name. There the "" & concatenation turns a null name, CPF or birth date
           ' into an empty string before assignment.
           .NomeBenef = nomeAnt
           .NroMatrExterno = matrExtAnt

           ' Each period is new plus stored, with no choice rule and no test of its own; only row
           ' 14 decides whether the record is written. Example: a vtDirfGlo(3, 39) of -50.00 and a
           ' stored Rend03 of 20.00 save Rend03 as -30.00, as long as the total is positive.
           ' chkExigSusp plays no part in this step. In the codRetAnt step it moves income to
           ' column 11, dependent deduction to column 14 and alimony to column 16, but here column
           ' 39 is read whatever the box holds.
           .Rend01 = vtDirfGlo(1, 39) + vtDirfAux(1, 39)
           .Rend02 = vtDirfGlo(2, 39) + vtDirfAux(2, 39)
           .Rend03 = vtDirfGlo(3, 39) + vtDirfAux(3, 39)
           .Rend04 = vtDirfGlo(4, 39) + vtDirfAux(4, 39)
           .Rend05 = vtDirfGlo(5, 39) + vtDirfAux(5, 39)
           .Rend06 = vtDirfGlo(6, 39) + vtDirfAux(6, 39)
           .Rend07 = vtDirfGlo(7, 39) + vtDirfAux(7, 39)
           .Rend08 = vtDirfGlo(8, 39) + vtDirfAux(8, 39)
           .Rend09 = vtDirfGlo(9, 39) + vtDirfAux(9, 39)
           .Rend10 = vtDirfGlo(10, 39) + vtDirfAux(10, 39)
           .Rend11 = vtDirfGlo(11, 39) + vtDirfAux(11, 39)
           .Rend12 = vtDirfGlo(12, 39) + vtDirfAux(12, 39)
           .Rend13 = vtDirfGlo(13, 39) + vtDirfAux(13, 39)
           ' Rend14 is new total plus stored total, not the sum of Rend01 to Rend13, so both
           ' arrays must already hold their own totals in row 14.
           .Rend14 = vtDirfGlo(14, 39) + vtDirfAux(14, 39)
           ' Deductions are always saved as 0 for 5952.
           .Ded01 = 0
           .Ded02 = 0
           .Ded03 = 0
           .Ded04 = 0
           .Ded05 = 0
           .Ded06 = 0
           .Ded07 = 0
           .Ded08 = 0
           .Ded09 = 0
           .Ded10 = 0
           .Ded11 = 0
           .Ded12 = 0
           .Ded13 = 0
           ' The total row is 0 like the periods, so here the periods and the total agree by
           ' construction. On the codRetAnt and 3562 records, Ded14 is the new total plus the
           ' stored total. It is taken as one figure there and is not compared with Ded01 to
           ' Ded13.
           .Ded14 = 0
           ' Withheld tax takes no part in the positive-total test, which looks at income only.
           ' Example: a vtDirfGlo(14, 40) of 30.00, with vtDirfGlo(14, 39) and the stored Rend14
           ' both 0, saves nothing. A stored 5952 record deleted above then stays deleted, and
           ' this call does not write the 30.00 anywhere. When income is positive, each tax period
           ' is the new value plus the copied stored value, with row 14 summed as its own figure.
           .IR01 = vtDirfGlo(1, 40) + vtDirfAux(1, 40)
           .IR02 = vtDirfGlo(2, 40) + vtDirfAux(2, 40)
           .IR03 = vtDirfGlo(3, 40) + vtDirfAux(3, 40)
           .IR04 = vtDirfGlo(4, 40) + vtDirfAux(4, 40)
           .IR05 = vtDirfGlo(5, 40) + vtDirfAux(5, 40)
           .IR06 = vtDirfGlo(6, 40) + vtDirfAux(6, 40)
           .IR07 = vtDirfGlo(7, 40) + vtDirfAux(7, 40)
           .IR08 = vtDirfGlo(8, 40) + vtDirfAux(8, 40)
           .IR09 = vtDirfGlo(9, 40) + vtDirfAux(9, 40)
           .IR10 = vtDirfGlo(10, 40) + vtDirfAux(10, 40)
           .IR11 = vtDirfGlo(11, 40) + vtDirfAux(11, 40)
           .IR12 = vtDirfGlo(12, 40) + vtDirfAux(12, 40)
           .IR13 = vtDirfGlo(13, 40) + vtDirfAux(13, 40)
           .IR14 = vtDirfGlo(14, 40) + vtDirfAux(14, 40)
           ' Every remaining field is assigned explicitly, so the saved record does not depend on
           ' what oDrf still holds from the 3562 write or from the lookup.
           .DedDp01 = 0
           ' The codRetAnt and 3562 steps use a choice rule for DedDp: they take the new period
           ' when it is non-zero and the stored one otherwise. That rule has no counterpart here.
           ' Dependent deduction is saved as 0 in every period and in DedDp14, whatever vtDirfGlo
           ' column 34 or the stored 5952 record holds.
           .DedDp02 = 0
           .DedDp03 = 0
           .DedDp04 = 0
           .DedDp05 = 0
           .DedDp06 = 0
           .DedDp07 = 0
           .DedDp08 = 0
           .DedDp09 = 0
           .DedDp10 = 0
           .DedDp11 = 0
           .DedDp12 = 0
           .DedDp13 = 0
           .DedDp14 = 0
           ' On the codRetAnt record, these deductions are vtDirfGlo column 5 plus stored, and on
           ' the 3562 record they are column 35 plus stored. For 5952 they are 0 in every period.
           ' The same holds for DedPrevPriv below, which the other two steps take from columns 7
           ' and 37.
           .DedPrevOfic01 = 0
           .DedPrevOfic02 = 0
           .DedPrevOfic03 = 0
           .DedPrevOfic04 = 0
           .DedPrevOfic05 = 0
           .DedPrevOfic06 = 0
           .DedPrevOfic07 = 0
           .DedPrevOfic08 = 0
           .DedPrevOfic09 = 0
           .DedPrevOfic10 = 0
           .DedPrevOfic11 = 0
           .DedPrevOfic12 = 0
           .DedPrevOfic13 = 0
           .DedPrevOfic14 = 0
           ' No alimony reaches the 5952 record. The codRetAnt step takes alimony from column 6,
           ' or from column 16 when chkExigSusp is checked, and the 3562 step takes it from column
           ' 36. Both steps then split a non-zero DedPensaoAl14 over the DEPENDENTE rows. This
           ' step reads none of columns 6, 16 and 36.
           .DedPensaoAl01 = 0
           .DedPensaoAl02 = 0
           .DedPensaoAl03 = 0
           .DedPensaoAl04 = 0
           .DedPensaoAl05 = 0
           .DedPensaoAl06 = 0
           .DedPensaoAl07 = 0
           .DedPensaoAl08 = 0
           .DedPensaoAl09 = 0
           .DedPensaoAl10 = 0
           .DedPensaoAl11 = 0
           .DedPensaoAl12 = 0
           .DedPensaoAl13 = 0
           .DedPensaoAl14 = 0
           .DedPrevPriv01 = 0
           .DedPrevPriv02 = 0
           .DedPrevPriv03 = 0
           .DedPrevPriv04 = 0
           .DedPrevPriv05 = 0
           .DedPrevPriv06 = 0
           .DedPrevPriv07 = 0
           .DedPrevPriv08 = 0
           .DedPrevPriv09 = 0
           .DedPrevPriv10 = 0
           .DedPrevPriv11 = 0
           .DedPrevPriv12 = 0
           .DedPrevPriv13 = 0
           .DedPrevPriv14 = 0
           ' Columns 21 to 30 of vtDirfGlo feed these fields only on the codRetAnt record, as new
           ' plus stored for each period. The 3562 and 5952 records set the same fields to 0.
           ' Within this method, amounts in those columns are therefore written under codRetAnt
           ' alone.
           .DiariasAjudaCusto01 = 0
           .DiariasAjudaCusto02 = 0
           .DiariasAjudaCusto03 = 0
           .DiariasAjudaCusto04 = 0
           .DiariasAjudaCusto05 = 0
           .DiariasAjudaCusto06 = 0
           .DiariasAjudaCusto07 = 0
           .DiariasAjudaCusto08 = 0
           .DiariasAjudaCusto09 = 0
           .DiariasAjudaCusto10 = 0
           .DiariasAjudaCusto11 = 0
           .DiariasAjudaCusto12 = 0
           .DiariasAjudaCusto13 = 0
           .DiariasAjudaCusto14 = 0
           .IndenRescContrTrab01 = 0
           .IndenRescContrTrab02 = 0
           .IndenRescContrTrab03 = 0
           .IndenRescContrTrab04 = 0
           .IndenRescContrTrab05 = 0
           .IndenRescContrTrab06 = 0
           .IndenRescContrTrab07 = 0
           .IndenRescContrTrab08 = 0
           .IndenRescContrTrab09 = 0
           .IndenRescContrTrab10 = 0
           .IndenRescContrTrab11 = 0
           .IndenRescContrTrab12 = 0
           .IndenRescContrTrab13 = 0
           .IndenRescContrTrab14 = 0
           .AbonoPecuniario01 = 0
           .AbonoPecuniario02 = 0
           .AbonoPecuniario03 = 0
           .AbonoPecuniario04 = 0
           .AbonoPecuniario05 = 0
           .AbonoPecuniario06 = 0
           .AbonoPecuniario07 = 0
           .AbonoPecuniario08 = 0
           .AbonoPecuniario09 = 0
           .AbonoPecuniario10 = 0
           .AbonoPecuniario11 = 0
           .AbonoPecuniario12 = 0
           .AbonoPecuniario13 = 0
           .AbonoPecuniario14 = 0
           .PensaoAposRefor01 = 0
           .PensaoAposRefor02 = 0
           .PensaoAposRefor03 = 0
           .PensaoAposRefor04 = 0
           .PensaoAposRefor05 = 0
           .PensaoAposRefor06 = 0
           .PensaoAposRefor07 = 0
           .PensaoAposRefor08 = 0
           .PensaoAposRefor09 = 0
           .PensaoAposRefor10 = 0
           .PensaoAposRefor11 = 0
           .PensaoAposRefor12 = 0
           .PensaoAposRefor13 = 0
           .PensaoAposRefor14 = 0
           .ParcIsentaAposent01 = 0
           .ParcIsentaAposent02 = 0
           .ParcIsentaAposent03 = 0
           .ParcIsentaAposent04 = 0
           .ParcIsentaAposent05 = 0
           .ParcIsentaAposent06 = 0
           .ParcIsentaAposent07 = 0
           .ParcIsentaAposent08 = 0
           .ParcIsentaAposent09 = 0
           .ParcIsentaAposent10 = 0
           .ParcIsentaAposent11 = 0
           .ParcIsentaAposent12 = 0
           .ParcIsentaAposent13 = 0
           .ParcIsentaAposent14 = 0
           ' In the codRetAnt step these two fields exist only as a total, read from row 14 of
           ' columns 26 and 27, with no periods. Here both are 0, like every other field outside
           ' income and withheld tax.
           .LucrosDividPagos1996 = 0
           .VlrPagTitualSocioEPP = 0
           ' The denomination is emptied here, whereas the codRetAnt record takes sDenomOutrRend.
           .OutrRendIsentosDenom = ""
           .OutrRendIsentos01 = 0
           .OutrRendIsentos02 = 0
           .OutrRendIsentos03 = 0
           .OutrRendIsentos04 = 0
           .OutrRendIsentos05 = 0
           .OutrRendIsentos06 = 0
           .OutrRendIsentos07 = 0
           .OutrRendIsentos08 = 0
           .OutrRendIsentos09 = 0
           .OutrRendIsentos10 = 0
           .OutrRendIsentos11 = 0
           .OutrRendIsentos12 = 0
           .OutrRendIsentos13 = 0
           .OutrRendIsentos14 = 0
           .MedicoResidente01 = 0
           .MedicoResidente02 = 0
           .MedicoResidente03 = 0
           .MedicoResidente04 = 0
           .MedicoResidente05 = 0
           .MedicoResidente06 = 0
           .MedicoResidente07 = 0
           .MedicoResidente08 = 0
           .MedicoResidente09 = 0
           .MedicoResidente10 = 0
           .MedicoResidente11 = 0
           .MedicoResidente12 = 0
           .MedicoResidente13 = 0
           .MedicoResidente14 = 0
           .VoluntarioFifa01 = 0
           .VoluntarioFifa02 = 0
           .VoluntarioFifa03 = 0
           .VoluntarioFifa04 = 0
           .VoluntarioFifa05 = 0
           .VoluntarioFifa06 = 0
           .VoluntarioFifa07 = 0
           .VoluntarioFifa08 = 0
           .VoluntarioFifa09 = 0
           .VoluntarioFifa10 = 0
           .VoluntarioFifa11 = 0
           .VoluntarioFifa12 = 0
           .VoluntarioFifa13 = 0
           ' A failure anywhere in this step, including in BuscaChave or Salva, jumps to the label
           ' 15500. There NROLINHAERRO receives Erl(), and CR_TrataErros gets the error number,
           ' the description and a message with the filial and matricula taken from oDrf. Exit
           ' Function then leaves fGravaRegDirf at its default of False, because the assignment of
           ' True after the End With is never reached on that path.
           .VoluntarioFifa14 = 0

           ' BuscaChave comes right before Salva on every write in this method, and the two are
           ' kept together here as well.
           i = .BuscaChave()

           ' No alimony detail follows for 5952, since DedPensaoAl14 was just set to 0.
           .Salva(1)

         End If

15485:
       End With
15490: fGravaRegDirf = True

15495: Exit Function
15500: NROLINHAERRO = Erl()
15505: Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & CStr(oDrf.NroFilial) & " Matr.: " & CStr(oDrf.NroMatrExterno) & " Linha: " & CStr(Erl()))
15515: Exit Function
  End Function
End Class
