Partial Class f76Dirf2015RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Writes the regular entry, the complementary bonus entry and the RRA entries of one person,
    ''' merging each with what is already stored. Returns True when every step completes, and False
    ''' after the error is reported.
    ''' </summary>
    Public Function fGravaRegDirf(ByVal pTpPess As Short) As Boolean

        ' Any runtime error jumps to TrataErro. Records that went through Exclui or Salva before
        ' the error stay as they are, because this handler does not undo them.
        On Error GoTo TrataErro

        ' Local handle for the regular entry and the bonus entry. It is taken from oDrf below, and
        ' every lookup, delete and save in those two parts goes through it. Each part therefore
        ' sets its key fields again before MontaSet or Salva, because the object still holds
        ' whatever the previous step left on it.
        Dim oDirf As oDirf2011
        ' Row counter for the clearing loops (1 to 14) and the dependent-deduction sums (1 to 13).
        ' In the RRA part it is also the slot number, from 0 to 9, which picks the vtDirfRRA and
        ' vtDirfRRAAux entry and the column inside each block of ten.
        Dim iIndex As Short
        ' Running total used to rebuild row 14 of the dependent deductions. It is set to zero
        ' before each of its three sums, so one entry's total never carries into the next.
        Dim dVlrTReceb As Double
        ' Column counter for the clearing loops, which run to 120. It is also the month counter
        ' for the search over column 34 of vtDirfGlo in the bonus part.
        Dim iIndex2 As Short
        ' Used only to zero the column 34 months that come after the first positive month found by
        ' the search.
        Dim iIndex3 As Short

        ' From here on, the regular and bonus parts work on the object held in oDrf. The key
        ' fields assigned below are what MontaSet, Exclui and Salva act on, so the order of
        ' assignment and call matters.
        oDirf = oDrf

        'verificação p/ saber se já existe registro com o 13Sal.
        oDirf.CodEmpresa = sCodEmp
        ' The lookup key is company, branch, retention code and identification only. The person
        ' type, code, name and registration are not set until the write below.
        oDirf.NroFilial = filialAnt
        ' The regular entry takes its retention code from codRetAnt. The bonus part and the RRA
        ' part both use fixed codes instead.
        oDirf.CodRetencao = codRetAnt
        oDirf.Identificacao = identifAnt
        ' Each of the three lookups in this function starts with TotalSet = False followed by
        ' MontaSet, and reads Retorno right after.
        oDirf.TotalSet = False
        oDirf.MontaSet()
        ' Retorno 0 is taken as a matching stored record. Every field is copied into vtDirfAux
        ' before FechaSetDirf and Exclui, because after that the stored amounts exist only in the
        ' array and are merged back when the entry is written below.
        If oDirf.Retorno = 0 Then
            ' When no stored record matches, this block is skipped and vtDirfAux keeps what it
            ' held on entry, and the sums below treat those values as the stored side. The two
            ' clears later in this function leave columns 1 to 37 at zero when it returns True.
            ' The next call therefore starts with a zero stored side, as long as nothing else
            ' writes those columns in between.
            vtDirfAux(1, 1) = oDirf.Rend01
            vtDirfAux(2, 1) = oDirf.Rend02
            vtDirfAux(3, 1) = oDirf.Rend03
            vtDirfAux(4, 1) = oDirf.Rend04
            vtDirfAux(5, 1) = oDirf.Rend05
            vtDirfAux(6, 1) = oDirf.Rend06
            vtDirfAux(7, 1) = oDirf.Rend07
            vtDirfAux(8, 1) = oDirf.Rend08
            vtDirfAux(9, 1) = oDirf.Rend09
            vtDirfAux(10, 1) = oDirf.Rend10
            vtDirfAux(11, 1) = oDirf.Rend11
            vtDirfAux(12, 1) = oDirf.Rend12
            vtDirfAux(13, 1) = oDirf.Rend13
            vtDirfAux(14, 1) = oDirf.Rend14
            vtDirfAux(1, 2) = oDirf.Ded01
            vtDirfAux(2, 2) = oDirf.Ded02
            vtDirfAux(3, 2) = oDirf.Ded03
            vtDirfAux(4, 2) = oDirf.Ded04
            vtDirfAux(5, 2) = oDirf.Ded05
            vtDirfAux(6, 2) = oDirf.Ded06
            vtDirfAux(7, 2) = oDirf.Ded07
            vtDirfAux(8, 2) = oDirf.Ded08
            vtDirfAux(9, 2) = oDirf.Ded09
            vtDirfAux(10, 2) = oDirf.Ded10
            vtDirfAux(11, 2) = oDirf.Ded11
            vtDirfAux(12, 2) = oDirf.Ded12
            vtDirfAux(13, 2) = oDirf.Ded13
            vtDirfAux(14, 2) = oDirf.Ded14
            vtDirfAux(1, 3) = oDirf.IR01
            vtDirfAux(2, 3) = oDirf.IR02
            vtDirfAux(3, 3) = oDirf.IR03
            vtDirfAux(4, 3) = oDirf.IR04
            vtDirfAux(5, 3) = oDirf.IR05
            vtDirfAux(6, 3) = oDirf.IR06
            vtDirfAux(7, 3) = oDirf.IR07
            vtDirfAux(8, 3) = oDirf.IR08
            vtDirfAux(9, 3) = oDirf.IR09
            vtDirfAux(10, 3) = oDirf.IR10
            vtDirfAux(11, 3) = oDirf.IR11
            vtDirfAux(12, 3) = oDirf.IR12
            vtDirfAux(13, 3) = oDirf.IR13
            vtDirfAux(14, 3) = oDirf.IR14
            vtDirfAux(1, 4) = oDirf.DedDp01
            vtDirfAux(2, 4) = oDirf.DedDp02
            vtDirfAux(3, 4) = oDirf.DedDp03
            vtDirfAux(4, 4) = oDirf.DedDp04
            vtDirfAux(5, 4) = oDirf.DedDp05
            vtDirfAux(6, 4) = oDirf.DedDp06
            vtDirfAux(7, 4) = oDirf.DedDp07
            vtDirfAux(8, 4) = oDirf.DedDp08
            vtDirfAux(9, 4) = oDirf.DedDp09
            vtDirfAux(10, 4) = oDirf.DedDp10
            vtDirfAux(11, 4) = oDirf.DedDp11
            vtDirfAux(12, 4) = oDirf.DedDp12
            vtDirfAux(13, 4) = oDirf.DedDp13
            vtDirfAux(14, 4) = oDirf.DedDp14
            vtDirfAux(1, 5) = oDirf.DedPrevOfic01
            vtDirfAux(2, 5) = oDirf.DedPrevOfic02
            vtDirfAux(3, 5) = oDirf.DedPrevOfic03
            vtDirfAux(4, 5) = oDirf.DedPrevOfic04
            vtDirfAux(5, 5) = oDirf.DedPrevOfic05
            vtDirfAux(6, 5) = oDirf.DedPrevOfic06
            vtDirfAux(7, 5) = oDirf.DedPrevOfic07
            vtDirfAux(8, 5) = oDirf.DedPrevOfic08
            vtDirfAux(9, 5) = oDirf.DedPrevOfic09
            vtDirfAux(10, 5) = oDirf.DedPrevOfic10
            vtDirfAux(11, 5) = oDirf.DedPrevOfic11
            vtDirfAux(12, 5) = oDirf.DedPrevOfic12
            vtDirfAux(13, 5) = oDirf.DedPrevOfic13
            vtDirfAux(14, 5) = oDirf.DedPrevOfic14
            vtDirfAux(1, 6) = oDirf.DedPensaoAl01
            vtDirfAux(2, 6) = oDirf.DedPensaoAl02
            vtDirfAux(3, 6) = oDirf.DedPensaoAl03
            vtDirfAux(4, 6) = oDirf.DedPensaoAl04
            vtDirfAux(5, 6) = oDirf.DedPensaoAl05
            vtDirfAux(6, 6) = oDirf.DedPensaoAl06
            vtDirfAux(7, 6) = oDirf.DedPensaoAl07
            vtDirfAux(8, 6) = oDirf.DedPensaoAl08
            vtDirfAux(9, 6) = oDirf.DedPensaoAl09
            vtDirfAux(10, 6) = oDirf.DedPensaoAl10
            vtDirfAux(11, 6) = oDirf.DedPensaoAl11
            vtDirfAux(12, 6) = oDirf.DedPensaoAl12
            vtDirfAux(13, 6) = oDirf.DedPensaoAl13
            vtDirfAux(14, 6) = oDirf.DedPensaoAl14
            vtDirfAux(1, 7) = oDirf.DedPrevPriv01
            vtDirfAux(2, 7) = oDirf.DedPrevPriv02
            vtDirfAux(3, 7) = oDirf.DedPrevPriv03
            vtDirfAux(4, 7) = oDirf.DedPrevPriv04
            vtDirfAux(5, 7) = oDirf.DedPrevPriv05
            vtDirfAux(6, 7) = oDirf.DedPrevPriv06
            vtDirfAux(7, 7) = oDirf.DedPrevPriv07
            vtDirfAux(8, 7) = oDirf.DedPrevPriv08
            vtDirfAux(9, 7) = oDirf.DedPrevPriv09
            vtDirfAux(10, 7) = oDirf.DedPrevPriv10
            vtDirfAux(11, 7) = oDirf.DedPrevPriv11
            vtDirfAux(12, 7) = oDirf.DedPrevPriv12
            vtDirfAux(13, 7) = oDirf.DedPrevPriv13
            vtDirfAux(14, 7) = oDirf.DedPrevPriv14
            vtDirfAux(1, 21) = oDirf.DiariasAjudaCusto01
            vtDirfAux(2, 21) = oDirf.DiariasAjudaCusto02
            vtDirfAux(3, 21) = oDirf.DiariasAjudaCusto03
            vtDirfAux(4, 21) = oDirf.DiariasAjudaCusto04
            vtDirfAux(5, 21) = oDirf.DiariasAjudaCusto05
            vtDirfAux(6, 21) = oDirf.DiariasAjudaCusto06
            vtDirfAux(7, 21) = oDirf.DiariasAjudaCusto07
            vtDirfAux(8, 21) = oDirf.DiariasAjudaCusto08
            vtDirfAux(9, 21) = oDirf.DiariasAjudaCusto09
            vtDirfAux(10, 21) = oDirf.DiariasAjudaCusto10
            vtDirfAux(11, 21) = oDirf.DiariasAjudaCusto11
            vtDirfAux(12, 21) = oDirf.DiariasAjudaCusto12
            vtDirfAux(13, 21) = oDirf.DiariasAjudaCusto13
            vtDirfAux(14, 21) = oDirf.DiariasAjudaCusto14
            vtDirfAux(1, 22) = oDirf.IndenRescContrTrab01
            vtDirfAux(2, 22) = oDirf.IndenRescContrTrab02
            vtDirfAux(3, 22) = oDirf.IndenRescContrTrab03
            vtDirfAux(4, 22) = oDirf.IndenRescContrTrab04
            vtDirfAux(5, 22) = oDirf.IndenRescContrTrab05
            vtDirfAux(6, 22) = oDirf.IndenRescContrTrab06
            vtDirfAux(7, 22) = oDirf.IndenRescContrTrab07
            vtDirfAux(8, 22) = oDirf.IndenRescContrTrab08
            vtDirfAux(9, 22) = oDirf.IndenRescContrTrab09
            vtDirfAux(10, 22) = oDirf.IndenRescContrTrab10
            vtDirfAux(11, 22) = oDirf.IndenRescContrTrab11
            vtDirfAux(12, 22) = oDirf.IndenRescContrTrab12
            vtDirfAux(13, 22) = oDirf.IndenRescContrTrab13
            vtDirfAux(14, 22) = oDirf.IndenRescContrTrab14
            vtDirfAux(1, 23) = oDirf.AbonoPecuniario01
            vtDirfAux(2, 23) = oDirf.AbonoPecuniario02
            vtDirfAux(3, 23) = oDirf.AbonoPecuniario03
            vtDirfAux(4, 23) = oDirf.AbonoPecuniario04
            vtDirfAux(5, 23) = oDirf.AbonoPecuniario05
            vtDirfAux(6, 23) = oDirf.AbonoPecuniario06
            vtDirfAux(7, 23) = oDirf.AbonoPecuniario07
            vtDirfAux(8, 23) = oDirf.AbonoPecuniario08
            vtDirfAux(9, 23) = oDirf.AbonoPecuniario09
            vtDirfAux(10, 23) = oDirf.AbonoPecuniario10
            vtDirfAux(11, 23) = oDirf.AbonoPecuniario11
            vtDirfAux(12, 23) = oDirf.AbonoPecuniario12
            vtDirfAux(13, 23) = oDirf.AbonoPecuniario13
            vtDirfAux(14, 23) = oDirf.AbonoPecuniario14
            vtDirfAux(1, 24) = oDirf.PensaoAposRefor01
            vtDirfAux(2, 24) = oDirf.PensaoAposRefor02
            vtDirfAux(3, 24) = oDirf.PensaoAposRefor03
            vtDirfAux(4, 24) = oDirf.PensaoAposRefor04
            vtDirfAux(5, 24) = oDirf.PensaoAposRefor05
            vtDirfAux(6, 24) = oDirf.PensaoAposRefor06
            vtDirfAux(7, 24) = oDirf.PensaoAposRefor07
            vtDirfAux(8, 24) = oDirf.PensaoAposRefor08
            vtDirfAux(9, 24) = oDirf.PensaoAposRefor09
            vtDirfAux(10, 24) = oDirf.PensaoAposRefor10
            vtDirfAux(11, 24) = oDirf.PensaoAposRefor11
            vtDirfAux(12, 24) = oDirf.PensaoAposRefor12
            vtDirfAux(13, 24) = oDirf.PensaoAposRefor13
            vtDirfAux(14, 24) = oDirf.PensaoAposRefor14
            vtDirfAux(1, 25) = oDirf.ParcIsentaAposent01
            vtDirfAux(2, 25) = oDirf.ParcIsentaAposent02
            vtDirfAux(3, 25) = oDirf.ParcIsentaAposent03
            vtDirfAux(4, 25) = oDirf.ParcIsentaAposent04
            vtDirfAux(5, 25) = oDirf.ParcIsentaAposent05
            vtDirfAux(6, 25) = oDirf.ParcIsentaAposent06
            vtDirfAux(7, 25) = oDirf.ParcIsentaAposent07
            vtDirfAux(8, 25) = oDirf.ParcIsentaAposent08
            vtDirfAux(9, 25) = oDirf.ParcIsentaAposent09
            vtDirfAux(10, 25) = oDirf.ParcIsentaAposent10
            vtDirfAux(11, 25) = oDirf.ParcIsentaAposent11
            vtDirfAux(12, 25) = oDirf.ParcIsentaAposent12
            vtDirfAux(13, 25) = oDirf.ParcIsentaAposent13
            vtDirfAux(14, 25) = oDirf.ParcIsentaAposent14
            ' These two groups have only row 14, a single yearly value, and no monthly rows.
            vtDirfAux(14, 26) = oDirf.LucrosDividPagos1996
            vtDirfAux(14, 27) = oDirf.VlrPagTitualSocioEPP
            vtDirfAux(1, 28) = oDirf.OutrRendIsentos01
            vtDirfAux(2, 28) = oDirf.OutrRendIsentos02
            vtDirfAux(3, 28) = oDirf.OutrRendIsentos03
            vtDirfAux(4, 28) = oDirf.OutrRendIsentos04
            vtDirfAux(5, 28) = oDirf.OutrRendIsentos05
            vtDirfAux(6, 28) = oDirf.OutrRendIsentos06
            vtDirfAux(7, 28) = oDirf.OutrRendIsentos07
            vtDirfAux(8, 28) = oDirf.OutrRendIsentos08
            vtDirfAux(9, 28) = oDirf.OutrRendIsentos09
            vtDirfAux(10, 28) = oDirf.OutrRendIsentos10
            vtDirfAux(11, 28) = oDirf.OutrRendIsentos11
            vtDirfAux(12, 28) = oDirf.OutrRendIsentos12
            vtDirfAux(13, 28) = oDirf.OutrRendIsentos13
            vtDirfAux(14, 28) = oDirf.OutrRendIsentos14
            vtDirfAux(1, 29) = oDirf.MedicoResidente01
            vtDirfAux(2, 29) = oDirf.MedicoResidente02
            vtDirfAux(3, 29) = oDirf.MedicoResidente03
            vtDirfAux(4, 29) = oDirf.MedicoResidente04
            vtDirfAux(5, 29) = oDirf.MedicoResidente05
            vtDirfAux(6, 29) = oDirf.MedicoResidente06
            vtDirfAux(7, 29) = oDirf.MedicoResidente07
            vtDirfAux(8, 29) = oDirf.MedicoResidente08
            vtDirfAux(9, 29) = oDirf.MedicoResidente09
            vtDirfAux(10, 29) = oDirf.MedicoResidente10
            vtDirfAux(11, 29) = oDirf.MedicoResidente11
            vtDirfAux(12, 29) = oDirf.MedicoResidente12
            vtDirfAux(13, 29) = oDirf.MedicoResidente13
            vtDirfAux(14, 29) = oDirf.MedicoResidente14
            vtDirfAux(1, 30) = oDirf.VoluntarioFifa01
            vtDirfAux(2, 30) = oDirf.VoluntarioFifa02
            vtDirfAux(3, 30) = oDirf.VoluntarioFifa03
            vtDirfAux(4, 30) = oDirf.VoluntarioFifa04
            vtDirfAux(5, 30) = oDirf.VoluntarioFifa05
            vtDirfAux(6, 30) = oDirf.VoluntarioFifa06
            vtDirfAux(7, 30) = oDirf.VoluntarioFifa07
            vtDirfAux(8, 30) = oDirf.VoluntarioFifa08
            vtDirfAux(9, 30) = oDirf.VoluntarioFifa09
            vtDirfAux(10, 30) = oDirf.VoluntarioFifa10
            vtDirfAux(11, 30) = oDirf.VoluntarioFifa11
            vtDirfAux(12, 30) = oDirf.VoluntarioFifa12
            vtDirfAux(13, 30) = oDirf.VoluntarioFifa13
            vtDirfAux(14, 30) = oDirf.VoluntarioFifa14
            ' The set is closed and the stored record removed, with the lookup key still on oDirf,
            ' before any new amount is assigned. From this point until Salva succeeds, the stored
            ' amounts exist only in columns 1 to 30 of vtDirfAux.
            oDirf.FechaSetDirf()
            oDirf.Exclui(1)
        End If

        'grava registro do 13Sal.
        oDirf.CodEmpresa = sCodEmp
        ' The write repeats the lookup key and adds the person type from pTpPess and the code,
        ' name and registration from codPesAnt, nomeAnt and matrExtAnt. The saved entry therefore
        ' replaces the one just removed under the same key.
        oDirf.NroFilial = filialAnt
        oDirf.CodRetencao = codRetAnt
        ' pTpPess is the only parameter. Its value is written unchanged onto the regular entry,
        ' the bonus entry and each RRA slot.
        oDirf.TipoPessoa = pTpPess
        oDirf.Identificacao = identifAnt
        oDirf.CodPessoa = codPesAnt
        oDirf.NomeBenef = nomeAnt
        oDirf.NroMatrExterno = matrExtAnt
        ' When chkExigSusp is checked, the computed income comes from vtDirfGlo column 11 instead
        ' of column 1. The stored side always comes from vtDirfAux column 1. Only income,
        ' dependent deductions (column 14) and alimony (column 16) switch columns this way.
        If chkExigSusp.Value = 0 Then
            ' Each month is computed plus stored. For example, vtDirfGlo(1, 1) = 1000 and
            ' vtDirfAux(1, 1) = 500 give Rend01 = 1500. A month that is zero on one side simply
            ' keeps the other side's amount.
            oDirf.Rend01 = vtDirfGlo(1, 1) + vtDirfAux(1, 1)
            oDirf.Rend02 = vtDirfGlo(2, 1) + vtDirfAux(2, 1)
            oDirf.Rend03 = vtDirfGlo(3, 1) + vtDirfAux(3, 1)
            oDirf.Rend04 = vtDirfGlo(4, 1) + vtDirfAux(4, 1)
            oDirf.Rend05 = vtDirfGlo(5, 1) + vtDirfAux(5, 1)
            oDirf.Rend06 = vtDirfGlo(6, 1) + vtDirfAux(6, 1)
            oDirf.Rend07 = vtDirfGlo(7, 1) + vtDirfAux(7, 1)
            oDirf.Rend08 = vtDirfGlo(8, 1) + vtDirfAux(8, 1)
            oDirf.Rend09 = vtDirfGlo(9, 1) + vtDirfAux(9, 1)
            oDirf.Rend10 = vtDirfGlo(10, 1) + vtDirfAux(10, 1)
            oDirf.Rend11 = vtDirfGlo(11, 1) + vtDirfAux(11, 1)
            oDirf.Rend12 = vtDirfGlo(12, 1) + vtDirfAux(12, 1)
            oDirf.Rend13 = vtDirfGlo(13, 1) + vtDirfAux(13, 1)
            ' Row 14 is summed directly rather than rebuilt from the months. A computed total of
            ' 12000 and a stored total of 6000 give Rend14 = 18000, whatever Rend01 to Rend13 add
            ' up to.
            oDirf.Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
        Else
            ' With the box checked, vtDirfGlo column 1 is not read at all. vtDirfGlo(1, 11) = 800
            ' and vtDirfAux(1, 1) = 200 give Rend01 = 1000, whatever vtDirfGlo(1, 1) holds.
            oDirf.Rend01 = vtDirfGlo(1, 11) + vtDirfAux(1, 1)
            oDirf.Rend02 = vtDirfGlo(2, 11) + vtDirfAux(2, 1)
            oDirf.Rend03 = vtDirfGlo(3, 11) + vtDirfAux(3, 1)
            oDirf.Rend04 = vtDirfGlo(4, 11) + vtDirfAux(4, 1)
            oDirf.Rend05 = vtDirfGlo(5, 11) + vtDirfAux(5, 1)
            oDirf.Rend06 = vtDirfGlo(6, 11) + vtDirfAux(6, 1)
            oDirf.Rend07 = vtDirfGlo(7, 11) + vtDirfAux(7, 1)
            oDirf.Rend08 = vtDirfGlo(8, 11) + vtDirfAux(8, 1)
            oDirf.Rend09 = vtDirfGlo(9, 11) + vtDirfAux(9, 1)
            oDirf.Rend10 = vtDirfGlo(10, 11) + vtDirfAux(10, 1)
            oDirf.Rend11 = vtDirfGlo(11, 11) + vtDirfAux(11, 1)
            oDirf.Rend12 = vtDirfGlo(12, 11) + vtDirfAux(12, 1)
            oDirf.Rend13 = vtDirfGlo(13, 11) + vtDirfAux(13, 1)
            ' In this branch the yearly total also comes from column 11, as vtDirfGlo(14, 11) plus
            ' the stored total in vtDirfAux(14, 1).
            oDirf.Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
        End If
        ' Deductions and withheld tax always use columns 2 and 3 of both arrays, whatever the
        ' state of chkExigSusp.
        oDirf.Ded01 = vtDirfGlo(1, 2) + vtDirfAux(1, 2)
        ' Deductions are summed month by month in column 2. A computed 75 and a stored 25 give
        ' Ded02 = 100.
        oDirf.Ded02 = vtDirfGlo(2, 2) + vtDirfAux(2, 2)
        oDirf.Ded03 = vtDirfGlo(3, 2) + vtDirfAux(3, 2)
        oDirf.Ded04 = vtDirfGlo(4, 2) + vtDirfAux(4, 2)
        oDirf.Ded05 = vtDirfGlo(5, 2) + vtDirfAux(5, 2)
        oDirf.Ded06 = vtDirfGlo(6, 2) + vtDirfAux(6, 2)
        oDirf.Ded07 = vtDirfGlo(7, 2) + vtDirfAux(7, 2)
        oDirf.Ded08 = vtDirfGlo(8, 2) + vtDirfAux(8, 2)
        oDirf.Ded09 = vtDirfGlo(9, 2) + vtDirfAux(9, 2)
        oDirf.Ded10 = vtDirfGlo(10, 2) + vtDirfAux(10, 2)
        oDirf.Ded11 = vtDirfGlo(11, 2) + vtDirfAux(11, 2)
        oDirf.Ded12 = vtDirfGlo(12, 2) + vtDirfAux(12, 2)
        oDirf.Ded13 = vtDirfGlo(13, 2) + vtDirfAux(13, 2)
        ' The deduction total in row 14 is the sum of the two row 14 values, not a sum of Ded01 to
        ' Ded13.
        oDirf.Ded14 = vtDirfGlo(14, 2) + vtDirfAux(14, 2)
        ' Withheld tax is summed in column 3. A computed 120 and a stored 30 give IR01 = 150.
        oDirf.IR01 = vtDirfGlo(1, 3) + vtDirfAux(1, 3)
        oDirf.IR02 = vtDirfGlo(2, 3) + vtDirfAux(2, 3)
        oDirf.IR03 = vtDirfGlo(3, 3) + vtDirfAux(3, 3)
        oDirf.IR04 = vtDirfGlo(4, 3) + vtDirfAux(4, 3)
        oDirf.IR05 = vtDirfGlo(5, 3) + vtDirfAux(5, 3)
        oDirf.IR06 = vtDirfGlo(6, 3) + vtDirfAux(6, 3)
        oDirf.IR07 = vtDirfGlo(7, 3) + vtDirfAux(7, 3)
        oDirf.IR08 = vtDirfGlo(8, 3) + vtDirfAux(8, 3)
        oDirf.IR09 = vtDirfGlo(9, 3) + vtDirfAux(9, 3)
        oDirf.IR10 = vtDirfGlo(10, 3) + vtDirfAux(10, 3)
        oDirf.IR11 = vtDirfGlo(11, 3) + vtDirfAux(11, 3)
        oDirf.IR12 = vtDirfGlo(12, 3) + vtDirfAux(12, 3)
        oDirf.IR13 = vtDirfGlo(13, 3) + vtDirfAux(13, 3)
        ' As with income and deductions, the tax total is stored total plus computed total from
        ' row 14 of each array.
        oDirf.IR14 = vtDirfGlo(14, 3) + vtDirfAux(14, 3)
        ' Dependent deductions are not added together like the other amounts. Per month, the
        ' computed value wins when it is not zero, and the stored value is used only when it is
        ' zero. Example: computed 0 and stored 150 gives 150, while computed 300 and stored 150
        ' gives 300.
        If chkExigSusp.Value = 0 Then
            ' IIf evaluates both of its arguments before choosing, which has no effect here
            ' because both are plain array reads. A negative computed value also counts as not
            ' zero, so it wins over the stored value.
            oDirf.DedDp01 = IIf(vtDirfGlo(1, 4) <> 0, vtDirfGlo(1, 4), vtDirfAux(1, 4))
            oDirf.DedDp02 = IIf(vtDirfGlo(2, 4) <> 0, vtDirfGlo(2, 4), vtDirfAux(2, 4))
            oDirf.DedDp03 = IIf(vtDirfGlo(3, 4) <> 0, vtDirfGlo(3, 4), vtDirfAux(3, 4))
            oDirf.DedDp04 = IIf(vtDirfGlo(4, 4) <> 0, vtDirfGlo(4, 4), vtDirfAux(4, 4))
            oDirf.DedDp05 = IIf(vtDirfGlo(5, 4) <> 0, vtDirfGlo(5, 4), vtDirfAux(5, 4))
            oDirf.DedDp06 = IIf(vtDirfGlo(6, 4) <> 0, vtDirfGlo(6, 4), vtDirfAux(6, 4))
            oDirf.DedDp07 = IIf(vtDirfGlo(7, 4) <> 0, vtDirfGlo(7, 4), vtDirfAux(7, 4))
            oDirf.DedDp08 = IIf(vtDirfGlo(8, 4) <> 0, vtDirfGlo(8, 4), vtDirfAux(8, 4))
            oDirf.DedDp09 = IIf(vtDirfGlo(9, 4) <> 0, vtDirfGlo(9, 4), vtDirfAux(9, 4))
            oDirf.DedDp10 = IIf(vtDirfGlo(10, 4) <> 0, vtDirfGlo(10, 4), vtDirfAux(10, 4))
            oDirf.DedDp11 = IIf(vtDirfGlo(11, 4) <> 0, vtDirfGlo(11, 4), vtDirfAux(11, 4))
            oDirf.DedDp12 = IIf(vtDirfGlo(12, 4) <> 0, vtDirfGlo(12, 4), vtDirfAux(12, 4))
            ' Month 13 follows the same pick as months 1 to 12 and is included in the rebuilt
            ' total below.
            oDirf.DedDp13 = IIf(vtDirfGlo(13, 4) <> 0, vtDirfGlo(13, 4), vtDirfAux(13, 4))
            ' Row 14 is rebuilt as the sum of the values picked for rows 1 to 13, not taken from
            ' either array's row 14. Example: months picked as 150, 150 and 100 with the rest 0
            ' give a total of 400.
            dVlrTReceb = 0
            For iIndex = 1 To 13
                ' The loop repeats the pick instead of reading DedDp01 to DedDp13 back from oDirf.
                ' A change to the pick rule must therefore be made in both places, or row 14 will
                ' no longer equal the sum of the written months.
                dVlrTReceb = dVlrTReceb + IIf(vtDirfGlo(iIndex, 4) <> 0, vtDirfGlo(iIndex, 4), vtDirfAux(iIndex, 4))
            Next
            ' vtDirfGlo(14, 4) and vtDirfAux(14, 4) are never read for this total, so a stored
            ' yearly value that disagrees with its months is dropped.
            oDirf.DedDp14 = dVlrTReceb
        Else
            ' When chkExigSusp is checked, the computed dependent deductions come from column 14,
            ' with the same rule: non-zero computed wins, and the total is the sum of rows 1 to
            ' 13.
            oDirf.DedDp01 = IIf(vtDirfGlo(1, 14) <> 0, vtDirfGlo(1, 14), vtDirfAux(1, 4))
            ' vtDirfGlo column 4 is ignored in this branch. vtDirfGlo(2, 14) = 0 with vtDirfAux(2,
            ' 4) = 180 gives DedDp02 = 180, even if vtDirfGlo(2, 4) holds another amount.
            oDirf.DedDp02 = IIf(vtDirfGlo(2, 14) <> 0, vtDirfGlo(2, 14), vtDirfAux(2, 4))
            oDirf.DedDp03 = IIf(vtDirfGlo(3, 14) <> 0, vtDirfGlo(3, 14), vtDirfAux(3, 4))
            oDirf.DedDp04 = IIf(vtDirfGlo(4, 14) <> 0, vtDirfGlo(4, 14), vtDirfAux(4, 4))
            oDirf.DedDp05 = IIf(vtDirfGlo(5, 14) <> 0, vtDirfGlo(5, 14), vtDirfAux(5, 4))
            oDirf.DedDp06 = IIf(vtDirfGlo(6, 14) <> 0, vtDirfGlo(6, 14), vtDirfAux(6, 4))
            oDirf.DedDp07 = IIf(vtDirfGlo(7, 14) <> 0, vtDirfGlo(7, 14), vtDirfAux(7, 4))
            oDirf.DedDp08 = IIf(vtDirfGlo(8, 14) <> 0, vtDirfGlo(8, 14), vtDirfAux(8, 4))
            oDirf.DedDp09 = IIf(vtDirfGlo(9, 14) <> 0, vtDirfGlo(9, 14), vtDirfAux(9, 4))
            oDirf.DedDp10 = IIf(vtDirfGlo(10, 14) <> 0, vtDirfGlo(10, 14), vtDirfAux(10, 4))
            oDirf.DedDp11 = IIf(vtDirfGlo(11, 14) <> 0, vtDirfGlo(11, 14), vtDirfAux(11, 4))
            oDirf.DedDp12 = IIf(vtDirfGlo(12, 14) <> 0, vtDirfGlo(12, 14), vtDirfAux(12, 4))
            oDirf.DedDp13 = IIf(vtDirfGlo(13, 14) <> 0, vtDirfGlo(13, 14), vtDirfAux(13, 4))
            dVlrTReceb = 0
            For iIndex = 1 To 13
                ' This is the same pick as the assignments above, column 14 against stored column
                ' 4. Months picked as 200, 0 and 180, with the rest zero, give DedDp14 = 380.
                dVlrTReceb = dVlrTReceb + IIf(vtDirfGlo(iIndex, 14) <> 0, vtDirfGlo(iIndex, 14), vtDirfAux(iIndex, 4))
            Next
            oDirf.DedDp14 = dVlrTReceb
        End If
        ' Official pension deductions are summed from column 5 on both sides, whatever the state
        ' of chkExigSusp. A computed 110 and a stored 90 give DedPrevOfic01 = 200.
        oDirf.DedPrevOfic01 = vtDirfGlo(1, 5) + vtDirfAux(1, 5)
        oDirf.DedPrevOfic02 = vtDirfGlo(2, 5) + vtDirfAux(2, 5)
        oDirf.DedPrevOfic03 = vtDirfGlo(3, 5) + vtDirfAux(3, 5)
        oDirf.DedPrevOfic04 = vtDirfGlo(4, 5) + vtDirfAux(4, 5)
        oDirf.DedPrevOfic05 = vtDirfGlo(5, 5) + vtDirfAux(5, 5)
        oDirf.DedPrevOfic06 = vtDirfGlo(6, 5) + vtDirfAux(6, 5)
        oDirf.DedPrevOfic07 = vtDirfGlo(7, 5) + vtDirfAux(7, 5)
        oDirf.DedPrevOfic08 = vtDirfGlo(8, 5) + vtDirfAux(8, 5)
        oDirf.DedPrevOfic09 = vtDirfGlo(9, 5) + vtDirfAux(9, 5)
        oDirf.DedPrevOfic10 = vtDirfGlo(10, 5) + vtDirfAux(10, 5)
        oDirf.DedPrevOfic11 = vtDirfGlo(11, 5) + vtDirfAux(11, 5)
        oDirf.DedPrevOfic12 = vtDirfGlo(12, 5) + vtDirfAux(12, 5)
        oDirf.DedPrevOfic13 = vtDirfGlo(13, 5) + vtDirfAux(13, 5)
        ' The yearly value for this group is again stored total plus computed total from row 14,
        ' not rebuilt from the months.
        oDirf.DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)
        ' When chkExigSusp is checked, the computed alimony comes from vtDirfGlo column 16, while
        ' the stored side stays in column 6.
        If chkExigSusp.Value = 0 Then
            ' With the box unchecked, a computed 400 in column 6 and a stored 100 give
            ' DedPensaoAl01 = 500.
            oDirf.DedPensaoAl01 = vtDirfGlo(1, 6) + vtDirfAux(1, 6)
            oDirf.DedPensaoAl02 = vtDirfGlo(2, 6) + vtDirfAux(2, 6)
            oDirf.DedPensaoAl03 = vtDirfGlo(3, 6) + vtDirfAux(3, 6)
            oDirf.DedPensaoAl04 = vtDirfGlo(4, 6) + vtDirfAux(4, 6)
            oDirf.DedPensaoAl05 = vtDirfGlo(5, 6) + vtDirfAux(5, 6)
            oDirf.DedPensaoAl06 = vtDirfGlo(6, 6) + vtDirfAux(6, 6)
            oDirf.DedPensaoAl07 = vtDirfGlo(7, 6) + vtDirfAux(7, 6)
            oDirf.DedPensaoAl08 = vtDirfGlo(8, 6) + vtDirfAux(8, 6)
            oDirf.DedPensaoAl09 = vtDirfGlo(9, 6) + vtDirfAux(9, 6)
            oDirf.DedPensaoAl10 = vtDirfGlo(10, 6) + vtDirfAux(10, 6)
            oDirf.DedPensaoAl11 = vtDirfGlo(11, 6) + vtDirfAux(11, 6)
            oDirf.DedPensaoAl12 = vtDirfGlo(12, 6) + vtDirfAux(12, 6)
            oDirf.DedPensaoAl13 = vtDirfGlo(13, 6) + vtDirfAux(13, 6)
            oDirf.DedPensaoAl14 = vtDirfGlo(14, 6) + vtDirfAux(14, 6)
        Else
            ' With the box checked, vtDirfGlo(1, 16) = 400 and vtDirfAux(1, 6) = 100 give
            ' DedPensaoAl01 = 500. vtDirfGlo column 6 is not read in this branch.
            oDirf.DedPensaoAl01 = vtDirfGlo(1, 16) + vtDirfAux(1, 6)
            oDirf.DedPensaoAl02 = vtDirfGlo(2, 16) + vtDirfAux(2, 6)
            oDirf.DedPensaoAl03 = vtDirfGlo(3, 16) + vtDirfAux(3, 6)
            oDirf.DedPensaoAl04 = vtDirfGlo(4, 16) + vtDirfAux(4, 6)
            oDirf.DedPensaoAl05 = vtDirfGlo(5, 16) + vtDirfAux(5, 6)
            oDirf.DedPensaoAl06 = vtDirfGlo(6, 16) + vtDirfAux(6, 6)
            oDirf.DedPensaoAl07 = vtDirfGlo(7, 16) + vtDirfAux(7, 6)
            oDirf.DedPensaoAl08 = vtDirfGlo(8, 16) + vtDirfAux(8, 6)
            oDirf.DedPensaoAl09 = vtDirfGlo(9, 16) + vtDirfAux(9, 6)
            oDirf.DedPensaoAl10 = vtDirfGlo(10, 16) + vtDirfAux(10, 6)
            oDirf.DedPensaoAl11 = vtDirfGlo(11, 16) + vtDirfAux(11, 6)
            oDirf.DedPensaoAl12 = vtDirfGlo(12, 16) + vtDirfAux(12, 6)
            oDirf.DedPensaoAl13 = vtDirfGlo(13, 16) + vtDirfAux(13, 6)
            oDirf.DedPensaoAl14 = vtDirfGlo(14, 16) + vtDirfAux(14, 6)
        End If
        ' Private pension deductions use column 7 on both sides and are summed row by row,
        ' including row 14, whatever the state of chkExigSusp.
        oDirf.DedPrevPriv01 = vtDirfGlo(1, 7) + vtDirfAux(1, 7)
        oDirf.DedPrevPriv02 = vtDirfGlo(2, 7) + vtDirfAux(2, 7)
        oDirf.DedPrevPriv03 = vtDirfGlo(3, 7) + vtDirfAux(3, 7)
        oDirf.DedPrevPriv04 = vtDirfGlo(4, 7) + vtDirfAux(4, 7)
        oDirf.DedPrevPriv05 = vtDirfGlo(5, 7) + vtDirfAux(5, 7)
        oDirf.DedPrevPriv06 = vtDirfGlo(6, 7) + vtDirfAux(6, 7)
        oDirf.DedPrevPriv07 = vtDirfGlo(7, 7) + vtDirfAux(7, 7)
        oDirf.DedPrevPriv08 = vtDirfGlo(8, 7) + vtDirfAux(8, 7)
        oDirf.DedPrevPriv09 = vtDirfGlo(9, 7) + vtDirfAux(9, 7)
        oDirf.DedPrevPriv10 = vtDirfGlo(10, 7) + vtDirfAux(10, 7)
        oDirf.DedPrevPriv11 = vtDirfGlo(11, 7) + vtDirfAux(11, 7)
        oDirf.DedPrevPriv12 = vtDirfGlo(12, 7) + vtDirfAux(12, 7)
        oDirf.DedPrevPriv13 = vtDirfGlo(13, 7) + vtDirfAux(13, 7)
        oDirf.DedPrevPriv14 = vtDirfGlo(14, 7) + vtDirfAux(14, 7)

        ' From here the groups use columns 21 to 30, with the same column number on both arrays. A
        ' computed 0 and a stored 320 give DiariasAjudaCusto01 = 320.
        oDirf.DiariasAjudaCusto01 = vtDirfGlo(1, 21) + vtDirfAux(1, 21)
        oDirf.DiariasAjudaCusto02 = vtDirfGlo(2, 21) + vtDirfAux(2, 21)
        oDirf.DiariasAjudaCusto03 = vtDirfGlo(3, 21) + vtDirfAux(3, 21)
        oDirf.DiariasAjudaCusto04 = vtDirfGlo(4, 21) + vtDirfAux(4, 21)
        oDirf.DiariasAjudaCusto05 = vtDirfGlo(5, 21) + vtDirfAux(5, 21)
        oDirf.DiariasAjudaCusto06 = vtDirfGlo(6, 21) + vtDirfAux(6, 21)
        oDirf.DiariasAjudaCusto07 = vtDirfGlo(7, 21) + vtDirfAux(7, 21)
        oDirf.DiariasAjudaCusto08 = vtDirfGlo(8, 21) + vtDirfAux(8, 21)
        oDirf.DiariasAjudaCusto09 = vtDirfGlo(9, 21) + vtDirfAux(9, 21)
        oDirf.DiariasAjudaCusto10 = vtDirfGlo(10, 21) + vtDirfAux(10, 21)
        oDirf.DiariasAjudaCusto11 = vtDirfGlo(11, 21) + vtDirfAux(11, 21)
        oDirf.DiariasAjudaCusto12 = vtDirfGlo(12, 21) + vtDirfAux(12, 21)
        oDirf.DiariasAjudaCusto13 = vtDirfGlo(13, 21) + vtDirfAux(13, 21)
        oDirf.DiariasAjudaCusto14 = vtDirfGlo(14, 21) + vtDirfAux(14, 21)


        ' Column 22 on both sides. Each of the 14 rows is its own sum, so row 14 is stored total
        ' plus computed total.
        oDirf.IndenRescContrTrab01 = vtDirfGlo(1, 22) + vtDirfAux(1, 22)
        oDirf.IndenRescContrTrab02 = vtDirfGlo(2, 22) + vtDirfAux(2, 22)
        oDirf.IndenRescContrTrab03 = vtDirfGlo(3, 22) + vtDirfAux(3, 22)
        oDirf.IndenRescContrTrab04 = vtDirfGlo(4, 22) + vtDirfAux(4, 22)
        oDirf.IndenRescContrTrab05 = vtDirfGlo(5, 22) + vtDirfAux(5, 22)
        oDirf.IndenRescContrTrab06 = vtDirfGlo(6, 22) + vtDirfAux(6, 22)
        oDirf.IndenRescContrTrab07 = vtDirfGlo(7, 22) + vtDirfAux(7, 22)
        oDirf.IndenRescContrTrab08 = vtDirfGlo(8, 22) + vtDirfAux(8, 22)
        oDirf.IndenRescContrTrab09 = vtDirfGlo(9, 22) + vtDirfAux(9, 22)
        oDirf.IndenRescContrTrab10 = vtDirfGlo(10, 22) + vtDirfAux(10, 22)
        oDirf.IndenRescContrTrab11 = vtDirfGlo(11, 22) + vtDirfAux(11, 22)
        oDirf.IndenRescContrTrab12 = vtDirfGlo(12, 22) + vtDirfAux(12, 22)
        oDirf.IndenRescContrTrab13 = vtDirfGlo(13, 22) + vtDirfAux(13, 22)
        oDirf.IndenRescContrTrab14 = vtDirfGlo(14, 22) + vtDirfAux(14, 22)

        ' Column 23 on both sides. A computed 250 and a stored 0 give AbonoPecuniario01 = 250.
        oDirf.AbonoPecuniario01 = vtDirfGlo(1, 23) + vtDirfAux(1, 23)
        oDirf.AbonoPecuniario02 = vtDirfGlo(2, 23) + vtDirfAux(2, 23)
        oDirf.AbonoPecuniario03 = vtDirfGlo(3, 23) + vtDirfAux(3, 23)
        oDirf.AbonoPecuniario04 = vtDirfGlo(4, 23) + vtDirfAux(4, 23)
        oDirf.AbonoPecuniario05 = vtDirfGlo(5, 23) + vtDirfAux(5, 23)
        oDirf.AbonoPecuniario06 = vtDirfGlo(6, 23) + vtDirfAux(6, 23)
        oDirf.AbonoPecuniario07 = vtDirfGlo(7, 23) + vtDirfAux(7, 23)
        oDirf.AbonoPecuniario08 = vtDirfGlo(8, 23) + vtDirfAux(8, 23)
        oDirf.AbonoPecuniario09 = vtDirfGlo(9, 23) + vtDirfAux(9, 23)
        oDirf.AbonoPecuniario10 = vtDirfGlo(10, 23) + vtDirfAux(10, 23)
        oDirf.AbonoPecuniario11 = vtDirfGlo(11, 23) + vtDirfAux(11, 23)
        oDirf.AbonoPecuniario12 = vtDirfGlo(12, 23) + vtDirfAux(12, 23)
        oDirf.AbonoPecuniario13 = vtDirfGlo(13, 23) + vtDirfAux(13, 23)
        oDirf.AbonoPecuniario14 = vtDirfGlo(14, 23) + vtDirfAux(14, 23)

        ' Column 24 on both sides, summed row by row with no switch on chkExigSusp.
        oDirf.PensaoAposRefor01 = vtDirfGlo(1, 24) + vtDirfAux(1, 24)
        oDirf.PensaoAposRefor02 = vtDirfGlo(2, 24) + vtDirfAux(2, 24)
        oDirf.PensaoAposRefor03 = vtDirfGlo(3, 24) + vtDirfAux(3, 24)
        oDirf.PensaoAposRefor04 = vtDirfGlo(4, 24) + vtDirfAux(4, 24)
        oDirf.PensaoAposRefor05 = vtDirfGlo(5, 24) + vtDirfAux(5, 24)
        oDirf.PensaoAposRefor06 = vtDirfGlo(6, 24) + vtDirfAux(6, 24)
        oDirf.PensaoAposRefor07 = vtDirfGlo(7, 24) + vtDirfAux(7, 24)
        oDirf.PensaoAposRefor08 = vtDirfGlo(8, 24) + vtDirfAux(8, 24)
        oDirf.PensaoAposRefor09 = vtDirfGlo(9, 24) + vtDirfAux(9, 24)
        oDirf.PensaoAposRefor10 = vtDirfGlo(10, 24) + vtDirfAux(10, 24)
        oDirf.PensaoAposRefor11 = vtDirfGlo(11, 24) + vtDirfAux(11, 24)
        oDirf.PensaoAposRefor12 = vtDirfGlo(12, 24) + vtDirfAux(12, 24)
        oDirf.PensaoAposRefor13 = vtDirfGlo(13, 24) + vtDirfAux(13, 24)
        oDirf.PensaoAposRefor14 = vtDirfGlo(14, 24) + vtDirfAux(14, 24)

        ' Column 25 on both sides, summed row by row, including the total in row 14.
        oDirf.ParcIsentaAposent01 = vtDirfGlo(1, 25) + vtDirfAux(1, 25)
        oDirf.ParcIsentaAposent02 = vtDirfGlo(2, 25) + vtDirfAux(2, 25)
        oDirf.ParcIsentaAposent03 = vtDirfGlo(3, 25) + vtDirfAux(3, 25)
        oDirf.ParcIsentaAposent04 = vtDirfGlo(4, 25) + vtDirfAux(4, 25)
        oDirf.ParcIsentaAposent05 = vtDirfGlo(5, 25) + vtDirfAux(5, 25)
        oDirf.ParcIsentaAposent06 = vtDirfGlo(6, 25) + vtDirfAux(6, 25)
        oDirf.ParcIsentaAposent07 = vtDirfGlo(7, 25) + vtDirfAux(7, 25)
        oDirf.ParcIsentaAposent08 = vtDirfGlo(8, 25) + vtDirfAux(8, 25)
        oDirf.ParcIsentaAposent09 = vtDirfGlo(9, 25) + vtDirfAux(9, 25)
        oDirf.ParcIsentaAposent10 = vtDirfGlo(10, 25) + vtDirfAux(10, 25)
        oDirf.ParcIsentaAposent11 = vtDirfGlo(11, 25) + vtDirfAux(11, 25)
        oDirf.ParcIsentaAposent12 = vtDirfGlo(12, 25) + vtDirfAux(12, 25)
        oDirf.ParcIsentaAposent13 = vtDirfGlo(13, 25) + vtDirfAux(13, 25)
        oDirf.ParcIsentaAposent14 = vtDirfGlo(14, 25) + vtDirfAux(14, 25)

        ' Only row 14 exists for these two fields, so only the yearly values are summed.
        oDirf.LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
        ' Rows 1 to 13 of column 27 are not read on either array, only row 14. Any monthly values
        ' placed there would not reach the record.
        oDirf.VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)

        ' The denomination is taken only from sDenomOutrRend. The stored denomination is never
        ' read, so an empty sDenomOutrRend writes an empty denomination.
        oDirf.OutrRendIsentosDenom = sDenomOutrRend
        ' Column 28 is summed row by row. The denomination assigned just above covers the merged
        ' amounts, whether or not any of them came from the stored record.
        oDirf.OutrRendIsentos01 = vtDirfGlo(1, 28) + vtDirfAux(1, 28)
        oDirf.OutrRendIsentos02 = vtDirfGlo(2, 28) + vtDirfAux(2, 28)
        oDirf.OutrRendIsentos03 = vtDirfGlo(3, 28) + vtDirfAux(3, 28)
        oDirf.OutrRendIsentos04 = vtDirfGlo(4, 28) + vtDirfAux(4, 28)
        oDirf.OutrRendIsentos05 = vtDirfGlo(5, 28) + vtDirfAux(5, 28)
        oDirf.OutrRendIsentos06 = vtDirfGlo(6, 28) + vtDirfAux(6, 28)
        oDirf.OutrRendIsentos07 = vtDirfGlo(7, 28) + vtDirfAux(7, 28)
        oDirf.OutrRendIsentos08 = vtDirfGlo(8, 28) + vtDirfAux(8, 28)
        oDirf.OutrRendIsentos09 = vtDirfGlo(9, 28) + vtDirfAux(9, 28)
        oDirf.OutrRendIsentos10 = vtDirfGlo(10, 28) + vtDirfAux(10, 28)
        oDirf.OutrRendIsentos11 = vtDirfGlo(11, 28) + vtDirfAux(11, 28)
        oDirf.OutrRendIsentos12 = vtDirfGlo(12, 28) + vtDirfAux(12, 28)
        oDirf.OutrRendIsentos13 = vtDirfGlo(13, 28) + vtDirfAux(13, 28)
        oDirf.OutrRendIsentos14 = vtDirfGlo(14, 28) + vtDirfAux(14, 28)


        ' Column 29 on both sides, summed row by row.
        oDirf.MedicoResidente01 = vtDirfGlo(1, 29) + vtDirfAux(1, 29)
        oDirf.MedicoResidente02 = vtDirfGlo(2, 29) + vtDirfAux(2, 29)
        oDirf.MedicoResidente03 = vtDirfGlo(3, 29) + vtDirfAux(3, 29)
        oDirf.MedicoResidente04 = vtDirfGlo(4, 29) + vtDirfAux(4, 29)
        oDirf.MedicoResidente05 = vtDirfGlo(5, 29) + vtDirfAux(5, 29)
        oDirf.MedicoResidente06 = vtDirfGlo(6, 29) + vtDirfAux(6, 29)
        oDirf.MedicoResidente07 = vtDirfGlo(7, 29) + vtDirfAux(7, 29)
        oDirf.MedicoResidente08 = vtDirfGlo(8, 29) + vtDirfAux(8, 29)
        oDirf.MedicoResidente09 = vtDirfGlo(9, 29) + vtDirfAux(9, 29)
        oDirf.MedicoResidente10 = vtDirfGlo(10, 29) + vtDirfAux(10, 29)
        oDirf.MedicoResidente11 = vtDirfGlo(11, 29) + vtDirfAux(11, 29)
        oDirf.MedicoResidente12 = vtDirfGlo(12, 29) + vtDirfAux(12, 29)
        oDirf.MedicoResidente13 = vtDirfGlo(13, 29) + vtDirfAux(13, 29)
        oDirf.MedicoResidente14 = vtDirfGlo(14, 29) + vtDirfAux(14, 29)

        ' Column 30 is the last regular group. After it, every amount group copied from the stored
        ' record above has been written back as computed plus stored, or picked, for dependent
        ' deductions.
        oDirf.VoluntarioFifa01 = vtDirfGlo(1, 30) + vtDirfAux(1, 30)
        oDirf.VoluntarioFifa02 = vtDirfGlo(2, 30) + vtDirfAux(2, 30)
        oDirf.VoluntarioFifa03 = vtDirfGlo(3, 30) + vtDirfAux(3, 30)
        oDirf.VoluntarioFifa04 = vtDirfGlo(4, 30) + vtDirfAux(4, 30)
        oDirf.VoluntarioFifa05 = vtDirfGlo(5, 30) + vtDirfAux(5, 30)
        oDirf.VoluntarioFifa06 = vtDirfGlo(6, 30) + vtDirfAux(6, 30)
        oDirf.VoluntarioFifa07 = vtDirfGlo(7, 30) + vtDirfAux(7, 30)
        oDirf.VoluntarioFifa08 = vtDirfGlo(8, 30) + vtDirfAux(8, 30)
        oDirf.VoluntarioFifa09 = vtDirfGlo(9, 30) + vtDirfAux(9, 30)
        oDirf.VoluntarioFifa10 = vtDirfGlo(10, 30) + vtDirfAux(10, 30)
        oDirf.VoluntarioFifa11 = vtDirfGlo(11, 30) + vtDirfAux(11, 30)
        oDirf.VoluntarioFifa12 = vtDirfGlo(12, 30) + vtDirfAux(12, 30)
        oDirf.VoluntarioFifa13 = vtDirfGlo(13, 30) + vtDirfAux(13, 30)
        oDirf.VoluntarioFifa14 = vtDirfGlo(14, 30) + vtDirfAux(14, 30)

        ' The regular entry is saved whether or not a stored record was found, and even when every
        ' amount is zero. The bonus entry below, by contrast, is saved only when its income total
        ' is above zero.
        oDirf.BuscaChave()
        oDirf.Salva(1)
        'Zerar campos 12 meses
        '-----------------------------------------------------------------------------------
        For iIndex = 1 To 14
            ' The clear covers columns 1 to 120. Because columns 31 to 37 are zero after it, a
            ' bonus lookup that finds nothing leaves the stored side of every bonus sum at zero.
            For iIndex2 = 1 To 120
                vtDirfAux(iIndex, iIndex2) = 0
            Next
        Next
        '---------------------Grava 13Complementar-----------------------------------------
        oDirf.CodEmpresa = sCodEmp
        ' The bonus lookup uses the same company, branch and identification as the regular one.
        ' Only the retention code differs.
        oDirf.NroFilial = filialAnt
        ' The bonus entry is looked up and saved under this fixed retention code, not under
        ' codRetAnt.
        oDirf.CodRetencao = "3562"
        oDirf.Identificacao = identifAnt
        oDirf.TotalSet = False
        oDirf.MontaSet()
        ' If this test fails, columns 31 to 37 stay at the zeros from the clear above, and the
        ' bonus amounts below come from vtDirfGlo alone.
        If oDirf.Retorno = 0 Then
            ' Only the first seven groups are kept for the bonus entry, in columns 31 to 37, in
            ' the same order as columns 1 to 7. Any other stored groups are not carried over and
            ' are written as zero below.
            vtDirfAux(1, 31) = oDirf.Rend01
            vtDirfAux(2, 31) = oDirf.Rend02
            vtDirfAux(3, 31) = oDirf.Rend03
            vtDirfAux(4, 31) = oDirf.Rend04
            vtDirfAux(5, 31) = oDirf.Rend05
            vtDirfAux(6, 31) = oDirf.Rend06
            vtDirfAux(7, 31) = oDirf.Rend07
            vtDirfAux(8, 31) = oDirf.Rend08
            vtDirfAux(9, 31) = oDirf.Rend09
            vtDirfAux(10, 31) = oDirf.Rend10
            vtDirfAux(11, 31) = oDirf.Rend11
            vtDirfAux(12, 31) = oDirf.Rend12
            vtDirfAux(13, 31) = oDirf.Rend13
            vtDirfAux(14, 31) = oDirf.Rend14
            vtDirfAux(1, 32) = oDirf.Ded01
            vtDirfAux(2, 32) = oDirf.Ded02
            vtDirfAux(3, 32) = oDirf.Ded03
            vtDirfAux(4, 32) = oDirf.Ded04
            vtDirfAux(5, 32) = oDirf.Ded05
            vtDirfAux(6, 32) = oDirf.Ded06
            vtDirfAux(7, 32) = oDirf.Ded07
            vtDirfAux(8, 32) = oDirf.Ded08
            vtDirfAux(9, 32) = oDirf.Ded09
            vtDirfAux(10, 32) = oDirf.Ded10
            vtDirfAux(11, 32) = oDirf.Ded11
            vtDirfAux(12, 32) = oDirf.Ded12
            vtDirfAux(13, 32) = oDirf.Ded13
            vtDirfAux(14, 32) = oDirf.Ded14
            vtDirfAux(1, 33) = oDirf.IR01
            vtDirfAux(2, 33) = oDirf.IR02
            vtDirfAux(3, 33) = oDirf.IR03
            vtDirfAux(4, 33) = oDirf.IR04
            vtDirfAux(5, 33) = oDirf.IR05
            vtDirfAux(6, 33) = oDirf.IR06
            vtDirfAux(7, 33) = oDirf.IR07
            vtDirfAux(8, 33) = oDirf.IR08
            vtDirfAux(9, 33) = oDirf.IR09
            vtDirfAux(10, 33) = oDirf.IR10
            vtDirfAux(11, 33) = oDirf.IR11
            vtDirfAux(12, 33) = oDirf.IR12
            vtDirfAux(13, 33) = oDirf.IR13
            vtDirfAux(14, 33) = oDirf.IR14
            vtDirfAux(1, 34) = oDirf.DedDp01
            vtDirfAux(2, 34) = oDirf.DedDp02
            vtDirfAux(3, 34) = oDirf.DedDp03
            vtDirfAux(4, 34) = oDirf.DedDp04
            vtDirfAux(5, 34) = oDirf.DedDp05
            vtDirfAux(6, 34) = oDirf.DedDp06
            vtDirfAux(7, 34) = oDirf.DedDp07
            vtDirfAux(8, 34) = oDirf.DedDp08
            vtDirfAux(9, 34) = oDirf.DedDp09
            vtDirfAux(10, 34) = oDirf.DedDp10
            vtDirfAux(11, 34) = oDirf.DedDp11
            vtDirfAux(12, 34) = oDirf.DedDp12
            vtDirfAux(13, 34) = oDirf.DedDp13
            vtDirfAux(14, 34) = oDirf.DedDp14
            vtDirfAux(1, 35) = oDirf.DedPrevOfic01
            vtDirfAux(2, 35) = oDirf.DedPrevOfic02
            vtDirfAux(3, 35) = oDirf.DedPrevOfic03
            vtDirfAux(4, 35) = oDirf.DedPrevOfic04
            vtDirfAux(5, 35) = oDirf.DedPrevOfic05
            vtDirfAux(6, 35) = oDirf.DedPrevOfic06
            vtDirfAux(7, 35) = oDirf.DedPrevOfic07
            vtDirfAux(8, 35) = oDirf.DedPrevOfic08
            vtDirfAux(9, 35) = oDirf.DedPrevOfic09
            vtDirfAux(10, 35) = oDirf.DedPrevOfic10
            vtDirfAux(11, 35) = oDirf.DedPrevOfic11
            vtDirfAux(12, 35) = oDirf.DedPrevOfic12
            vtDirfAux(13, 35) = oDirf.DedPrevOfic13
            vtDirfAux(14, 35) = oDirf.DedPrevOfic14
            vtDirfAux(1, 36) = oDirf.DedPensaoAl01
            vtDirfAux(2, 36) = oDirf.DedPensaoAl02
            vtDirfAux(3, 36) = oDirf.DedPensaoAl03
            vtDirfAux(4, 36) = oDirf.DedPensaoAl04
            vtDirfAux(5, 36) = oDirf.DedPensaoAl05
            vtDirfAux(6, 36) = oDirf.DedPensaoAl06
            vtDirfAux(7, 36) = oDirf.DedPensaoAl07
            vtDirfAux(8, 36) = oDirf.DedPensaoAl08
            vtDirfAux(9, 36) = oDirf.DedPensaoAl09
            vtDirfAux(10, 36) = oDirf.DedPensaoAl10
            vtDirfAux(11, 36) = oDirf.DedPensaoAl11
            vtDirfAux(12, 36) = oDirf.DedPensaoAl12
            vtDirfAux(13, 36) = oDirf.DedPensaoAl13
            vtDirfAux(14, 36) = oDirf.DedPensaoAl14
            vtDirfAux(1, 37) = oDirf.DedPrevPriv01
            vtDirfAux(2, 37) = oDirf.DedPrevPriv02
            vtDirfAux(3, 37) = oDirf.DedPrevPriv03
            vtDirfAux(4, 37) = oDirf.DedPrevPriv04
            vtDirfAux(5, 37) = oDirf.DedPrevPriv05
            vtDirfAux(6, 37) = oDirf.DedPrevPriv06
            vtDirfAux(7, 37) = oDirf.DedPrevPriv07
            vtDirfAux(8, 37) = oDirf.DedPrevPriv08
            vtDirfAux(9, 37) = oDirf.DedPrevPriv09
            vtDirfAux(10, 37) = oDirf.DedPrevPriv10
            vtDirfAux(11, 37) = oDirf.DedPrevPriv11
            vtDirfAux(12, 37) = oDirf.DedPrevPriv12
            vtDirfAux(13, 37) = oDirf.DedPrevPriv13
            vtDirfAux(14, 37) = oDirf.DedPrevPriv14
            ' As for the regular entry, the set is closed and the stored bonus record removed
            ' before anything is written. Its first seven groups meanwhile wait in columns 31 to
            ' 37.
            oDirf.FechaSetDirf()
            oDirf.Exclui(1)

        End If
        ' The bonus entry is written only when the combined total in row 14 of column 31 is above
        ' zero. If a stored entry was found, it has already gone through Exclui above, and with a
        ' total of zero or less nothing is written in its place.
        If (vtDirfGlo(14, 31) + vtDirfAux(14, 31)) > 0 Then
            ' Only bonus income decides this, not deductions or tax. For example, a computed total
            ' of 0 and a stored total of 600 give 600, so the stored entry is written back with
            ' its amounts unchanged. Zero on both sides gives no bonus entry at all.
            oDirf.CodEmpresa = sCodEmp
            oDirf.NroFilial = filialAnt
            oDirf.CodRetencao = "3562"
            ' The bonus entry carries the same person type, code, name and registration as the
            ' regular entry. Its retention code is fixed at "3562".
            oDirf.TipoPessoa = pTpPess
            oDirf.Identificacao = identifAnt
            oDirf.CodPessoa = codPesAnt
            oDirf.NomeBenef = nomeAnt
            oDirf.NroMatrExterno = matrExtAnt

            ' chkExigSusp is not consulted anywhere in the bonus entry. Each amount is computed
            ' plus stored in the matching column, so vtDirfGlo(1, 31) = 900 and vtDirfAux(1, 31) =
            ' 100 give Rend01 = 1000.
            oDirf.Rend01 = vtDirfGlo(1, 31) + vtDirfAux(1, 31)
            oDirf.Rend02 = vtDirfGlo(2, 31) + vtDirfAux(2, 31)
            oDirf.Rend03 = vtDirfGlo(3, 31) + vtDirfAux(3, 31)
            oDirf.Rend04 = vtDirfGlo(4, 31) + vtDirfAux(4, 31)
            oDirf.Rend05 = vtDirfGlo(5, 31) + vtDirfAux(5, 31)
            oDirf.Rend06 = vtDirfGlo(6, 31) + vtDirfAux(6, 31)
            oDirf.Rend07 = vtDirfGlo(7, 31) + vtDirfAux(7, 31)
            oDirf.Rend08 = vtDirfGlo(8, 31) + vtDirfAux(8, 31)
            oDirf.Rend09 = vtDirfGlo(9, 31) + vtDirfAux(9, 31)
            oDirf.Rend10 = vtDirfGlo(10, 31) + vtDirfAux(10, 31)
            oDirf.Rend11 = vtDirfGlo(11, 31) + vtDirfAux(11, 31)
            oDirf.Rend12 = vtDirfGlo(12, 31) + vtDirfAux(12, 31)
            oDirf.Rend13 = vtDirfGlo(13, 31) + vtDirfAux(13, 31)
            oDirf.Rend14 = vtDirfGlo(14, 31) + vtDirfAux(14, 31)
            ' Bonus deductions use column 32 on both sides and are summed row by row, including
            ' row 14.
            oDirf.Ded01 = vtDirfGlo(1, 32) + vtDirfAux(1, 32)
            oDirf.Ded02 = vtDirfGlo(2, 32) + vtDirfAux(2, 32)
            oDirf.Ded03 = vtDirfGlo(3, 32) + vtDirfAux(3, 32)
            oDirf.Ded04 = vtDirfGlo(4, 32) + vtDirfAux(4, 32)
            oDirf.Ded05 = vtDirfGlo(5, 32) + vtDirfAux(5, 32)
            oDirf.Ded06 = vtDirfGlo(6, 32) + vtDirfAux(6, 32)
            oDirf.Ded07 = vtDirfGlo(7, 32) + vtDirfAux(7, 32)
            oDirf.Ded08 = vtDirfGlo(8, 32) + vtDirfAux(8, 32)
            oDirf.Ded09 = vtDirfGlo(9, 32) + vtDirfAux(9, 32)
            oDirf.Ded10 = vtDirfGlo(10, 32) + vtDirfAux(10, 32)
            oDirf.Ded11 = vtDirfGlo(11, 32) + vtDirfAux(11, 32)
            oDirf.Ded12 = vtDirfGlo(12, 32) + vtDirfAux(12, 32)
            oDirf.Ded13 = vtDirfGlo(13, 32) + vtDirfAux(13, 32)
            oDirf.Ded14 = vtDirfGlo(14, 32) + vtDirfAux(14, 32)
            ' Bonus tax uses column 33 on both sides. A computed 60 and a stored 20 give IR01 =
            ' 80.
            oDirf.IR01 = vtDirfGlo(1, 33) + vtDirfAux(1, 33)
            oDirf.IR02 = vtDirfGlo(2, 33) + vtDirfAux(2, 33)
            oDirf.IR03 = vtDirfGlo(3, 33) + vtDirfAux(3, 33)
            oDirf.IR04 = vtDirfGlo(4, 33) + vtDirfAux(4, 33)
            oDirf.IR05 = vtDirfGlo(5, 33) + vtDirfAux(5, 33)
            oDirf.IR06 = vtDirfGlo(6, 33) + vtDirfAux(6, 33)
            oDirf.IR07 = vtDirfGlo(7, 33) + vtDirfAux(7, 33)
            oDirf.IR08 = vtDirfGlo(8, 33) + vtDirfAux(8, 33)
            oDirf.IR09 = vtDirfGlo(9, 33) + vtDirfAux(9, 33)
            oDirf.IR10 = vtDirfGlo(10, 33) + vtDirfAux(10, 33)
            oDirf.IR11 = vtDirfGlo(11, 33) + vtDirfAux(11, 33)
            oDirf.IR12 = vtDirfGlo(12, 33) + vtDirfAux(12, 33)
            oDirf.IR13 = vtDirfGlo(13, 33) + vtDirfAux(13, 33)
            oDirf.IR14 = vtDirfGlo(14, 33) + vtDirfAux(14, 33)
            ' In vtDirfGlo column 34, only the first month from 1 to 13 with a value above zero is
            ' kept, and every later month up to 13 is set to zero. Months before it and row 14 are
            ' left alone. Example: months 2 and 5 hold 150 each, so month 5 becomes 0 and takes
            ' the stored value below instead. This changes vtDirfGlo itself, so the change is
            ' still there after the function returns.
            For iIndex2 = 1 To 13
                ' The search tests for a value above zero, while the pick below tests for a value
                ' other than zero. A negative month before the first positive one is therefore
                ' neither zeroed here nor replaced by the stored value below.
                If vtDirfGlo(iIndex2, 34) > 0 Then
                    ' When the first positive month is 13, this inner loop runs zero times and
                    ' nothing is zeroed.
                    For iIndex3 = iIndex2 + 1 To 13
                        vtDirfGlo(iIndex3, 34) = 0
                    Next iIndex3
                    ' If no month from 1 to 13 is above zero, the search runs to the end and
                    ' column 34 is left exactly as it was.
                    Exit For
                End If
            Next iIndex2
            ' The same rule as the regular entry applies, now on the column 34 values left by the
            ' loop above: a non-zero computed month wins over the stored one. Row 14 is again the
            ' sum of the picked rows 1 to 13.
            oDirf.DedDp01 = IIf(vtDirfGlo(1, 34) <> 0, vtDirfGlo(1, 34), vtDirfAux(1, 34))
            ' After the search, vtDirfGlo(2, 34) = 150 with vtDirfAux(2, 34) = 0 gives DedDp02 =
            ' 150. Month 5, zeroed by the search, with a stored value of 90 gives DedDp05 = 90.
            oDirf.DedDp02 = IIf(vtDirfGlo(2, 34) <> 0, vtDirfGlo(2, 34), vtDirfAux(2, 34))
            oDirf.DedDp03 = IIf(vtDirfGlo(3, 34) <> 0, vtDirfGlo(3, 34), vtDirfAux(3, 34))
            oDirf.DedDp04 = IIf(vtDirfGlo(4, 34) <> 0, vtDirfGlo(4, 34), vtDirfAux(4, 34))
            oDirf.DedDp05 = IIf(vtDirfGlo(5, 34) <> 0, vtDirfGlo(5, 34), vtDirfAux(5, 34))
            oDirf.DedDp06 = IIf(vtDirfGlo(6, 34) <> 0, vtDirfGlo(6, 34), vtDirfAux(6, 34))
            oDirf.DedDp07 = IIf(vtDirfGlo(7, 34) <> 0, vtDirfGlo(7, 34), vtDirfAux(7, 34))
            oDirf.DedDp08 = IIf(vtDirfGlo(8, 34) <> 0, vtDirfGlo(8, 34), vtDirfAux(8, 34))
            oDirf.DedDp09 = IIf(vtDirfGlo(9, 34) <> 0, vtDirfGlo(9, 34), vtDirfAux(9, 34))
            oDirf.DedDp10 = IIf(vtDirfGlo(10, 34) <> 0, vtDirfGlo(10, 34), vtDirfAux(10, 34))
            oDirf.DedDp11 = IIf(vtDirfGlo(11, 34) <> 0, vtDirfGlo(11, 34), vtDirfAux(11, 34))
            oDirf.DedDp12 = IIf(vtDirfGlo(12, 34) <> 0, vtDirfGlo(12, 34), vtDirfAux(12, 34))
            oDirf.DedDp13 = IIf(vtDirfGlo(13, 34) <> 0, vtDirfGlo(13, 34), vtDirfAux(13, 34))
            dVlrTReceb = 0
            For iIndex = 1 To 13
                ' This is the same pick again. With the example months 150 and 90 and the rest
                ' zero, DedDp14 = 240.
                dVlrTReceb = dVlrTReceb + IIf(vtDirfGlo(iIndex, 34) <> 0, vtDirfGlo(iIndex, 34), vtDirfAux(iIndex, 34))
            Next
            oDirf.DedDp14 = dVlrTReceb
            ' Bonus official pension deductions use column 35 on both sides and are summed row by
            ' row.
            oDirf.DedPrevOfic01 = vtDirfGlo(1, 35) + vtDirfAux(1, 35)
            oDirf.DedPrevOfic02 = vtDirfGlo(2, 35) + vtDirfAux(2, 35)
            oDirf.DedPrevOfic03 = vtDirfGlo(3, 35) + vtDirfAux(3, 35)
            oDirf.DedPrevOfic04 = vtDirfGlo(4, 35) + vtDirfAux(4, 35)
            oDirf.DedPrevOfic05 = vtDirfGlo(5, 35) + vtDirfAux(5, 35)
            oDirf.DedPrevOfic06 = vtDirfGlo(6, 35) + vtDirfAux(6, 35)
            oDirf.DedPrevOfic07 = vtDirfGlo(7, 35) + vtDirfAux(7, 35)
            oDirf.DedPrevOfic08 = vtDirfGlo(8, 35) + vtDirfAux(8, 35)
            oDirf.DedPrevOfic09 = vtDirfGlo(9, 35) + vtDirfAux(9, 35)
            oDirf.DedPrevOfic10 = vtDirfGlo(10, 35) + vtDirfAux(10, 35)
            oDirf.DedPrevOfic11 = vtDirfGlo(11, 35) + vtDirfAux(11, 35)
            oDirf.DedPrevOfic12 = vtDirfGlo(12, 35) + vtDirfAux(12, 35)
            oDirf.DedPrevOfic13 = vtDirfGlo(13, 35) + vtDirfAux(13, 35)
            oDirf.DedPrevOfic14 = vtDirfGlo(14, 35) + vtDirfAux(14, 35)
            ' Bonus alimony always uses column 36 on both sides. Unlike the regular entry, there
            ' is no alternative computed column here.
            oDirf.DedPensaoAl01 = vtDirfGlo(1, 36) + vtDirfAux(1, 36)
            oDirf.DedPensaoAl02 = vtDirfGlo(2, 36) + vtDirfAux(2, 36)
            oDirf.DedPensaoAl03 = vtDirfGlo(3, 36) + vtDirfAux(3, 36)
            oDirf.DedPensaoAl04 = vtDirfGlo(4, 36) + vtDirfAux(4, 36)
            oDirf.DedPensaoAl05 = vtDirfGlo(5, 36) + vtDirfAux(5, 36)
            oDirf.DedPensaoAl06 = vtDirfGlo(6, 36) + vtDirfAux(6, 36)
            oDirf.DedPensaoAl07 = vtDirfGlo(7, 36) + vtDirfAux(7, 36)
            oDirf.DedPensaoAl08 = vtDirfGlo(8, 36) + vtDirfAux(8, 36)
            oDirf.DedPensaoAl09 = vtDirfGlo(9, 36) + vtDirfAux(9, 36)
            oDirf.DedPensaoAl10 = vtDirfGlo(10, 36) + vtDirfAux(10, 36)
            oDirf.DedPensaoAl11 = vtDirfGlo(11, 36) + vtDirfAux(11, 36)
            oDirf.DedPensaoAl12 = vtDirfGlo(12, 36) + vtDirfAux(12, 36)
            oDirf.DedPensaoAl13 = vtDirfGlo(13, 36) + vtDirfAux(13, 36)
            oDirf.DedPensaoAl14 = vtDirfGlo(14, 36) + vtDirfAux(14, 36)
            ' Column 37 is the last group carried into the bonus entry. Its stored values were
            ' kept from the lookup above.
            oDirf.DedPrevPriv01 = vtDirfGlo(1, 37) + vtDirfAux(1, 37)
            oDirf.DedPrevPriv02 = vtDirfGlo(2, 37) + vtDirfAux(2, 37)
            oDirf.DedPrevPriv03 = vtDirfGlo(3, 37) + vtDirfAux(3, 37)
            oDirf.DedPrevPriv04 = vtDirfGlo(4, 37) + vtDirfAux(4, 37)
            oDirf.DedPrevPriv05 = vtDirfGlo(5, 37) + vtDirfAux(5, 37)
            oDirf.DedPrevPriv06 = vtDirfGlo(6, 37) + vtDirfAux(6, 37)
            oDirf.DedPrevPriv07 = vtDirfGlo(7, 37) + vtDirfAux(7, 37)
            oDirf.DedPrevPriv08 = vtDirfGlo(8, 37) + vtDirfAux(8, 37)
            oDirf.DedPrevPriv09 = vtDirfGlo(9, 37) + vtDirfAux(9, 37)
            oDirf.DedPrevPriv10 = vtDirfGlo(10, 37) + vtDirfAux(10, 37)
            oDirf.DedPrevPriv11 = vtDirfGlo(11, 37) + vtDirfAux(11, 37)
            oDirf.DedPrevPriv12 = vtDirfGlo(12, 37) + vtDirfAux(12, 37)
            oDirf.DedPrevPriv13 = vtDirfGlo(13, 37) + vtDirfAux(13, 37)
            oDirf.DedPrevPriv14 = vtDirfGlo(14, 37) + vtDirfAux(14, 37)

            ' The same object still holds the amounts set for the regular entry. These groups have
            ' no bonus columns, so they are zeroed and the denomination is blanked to keep the
            ' regular values out of this entry.
            oDirf.DiariasAjudaCusto01 = 0
            oDirf.DiariasAjudaCusto02 = 0
            oDirf.DiariasAjudaCusto03 = 0
            oDirf.DiariasAjudaCusto04 = 0
            oDirf.DiariasAjudaCusto05 = 0
            oDirf.DiariasAjudaCusto06 = 0
            oDirf.DiariasAjudaCusto07 = 0
            oDirf.DiariasAjudaCusto08 = 0
            oDirf.DiariasAjudaCusto09 = 0
            oDirf.DiariasAjudaCusto10 = 0
            oDirf.DiariasAjudaCusto11 = 0
            oDirf.DiariasAjudaCusto12 = 0
            oDirf.DiariasAjudaCusto13 = 0
            oDirf.DiariasAjudaCusto14 = 0

            oDirf.IndenRescContrTrab01 = 0
            oDirf.IndenRescContrTrab02 = 0
            oDirf.IndenRescContrTrab03 = 0
            oDirf.IndenRescContrTrab04 = 0
            oDirf.IndenRescContrTrab05 = 0
            oDirf.IndenRescContrTrab06 = 0
            oDirf.IndenRescContrTrab07 = 0
            oDirf.IndenRescContrTrab08 = 0
            oDirf.IndenRescContrTrab09 = 0
            oDirf.IndenRescContrTrab10 = 0
            oDirf.IndenRescContrTrab11 = 0
            oDirf.IndenRescContrTrab12 = 0
            oDirf.IndenRescContrTrab13 = 0
            oDirf.IndenRescContrTrab14 = 0

            oDirf.AbonoPecuniario01 = 0
            oDirf.AbonoPecuniario02 = 0
            oDirf.AbonoPecuniario03 = 0
            oDirf.AbonoPecuniario04 = 0
            oDirf.AbonoPecuniario05 = 0
            oDirf.AbonoPecuniario06 = 0
            oDirf.AbonoPecuniario07 = 0
            oDirf.AbonoPecuniario08 = 0
            oDirf.AbonoPecuniario09 = 0
            oDirf.AbonoPecuniario10 = 0
            oDirf.AbonoPecuniario11 = 0
            oDirf.AbonoPecuniario12 = 0
            oDirf.AbonoPecuniario13 = 0
            oDirf.AbonoPecuniario14 = 0

            oDirf.PensaoAposRefor01 = 0
            oDirf.PensaoAposRefor02 = 0
            oDirf.PensaoAposRefor03 = 0
            oDirf.PensaoAposRefor04 = 0
            oDirf.PensaoAposRefor05 = 0
            oDirf.PensaoAposRefor06 = 0
            oDirf.PensaoAposRefor07 = 0
            oDirf.PensaoAposRefor08 = 0
            oDirf.PensaoAposRefor09 = 0
            oDirf.PensaoAposRefor10 = 0
            oDirf.PensaoAposRefor11 = 0
            oDirf.PensaoAposRefor12 = 0
            oDirf.PensaoAposRefor13 = 0
            oDirf.PensaoAposRefor14 = 0

            oDirf.ParcIsentaAposent01 = 0
            oDirf.ParcIsentaAposent02 = 0
            oDirf.ParcIsentaAposent03 = 0
            oDirf.ParcIsentaAposent04 = 0
            oDirf.ParcIsentaAposent05 = 0
            oDirf.ParcIsentaAposent06 = 0
            oDirf.ParcIsentaAposent07 = 0
            oDirf.ParcIsentaAposent08 = 0
            oDirf.ParcIsentaAposent09 = 0
            oDirf.ParcIsentaAposent10 = 0
            oDirf.ParcIsentaAposent11 = 0
            oDirf.ParcIsentaAposent12 = 0
            oDirf.ParcIsentaAposent13 = 0
            oDirf.ParcIsentaAposent14 = 0

            oDirf.LucrosDividPagos1996 = 0
            oDirf.VlrPagTitualSocioEPP = 0

            oDirf.OutrRendIsentosDenom = ""
            oDirf.OutrRendIsentos01 = 0
            oDirf.OutrRendIsentos02 = 0
            oDirf.OutrRendIsentos03 = 0
            oDirf.OutrRendIsentos04 = 0
            oDirf.OutrRendIsentos05 = 0
            oDirf.OutrRendIsentos06 = 0
            oDirf.OutrRendIsentos07 = 0
            oDirf.OutrRendIsentos08 = 0
            oDirf.OutrRendIsentos09 = 0
            oDirf.OutrRendIsentos10 = 0
            oDirf.OutrRendIsentos11 = 0
            oDirf.OutrRendIsentos12 = 0
            oDirf.OutrRendIsentos13 = 0
            oDirf.OutrRendIsentos14 = 0

            oDirf.MedicoResidente01 = 0
            oDirf.MedicoResidente02 = 0
            oDirf.MedicoResidente03 = 0
            oDirf.MedicoResidente04 = 0
            oDirf.MedicoResidente05 = 0
            oDirf.MedicoResidente06 = 0
            oDirf.MedicoResidente07 = 0
            oDirf.MedicoResidente08 = 0
            oDirf.MedicoResidente09 = 0
            oDirf.MedicoResidente10 = 0
            oDirf.MedicoResidente11 = 0
            oDirf.MedicoResidente12 = 0
            oDirf.MedicoResidente13 = 0
            oDirf.MedicoResidente14 = 0

            oDirf.VoluntarioFifa01 = 0
            oDirf.VoluntarioFifa02 = 0
            oDirf.VoluntarioFifa03 = 0
            oDirf.VoluntarioFifa04 = 0
            oDirf.VoluntarioFifa05 = 0
            oDirf.VoluntarioFifa06 = 0
            oDirf.VoluntarioFifa07 = 0
            oDirf.VoluntarioFifa08 = 0
            oDirf.VoluntarioFifa09 = 0
            oDirf.VoluntarioFifa10 = 0
            oDirf.VoluntarioFifa11 = 0
            oDirf.VoluntarioFifa12 = 0
            oDirf.VoluntarioFifa13 = 0
            oDirf.VoluntarioFifa14 = 0

            ' The bonus entry is saved with retention code "3562" on its key. BuscaChave runs
            ' right before Salva here, as it does for the regular entry and for each RRA slot.
            oDirf.BuscaChave()
            oDirf.Salva(1)
        End If
        ' The error handler reads oDrf, not this local reference, so releasing it here does not
        ' affect the message built in TrataErro.
        oDirf = Nothing
        'gravação do RRA na DIRF
        '-----------------------------------------------------------------------------------
        For iIndex = 1 To 14
            ' This clear drops the stored bonus values in columns 31 to 37, and any RRA values
            ' left by an earlier call in columns 50 to 119. Only records read in the loop below
            ' then fill the stored side. It also leaves columns 1 to 37 at zero for the next
            ' call's first lookup.
            For iIndex2 = 1 To 120
                vtDirfAux(iIndex, iIndex2) = 0
            Next
        Next
        ' The text fields of slots 0 to 9 are cleared here, and the numeric columns were cleared
        ' just above. A slot with no stored record therefore falls back entirely to the computed
        ' values below.
        For iIndex = 0 To 9
            ' There are ten slots, 0 to 9. This is the same range the write loop walks, and the
            ' range NrRRA must stay within.
            vtDirfRRAAux(iIndex).CodRetencao = ""
            vtDirfRRAAux(iIndex).DeclPagador = ""
            vtDirfRRAAux(iIndex).IdTpAdv = ""
            vtDirfRRAAux(iIndex).InscrAdv = ""
            vtDirfRRAAux(iIndex).NomeAdv = ""
            vtDirfRRAAux(iIndex).NroProcesso = ""
            vtDirfRRAAux(iIndex).Natureza = ""
        Next iIndex

        Dim oDirfRRA As o77DirfRRA
        ' The RRA part works through a second handle of a different type, taken from oDrfRRA. The
        ' key fields set on oDirf above do not carry over, which is why company, branch and
        ' identification are assigned again.
        oDirfRRA = oDrfRRA

        'verificação p/ saber se já existe registro com o RRA.
        oDirfRRA.CodEmpresa = sCodEmp
        ' NrRRA is not set before the lookup. The key is only company, branch, the fixed retention
        ' code and identification.
        oDirfRRA.NroFilial = filialAnt
        ' All RRA entries of the person are read under this fixed retention code. Each slot's own
        ' code is then restored per slot before it is saved.
        oDirfRRA.CodRetencao = "1889"
        oDirfRRA.Identificacao = identifAnt
        oDirfRRA.TotalSet = False
        ' Retorno, read right after this call, is the condition of the read loop below.
        oDirfRRA.MontaSet()
        ' Every stored RRA entry under this person's key goes through Exclui as it is read. The
        ' slots are rebuilt and written again in the loop below, so a slot with no retention code
        ' on either side is not written back.
        Do While oDirfRRA.Retorno = 0
            Dim sDeclPagador As String = oDirfRRA.DeclPagador
            Dim idTpAdv As String = oDirfRRA.IdTpAdv
            Dim InscAdv As String = oDirfRRA.InscrAdv
            Dim NomeAdv As String = oDirfRRA.NomeAdv
            Dim NroProc As String = oDirfRRA.NroProcesso

            ' Stored entries are keyed by NrRRA. If two stored records carry the same NrRRA, the
            ' one read last overwrites the slot.
            vtDirfRRAAux(oDirfRRA.NrRRA).CodRetencao = oDirfRRA.CodRetencao
            vtDirfRRAAux(oDirfRRA.NrRRA).DeclPagador = oDirfRRA.DeclPagador
            vtDirfRRAAux(oDirfRRA.NrRRA).IdTpAdv = oDirfRRA.IdTpAdv
            vtDirfRRAAux(oDirfRRA.NrRRA).InscrAdv = oDirfRRA.InscrAdv
            vtDirfRRAAux(oDirfRRA.NrRRA).NomeAdv = oDirfRRA.NomeAdv
            vtDirfRRAAux(oDirfRRA.NrRRA).NroProcesso = oDirfRRA.NroProcesso
            vtDirfRRAAux(oDirfRRA.NrRRA).Natureza = oDirfRRA.Natureza

            ' Each RRA slot NrRRA uses one column in each block of ten: 50 for month counts, 60,
            ' 70, 80, 90, 100 and 110 for the amount groups. NrRRA must stay between 0 and 9. A
            ' value of 10 would land in column 60, which is slot 0 of the next group, and 110 + 9
            ' = 119 is the last column cleared.
            vtDirfAux(1, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES01
            ' For example, a stored record with NrRRA 3 fills column 53, rows 1 to 13, with its
            ' month counts. Its amounts land in columns 63, 73, 83, 93, 103 and 113.
            vtDirfAux(2, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES02
            vtDirfAux(3, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES03
            vtDirfAux(4, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES04
            vtDirfAux(5, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES05
            vtDirfAux(6, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES06
            vtDirfAux(7, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES07
            vtDirfAux(8, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES08
            vtDirfAux(9, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES09
            vtDirfAux(10, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES10
            vtDirfAux(11, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES11
            vtDirfAux(12, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES12
            vtDirfAux(13, 50 + oDirfRRA.NrRRA) = oDirfRRA.QTMESES13
            ' Month counts have no total row, so row 14 is set to zero rather than read.
            vtDirfAux(14, 50 + oDirfRRA.NrRRA) = 0

            ' Unlike the month counts, each amount group also reads its stored row 14 total from
            ' the record.
            vtDirfAux(1, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT01
            vtDirfAux(2, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT02
            vtDirfAux(3, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT03
            vtDirfAux(4, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT04
            vtDirfAux(5, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT05
            vtDirfAux(6, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT06
            vtDirfAux(7, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT07
            vtDirfAux(8, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT08
            vtDirfAux(9, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT09
            vtDirfAux(10, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT10
            vtDirfAux(11, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT11
            vtDirfAux(12, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT12
            vtDirfAux(13, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT13
            vtDirfAux(14, 60 + oDirfRRA.NrRRA) = oDirfRRA.RTRT14

            ' RTPO goes to block 70. NrRRA 0 writes column 70, and NrRRA 9 writes column 79, the
            ' column just before block 80 starts.
            vtDirfAux(1, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO01
            vtDirfAux(2, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO02
            vtDirfAux(3, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO03
            vtDirfAux(4, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO04
            vtDirfAux(5, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO05
            vtDirfAux(6, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO06
            vtDirfAux(7, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO07
            vtDirfAux(8, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO08
            vtDirfAux(9, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO09
            vtDirfAux(10, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO10
            vtDirfAux(11, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO11
            vtDirfAux(12, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO12
            vtDirfAux(13, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO13
            vtDirfAux(14, 70 + oDirfRRA.NrRRA) = oDirfRRA.RTPO14

            ' RTPA goes to block 80, with all 14 rows taken from the stored record.
            vtDirfAux(1, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA01
            vtDirfAux(2, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA02
            vtDirfAux(3, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA03
            vtDirfAux(4, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA04
            vtDirfAux(5, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA05
            vtDirfAux(6, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA06
            vtDirfAux(7, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA07
            vtDirfAux(8, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA08
            vtDirfAux(9, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA09
            vtDirfAux(10, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA10
            vtDirfAux(11, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA11
            vtDirfAux(12, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA12
            vtDirfAux(13, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA13
            vtDirfAux(14, 80 + oDirfRRA.NrRRA) = oDirfRRA.RTPA14

            ' RTIRF goes to block 90, with all 14 rows taken from the stored record.
            vtDirfAux(1, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF01
            vtDirfAux(2, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF02
            vtDirfAux(3, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF03
            vtDirfAux(4, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF04
            vtDirfAux(5, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF05
            vtDirfAux(6, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF06
            vtDirfAux(7, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF07
            vtDirfAux(8, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF08
            vtDirfAux(9, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF09
            vtDirfAux(10, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF10
            vtDirfAux(11, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF11
            vtDirfAux(12, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF12
            vtDirfAux(13, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF13
            vtDirfAux(14, 90 + oDirfRRA.NrRRA) = oDirfRRA.RTIRF14

            ' RIMOG goes to block 100, with all 14 rows taken from the stored record.
            vtDirfAux(1, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG01
            vtDirfAux(2, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG02
            vtDirfAux(3, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG03
            vtDirfAux(4, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG04
            vtDirfAux(5, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG05
            vtDirfAux(6, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG06
            vtDirfAux(7, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG07
            vtDirfAux(8, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG08
            vtDirfAux(9, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG09
            vtDirfAux(10, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG10
            vtDirfAux(11, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG11
            vtDirfAux(12, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG12
            vtDirfAux(13, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG13
            vtDirfAux(14, 100 + oDirfRRA.NrRRA) = oDirfRRA.RIMOG14

            vtDirfAux(1, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD01
            vtDirfAux(2, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD02
            vtDirfAux(3, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD03
            vtDirfAux(4, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD04
            vtDirfAux(5, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD05
            vtDirfAux(6, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD06
            vtDirfAux(7, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD07
            vtDirfAux(8, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD08
            vtDirfAux(9, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD09
            vtDirfAux(10, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD10
            vtDirfAux(11, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD11
            vtDirfAux(12, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD12
            vtDirfAux(13, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD13
            vtDirfAux(14, 110 + oDirfRRA.NrRRA) = oDirfRRA.DAJUD14


            ' Exclui runs before LeProximo, so the stored record is taken out while its values sit
            ' only in vtDirfAux and vtDirfRRAAux until the loop below writes them back.
            oDirfRRA.Exclui(1)
            ' The loop ends only once Retorno is no longer 0 after LeProximo. No slot is written
            ' back until every stored record has been read and removed.
            oDirfRRA.LeProximo()
        Loop
        ' Slots are rebuilt in order from 0 to 9, after the stored side of every slot has been
        ' gathered into vtDirfAux and vtDirfRRAAux.
        For iIndex = 0 To 9
            ' A slot is written when either the computed data (vtDirfRRA) or the stored data
            ' (vtDirfRRAAux) has a retention code, so slots that are empty on both sides produce
            ' no record.
            If vtDirfRRA(iIndex).CodRetencao <> "" Or vtDirfRRAAux(iIndex).CodRetencao <> "" Then
                ' The key and identity are set again for every slot, because oDirfRRA still holds
                ' whatever the read loop or the previous slot's save left on it.
                oDirfRRA.CodEmpresa = sCodEmp
                oDirfRRA.NroFilial = filialAnt
                oDirfRRA.CodRetencao = "1889"
                oDirfRRA.TipoPessoa = pTpPess
                oDirfRRA.Identificacao = identifAnt
                oDirfRRA.CodPessoa = codPesAnt
                oDirfRRA.NomeBenef = nomeAnt
                oDirfRRA.NroMatrExterno = matrExtAnt
                ' From here on the code indexes both RRA arrays through oDirfRRA.NrRRA, which now
                ' equals iIndex.
                oDirfRRA.NrRRA = iIndex
                ' This replaces the fixed code set a few lines up. A stored code that is not blank
                ' after Trim wins over the computed one. The other text fields below fall back to
                ' the computed value only when the stored one is exactly "", without trimming.
                oDirfRRA.CodRetencao = IIf(Trim(vtDirfRRAAux(oDirfRRA.NrRRA).CodRetencao) <> "", vtDirfRRAAux(oDirfRRA.NrRRA).CodRetencao, vtDirfRRA(oDirfRRA.NrRRA).CodRetencao)


                ' A stored declaration wins over the computed one. Stored "A" and computed "B"
                ' give "A", so a changed computed value never replaces non-empty stored text. The
                ' same holds for the lawyer fields, the process number and Natureza below.
                oDirfRRA.DeclPagador = IIf(vtDirfRRAAux(oDirfRRA.NrRRA).DeclPagador <> "", vtDirfRRAAux(oDirfRRA.NrRRA).DeclPagador, vtDirfRRA(oDirfRRA.NrRRA).DeclPagador)
                oDirfRRA.IdTpAdv = IIf(vtDirfRRAAux(oDirfRRA.NrRRA).IdTpAdv <> "", vtDirfRRAAux(oDirfRRA.NrRRA).IdTpAdv, vtDirfRRA(oDirfRRA.NrRRA).IdTpAdv)
                oDirfRRA.InscrAdv = IIf(vtDirfRRAAux(oDirfRRA.NrRRA).InscrAdv <> "", vtDirfRRAAux(oDirfRRA.NrRRA).InscrAdv, vtDirfRRA(oDirfRRA.NrRRA).InscrAdv)
                oDirfRRA.NomeAdv = IIf(vtDirfRRAAux(oDirfRRA.NrRRA).NomeAdv <> "", vtDirfRRAAux(oDirfRRA.NrRRA).NomeAdv, vtDirfRRA(oDirfRRA.NrRRA).NomeAdv)
                oDirfRRA.NroProcesso = IIf(vtDirfRRAAux(oDirfRRA.NrRRA).NroProcesso <> "", vtDirfRRAAux(oDirfRRA.NrRRA).NroProcesso, vtDirfRRA(oDirfRRA.NrRRA).NroProcesso)
                oDirfRRA.Natureza = IIf(vtDirfRRAAux(oDirfRRA.NrRRA).Natureza <> "", vtDirfRRAAux(oDirfRRA.NrRRA).Natureza, vtDirfRRA(oDirfRRA.NrRRA).Natureza)

                ' Month counts follow the opposite priority to the dependent deductions above. The
                ' stored count wins when it is not zero, and the computed count is used only
                ' otherwise. Counts are never summed.
                oDirfRRA.QTMESES01 = IIf(vtDirfAux(1, 50 + iIndex) <> 0, vtDirfAux(1, 50 + iIndex), vtDirfGlo(1, 50 + iIndex))
                ' For example, a stored 3 and a computed 5 give QTMESES02 = 3, while a stored 0
                ' and a computed 5 give QTMESES02 = 5.
                oDirfRRA.QTMESES02 = IIf(vtDirfAux(2, 50 + iIndex) <> 0, vtDirfAux(2, 50 + iIndex), vtDirfGlo(2, 50 + iIndex))
                oDirfRRA.QTMESES03 = IIf(vtDirfAux(3, 50 + iIndex) <> 0, vtDirfAux(3, 50 + iIndex), vtDirfGlo(3, 50 + iIndex))
                oDirfRRA.QTMESES04 = IIf(vtDirfAux(4, 50 + iIndex) <> 0, vtDirfAux(4, 50 + iIndex), vtDirfGlo(4, 50 + iIndex))
                oDirfRRA.QTMESES05 = IIf(vtDirfAux(5, 50 + iIndex) <> 0, vtDirfAux(5, 50 + iIndex), vtDirfGlo(5, 50 + iIndex))
                oDirfRRA.QTMESES06 = IIf(vtDirfAux(6, 50 + iIndex) <> 0, vtDirfAux(6, 50 + iIndex), vtDirfGlo(6, 50 + iIndex))
                oDirfRRA.QTMESES07 = IIf(vtDirfAux(7, 50 + iIndex) <> 0, vtDirfAux(7, 50 + iIndex), vtDirfGlo(7, 50 + iIndex))
                oDirfRRA.QTMESES08 = IIf(vtDirfAux(8, 50 + iIndex) <> 0, vtDirfAux(8, 50 + iIndex), vtDirfGlo(8, 50 + iIndex))
                oDirfRRA.QTMESES09 = IIf(vtDirfAux(9, 50 + iIndex) <> 0, vtDirfAux(9, 50 + iIndex), vtDirfGlo(9, 50 + iIndex))
                oDirfRRA.QTMESES10 = IIf(vtDirfAux(10, 50 + iIndex) <> 0, vtDirfAux(10, 50 + iIndex), vtDirfGlo(10, 50 + iIndex))
                oDirfRRA.QTMESES11 = IIf(vtDirfAux(11, 50 + iIndex) <> 0, vtDirfAux(11, 50 + iIndex), vtDirfGlo(11, 50 + iIndex))
                oDirfRRA.QTMESES12 = IIf(vtDirfAux(12, 50 + iIndex) <> 0, vtDirfAux(12, 50 + iIndex), vtDirfGlo(12, 50 + iIndex))
                oDirfRRA.QTMESES13 = IIf(vtDirfAux(13, 50 + iIndex) <> 0, vtDirfAux(13, 50 + iIndex), vtDirfGlo(13, 50 + iIndex))
                ' vtDirfAux(14, 50 + slot) is always 0 here, set so either by the read loop or by
                ' the clear. QTMESES14 therefore always comes from vtDirfGlo.
                oDirfRRA.QTMESES14 = IIf(vtDirfAux(14, 50 + iIndex) <> 0, vtDirfAux(14, 50 + iIndex), vtDirfGlo(14, 50 + iIndex))

                ' The RRA amounts in the 60 to 110 blocks are summed as stored plus computed for
                ' all 14 rows, including row 14, which is not recomputed from the months.
                oDirfRRA.RTRT01 = vtDirfGlo(1, 60 + iIndex) + vtDirfAux(1, 60 + iIndex)
                ' For slot 3, vtDirfGlo(2, 63) = 1200 and vtDirfAux(2, 63) = 300 give RTRT02 =
                ' 1500. A slot with no stored record adds zero and writes the computed amount
                ' unchanged.
                oDirfRRA.RTRT02 = vtDirfGlo(2, 60 + iIndex) + vtDirfAux(2, 60 + iIndex)
                oDirfRRA.RTRT03 = vtDirfGlo(3, 60 + iIndex) + vtDirfAux(3, 60 + iIndex)
                oDirfRRA.RTRT04 = vtDirfGlo(4, 60 + iIndex) + vtDirfAux(4, 60 + iIndex)
                oDirfRRA.RTRT05 = vtDirfGlo(5, 60 + iIndex) + vtDirfAux(5, 60 + iIndex)
                oDirfRRA.RTRT06 = vtDirfGlo(6, 60 + iIndex) + vtDirfAux(6, 60 + iIndex)
                oDirfRRA.RTRT07 = vtDirfGlo(7, 60 + iIndex) + vtDirfAux(7, 60 + iIndex)
                oDirfRRA.RTRT08 = vtDirfGlo(8, 60 + iIndex) + vtDirfAux(8, 60 + iIndex)
                oDirfRRA.RTRT09 = vtDirfGlo(9, 60 + iIndex) + vtDirfAux(9, 60 + iIndex)
                oDirfRRA.RTRT10 = vtDirfGlo(10, 60 + iIndex) + vtDirfAux(10, 60 + iIndex)
                oDirfRRA.RTRT11 = vtDirfGlo(11, 60 + iIndex) + vtDirfAux(11, 60 + iIndex)
                oDirfRRA.RTRT12 = vtDirfGlo(12, 60 + iIndex) + vtDirfAux(12, 60 + iIndex)
                oDirfRRA.RTRT13 = vtDirfGlo(13, 60 + iIndex) + vtDirfAux(13, 60 + iIndex)
                oDirfRRA.RTRT14 = vtDirfGlo(14, 60 + iIndex) + vtDirfAux(14, 60 + iIndex)

                ' RTPO is summed from block 70 on both arrays, row by row, including row 14.
                oDirfRRA.RTPO01 = vtDirfGlo(1, 70 + iIndex) + vtDirfAux(1, 70 + iIndex)
                oDirfRRA.RTPO02 = vtDirfGlo(2, 70 + iIndex) + vtDirfAux(2, 70 + iIndex)
                oDirfRRA.RTPO03 = vtDirfGlo(3, 70 + iIndex) + vtDirfAux(3, 70 + iIndex)
                oDirfRRA.RTPO04 = vtDirfGlo(4, 70 + iIndex) + vtDirfAux(4, 70 + iIndex)
                oDirfRRA.RTPO05 = vtDirfGlo(5, 70 + iIndex) + vtDirfAux(5, 70 + iIndex)
                oDirfRRA.RTPO06 = vtDirfGlo(6, 70 + iIndex) + vtDirfAux(6, 70 + iIndex)
                oDirfRRA.RTPO07 = vtDirfGlo(7, 70 + iIndex) + vtDirfAux(7, 70 + iIndex)
                oDirfRRA.RTPO08 = vtDirfGlo(8, 70 + iIndex) + vtDirfAux(8, 70 + iIndex)
                oDirfRRA.RTPO09 = vtDirfGlo(9, 70 + iIndex) + vtDirfAux(9, 70 + iIndex)
                oDirfRRA.RTPO10 = vtDirfGlo(10, 70 + iIndex) + vtDirfAux(10, 70 + iIndex)
                oDirfRRA.RTPO11 = vtDirfGlo(11, 70 + iIndex) + vtDirfAux(11, 70 + iIndex)
                oDirfRRA.RTPO12 = vtDirfGlo(12, 70 + iIndex) + vtDirfAux(12, 70 + iIndex)
                oDirfRRA.RTPO13 = vtDirfGlo(13, 70 + iIndex) + vtDirfAux(13, 70 + iIndex)
                oDirfRRA.RTPO14 = vtDirfGlo(14, 70 + iIndex) + vtDirfAux(14, 70 + iIndex)

                ' RTPA is summed from block 80 on both arrays, row by row, including row 14.
                oDirfRRA.RTPA01 = vtDirfGlo(1, 80 + iIndex) + vtDirfAux(1, 80 + iIndex)
                oDirfRRA.RTPA02 = vtDirfGlo(2, 80 + iIndex) + vtDirfAux(2, 80 + iIndex)
                oDirfRRA.RTPA03 = vtDirfGlo(3, 80 + iIndex) + vtDirfAux(3, 80 + iIndex)
                oDirfRRA.RTPA04 = vtDirfGlo(4, 80 + iIndex) + vtDirfAux(4, 80 + iIndex)
                oDirfRRA.RTPA05 = vtDirfGlo(5, 80 + iIndex) + vtDirfAux(5, 80 + iIndex)
                oDirfRRA.RTPA06 = vtDirfGlo(6, 80 + iIndex) + vtDirfAux(6, 80 + iIndex)
                oDirfRRA.RTPA07 = vtDirfGlo(7, 80 + iIndex) + vtDirfAux(7, 80 + iIndex)
                oDirfRRA.RTPA08 = vtDirfGlo(8, 80 + iIndex) + vtDirfAux(8, 80 + iIndex)
                oDirfRRA.RTPA09 = vtDirfGlo(9, 80 + iIndex) + vtDirfAux(9, 80 + iIndex)
                oDirfRRA.RTPA10 = vtDirfGlo(10, 80 + iIndex) + vtDirfAux(10, 80 + iIndex)
                oDirfRRA.RTPA11 = vtDirfGlo(11, 80 + iIndex) + vtDirfAux(11, 80 + iIndex)
                oDirfRRA.RTPA12 = vtDirfGlo(12, 80 + iIndex) + vtDirfAux(12, 80 + iIndex)
                oDirfRRA.RTPA13 = vtDirfGlo(13, 80 + iIndex) + vtDirfAux(13, 80 + iIndex)
                oDirfRRA.RTPA14 = vtDirfGlo(14, 80 + iIndex) + vtDirfAux(14, 80 + iIndex)

                ' RTIRF is summed from block 90. A computed 45 and a stored 15 give RTIRF01 = 60.
                oDirfRRA.RTIRF01 = vtDirfGlo(1, 90 + iIndex) + vtDirfAux(1, 90 + iIndex)
                oDirfRRA.RTIRF02 = vtDirfGlo(2, 90 + iIndex) + vtDirfAux(2, 90 + iIndex)
                oDirfRRA.RTIRF03 = vtDirfGlo(3, 90 + iIndex) + vtDirfAux(3, 90 + iIndex)
                oDirfRRA.RTIRF04 = vtDirfGlo(4, 90 + iIndex) + vtDirfAux(4, 90 + iIndex)
                oDirfRRA.RTIRF05 = vtDirfGlo(5, 90 + iIndex) + vtDirfAux(5, 90 + iIndex)
                oDirfRRA.RTIRF06 = vtDirfGlo(6, 90 + iIndex) + vtDirfAux(6, 90 + iIndex)
                oDirfRRA.RTIRF07 = vtDirfGlo(7, 90 + iIndex) + vtDirfAux(7, 90 + iIndex)
                oDirfRRA.RTIRF08 = vtDirfGlo(8, 90 + iIndex) + vtDirfAux(8, 90 + iIndex)
                oDirfRRA.RTIRF09 = vtDirfGlo(9, 90 + iIndex) + vtDirfAux(9, 90 + iIndex)
                oDirfRRA.RTIRF10 = vtDirfGlo(10, 90 + iIndex) + vtDirfAux(10, 90 + iIndex)
                oDirfRRA.RTIRF11 = vtDirfGlo(11, 90 + iIndex) + vtDirfAux(11, 90 + iIndex)
                oDirfRRA.RTIRF12 = vtDirfGlo(12, 90 + iIndex) + vtDirfAux(12, 90 + iIndex)
                oDirfRRA.RTIRF13 = vtDirfGlo(13, 90 + iIndex) + vtDirfAux(13, 90 + iIndex)
                oDirfRRA.RTIRF14 = vtDirfGlo(14, 90 + iIndex) + vtDirfAux(14, 90 + iIndex)

                ' RIMOG is summed from block 100 on both arrays, row by row, including row 14.
                oDirfRRA.RIMOG01 = vtDirfGlo(1, 100 + iIndex) + vtDirfAux(1, 100 + iIndex)
                oDirfRRA.RIMOG02 = vtDirfGlo(2, 100 + iIndex) + vtDirfAux(2, 100 + iIndex)
                oDirfRRA.RIMOG03 = vtDirfGlo(3, 100 + iIndex) + vtDirfAux(3, 100 + iIndex)
                oDirfRRA.RIMOG04 = vtDirfGlo(4, 100 + iIndex) + vtDirfAux(4, 100 + iIndex)
                oDirfRRA.RIMOG05 = vtDirfGlo(5, 100 + iIndex) + vtDirfAux(5, 100 + iIndex)
                oDirfRRA.RIMOG06 = vtDirfGlo(6, 100 + iIndex) + vtDirfAux(6, 100 + iIndex)
                oDirfRRA.RIMOG07 = vtDirfGlo(7, 100 + iIndex) + vtDirfAux(7, 100 + iIndex)
                oDirfRRA.RIMOG08 = vtDirfGlo(8, 100 + iIndex) + vtDirfAux(8, 100 + iIndex)
                oDirfRRA.RIMOG09 = vtDirfGlo(9, 100 + iIndex) + vtDirfAux(9, 100 + iIndex)
                oDirfRRA.RIMOG10 = vtDirfGlo(10, 100 + iIndex) + vtDirfAux(10, 100 + iIndex)
                oDirfRRA.RIMOG11 = vtDirfGlo(11, 100 + iIndex) + vtDirfAux(11, 100 + iIndex)
                oDirfRRA.RIMOG12 = vtDirfGlo(12, 100 + iIndex) + vtDirfAux(12, 100 + iIndex)
                oDirfRRA.RIMOG13 = vtDirfGlo(13, 100 + iIndex) + vtDirfAux(13, 100 + iIndex)
                oDirfRRA.RIMOG14 = vtDirfGlo(14, 100 + iIndex) + vtDirfAux(14, 100 + iIndex)

                ' DAJUD comes from block 110 and is the last group written for the slot before it
                ' is saved.
                oDirfRRA.DAJUD01 = vtDirfGlo(1, 110 + iIndex) + vtDirfAux(1, 110 + iIndex)
                oDirfRRA.DAJUD02 = vtDirfGlo(2, 110 + iIndex) + vtDirfAux(2, 110 + iIndex)
                oDirfRRA.DAJUD03 = vtDirfGlo(3, 110 + iIndex) + vtDirfAux(3, 110 + iIndex)
                oDirfRRA.DAJUD04 = vtDirfGlo(4, 110 + iIndex) + vtDirfAux(4, 110 + iIndex)
                oDirfRRA.DAJUD05 = vtDirfGlo(5, 110 + iIndex) + vtDirfAux(5, 110 + iIndex)
                oDirfRRA.DAJUD06 = vtDirfGlo(6, 110 + iIndex) + vtDirfAux(6, 110 + iIndex)
                oDirfRRA.DAJUD07 = vtDirfGlo(7, 110 + iIndex) + vtDirfAux(7, 110 + iIndex)
                oDirfRRA.DAJUD08 = vtDirfGlo(8, 110 + iIndex) + vtDirfAux(8, 110 + iIndex)
                oDirfRRA.DAJUD09 = vtDirfGlo(9, 110 + iIndex) + vtDirfAux(9, 110 + iIndex)
                oDirfRRA.DAJUD10 = vtDirfGlo(10, 110 + iIndex) + vtDirfAux(10, 110 + iIndex)
                oDirfRRA.DAJUD11 = vtDirfGlo(11, 110 + iIndex) + vtDirfAux(11, 110 + iIndex)
                oDirfRRA.DAJUD12 = vtDirfGlo(12, 110 + iIndex) + vtDirfAux(12, 110 + iIndex)
                oDirfRRA.DAJUD13 = vtDirfGlo(13, 110 + iIndex) + vtDirfAux(13, 110 + iIndex)
                oDirfRRA.DAJUD14 = vtDirfGlo(14, 110 + iIndex) + vtDirfAux(14, 110 + iIndex)


                ' Salva runs once for each slot that passed the retention-code test. The slot is
                ' saved with its own NrRRA and its resolved retention code, not the fixed code
                ' used for the lookup.
                oDirfRRA.BuscaChave()
                oDirfRRA.Salva(1)
            End If
        Next iIndex
        ' Reaching this point means every slot has been written. The handle is released just
        ' before the function returns True.
        oDirfRRA = Nothing

        '-----------------------------------------------------------------------------------
        Return True

' Execution reaches this label only through On Error, because the normal path returns True just
' above it.
TrataErro:
        ' The message names the branch and external registration found on oDrf at the time of the
        ' error, and the function then returns False instead of resuming.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & oDrf.NroFilial & " Matr.: " & oDrf.NroMatrExterno)

        ' False tells the caller the run stopped at the failing step, after CR_TrataErros has
        ' handled the message. Nothing after that step runs.
        Return False
    End Function

End Class
