' Merges accumulated DIRF amounts for one beneficiary into the stored record, then writes the
' record back through the oDirf2011 object held in oDrf. fGravaRegDirf first opens a set on
' company, branch, retention code and identification. When MontaSet reports Retorno 0, it copies
' every stored amount into vtDirfAux, where the row is the slot (1 to 14) and the column is the
' amount group, then closes the set and deletes the record. It then reloads the key and
' beneficiary fields and sets each amount to vtDirfGlo plus vtDirfAux, with chkExigSusp choosing
' which vtDirfGlo columns feed the income, dependant deduction and alimony groups. BuscaChave and
' Salva(1) finish the write, and a runtime error returns False after reporting branch and
' registration.
Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Dirf2012ES
Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Returns True only when every step up to and including Salva(1) ran without a runtime error;
	''' pTpPess is copied unchanged into TipoPessoa. It reads and writes the form-level arrays
	''' vtDirfAux and vtDirfGlo and reads sCodEmp, filialAnt, codRetAnt, identifAnt, codPesAnt,
	''' nomeAnt, matrExtAnt and sDenomOutrRend, so all of these must be set before the call. It
	''' tests chkExigSusp three times, so the checkbox must not change while the method runs.
	''' </summary>
	Public Function fGravaRegDirf(pTpPess As Short) As Boolean
		
		' Loop counter for the dependant deduction total; BuscaChave's result is also assigned to
		' it near the end.
		Dim i As Short
		' Starts at zero, like every Double local. Only one of the two loops below runs, so it
		' accumulates exactly once before becoming DedDp14.
		Dim dSomaDed14 As Double
		Dim oDirf As oDirf2011
		
		' Any runtime error from here on, including errors inside the oDirf calls, jumps to TrataErro.
		' The assignments already made on oDirf are then abandoned.
		On Error GoTo TrataErro
		
		' Everything below works through oDirf, but the error handler reads NroFilial and
		' NroMatrExterno from oDrf.
		oDirf = oDrf
		' Only the four key fields are set before the lookup; TipoPessoa, CodPessoa, NomeBenef and
		' NroMatrExterno are filled later, after any existing record has been removed.
		oDirf.CodEmpresa = sCodEmp
		oDirf.NroFilial = filialAnt
		oDirf.CodRetencao = codRetAnt
		oDirf.Identificacao = identifAnt
		oDirf.TotalSet = False
		' MontaSet builds the set for the key just assigned and sets Retorno, which is tested on
		' the next line.
		oDirf.MontaSet()
		' When Retorno is not 0, this block is skipped: nothing is closed or deleted, vtDirfAux is
		' not assigned in this method, and the sums further down add whatever vtDirfAux already
		' holds.
		If oDirf.Retorno = 0 Then
			' Column 1 receives the income slots 01 to 14 in rows 1 to 14. Every group below uses
			' the same layout, where the row equals the property suffix, so row 14 always holds
			' the slot-14 value.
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
			' Columns 2 to 7 keep the row layout for Ded, IR, DedDp, DedPrevOfic, DedPensaoAl and
			' DedPrevPriv in that order. The merge below reads these same column numbers, so the
			' two halves must change together.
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
			' IR goes to column 3; the merge adds vtDirfGlo column 3 to it with no alternate
			' column.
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
			' DedDp goes to column 4. It is the only group whose merge prefers one source over the
			' other instead of adding them, and row 14 copied here is not used in that merge.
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
			' DedPensaoAl goes to column 6; when chkExigSusp is checked, the merge pairs it with
			' vtDirfGlo column 16.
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
			
			' Columns 8 to 20 are never written here. The remaining groups occupy columns 21 to
			' 30, one group per column.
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
			
			' Column 22 holds the IndenRescContrTrab slots; it is added to vtDirfGlo column 22 in
			' the merge.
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
			
			' Column 23 holds the AbonoPecuniario slots.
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
			
			' Column 24 holds the PensaoAposRefor slots.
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
			
			' Column 25 holds the ParcIsentaAposent slots.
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
			
			' Columns 26 and 27 hold a single value each, kept only in row 14; rows 1 to 13 of
			' these columns are not assigned anywhere in this method.
			vtDirfAux(14, 26) = oDirf.LucrosDividPagos1996
			vtDirfAux(14, 27) = oDirf.VlrPagTitualSocioEPP
			
			' Column 28 holds the OutrRendIsentos slots; their denomination text is not copied
			' into the array.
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
			
			' Column 29 holds the MedicoResidente slots.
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
			
			
			' Column 30 holds the VoluntarioFifa slots and is the highest column this method uses.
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
			' From Exclui until Salva, the stored record exists only in vtDirfAux. A runtime error
			' in between jumps to TrataErro and returns False without writing anything back.
			oDirf.FechaSetDirf()
			' Exclui(1) removes the stored record after all of its values have been copied; the
			' record is rebuilt below from the merged values and written by Salva(1).
			oDirf.Exclui(1)
		End If
		
		' The key fields are assigned again after the delete, together with TipoPessoa from
		' pTpPess and the beneficiary data, so they are in place whether or not a record was
		' found.
		oDirf.CodEmpresa = sCodEmp
		oDirf.NroFilial = filialAnt
		oDirf.CodRetencao = codRetAnt
		oDirf.TipoPessoa = pTpPess
		oDirf.Identificacao = identifAnt
		oDirf.CodPessoa = codPesAnt
		oDirf.NomeBenef = nomeAnt
		oDirf.NroMatrExterno = matrExtAnt
		
		
		' When chkExigSusp is unchecked, income comes from vtDirfGlo column 1; when checked, it
		' comes from column 11. vtDirfAux column 1 is added in both cases. Example:
		' vtDirfGlo(3,1)=1000 and vtDirfAux(3,1)=200 give Rend03=1200 when unchecked; when
		' checked, vtDirfGlo(3,11) takes the place of the 1000.
		If VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked = chkExigSusp.Value Then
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
			' Slot 14 here is a plain sum of row 14 of both arrays, unlike DedDp14 further down,
			' which is rebuilt from slots 1 to 13.
			oDirf.Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
		Else
			' Checked case: the alternate column 11 is read only from vtDirfGlo, because the
			' stored record contributes column 1 only.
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
			oDirf.Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
		End If
		
		' Ded and IR have no alternate column and ignore chkExigSusp. Each slot is simply the
		' accumulated value plus the stored value.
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
		
		' Dependant deductions are not added. A nonzero vtDirfGlo value replaces the stored one,
		' and vtDirfAux is used only where vtDirfGlo is zero. Example: vtDirfGlo(2,4)=0 and
		' vtDirfAux(2,4)=150 give DedDp02=150, while vtDirfGlo(2,4)=300 gives 300 whatever
		' vtDirfAux holds.
		If VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked = chkExigSusp.Value Then
			oDirf.DedDp01 = IIf((vtDirfGlo(1, 4) = 0), vtDirfAux(1, 4), vtDirfGlo(1, 4))
			oDirf.DedDp02 = IIf((vtDirfGlo(2, 4) = 0), vtDirfAux(2, 4), vtDirfGlo(2, 4))
			oDirf.DedDp03 = IIf((vtDirfGlo(3, 4) = 0), vtDirfAux(3, 4), vtDirfGlo(3, 4))
			oDirf.DedDp04 = IIf((vtDirfGlo(4, 4) = 0), vtDirfAux(4, 4), vtDirfGlo(4, 4))
			oDirf.DedDp05 = IIf((vtDirfGlo(5, 4) = 0), vtDirfAux(5, 4), vtDirfGlo(5, 4))
			oDirf.DedDp06 = IIf((vtDirfGlo(6, 4) = 0), vtDirfAux(6, 4), vtDirfGlo(6, 4))
			oDirf.DedDp07 = IIf((vtDirfGlo(7, 4) = 0), vtDirfAux(7, 4), vtDirfGlo(7, 4))
			oDirf.DedDp08 = IIf((vtDirfGlo(8, 4) = 0), vtDirfAux(8, 4), vtDirfGlo(8, 4))
			oDirf.DedDp09 = IIf((vtDirfGlo(9, 4) = 0), vtDirfAux(9, 4), vtDirfGlo(9, 4))
			oDirf.DedDp10 = IIf((vtDirfGlo(10, 4) = 0), vtDirfAux(10, 4), vtDirfGlo(10, 4))
			oDirf.DedDp11 = IIf((vtDirfGlo(11, 4) = 0), vtDirfAux(11, 4), vtDirfGlo(11, 4))
			oDirf.DedDp12 = IIf((vtDirfGlo(12, 4) = 0), vtDirfAux(12, 4), vtDirfGlo(12, 4))
			oDirf.DedDp13 = IIf((vtDirfGlo(13, 4) = 0), vtDirfAux(13, 4), vtDirfGlo(13, 4))
			' Slot 14 is not taken from row 14 of either array. It is rebuilt as the total of the
			' thirteen values chosen by the same rule. Example: thirteen slots of 150 give
			' DedDp14=1950, regardless of vtDirfGlo(14,4) or vtDirfAux(14,4).
			For i = 1 To 13
				dSomaDed14 = dSomaDed14 + IIf((vtDirfGlo(i, 4) = 0), vtDirfAux(i, 4), vtDirfGlo(i, 4))
			Next 
			oDirf.DedDp14 = dSomaDed14
		Else
			' Checked case: vtDirfGlo column 14 is both tested and used, but the fallback still
			' reads vtDirfAux column 4, the only column the stored record fills for this group.
			oDirf.DedDp01 = IIf((vtDirfGlo(1, 14) = 0), vtDirfAux(1, 4), vtDirfGlo(1, 14))
			oDirf.DedDp02 = IIf((vtDirfGlo(2, 14) = 0), vtDirfAux(2, 4), vtDirfGlo(2, 14))
			oDirf.DedDp03 = IIf((vtDirfGlo(3, 14) = 0), vtDirfAux(3, 4), vtDirfGlo(3, 14))
			oDirf.DedDp04 = IIf((vtDirfGlo(4, 14) = 0), vtDirfAux(4, 4), vtDirfGlo(4, 14))
			oDirf.DedDp05 = IIf((vtDirfGlo(5, 14) = 0), vtDirfAux(5, 4), vtDirfGlo(5, 14))
			oDirf.DedDp06 = IIf((vtDirfGlo(6, 14) = 0), vtDirfAux(6, 4), vtDirfGlo(6, 14))
			oDirf.DedDp07 = IIf((vtDirfGlo(7, 14) = 0), vtDirfAux(7, 4), vtDirfGlo(7, 14))
			oDirf.DedDp08 = IIf((vtDirfGlo(8, 14) = 0), vtDirfAux(8, 4), vtDirfGlo(8, 14))
			oDirf.DedDp09 = IIf((vtDirfGlo(9, 14) = 0), vtDirfAux(9, 4), vtDirfGlo(9, 14))
			oDirf.DedDp10 = IIf((vtDirfGlo(10, 14) = 0), vtDirfAux(10, 4), vtDirfGlo(10, 14))
			oDirf.DedDp11 = IIf((vtDirfGlo(11, 14) = 0), vtDirfAux(11, 4), vtDirfGlo(11, 14))
			oDirf.DedDp12 = IIf((vtDirfGlo(12, 14) = 0), vtDirfAux(12, 4), vtDirfGlo(12, 14))
			oDirf.DedDp13 = IIf((vtDirfGlo(13, 14) = 0), vtDirfAux(13, 4), vtDirfGlo(13, 14))
			' Same total as the unchecked loop, now over vtDirfGlo column 14 with the fallback to
			' vtDirfAux column 4. dSomaDed14 has not been touched before this point, so the total
			' starts from zero.
			For i = 1 To 13
				dSomaDed14 = dSomaDed14 + IIf((vtDirfGlo(i, 14) = 0), vtDirfAux(i, 4), vtDirfGlo(i, 14))
			Next 
			oDirf.DedDp14 = dSomaDed14
		End If
		
		' Official pension contributions are summed slot by slot from column 5 of both arrays and
		' ignore chkExigSusp.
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
		oDirf.DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)
		
		' Alimony follows the income pattern: vtDirfGlo column 6 when unchecked, column 16 when
		' checked, always plus vtDirfAux column 6.
		If VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked = chkExigSusp.Value Then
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
		
		' From here to the end, every group is vtDirfGlo plus vtDirfAux in the same column,
		' regardless of chkExigSusp; private pension uses column 7.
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
		
		' Column 21 of both arrays, summed per slot including slot 14.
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
		
		
		' Column 22 of both arrays, summed per slot.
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
		
		' Column 23 of both arrays, summed per slot.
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
		
		' Column 24 of both arrays, summed per slot.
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
		
		' Column 25 of both arrays, summed per slot.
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
		
		' Only slot 14 exists for these two fields, matching the single row copied from the stored
		' record.
		oDirf.LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
		oDirf.VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)
		
		' The denomination comes from sDenomOutrRend and is never read from the stored record, so
		' the text written by Salva is the form's value.
		oDirf.OutrRendIsentosDenom = sDenomOutrRend
		
		' Column 28 of both arrays, summed per slot.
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
		
		
		' Column 29 of both arrays, summed per slot.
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
		
		
		' Column 30 of both arrays, summed per slot; this is the last group set before the record
		' is written.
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
		
		' BuscaChave runs only after every key, beneficiary and amount field has been assigned,
		' immediately before Salva(1).
		i = oDirf.BuscaChave
		' Salva(1) writes the merged record. The local reference is cleared only after it returns,
		' so an error inside Salva skips that step.
		oDirf.Salva(1)
		oDirf = Nothing
		' Success is reported only after Salva completes without an error reaching TrataErro.
		fGravaRegDirf = True
		Exit Function
		
TrataErro: 
		' The message passed to CR_TrataErros, along with the error number and description, names
		' the branch and the external registration read from oDrf. The 0 argument is passed
		' through unchanged.
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & oDrf.NroFilial & " Matr.: " & CStr(oDrf.NroMatrExterno))
		' False is the only other result; no partial write is undone here, so after a failure
		' between Exclui and Salva the deleted record is not restored by this method.
		fGravaRegDirf = False
		
	End Function
End Class
