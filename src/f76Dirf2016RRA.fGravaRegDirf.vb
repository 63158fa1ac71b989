Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Dirf2016RRA
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Writes the merged withholding records for the current employee. Key and names come from
	''' sCodEmp, filialAnt, codRetAnt, identifAnt, codPesAnt, nomeAnt and matrExtAnt, and vtDirfGlo
	''' must hold this run's values. In order, it writes the main record under codRetAnt, the PLR
	''' record under code 3562 and up to ten RRA slots under code 1889, each with per-dependent
	''' alimony details. Returns True when all finish, False after a runtime error, or
	''' fGravaOccorDepPAlim's result when a dependent check stops it early.
	''' </summary>
	Public Function fGravaRegDirf(ByVal pTpPess As Short) As Boolean
		
		Dim iCR_Field As Short
		
		' Any runtime error jumps to CR_TrataErros with no resume. A failure between an Exclui and
		' its matching Salva leaves that stored record deleted, with its amounts held only in
		' vtDirfAux.
		On Error GoTo CR_TrataErros
		
		Dim iContr As Short
		Dim iContrPLR As Short
		Dim iContrPLRa As Short
		Dim iQtdeDep As Short
		Dim dTotalDed14 As Double
		Dim dSomatorio As Double
		Dim rsDep As ADODB.Recordset
		Dim oDirf As oDirf2011
		Dim sIdTpAdv As String
		Dim sInscrAdv As String
		Dim sNomeAdv As String
		Dim sNroProcesso As String
		
		' oDirf refers to oDrf and serves both the main and the PLR record.
		oDirf = oDrf
		
		' Only the four key fields are set before the lookup, and MontaSet finds the stored main
		' row with them. The same four values are assigned again before the write, this time
		' together with the beneficiary fields.
		oDirf.CodEmpresa = sCodEmp
		oDirf.NroFilial = filialAnt
		oDirf.CodRetencao = codRetAnt
		oDirf.Identificacao = identifAnt
		' TotalSet False followed by MontaSet is the lookup used for every read here. Retorno 0
		' means a row was found, and the RRA loop keeps reading while it stays 0.
		oDirf.TotalSet = False
		' The outcome is read from oDirf.Retorno just after this call. A nonzero value means no
		' stored main record, and the merge then adds whatever vtDirfAux columns 1 to 30 already
		' hold. Those columns are zero when an earlier call ran through the clearing loops further
		' down.
		oDirf.MontaSet()
		' The stored record for the same company, branch, withholding code and identification is
		' copied into vtDirfAux and then deleted. The Salva below then writes one record holding
		' this run's values plus the stored ones. Deleting before copying would lose the stored
		' amounts.
		If oDirf.Retorno = 0 Then
			' vtDirfAux is indexed as (entry, column). Rows 1 to 14 are the entries of each
			' category, and each category has a fixed column: 1 to 7 for Rend, Ded, IR, DedDp,
			' DedPrevOfic, DedPensaoAl and DedPrevPriv, then 21 to 30 for the rest. The merge
			' reads vtDirfGlo with the same column numbers, so a category moved here must move
			' there too.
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
			'Informações Complementares do Declarante na DIRF 1997
			vtDirfAux(14, 26) = oDirf.LucrosDividPagos1996
			' This method reads and writes only entry 14 of columns 26 and 27. These two
			' complementary amounts are single figures, not per-entry amounts like the categories
			' around them.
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
			' FechaSetDirf closes the set opened by MontaSet, and it comes after the last property
			' read above. Exclui then removes the row whose values were just copied.
			oDirf.FechaSetDirf()
			oDirf.Exclui(1)
		End If
		
		' TipoPessoa, CodPessoa, NomeBenef and NroMatrExterno are set only for the write; the read
		' above sets the key fields alone.
		oDirf.CodEmpresa = sCodEmp
		oDirf.NroFilial = filialAnt
		oDirf.CodRetencao = codRetAnt
		' pTpPess is the only parameter. It goes into TipoPessoa of every row this method saves:
		' the main, PLR and RRA rows and all three kinds of dependent detail.
		oDirf.TipoPessoa = pTpPess
		oDirf.Identificacao = identifAnt
		' codPesAnt is saved as the beneficiary's person code and is also the filter of every
		' dependent query below. The dependents who share alimony are therefore always those of
		' this same person.
		oDirf.CodPessoa = codPesAnt
		oDirf.NomeBenef = nomeAnt
		oDirf.NroMatrExterno = matrExtAnt
		' When chkExigSusp is checked, income comes from column 11 of vtDirfGlo instead of column
		' 1. The stored side is still column 1 of vtDirfAux, since that is where the read above
		' put it.
		If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			' Income is added entry by entry, entry 14 included, rather than rebuilt from entries
			' 1 to 13. Example: this run's 3000.00 in Rend05 and a stored 2500.00 give 5500.00,
			' and a month this run leaves at 0 keeps its stored amount.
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
			oDirf.Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
		End If
		' Deductions and withheld tax are added month by month, including entry 14, so stored and
		' new totals combine. Example: stored IR03 120.00 plus this run's 80.00 gives 200.00.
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
		' This is the second of three tests of the same checkbox. Together the tests pick columns
		' 1, 4 and 6 of vtDirfGlo when it is unchecked, and columns 11, 14 and 16 when it is
		' checked. Every other category reads the same vtDirfGlo column whatever the checkbox
		' says.
		If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			' Dependent deductions are not added. This run's monthly value wins when nonzero, and
			' the stored value is used only for months this run left at zero, so a month is never
			' counted twice. Example: this run 189.59 and stored 189.59 give 189.59, not 379.18.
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
			oDirf.DedDp13 = IIf(vtDirfGlo(13, 4) <> 0, vtDirfGlo(13, 4), vtDirfAux(13, 4))
			' dTotalDed14 is zeroed here because the same variable is reused by the checked branch
			' and by the PLR record, and a leftover sum would inflate DedDp14.
			dTotalDed14 = 0
			' DedDp14 is rebuilt as the sum of the chosen months 1 to 13 instead of merging the
			' two totals. Example: 189.59 chosen in months 1 to 12 and 0 in month 13 gives
			' 2275.08.
			For iContr = 1 To 13
				' The loop repeats the thirteen choices made above rather than reading DedDp01 to
				' DedDp13 back, so DedDp14 ends up equal to their sum. Any change to the choosing
				' rule above must be made in this loop too, or entry 14 will disagree with the
				' months.
				dTotalDed14 = dTotalDed14 + IIf(vtDirfGlo(iContr, 4) <> 0, vtDirfGlo(iContr, 4), vtDirfAux(iContr, 4))
			Next iContr
			oDirf.DedDp14 = dTotalDed14
		Else
			' The same switch applies to dependent deductions: column 14 of vtDirfGlo is paired
			' with column 4 of vtDirfAux, and DedDp14 is rebuilt from those choices.
			oDirf.DedDp01 = IIf(vtDirfGlo(1, 14) <> 0, vtDirfGlo(1, 14), vtDirfAux(1, 4))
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
			dTotalDed14 = 0
			For iContr = 1 To 13
				dTotalDed14 = dTotalDed14 + IIf(vtDirfGlo(iContr, 14) <> 0, vtDirfGlo(iContr, 14), vtDirfAux(iContr, 4))
			Next iContr
			oDirf.DedDp14 = dTotalDed14
		End If
		' DedPrevOfic, DedPrevPriv and the categories in columns 21 to 30 are always merged the
		' same way: this run plus stored, with no checkbox switch and no choosing rule.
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
		If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			' These merged alimony entries are what the dependent split below divides.
			' DedPensaoAl14 as written here is the total that the per-dependent sum is checked
			' against.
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
			' The same switch applies to alimony: column 16 of vtDirfGlo is paired with column 6
			' of vtDirfAux, and the alimony split below works on this merged result.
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
		' A category this run does not carry keeps its stored amounts. Example:
		' DiariasAjudaCusto12 with 0 from this run and 350.00 stored is written as 350.00.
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
		'Informações Complementares do Declarante na DIRF 1997
		oDirf.LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
		oDirf.VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)
		' The denomination is taken from sDenomOutrRend as it stands, not merged with the stored
		' one.
		oDirf.OutrRendIsentosDenom = sDenomOutrRend
		' Only the amounts merge. An empty sDenomOutrRend is written as an empty denomination even
		' when stored OutrRendIsentos amounts are carried forward.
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
		' Every Salva in this method follows a BuscaChave call made after all fields are assigned.
		' A field assigned after this pair is not part of the row Salva writes, so new fields
		' belong above it.
		Call oDirf.BuscaChave()
		' After Salva, oDirf keeps the merged values. The alimony split reads DedPensaoAl01 to
		' DedPensaoAl14 from it, both for the single-dependent case and for the final check, so
		' oDirf must not be reloaded before the split ends.
		oDirf.Salva(1)
		' verifica se há Dep.P/PensaoAlimenticia por dependente
		If oDirf.DedPensaoAl14 Then
			' The If above treats the Double DedPensaoAl14 as a Boolean. Any nonzero total,
			' negative ones included, starts the split, and a total of exactly 0 skips it.
			iQtdeDep = 0
			' Counting first tells the loop whether to hand everything to one dependent or to
			' split across several.
			Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
			Sql = Sql & " AND depBenefPenJudic = 1"
			' The count and the list query below use the same filter on depCodPessoa and
			' depBenefPenJudic. iQtdeDep therefore matches the rows the loop walks, as long as the
			' table does not change between the two queries.
			rsDep = HSIS.BDConexao.Execute(Sql, , 0)
			' A leading "0" is concatenated and the text is converted back to Short, so a count of
			' 3 becomes "03" and then 3.
			iQtdeDep = 0 & rsDep.Fields("c").Value
			rsDep.Close()
			' Rows come in ascending depNroDepend, which is also the NrOcr of each detail row. A
			' failing subgroup check therefore names the first such dependent in that order.
			Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
			Sql = Sql & " AND depBenefPenJudic = 1"
			Sql = Sql & " ORDER BY depNroDepend ASC"
			rsDep = HSIS.BDConexao.Execute(Sql, , 0)
			' With alimony but no qualifying dependent, the occurrence is logged and the method
			' returns at once. The PLR and RRA records for this employee are then not written, and
			' the return value is whatever fGravaOccorDepPAlim returns.
			If rsDep.EOF Then
				' Erro sem dependentes.
				fGravaRegDirf = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
				' Returning here also leaves vtDirfAux and vtDirfRRAAux uncleared, because the
				' clearing loops further down are not reached. The main record itself was already
				' saved above.
				rsDep.Close()
				Exit Function
			End If
			' dSomatorio restarts at 0 for this split only. Each dependent's RTPA14 is added to it
			' as that dependent's detail is written.
			dSomatorio = 0
			Do While Not rsDep.EOF
				' A null depIdDep1 is stored as 0, which the check below treats the same as an
				' explicit zero subgroup. iIdSubGrupo is not declared in this method, so the value
				' set here stays visible outside this loop.
				If IsDBNull(rsDep.Fields("depIdDep1").Value) Then
					iIdSubGrupo = 0
				Else
					iIdSubGrupo = rsDep.Fields("depIdDep1").Value
				End If
				' A subgroup in depIdDep1 is required only when there are two or more dependents;
				' with a single dependent, a null or zero subgroup is accepted. Returning here
				' skips all later sections, while details already saved for earlier dependents
				' stay saved.
				If iQtdeDep > 1 And iIdSubGrupo = 0 Then
					' Erro com dependente sem subgrupo.
					fGravaRegDirf = fGravaOccorDepPAlim("Há dependente para pensão sobre salário sem indicação de subgrupo. " & "Nro. Dep.: " & rsDep.Fields("depNroDepend").Value)
					rsDep.Close()
					Exit Function
				End If
				' Obtém dados da DIRF - Dependentes - Previamente incluídos pelo Lote.
				oDrfDet.CodEmpresa = sCodEmp
				' A detail row is keyed by company, branch, retention code, identification, TpDet,
				' NrRRA and NrOcr. TpDet is 1 here, 2 in the PLR split and 3 in the RRA split, and
				' NrOcr is the dependent number, so each dependent of each record has a row of its
				' own.
				oDrfDet.NroFilial = filialAnt
				oDrfDet.CodRetencao = codRetAnt
				oDrfDet.Identificacao = identifAnt
				oDrfDet.TpDet = 1 'Dependente
				oDrfDet.NrRRA = 0
				oDrfDet.NrOcr = rsDep.Fields("depNroDepend").Value 'Codigo Dependente
				oDrfDet.TotalSet = False 'Obtem todos os Registros
				oDrfDet.MontaSet()
				If oDrfDet.Retorno = 0 Then
					' iQtdeDep counts qualifying dependents in DEPENDENTE, not stored detail rows,
					' so the choice between the single and multiple paths depends on that table
					' alone.
					If iQtdeDep = 1 Then
						' With one dependent, the stored monthly amounts go to column 131 of
						' vtDirfAux; with several, sMoveDepPaSalAux handles them.
						vtDirfAux(1, 131) = oDrfDet.RTPA01
						vtDirfAux(2, 131) = oDrfDet.RTPA02
						vtDirfAux(3, 131) = oDrfDet.RTPA03
						vtDirfAux(4, 131) = oDrfDet.RTPA04
						vtDirfAux(5, 131) = oDrfDet.RTPA05
						vtDirfAux(6, 131) = oDrfDet.RTPA06
						vtDirfAux(7, 131) = oDrfDet.RTPA07
						vtDirfAux(8, 131) = oDrfDet.RTPA08
						vtDirfAux(9, 131) = oDrfDet.RTPA09
						vtDirfAux(10, 131) = oDrfDet.RTPA10
						vtDirfAux(11, 131) = oDrfDet.RTPA11
						vtDirfAux(12, 131) = oDrfDet.RTPA12
						vtDirfAux(13, 131) = oDrfDet.RTPA13
						vtDirfAux(14, 131) = oDrfDet.RTPA14
					Else
						sMoveDepPaSalAux()
					End If
					' The stored detail is deleted only when the lookup found one. The row saved
					' below is written whether or not a stored row existed.
					oDrfDet.Exclui(1)
				End If
				' Every field is assigned again after the lookup and delete, now including
				' TipoPessoa and CodPessoa, which the lookup did not set.
				oDrfDet.CodEmpresa = sCodEmp
				oDrfDet.NroFilial = filialAnt
				oDrfDet.CodRetencao = codRetAnt
				oDrfDet.TipoPessoa = pTpPess
				oDrfDet.Identificacao = identifAnt
				oDrfDet.TpDet = 1 'Dependente
				oDrfDet.NrRRA = 0
				oDrfDet.NrOcr = rsDep.Fields("depNroDepend").Value 'Codigo Dependente
				oDrfDet.CodPessoa = codPesAnt 'Colaborador
				' NomeBenef is overwritten three lines below with the dependent's name, so the
				' saved row carries the dependent's name, not the employee's.
				oDrfDet.NomeBenef = nomeAnt 'Colaborador
				oDrfDet.NroMatrExterno = matrExtAnt 'Colaborador
				' Concatenating with "" turns a null column into an empty string instead of
				' raising an error, so a dependent with no CPF, name or birth date is still
				' written.
				oDrfDet.DepCPF = "" & rsDep.Fields("depCPFNumeroDigito").Value
				oDrfDet.NomeBenef = "" & rsDep.Fields("depNomeDepend").Value
				oDrfDet.DepDtNascto = "" & rsDep.Fields("depDataNascDep").Value
				' The relation is computed by oModObj.CR_f77RelDependDIRF from the person code and
				' dependent number of this same row.
				oDrfDet.DepRelacao = oModObj.CR_f77RelDependDIRF(rsDep.Fields("depCodPessoa").Value, rsDep.Fields("depNroDepend").Value)
				' A single dependent receives the full merged monthly alimony, so dSomatorio
				' equals DedPensaoAl14 and the check after the loop always passes in this case.
				If iQtdeDep = 1 Then
					oDrfDet.RTPA01 = oDirf.DedPensaoAl01
					oDrfDet.RTPA02 = oDirf.DedPensaoAl02
					oDrfDet.RTPA03 = oDirf.DedPensaoAl03
					oDrfDet.RTPA04 = oDirf.DedPensaoAl04
					oDrfDet.RTPA05 = oDirf.DedPensaoAl05
					oDrfDet.RTPA06 = oDirf.DedPensaoAl06
					oDrfDet.RTPA07 = oDirf.DedPensaoAl07
					oDrfDet.RTPA08 = oDirf.DedPensaoAl08
					oDrfDet.RTPA09 = oDirf.DedPensaoAl09
					oDrfDet.RTPA10 = oDirf.DedPensaoAl10
					oDrfDet.RTPA11 = oDirf.DedPensaoAl11
					oDrfDet.RTPA12 = oDirf.DedPensaoAl12
					oDrfDet.RTPA13 = oDirf.DedPensaoAl13
					oDrfDet.RTPA14 = oDirf.DedPensaoAl14
					dSomatorio = dSomatorio + oDirf.DedPensaoAl14
				Else
					' With several dependents, the per-dependent amounts come from
					' sMoveDepPaSalDef, and only the RTPA14 it leaves on oDrfDet counts toward the
					' check.
					sMoveDepPaSalDef()
					dSomatorio = dSomatorio + oDrfDet.RTPA14
				End If
				' One detail row is saved for each qualifying dependent, and each is saved before
				' the next dependent is checked.
				Call oDrfDet.BuscaChave()
				oDrfDet.Salva(1)
				rsDep.MoveNext()
			Loop 
			' Example: an alimony total of 1000.00 split among three dependents as 333.33 each
			' sums to 999.99. That is not equal to 1000.00, so the mismatch occurrence below is
			' logged and the method goes on.
			rsDep.Close()
			' The comparison is exact on Doubles, so a split must add up to the total itself, not
			' merely to the same cents. A mismatch only logs an occurrence; processing continues,
			' and the method can still return True at the end.
			If oDirf.DedPensaoAl14 <> dSomatorio Then
				' Erro somatório diferente.
				fGravaRegDirf = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia Salário por dependente não confere " & "com o valor total assinalado")
			End If
		End If
		' vtDirfAux persists between calls and sections. Clearing all 14 by 260 cells here keeps
		' main-record values from being merged into the PLR record.
		For iContr = 1 To 14
			' The 260 bound covers every column this method writes itself, the highest being 133,
			' so main-record dependent data in column 131 is cleared here too.
			For iCR_Field = 1 To 260
				vtDirfAux(iContr, iCR_Field) = 0
			Next 
		Next 
		' PLR
		oDirf.CodEmpresa = sCodEmp
		' The PLR lookup keeps the company, branch and identification of the main record and
		' changes only the retention code.
		oDirf.NroFilial = filialAnt
		' The PLR record always uses code 3562, regardless of codRetAnt. Its stored values go to
		' columns 31 to 37 of vtDirfAux.
		oDirf.CodRetencao = "3562"
		oDirf.Identificacao = identifAnt
		oDirf.TotalSet = False
		oDirf.MontaSet()
		If oDirf.Retorno = 0 Then
			' Columns 31 to 37 hold the same seven categories, in the same order, as columns 1 to
			' 7 of the main record. Only these seven are captured. The other categories of a
			' stored PLR row are not copied, and the PLR write below sets them to zero.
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
			oDirf.FechaSetDirf()
			oDirf.Exclui(1)
		End If
		' The PLR record is written only when the combined annual PLR income (column 31, entry 14)
		' is positive. When it is not, any stored PLR record found above has already been deleted
		' and is not written again, and its dependent details are left untouched.
		If vtDirfGlo(14, 31) + vtDirfAux(14, 31) > 0 Then
			' Every key and beneficiary field is set again for the PLR write, as for the main
			' record, because the PLR row goes through the same oDirf that last held the PLR
			' lookup.
			oDirf.CodEmpresa = sCodEmp
			oDirf.NroFilial = filialAnt
			oDirf.CodRetencao = "3562"
			oDirf.TipoPessoa = pTpPess
			oDirf.Identificacao = identifAnt
			oDirf.CodPessoa = codPesAnt
			oDirf.NomeBenef = nomeAnt
			oDirf.NroMatrExterno = matrExtAnt
			' PLR amounts are merged with no checkbox switch, since chkExigSusp affects the main
			' record only. Example: a stored Rend12 of 800.00 plus this run's 1200.00 gives
			' 2000.00.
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
			' Keeps only the first month (1 to 13) with a positive PLR dependent deduction in
			' vtDirfGlo and zeroes every later month up to 13. vtDirfGlo itself is changed, so
			' callers see the zeroed months. Example: this run has 100 in months 3 and 7 and
			' nothing is stored; DedDp03 becomes 100, DedDp07 becomes 0 and DedDp14 becomes 100.
			For iContrPLR = 1 To 13
				If vtDirfGlo(iContrPLR, 34) > 0 Then
					' Months before the first positive one are left alone. They hold zero or less,
					' because the scan stops at the first value above zero.
					For iContrPLRa = iContrPLR + 1 To 13
						vtDirfGlo(iContrPLRa, 34) = 0
					Next iContrPLRa
					Exit For
				End If
			Next iContrPLR
			' After the scan, at most one month of column 34 in vtDirfGlo is positive, but stored
			' months still fill the zeros. Example: this run keeps 100 in month 3 and a stored 100
			' sits in month 7, so DedDp03 and DedDp07 are both 100 and DedDp14 is 200.
			oDirf.DedDp01 = IIf(vtDirfGlo(1, 34) <> 0, vtDirfGlo(1, 34), vtDirfAux(1, 34))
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
			dTotalDed14 = 0
			For iContr = 1 To 13
				dTotalDed14 = dTotalDed14 + IIf(vtDirfGlo(iContr, 34) <> 0, vtDirfGlo(iContr, 34), vtDirfAux(iContr, 34))
			Next iContr
			oDirf.DedDp14 = dTotalDed14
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
			' oDirf is reused from the main record. Every category the PLR record does not carry
			' is therefore zeroed here; without these lines, main-record amounts would be saved
			' under code 3562.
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
			' The denomination is emptied too, so the PLR row does not carry the main record's
			' sDenomOutrRend.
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
			Call oDirf.BuscaChave()
			' From here on, oDirf holds the PLR values, so the split below divides the PLR
			' DedPensaoAl totals, not the main record's.
			oDirf.Salva(1)
			' The alimony split repeats the main-record rules, here with code 3562, TpDet 2,
			' column 133 and the PLR variants of the move routines. Its early returns likewise
			' skip the whole RRA section.
			If oDirf.DedPensaoAl14 Then
				iQtdeDep = 0
				' The dependent queries run again rather than reusing the main split's count, so
				' this split sees DEPENDENTE as it is at this point.
				Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
				Sql = Sql & " AND depBenefPenJudic = 1"
				rsDep = HSIS.BDConexao.Execute(Sql, , 0)
				iQtdeDep = 0 & rsDep.Fields("c").Value
				rsDep.Close()
				Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
				Sql = Sql & " AND depBenefPenJudic = 1"
				Sql = Sql & " ORDER BY depNroDepend ASC"
				rsDep = HSIS.BDConexao.Execute(Sql, , 0)
				If rsDep.EOF Then
					' Erro sem dependentes.
					fGravaRegDirf = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
					rsDep.Close()
					Exit Function
				End If
				' Reset so that the PLR check compares only PLR detail amounts with the PLR total.
				dSomatorio = 0
				Do While Not rsDep.EOF
					If IsDBNull(rsDep.Fields("depIdDep1").Value) Then
						iIdSubGrupo = 0
					Else
						iIdSubGrupo = rsDep.Fields("depIdDep1").Value
					End If
					' The message names PLR, which sets this occurrence apart from the salary one,
					' and it ends with the number of the failing dependent.
					If iQtdeDep > 1 And iIdSubGrupo = 0 Then
						' Erro com dependente sem subgrupo.
						fGravaRegDirf = fGravaOccorDepPAlim("Há dependente para pensão sobre PLR sem indicação de subgrupo. " & "Nro. Dep.: " & rsDep.Fields("depNroDepend").Value)
						rsDep.Close()
						Exit Function
					End If
					' Obtém dados da DIRF - Dependentes - Previamente incluídos pelo Lote.
					oDrfDet.CodEmpresa = sCodEmp
					oDrfDet.NroFilial = filialAnt
					oDrfDet.CodRetencao = "3562"
					oDrfDet.Identificacao = identifAnt
					oDrfDet.TpDet = 2 'Dependente
					oDrfDet.NrRRA = 0
					oDrfDet.NrOcr = rsDep.Fields("depNroDepend").Value 'Codigo Dependente
					oDrfDet.TotalSet = False 'Obtem todos os Registros
					oDrfDet.MontaSet()
					If oDrfDet.Retorno = 0 Then
						If iQtdeDep = 1 Then
							vtDirfAux(1, 133) = oDrfDet.RTPA01
							vtDirfAux(2, 133) = oDrfDet.RTPA02
							vtDirfAux(3, 133) = oDrfDet.RTPA03
							vtDirfAux(4, 133) = oDrfDet.RTPA04
							vtDirfAux(5, 133) = oDrfDet.RTPA05
							vtDirfAux(6, 133) = oDrfDet.RTPA06
							vtDirfAux(7, 133) = oDrfDet.RTPA07
							vtDirfAux(8, 133) = oDrfDet.RTPA08
							vtDirfAux(9, 133) = oDrfDet.RTPA09
							vtDirfAux(10, 133) = oDrfDet.RTPA10
							vtDirfAux(11, 133) = oDrfDet.RTPA11
							vtDirfAux(12, 133) = oDrfDet.RTPA12
							vtDirfAux(13, 133) = oDrfDet.RTPA13
							vtDirfAux(14, 133) = oDrfDet.RTPA14
						Else
							sMoveDepPaPLRAux()
						End If
						oDrfDet.Exclui(1)
					End If
					oDrfDet.CodEmpresa = sCodEmp
					oDrfDet.NroFilial = filialAnt
					oDrfDet.CodRetencao = "3562"
					oDrfDet.TipoPessoa = pTpPess
					oDrfDet.Identificacao = identifAnt
					oDrfDet.TpDet = 2 'Dependente
					oDrfDet.NrRRA = 0
					oDrfDet.NrOcr = rsDep.Fields("depNroDepend").Value 'Codigo Dependente
					oDrfDet.CodPessoa = codPesAnt 'Colaborador
					oDrfDet.NomeBenef = nomeAnt 'Colaborador
					oDrfDet.NroMatrExterno = matrExtAnt 'Colaborador
					oDrfDet.DepCPF = "" & rsDep.Fields("depCPFNumeroDigito").Value
					oDrfDet.NomeBenef = "" & rsDep.Fields("depNomeDepend").Value
					oDrfDet.DepDtNascto = "" & rsDep.Fields("depDataNascDep").Value
					oDrfDet.DepRelacao = oModObj.CR_f77RelDependDIRF(rsDep.Fields("depCodPessoa").Value, rsDep.Fields("depNroDepend").Value)
					If iQtdeDep = 1 Then
						oDrfDet.RTPA01 = oDirf.DedPensaoAl01
						oDrfDet.RTPA02 = oDirf.DedPensaoAl02
						oDrfDet.RTPA03 = oDirf.DedPensaoAl03
						oDrfDet.RTPA04 = oDirf.DedPensaoAl04
						oDrfDet.RTPA05 = oDirf.DedPensaoAl05
						oDrfDet.RTPA06 = oDirf.DedPensaoAl06
						oDrfDet.RTPA07 = oDirf.DedPensaoAl07
						oDrfDet.RTPA08 = oDirf.DedPensaoAl08
						oDrfDet.RTPA09 = oDirf.DedPensaoAl09
						oDrfDet.RTPA10 = oDirf.DedPensaoAl10
						oDrfDet.RTPA11 = oDirf.DedPensaoAl11
						oDrfDet.RTPA12 = oDirf.DedPensaoAl12
						oDrfDet.RTPA13 = oDirf.DedPensaoAl13
						oDrfDet.RTPA14 = oDirf.DedPensaoAl14
						dSomatorio = dSomatorio + oDirf.DedPensaoAl14
					Else
						sMoveDepPaPLRDef()
						dSomatorio = dSomatorio + oDrfDet.RTPA14
					End If
					Call oDrfDet.BuscaChave()
					oDrfDet.Salva(1)
					rsDep.MoveNext()
				Loop 
				rsDep.Close()
				If oDirf.DedPensaoAl14 <> dSomatorio Then
					' Erro somatório diferente.
					fGravaRegDirf = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia PLR por dependente não confere " & "com o valor total assinalado")
				End If
			End If
		End If
		' Limpa vtDirfAux().
		oDirf = Nothing
		' Setting oDirf to Nothing above drops only this local reference. oDrf still holds the
		' object, and the error handler reads oDrf. This second clear empties PLR columns 31 to 37
		' and 133 before the RRA read fills columns 50 to 119.
		For iContr = 1 To 14
			For iCR_Field = 1 To 260
				vtDirfAux(iContr, iCR_Field) = 0
			Next 
		Next 
		' vtDirfRRAAux persists between calls, so slots 0 to 9 are emptied first. A leftover
		' CodRetencao from another employee would otherwise make the write loop below emit that
		' slot.
		For iCR_Field = 0 To 9
			vtDirfRRAAux(iCR_Field).CodRetencao = ""
			vtDirfRRAAux(iCR_Field).DeclPagador = ""
			vtDirfRRAAux(iCR_Field).IdTpAdv = ""
			vtDirfRRAAux(iCR_Field).InscrAdv = ""
			vtDirfRRAAux(iCR_Field).NomeAdv = ""
			vtDirfRRAAux(iCR_Field).NroProcesso = ""
			vtDirfRRAAux(iCR_Field).Natureza = ""
			vtDirfRRAAux(iCR_Field).VrPgAdv = ""
		Next 
		' RRA. Rendimentos Recebidos de Pessoa Jurídica.
		oDrfRRA.CodEmpresa = sCodEmp
		' The RRA read is keyed by company, branch, code 1889 and identification. TipoPessoa,
		' CodPessoa and the names are set only when each slot is written.
		oDrfRRA.NroFilial = filialAnt
		oDrfRRA.CodRetencao = "1889"
		oDrfRRA.Identificacao = identifAnt
		oDrfRRA.TotalSet = False
		oDrfRRA.MontaSet()
		' Every stored RRA slot for the key under code 1889 is read into vtDirfRRAAux and columns
		' 50 to 119 of vtDirfAux, then deleted. NrRRA must be 0 to 9: it indexes the ten slots,
		' and each amount band is ten columns wide. Example: NrRRA 3 uses columns 53, 63, 73, 83,
		' 93, 103 and 113.
		Do While oDrfRRA.Retorno = 0
			sIdTpAdv = oDrfRRA.DeclPagador
			sIdTpAdv = oDrfRRA.IdTpAdv
			sInscrAdv = oDrfRRA.InscrAdv
			sNomeAdv = oDrfRRA.NomeAdv
			sNroProcesso = oDrfRRA.NroProcesso
			' Each stored row lands at index NrRRA. Two stored rows with the same NrRRA leave only
			' the later one in vtDirfRRAAux and in columns 50 to 119.
			vtDirfRRAAux(oDrfRRA.NrRRA).CodRetencao = oDrfRRA.CodRetencao
			vtDirfRRAAux(oDrfRRA.NrRRA).DeclPagador = oDrfRRA.DeclPagador
			vtDirfRRAAux(oDrfRRA.NrRRA).IdTpAdv = oDrfRRA.IdTpAdv
			vtDirfRRAAux(oDrfRRA.NrRRA).InscrAdv = oDrfRRA.InscrAdv
			vtDirfRRAAux(oDrfRRA.NrRRA).NomeAdv = oDrfRRA.NomeAdv
			vtDirfRRAAux(oDrfRRA.NrRRA).NroProcesso = oDrfRRA.NroProcesso
			vtDirfRRAAux(oDrfRRA.NrRRA).Natureza = oDrfRRA.Natureza
			vtDirfRRAAux(oDrfRRA.NrRRA).VrPgAdv = oDrfRRA.VrPgAdv
			' The bands, by tens, are 50 QTMESES, 60 RTRT, 70 RTPO, 80 RTPA, 90 RTIRF, 100 RIMOG
			' and 110 DAJUD. The write loop reads this run's slot amounts from the same bands of
			' vtDirfGlo.
			vtDirfAux(1, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES01
			vtDirfAux(2, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES02
			vtDirfAux(3, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES03
			vtDirfAux(4, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES04
			vtDirfAux(5, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES05
			vtDirfAux(6, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES06
			vtDirfAux(7, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES07
			vtDirfAux(8, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES08
			vtDirfAux(9, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES09
			vtDirfAux(10, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES10
			vtDirfAux(11, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES11
			vtDirfAux(12, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES12
			vtDirfAux(13, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES13
			vtDirfAux(14, 50 + oDrfRRA.NrRRA) = oDrfRRA.QTMESES14
			vtDirfAux(1, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT01
			vtDirfAux(2, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT02
			vtDirfAux(3, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT03
			vtDirfAux(4, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT04
			vtDirfAux(5, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT05
			vtDirfAux(6, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT06
			vtDirfAux(7, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT07
			vtDirfAux(8, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT08
			vtDirfAux(9, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT09
			vtDirfAux(10, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT10
			vtDirfAux(11, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT11
			vtDirfAux(12, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT12
			vtDirfAux(13, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT13
			vtDirfAux(14, 60 + oDrfRRA.NrRRA) = oDrfRRA.RTRT14
			vtDirfAux(1, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO01
			vtDirfAux(2, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO02
			vtDirfAux(3, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO03
			vtDirfAux(4, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO04
			vtDirfAux(5, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO05
			vtDirfAux(6, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO06
			vtDirfAux(7, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO07
			vtDirfAux(8, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO08
			vtDirfAux(9, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO09
			vtDirfAux(10, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO10
			vtDirfAux(11, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO11
			vtDirfAux(12, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO12
			vtDirfAux(13, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO13
			vtDirfAux(14, 70 + oDrfRRA.NrRRA) = oDrfRRA.RTPO14
			vtDirfAux(1, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA01
			vtDirfAux(2, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA02
			vtDirfAux(3, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA03
			vtDirfAux(4, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA04
			vtDirfAux(5, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA05
			vtDirfAux(6, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA06
			vtDirfAux(7, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA07
			vtDirfAux(8, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA08
			vtDirfAux(9, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA09
			vtDirfAux(10, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA10
			vtDirfAux(11, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA11
			vtDirfAux(12, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA12
			vtDirfAux(13, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA13
			vtDirfAux(14, 80 + oDrfRRA.NrRRA) = oDrfRRA.RTPA14
			vtDirfAux(1, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF01
			vtDirfAux(2, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF02
			vtDirfAux(3, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF03
			vtDirfAux(4, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF04
			vtDirfAux(5, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF05
			vtDirfAux(6, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF06
			vtDirfAux(7, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF07
			vtDirfAux(8, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF08
			vtDirfAux(9, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF09
			vtDirfAux(10, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF10
			vtDirfAux(11, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF11
			vtDirfAux(12, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF12
			vtDirfAux(13, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF13
			vtDirfAux(14, 90 + oDrfRRA.NrRRA) = oDrfRRA.RTIRF14
			vtDirfAux(1, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG01
			vtDirfAux(2, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG02
			vtDirfAux(3, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG03
			vtDirfAux(4, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG04
			vtDirfAux(5, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG05
			vtDirfAux(6, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG06
			vtDirfAux(7, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG07
			vtDirfAux(8, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG08
			vtDirfAux(9, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG09
			vtDirfAux(10, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG10
			vtDirfAux(11, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG11
			vtDirfAux(12, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG12
			vtDirfAux(13, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG13
			vtDirfAux(14, 100 + oDrfRRA.NrRRA) = oDrfRRA.RIMOG14
			vtDirfAux(1, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD01
			vtDirfAux(2, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD02
			vtDirfAux(3, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD03
			vtDirfAux(4, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD04
			vtDirfAux(5, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD05
			vtDirfAux(6, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD06
			vtDirfAux(7, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD07
			vtDirfAux(8, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD08
			vtDirfAux(9, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD09
			vtDirfAux(10, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD10
			vtDirfAux(11, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD11
			vtDirfAux(12, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD12
			vtDirfAux(13, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD13
			vtDirfAux(14, 110 + oDrfRRA.NrRRA) = oDrfRRA.DAJUD14
			' Exclui RRA da maior tabela.
			oDrfRRA.Exclui(1)
			' Exclui(1) deletes by company, branch, retention code and identification, so these
			' are set for this beneficiary's 1889 details before the delete.
			oDrfDet.CodEmpresa = sCodEmp
			oDrfDet.NroFilial = filialAnt
			oDrfDet.CodRetencao = "1889"
			oDrfDet.Identificacao = identifAnt
			oDrfDet.TpDet = 3 'RRA
			oDrfDet.Exclui(1)
			' LeProximo moves to the next stored row and refreshes Retorno, which ends the loop
			' once no row is left.
			oDrfRRA.LeProximo()
		Loop 
		' For each slot, text comes from vtDirfRRA for this run and vtDirfRRAAux for the stored
		' side, and amounts come from vtDirfGlo and vtDirfAux in the bands above. Slots are
		' visited 0 to 9 in order.
		For iCR_Field = 0 To 9
			' A slot is written when either this run or the stored data has a CodRetencao for it.
			If vtDirfRRA(iCR_Field).CodRetencao <> "" Or vtDirfRRAAux(iCR_Field).CodRetencao <> "" Then
				oDrfRRA.CodEmpresa = sCodEmp
				oDrfRRA.NroFilial = filialAnt
				oDrfRRA.CodRetencao = "1889"
				oDrfRRA.TipoPessoa = pTpPess
				oDrfRRA.Identificacao = identifAnt
				oDrfRRA.CodPessoa = codPesAnt
				oDrfRRA.NomeBenef = nomeAnt
				oDrfRRA.NroMatrExterno = matrExtAnt
				' NrRRA is set before the rest because every later line finds the slot through
				' oDrfRRA.NrRRA rather than through iCR_Field.
				oDrfRRA.NrRRA = iCR_Field
				' The fixed 1889 above is replaced by the slot's own code. For the text fields,
				' the stored value wins when not empty, and this run's value fills only the empty
				' ones. Only CodRetencao is trimmed before the test.
				oDrfRRA.CodRetencao = IIf(Trim(vtDirfRRAAux(oDrfRRA.NrRRA).CodRetencao) <> "", vtDirfRRAAux(oDrfRRA.NrRRA).CodRetencao, vtDirfRRA(oDrfRRA.NrRRA).CodRetencao)
				' Only CodRetencao is trimmed. A stored code made of spaces therefore counts as
				' empty and this run's code is used, while a stored DeclPagador made of spaces
				' still wins over this run's value.
				oDrfRRA.DeclPagador = IIf(vtDirfRRAAux(oDrfRRA.NrRRA).DeclPagador <> "", vtDirfRRAAux(oDrfRRA.NrRRA).DeclPagador, vtDirfRRA(oDrfRRA.NrRRA).DeclPagador)
				oDrfRRA.IdTpAdv = IIf(vtDirfRRAAux(oDrfRRA.NrRRA).IdTpAdv <> "", vtDirfRRAAux(oDrfRRA.NrRRA).IdTpAdv, vtDirfRRA(oDrfRRA.NrRRA).IdTpAdv)
				oDrfRRA.InscrAdv = IIf(vtDirfRRAAux(oDrfRRA.NrRRA).InscrAdv <> "", vtDirfRRAAux(oDrfRRA.NrRRA).InscrAdv, vtDirfRRA(oDrfRRA.NrRRA).InscrAdv)
				oDrfRRA.NomeAdv = IIf(vtDirfRRAAux(oDrfRRA.NrRRA).NomeAdv <> "", vtDirfRRAAux(oDrfRRA.NrRRA).NomeAdv, vtDirfRRA(oDrfRRA.NrRRA).NomeAdv)
				oDrfRRA.NroProcesso = IIf(vtDirfRRAAux(oDrfRRA.NrRRA).NroProcesso <> "", vtDirfRRAAux(oDrfRRA.NrRRA).NroProcesso, vtDirfRRA(oDrfRRA.NrRRA).NroProcesso)
				oDrfRRA.Natureza = IIf(vtDirfRRAAux(oDrfRRA.NrRRA).Natureza <> "", vtDirfRRAAux(oDrfRRA.NrRRA).Natureza, vtDirfRRA(oDrfRRA.NrRRA).Natureza)
				oDrfRRA.VrPgAdv = IIf(vtDirfRRAAux(oDrfRRA.NrRRA).VrPgAdv <> "", vtDirfRRAAux(oDrfRRA.NrRRA).VrPgAdv, vtDirfRRA(oDrfRRA.NrRRA).VrPgAdv)
				' Month counts are not added. A nonzero stored count is kept; otherwise this run's
				' count is used. Example: stored 5 and this run 3 give 5; stored 0 and this run 3
				' give 3.
				oDrfRRA.QTMESES01 = IIf(vtDirfAux(1, 50 + oDrfRRA.NrRRA), vtDirfAux(1, 50 + oDrfRRA.NrRRA), vtDirfGlo(1, 50 + oDrfRRA.NrRRA))
				' IIf takes the stored count as a Boolean, so any nonzero stored count wins,
				' negative ones included.
				oDrfRRA.QTMESES02 = IIf(vtDirfAux(2, 50 + oDrfRRA.NrRRA), vtDirfAux(2, 50 + oDrfRRA.NrRRA), vtDirfGlo(2, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES03 = IIf(vtDirfAux(3, 50 + oDrfRRA.NrRRA), vtDirfAux(3, 50 + oDrfRRA.NrRRA), vtDirfGlo(3, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES04 = IIf(vtDirfAux(4, 50 + oDrfRRA.NrRRA), vtDirfAux(4, 50 + oDrfRRA.NrRRA), vtDirfGlo(4, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES05 = IIf(vtDirfAux(5, 50 + oDrfRRA.NrRRA), vtDirfAux(5, 50 + oDrfRRA.NrRRA), vtDirfGlo(5, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES06 = IIf(vtDirfAux(6, 50 + oDrfRRA.NrRRA), vtDirfAux(6, 50 + oDrfRRA.NrRRA), vtDirfGlo(6, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES07 = IIf(vtDirfAux(7, 50 + oDrfRRA.NrRRA), vtDirfAux(7, 50 + oDrfRRA.NrRRA), vtDirfGlo(7, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES08 = IIf(vtDirfAux(8, 50 + oDrfRRA.NrRRA), vtDirfAux(8, 50 + oDrfRRA.NrRRA), vtDirfGlo(8, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES09 = IIf(vtDirfAux(9, 50 + oDrfRRA.NrRRA), vtDirfAux(9, 50 + oDrfRRA.NrRRA), vtDirfGlo(9, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES10 = IIf(vtDirfAux(10, 50 + oDrfRRA.NrRRA), vtDirfAux(10, 50 + oDrfRRA.NrRRA), vtDirfGlo(10, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES11 = IIf(vtDirfAux(11, 50 + oDrfRRA.NrRRA), vtDirfAux(11, 50 + oDrfRRA.NrRRA), vtDirfGlo(11, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES12 = IIf(vtDirfAux(12, 50 + oDrfRRA.NrRRA), vtDirfAux(12, 50 + oDrfRRA.NrRRA), vtDirfGlo(12, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES13 = IIf(vtDirfAux(13, 50 + oDrfRRA.NrRRA), vtDirfAux(13, 50 + oDrfRRA.NrRRA), vtDirfGlo(13, 50 + oDrfRRA.NrRRA))
				oDrfRRA.QTMESES14 = IIf(vtDirfAux(14, 50 + oDrfRRA.NrRRA), vtDirfAux(14, 50 + oDrfRRA.NrRRA), vtDirfGlo(14, 50 + oDrfRRA.NrRRA))
				' RRA amounts are added, as in the main record. Example: stored RTRT 1000 plus
				' this run's 500 gives 1500.
				oDrfRRA.RTRT01 = vtDirfGlo(1, 60 + oDrfRRA.NrRRA) + vtDirfAux(1, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT02 = vtDirfGlo(2, 60 + oDrfRRA.NrRRA) + vtDirfAux(2, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT03 = vtDirfGlo(3, 60 + oDrfRRA.NrRRA) + vtDirfAux(3, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT04 = vtDirfGlo(4, 60 + oDrfRRA.NrRRA) + vtDirfAux(4, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT05 = vtDirfGlo(5, 60 + oDrfRRA.NrRRA) + vtDirfAux(5, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT06 = vtDirfGlo(6, 60 + oDrfRRA.NrRRA) + vtDirfAux(6, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT07 = vtDirfGlo(7, 60 + oDrfRRA.NrRRA) + vtDirfAux(7, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT08 = vtDirfGlo(8, 60 + oDrfRRA.NrRRA) + vtDirfAux(8, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT09 = vtDirfGlo(9, 60 + oDrfRRA.NrRRA) + vtDirfAux(9, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT10 = vtDirfGlo(10, 60 + oDrfRRA.NrRRA) + vtDirfAux(10, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT11 = vtDirfGlo(11, 60 + oDrfRRA.NrRRA) + vtDirfAux(11, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT12 = vtDirfGlo(12, 60 + oDrfRRA.NrRRA) + vtDirfAux(12, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT13 = vtDirfGlo(13, 60 + oDrfRRA.NrRRA) + vtDirfAux(13, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTRT14 = vtDirfGlo(14, 60 + oDrfRRA.NrRRA) + vtDirfAux(14, 60 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO01 = vtDirfGlo(1, 70 + oDrfRRA.NrRRA) + vtDirfAux(1, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO02 = vtDirfGlo(2, 70 + oDrfRRA.NrRRA) + vtDirfAux(2, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO03 = vtDirfGlo(3, 70 + oDrfRRA.NrRRA) + vtDirfAux(3, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO04 = vtDirfGlo(4, 70 + oDrfRRA.NrRRA) + vtDirfAux(4, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO05 = vtDirfGlo(5, 70 + oDrfRRA.NrRRA) + vtDirfAux(5, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO06 = vtDirfGlo(6, 70 + oDrfRRA.NrRRA) + vtDirfAux(6, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO07 = vtDirfGlo(7, 70 + oDrfRRA.NrRRA) + vtDirfAux(7, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO08 = vtDirfGlo(8, 70 + oDrfRRA.NrRRA) + vtDirfAux(8, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO09 = vtDirfGlo(9, 70 + oDrfRRA.NrRRA) + vtDirfAux(9, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO10 = vtDirfGlo(10, 70 + oDrfRRA.NrRRA) + vtDirfAux(10, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO11 = vtDirfGlo(11, 70 + oDrfRRA.NrRRA) + vtDirfAux(11, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO12 = vtDirfGlo(12, 70 + oDrfRRA.NrRRA) + vtDirfAux(12, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO13 = vtDirfGlo(13, 70 + oDrfRRA.NrRRA) + vtDirfAux(13, 70 + oDrfRRA.NrRRA)
				oDrfRRA.RTPO14 = vtDirfGlo(14, 70 + oDrfRRA.NrRRA) + vtDirfAux(14, 70 + oDrfRRA.NrRRA)
				' RTPA14 as summed here is the total the RRA dependent split below must match.
				' Example: a stored RTPA14 of 600.00 plus this run's 400.00 gives 1000.00, and the
				' dependents' RTPA14 values must add up to exactly that.
				oDrfRRA.RTPA01 = vtDirfGlo(1, 80 + oDrfRRA.NrRRA) + vtDirfAux(1, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA02 = vtDirfGlo(2, 80 + oDrfRRA.NrRRA) + vtDirfAux(2, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA03 = vtDirfGlo(3, 80 + oDrfRRA.NrRRA) + vtDirfAux(3, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA04 = vtDirfGlo(4, 80 + oDrfRRA.NrRRA) + vtDirfAux(4, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA05 = vtDirfGlo(5, 80 + oDrfRRA.NrRRA) + vtDirfAux(5, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA06 = vtDirfGlo(6, 80 + oDrfRRA.NrRRA) + vtDirfAux(6, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA07 = vtDirfGlo(7, 80 + oDrfRRA.NrRRA) + vtDirfAux(7, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA08 = vtDirfGlo(8, 80 + oDrfRRA.NrRRA) + vtDirfAux(8, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA09 = vtDirfGlo(9, 80 + oDrfRRA.NrRRA) + vtDirfAux(9, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA10 = vtDirfGlo(10, 80 + oDrfRRA.NrRRA) + vtDirfAux(10, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA11 = vtDirfGlo(11, 80 + oDrfRRA.NrRRA) + vtDirfAux(11, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA12 = vtDirfGlo(12, 80 + oDrfRRA.NrRRA) + vtDirfAux(12, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA13 = vtDirfGlo(13, 80 + oDrfRRA.NrRRA) + vtDirfAux(13, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTPA14 = vtDirfGlo(14, 80 + oDrfRRA.NrRRA) + vtDirfAux(14, 80 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF01 = vtDirfGlo(1, 90 + oDrfRRA.NrRRA) + vtDirfAux(1, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF02 = vtDirfGlo(2, 90 + oDrfRRA.NrRRA) + vtDirfAux(2, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF03 = vtDirfGlo(3, 90 + oDrfRRA.NrRRA) + vtDirfAux(3, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF04 = vtDirfGlo(4, 90 + oDrfRRA.NrRRA) + vtDirfAux(4, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF05 = vtDirfGlo(5, 90 + oDrfRRA.NrRRA) + vtDirfAux(5, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF06 = vtDirfGlo(6, 90 + oDrfRRA.NrRRA) + vtDirfAux(6, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF07 = vtDirfGlo(7, 90 + oDrfRRA.NrRRA) + vtDirfAux(7, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF08 = vtDirfGlo(8, 90 + oDrfRRA.NrRRA) + vtDirfAux(8, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF09 = vtDirfGlo(9, 90 + oDrfRRA.NrRRA) + vtDirfAux(9, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF10 = vtDirfGlo(10, 90 + oDrfRRA.NrRRA) + vtDirfAux(10, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF11 = vtDirfGlo(11, 90 + oDrfRRA.NrRRA) + vtDirfAux(11, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF12 = vtDirfGlo(12, 90 + oDrfRRA.NrRRA) + vtDirfAux(12, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF13 = vtDirfGlo(13, 90 + oDrfRRA.NrRRA) + vtDirfAux(13, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RTIRF14 = vtDirfGlo(14, 90 + oDrfRRA.NrRRA) + vtDirfAux(14, 90 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG01 = vtDirfGlo(1, 100 + oDrfRRA.NrRRA) + vtDirfAux(1, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG02 = vtDirfGlo(2, 100 + oDrfRRA.NrRRA) + vtDirfAux(2, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG03 = vtDirfGlo(3, 100 + oDrfRRA.NrRRA) + vtDirfAux(3, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG04 = vtDirfGlo(4, 100 + oDrfRRA.NrRRA) + vtDirfAux(4, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG05 = vtDirfGlo(5, 100 + oDrfRRA.NrRRA) + vtDirfAux(5, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG06 = vtDirfGlo(6, 100 + oDrfRRA.NrRRA) + vtDirfAux(6, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG07 = vtDirfGlo(7, 100 + oDrfRRA.NrRRA) + vtDirfAux(7, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG08 = vtDirfGlo(8, 100 + oDrfRRA.NrRRA) + vtDirfAux(8, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG09 = vtDirfGlo(9, 100 + oDrfRRA.NrRRA) + vtDirfAux(9, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG10 = vtDirfGlo(10, 100 + oDrfRRA.NrRRA) + vtDirfAux(10, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG11 = vtDirfGlo(11, 100 + oDrfRRA.NrRRA) + vtDirfAux(11, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG12 = vtDirfGlo(12, 100 + oDrfRRA.NrRRA) + vtDirfAux(12, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG13 = vtDirfGlo(13, 100 + oDrfRRA.NrRRA) + vtDirfAux(13, 100 + oDrfRRA.NrRRA)
				oDrfRRA.RIMOG14 = vtDirfGlo(14, 100 + oDrfRRA.NrRRA) + vtDirfAux(14, 100 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD01 = vtDirfGlo(1, 110 + oDrfRRA.NrRRA) + vtDirfAux(1, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD02 = vtDirfGlo(2, 110 + oDrfRRA.NrRRA) + vtDirfAux(2, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD03 = vtDirfGlo(3, 110 + oDrfRRA.NrRRA) + vtDirfAux(3, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD04 = vtDirfGlo(4, 110 + oDrfRRA.NrRRA) + vtDirfAux(4, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD05 = vtDirfGlo(5, 110 + oDrfRRA.NrRRA) + vtDirfAux(5, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD06 = vtDirfGlo(6, 110 + oDrfRRA.NrRRA) + vtDirfAux(6, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD07 = vtDirfGlo(7, 110 + oDrfRRA.NrRRA) + vtDirfAux(7, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD08 = vtDirfGlo(8, 110 + oDrfRRA.NrRRA) + vtDirfAux(8, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD09 = vtDirfGlo(9, 110 + oDrfRRA.NrRRA) + vtDirfAux(9, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD10 = vtDirfGlo(10, 110 + oDrfRRA.NrRRA) + vtDirfAux(10, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD11 = vtDirfGlo(11, 110 + oDrfRRA.NrRRA) + vtDirfAux(11, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD12 = vtDirfGlo(12, 110 + oDrfRRA.NrRRA) + vtDirfAux(12, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD13 = vtDirfGlo(13, 110 + oDrfRRA.NrRRA) + vtDirfAux(13, 110 + oDrfRRA.NrRRA)
				oDrfRRA.DAJUD14 = vtDirfGlo(14, 110 + oDrfRRA.NrRRA) + vtDirfAux(14, 110 + oDrfRRA.NrRRA)
				' The slot row is saved before its dependent split runs, so it stays saved even
				' when the split below returns early.
				Call oDrfRRA.BuscaChave()
				oDrfRRA.Salva(1)
				' The same dependent split runs for the slot's RTPA14, with TpDet 3 and NrRRA set
				' to the slot. The stored details were deleted while reading, so nothing is read
				' back here, and one dependent simply receives the slot's monthly amounts.
				If oDrfRRA.RTPA14 Then
					' A zero RTPA14 skips the split for this slot only, and the loop goes on to
					' the next slot.
					iQtdeDep = 0
					Sql = "SELECT COUNT(*) AS C FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
					Sql = Sql & " AND depBenefPenJudic = 1"
					rsDep = HSIS.BDConexao.Execute(Sql, , 0)
					iQtdeDep = 0 & rsDep.Fields("c").Value
					rsDep.Close()
					Sql = "SELECT * FROM DEPENDENTE WHERE depCodPessoa =" & codPesAnt
					Sql = Sql & " AND depBenefPenJudic = 1"
					Sql = Sql & " ORDER BY depNroDepend ASC"
					rsDep = HSIS.BDConexao.Execute(Sql, , 0)
					' An early return here stops the RRA section at this slot. Lower slots are
					' already saved with their details. Higher slots are not written, although
					' their stored rows were deleted in the read loop.
					If rsDep.EOF Then
						' Erro sem dependentes.
						fGravaRegDirf = fGravaOccorDepPAlim("Colaborador com Pensão Alimentícia mas sem dependente identificado.")
						rsDep.Close()
						Exit Function
					End If
					' Reset for each slot, so each slot's dependents are checked against that
					' slot's RTPA14 alone.
					dSomatorio = 0
					Do While Not rsDep.EOF
						If IsDBNull(rsDep.Fields("depIdDep1").Value) Then
							iIdSubGrupo = 0
						Else
							iIdSubGrupo = rsDep.Fields("depIdDep1").Value
						End If
						If iQtdeDep > 1 And iIdSubGrupo = 0 Then
							' Erro com dependente sem subgrupo.
							fGravaRegDirf = fGravaOccorDepPAlim("Há dependente para pensão sobre RRA sem indicação de subgrupo. " & "Nro. Dep.: " & rsDep.Fields("depNroDepend").Value)
							rsDep.Close()
							Exit Function
						End If
						' Obtém dados da DIRF - Dependentes - Previamente incluídos pelo Lote.
						oDrfDet.CodEmpresa = sCodEmp
						' NrRRA carries the slot number here, so each slot's dependents get their
						' own detail rows, while the main and PLR details use NrRRA 0.
						oDrfDet.NroFilial = filialAnt
						oDrfDet.CodRetencao = "1889"
						oDrfDet.TipoPessoa = pTpPess
						oDrfDet.Identificacao = identifAnt
						oDrfDet.TpDet = 3 'Dependente
						oDrfDet.NrRRA = oDrfRRA.NrRRA
						oDrfDet.NrOcr = rsDep.Fields("depNroDepend").Value 'Codigo Dependente
						oDrfDet.CodPessoa = codPesAnt 'Colaborador
						oDrfDet.NomeBenef = nomeAnt 'Colaborador
						oDrfDet.NroMatrExterno = matrExtAnt 'Colaborador
						oDrfDet.DepCPF = "" & rsDep.Fields("depCPFNumeroDigito").Value
						oDrfDet.NomeBenef = "" & rsDep.Fields("depNomeDepend").Value
						oDrfDet.DepDtNascto = "" & rsDep.Fields("depDataNascDep").Value
						oDrfDet.DepRelacao = oModObj.CR_f77RelDependDIRF(rsDep.Fields("depCodPessoa").Value, rsDep.Fields("depNroDepend").Value)
						If iQtdeDep = 1 Then
							' A single dependent receives the slot's monthly RTPA values
							' unchanged, so dSomatorio equals RTPA14 and the check after the loop
							' passes in this case.
							oDrfDet.RTPA01 = oDrfRRA.RTPA01
							oDrfDet.RTPA02 = oDrfRRA.RTPA02
							oDrfDet.RTPA03 = oDrfRRA.RTPA03
							oDrfDet.RTPA04 = oDrfRRA.RTPA04
							oDrfDet.RTPA05 = oDrfRRA.RTPA05
							oDrfDet.RTPA06 = oDrfRRA.RTPA06
							oDrfDet.RTPA07 = oDrfRRA.RTPA07
							oDrfDet.RTPA08 = oDrfRRA.RTPA08
							oDrfDet.RTPA09 = oDrfRRA.RTPA09
							oDrfDet.RTPA10 = oDrfRRA.RTPA10
							oDrfDet.RTPA11 = oDrfRRA.RTPA11
							oDrfDet.RTPA12 = oDrfRRA.RTPA12
							oDrfDet.RTPA13 = oDrfRRA.RTPA13
							oDrfDet.RTPA14 = oDrfRRA.RTPA14
							dSomatorio = dSomatorio + oDrfRRA.RTPA14
						Else
							' As in the other splits, only the RTPA14 that sMoveDepPaRRADef leaves
							' on oDrfDet counts toward dSomatorio.
							sMoveDepPaRRADef()
							dSomatorio = dSomatorio + oDrfDet.RTPA14
						End If
						Call oDrfDet.BuscaChave()
						oDrfDet.Salva(1)
						rsDep.MoveNext()
					Loop 
					rsDep.Close()
					' The message names the RRA slot. As with the other sums, a mismatch only
					' logs.
					If oDrfRRA.RTPA14 <> dSomatorio Then
						' Erro Somatória.
						fGravaRegDirf = fGravaOccorDepPAlim("Somatórios da Pensão Alimentícia RRA por dependente não confere " & "com o valor total assinalado RRA Nro.: " & oDrfRRA.NrRRA)
					End If
				End If
			End If
		Next iCR_Field
		' Reached only when no dependent check returned early. Mismatch messages logged earlier do
		' not change this result.
		fGravaRegDirf = True
		' Exit Function keeps control out of the handler below, which would otherwise set the
		' result to False.
		Exit Function
' Logs with oDrf's branch and matriculation and returns False. Records already saved or deleted
' before the error stay as they are.
CR_TrataErros: 
		NROLINHAERRO = VB.Erl
		' The message reads oDrf rather than oDirf, because oDirf is already Nothing once the PLR
		' section has finished.
		Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & oDrf.NroFilial & " Matr.: " & oDrf.NroMatrExterno)
		' rsDep is Nothing only when the error happens before any dependent query. Otherwise it is
		' closed here only if it is still open, since the normal paths close it after each use.
		If Not rsDep Is Nothing Then
			If rsDep.State = ADODB.ObjectStateEnum.adStateOpen Then rsDep.Close()
		End If
		' False here replaces any result set earlier by fGravaOccorDepPAlim.
		fGravaRegDirf = False
		
	End Function
End Class
