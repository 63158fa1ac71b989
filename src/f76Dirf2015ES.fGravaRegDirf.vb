Partial Friend Class f76Dirf2015ES
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Writes the record for the current beneficiary under codRetAnt and, when it has income, a
	''' second record under code 3562. Each one is merged with the stored record for the same key.
	''' pTpPess is saved as TipoPessoa. Key and beneficiary data come from form fields (sCodEmp,
	''' filialAnt, identifAnt, codPesAnt, nomeAnt, matrExtAnt) that must be set before the call.
	''' Returns True only when every step finishes; any runtime error jumps to ERRO.
	''' </summary>
	Function fGravaRegDirf(ByVal pTpPess As Short) As Boolean
		' Errors raised anywhere below (lookups, deletes, saves or array indexing) jump to ERRO.
		' Each stored record is deleted before its replacement is saved. If an error falls between
		' an Exclui(1) and the next Salva(1), that key is left without a record, and the handler
		' does not write it back.
		On Error GoTo ERRO
        ' i and jj index rows 1 to 14. j indexes columns 1 to 40 when vtDirfAux is cleared, and it
        ' also receives both BuscaChave results. Short covers all of these ranges.
        Dim i, j, jj As Short
        ' Running sum that rebuilds DedDp14 from the thirteen chosen monthly dependent values. It
        ' is set to zero before each of the three loops that use it.
        Dim dTot As Double
		' Every property set, lookup, delete and save in this function goes through this one
		' variable. Values set for the first record are therefore still on it when the 3562 record
		' is built.
		Dim oDirf As oDirf2011
		
		' oDirf is taken from Me.oDrf and used for both lookups, both deletes and both saves.
		oDirf = Me.oDrf
		' Only these four fields are set before MontaSet: company, branch, withholding code and
		' identification. Beneficiary code, name and registration are assigned later, so they are
		' not part of finding the stored record.
		oDirf.CodEmpresa = sCodEmp
		oDirf.NroFilial = filialAnt
		oDirf.CodRetencao = codRetAnt
		oDirf.Identificacao = identifAnt
		' TotalSet is cleared before each of the two MontaSet calls in this function. The outcome
		' of the call is read only through Retorno in the test just below.
		oDirf.TotalSet = False
		oDirf.MontaSet()
		
		' Retorno = 0 is treated as a stored record for this key. Its amounts are copied into
		' vtDirfAux and added back to the new amounts below. When no record is found, vtDirfAux
		' keeps whatever it already holds, and that is what gets added.
		If oDirf.Retorno = 0 Then 
            ' Rows 1 to 13 are the per-period slots and row 14 is the total, as the DedDp14 sum
            ' below shows. The columns used here (1 to 7 and 21 to 30) are the same ones read in
            ' the merge.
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
            ' Row 14 is copied from the stored Rend14 rather than summed from rows 1 to 13. The
            ' merged Rend14 is therefore the stored total plus the new total, even when the stored
            ' months and stored total disagree.
            vtDirfAux(14, 1) = oDirf.Rend14

            ' Column 2 holds the stored Ded values. The Ded merge adds vtDirfGlo column 2 to them
            ' in both checkbox modes.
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

            ' Column 3 holds the stored IR values, which are added back row by row in both
            ' checkbox modes.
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

            ' Column 4 holds the stored dependent deductions. Unlike the neighbouring columns they
            ' are not added: they serve only as a fallback for months whose new value is zero. Row
            ' 14 copied here is never read, because DedDp14 is recomputed from rows 1 to 13.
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

            ' Column 5 holds the stored official pension, which is merged by addition with
            ' vtDirfGlo column 5 whatever chkExigSusp says.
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

            ' Column 6 holds the stored alimony. It is the stored side in both checkbox modes,
            ' even when the new side comes from vtDirfGlo column 16.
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

            ' Column 7 holds the stored private pension, added to vtDirfGlo column 7 in the merge.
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

            ' Columns 21 to 25 receive the exempt categories in field order, DiariasAjudaCusto
            ' through ParcIsentaAposent. Columns 8 to 20 are not written by this read, so whatever
            ' vtDirfAux already holds there stays unchanged.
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

            ' These two amounts exist only as totals, so only row 14 of columns 26 and 27 is read.
            vtDirfAux(14, 26) = oDirf.LucrosDividPagos1996
            vtDirfAux(14, 27) = oDirf.VlrPagTitualSocioEPP

            ' Columns 28 to 30 take the last three monthly exempt categories. Only amounts are
            ' read; the stored OutrRendIsentosDenom text is not copied anywhere.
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

            ' The stored amounts are already held in vtDirfAux, so the stored record is deleted
            ' here and the merged one is written fresh by Salva(1) further down. Reading after
            ' Exclui would leave nothing to merge.
            oDirf.FechaSetDirf()
            oDirf.Exclui(1)
        End If
		
		' Key fields are set again after the delete, together with the beneficiary fields the
		' lookup did not need. TipoPessoa comes from pTpPess and is set only for the save.
		oDirf.CodEmpresa = sCodEmp
		oDirf.NroFilial = filialAnt
		oDirf.CodRetencao = codRetAnt
		oDirf.TipoPessoa = pTpPess
		oDirf.Identificacao = identifAnt
		' CodPessoa, NomeBenef and NroMatrExterno come from the form fields, not from the stored
		' record. A rewritten record therefore carries the current beneficiary code, name and
		' registration even when they differ from what was stored.
		oDirf.CodPessoa = codPesAnt
		oDirf.NomeBenef = nomeAnt
		oDirf.NroMatrExterno = matrExtAnt
		
		' With chkExigSusp checked, new income comes from column 11 of vtDirfGlo instead of column
		' 1. The stored part is column 1 of vtDirfAux either way. Example, checked: vtDirfGlo(3,
		' 11) = 2000 plus stored Rend03 = 1500 gives 3500.
		If Me.chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then 
            ' Amounts are added, not replaced: new 3000 plus stored 2500 gives 5500 in Rend01.
            ' Saving the same vtDirfGlo twice adds it twice, because the first result becomes the
            ' stored value for the second call.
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
            ' Each row is added on its own, so Rend14 equals the sum of Rend01 to Rend13 only if
            ' both inputs already summed their months. Example: new months of 1000 and 2000 with a
            ' new total of 3000, plus a stored total of 1500, give Rend14 = 4500.
            oDirf.Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
        Else 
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
            ' In this mode the new total comes from vtDirfGlo(14, 11), not from column 1, and it
            ' is added to the stored Rend14 in the same way.
            oDirf.Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
        End If

        ' Deductions and tax withheld use columns 2 and 3 whether or not chkExigSusp is checked.
        ' The same holds for official and private pension and for every exempt category below.
        oDirf.Ded01 = vtDirfGlo(1, 2) + vtDirfAux(1, 2)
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
        oDirf.Ded14 = vtDirfGlo(14, 2) + vtDirfAux(14, 2)

        ' Tax withheld merges by addition row by row. Example: a new IR03 of 120 with a stored
        ' IR03 of 80 gives IR03 = 200. IR14 is new row 14 plus stored row 14.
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
        oDirf.IR14 = vtDirfGlo(14, 3) + vtDirfAux(14, 3)

        ' Dependent deductions read vtDirfGlo column 4 when unchecked and column 14 otherwise. As
        ' with income, any value other than vbUnchecked selects the second source.
        If Me.chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then 
            ' Dependent deductions are not added together. A nonzero new month replaces the stored
            ' one, and a zero new month keeps the stored one. Example: new 0 with stored 189.59
            ' gives 189.59; new 379.18 with stored 189.59 gives 379.18. While a stored value
            ' exists, a month cannot be brought back to zero from here.
            oDirf.DedDp01 = If(vtDirfGlo(1, 4) <> 0, vtDirfGlo(1, 4), vtDirfAux(1, 4))
            oDirf.DedDp02 = If(vtDirfGlo(2, 4) <> 0, vtDirfGlo(2, 4), vtDirfAux(2, 4))
            oDirf.DedDp03 = If(vtDirfGlo(3, 4) <> 0, vtDirfGlo(3, 4), vtDirfAux(3, 4))
            oDirf.DedDp04 = If(vtDirfGlo(4, 4) <> 0, vtDirfGlo(4, 4), vtDirfAux(4, 4))
            oDirf.DedDp05 = If(vtDirfGlo(5, 4) <> 0, vtDirfGlo(5, 4), vtDirfAux(5, 4))
            oDirf.DedDp06 = If(vtDirfGlo(6, 4) <> 0, vtDirfGlo(6, 4), vtDirfAux(6, 4))
            oDirf.DedDp07 = If(vtDirfGlo(7, 4) <> 0, vtDirfGlo(7, 4), vtDirfAux(7, 4))
            oDirf.DedDp08 = If(vtDirfGlo(8, 4) <> 0, vtDirfGlo(8, 4), vtDirfAux(8, 4))
            oDirf.DedDp09 = If(vtDirfGlo(9, 4) <> 0, vtDirfGlo(9, 4), vtDirfAux(9, 4))
            oDirf.DedDp10 = If(vtDirfGlo(10, 4) <> 0, vtDirfGlo(10, 4), vtDirfAux(10, 4))
            oDirf.DedDp11 = If(vtDirfGlo(11, 4) <> 0, vtDirfGlo(11, 4), vtDirfAux(11, 4))
            oDirf.DedDp12 = If(vtDirfGlo(12, 4) <> 0, vtDirfGlo(12, 4), vtDirfAux(12, 4))
            oDirf.DedDp13 = If(vtDirfGlo(13, 4) <> 0, vtDirfGlo(13, 4), vtDirfAux(13, 4))
            ' DedDp14 is rebuilt from the thirteen chosen months instead of merged from row 14, so
            ' it always equals their sum. Example: 189.59 in months 1 to 3 and zero elsewhere
            ' gives 568.77.
            dTot = 0
            ' The loop repeats the thirteen month choices made just above, so DedDp14 matches them
            ' exactly. Row 14 of vtDirfGlo columns 4 and 14 is never consulted.
            For i = 1 To 13
                dTot = dTot + If(vtDirfGlo(i, 4) <> 0, vtDirfGlo(i, 4), vtDirfAux(i, 4))
            Next i
            oDirf.DedDp14 = dTot
        Else 
            ' Same replace-or-keep rule as the unchecked branch, but the new value comes from
            ' column 14 of vtDirfGlo. Stored values still come from column 4 of vtDirfAux.
            oDirf.DedDp01 = If(vtDirfGlo(1, 14) <> 0, vtDirfGlo(1, 14), vtDirfAux(1, 4))
            oDirf.DedDp02 = If(vtDirfGlo(2, 14) <> 0, vtDirfGlo(2, 14), vtDirfAux(2, 4))
            oDirf.DedDp03 = If(vtDirfGlo(3, 14) <> 0, vtDirfGlo(3, 14), vtDirfAux(3, 4))
            oDirf.DedDp04 = If(vtDirfGlo(4, 14) <> 0, vtDirfGlo(4, 14), vtDirfAux(4, 4))
            oDirf.DedDp05 = If(vtDirfGlo(5, 14) <> 0, vtDirfGlo(5, 14), vtDirfAux(5, 4))
            oDirf.DedDp06 = If(vtDirfGlo(6, 14) <> 0, vtDirfGlo(6, 14), vtDirfAux(6, 4))
            oDirf.DedDp07 = If(vtDirfGlo(7, 14) <> 0, vtDirfGlo(7, 14), vtDirfAux(7, 4))
            oDirf.DedDp08 = If(vtDirfGlo(8, 14) <> 0, vtDirfGlo(8, 14), vtDirfAux(8, 4))
            oDirf.DedDp09 = If(vtDirfGlo(9, 14) <> 0, vtDirfGlo(9, 14), vtDirfAux(9, 4))
            oDirf.DedDp10 = If(vtDirfGlo(10, 14) <> 0, vtDirfGlo(10, 14), vtDirfAux(10, 4))
            oDirf.DedDp11 = If(vtDirfGlo(11, 14) <> 0, vtDirfGlo(11, 14), vtDirfAux(11, 4))
            oDirf.DedDp12 = If(vtDirfGlo(12, 14) <> 0, vtDirfGlo(12, 14), vtDirfAux(12, 4))
            oDirf.DedDp13 = If(vtDirfGlo(13, 14) <> 0, vtDirfGlo(13, 14), vtDirfAux(13, 4))
            ' Example for this branch: column 14 holds 100 in months 1 and 2 and zero elsewhere,
            ' and the stored DedDp03 is 50. Then DedDp01 = DedDp02 = 100 and DedDp03 = 50, so
            ' DedDp14 = 250.
            dTot = 0
            For i = 1 To 13
                dTot = dTot + If(vtDirfGlo(i, 14) <> 0, vtDirfGlo(i, 14), vtDirfAux(i, 4))
            Next i
            oDirf.DedDp14 = dTot
        End If

        ' Official pension adds column 5 of both arrays. Example: a new 275 plus a stored 275 for
        ' month 4 gives DedPrevOfic04 = 550. A month whose new value is zero keeps the stored
        ' amount unchanged.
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
        ' DedPrevOfic14 is the new total plus the stored total, as with income. It is not rebuilt
        ' from the monthly values the way DedDp14 is.
        oDirf.DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)

        ' Alimony follows the checkbox the same way income does. It uses column 16 of vtDirfGlo
        ' when checked and column 6 otherwise, and is always added to stored column 6.
        If Me.chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then 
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

        ' Private pension adds column 7 of both arrays, totals row included, and does not depend
        ' on chkExigSusp.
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

        ' vtDirfGlo columns 21 to 25 feed DiariasAjudaCusto, IndenRescContrTrab, AbonoPecuniario,
        ' PensaoAposRefor and ParcIsentaAposent. This is the same column order used when the
        ' stored record was read into vtDirfAux.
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

        ' Only the totals row is merged for these two.
        oDirf.LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
        oDirf.VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)

        ' The description is replaced by sDenomOutrRend, not merged with the stored one.
        oDirf.OutrRendIsentosDenom = sDenomOutrRend
        ' Columns 28 to 30 feed the last three exempt categories, again new plus stored for rows 1
        ' to 14.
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

        ' A key lookup precedes Salva(1) on both save paths.
        j = oDirf.BuscaChave()
        ' This save happens before vtDirfAux is cleared, so every amount it writes was built from
        ' the codRetAnt stored values. The clearing and the 3562 reads that follow do not reach
        ' it.
        oDirf.Salva(1)

        ' Clears every cell in rows 1 to 14 and columns 1 to 40, so vtDirfAux must be at least
        ' that large. This leaves columns 31 to 37 at zero when no 3562 record is found below, so
        ' nothing left over from the codRetAnt read is added into that record.
        For i = 1 To 14
            For j = 1 To 40
                vtDirfAux(i, j) = 0
            Next j
        Next i
		
		' The 3562 lookup sets the same key fields as the first lookup, and only CodRetencao
		' changes. The beneficiary fields from the first record are still set on oDirf during this
		' lookup.
		oDirf.CodEmpresa = sCodEmp
		oDirf.NroFilial = filialAnt
		' The second record always uses withholding code 3562, whatever codRetAnt holds. If
		' codRetAnt is 3562 itself, this lookup finds the record just saved above.
		oDirf.CodRetencao = "3562"
		oDirf.Identificacao = identifAnt
		' TotalSet is cleared again, so this MontaSet call runs with the same setting as the first
		' lookup.
		oDirf.TotalSet = False
		oDirf.MontaSet()
		
		' Only income, deductions, tax, dependents, official pension, alimony and private pension
		' are read for 3562, into columns 31 to 37. Exempt categories are not carried over from
		' the stored record.
		If oDirf.Retorno = 0 Then 
            ' Columns 31 to 37 mirror columns 1 to 7 in field order: income, deductions, tax,
            ' dependents, official pension, alimony and private pension.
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

            ' Column 34 holds the stored 3562 dependent deductions. Below, they are used only
            ' where the new month is zero.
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

            ' Same delete-then-rewrite order as the first record. The stored 3562 record is gone
            ' after this line and comes back only through the save inside the If below.
            oDirf.FechaSetDirf()
            oDirf.Exclui(1)
        End If
		
		' The 3562 record is written only when the income total in row 14, new plus stored, is
		' above zero. When that total is zero or less, a stored 3562 record deleted above is not
		' written back.
		If vtDirfGlo(14, 31) + vtDirfAux(14, 31) > 0 Then 
			' Example for the test above: a new row-14 income of 0 with a stored Rend14 of 800
			' gives 800, so the record is rewritten. A new value of -100 with a stored 50 gives
			' -50, and nothing is saved. With no stored 3562 record, the stored side is zero
			' because of the clearing loop.
			oDirf.CodEmpresa = sCodEmp
			oDirf.NroFilial = filialAnt
			' Key and beneficiary fields are set in the same order as for the first record, with
			' CodRetencao fixed at 3562 and TipoPessoa again from pTpPess.
			oDirf.CodRetencao = "3562"
			oDirf.TipoPessoa = pTpPess
			oDirf.Identificacao = identifAnt
			oDirf.CodPessoa = codPesAnt
			oDirf.NomeBenef = nomeAnt
			oDirf.NroMatrExterno = matrExtAnt
			
			' Additive merge as in the first record, reading columns 31 to 33 and 35 to 37 from
			' both arrays. Dependents in column 34 follow the replace-or-keep rule below instead.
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
			' Rend14 here is the same sum the If above tested, so any 3562 record saved by this
			' code has Rend14 above zero.
			oDirf.Rend14 = vtDirfGlo(14, 31) + vtDirfAux(14, 31)
			
			' Deductions and tax in columns 32 and 33 add new and stored values row by row. The
			' first record's income and alimony switch with chkExigSusp, but nothing here reads
			' it.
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
			
			' Caso exist alguma dedução de dependdente zero as deduções dos demais meses
			For i = 1 To 13
				' Only a value above zero counts; a zero or negative month is passed over. The
				' zeroing writes into vtDirfGlo itself, so the later months stay zero in that
				' array after this function returns, not only in the record saved here. Row 1 is
				' never cleared, and row 14 is left untouched.
				If vtDirfGlo(i, 34) > 0 Then 
					' Example: positive values in months 3 and 7 set rows 4 to 13 to zero, month 7
					' included, and leave rows 1 to 3 alone. When i reaches 13, the inner loop
					' runs no times.
					For jj = i + 1 To 13
						vtDirfGlo(jj, 34) = 0
					Next jj
					' Exit For stops at the first positive month, so every later month is cleared.
					' Earlier months keep their zero or negative values, and a negative one is
					' still used below, because that test checks for nonzero rather than positive.
					Exit For
				End If
			Next i
			' After the zeroing above, a cleared month falls back to the stored 3562 value rather
			' than becoming zero. Example: vtDirfGlo rows 2 and 5 of column 34 hold 189.59 each
			' and the stored DedDp05 is 50. Row 5 is cleared, so DedDp02 = 189.59 and DedDp05 =
			' 50.
			oDirf.DedDp01 = If(vtDirfGlo(1, 34) <> 0, vtDirfGlo(1, 34), vtDirfAux(1, 34))
			oDirf.DedDp02 = If(vtDirfGlo(2, 34) <> 0, vtDirfGlo(2, 34), vtDirfAux(2, 34))
			oDirf.DedDp03 = If(vtDirfGlo(3, 34) <> 0, vtDirfGlo(3, 34), vtDirfAux(3, 34))
			oDirf.DedDp04 = If(vtDirfGlo(4, 34) <> 0, vtDirfGlo(4, 34), vtDirfAux(4, 34))
			oDirf.DedDp05 = If(vtDirfGlo(5, 34) <> 0, vtDirfGlo(5, 34), vtDirfAux(5, 34))
			oDirf.DedDp06 = If(vtDirfGlo(6, 34) <> 0, vtDirfGlo(6, 34), vtDirfAux(6, 34))
			oDirf.DedDp07 = If(vtDirfGlo(7, 34) <> 0, vtDirfGlo(7, 34), vtDirfAux(7, 34))
			oDirf.DedDp08 = If(vtDirfGlo(8, 34) <> 0, vtDirfGlo(8, 34), vtDirfAux(8, 34))
			oDirf.DedDp09 = If(vtDirfGlo(9, 34) <> 0, vtDirfGlo(9, 34), vtDirfAux(9, 34))
			oDirf.DedDp10 = If(vtDirfGlo(10, 34) <> 0, vtDirfGlo(10, 34), vtDirfAux(10, 34))
			oDirf.DedDp11 = If(vtDirfGlo(11, 34) <> 0, vtDirfGlo(11, 34), vtDirfAux(11, 34))
			oDirf.DedDp12 = If(vtDirfGlo(12, 34) <> 0, vtDirfGlo(12, 34), vtDirfAux(12, 34))
			oDirf.DedDp13 = If(vtDirfGlo(13, 34) <> 0, vtDirfGlo(13, 34), vtDirfAux(13, 34))
			' The total is the sum of rows 1 to 13 after the zeroing and fallback, so
			' vtDirfGlo(14, 34) and vtDirfAux(14, 34) play no part. With the example above and
			' nothing else stored, DedDp14 = 239.59.
			dTot = 0
			For i = 1 To 13
				dTot = dTot + If(vtDirfGlo(i, 34) <> 0, vtDirfGlo(i, 34), vtDirfAux(i, 34))
			Next i
			oDirf.DedDp14 = dTot
			
			' Official pension for 3562 adds column 35 of both arrays, totals row included.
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
			
			' Income, dependents and alimony for 3562 ignore chkExigSusp and always read vtDirfGlo
			' columns 31, 34 and 36. The first record switches to columns 11, 14 and 16 when the
			' box is not unchecked.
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
			
			' Private pension for 3562 adds column 37 of both arrays. This is the last category
			' carried into the second record.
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
			
			' oDirf was filled for the codRetAnt record above, so every exempt field and the
			' description are set explicitly here. This keeps those amounts off the 3562 record.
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
			
			' The two totals-only fields are cleared as well, since the first record set them from
			' columns 26 and 27.
			oDirf.LucrosDividPagos1996 = 0
			oDirf.VlrPagTitualSocioEPP = 0
			
			' The description is set to an empty string so the sDenomOutrRend text assigned for
			' the first record is not saved with the 3562 record.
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
			
			' Same BuscaChave-then-Salva(1) pair as for the first record, now with CodRetencao
			' 3562 and the values built above.
			j = oDirf.BuscaChave()
			oDirf.Salva(1)
		End If
		
		' Only the local reference is cleared. Me.oDrf is not changed by this assignment, and the
		' error handler reads from it.
		oDirf = Nothing
		' True is set only here: after the first save, and after the 3562 step has either saved or
		' been skipped by the income test.
		fGravaRegDirf = True
		' Exit Function keeps control from falling into the ERRO block when everything succeeded.
		Exit Function
		
' This label is reached only through On Error GoTo. The number and description passed on belong to
' the runtime error that caused the jump.
ERRO: 
		' fGravaRegDirf is never assigned on this path, so the caller gets False. The message
		' takes branch and registration from Me.oDrf.
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & CStr(Me.oDrf.NroFilial) & " Matr.: " & CStr(Me.oDrf.NroMatrExterno))
		Exit Function
	End Function
End Class
