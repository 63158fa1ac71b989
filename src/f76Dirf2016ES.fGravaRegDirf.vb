Partial Friend Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Rebuilds the stored declaration records of one beneficiary. These are the main record under
	''' codRetAnt, one detail record per alimony dependent with TpDet 1, and a second record under
	''' retention code "3562" with its own dependent details under TpDet 2.
	''' </summary>
	Public Function fGravaRegDirf(pTpPess As Short) As Boolean
		
10000:	Dim iSeq As Short
10005:	Dim dVlr As Double
10010:	Dim iCol As Short
10015:	Dim iMes As Short
10020:	Dim iMesPos As Short
10025:	Dim iNroRegs As Short, iRet As Short
10030:	Dim dVlrDep As Double
10035:	Dim rAux5 As ADODB.Recordset
10040:	Dim oDrf51 As oDirf2011
		
10045:	On Error GoTo L0
		
10050:	oDrf51 = oDrf
		
10055:	oDrf51.CodEmpresa = sCodEmp
10060:	oDrf51.NroFilial = filialAnt
10065:	oDrf51.CodRetencao = codRetAnt
		
10070:	If pTpPess = 1 Then
10075:		oDrf51.Identificacao = identifAnt
10080:	Else 
10085:		oDrf51.Identificacao = identifAnt
10090:	End If
		
10095:	oDrf51.TotalSet = False
10100:	oDrf51.MontaSet()
		
10105:	If oDrf51.Retorno = 0 Then
			
10110:		vtDirfAux(1, 1) = oDrf51.Rend01
10115:		vtDirfAux(2, 1) = oDrf51.Rend02
10120:		vtDirfAux(3, 1) = oDrf51.Rend03
10125:		vtDirfAux(4, 1) = oDrf51.Rend04
10130:		vtDirfAux(5, 1) = oDrf51.Rend05
10135:		vtDirfAux(6, 1) = oDrf51.Rend06
10140:		vtDirfAux(7, 1) = oDrf51.Rend07
10145:		vtDirfAux(8, 1) = oDrf51.Rend08
10150:		vtDirfAux(9, 1) = oDrf51.Rend09
10155:		vtDirfAux(10, 1) = oDrf51.Rend10
10160:		vtDirfAux(11, 1) = oDrf51.Rend11
10165:		vtDirfAux(12, 1) = oDrf51.Rend12
10170:		vtDirfAux(13, 1) = oDrf51.Rend13
10175:		vtDirfAux(14, 1) = oDrf51.Rend14
			
10180:		vtDirfAux(1, 2) = oDrf51.Ded01
10185:		vtDirfAux(2, 2) = oDrf51.Ded02
10190:		vtDirfAux(3, 2) = oDrf51.Ded03
10195:		vtDirfAux(4, 2) = oDrf51.Ded04
10200:		vtDirfAux(5, 2) = oDrf51.Ded05
10205:		vtDirfAux(6, 2) = oDrf51.Ded06
10210:		vtDirfAux(7, 2) = oDrf51.Ded07
10215:		vtDirfAux(8, 2) = oDrf51.Ded08
10220:		vtDirfAux(9, 2) = oDrf51.Ded09
10225:		vtDirfAux(10, 2) = oDrf51.Ded10
10230:		vtDirfAux(11, 2) = oDrf51.Ded11
10235:		vtDirfAux(12, 2) = oDrf51.Ded12
10240:		vtDirfAux(13, 2) = oDrf51.Ded13
10245:		vtDirfAux(14, 2) = oDrf51.Ded14
			
10250:		vtDirfAux(1, 3) = oDrf51.IR01
10255:		vtDirfAux(2, 3) = oDrf51.IR02
10260:		vtDirfAux(3, 3) = oDrf51.IR03
10265:		vtDirfAux(4, 3) = oDrf51.IR04
10270:		vtDirfAux(5, 3) = oDrf51.IR05
10275:		vtDirfAux(6, 3) = oDrf51.IR06
10280:		vtDirfAux(7, 3) = oDrf51.IR07
10285:		vtDirfAux(8, 3) = oDrf51.IR08
10290:		vtDirfAux(9, 3) = oDrf51.IR09
10295:		vtDirfAux(10, 3) = oDrf51.IR10
10300:		vtDirfAux(11, 3) = oDrf51.IR11
10305:		vtDirfAux(12, 3) = oDrf51.IR12
10310:		vtDirfAux(13, 3) = oDrf51.IR13
10315:		vtDirfAux(14, 3) = oDrf51.IR14
			
10320:		vtDirfAux(1, 4) = oDrf51.DedDp01
10325:		vtDirfAux(2, 4) = oDrf51.DedDp02
10330:		vtDirfAux(3, 4) = oDrf51.DedDp03
10335:		vtDirfAux(4, 4) = oDrf51.DedDp04
10340:		vtDirfAux(5, 4) = oDrf51.DedDp05
10345:		vtDirfAux(6, 4) = oDrf51.DedDp06
10350:		vtDirfAux(7, 4) = oDrf51.DedDp07
10355:		vtDirfAux(8, 4) = oDrf51.DedDp08
10360:		vtDirfAux(9, 4) = oDrf51.DedDp09
10365:		vtDirfAux(10, 4) = oDrf51.DedDp10
10370:		vtDirfAux(11, 4) = oDrf51.DedDp11
10375:		vtDirfAux(12, 4) = oDrf51.DedDp12
10380:		vtDirfAux(13, 4) = oDrf51.DedDp13
10385:		vtDirfAux(14, 4) = oDrf51.DedDp14
			
10390:		vtDirfAux(1, 5) = oDrf51.DedPrevOfic01
10395:		vtDirfAux(2, 5) = oDrf51.DedPrevOfic02
10400:		vtDirfAux(3, 5) = oDrf51.DedPrevOfic03
10405:		vtDirfAux(4, 5) = oDrf51.DedPrevOfic04
10410:		vtDirfAux(5, 5) = oDrf51.DedPrevOfic05
10415:		vtDirfAux(6, 5) = oDrf51.DedPrevOfic06
10420:		vtDirfAux(7, 5) = oDrf51.DedPrevOfic07
10425:		vtDirfAux(8, 5) = oDrf51.DedPrevOfic08
10430:		vtDirfAux(9, 5) = oDrf51.DedPrevOfic09
10435:		vtDirfAux(10, 5) = oDrf51.DedPrevOfic10
10440:		vtDirfAux(11, 5) = oDrf51.DedPrevOfic11
10445:		vtDirfAux(12, 5) = oDrf51.DedPrevOfic12
10450:		vtDirfAux(13, 5) = oDrf51.DedPrevOfic13
10455:		vtDirfAux(14, 5) = oDrf51.DedPrevOfic14
			
10460:		vtDirfAux(1, 6) = oDrf51.DedPensaoAl01
10465:		vtDirfAux(2, 6) = oDrf51.DedPensaoAl02
10470:		vtDirfAux(3, 6) = oDrf51.DedPensaoAl03
10475:		vtDirfAux(4, 6) = oDrf51.DedPensaoAl04
10480:		vtDirfAux(5, 6) = oDrf51.DedPensaoAl05
10485:		vtDirfAux(6, 6) = oDrf51.DedPensaoAl06
10490:		vtDirfAux(7, 6) = oDrf51.DedPensaoAl07
10495:		vtDirfAux(8, 6) = oDrf51.DedPensaoAl08
10500:		vtDirfAux(9, 6) = oDrf51.DedPensaoAl09
10505:		vtDirfAux(10, 6) = oDrf51.DedPensaoAl10
10510:		vtDirfAux(11, 6) = oDrf51.DedPensaoAl11
10515:		vtDirfAux(12, 6) = oDrf51.DedPensaoAl12
10520:		vtDirfAux(13, 6) = oDrf51.DedPensaoAl13
10525:		vtDirfAux(14, 6) = oDrf51.DedPensaoAl14
			
10530:		vtDirfAux(1, 7) = oDrf51.DedPrevPriv01
10535:		vtDirfAux(2, 7) = oDrf51.DedPrevPriv02
10540:		vtDirfAux(3, 7) = oDrf51.DedPrevPriv03
10545:		vtDirfAux(4, 7) = oDrf51.DedPrevPriv04
10550:		vtDirfAux(5, 7) = oDrf51.DedPrevPriv05
10555:		vtDirfAux(6, 7) = oDrf51.DedPrevPriv06
10560:		vtDirfAux(7, 7) = oDrf51.DedPrevPriv07
10565:		vtDirfAux(8, 7) = oDrf51.DedPrevPriv08
10570:		vtDirfAux(9, 7) = oDrf51.DedPrevPriv09
10575:		vtDirfAux(10, 7) = oDrf51.DedPrevPriv10
10580:		vtDirfAux(11, 7) = oDrf51.DedPrevPriv11
10585:		vtDirfAux(12, 7) = oDrf51.DedPrevPriv12
10590:		vtDirfAux(13, 7) = oDrf51.DedPrevPriv13
10595:		vtDirfAux(14, 7) = oDrf51.DedPrevPriv14
			
10600:		vtDirfAux(1, 21) = oDrf51.DiariasAjudaCusto01
10605:		vtDirfAux(2, 21) = oDrf51.DiariasAjudaCusto02
10610:		vtDirfAux(3, 21) = oDrf51.DiariasAjudaCusto03
10615:		vtDirfAux(4, 21) = oDrf51.DiariasAjudaCusto04
10620:		vtDirfAux(5, 21) = oDrf51.DiariasAjudaCusto05
10625:		vtDirfAux(6, 21) = oDrf51.DiariasAjudaCusto06
10630:		vtDirfAux(7, 21) = oDrf51.DiariasAjudaCusto07
10635:		vtDirfAux(8, 21) = oDrf51.DiariasAjudaCusto08
10640:		vtDirfAux(9, 21) = oDrf51.DiariasAjudaCusto09
10645:		vtDirfAux(10, 21) = oDrf51.DiariasAjudaCusto10
10650:		vtDirfAux(11, 21) = oDrf51.DiariasAjudaCusto11
10655:		vtDirfAux(12, 21) = oDrf51.DiariasAjudaCusto12
10660:		vtDirfAux(13, 21) = oDrf51.DiariasAjudaCusto13
10665:		vtDirfAux(14, 21) = oDrf51.DiariasAjudaCusto14
			
10670:		vtDirfAux(1, 22) = oDrf51.IndenRescContrTrab01
10675:		vtDirfAux(2, 22) = oDrf51.IndenRescContrTrab02
10680:		vtDirfAux(3, 22) = oDrf51.IndenRescContrTrab03
10685:		vtDirfAux(4, 22) = oDrf51.IndenRescContrTrab04
10690:		vtDirfAux(5, 22) = oDrf51.IndenRescContrTrab05
10695:		vtDirfAux(6, 22) = oDrf51.IndenRescContrTrab06
10700:		vtDirfAux(7, 22) = oDrf51.IndenRescContrTrab07
10705:		vtDirfAux(8, 22) = oDrf51.IndenRescContrTrab08
10710:		vtDirfAux(9, 22) = oDrf51.IndenRescContrTrab09
10715:		vtDirfAux(10, 22) = oDrf51.IndenRescContrTrab10
10720:		vtDirfAux(11, 22) = oDrf51.IndenRescContrTrab11
10725:		vtDirfAux(12, 22) = oDrf51.IndenRescContrTrab12
10730:		vtDirfAux(13, 22) = oDrf51.IndenRescContrTrab13
10735:		vtDirfAux(14, 22) = oDrf51.IndenRescContrTrab14
			
10740:		vtDirfAux(1, 23) = oDrf51.AbonoPecuniario01
10745:		vtDirfAux(2, 23) = oDrf51.AbonoPecuniario02
10750:		vtDirfAux(3, 23) = oDrf51.AbonoPecuniario03
10755:		vtDirfAux(4, 23) = oDrf51.AbonoPecuniario04
10760:		vtDirfAux(5, 23) = oDrf51.AbonoPecuniario05
10765:		vtDirfAux(6, 23) = oDrf51.AbonoPecuniario06
10770:		vtDirfAux(7, 23) = oDrf51.AbonoPecuniario07
10775:		vtDirfAux(8, 23) = oDrf51.AbonoPecuniario08
10780:		vtDirfAux(9, 23) = oDrf51.AbonoPecuniario09
10785:		vtDirfAux(10, 23) = oDrf51.AbonoPecuniario10
10790:		vtDirfAux(11, 23) = oDrf51.AbonoPecuniario11
10795:		vtDirfAux(12, 23) = oDrf51.AbonoPecuniario12
10800:		vtDirfAux(13, 23) = oDrf51.AbonoPecuniario13
10805:		vtDirfAux(14, 23) = oDrf51.AbonoPecuniario14
			
10810:		vtDirfAux(1, 24) = oDrf51.PensaoAposRefor01
10815:		vtDirfAux(2, 24) = oDrf51.PensaoAposRefor02
10820:		vtDirfAux(3, 24) = oDrf51.PensaoAposRefor03
10825:		vtDirfAux(4, 24) = oDrf51.PensaoAposRefor04
10830:		vtDirfAux(5, 24) = oDrf51.PensaoAposRefor05
10835:		vtDirfAux(6, 24) = oDrf51.PensaoAposRefor06
10840:		vtDirfAux(7, 24) = oDrf51.PensaoAposRefor07
10845:		vtDirfAux(8, 24) = oDrf51.PensaoAposRefor08
10850:		vtDirfAux(9, 24) = oDrf51.PensaoAposRefor09
10855:		vtDirfAux(10, 24) = oDrf51.PensaoAposRefor10
10860:		vtDirfAux(11, 24) = oDrf51.PensaoAposRefor11
10865:		vtDirfAux(12, 24) = oDrf51.PensaoAposRefor12
10870:		vtDirfAux(13, 24) = oDrf51.PensaoAposRefor13
10875:		vtDirfAux(14, 24) = oDrf51.PensaoAposRefor14
			
10880:		vtDirfAux(1, 25) = oDrf51.ParcIsentaAposent01
10885:		vtDirfAux(2, 25) = oDrf51.ParcIsentaAposent02
10890:		vtDirfAux(3, 25) = oDrf51.ParcIsentaAposent03
10895:		vtDirfAux(4, 25) = oDrf51.ParcIsentaAposent04
10900:		vtDirfAux(5, 25) = oDrf51.ParcIsentaAposent05
10905:		vtDirfAux(6, 25) = oDrf51.ParcIsentaAposent06
10910:		vtDirfAux(7, 25) = oDrf51.ParcIsentaAposent07
10915:		vtDirfAux(8, 25) = oDrf51.ParcIsentaAposent08
10920:		vtDirfAux(9, 25) = oDrf51.ParcIsentaAposent09
10925:		vtDirfAux(10, 25) = oDrf51.ParcIsentaAposent10
10930:		vtDirfAux(11, 25) = oDrf51.ParcIsentaAposent11
10935:		vtDirfAux(12, 25) = oDrf51.ParcIsentaAposent12
10940:		vtDirfAux(13, 25) = oDrf51.ParcIsentaAposent13
10945:		vtDirfAux(14, 25) = oDrf51.ParcIsentaAposent14
			
10950:		vtDirfAux(14, 26) = oDrf51.LucrosDividPagos1996
10955:		vtDirfAux(14, 27) = oDrf51.VlrPagTitualSocioEPP
			
10960:		vtDirfAux(1, 28) = oDrf51.OutrRendIsentos01
10965:		vtDirfAux(2, 28) = oDrf51.OutrRendIsentos02
10970:		vtDirfAux(3, 28) = oDrf51.OutrRendIsentos03
10975:		vtDirfAux(4, 28) = oDrf51.OutrRendIsentos04
10980:		vtDirfAux(5, 28) = oDrf51.OutrRendIsentos05
10985:		vtDirfAux(6, 28) = oDrf51.OutrRendIsentos06
10990:		vtDirfAux(7, 28) = oDrf51.OutrRendIsentos07
10995:		vtDirfAux(8, 28) = oDrf51.OutrRendIsentos08
11000:		vtDirfAux(9, 28) = oDrf51.OutrRendIsentos09
11005:		vtDirfAux(10, 28) = oDrf51.OutrRendIsentos10
11010:		vtDirfAux(11, 28) = oDrf51.OutrRendIsentos11
11015:		vtDirfAux(12, 28) = oDrf51.OutrRendIsentos12
11020:		vtDirfAux(13, 28) = oDrf51.OutrRendIsentos13
11025:		vtDirfAux(14, 28) = oDrf51.OutrRendIsentos14
			
11030:		vtDirfAux(1, 29) = oDrf51.MedicoResidente01
11035:		vtDirfAux(2, 29) = oDrf51.MedicoResidente02
11040:		vtDirfAux(3, 29) = oDrf51.MedicoResidente03
11045:		vtDirfAux(4, 29) = oDrf51.MedicoResidente04
11050:		vtDirfAux(5, 29) = oDrf51.MedicoResidente05
11055:		vtDirfAux(6, 29) = oDrf51.MedicoResidente06
11060:		vtDirfAux(7, 29) = oDrf51.MedicoResidente07
11065:		vtDirfAux(8, 29) = oDrf51.MedicoResidente08
11070:		vtDirfAux(9, 29) = oDrf51.MedicoResidente09
11075:		vtDirfAux(10, 29) = oDrf51.MedicoResidente10
11080:		vtDirfAux(11, 29) = oDrf51.MedicoResidente11
11085:		vtDirfAux(12, 29) = oDrf51.MedicoResidente12
11090:		vtDirfAux(13, 29) = oDrf51.MedicoResidente13
11095:		vtDirfAux(14, 29) = oDrf51.MedicoResidente14
			
11100:		vtDirfAux(1, 30) = oDrf51.VoluntarioFifa01
11105:		vtDirfAux(2, 30) = oDrf51.VoluntarioFifa02
11110:		vtDirfAux(3, 30) = oDrf51.VoluntarioFifa03
11115:		vtDirfAux(4, 30) = oDrf51.VoluntarioFifa04
11120:		vtDirfAux(5, 30) = oDrf51.VoluntarioFifa05
11125:		vtDirfAux(6, 30) = oDrf51.VoluntarioFifa06
11130:		vtDirfAux(7, 30) = oDrf51.VoluntarioFifa07
11135:		vtDirfAux(8, 30) = oDrf51.VoluntarioFifa08
11140:		vtDirfAux(9, 30) = oDrf51.VoluntarioFifa09
11145:		vtDirfAux(10, 30) = oDrf51.VoluntarioFifa10
11150:		vtDirfAux(11, 30) = oDrf51.VoluntarioFifa11
11155:		vtDirfAux(12, 30) = oDrf51.VoluntarioFifa12
11160:		vtDirfAux(13, 30) = oDrf51.VoluntarioFifa13
11165:		vtDirfAux(14, 30) = oDrf51.VoluntarioFifa14
			
11170:		oDrf51.FechaSetDirf()
			
11175:		oDrf51.Exclui(1)
11180:	End If
		
11185:	oDrf51.CodEmpresa = sCodEmp
11190:	oDrf51.NroFilial = filialAnt
11195:	oDrf51.CodRetencao = codRetAnt
11200:	oDrf51.TipoPessoa = pTpPess
		
11205:	If pTpPess = 1 Then
11210:		oDrf51.Identificacao = identifAnt
11215:	Else 
11220:		oDrf51.Identificacao = identifAnt
11225:	End If
		
11230:	oDrf51.CodPessoa = codPesAnt
		
11235:	oDrf51.NomeBenef = nomeAnt
11240:	oDrf51.NroMatrExterno = matrExtAnt
		
11245:	If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
11250:		oDrf51.Rend01 = vtDirfGlo(1, 1) + vtDirfAux(1, 1)
11255:		oDrf51.Rend02 = vtDirfGlo(2, 1) + vtDirfAux(2, 1)
11260:		oDrf51.Rend03 = vtDirfGlo(3, 1) + vtDirfAux(3, 1)
11265:		oDrf51.Rend04 = vtDirfGlo(4, 1) + vtDirfAux(4, 1)
11270:		oDrf51.Rend05 = vtDirfGlo(5, 1) + vtDirfAux(5, 1)
11275:		oDrf51.Rend06 = vtDirfGlo(6, 1) + vtDirfAux(6, 1)
11280:		oDrf51.Rend07 = vtDirfGlo(7, 1) + vtDirfAux(7, 1)
11285:		oDrf51.Rend08 = vtDirfGlo(8, 1) + vtDirfAux(8, 1)
11290:		oDrf51.Rend09 = vtDirfGlo(9, 1) + vtDirfAux(9, 1)
11295:		oDrf51.Rend10 = vtDirfGlo(10, 1) + vtDirfAux(10, 1)
11300:		oDrf51.Rend11 = vtDirfGlo(11, 1) + vtDirfAux(11, 1)
11305:		oDrf51.Rend12 = vtDirfGlo(12, 1) + vtDirfAux(12, 1)
11310:		oDrf51.Rend13 = vtDirfGlo(13, 1) + vtDirfAux(13, 1)
11315:		oDrf51.Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
11320:	Else 
11325:		oDrf51.Rend01 = vtDirfGlo(1, 11) + vtDirfAux(1, 1)
11330:		oDrf51.Rend02 = vtDirfGlo(2, 11) + vtDirfAux(2, 1)
11335:		oDrf51.Rend03 = vtDirfGlo(3, 11) + vtDirfAux(3, 1)
11340:		oDrf51.Rend04 = vtDirfGlo(4, 11) + vtDirfAux(4, 1)
11345:		oDrf51.Rend05 = vtDirfGlo(5, 11) + vtDirfAux(5, 1)
11350:		oDrf51.Rend06 = vtDirfGlo(6, 11) + vtDirfAux(6, 1)
11355:		oDrf51.Rend07 = vtDirfGlo(7, 11) + vtDirfAux(7, 1)
11360:		oDrf51.Rend08 = vtDirfGlo(8, 11) + vtDirfAux(8, 1)
11365:		oDrf51.Rend09 = vtDirfGlo(9, 11) + vtDirfAux(9, 1)
11370:		oDrf51.Rend10 = vtDirfGlo(10, 11) + vtDirfAux(10, 1)
11375:		oDrf51.Rend11 = vtDirfGlo(11, 11) + vtDirfAux(11, 1)
11380:		oDrf51.Rend12 = vtDirfGlo(12, 11) + vtDirfAux(12, 1)
11385:		oDrf51.Rend13 = vtDirfGlo(13, 11) + vtDirfAux(13, 1)
11390:		oDrf51.Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
11395:	End If
		
11400:	oDrf51.Ded01 = vtDirfGlo(1, 2) + vtDirfAux(1, 2)
11405:	oDrf51.Ded02 = vtDirfGlo(2, 2) + vtDirfAux(2, 2)
11410:	oDrf51.Ded03 = vtDirfGlo(3, 2) + vtDirfAux(3, 2)
11415:	oDrf51.Ded04 = vtDirfGlo(4, 2) + vtDirfAux(4, 2)
11420:	oDrf51.Ded05 = vtDirfGlo(5, 2) + vtDirfAux(5, 2)
11425:	oDrf51.Ded06 = vtDirfGlo(6, 2) + vtDirfAux(6, 2)
11430:	oDrf51.Ded07 = vtDirfGlo(7, 2) + vtDirfAux(7, 2)
11435:	oDrf51.Ded08 = vtDirfGlo(8, 2) + vtDirfAux(8, 2)
11440:	oDrf51.Ded09 = vtDirfGlo(9, 2) + vtDirfAux(9, 2)
11445:	oDrf51.Ded10 = vtDirfGlo(10, 2) + vtDirfAux(10, 2)
11450:	oDrf51.Ded11 = vtDirfGlo(11, 2) + vtDirfAux(11, 2)
11455:	oDrf51.Ded12 = vtDirfGlo(12, 2) + vtDirfAux(12, 2)
11460:	oDrf51.Ded13 = vtDirfGlo(13, 2) + vtDirfAux(13, 2)
11465:	oDrf51.Ded14 = vtDirfGlo(14, 2) + vtDirfAux(14, 2)
		
11470:	oDrf51.IR01 = vtDirfGlo(1, 3) + vtDirfAux(1, 3)
11475:	oDrf51.IR02 = vtDirfGlo(2, 3) + vtDirfAux(2, 3)
11480:	oDrf51.IR03 = vtDirfGlo(3, 3) + vtDirfAux(3, 3)
11485:	oDrf51.IR04 = vtDirfGlo(4, 3) + vtDirfAux(4, 3)
11490:	oDrf51.IR05 = vtDirfGlo(5, 3) + vtDirfAux(5, 3)
11495:	oDrf51.IR06 = vtDirfGlo(6, 3) + vtDirfAux(6, 3)
11500:	oDrf51.IR07 = vtDirfGlo(7, 3) + vtDirfAux(7, 3)
11505:	oDrf51.IR08 = vtDirfGlo(8, 3) + vtDirfAux(8, 3)
11510:	oDrf51.IR09 = vtDirfGlo(9, 3) + vtDirfAux(9, 3)
11515:	oDrf51.IR10 = vtDirfGlo(10, 3) + vtDirfAux(10, 3)
11520:	oDrf51.IR11 = vtDirfGlo(11, 3) + vtDirfAux(11, 3)
11525:	oDrf51.IR12 = vtDirfGlo(12, 3) + vtDirfAux(12, 3)
11530:	oDrf51.IR13 = vtDirfGlo(13, 3) + vtDirfAux(13, 3)
11535:	oDrf51.IR14 = vtDirfGlo(14, 3) + vtDirfAux(14, 3)
		
		' Visto onde tinha dependente alim separado, agora coloco onde não tem
		' pois em 18/10/2013 o cliente implantou na mensal desta forma
11540:	If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
11545:		oDrf51.DedDp01 = If(vtDirfGlo(1, 4) <> 0, vtDirfGlo(1, 4), vtDirfAux(1, 4))
11550:		oDrf51.DedDp02 = If(vtDirfGlo(2, 4) <> 0, vtDirfGlo(2, 4), vtDirfAux(2, 4))
11555:		oDrf51.DedDp03 = If(vtDirfGlo(3, 4) <> 0, vtDirfGlo(3, 4), vtDirfAux(3, 4))
11560:		oDrf51.DedDp04 = If(vtDirfGlo(4, 4) <> 0, vtDirfGlo(4, 4), vtDirfAux(4, 4))
11565:		oDrf51.DedDp05 = If(vtDirfGlo(5, 4) <> 0, vtDirfGlo(5, 4), vtDirfAux(5, 4))
11570:		oDrf51.DedDp06 = If(vtDirfGlo(6, 4) <> 0, vtDirfGlo(6, 4), vtDirfAux(6, 4))
11575:		oDrf51.DedDp07 = If(vtDirfGlo(7, 4) <> 0, vtDirfGlo(7, 4), vtDirfAux(7, 4))
11580:		oDrf51.DedDp08 = If(vtDirfGlo(8, 4) <> 0, vtDirfGlo(8, 4), vtDirfAux(8, 4))
11585:		oDrf51.DedDp09 = If(vtDirfGlo(9, 4) <> 0, vtDirfGlo(9, 4), vtDirfAux(9, 4))
11590:		oDrf51.DedDp10 = If(vtDirfGlo(10, 4) <> 0, vtDirfGlo(10, 4), vtDirfAux(10, 4))
11595:		oDrf51.DedDp11 = If(vtDirfGlo(11, 4) <> 0, vtDirfGlo(11, 4), vtDirfAux(11, 4))
11600:		oDrf51.DedDp12 = If(vtDirfGlo(12, 4) <> 0, vtDirfGlo(12, 4), vtDirfAux(12, 4))
11605:		oDrf51.DedDp13 = If(vtDirfGlo(13, 4) <> 0, vtDirfGlo(13, 4), vtDirfAux(13, 4))
11610:		dVlr = 0
11615:		For iSeq = 1 To 13
11620:			dVlr = dVlr + If(vtDirfGlo(iSeq, 4) <> 0, vtDirfGlo(iSeq, 4), vtDirfAux(iSeq, 4))
11625:		Next 
11630:		oDrf51.DedDp14 = dVlr
11635:	Else 
11640:		oDrf51.DedDp01 = If(vtDirfGlo(1, 14) <> 0, vtDirfGlo(1, 14), vtDirfAux(1, 4))
11645:		oDrf51.DedDp02 = If(vtDirfGlo(2, 14) <> 0, vtDirfGlo(2, 14), vtDirfAux(2, 4))
11650:		oDrf51.DedDp03 = If(vtDirfGlo(3, 14) <> 0, vtDirfGlo(3, 14), vtDirfAux(3, 4))
11655:		oDrf51.DedDp04 = If(vtDirfGlo(4, 14) <> 0, vtDirfGlo(4, 14), vtDirfAux(4, 4))
11660:		oDrf51.DedDp05 = If(vtDirfGlo(5, 14) <> 0, vtDirfGlo(5, 14), vtDirfAux(5, 4))
11665:		oDrf51.DedDp06 = If(vtDirfGlo(6, 14) <> 0, vtDirfGlo(6, 14), vtDirfAux(6, 4))
11670:		oDrf51.DedDp07 = If(vtDirfGlo(7, 14) <> 0, vtDirfGlo(7, 14), vtDirfAux(7, 4))
11675:		oDrf51.DedDp08 = If(vtDirfGlo(8, 14) <> 0, vtDirfGlo(8, 14), vtDirfAux(8, 4))
11680:		oDrf51.DedDp09 = If(vtDirfGlo(9, 14) <> 0, vtDirfGlo(9, 14), vtDirfAux(9, 4))
11685:		oDrf51.DedDp10 = If(vtDirfGlo(10, 14) <> 0, vtDirfGlo(10, 14), vtDirfAux(10, 4))
11690:		oDrf51.DedDp11 = If(vtDirfGlo(11, 14) <> 0, vtDirfGlo(11, 14), vtDirfAux(11, 4))
11695:		oDrf51.DedDp12 = If(vtDirfGlo(12, 14) <> 0, vtDirfGlo(12, 14), vtDirfAux(12, 4))
11700:		oDrf51.DedDp13 = If(vtDirfGlo(13, 14) <> 0, vtDirfGlo(13, 14), vtDirfAux(13, 4))
11705:		dVlr = 0
11710:		For iSeq = 1 To 13
11715:			dVlr = dVlr + If(vtDirfGlo(iSeq, 14) <> 0, vtDirfGlo(iSeq, 14), vtDirfAux(iSeq, 4))
11720:		Next 
11725:		oDrf51.DedDp14 = dVlr
11730:	End If
		
11735:	oDrf51.DedPrevOfic01 = vtDirfGlo(1, 5) + vtDirfAux(1, 5)
11740:	oDrf51.DedPrevOfic02 = vtDirfGlo(2, 5) + vtDirfAux(2, 5)
11745:	oDrf51.DedPrevOfic03 = vtDirfGlo(3, 5) + vtDirfAux(3, 5)
11750:	oDrf51.DedPrevOfic04 = vtDirfGlo(4, 5) + vtDirfAux(4, 5)
11755:	oDrf51.DedPrevOfic05 = vtDirfGlo(5, 5) + vtDirfAux(5, 5)
11760:	oDrf51.DedPrevOfic06 = vtDirfGlo(6, 5) + vtDirfAux(6, 5)
11765:	oDrf51.DedPrevOfic07 = vtDirfGlo(7, 5) + vtDirfAux(7, 5)
11770:	oDrf51.DedPrevOfic08 = vtDirfGlo(8, 5) + vtDirfAux(8, 5)
11775:	oDrf51.DedPrevOfic09 = vtDirfGlo(9, 5) + vtDirfAux(9, 5)
11780:	oDrf51.DedPrevOfic10 = vtDirfGlo(10, 5) + vtDirfAux(10, 5)
11785:	oDrf51.DedPrevOfic11 = vtDirfGlo(11, 5) + vtDirfAux(11, 5)
11790:	oDrf51.DedPrevOfic12 = vtDirfGlo(12, 5) + vtDirfAux(12, 5)
11795:	oDrf51.DedPrevOfic13 = vtDirfGlo(13, 5) + vtDirfAux(13, 5)
11800:	oDrf51.DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)
		
11805:	If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
11810:		oDrf51.DedPensaoAl01 = vtDirfGlo(1, 6) + vtDirfAux(1, 6)
11815:		oDrf51.DedPensaoAl02 = vtDirfGlo(2, 6) + vtDirfAux(2, 6)
11820:		oDrf51.DedPensaoAl03 = vtDirfGlo(3, 6) + vtDirfAux(3, 6)
11825:		oDrf51.DedPensaoAl04 = vtDirfGlo(4, 6) + vtDirfAux(4, 6)
11830:		oDrf51.DedPensaoAl05 = vtDirfGlo(5, 6) + vtDirfAux(5, 6)
11835:		oDrf51.DedPensaoAl06 = vtDirfGlo(6, 6) + vtDirfAux(6, 6)
11840:		oDrf51.DedPensaoAl07 = vtDirfGlo(7, 6) + vtDirfAux(7, 6)
11845:		oDrf51.DedPensaoAl08 = vtDirfGlo(8, 6) + vtDirfAux(8, 6)
11850:		oDrf51.DedPensaoAl09 = vtDirfGlo(9, 6) + vtDirfAux(9, 6)
11855:		oDrf51.DedPensaoAl10 = vtDirfGlo(10, 6) + vtDirfAux(10, 6)
11860:		oDrf51.DedPensaoAl11 = vtDirfGlo(11, 6) + vtDirfAux(11, 6)
11865:		oDrf51.DedPensaoAl12 = vtDirfGlo(12, 6) + vtDirfAux(12, 6)
11870:		oDrf51.DedPensaoAl13 = vtDirfGlo(13, 6) + vtDirfAux(13, 6)
11875:		oDrf51.DedPensaoAl14 = vtDirfGlo(14, 6) + vtDirfAux(14, 6)
11880:	Else
11885:		oDrf51.DedPensaoAl01 = vtDirfGlo(1, 16) + vtDirfAux(1, 6)
11890:		oDrf51.DedPensaoAl02 = vtDirfGlo(2, 16) + vtDirfAux(2, 6)
11895:		oDrf51.DedPensaoAl03 = vtDirfGlo(3, 16) + vtDirfAux(3, 6)
11900:		oDrf51.DedPensaoAl04 = vtDirfGlo(4, 16) + vtDirfAux(4, 6)
11905:		oDrf51.DedPensaoAl05 = vtDirfGlo(5, 16) + vtDirfAux(5, 6)
11910:		oDrf51.DedPensaoAl06 = vtDirfGlo(6, 16) + vtDirfAux(6, 6)
11915:		oDrf51.DedPensaoAl07 = vtDirfGlo(7, 16) + vtDirfAux(7, 6)
11920:		oDrf51.DedPensaoAl08 = vtDirfGlo(8, 16) + vtDirfAux(8, 6)
11925:		oDrf51.DedPensaoAl09 = vtDirfGlo(9, 16) + vtDirfAux(9, 6)
11930:		oDrf51.DedPensaoAl10 = vtDirfGlo(10, 16) + vtDirfAux(10, 6)
11935:		oDrf51.DedPensaoAl11 = vtDirfGlo(11, 16) + vtDirfAux(11, 6)
11940:		oDrf51.DedPensaoAl12 = vtDirfGlo(12, 16) + vtDirfAux(12, 6)
11945:		oDrf51.DedPensaoAl13 = vtDirfGlo(13, 16) + vtDirfAux(13, 6)
11950:		oDrf51.DedPensaoAl14 = vtDirfGlo(14, 16) + vtDirfAux(14, 6)
11955:	End If
		
11960:	oDrf51.DedPrevPriv01 = vtDirfGlo(1, 7) + vtDirfAux(1, 7)
11965:	oDrf51.DedPrevPriv02 = vtDirfGlo(2, 7) + vtDirfAux(2, 7)
11970:	oDrf51.DedPrevPriv03 = vtDirfGlo(3, 7) + vtDirfAux(3, 7)
11975:	oDrf51.DedPrevPriv04 = vtDirfGlo(4, 7) + vtDirfAux(4, 7)
11980:	oDrf51.DedPrevPriv05 = vtDirfGlo(5, 7) + vtDirfAux(5, 7)
11985:	oDrf51.DedPrevPriv06 = vtDirfGlo(6, 7) + vtDirfAux(6, 7)
11990:	oDrf51.DedPrevPriv07 = vtDirfGlo(7, 7) + vtDirfAux(7, 7)
11995:	oDrf51.DedPrevPriv08 = vtDirfGlo(8, 7) + vtDirfAux(8, 7)
12000:	oDrf51.DedPrevPriv09 = vtDirfGlo(9, 7) + vtDirfAux(9, 7)
12005:	oDrf51.DedPrevPriv10 = vtDirfGlo(10, 7) + vtDirfAux(10, 7)
12010:	oDrf51.DedPrevPriv11 = vtDirfGlo(11, 7) + vtDirfAux(11, 7)
12015:	oDrf51.DedPrevPriv12 = vtDirfGlo(12, 7) + vtDirfAux(12, 7)
12020:	oDrf51.DedPrevPriv13 = vtDirfGlo(13, 7) + vtDirfAux(13, 7)
12025:	oDrf51.DedPrevPriv14 = vtDirfGlo(14, 7) + vtDirfAux(14, 7)
		
12030:	oDrf51.DiariasAjudaCusto01 = vtDirfGlo(1, 21) + vtDirfAux(1, 21)
12035:	oDrf51.DiariasAjudaCusto02 = vtDirfGlo(2, 21) + vtDirfAux(2, 21)
12040:	oDrf51.DiariasAjudaCusto03 = vtDirfGlo(3, 21) + vtDirfAux(3, 21)
12045:	oDrf51.DiariasAjudaCusto04 = vtDirfGlo(4, 21) + vtDirfAux(4, 21)
12050:	oDrf51.DiariasAjudaCusto05 = vtDirfGlo(5, 21) + vtDirfAux(5, 21)
12055:	oDrf51.DiariasAjudaCusto06 = vtDirfGlo(6, 21) + vtDirfAux(6, 21)
12060:	oDrf51.DiariasAjudaCusto07 = vtDirfGlo(7, 21) + vtDirfAux(7, 21)
12065:	oDrf51.DiariasAjudaCusto08 = vtDirfGlo(8, 21) + vtDirfAux(8, 21)
12070:	oDrf51.DiariasAjudaCusto09 = vtDirfGlo(9, 21) + vtDirfAux(9, 21)
12075:	oDrf51.DiariasAjudaCusto10 = vtDirfGlo(10, 21) + vtDirfAux(10, 21)
12080:	oDrf51.DiariasAjudaCusto11 = vtDirfGlo(11, 21) + vtDirfAux(11, 21)
12085:	oDrf51.DiariasAjudaCusto12 = vtDirfGlo(12, 21) + vtDirfAux(12, 21)
12090:	oDrf51.DiariasAjudaCusto13 = vtDirfGlo(13, 21) + vtDirfAux(13, 21)
12095:	oDrf51.DiariasAjudaCusto14 = vtDirfGlo(14, 21) + vtDirfAux(14, 21)
		
12100:	oDrf51.IndenRescContrTrab01 = vtDirfGlo(1, 22) + vtDirfAux(1, 22)
12105:	oDrf51.IndenRescContrTrab02 = vtDirfGlo(2, 22) + vtDirfAux(2, 22)
12110:	oDrf51.IndenRescContrTrab03 = vtDirfGlo(3, 22) + vtDirfAux(3, 22)
12115:	oDrf51.IndenRescContrTrab04 = vtDirfGlo(4, 22) + vtDirfAux(4, 22)
12120:	oDrf51.IndenRescContrTrab05 = vtDirfGlo(5, 22) + vtDirfAux(5, 22)
12125:	oDrf51.IndenRescContrTrab06 = vtDirfGlo(6, 22) + vtDirfAux(6, 22)
12130:	oDrf51.IndenRescContrTrab07 = vtDirfGlo(7, 22) + vtDirfAux(7, 22)
12135:	oDrf51.IndenRescContrTrab08 = vtDirfGlo(8, 22) + vtDirfAux(8, 22)
12140:	oDrf51.IndenRescContrTrab09 = vtDirfGlo(9, 22) + vtDirfAux(9, 22)
12145:	oDrf51.IndenRescContrTrab10 = vtDirfGlo(10, 22) + vtDirfAux(10, 22)
12150:	oDrf51.IndenRescContrTrab11 = vtDirfGlo(11, 22) + vtDirfAux(11, 22)
12155:	oDrf51.IndenRescContrTrab12 = vtDirfGlo(12, 22) + vtDirfAux(12, 22)
12160:	oDrf51.IndenRescContrTrab13 = vtDirfGlo(13, 22) + vtDirfAux(13, 22)
12165:	oDrf51.IndenRescContrTrab14 = vtDirfGlo(14, 22) + vtDirfAux(14, 22)
		
12170:	oDrf51.AbonoPecuniario01 = vtDirfGlo(1, 23) + vtDirfAux(1, 23)
12175:	oDrf51.AbonoPecuniario02 = vtDirfGlo(2, 23) + vtDirfAux(2, 23)
12180:	oDrf51.AbonoPecuniario03 = vtDirfGlo(3, 23) + vtDirfAux(3, 23)
12185:	oDrf51.AbonoPecuniario04 = vtDirfGlo(4, 23) + vtDirfAux(4, 23)
12190:	oDrf51.AbonoPecuniario05 = vtDirfGlo(5, 23) + vtDirfAux(5, 23)
12195:	oDrf51.AbonoPecuniario06 = vtDirfGlo(6, 23) + vtDirfAux(6, 23)
12200:	oDrf51.AbonoPecuniario07 = vtDirfGlo(7, 23) + vtDirfAux(7, 23)
12205:	oDrf51.AbonoPecuniario08 = vtDirfGlo(8, 23) + vtDirfAux(8, 23)
12210:	oDrf51.AbonoPecuniario09 = vtDirfGlo(9, 23) + vtDirfAux(9, 23)
12215:	oDrf51.AbonoPecuniario10 = vtDirfGlo(10, 23) + vtDirfAux(10, 23)
12220:	oDrf51.AbonoPecuniario11 = vtDirfGlo(11, 23) + vtDirfAux(11, 23)
12225:	oDrf51.AbonoPecuniario12 = vtDirfGlo(12, 23) + vtDirfAux(12, 23)
12230:	oDrf51.AbonoPecuniario13 = vtDirfGlo(13, 23) + vtDirfAux(13, 23)
12235:	oDrf51.AbonoPecuniario14 = vtDirfGlo(14, 23) + vtDirfAux(14, 23)
		
12240:	oDrf51.PensaoAposRefor01 = vtDirfGlo(1, 24) + vtDirfAux(1, 24)
12245:	oDrf51.PensaoAposRefor02 = vtDirfGlo(2, 24) + vtDirfAux(2, 24)
12250:	oDrf51.PensaoAposRefor03 = vtDirfGlo(3, 24) + vtDirfAux(3, 24)
12255:	oDrf51.PensaoAposRefor04 = vtDirfGlo(4, 24) + vtDirfAux(4, 24)
12260:	oDrf51.PensaoAposRefor05 = vtDirfGlo(5, 24) + vtDirfAux(5, 24)
12265:	oDrf51.PensaoAposRefor06 = vtDirfGlo(6, 24) + vtDirfAux(6, 24)
12270:	oDrf51.PensaoAposRefor07 = vtDirfGlo(7, 24) + vtDirfAux(7, 24)
12275:	oDrf51.PensaoAposRefor08 = vtDirfGlo(8, 24) + vtDirfAux(8, 24)
12280:	oDrf51.PensaoAposRefor09 = vtDirfGlo(9, 24) + vtDirfAux(9, 24)
12285:	oDrf51.PensaoAposRefor10 = vtDirfGlo(10, 24) + vtDirfAux(10, 24)
12290:	oDrf51.PensaoAposRefor11 = vtDirfGlo(11, 24) + vtDirfAux(11, 24)
12295:	oDrf51.PensaoAposRefor12 = vtDirfGlo(12, 24) + vtDirfAux(12, 24)
12300:	oDrf51.PensaoAposRefor13 = vtDirfGlo(13, 24) + vtDirfAux(13, 24)
12305:	oDrf51.PensaoAposRefor14 = vtDirfGlo(14, 24) + vtDirfAux(14, 24)
		
12310:	oDrf51.ParcIsentaAposent01 = vtDirfGlo(1, 25) + vtDirfAux(1, 25)
12315:	oDrf51.ParcIsentaAposent02 = vtDirfGlo(2, 25) + vtDirfAux(2, 25)
12320:	oDrf51.ParcIsentaAposent03 = vtDirfGlo(3, 25) + vtDirfAux(3, 25)
12325:	oDrf51.ParcIsentaAposent04 = vtDirfGlo(4, 25) + vtDirfAux(4, 25)
12330:	oDrf51.ParcIsentaAposent05 = vtDirfGlo(5, 25) + vtDirfAux(5, 25)
12335:	oDrf51.ParcIsentaAposent06 = vtDirfGlo(6, 25) + vtDirfAux(6, 25)
12340:	oDrf51.ParcIsentaAposent07 = vtDirfGlo(7, 25) + vtDirfAux(7, 25)
12345:	oDrf51.ParcIsentaAposent08 = vtDirfGlo(8, 25) + vtDirfAux(8, 25)
12350:	oDrf51.ParcIsentaAposent09 = vtDirfGlo(9, 25) + vtDirfAux(9, 25)
12355:	oDrf51.ParcIsentaAposent10 = vtDirfGlo(10, 25) + vtDirfAux(10, 25)
12360:	oDrf51.ParcIsentaAposent11 = vtDirfGlo(11, 25) + vtDirfAux(11, 25)
12365:	oDrf51.ParcIsentaAposent12 = vtDirfGlo(12, 25) + vtDirfAux(12, 25)
12370:	oDrf51.ParcIsentaAposent13 = vtDirfGlo(13, 25) + vtDirfAux(13, 25)
12375:	oDrf51.ParcIsentaAposent14 = vtDirfGlo(14, 25) + vtDirfAux(14, 25)
		
12380:	oDrf51.LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
12385:	oDrf51.VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)
		
12390:	oDrf51.OutrRendIsentosDenom = sDenomOutrRend
		
12395:	oDrf51.OutrRendIsentos01 = vtDirfGlo(1, 28) + vtDirfAux(1, 28)
12400:	oDrf51.OutrRendIsentos02 = vtDirfGlo(2, 28) + vtDirfAux(2, 28)
12405:	oDrf51.OutrRendIsentos03 = vtDirfGlo(3, 28) + vtDirfAux(3, 28)
12410:	oDrf51.OutrRendIsentos04 = vtDirfGlo(4, 28) + vtDirfAux(4, 28)
12415:	oDrf51.OutrRendIsentos05 = vtDirfGlo(5, 28) + vtDirfAux(5, 28)
12420:	oDrf51.OutrRendIsentos06 = vtDirfGlo(6, 28) + vtDirfAux(6, 28)
12425:	oDrf51.OutrRendIsentos07 = vtDirfGlo(7, 28) + vtDirfAux(7, 28)
12430:	oDrf51.OutrRendIsentos08 = vtDirfGlo(8, 28) + vtDirfAux(8, 28)
12435:	oDrf51.OutrRendIsentos09 = vtDirfGlo(9, 28) + vtDirfAux(9, 28)
12440:	oDrf51.OutrRendIsentos10 = vtDirfGlo(10, 28) + vtDirfAux(10, 28)
12445:	oDrf51.OutrRendIsentos11 = vtDirfGlo(11, 28) + vtDirfAux(11, 28)
12450:	oDrf51.OutrRendIsentos12 = vtDirfGlo(12, 28) + vtDirfAux(12, 28)
12455:	oDrf51.OutrRendIsentos13 = vtDirfGlo(13, 28) + vtDirfAux(13, 28)
12460:	oDrf51.OutrRendIsentos14 = vtDirfGlo(14, 28) + vtDirfAux(14, 28)
		
12465:	oDrf51.MedicoResidente01 = vtDirfGlo(1, 29) + vtDirfAux(1, 29)
12470:	oDrf51.MedicoResidente02 = vtDirfGlo(2, 29) + vtDirfAux(2, 29)
12475:	oDrf51.MedicoResidente03 = vtDirfGlo(3, 29) + vtDirfAux(3, 29)
12480:	oDrf51.MedicoResidente04 = vtDirfGlo(4, 29) + vtDirfAux(4, 29)
12485:	oDrf51.MedicoResidente05 = vtDirfGlo(5, 29) + vtDirfAux(5, 29)
12490:	oDrf51.MedicoResidente06 = vtDirfGlo(6, 29) + vtDirfAux(6, 29)
12495:	oDrf51.MedicoResidente07 = vtDirfGlo(7, 29) + vtDirfAux(7, 29)
12500:	oDrf51.MedicoResidente08 = vtDirfGlo(8, 29) + vtDirfAux(8, 29)
12505:	oDrf51.MedicoResidente09 = vtDirfGlo(9, 29) + vtDirfAux(9, 29)
12510:	oDrf51.MedicoResidente10 = vtDirfGlo(10, 29) + vtDirfAux(10, 29)
12515:	oDrf51.MedicoResidente11 = vtDirfGlo(11, 29) + vtDirfAux(11, 29)
12520:	oDrf51.MedicoResidente12 = vtDirfGlo(12, 29) + vtDirfAux(12, 29)
12525:	oDrf51.MedicoResidente13 = vtDirfGlo(13, 29) + vtDirfAux(13, 29)
12530:	oDrf51.MedicoResidente14 = vtDirfGlo(14, 29) + vtDirfAux(14, 29)
		
12535:	oDrf51.VoluntarioFifa01 = vtDirfGlo(1, 30) + vtDirfAux(1, 30)
12540:	oDrf51.VoluntarioFifa02 = vtDirfGlo(2, 30) + vtDirfAux(2, 30)
12545:	oDrf51.VoluntarioFifa03 = vtDirfGlo(3, 30) + vtDirfAux(3, 30)
12550:	oDrf51.VoluntarioFifa04 = vtDirfGlo(4, 30) + vtDirfAux(4, 30)
12555:	oDrf51.VoluntarioFifa05 = vtDirfGlo(5, 30) + vtDirfAux(5, 30)
12560:	oDrf51.VoluntarioFifa06 = vtDirfGlo(6, 30) + vtDirfAux(6, 30)
12565:	oDrf51.VoluntarioFifa07 = vtDirfGlo(7, 30) + vtDirfAux(7, 30)
12570:	oDrf51.VoluntarioFifa08 = vtDirfGlo(8, 30) + vtDirfAux(8, 30)
12575:	oDrf51.VoluntarioFifa09 = vtDirfGlo(9, 30) + vtDirfAux(9, 30)
12580:	oDrf51.VoluntarioFifa10 = vtDirfGlo(10, 30) + vtDirfAux(10, 30)
12585:	oDrf51.VoluntarioFifa11 = vtDirfGlo(11, 30) + vtDirfAux(11, 30)
12590:	oDrf51.VoluntarioFifa12 = vtDirfGlo(12, 30) + vtDirfAux(12, 30)
12595:	oDrf51.VoluntarioFifa13 = vtDirfGlo(13, 30) + vtDirfAux(13, 30)
12600:	oDrf51.VoluntarioFifa14 = vtDirfGlo(14, 30) + vtDirfAux(14, 30)
		
12605:	iRet = oDrf51.BuscaChave()
		
12610:	oDrf51.Salva(1)
		
		' Gravando Dependentes Pensao Alimenticias
12615:	If oDrf51.DedPensaoAl14 <> 0 Then
			' Verificando se há mais de um dependente para pensão
12620:		iNroRegs = 0
			' 1860 - coloque em 06/12/2006 para ver se corrige o erro qndo não tem dependente identificado
12625:		Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
12630:		Sql = Sql & " AND depBenefPenJudic = 1"
12635:		rAux5 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
12640:		iNroRegs = 0 & rAux5.Fields("c").Value
			' Closed right after the count is read, because rAux5 is reused for the dependent list
			' next and would otherwise stay open. The count becomes iNroRegs through "0" & value:
			' a count of 3 gives "03", which converts to 3, and a Null count gives "0", which
			' converts to 0. The count sets the branch in the loop. With exactly 1, the single
			' dependent's RTPA columns copy the main record's DedPensaoAl columns. With more than
			' 1, sMoveDepPaSalDef fills them instead, and every dependent must carry a subgroup in
			' depIdDep1.
			rAux5.Close()
			
12645:		Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
12650:		Sql = Sql & " AND depBenefPenJudic = 1"
12655:		Sql = Sql & " ORDER BY depNroDepend ASC"
12660:		rAux5 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
			
			' Inicio 1860 - Coloquei em 18/10/2006
12665:		If rAux5.EOF Then
12670:			iRet = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
				' Reached when no dependent is flagged with depBenefPenJudic = 1, even though the
				' main record's DedPensaoAl14 is non-zero. By this point the main record under
				' codRetAnt has already been saved, and the missing dependent is only recorded
				' through fGravaOccorDepPAlim. The recordset is closed before the jump because the
				' GoTo leaves the loop that would otherwise close it. The jump lands on the step
				' that clears vtDirfAux, so the "3562" record is still rebuilt, and the function
				' still ends with True if nothing fails.
				rAux5.Close()
12680:			GoTo 13155
12685:		End If
			' Fim 1860
			
12690:		dVlrDep = 0
12695:		Do While rAux5.EOF = False
12700:			If IsDBNull(rAux5.Fields("depIdDep1").Value) = True Then
12705:				iIdSubGrupo = 0
12710:			Else
12715:				iIdSubGrupo = rAux5.Fields("depIdDep1").Value
12720:			End If
				
				' Inicio 1860 - Acertei aqui para quando for mais de um beneficiario
				' e o campo subgrupo estiver vazio, devolver erro
12725:			If iNroRegs > 1 And iIdSubGrupo = 0 Then
12730:				iRet = fGravaOccorDepPAlim("Há dependente para pensão sobre salário sem indicação de subgrupo. Nro. Dep.: " & rAux5.Fields("depNroDepend").Value)
					' When two or more dependents share the alimony and one has a Null depIdDep1
					' (read as subgroup 0), processing stops at that dependent. Because the list
					' is ordered by depNroDepend ascending, dependents earlier in the order keep
					' the detail records already saved for them. Take dependents 1 (subgroup 5)
					' and 2 (Null): dependent 1 is rebuilt and saved, and then dependent 2 logs
					' the occurrence. The total check after the loop is skipped. The recordset is
					' closed here because the GoTo jumps past the Close that follows the loop.
					rAux5.Close()
12740:				GoTo 13155
12745:			End If
				' Fim 1860
				
12750:			oDrfDet.CodEmpresa = sCodEmp
12755:			oDrfDet.NroFilial = filialAnt
12760:			oDrfDet.CodRetencao = codRetAnt
				
12765:			If pTpPess = 1 Then
12770:				oDrfDet.Identificacao = identifAnt
12775:			Else
12780:				oDrfDet.Identificacao = identifAnt
12785:			End If
				
12790:			oDrfDet.TpDet = 1
12795:			oDrfDet.NrRRA = 0
12800:			oDrfDet.NrOcr = rAux5.Fields("depNroDepend").Value
12805:			oDrfDet.TotalSet = False
12810:			oDrfDet.MontaSet()
				
12815:			If oDrfDet.Retorno = 0 Then
					' Se já existir, verificar se há mais de um beneficiário de pensão
					' alimentícia, havendo uma apenas, excluir, para ser remontado
					' pois o tabelamento de pessoas irá acumular o valor,
					' dando um valor errado nas Declarações da pessoa
12820:				If iNroRegs = 1 Then
12825:					vtDirfAux(1, 131) = oDrfDet.RTPA01
12830:					vtDirfAux(2, 131) = oDrfDet.RTPA02
12835:					vtDirfAux(3, 131) = oDrfDet.RTPA03
12840:					vtDirfAux(4, 131) = oDrfDet.RTPA04
12845:					vtDirfAux(5, 131) = oDrfDet.RTPA05
12850:					vtDirfAux(6, 131) = oDrfDet.RTPA06
12855:					vtDirfAux(7, 131) = oDrfDet.RTPA07
12860:					vtDirfAux(8, 131) = oDrfDet.RTPA08
12865:					vtDirfAux(9, 131) = oDrfDet.RTPA09
12870:					vtDirfAux(10, 131) = oDrfDet.RTPA10
12875:					vtDirfAux(11, 131) = oDrfDet.RTPA11
12880:					vtDirfAux(12, 131) = oDrfDet.RTPA12
12885:					vtDirfAux(13, 131) = oDrfDet.RTPA13
12890:					vtDirfAux(14, 131) = oDrfDet.RTPA14
12895:				Else
12900:					sMoveDepPaSalAux
12905:				End If
12910:				oDrfDet.Exclui(1)
12915:			End If
				
12920:			oDrfDet.CodEmpresa = sCodEmp
12925:			oDrfDet.NroFilial = filialAnt
12930:			oDrfDet.CodRetencao = codRetAnt
12935:			oDrfDet.TipoPessoa = pTpPess
				
12940:			If pTpPess = 1 Then
12945:				oDrfDet.Identificacao = identifAnt
12950:			Else
12955:				oDrfDet.Identificacao = identifAnt
12960:			End If
				
12965:			oDrfDet.TpDet = 1
12970:			oDrfDet.NrRRA = 0
12975:			oDrfDet.NrOcr = rAux5.Fields("depNroDepend").Value
				
12980:			oDrfDet.CodPessoa = codPesAnt
12985:			oDrfDet.NomeBenef = nomeAnt
12990:			oDrfDet.NroMatrExterno = matrExtAnt
12995:			oDrfDet.DepCPF = "" & rAux5.Fields("depCPFNumeroDigito").Value
13000:			oDrfDet.NomeBenef = "" & rAux5.Fields("depNomeDepend").Value
13005:			oDrfDet.DepDtNascto = "" & rAux5.Fields("depDataNascDep").Value
13010:			oDrfDet.DepRelacao = CR77Lib.oModObj.CR_f77RelDependDIRF(rAux5.Fields("depCodPessoa").Value, rAux5.Fields("depNroDepend").Value)
				
13015:			If iNroRegs = 1 Then
					' Penão sobre salário
13020:				oDrfDet.RTPA01 = oDrf51.DedPensaoAl01
13025:				oDrfDet.RTPA02 = oDrf51.DedPensaoAl02
13030:				oDrfDet.RTPA03 = oDrf51.DedPensaoAl03
13035:				oDrfDet.RTPA04 = oDrf51.DedPensaoAl04
13040:				oDrfDet.RTPA05 = oDrf51.DedPensaoAl05
13045:				oDrfDet.RTPA06 = oDrf51.DedPensaoAl06
13050:				oDrfDet.RTPA07 = oDrf51.DedPensaoAl07
13055:				oDrfDet.RTPA08 = oDrf51.DedPensaoAl08
13060:				oDrfDet.RTPA09 = oDrf51.DedPensaoAl09
13065:				oDrfDet.RTPA10 = oDrf51.DedPensaoAl10
13070:				oDrfDet.RTPA11 = oDrf51.DedPensaoAl11
13075:				oDrfDet.RTPA12 = oDrf51.DedPensaoAl12
13080:				oDrfDet.RTPA13 = oDrf51.DedPensaoAl13
13085:				oDrfDet.RTPA14 = oDrf51.DedPensaoAl14
13090:				dVlrDep = dVlrDep + oDrf51.DedPensaoAl14
13095:			Else
13100:				sMoveDepPaSalDef
13105:				dVlrDep = dVlrDep + oDrfDet.RTPA14
13110:			End If
				
13115:			iRet = oDrfDet.BuscaChave()
				
13120:			oDrfDet.Salva(1)
				
13125:			rAux5.MoveNext()
13130:		Loop 
			
			' Closed once every dependent has been written, before the totals are compared.
			' dVlrDep holds the sum of each saved dependent's RTPA14, which is the main record's
			' DedPensaoAl14 when there is a single dependent. So with one dependent the two values
			' always match. With several, for example a total of 1500 split into 1000 and 400, the
			' sum is 1400, which differs from 1500. That mismatch is only logged as an occurrence;
			' the records stay saved and the function carries on to the "3562" record.
			rAux5.Close()
13135:		If oDrf51.DedPensaoAl14 <> dVlrDep Then
13140:			iRet = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia Salário por dependente não confere com o valor total assinalado")
13145:		End If
13150:	End If
		
		' Apagar a matriz vtDirfAux
13155:	For iSeq = 1 To 14
13160:		For iCol = 1 To 260
13165:			vtDirfAux(iSeq, iCol) = 0
13170:		Next 
13175:	Next 
		
		' Incluir aqui para implantação de 13o. em 22/11/2011
13180:	oDrf51.CodEmpresa = sCodEmp
13185:	oDrf51.NroFilial = filialAnt
13190:	oDrf51.CodRetencao = "3562"
		
13195:	If pTpPess = 1 Then
13200:		oDrf51.Identificacao = identifAnt
13205:	Else
13210:		oDrf51.Identificacao = identifAnt
13215:	End If
		
13220:	oDrf51.TotalSet = False
13225:	oDrf51.MontaSet()
		
13230:	If oDrf51.Retorno = 0 Then
			
			' Incluindo aqui para implantação de 13o. em 22/11/2011
13235:		vtDirfAux(1, 31) = oDrf51.Rend01
13240:		vtDirfAux(2, 31) = oDrf51.Rend02
13245:		vtDirfAux(3, 31) = oDrf51.Rend03
13250:		vtDirfAux(4, 31) = oDrf51.Rend04
13255:		vtDirfAux(5, 31) = oDrf51.Rend05
13260:		vtDirfAux(6, 31) = oDrf51.Rend06
13265:		vtDirfAux(7, 31) = oDrf51.Rend07
13270:		vtDirfAux(8, 31) = oDrf51.Rend08
13275:		vtDirfAux(9, 31) = oDrf51.Rend09
13280:		vtDirfAux(10, 31) = oDrf51.Rend10
13285:		vtDirfAux(11, 31) = oDrf51.Rend11
13290:		vtDirfAux(12, 31) = oDrf51.Rend12
13295:		vtDirfAux(13, 31) = oDrf51.Rend13
13300:		vtDirfAux(14, 31) = oDrf51.Rend14
			
13305:		vtDirfAux(1, 32) = oDrf51.Ded01
13310:		vtDirfAux(2, 32) = oDrf51.Ded02
13315:		vtDirfAux(3, 32) = oDrf51.Ded03
13320:		vtDirfAux(4, 32) = oDrf51.Ded04
13325:		vtDirfAux(5, 32) = oDrf51.Ded05
13330:		vtDirfAux(6, 32) = oDrf51.Ded06
13335:		vtDirfAux(7, 32) = oDrf51.Ded07
13340:		vtDirfAux(8, 32) = oDrf51.Ded08
13345:		vtDirfAux(9, 32) = oDrf51.Ded09
13350:		vtDirfAux(10, 32) = oDrf51.Ded10
13355:		vtDirfAux(11, 32) = oDrf51.Ded11
13360:		vtDirfAux(12, 32) = oDrf51.Ded12
13365:		vtDirfAux(13, 32) = oDrf51.Ded13
13370:		vtDirfAux(14, 32) = oDrf51.Ded14
			
13375:		vtDirfAux(1, 33) = oDrf51.IR01
13380:		vtDirfAux(2, 33) = oDrf51.IR02
13385:		vtDirfAux(3, 33) = oDrf51.IR03
13390:		vtDirfAux(4, 33) = oDrf51.IR04
13395:		vtDirfAux(5, 33) = oDrf51.IR05
13400:		vtDirfAux(6, 33) = oDrf51.IR06
13405:		vtDirfAux(7, 33) = oDrf51.IR07
13410:		vtDirfAux(8, 33) = oDrf51.IR08
13415:		vtDirfAux(9, 33) = oDrf51.IR09
13420:		vtDirfAux(10, 33) = oDrf51.IR10
13425:		vtDirfAux(11, 33) = oDrf51.IR11
13430:		vtDirfAux(12, 33) = oDrf51.IR12
13435:		vtDirfAux(13, 33) = oDrf51.IR13
13440:		vtDirfAux(14, 33) = oDrf51.IR14
			
13445:		vtDirfAux(1, 34) = oDrf51.DedDp01
13450:		vtDirfAux(2, 34) = oDrf51.DedDp02
13455:		vtDirfAux(3, 34) = oDrf51.DedDp03
13460:		vtDirfAux(4, 34) = oDrf51.DedDp04
13465:		vtDirfAux(5, 34) = oDrf51.DedDp05
13470:		vtDirfAux(6, 34) = oDrf51.DedDp06
13475:		vtDirfAux(7, 34) = oDrf51.DedDp07
13480:		vtDirfAux(8, 34) = oDrf51.DedDp08
13485:		vtDirfAux(9, 34) = oDrf51.DedDp09
13490:		vtDirfAux(10, 34) = oDrf51.DedDp10
13495:		vtDirfAux(11, 34) = oDrf51.DedDp11
13500:		vtDirfAux(12, 34) = oDrf51.DedDp12
13505:		vtDirfAux(13, 34) = oDrf51.DedDp13
13510:		vtDirfAux(14, 34) = oDrf51.DedDp14
			
13515:		vtDirfAux(1, 35) = oDrf51.DedPrevOfic01
13520:		vtDirfAux(2, 35) = oDrf51.DedPrevOfic02
13525:		vtDirfAux(3, 35) = oDrf51.DedPrevOfic03
13530:		vtDirfAux(4, 35) = oDrf51.DedPrevOfic04
13535:		vtDirfAux(5, 35) = oDrf51.DedPrevOfic05
13540:		vtDirfAux(6, 35) = oDrf51.DedPrevOfic06
13545:		vtDirfAux(7, 35) = oDrf51.DedPrevOfic07
13550:		vtDirfAux(8, 35) = oDrf51.DedPrevOfic08
13555:		vtDirfAux(9, 35) = oDrf51.DedPrevOfic09
13560:		vtDirfAux(10, 35) = oDrf51.DedPrevOfic10
13565:		vtDirfAux(11, 35) = oDrf51.DedPrevOfic11
13570:		vtDirfAux(12, 35) = oDrf51.DedPrevOfic12
13575:		vtDirfAux(13, 35) = oDrf51.DedPrevOfic13
13580:		vtDirfAux(14, 35) = oDrf51.DedPrevOfic14
			
13585:		vtDirfAux(1, 36) = oDrf51.DedPensaoAl01
13590:		vtDirfAux(2, 36) = oDrf51.DedPensaoAl02
13595:		vtDirfAux(3, 36) = oDrf51.DedPensaoAl03
13600:		vtDirfAux(4, 36) = oDrf51.DedPensaoAl04
13605:		vtDirfAux(5, 36) = oDrf51.DedPensaoAl05
13610:		vtDirfAux(6, 36) = oDrf51.DedPensaoAl06
13615:		vtDirfAux(7, 36) = oDrf51.DedPensaoAl07
13620:		vtDirfAux(8, 36) = oDrf51.DedPensaoAl08
13625:		vtDirfAux(9, 36) = oDrf51.DedPensaoAl09
13630:		vtDirfAux(10, 36) = oDrf51.DedPensaoAl10
13635:		vtDirfAux(11, 36) = oDrf51.DedPensaoAl11
13640:		vtDirfAux(12, 36) = oDrf51.DedPensaoAl12
13645:		vtDirfAux(13, 36) = oDrf51.DedPensaoAl13
13650:		vtDirfAux(14, 36) = oDrf51.DedPensaoAl14
			
13655:		vtDirfAux(1, 37) = oDrf51.DedPrevPriv01
13660:		vtDirfAux(2, 37) = oDrf51.DedPrevPriv02
13665:		vtDirfAux(3, 37) = oDrf51.DedPrevPriv03
13670:		vtDirfAux(4, 37) = oDrf51.DedPrevPriv04
13675:		vtDirfAux(5, 37) = oDrf51.DedPrevPriv05
13680:		vtDirfAux(6, 37) = oDrf51.DedPrevPriv06
13685:		vtDirfAux(7, 37) = oDrf51.DedPrevPriv07
13690:		vtDirfAux(8, 37) = oDrf51.DedPrevPriv08
13695:		vtDirfAux(9, 37) = oDrf51.DedPrevPriv09
13700:		vtDirfAux(10, 37) = oDrf51.DedPrevPriv10
13705:		vtDirfAux(11, 37) = oDrf51.DedPrevPriv11
13710:		vtDirfAux(12, 37) = oDrf51.DedPrevPriv12
13715:		vtDirfAux(13, 37) = oDrf51.DedPrevPriv13
13720:		vtDirfAux(14, 37) = oDrf51.DedPrevPriv14
			
13725:		oDrf51.FechaSetDirf()
			
13730:		oDrf51.Exclui(1)
13735:	End If
		
13740:	If vtDirfGlo(14, 31) + vtDirfAux(14, 31) > 0 Then
			
13745:		oDrf51.CodEmpresa = sCodEmp
13750:		oDrf51.NroFilial = filialAnt
13755:		oDrf51.CodRetencao = "3562"
13760:		oDrf51.TipoPessoa = pTpPess
			
13765:		If pTpPess = 1 Then
13770:			oDrf51.Identificacao = identifAnt
13775:		Else
13780:			oDrf51.Identificacao = identifAnt
13785:		End If
			
13790:		oDrf51.CodPessoa = codPesAnt
			
13795:		oDrf51.NomeBenef = nomeAnt
13800:		oDrf51.NroMatrExterno = matrExtAnt
			
13805:		oDrf51.Rend01 = vtDirfGlo(1, 31) + vtDirfAux(1, 31)
13810:		oDrf51.Rend02 = vtDirfGlo(2, 31) + vtDirfAux(2, 31)
13815:		oDrf51.Rend03 = vtDirfGlo(3, 31) + vtDirfAux(3, 31)
13820:		oDrf51.Rend04 = vtDirfGlo(4, 31) + vtDirfAux(4, 31)
13825:		oDrf51.Rend05 = vtDirfGlo(5, 31) + vtDirfAux(5, 31)
13830:		oDrf51.Rend06 = vtDirfGlo(6, 31) + vtDirfAux(6, 31)
13835:		oDrf51.Rend07 = vtDirfGlo(7, 31) + vtDirfAux(7, 31)
13840:		oDrf51.Rend08 = vtDirfGlo(8, 31) + vtDirfAux(8, 31)
13845:		oDrf51.Rend09 = vtDirfGlo(9, 31) + vtDirfAux(9, 31)
13850:		oDrf51.Rend10 = vtDirfGlo(10, 31) + vtDirfAux(10, 31)
13855:		oDrf51.Rend11 = vtDirfGlo(11, 31) + vtDirfAux(11, 31)
13860:		oDrf51.Rend12 = vtDirfGlo(12, 31) + vtDirfAux(12, 31)
13865:		oDrf51.Rend13 = vtDirfGlo(13, 31) + vtDirfAux(13, 31)
13870:		oDrf51.Rend14 = vtDirfGlo(14, 31) + vtDirfAux(14, 31)
			
13875:		oDrf51.Ded01 = vtDirfGlo(1, 32) + vtDirfAux(1, 32)
13880:		oDrf51.Ded02 = vtDirfGlo(2, 32) + vtDirfAux(2, 32)
13885:		oDrf51.Ded03 = vtDirfGlo(3, 32) + vtDirfAux(3, 32)
13890:		oDrf51.Ded04 = vtDirfGlo(4, 32) + vtDirfAux(4, 32)
13895:		oDrf51.Ded05 = vtDirfGlo(5, 32) + vtDirfAux(5, 32)
13900:		oDrf51.Ded06 = vtDirfGlo(6, 32) + vtDirfAux(6, 32)
13905:		oDrf51.Ded07 = vtDirfGlo(7, 32) + vtDirfAux(7, 32)
13910:		oDrf51.Ded08 = vtDirfGlo(8, 32) + vtDirfAux(8, 32)
13915:		oDrf51.Ded09 = vtDirfGlo(9, 32) + vtDirfAux(9, 32)
13920:		oDrf51.Ded10 = vtDirfGlo(10, 32) + vtDirfAux(10, 32)
13925:		oDrf51.Ded11 = vtDirfGlo(11, 32) + vtDirfAux(11, 32)
13930:		oDrf51.Ded12 = vtDirfGlo(12, 32) + vtDirfAux(12, 32)
13935:		oDrf51.Ded13 = vtDirfGlo(13, 32) + vtDirfAux(13, 32)
13940:		oDrf51.Ded14 = vtDirfGlo(14, 32) + vtDirfAux(14, 32)
			
13945:		oDrf51.IR01 = vtDirfGlo(1, 33) + vtDirfAux(1, 33)
13950:		oDrf51.IR02 = vtDirfGlo(2, 33) + vtDirfAux(2, 33)
13955:		oDrf51.IR03 = vtDirfGlo(3, 33) + vtDirfAux(3, 33)
13960:		oDrf51.IR04 = vtDirfGlo(4, 33) + vtDirfAux(4, 33)
13965:		oDrf51.IR05 = vtDirfGlo(5, 33) + vtDirfAux(5, 33)
13970:		oDrf51.IR06 = vtDirfGlo(6, 33) + vtDirfAux(6, 33)
13975:		oDrf51.IR07 = vtDirfGlo(7, 33) + vtDirfAux(7, 33)
13980:		oDrf51.IR08 = vtDirfGlo(8, 33) + vtDirfAux(8, 33)
13985:		oDrf51.IR09 = vtDirfGlo(9, 33) + vtDirfAux(9, 33)
13990:		oDrf51.IR10 = vtDirfGlo(10, 33) + vtDirfAux(10, 33)
13995:		oDrf51.IR11 = vtDirfGlo(11, 33) + vtDirfAux(11, 33)
14000:		oDrf51.IR12 = vtDirfGlo(12, 33) + vtDirfAux(12, 33)
14005:		oDrf51.IR13 = vtDirfGlo(13, 33) + vtDirfAux(13, 33)
14010:		oDrf51.IR14 = vtDirfGlo(14, 33) + vtDirfAux(14, 33)
			
14015:		For iMes = 1 To 13
14020:			If vtDirfGlo(iMes, 34) > 0 Then
14025:				For iMesPos = iMes + 1 To 13
14030:					vtDirfGlo(iMesPos, 34) = 0
14035:				Next 
14040:				Exit For
14045:			End If
14050:		Next 
			
14055:		oDrf51.DedDp01 = If(vtDirfGlo(1, 34) <> 0, vtDirfGlo(1, 34), vtDirfAux(1, 34))
14060:		oDrf51.DedDp02 = If(vtDirfGlo(2, 34) <> 0, vtDirfGlo(2, 34), vtDirfAux(2, 34))
14065:		oDrf51.DedDp03 = If(vtDirfGlo(3, 34) <> 0, vtDirfGlo(3, 34), vtDirfAux(3, 34))
14070:		oDrf51.DedDp04 = If(vtDirfGlo(4, 34) <> 0, vtDirfGlo(4, 34), vtDirfAux(4, 34))
14075:		oDrf51.DedDp05 = If(vtDirfGlo(5, 34) <> 0, vtDirfGlo(5, 34), vtDirfAux(5, 34))
14080:		oDrf51.DedDp06 = If(vtDirfGlo(6, 34) <> 0, vtDirfGlo(6, 34), vtDirfAux(6, 34))
14085:		oDrf51.DedDp07 = If(vtDirfGlo(7, 34) <> 0, vtDirfGlo(7, 34), vtDirfAux(7, 34))
14090:		oDrf51.DedDp08 = If(vtDirfGlo(8, 34) <> 0, vtDirfGlo(8, 34), vtDirfAux(8, 34))
14095:		oDrf51.DedDp09 = If(vtDirfGlo(9, 34) <> 0, vtDirfGlo(9, 34), vtDirfAux(9, 34))
14100:		oDrf51.DedDp10 = If(vtDirfGlo(10, 34) <> 0, vtDirfGlo(10, 34), vtDirfAux(10, 34))
14105:		oDrf51.DedDp11 = If(vtDirfGlo(11, 34) <> 0, vtDirfGlo(11, 34), vtDirfAux(11, 34))
14110:		oDrf51.DedDp12 = If(vtDirfGlo(12, 34) <> 0, vtDirfGlo(12, 34), vtDirfAux(12, 34))
14115:		oDrf51.DedDp13 = If(vtDirfGlo(13, 34) <> 0, vtDirfGlo(13, 34), vtDirfAux(13, 34))
14120:		dVlr = 0
14125:		For iSeq = 1 To 13
14130:			dVlr = dVlr + If(vtDirfGlo(iSeq, 34) <> 0, vtDirfGlo(iSeq, 34), vtDirfAux(iSeq, 34))
14135:		Next 
14140:		oDrf51.DedDp14 = dVlr
			
14145:		oDrf51.DedPrevOfic01 = vtDirfGlo(1, 35) + vtDirfAux(1, 35)
14150:		oDrf51.DedPrevOfic02 = vtDirfGlo(2, 35) + vtDirfAux(2, 35)
14155:		oDrf51.DedPrevOfic03 = vtDirfGlo(3, 35) + vtDirfAux(3, 35)
14160:		oDrf51.DedPrevOfic04 = vtDirfGlo(4, 35) + vtDirfAux(4, 35)
14165:		oDrf51.DedPrevOfic05 = vtDirfGlo(5, 35) + vtDirfAux(5, 35)
14170:		oDrf51.DedPrevOfic06 = vtDirfGlo(6, 35) + vtDirfAux(6, 35)
14175:		oDrf51.DedPrevOfic07 = vtDirfGlo(7, 35) + vtDirfAux(7, 35)
14180:		oDrf51.DedPrevOfic08 = vtDirfGlo(8, 35) + vtDirfAux(8, 35)
14185:		oDrf51.DedPrevOfic09 = vtDirfGlo(9, 35) + vtDirfAux(9, 35)
14190:		oDrf51.DedPrevOfic10 = vtDirfGlo(10, 35) + vtDirfAux(10, 35)
14195:		oDrf51.DedPrevOfic11 = vtDirfGlo(11, 35) + vtDirfAux(11, 35)
14200:		oDrf51.DedPrevOfic12 = vtDirfGlo(12, 35) + vtDirfAux(12, 35)
14205:		oDrf51.DedPrevOfic13 = vtDirfGlo(13, 35) + vtDirfAux(13, 35)
14210:		oDrf51.DedPrevOfic14 = vtDirfGlo(14, 35) + vtDirfAux(14, 35)
			
14215:		oDrf51.DedPensaoAl01 = vtDirfGlo(1, 36) + vtDirfAux(1, 36)
14220:		oDrf51.DedPensaoAl02 = vtDirfGlo(2, 36) + vtDirfAux(2, 36)
14225:		oDrf51.DedPensaoAl03 = vtDirfGlo(3, 36) + vtDirfAux(3, 36)
14230:		oDrf51.DedPensaoAl04 = vtDirfGlo(4, 36) + vtDirfAux(4, 36)
14235:		oDrf51.DedPensaoAl05 = vtDirfGlo(5, 36) + vtDirfAux(5, 36)
14240:		oDrf51.DedPensaoAl06 = vtDirfGlo(6, 36) + vtDirfAux(6, 36)
14245:		oDrf51.DedPensaoAl07 = vtDirfGlo(7, 36) + vtDirfAux(7, 36)
14250:		oDrf51.DedPensaoAl08 = vtDirfGlo(8, 36) + vtDirfAux(8, 36)
14255:		oDrf51.DedPensaoAl09 = vtDirfGlo(9, 36) + vtDirfAux(9, 36)
14260:		oDrf51.DedPensaoAl10 = vtDirfGlo(10, 36) + vtDirfAux(10, 36)
14265:		oDrf51.DedPensaoAl11 = vtDirfGlo(11, 36) + vtDirfAux(11, 36)
14270:		oDrf51.DedPensaoAl12 = vtDirfGlo(12, 36) + vtDirfAux(12, 36)
14275:		oDrf51.DedPensaoAl13 = vtDirfGlo(13, 36) + vtDirfAux(13, 36)
14280:		oDrf51.DedPensaoAl14 = vtDirfGlo(14, 36) + vtDirfAux(14, 36)
			
14285:		oDrf51.DedPrevPriv01 = vtDirfGlo(1, 37) + vtDirfAux(1, 37)
14290:		oDrf51.DedPrevPriv02 = vtDirfGlo(2, 37) + vtDirfAux(2, 37)
14295:		oDrf51.DedPrevPriv03 = vtDirfGlo(3, 37) + vtDirfAux(3, 37)
14300:		oDrf51.DedPrevPriv04 = vtDirfGlo(4, 37) + vtDirfAux(4, 37)
14305:		oDrf51.DedPrevPriv05 = vtDirfGlo(5, 37) + vtDirfAux(5, 37)
14310:		oDrf51.DedPrevPriv06 = vtDirfGlo(6, 37) + vtDirfAux(6, 37)
14315:		oDrf51.DedPrevPriv07 = vtDirfGlo(7, 37) + vtDirfAux(7, 37)
14320:		oDrf51.DedPrevPriv08 = vtDirfGlo(8, 37) + vtDirfAux(8, 37)
14325:		oDrf51.DedPrevPriv09 = vtDirfGlo(9, 37) + vtDirfAux(9, 37)
14330:		oDrf51.DedPrevPriv10 = vtDirfGlo(10, 37) + vtDirfAux(10, 37)
14335:		oDrf51.DedPrevPriv11 = vtDirfGlo(11, 37) + vtDirfAux(11, 37)
14340:		oDrf51.DedPrevPriv12 = vtDirfGlo(12, 37) + vtDirfAux(12, 37)
14345:		oDrf51.DedPrevPriv13 = vtDirfGlo(13, 37) + vtDirfAux(13, 37)
14350:		oDrf51.DedPrevPriv14 = vtDirfGlo(14, 37) + vtDirfAux(14, 37)
			
14355:		oDrf51.DiariasAjudaCusto01 = 0
14360:		oDrf51.DiariasAjudaCusto02 = 0
14365:		oDrf51.DiariasAjudaCusto03 = 0
14370:		oDrf51.DiariasAjudaCusto04 = 0
14375:		oDrf51.DiariasAjudaCusto05 = 0
14380:		oDrf51.DiariasAjudaCusto06 = 0
14385:		oDrf51.DiariasAjudaCusto07 = 0
14390:		oDrf51.DiariasAjudaCusto08 = 0
14395:		oDrf51.DiariasAjudaCusto09 = 0
14400:		oDrf51.DiariasAjudaCusto10 = 0
14405:		oDrf51.DiariasAjudaCusto11 = 0
14410:		oDrf51.DiariasAjudaCusto12 = 0
14415:		oDrf51.DiariasAjudaCusto13 = 0
14420:		oDrf51.DiariasAjudaCusto14 = 0
			
14425:		oDrf51.IndenRescContrTrab01 = 0
14430:		oDrf51.IndenRescContrTrab02 = 0
14435:		oDrf51.IndenRescContrTrab03 = 0
14440:		oDrf51.IndenRescContrTrab04 = 0
14445:		oDrf51.IndenRescContrTrab05 = 0
14450:		oDrf51.IndenRescContrTrab06 = 0
14455:		oDrf51.IndenRescContrTrab07 = 0
14460:		oDrf51.IndenRescContrTrab08 = 0
14465:		oDrf51.IndenRescContrTrab09 = 0
14470:		oDrf51.IndenRescContrTrab10 = 0
14475:		oDrf51.IndenRescContrTrab11 = 0
14480:		oDrf51.IndenRescContrTrab12 = 0
14485:		oDrf51.IndenRescContrTrab13 = 0
14490:		oDrf51.IndenRescContrTrab14 = 0
			
14495:		oDrf51.AbonoPecuniario01 = 0
14500:		oDrf51.AbonoPecuniario02 = 0
14505:		oDrf51.AbonoPecuniario03 = 0
14510:		oDrf51.AbonoPecuniario04 = 0
14515:		oDrf51.AbonoPecuniario05 = 0
14520:		oDrf51.AbonoPecuniario06 = 0
14525:		oDrf51.AbonoPecuniario07 = 0
14530:		oDrf51.AbonoPecuniario08 = 0
14535:		oDrf51.AbonoPecuniario09 = 0
14540:		oDrf51.AbonoPecuniario10 = 0
14545:		oDrf51.AbonoPecuniario11 = 0
14550:		oDrf51.AbonoPecuniario12 = 0
14555:		oDrf51.AbonoPecuniario13 = 0
14560:		oDrf51.AbonoPecuniario14 = 0
			
14565:		oDrf51.PensaoAposRefor01 = 0
14570:		oDrf51.PensaoAposRefor02 = 0
14575:		oDrf51.PensaoAposRefor03 = 0
14580:		oDrf51.PensaoAposRefor04 = 0
14585:		oDrf51.PensaoAposRefor05 = 0
14590:		oDrf51.PensaoAposRefor06 = 0
14595:		oDrf51.PensaoAposRefor07 = 0
14600:		oDrf51.PensaoAposRefor08 = 0
14605:		oDrf51.PensaoAposRefor09 = 0
14610:		oDrf51.PensaoAposRefor10 = 0
14615:		oDrf51.PensaoAposRefor11 = 0
14620:		oDrf51.PensaoAposRefor12 = 0
14625:		oDrf51.PensaoAposRefor13 = 0
14630:		oDrf51.PensaoAposRefor14 = 0
			
14635:		oDrf51.ParcIsentaAposent01 = 0
14640:		oDrf51.ParcIsentaAposent02 = 0
14645:		oDrf51.ParcIsentaAposent03 = 0
14650:		oDrf51.ParcIsentaAposent04 = 0
14655:		oDrf51.ParcIsentaAposent05 = 0
14660:		oDrf51.ParcIsentaAposent06 = 0
14665:		oDrf51.ParcIsentaAposent07 = 0
14670:		oDrf51.ParcIsentaAposent08 = 0
14675:		oDrf51.ParcIsentaAposent09 = 0
14680:		oDrf51.ParcIsentaAposent10 = 0
14685:		oDrf51.ParcIsentaAposent11 = 0
14690:		oDrf51.ParcIsentaAposent12 = 0
14695:		oDrf51.ParcIsentaAposent13 = 0
14700:		oDrf51.ParcIsentaAposent14 = 0
			
14705:		oDrf51.LucrosDividPagos1996 = 0
14710:		oDrf51.VlrPagTitualSocioEPP = 0
			
14715:		oDrf51.OutrRendIsentosDenom = ""
			
14720:		oDrf51.OutrRendIsentos01 = 0
14725:		oDrf51.OutrRendIsentos02 = 0
14730:		oDrf51.OutrRendIsentos03 = 0
14735:		oDrf51.OutrRendIsentos04 = 0
14740:		oDrf51.OutrRendIsentos05 = 0
14745:		oDrf51.OutrRendIsentos06 = 0
14750:		oDrf51.OutrRendIsentos07 = 0
14755:		oDrf51.OutrRendIsentos08 = 0
14760:		oDrf51.OutrRendIsentos09 = 0
14765:		oDrf51.OutrRendIsentos10 = 0
14770:		oDrf51.OutrRendIsentos11 = 0
14775:		oDrf51.OutrRendIsentos12 = 0
14780:		oDrf51.OutrRendIsentos13 = 0
14785:		oDrf51.OutrRendIsentos14 = 0
			
14790:		oDrf51.MedicoResidente01 = 0
14795:		oDrf51.MedicoResidente02 = 0
14800:		oDrf51.MedicoResidente03 = 0
14805:		oDrf51.MedicoResidente04 = 0
14810:		oDrf51.MedicoResidente05 = 0
14815:		oDrf51.MedicoResidente06 = 0
14820:		oDrf51.MedicoResidente07 = 0
14825:		oDrf51.MedicoResidente08 = 0
14830:		oDrf51.MedicoResidente09 = 0
14835:		oDrf51.MedicoResidente10 = 0
14840:		oDrf51.MedicoResidente11 = 0
14845:		oDrf51.MedicoResidente12 = 0
14850:		oDrf51.MedicoResidente13 = 0
14855:		oDrf51.MedicoResidente14 = 0
			
14860:		oDrf51.VoluntarioFifa01 = 0
14865:		oDrf51.VoluntarioFifa02 = 0
14870:		oDrf51.VoluntarioFifa03 = 0
14875:		oDrf51.VoluntarioFifa04 = 0
14880:		oDrf51.VoluntarioFifa05 = 0
14885:		oDrf51.VoluntarioFifa06 = 0
14890:		oDrf51.VoluntarioFifa07 = 0
14895:		oDrf51.VoluntarioFifa08 = 0
14900:		oDrf51.VoluntarioFifa09 = 0
14905:		oDrf51.VoluntarioFifa10 = 0
14910:		oDrf51.VoluntarioFifa11 = 0
14915:		oDrf51.VoluntarioFifa12 = 0
14920:		oDrf51.VoluntarioFifa13 = 0
14925:		oDrf51.VoluntarioFifa14 = 0
			
14930:		iRet = oDrf51.BuscaChave()
			
14935:		oDrf51.Salva(1)
			
			' Gravando Dependentes Pensao Alimenticias PLR
14940:		If oDrf51.DedPensaoAl14 <> 0 Then
				' Verificando se há mais de um dependente para pensão
14945:			iNroRegs = 0
14950:			Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
14955:			Sql = Sql & " AND depBenefPenJudic = 1"
14960:			rAux5 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
14965:			iNroRegs = 0 & rAux5.Fields("c").Value
				' This branch is reached only when the "3562" total, vtDirfGlo(14, 31) +
				' vtDirfAux(14, 31), is above zero and the record just saved has a non-zero
				' DedPensaoAl14. That value is built from column 36, not column 6. The count query
				' is the same one used for the codRetAnt record, so both passes see the same set
				' of dependents. Its result again picks between a plain copy (exactly 1) and
				' sMoveDepPaPLRDef (more than 1). The recordset is closed before rAux5 is
				' reassigned.
				rAux5.Close()
				
14970:			Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
14975:			Sql = Sql & " AND depBenefPenJudic = 1"
14980:			Sql = Sql & " ORDER BY depNroDepend ASC"
14985:			rAux5 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
				
14990:			If rAux5.EOF Then
14995:				iRet = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
15000:				fGravaRegDirf = True
					' Here no flagged dependent exists. Unlike the codRetAnt pass, which jumps
					' ahead, this pass returns at once, with fGravaRegDirf already set to True. So
					' the caller sees success, and the only trace of the problem is the occurrence
					' written by fGravaOccorDepPAlim. The "3562" main record has already been
					' saved by this point, so only the TpDet 2 detail records are left unwritten.
					' The recordset is closed first because Exit Function skips the Close after
					' the loop.
					rAux5.Close()
15005:				Exit Function
15010:			End If
15015:			dVlrDep = 0
15020:			Do While rAux5.EOF = False
15025:				If IsDBNull(rAux5.Fields("depIdDep1").Value) = True Then
15030:					iIdSubGrupo = 0
15035:				Else
15040:					iIdSubGrupo = rAux5.Fields("depIdDep1").Value
15045:				End If
					
15050:				If iNroRegs > 1 And iIdSubGrupo = 0 Then
15055:					iRet = fGravaOccorDepPAlim("Há dependente para pensão sobre PLR sem indicação de subgrupo. Nro. Dep.: " & rAux5.Fields("depNroDepend").Value)
15060:					fGravaRegDirf = True
						' With two or more dependents, the first one whose depIdDep1 is Null ends
						' the function early and still returns True. Detail records with TpDet 2
						' that were already saved for dependents earlier in depNroDepend order are
						' kept. Later dependents are not touched, and the total comparison does
						' not run. For example, with dependents 1 (subgroup 5), 2 (Null) and 3
						' (subgroup 7), only dependent 1 is rewritten. The open recordset has to
						' be closed here, since Exit Function skips the Close after the loop.
						rAux5.Close()
15065:					Exit Function
15070:				End If
					
15075:				oDrfDet.CodEmpresa = sCodEmp
15080:				oDrfDet.NroFilial = filialAnt
15085:				oDrfDet.CodRetencao = "3562"
					
15090:				If pTpPess = 1 Then
15095:					oDrfDet.Identificacao = identifAnt
15100:				Else
15105:					oDrfDet.Identificacao = identifAnt
15110:				End If
					
15115:				oDrfDet.TpDet = 2
15120:				oDrfDet.NrRRA = 0
15125:				oDrfDet.NrOcr = rAux5.Fields("depNroDepend").Value
15130:				oDrfDet.TotalSet = False
15135:				oDrfDet.MontaSet()
					
15140:				If oDrfDet.Retorno = 0 Then
						' Se já existir, verificar se há mais de um beneficiário de pensão
						' alimentícia, havendo uma apenas, excluir, para ser remontado
						' pois o tabelamento de pessoas irá acumular o valor,
						' dando um valor errado nas Declarações da pessoa
15145:					If iNroRegs = 1 Then
15150:						vtDirfAux(1, 133) = oDrfDet.RTPA01
15155:						vtDirfAux(2, 133) = oDrfDet.RTPA02
15160:						vtDirfAux(3, 133) = oDrfDet.RTPA03
15165:						vtDirfAux(4, 133) = oDrfDet.RTPA04
15170:						vtDirfAux(5, 133) = oDrfDet.RTPA05
15175:						vtDirfAux(6, 133) = oDrfDet.RTPA06
15180:						vtDirfAux(7, 133) = oDrfDet.RTPA07
15185:						vtDirfAux(8, 133) = oDrfDet.RTPA08
15190:						vtDirfAux(9, 133) = oDrfDet.RTPA09
15195:						vtDirfAux(10, 133) = oDrfDet.RTPA10
15200:						vtDirfAux(11, 133) = oDrfDet.RTPA11
15205:						vtDirfAux(12, 133) = oDrfDet.RTPA12
15210:						vtDirfAux(13, 133) = oDrfDet.RTPA13
15215:						vtDirfAux(14, 133) = oDrfDet.RTPA14
15220:					Else
15225:						sMoveDepPaPLRAux()
15230:					End If
15235:					oDrfDet.Exclui(1)
15240:				End If
					
15245:				oDrfDet.CodEmpresa = sCodEmp
15250:				oDrfDet.NroFilial = filialAnt
15255:				oDrfDet.CodRetencao = "3562"
15260:				oDrfDet.TipoPessoa = pTpPess
					
15265:				If pTpPess = 1 Then
15270:					oDrfDet.Identificacao = identifAnt
15275:				Else
15280:					oDrfDet.Identificacao = identifAnt
15285:				End If
					
15290:				oDrfDet.TpDet = 2
15295:				oDrfDet.NrRRA = 0
15300:				oDrfDet.NrOcr = rAux5.Fields("depNroDepend").Value
					
15305:				oDrfDet.CodPessoa = codPesAnt
15310:				oDrfDet.NomeBenef = nomeAnt
15315:				oDrfDet.NroMatrExterno = matrExtAnt
15320:				oDrfDet.DepCPF = "" & rAux5.Fields("depCPFNumeroDigito").Value
15325:				oDrfDet.NomeBenef = "" & rAux5.Fields("depNomeDepend").Value
15330:				oDrfDet.DepDtNascto = "" & rAux5.Fields("depDataNascDep").Value
15335:				oDrfDet.DepRelacao = CR77Lib.oModObj.CR_f77RelDependDIRF(rAux5.Fields("depCodPessoa").Value, rAux5.Fields("depNroDepend").Value)
					
15340:				If iNroRegs = 1 Then
						' Pensão sobre PLR
15345:					oDrfDet.RTPA01 = oDrf51.DedPensaoAl01
15350:					oDrfDet.RTPA02 = oDrf51.DedPensaoAl02
15355:					oDrfDet.RTPA03 = oDrf51.DedPensaoAl03
15360:					oDrfDet.RTPA04 = oDrf51.DedPensaoAl04
15365:					oDrfDet.RTPA05 = oDrf51.DedPensaoAl05
15370:					oDrfDet.RTPA06 = oDrf51.DedPensaoAl06
15375:					oDrfDet.RTPA07 = oDrf51.DedPensaoAl07
15380:					oDrfDet.RTPA08 = oDrf51.DedPensaoAl08
15385:					oDrfDet.RTPA09 = oDrf51.DedPensaoAl09
15390:					oDrfDet.RTPA10 = oDrf51.DedPensaoAl10
15395:					oDrfDet.RTPA11 = oDrf51.DedPensaoAl11
15400:					oDrfDet.RTPA12 = oDrf51.DedPensaoAl12
15405:					oDrfDet.RTPA13 = oDrf51.DedPensaoAl13
15410:					oDrfDet.RTPA14 = oDrf51.DedPensaoAl14
15415:					dVlrDep = dVlrDep + oDrf51.DedPensaoAl14
15420:				Else
15425:					sMoveDepPaPLRDef()
15430:					dVlrDep = dVlrDep + oDrfDet.RTPA14
15435:				End If
					
15440:				iRet = oDrfDet.BuscaChave()
					
15445:				oDrfDet.Salva(1)
					
15450:				rAux5.MoveNext()
15455:			Loop 
				' Closed after the last PLR dependent is saved. The closing check then compares
				' the "3562" record's DedPensaoAl14 with dVlrDep, the sum of the RTPA14 values
				' written under TpDet 2. A difference, for example 800 total against 500 + 250 =
				' 750, is only recorded through fGravaOccorDepPAlim. The function then goes on to
				' release oDrf51 and returns True. The comparison is an exact equality test on
				' Double values, so any fractional rounding difference in the split also counts as
				' a mismatch.
				rAux5.Close()
				
15460:			If oDrf51.DedPensaoAl14 <> dVlrDep Then
15465:				iRet = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia PLR por dependente não confere com o valor total assinalado")
15470:			End If
15475:		End If
15480:	End If
		
15485:	oDrf51 = Nothing
		
15490:	fGravaRegDirf = True
		
15495:	Exit Function
		
' Erl is the last numbered label reached, so the message names the step that failed, and
' NROLINHAERRO keeps the same number.
L0:		NROLINHAERRO = Erl
15505:	CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & oDrf.NroFilial & " Matr.: " & oDrf.NroMatrExterno & " Linha: " & Erl)
15515:	fGravaRegDirf = False
	End Function
End Class
