' Saves one DIRF beneficiary record by merging the amounts already stored under the same key with
' the new amounts the form collected in vtDirfGlo, then does the same for a second record under
' retention code 3562. For each record, MontaSet reads the stored values into vtDirfAux, Exclui(1)
' removes the stored record, and a new one is built, mostly as stored plus new, and saved with
' Salva(1). All work goes through the shared oDrf object and form-level fields the caller must set
' beforehand, and chkExigSusp switches some groups to other source columns. Runtime errors jump to
' TrataErro and yield False.
Option Strict Off
Option Explicit On

imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.FuncoesBasicasC
imports VBLibrary.ConstantesC
Imports RotAnu.alertas
Partial Friend Class f76Dirf2014ES
	Inherits VB6Form
	
	''' <summary>
	''' Returns True once both records have been processed without a runtime error, and False after
	''' TrataErro has reported one. pTpPess is only copied into TipoPessoa of each record written.
	''' Every other input comes from form-level state: sCodEmp, filialAnt, codRetAnt, identifAnt,
	''' codPesAnt, nomeAnt, matrExtAnt, sDenomOutrRend, chkExigSusp and vtDirfGlo. Rows 1 to 14 and
	''' the columns read below must hold the new amounts before the call.
	''' </summary>
	Function fGravaRegDirf(ByVal pTpPess As Short) As Boolean
		'Rotina de Gravação do Registro de Beneficiario da DIRF
		Dim oDrf01 As oDirf2011
		' From here on, any runtime error jumps to TrataErro, including an index outside the
		' bounds of vtDirfGlo or vtDirfAux. There is no Resume, so whatever MontaSet, Exclui or
		' Salva had already done before the error stays done.
		on error goto TrataErro
        ' dAcum collects the DedDp total for row 14. It is reset to 0 before each loop that uses
        ' it, so no total carries over from the first record to the 3562 record.
        Dim dAcum As Double
        ' i1 and j1 are Short row and column indices into the arrays. i1 is reused by several
        ' loops, so each loop sets its own start value instead of relying on where the previous
        ' one stopped.
        Dim i1 as short,j1 as short
		
		' oDrf01 is a local name for the form's oDrf object. Both records below are read, built
		' and saved through this same object, so fields set for the first record remain on it
		' until something overwrites them.
		oDrf01 = oDrf
		
		' Before MontaSet only CodEmpresa, NroFilial, CodRetencao, Identificacao and TotalSet are
		' set, so the stored record is looked up with those values alone. The retention code here
		' is whatever the caller left in codRetAnt, while the second pass below always uses 3562.
		' TipoPessoa, CodPessoa, NomeBenef and NroMatrExterno are assigned only before saving.
		oDrf01.CodEmpresa = sCodEmp
		oDrf01.NroFilial = filialAnt
		oDrf01.CodRetencao = codRetAnt
		oDrf01.Identificacao = identifAnt
		' TotalSet is set to False before each MontaSet call in this function, here and again
		' before the 3562 lookup.
		oDrf01.TotalSet = False 
		oDrf01.MontaSet()
        ' Only a Retorno of 0 leads to copying the stored amounts and deleting the stored record.
        ' With any other value nothing is copied, and the sums below add whatever vtDirfAux
        ' already holds in columns 1 to 7 and 21 to 30. Those columns are zero after an earlier
        ' call of this function that reached the clearing loop after the first Salva, because that
        ' loop clears all 40 columns.
        If oDrf01.Retorno = 0 Then
            ' Column layout shared by vtDirfAux and vtDirfGlo: 1 Rend, 2 Ded, 3 IR, 4 DedDp, 5
            ' DedPrevOfic, 6 DedPensaoAl, 7 DedPrevPriv, and 21 to 30 the further groups listed at
            ' their sums below. The row is the two-digit suffix of the property, 1 to 14. Example:
            ' oDrf01.IR05 goes to vtDirfAux(5, 3).
            vtDirfAux(1, 1) = oDrf01.Rend01
            vtDirfAux(2, 1) = oDrf01.Rend02
            vtDirfAux(3, 1) = oDrf01.Rend03
            vtDirfAux(4, 1) = oDrf01.Rend04
            vtDirfAux(5, 1) = oDrf01.Rend05
            vtDirfAux(6, 1) = oDrf01.Rend06
            vtDirfAux(7, 1) = oDrf01.Rend07
            vtDirfAux(8, 1) = oDrf01.Rend08
            vtDirfAux(9, 1) = oDrf01.Rend09
            vtDirfAux(10, 1) = oDrf01.Rend10
            vtDirfAux(11, 1) = oDrf01.Rend11
            vtDirfAux(12, 1) = oDrf01.Rend12
            vtDirfAux(13, 1) = oDrf01.Rend13
            vtDirfAux(14, 1) = oDrf01.Rend14
            vtDirfAux(1, 2) = oDrf01.Ded01
            vtDirfAux(2, 2) = oDrf01.Ded02
            vtDirfAux(3, 2) = oDrf01.Ded03
            vtDirfAux(4, 2) = oDrf01.Ded04
            vtDirfAux(5, 2) = oDrf01.Ded05
            vtDirfAux(6, 2) = oDrf01.Ded06
            vtDirfAux(7, 2) = oDrf01.Ded07
            vtDirfAux(8, 2) = oDrf01.Ded08
            vtDirfAux(9, 2) = oDrf01.Ded09
            vtDirfAux(10, 2) = oDrf01.Ded10
            vtDirfAux(11, 2) = oDrf01.Ded11
            vtDirfAux(12, 2) = oDrf01.Ded12
            vtDirfAux(13, 2) = oDrf01.Ded13
            vtDirfAux(14, 2) = oDrf01.Ded14
            vtDirfAux(1, 3) = oDrf01.IR01
            vtDirfAux(2, 3) = oDrf01.IR02
            vtDirfAux(3, 3) = oDrf01.IR03
            vtDirfAux(4, 3) = oDrf01.IR04
            vtDirfAux(5, 3) = oDrf01.IR05
            vtDirfAux(6, 3) = oDrf01.IR06
            vtDirfAux(7, 3) = oDrf01.IR07
            vtDirfAux(8, 3) = oDrf01.IR08
            vtDirfAux(9, 3) = oDrf01.IR09
            vtDirfAux(10, 3) = oDrf01.IR10
            vtDirfAux(11, 3) = oDrf01.IR11
            vtDirfAux(12, 3) = oDrf01.IR12
            vtDirfAux(13, 3) = oDrf01.IR13
            vtDirfAux(14, 3) = oDrf01.IR14
            vtDirfAux(1, 4) = oDrf01.DedDp01
            vtDirfAux(2, 4) = oDrf01.DedDp02
            vtDirfAux(3, 4) = oDrf01.DedDp03
            vtDirfAux(4, 4) = oDrf01.DedDp04
            vtDirfAux(5, 4) = oDrf01.DedDp05
            vtDirfAux(6, 4) = oDrf01.DedDp06
            vtDirfAux(7, 4) = oDrf01.DedDp07
            vtDirfAux(8, 4) = oDrf01.DedDp08
            vtDirfAux(9, 4) = oDrf01.DedDp09
            vtDirfAux(10, 4) = oDrf01.DedDp10
            vtDirfAux(11, 4) = oDrf01.DedDp11
            vtDirfAux(12, 4) = oDrf01.DedDp12
            vtDirfAux(13, 4) = oDrf01.DedDp13
            vtDirfAux(14, 4) = oDrf01.DedDp14
            vtDirfAux(1, 5) = oDrf01.DedPrevOfic01
            vtDirfAux(2, 5) = oDrf01.DedPrevOfic02
            vtDirfAux(3, 5) = oDrf01.DedPrevOfic03
            vtDirfAux(4, 5) = oDrf01.DedPrevOfic04
            vtDirfAux(5, 5) = oDrf01.DedPrevOfic05
            vtDirfAux(6, 5) = oDrf01.DedPrevOfic06
            vtDirfAux(7, 5) = oDrf01.DedPrevOfic07
            vtDirfAux(8, 5) = oDrf01.DedPrevOfic08
            vtDirfAux(9, 5) = oDrf01.DedPrevOfic09
            vtDirfAux(10, 5) = oDrf01.DedPrevOfic10
            vtDirfAux(11, 5) = oDrf01.DedPrevOfic11
            vtDirfAux(12, 5) = oDrf01.DedPrevOfic12
            vtDirfAux(13, 5) = oDrf01.DedPrevOfic13
            vtDirfAux(14, 5) = oDrf01.DedPrevOfic14
            vtDirfAux(1, 6) = oDrf01.DedPensaoAl01
            vtDirfAux(2, 6) = oDrf01.DedPensaoAl02
            vtDirfAux(3, 6) = oDrf01.DedPensaoAl03
            vtDirfAux(4, 6) = oDrf01.DedPensaoAl04
            vtDirfAux(5, 6) = oDrf01.DedPensaoAl05
            vtDirfAux(6, 6) = oDrf01.DedPensaoAl06
            vtDirfAux(7, 6) = oDrf01.DedPensaoAl07
            vtDirfAux(8, 6) = oDrf01.DedPensaoAl08
            vtDirfAux(9, 6) = oDrf01.DedPensaoAl09
            vtDirfAux(10, 6) = oDrf01.DedPensaoAl10
            vtDirfAux(11, 6) = oDrf01.DedPensaoAl11
            vtDirfAux(12, 6) = oDrf01.DedPensaoAl12
            vtDirfAux(13, 6) = oDrf01.DedPensaoAl13
            vtDirfAux(14, 6) = oDrf01.DedPensaoAl14
            vtDirfAux(1, 7) = oDrf01.DedPrevPriv01
            vtDirfAux(2, 7) = oDrf01.DedPrevPriv02
            vtDirfAux(3, 7) = oDrf01.DedPrevPriv03
            vtDirfAux(4, 7) = oDrf01.DedPrevPriv04
            vtDirfAux(5, 7) = oDrf01.DedPrevPriv05
            vtDirfAux(6, 7) = oDrf01.DedPrevPriv06
            vtDirfAux(7, 7) = oDrf01.DedPrevPriv07
            vtDirfAux(8, 7) = oDrf01.DedPrevPriv08
            vtDirfAux(9, 7) = oDrf01.DedPrevPriv09
            vtDirfAux(10, 7) = oDrf01.DedPrevPriv10
            vtDirfAux(11, 7) = oDrf01.DedPrevPriv11
            vtDirfAux(12, 7) = oDrf01.DedPrevPriv12
            vtDirfAux(13, 7) = oDrf01.DedPrevPriv13
            vtDirfAux(14, 7) = oDrf01.DedPrevPriv14
            vtDirfAux(1, 21) = oDrf01.DiariasAjudaCusto01
            vtDirfAux(2, 21) = oDrf01.DiariasAjudaCusto02
            vtDirfAux(3, 21) = oDrf01.DiariasAjudaCusto03
            vtDirfAux(4, 21) = oDrf01.DiariasAjudaCusto04
            vtDirfAux(5, 21) = oDrf01.DiariasAjudaCusto05
            vtDirfAux(6, 21) = oDrf01.DiariasAjudaCusto06
            vtDirfAux(7, 21) = oDrf01.DiariasAjudaCusto07
            vtDirfAux(8, 21) = oDrf01.DiariasAjudaCusto08
            vtDirfAux(9, 21) = oDrf01.DiariasAjudaCusto09
            vtDirfAux(10, 21) = oDrf01.DiariasAjudaCusto10
            vtDirfAux(11, 21) = oDrf01.DiariasAjudaCusto11
            vtDirfAux(12, 21) = oDrf01.DiariasAjudaCusto12
            vtDirfAux(13, 21) = oDrf01.DiariasAjudaCusto13
            vtDirfAux(14, 21) = oDrf01.DiariasAjudaCusto14
            vtDirfAux(1, 22) = oDrf01.IndenRescContrTrab01
            vtDirfAux(2, 22) = oDrf01.IndenRescContrTrab02
            vtDirfAux(3, 22) = oDrf01.IndenRescContrTrab03
            vtDirfAux(4, 22) = oDrf01.IndenRescContrTrab04
            vtDirfAux(5, 22) = oDrf01.IndenRescContrTrab05
            vtDirfAux(6, 22) = oDrf01.IndenRescContrTrab06
            vtDirfAux(7, 22) = oDrf01.IndenRescContrTrab07
            vtDirfAux(8, 22) = oDrf01.IndenRescContrTrab08
            vtDirfAux(9, 22) = oDrf01.IndenRescContrTrab09
            vtDirfAux(10, 22) = oDrf01.IndenRescContrTrab10
            vtDirfAux(11, 22) = oDrf01.IndenRescContrTrab11
            vtDirfAux(12, 22) = oDrf01.IndenRescContrTrab12
            vtDirfAux(13, 22) = oDrf01.IndenRescContrTrab13
            vtDirfAux(14, 22) = oDrf01.IndenRescContrTrab14
            vtDirfAux(1, 23) = oDrf01.AbonoPecuniario01
            vtDirfAux(2, 23) = oDrf01.AbonoPecuniario02
            vtDirfAux(3, 23) = oDrf01.AbonoPecuniario03
            vtDirfAux(4, 23) = oDrf01.AbonoPecuniario04
            vtDirfAux(5, 23) = oDrf01.AbonoPecuniario05
            vtDirfAux(6, 23) = oDrf01.AbonoPecuniario06
            vtDirfAux(7, 23) = oDrf01.AbonoPecuniario07
            vtDirfAux(8, 23) = oDrf01.AbonoPecuniario08
            vtDirfAux(9, 23) = oDrf01.AbonoPecuniario09
            vtDirfAux(10, 23) = oDrf01.AbonoPecuniario10
            vtDirfAux(11, 23) = oDrf01.AbonoPecuniario11
            vtDirfAux(12, 23) = oDrf01.AbonoPecuniario12
            vtDirfAux(13, 23) = oDrf01.AbonoPecuniario13
            vtDirfAux(14, 23) = oDrf01.AbonoPecuniario14
            vtDirfAux(1, 24) = oDrf01.PensaoAposRefor01
            vtDirfAux(2, 24) = oDrf01.PensaoAposRefor02
            vtDirfAux(3, 24) = oDrf01.PensaoAposRefor03
            vtDirfAux(4, 24) = oDrf01.PensaoAposRefor04
            vtDirfAux(5, 24) = oDrf01.PensaoAposRefor05
            vtDirfAux(6, 24) = oDrf01.PensaoAposRefor06
            vtDirfAux(7, 24) = oDrf01.PensaoAposRefor07
            vtDirfAux(8, 24) = oDrf01.PensaoAposRefor08
            vtDirfAux(9, 24) = oDrf01.PensaoAposRefor09
            vtDirfAux(10, 24) = oDrf01.PensaoAposRefor10
            vtDirfAux(11, 24) = oDrf01.PensaoAposRefor11
            vtDirfAux(12, 24) = oDrf01.PensaoAposRefor12
            vtDirfAux(13, 24) = oDrf01.PensaoAposRefor13
            vtDirfAux(14, 24) = oDrf01.PensaoAposRefor14
            vtDirfAux(1, 25) = oDrf01.ParcIsentaAposent01
            vtDirfAux(2, 25) = oDrf01.ParcIsentaAposent02
            vtDirfAux(3, 25) = oDrf01.ParcIsentaAposent03
            vtDirfAux(4, 25) = oDrf01.ParcIsentaAposent04
            vtDirfAux(5, 25) = oDrf01.ParcIsentaAposent05
            vtDirfAux(6, 25) = oDrf01.ParcIsentaAposent06
            vtDirfAux(7, 25) = oDrf01.ParcIsentaAposent07
            vtDirfAux(8, 25) = oDrf01.ParcIsentaAposent08
            vtDirfAux(9, 25) = oDrf01.ParcIsentaAposent09
            vtDirfAux(10, 25) = oDrf01.ParcIsentaAposent10
            vtDirfAux(11, 25) = oDrf01.ParcIsentaAposent11
            vtDirfAux(12, 25) = oDrf01.ParcIsentaAposent12
            vtDirfAux(13, 25) = oDrf01.ParcIsentaAposent13
            vtDirfAux(14, 25) = oDrf01.ParcIsentaAposent14
            ' These two amounts exist as a single value each, kept in row 14 of columns 26 and 27.
            ' Rows 1 to 13 of those columns are neither read nor written anywhere in this
            ' function.
            vtDirfAux(14, 26) = oDrf01.LucrosDividPagos1996
            vtDirfAux(14, 27) = oDrf01.VlrPagTitualSocioEPP
            vtDirfAux(1, 28) = oDrf01.OutrRendIsentos01
            vtDirfAux(2, 28) = oDrf01.OutrRendIsentos02
            vtDirfAux(3, 28) = oDrf01.OutrRendIsentos03
            vtDirfAux(4, 28) = oDrf01.OutrRendIsentos04
            vtDirfAux(5, 28) = oDrf01.OutrRendIsentos05
            vtDirfAux(6, 28) = oDrf01.OutrRendIsentos06
            vtDirfAux(7, 28) = oDrf01.OutrRendIsentos07
            vtDirfAux(8, 28) = oDrf01.OutrRendIsentos08
            vtDirfAux(9, 28) = oDrf01.OutrRendIsentos09
            vtDirfAux(10, 28) = oDrf01.OutrRendIsentos10
            vtDirfAux(11, 28) = oDrf01.OutrRendIsentos11
            vtDirfAux(12, 28) = oDrf01.OutrRendIsentos12
            vtDirfAux(13, 28) = oDrf01.OutrRendIsentos13
            vtDirfAux(14, 28) = oDrf01.OutrRendIsentos14
            vtDirfAux(1, 29) = oDrf01.MedicoResidente01
            vtDirfAux(2, 29) = oDrf01.MedicoResidente02
            vtDirfAux(3, 29) = oDrf01.MedicoResidente03
            vtDirfAux(4, 29) = oDrf01.MedicoResidente04
            vtDirfAux(5, 29) = oDrf01.MedicoResidente05
            vtDirfAux(6, 29) = oDrf01.MedicoResidente06
            vtDirfAux(7, 29) = oDrf01.MedicoResidente07
            vtDirfAux(8, 29) = oDrf01.MedicoResidente08
            vtDirfAux(9, 29) = oDrf01.MedicoResidente09
            vtDirfAux(10, 29) = oDrf01.MedicoResidente10
            vtDirfAux(11, 29) = oDrf01.MedicoResidente11
            vtDirfAux(12, 29) = oDrf01.MedicoResidente12
            vtDirfAux(13, 29) = oDrf01.MedicoResidente13
            vtDirfAux(14, 29) = oDrf01.MedicoResidente14
            vtDirfAux(1, 30) = oDrf01.VoluntarioFifa01
            vtDirfAux(2, 30) = oDrf01.VoluntarioFifa02
            vtDirfAux(3, 30) = oDrf01.VoluntarioFifa03
            vtDirfAux(4, 30) = oDrf01.VoluntarioFifa04
            vtDirfAux(5, 30) = oDrf01.VoluntarioFifa05
            vtDirfAux(6, 30) = oDrf01.VoluntarioFifa06
            vtDirfAux(7, 30) = oDrf01.VoluntarioFifa07
            vtDirfAux(8, 30) = oDrf01.VoluntarioFifa08
            vtDirfAux(9, 30) = oDrf01.VoluntarioFifa09
            vtDirfAux(10, 30) = oDrf01.VoluntarioFifa10
            vtDirfAux(11, 30) = oDrf01.VoluntarioFifa11
            vtDirfAux(12, 30) = oDrf01.VoluntarioFifa12
            vtDirfAux(13, 30) = oDrf01.VoluntarioFifa13
            vtDirfAux(14, 30) = oDrf01.VoluntarioFifa14
            ' From this point the previously stored amounts live only in vtDirfAux. They are added
            ' back in below, so deleting and then saving yields a record that accumulates old and
            ' new amounts rather than replacing them.
            oDrf01.FechaSetDirf()
            ' If a runtime error occurs after this delete and before Salva(1), control goes to TrataErro.
            ' The stored record then stays deleted, and the function returns False.
            oDrf01.Exclui(1)
        End If
		
		' The key and identification fields are all assigned again after MontaSet, FechaSetDirf
		' and Exclui have run on the object. The saved record therefore carries the current
		' beneficiary's values from the form-level fields, whatever those calls left in the
		' properties.
		oDrf01.CodEmpresa = sCodEmp 
		oDrf01.NroFilial = filialAnt 
		oDrf01.CodRetencao = codRetAnt 
		' pTpPess is used only here and for the 3562 record. The type is never read back from the
		' stored record, so a save always writes the caller's value.
		oDrf01.TipoPessoa = pTpPess
		oDrf01.Identificacao = identifAnt 
		oDrf01.CodPessoa = codPesAnt 
		oDrf01.NomeBenef = nomeAnt 
		' TrataErro prints NroFilial and NroMatrExterno from oDrf, so an error after this point
		' reports this beneficiary's values.
		oDrf01.NroMatrExterno = matrExtAnt
        ' Suspesão Rendimentos Judiciais
        If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            ' With chkExigSusp unchecked, each Rend value is the new amount in vtDirfGlo column 1
            ' plus the stored amount. Example: vtDirfGlo(1, 1) = 3000 and vtDirfAux(1, 1) = 1200
            ' give Rend01 = 4200. With no stored record the aux value is 0 and Rend01 = 3000.
            oDrf01.Rend01 = vtDirfGlo(1, 1) + vtDirfAux(1, 1)
            oDrf01.Rend02 = vtDirfGlo(2, 1) + vtDirfAux(2, 1)
            oDrf01.Rend03 = vtDirfGlo(3, 1) + vtDirfAux(3, 1)
            oDrf01.Rend04 = vtDirfGlo(4, 1) + vtDirfAux(4, 1)
            oDrf01.Rend05 = vtDirfGlo(5, 1) + vtDirfAux(5, 1)
            oDrf01.Rend06 = vtDirfGlo(6, 1) + vtDirfAux(6, 1)
            oDrf01.Rend07 = vtDirfGlo(7, 1) + vtDirfAux(7, 1)
            oDrf01.Rend08 = vtDirfGlo(8, 1) + vtDirfAux(8, 1)
            oDrf01.Rend09 = vtDirfGlo(9, 1) + vtDirfAux(9, 1)
            oDrf01.Rend10 = vtDirfGlo(10, 1) + vtDirfAux(10, 1)
            oDrf01.Rend11 = vtDirfGlo(11, 1) + vtDirfAux(11, 1)
            oDrf01.Rend12 = vtDirfGlo(12, 1) + vtDirfAux(12, 1)
            oDrf01.Rend13 = vtDirfGlo(13, 1) + vtDirfAux(13, 1)
            oDrf01.Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
        Else
            ' With chkExigSusp checked, the new amount comes from vtDirfGlo column 11 instead of
            ' column 1. The stored part still comes from vtDirfAux column 1, since the stored
            ' record has one set of Rend fields. Example: vtDirfGlo(2, 11) = 500 and vtDirfAux(2,
            ' 1) = 1200 give Rend02 = 1700, and vtDirfGlo column 1 is not looked at.
            oDrf01.Rend01 = vtDirfGlo(1, 11) + vtDirfAux(1, 1)
            oDrf01.Rend02 = vtDirfGlo(2, 11) + vtDirfAux(2, 1)
            oDrf01.Rend03 = vtDirfGlo(3, 11) + vtDirfAux(3, 1)
            oDrf01.Rend04 = vtDirfGlo(4, 11) + vtDirfAux(4, 1)
            oDrf01.Rend05 = vtDirfGlo(5, 11) + vtDirfAux(5, 1)
            oDrf01.Rend06 = vtDirfGlo(6, 11) + vtDirfAux(6, 1)
            oDrf01.Rend07 = vtDirfGlo(7, 11) + vtDirfAux(7, 1)
            oDrf01.Rend08 = vtDirfGlo(8, 11) + vtDirfAux(8, 1)
            oDrf01.Rend09 = vtDirfGlo(9, 11) + vtDirfAux(9, 1)
            oDrf01.Rend10 = vtDirfGlo(10, 11) + vtDirfAux(10, 1)
            oDrf01.Rend11 = vtDirfGlo(11, 11) + vtDirfAux(11, 1)
            oDrf01.Rend12 = vtDirfGlo(12, 11) + vtDirfAux(12, 1)
            oDrf01.Rend13 = vtDirfGlo(13, 11) + vtDirfAux(13, 1)
            oDrf01.Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
        End If
        ' Ded and IR do not depend on the checkbox: each is column 2 or column 3 of vtDirfGlo plus
        ' the same column of vtDirfAux, row by row. Row 14 is summed the same way as rows 1 to 13,
        ' not recomputed from them.
        oDrf01.Ded01 = vtDirfGlo(1, 2) + vtDirfAux(1, 2)
		oDrf01.Ded02 = vtDirfGlo(2, 2) + vtDirfAux(2, 2)
		oDrf01.Ded03 = vtDirfGlo(3, 2) + vtDirfAux(3, 2)
		oDrf01.Ded04 = vtDirfGlo(4, 2) + vtDirfAux(4, 2)
		oDrf01.Ded05 = vtDirfGlo(5, 2) + vtDirfAux(5, 2)
		oDrf01.Ded06 = vtDirfGlo(6, 2) + vtDirfAux(6, 2)
		oDrf01.Ded07 = vtDirfGlo(7, 2) + vtDirfAux(7, 2)
		oDrf01.Ded08 = vtDirfGlo(8, 2) + vtDirfAux(8, 2)
		oDrf01.Ded09 = vtDirfGlo(9, 2) + vtDirfAux(9, 2)
		oDrf01.Ded10 = vtDirfGlo(10, 2) + vtDirfAux(10, 2)
		oDrf01.Ded11 = vtDirfGlo(11, 2) + vtDirfAux(11, 2)
		oDrf01.Ded12 = vtDirfGlo(12, 2) + vtDirfAux(12, 2)
		oDrf01.Ded13 = vtDirfGlo(13, 2) + vtDirfAux(13, 2)
		oDrf01.Ded14 = vtDirfGlo(14, 2) + vtDirfAux(14, 2)
		oDrf01.IR01 = vtDirfGlo(1, 3) + vtDirfAux(1, 3)
		oDrf01.IR02 = vtDirfGlo(2, 3) + vtDirfAux(2, 3)
		oDrf01.IR03 = vtDirfGlo(3, 3) + vtDirfAux(3, 3)
		oDrf01.IR04 = vtDirfGlo(4, 3) + vtDirfAux(4, 3)
		oDrf01.IR05 = vtDirfGlo(5, 3) + vtDirfAux(5, 3)
		oDrf01.IR06 = vtDirfGlo(6, 3) + vtDirfAux(6, 3)
		oDrf01.IR07 = vtDirfGlo(7, 3) + vtDirfAux(7, 3)
		oDrf01.IR08 = vtDirfGlo(8, 3) + vtDirfAux(8, 3)
		oDrf01.IR09 = vtDirfGlo(9, 3) + vtDirfAux(9, 3)
		oDrf01.IR10 = vtDirfGlo(10, 3) + vtDirfAux(10, 3)
		oDrf01.IR11 = vtDirfGlo(11, 3) + vtDirfAux(11, 3)
		oDrf01.IR12 = vtDirfGlo(12, 3) + vtDirfAux(12, 3)
		oDrf01.IR13 = vtDirfGlo(13, 3) + vtDirfAux(13, 3)
		oDrf01.IR14 = vtDirfGlo(14, 3) + vtDirfAux(14, 3)
        ' DedDp is not summed like the other groups. For rows 1 to 13 either the new value or the
        ' stored value is taken, never both: the new value when it is nonzero, otherwise the
        ' stored one. With the checkbox checked, the new value is read from vtDirfGlo column 14
        ' instead of column 4. The stored fallback is column 4 in both cases.
        If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Example: vtDirfGlo(1, 4) = 0 and vtDirfAux(1, 4) = 189.59 give DedDp01 = 189.59,
            ' while vtDirfGlo(1, 4) = 379.18 gives 379.18 whatever the stored value is. A negative
            ' new value counts as nonzero and is taken as it stands.
            oDrf01.DedDp01 = If((vtDirfGlo(1, 4) = 0), vtDirfAux(1, 4), vtDirfGlo(1, 4))
            oDrf01.DedDp02 = If(vtDirfGlo(2, 4) = 0, vtDirfAux(2, 4), vtDirfGlo(2, 4))
            oDrf01.DedDp03 = If(vtDirfGlo(3, 4) = 0, vtDirfAux(3, 4), vtDirfGlo(3, 4))
            oDrf01.DedDp04 = If(vtDirfGlo(4, 4) = 0, vtDirfAux(4, 4), vtDirfGlo(4, 4))
            oDrf01.DedDp05 = If(vtDirfGlo(5, 4) = 0, vtDirfAux(5, 4), vtDirfGlo(5, 4))
            oDrf01.DedDp06 = If(vtDirfGlo(6, 4) = 0, vtDirfAux(6, 4), vtDirfGlo(6, 4))
            oDrf01.DedDp07 = If(vtDirfGlo(7, 4) = 0, vtDirfAux(7, 4), vtDirfGlo(7, 4))
            oDrf01.DedDp08 = If(vtDirfGlo(8, 4) = 0, vtDirfAux(8, 4), vtDirfGlo(8, 4))
            oDrf01.DedDp09 = If(vtDirfGlo(9, 4) = 0, vtDirfAux(9, 4), vtDirfGlo(9, 4))
            oDrf01.DedDp10 = If(vtDirfGlo(10, 4) = 0, vtDirfAux(10, 4), vtDirfGlo(10, 4))
            oDrf01.DedDp11 = If(vtDirfGlo(11, 4) = 0, vtDirfAux(11, 4), vtDirfGlo(11, 4))
            oDrf01.DedDp12 = If(vtDirfGlo(12, 4) = 0, vtDirfAux(12, 4), vtDirfGlo(12, 4))
            oDrf01.DedDp13 = If(vtDirfGlo(13, 4) = 0, vtDirfAux(13, 4), vtDirfGlo(13, 4))

            ' Row 14 is rebuilt as the sum of the thirteen values just chosen, instead of adding
            ' the stored and new row 14 values. Example: 189.59 chosen for rows 1 to 12 and 0 for
            ' row 13 give DedDp14 = 2275.08. The loop repeats the selection rule of the lines
            ' above, so a change to that rule must be made in both places.
            dAcum = 0
            i1 = 1
            Do While i1 <= 13
                ' IIf evaluates both branches and returns Object. Both branches are array reads,
                ' and with Option Strict Off the result converts to Double for the addition.
                dAcum = dAcum + IIf(vtDirfGlo(i1, 4) = 0, vtDirfAux(i1, 4), vtDirfGlo(i1, 4))
                i1 = i1 + 1
            Loop

            ' DedDp14 therefore never reads vtDirfGlo(14, 4) or vtDirfAux(14, 4).
            oDrf01.DedDp14 = dAcum
        Else
            ' Checked variant of the same choose-one rule: the new value comes from vtDirfGlo
            ' column 14, and the fallback is stored column 4. Example: vtDirfGlo(1, 14) = 0 and
            ' vtDirfAux(1, 4) = 189.59 give DedDp01 = 189.59, and any value in vtDirfGlo(1, 4) is
            ' not looked at.
            oDrf01.DedDp01 = If((vtDirfGlo(1, 14) = 0), vtDirfAux(1, 4), vtDirfGlo(1, 14))
            oDrf01.DedDp02 = If(vtDirfGlo(2, 14) = 0, vtDirfAux(2, 4), vtDirfGlo(2, 14))
            oDrf01.DedDp03 = If(vtDirfGlo(3, 14) = 0, vtDirfAux(3, 4), vtDirfGlo(3, 14))
            oDrf01.DedDp04 = If(vtDirfGlo(4, 14) = 0, vtDirfAux(4, 4), vtDirfGlo(4, 14))
            oDrf01.DedDp05 = If(vtDirfGlo(5, 14) = 0, vtDirfAux(5, 4), vtDirfGlo(5, 14))
            oDrf01.DedDp06 = If(vtDirfGlo(6, 14) = 0, vtDirfAux(6, 4), vtDirfGlo(6, 14))
            oDrf01.DedDp07 = If(vtDirfGlo(7, 14) = 0, vtDirfAux(7, 4), vtDirfGlo(7, 14))
            oDrf01.DedDp08 = If(vtDirfGlo(8, 14) = 0, vtDirfAux(8, 4), vtDirfGlo(8, 14))
            oDrf01.DedDp09 = If(vtDirfGlo(9, 14) = 0, vtDirfAux(9, 4), vtDirfGlo(9, 14))
            oDrf01.DedDp10 = If(vtDirfGlo(10, 14) = 0, vtDirfAux(10, 4), vtDirfGlo(10, 14))
            oDrf01.DedDp11 = If(vtDirfGlo(11, 14) = 0, vtDirfAux(11, 4), vtDirfGlo(11, 14))
            oDrf01.DedDp12 = If(vtDirfGlo(12, 14) = 0, vtDirfAux(12, 4), vtDirfGlo(12, 14))
            oDrf01.DedDp13 = If(vtDirfGlo(13, 14) = 0, vtDirfAux(13, 4), vtDirfGlo(13, 14))

            ' Same row-14 rebuild as in the unchecked branch, over the column 14 choices. dAcum is
            ' reset here, so nothing from another path carries over.
            dAcum = 0
            i1 = 1
            Do While i1 <= 13
                dAcum = dAcum + IIf(vtDirfGlo(i1, 14) = 0, vtDirfAux(i1, 4), vtDirfGlo(i1, 14))
                i1 = i1 + 1
            Loop

            ' As in the unchecked branch, vtDirfGlo(14, 14) and vtDirfAux(14, 4) play no part in
            ' DedDp14.
            oDrf01.DedDp14 = dAcum
        End If
		

		' DedPrevOfic uses column 5 in both checkbox states and is a plain row-by-row sum, row 14
		' included.
		oDrf01.DedPrevOfic01 = vtDirfGlo(1, 5) + vtDirfAux(1, 5)
		oDrf01.DedPrevOfic02 = vtDirfGlo(2, 5) + vtDirfAux(2, 5)
		oDrf01.DedPrevOfic03 = vtDirfGlo(3, 5) + vtDirfAux(3, 5)
		oDrf01.DedPrevOfic04 = vtDirfGlo(4, 5) + vtDirfAux(4, 5)
		oDrf01.DedPrevOfic05 = vtDirfGlo(5, 5) + vtDirfAux(5, 5)
		oDrf01.DedPrevOfic06 = vtDirfGlo(6, 5) + vtDirfAux(6, 5)
		oDrf01.DedPrevOfic07 = vtDirfGlo(7, 5) + vtDirfAux(7, 5)
		oDrf01.DedPrevOfic08 = vtDirfGlo(8, 5) + vtDirfAux(8, 5)
		oDrf01.DedPrevOfic09 = vtDirfGlo(9, 5) + vtDirfAux(9, 5)
		oDrf01.DedPrevOfic10 = vtDirfGlo(10, 5) + vtDirfAux(10, 5)
		oDrf01.DedPrevOfic11 = vtDirfGlo(11, 5) + vtDirfAux(11, 5)
		oDrf01.DedPrevOfic12 = vtDirfGlo(12, 5) + vtDirfAux(12, 5)
		oDrf01.DedPrevOfic13 = vtDirfGlo(13, 5) + vtDirfAux(13, 5)
		oDrf01.DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)
		
        ' DedPensaoAl follows the pattern of Rend: unchecked reads the new amount from vtDirfGlo
        ' column 6, checked from column 16, and both add the stored amount from vtDirfAux column
        ' 6. Example: with the box checked, vtDirfGlo(3, 16) = 800 and vtDirfAux(3, 6) = 0 give
        ' DedPensaoAl03 = 800.
        If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            oDrf01.DedPensaoAl01 = vtDirfGlo(1, 6) + vtDirfAux(1, 6)
            oDrf01.DedPensaoAl02 = vtDirfGlo(2, 6) + vtDirfAux(2, 6)
            oDrf01.DedPensaoAl03 = vtDirfGlo(3, 6) + vtDirfAux(3, 6)
            oDrf01.DedPensaoAl04 = vtDirfGlo(4, 6) + vtDirfAux(4, 6)
            oDrf01.DedPensaoAl05 = vtDirfGlo(5, 6) + vtDirfAux(5, 6)
            oDrf01.DedPensaoAl06 = vtDirfGlo(6, 6) + vtDirfAux(6, 6)
            oDrf01.DedPensaoAl07 = vtDirfGlo(7, 6) + vtDirfAux(7, 6)
            oDrf01.DedPensaoAl08 = vtDirfGlo(8, 6) + vtDirfAux(8, 6)
            oDrf01.DedPensaoAl09 = vtDirfGlo(9, 6) + vtDirfAux(9, 6)
            oDrf01.DedPensaoAl10 = vtDirfGlo(10, 6) + vtDirfAux(10, 6)
            oDrf01.DedPensaoAl11 = vtDirfGlo(11, 6) + vtDirfAux(11, 6)
            oDrf01.DedPensaoAl12 = vtDirfGlo(12, 6) + vtDirfAux(12, 6)
            oDrf01.DedPensaoAl13 = vtDirfGlo(13, 6) + vtDirfAux(13, 6)
            oDrf01.DedPensaoAl14 = vtDirfGlo(14, 6) + vtDirfAux(14, 6)
        Else
            oDrf01.DedPensaoAl01 = vtDirfGlo(1, 16) + vtDirfAux(1, 6)
            oDrf01.DedPensaoAl02 = vtDirfGlo(2, 16) + vtDirfAux(2, 6)
            oDrf01.DedPensaoAl03 = vtDirfGlo(3, 16) + vtDirfAux(3, 6)
            oDrf01.DedPensaoAl04 = vtDirfGlo(4, 16) + vtDirfAux(4, 6)
            oDrf01.DedPensaoAl05 = vtDirfGlo(5, 16) + vtDirfAux(5, 6)
            oDrf01.DedPensaoAl06 = vtDirfGlo(6, 16) + vtDirfAux(6, 6)
            oDrf01.DedPensaoAl07 = vtDirfGlo(7, 16) + vtDirfAux(7, 6)
            oDrf01.DedPensaoAl08 = vtDirfGlo(8, 16) + vtDirfAux(8, 6)
            oDrf01.DedPensaoAl09 = vtDirfGlo(9, 16) + vtDirfAux(9, 6)
            oDrf01.DedPensaoAl10 = vtDirfGlo(10, 16) + vtDirfAux(10, 6)
            oDrf01.DedPensaoAl11 = vtDirfGlo(11, 16) + vtDirfAux(11, 6)
            oDrf01.DedPensaoAl12 = vtDirfGlo(12, 16) + vtDirfAux(12, 6)
            oDrf01.DedPensaoAl13 = vtDirfGlo(13, 16) + vtDirfAux(13, 6)
            oDrf01.DedPensaoAl14 = vtDirfGlo(14, 16) + vtDirfAux(14, 6)
        End If

        ' DedPrevPriv and every group after it ignore the checkbox and add the new and stored
        ' values of the same column.
        oDrf01.DedPrevPriv01 = vtDirfGlo(1, 7) + vtDirfAux(1, 7)
		oDrf01.DedPrevPriv02 = vtDirfGlo(2, 7) + vtDirfAux(2, 7)
		oDrf01.DedPrevPriv03 = vtDirfGlo(3, 7) + vtDirfAux(3, 7)
		oDrf01.DedPrevPriv04 = vtDirfGlo(4, 7) + vtDirfAux(4, 7)
		oDrf01.DedPrevPriv05 = vtDirfGlo(5, 7) + vtDirfAux(5, 7)
		oDrf01.DedPrevPriv06 = vtDirfGlo(6, 7) + vtDirfAux(6, 7)
		oDrf01.DedPrevPriv07 = vtDirfGlo(7, 7) + vtDirfAux(7, 7)
		oDrf01.DedPrevPriv08 = vtDirfGlo(8, 7) + vtDirfAux(8, 7)
		oDrf01.DedPrevPriv09 = vtDirfGlo(9, 7) + vtDirfAux(9, 7)
		oDrf01.DedPrevPriv10 = vtDirfGlo(10, 7) + vtDirfAux(10, 7)
		oDrf01.DedPrevPriv11 = vtDirfGlo(11, 7) + vtDirfAux(11, 7)
		oDrf01.DedPrevPriv12 = vtDirfGlo(12, 7) + vtDirfAux(12, 7)
		oDrf01.DedPrevPriv13 = vtDirfGlo(13, 7) + vtDirfAux(13, 7)
		oDrf01.DedPrevPriv14 = vtDirfGlo(14, 7) + vtDirfAux(14, 7)
		
		' Columns 21 to 30 in order: 21 DiariasAjudaCusto, 22 IndenRescContrTrab, 23
		' AbonoPecuniario, 24 PensaoAposRefor, 25 ParcIsentaAposent, 26 and 27 the two single
		' values, 28 OutrRendIsentos, 29 MedicoResidente, 30 VoluntarioFifa. Each is a row-by-row
		' sum.
		oDrf01.DiariasAjudaCusto01 = vtDirfGlo(1, 21) + vtDirfAux(1, 21)
		oDrf01.DiariasAjudaCusto02 = vtDirfGlo(2, 21) + vtDirfAux(2, 21)
		oDrf01.DiariasAjudaCusto03 = vtDirfGlo(3, 21) + vtDirfAux(3, 21)
		oDrf01.DiariasAjudaCusto04 = vtDirfGlo(4, 21) + vtDirfAux(4, 21)
		oDrf01.DiariasAjudaCusto05 = vtDirfGlo(5, 21) + vtDirfAux(5, 21)
		oDrf01.DiariasAjudaCusto06 = vtDirfGlo(6, 21) + vtDirfAux(6, 21)
		oDrf01.DiariasAjudaCusto07 = vtDirfGlo(7, 21) + vtDirfAux(7, 21)
		oDrf01.DiariasAjudaCusto08 = vtDirfGlo(8, 21) + vtDirfAux(8, 21)
		oDrf01.DiariasAjudaCusto09 = vtDirfGlo(9, 21) + vtDirfAux(9, 21)
		oDrf01.DiariasAjudaCusto10 = vtDirfGlo(10, 21) + vtDirfAux(10, 21)
		oDrf01.DiariasAjudaCusto11 = vtDirfGlo(11, 21) + vtDirfAux(11, 21)
		oDrf01.DiariasAjudaCusto12 = vtDirfGlo(12, 21) + vtDirfAux(12, 21)
		oDrf01.DiariasAjudaCusto13 = vtDirfGlo(13, 21) + vtDirfAux(13, 21)
		oDrf01.DiariasAjudaCusto14 = vtDirfGlo(14, 21) + vtDirfAux(14, 21)
		
		oDrf01.IndenRescContrTrab01 = vtDirfGlo(1, 22) + vtDirfAux(1, 22)
		oDrf01.IndenRescContrTrab02 = vtDirfGlo(2, 22) + vtDirfAux(2, 22)
		oDrf01.IndenRescContrTrab03 = vtDirfGlo(3, 22) + vtDirfAux(3, 22)
		oDrf01.IndenRescContrTrab04 = vtDirfGlo(4, 22) + vtDirfAux(4, 22)
		oDrf01.IndenRescContrTrab05 = vtDirfGlo(5, 22) + vtDirfAux(5, 22)
		oDrf01.IndenRescContrTrab06 = vtDirfGlo(6, 22) + vtDirfAux(6, 22)
		oDrf01.IndenRescContrTrab07 = vtDirfGlo(7, 22) + vtDirfAux(7, 22)
		oDrf01.IndenRescContrTrab08 = vtDirfGlo(8, 22) + vtDirfAux(8, 22)
		oDrf01.IndenRescContrTrab09 = vtDirfGlo(9, 22) + vtDirfAux(9, 22)
		oDrf01.IndenRescContrTrab10 = vtDirfGlo(10, 22) + vtDirfAux(10, 22)
		oDrf01.IndenRescContrTrab11 = vtDirfGlo(11, 22) + vtDirfAux(11, 22)
		oDrf01.IndenRescContrTrab12 = vtDirfGlo(12, 22) + vtDirfAux(12, 22)
		oDrf01.IndenRescContrTrab13 = vtDirfGlo(13, 22) + vtDirfAux(13, 22)
		oDrf01.IndenRescContrTrab14 = vtDirfGlo(14, 22) + vtDirfAux(14, 22)
		
		oDrf01.AbonoPecuniario01 = vtDirfGlo(1, 23) + vtDirfAux(1, 23)
		oDrf01.AbonoPecuniario02 = vtDirfGlo(2, 23) + vtDirfAux(2, 23)
		oDrf01.AbonoPecuniario03 = vtDirfGlo(3, 23) + vtDirfAux(3, 23)
		oDrf01.AbonoPecuniario04 = vtDirfGlo(4, 23) + vtDirfAux(4, 23)
		oDrf01.AbonoPecuniario05 = vtDirfGlo(5, 23) + vtDirfAux(5, 23)
		oDrf01.AbonoPecuniario06 = vtDirfGlo(6, 23) + vtDirfAux(6, 23)
		oDrf01.AbonoPecuniario07 = vtDirfGlo(7, 23) + vtDirfAux(7, 23)
		oDrf01.AbonoPecuniario08 = vtDirfGlo(8, 23) + vtDirfAux(8, 23)
		oDrf01.AbonoPecuniario09 = vtDirfGlo(9, 23) + vtDirfAux(9, 23)
		oDrf01.AbonoPecuniario10 = vtDirfGlo(10, 23) + vtDirfAux(10, 23)
		oDrf01.AbonoPecuniario11 = vtDirfGlo(11, 23) + vtDirfAux(11, 23)
		oDrf01.AbonoPecuniario12 = vtDirfGlo(12, 23) + vtDirfAux(12, 23)
		oDrf01.AbonoPecuniario13 = vtDirfGlo(13, 23) + vtDirfAux(13, 23)
		oDrf01.AbonoPecuniario14 = vtDirfGlo(14, 23) + vtDirfAux(14, 23)
		
		oDrf01.PensaoAposRefor01 = vtDirfGlo(1, 24) + vtDirfAux(1, 24)
		oDrf01.PensaoAposRefor02 = vtDirfGlo(2, 24) + vtDirfAux(2, 24)
		oDrf01.PensaoAposRefor03 = vtDirfGlo(3, 24) + vtDirfAux(3, 24)
		oDrf01.PensaoAposRefor04 = vtDirfGlo(4, 24) + vtDirfAux(4, 24)
		oDrf01.PensaoAposRefor05 = vtDirfGlo(5, 24) + vtDirfAux(5, 24)
		oDrf01.PensaoAposRefor06 = vtDirfGlo(6, 24) + vtDirfAux(6, 24)
		oDrf01.PensaoAposRefor07 = vtDirfGlo(7, 24) + vtDirfAux(7, 24)
		oDrf01.PensaoAposRefor08 = vtDirfGlo(8, 24) + vtDirfAux(8, 24)
		oDrf01.PensaoAposRefor09 = vtDirfGlo(9, 24) + vtDirfAux(9, 24)
		oDrf01.PensaoAposRefor10 = vtDirfGlo(10, 24) + vtDirfAux(10, 24)
		oDrf01.PensaoAposRefor11 = vtDirfGlo(11, 24) + vtDirfAux(11, 24)
		oDrf01.PensaoAposRefor12 = vtDirfGlo(12, 24) + vtDirfAux(12, 24)
		oDrf01.PensaoAposRefor13 = vtDirfGlo(13, 24) + vtDirfAux(13, 24)
		oDrf01.PensaoAposRefor14 = vtDirfGlo(14, 24) + vtDirfAux(14, 24)
		
		oDrf01.ParcIsentaAposent01 = vtDirfGlo(1, 25) + vtDirfAux(1, 25)
		oDrf01.ParcIsentaAposent02 = vtDirfGlo(2, 25) + vtDirfAux(2, 25)
		oDrf01.ParcIsentaAposent03 = vtDirfGlo(3, 25) + vtDirfAux(3, 25)
		oDrf01.ParcIsentaAposent04 = vtDirfGlo(4, 25) + vtDirfAux(4, 25)
		oDrf01.ParcIsentaAposent05 = vtDirfGlo(5, 25) + vtDirfAux(5, 25)
		oDrf01.ParcIsentaAposent06 = vtDirfGlo(6, 25) + vtDirfAux(6, 25)
		oDrf01.ParcIsentaAposent07 = vtDirfGlo(7, 25) + vtDirfAux(7, 25)
		oDrf01.ParcIsentaAposent08 = vtDirfGlo(8, 25) + vtDirfAux(8, 25)
		oDrf01.ParcIsentaAposent09 = vtDirfGlo(9, 25) + vtDirfAux(9, 25)
		oDrf01.ParcIsentaAposent10 = vtDirfGlo(10, 25) + vtDirfAux(10, 25)
		oDrf01.ParcIsentaAposent11 = vtDirfGlo(11, 25) + vtDirfAux(11, 25)
		oDrf01.ParcIsentaAposent12 = vtDirfGlo(12, 25) + vtDirfAux(12, 25)
		oDrf01.ParcIsentaAposent13 = vtDirfGlo(13, 25) + vtDirfAux(13, 25)
		oDrf01.ParcIsentaAposent14 = vtDirfGlo(14, 25) + vtDirfAux(14, 25)
		
		' Only row 14 is combined for these two, summed like the other groups.
		oDrf01.LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
		oDrf01.VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)
		
		' The description text is not merged. The stored text was never copied into vtDirfAux, so
		' the record is saved with sDenomOutrRend as it stands.
		oDrf01.OutrRendIsentosDenom = sDenomOutrRend
		oDrf01.OutrRendIsentos01 = vtDirfGlo(1, 28) + vtDirfAux(1, 28)
		oDrf01.OutrRendIsentos02 = vtDirfGlo(2, 28) + vtDirfAux(2, 28)
		oDrf01.OutrRendIsentos03 = vtDirfGlo(3, 28) + vtDirfAux(3, 28)
		oDrf01.OutrRendIsentos04 = vtDirfGlo(4, 28) + vtDirfAux(4, 28)
		oDrf01.OutrRendIsentos05 = vtDirfGlo(5, 28) + vtDirfAux(5, 28)
		oDrf01.OutrRendIsentos06 = vtDirfGlo(6, 28) + vtDirfAux(6, 28)
		oDrf01.OutrRendIsentos07 = vtDirfGlo(7, 28) + vtDirfAux(7, 28)
		oDrf01.OutrRendIsentos08 = vtDirfGlo(8, 28) + vtDirfAux(8, 28)
		oDrf01.OutrRendIsentos09 = vtDirfGlo(9, 28) + vtDirfAux(9, 28)
		oDrf01.OutrRendIsentos10 = vtDirfGlo(10, 28) + vtDirfAux(10, 28)
		oDrf01.OutrRendIsentos11 = vtDirfGlo(11, 28) + vtDirfAux(11, 28)
		oDrf01.OutrRendIsentos12 = vtDirfGlo(12, 28) + vtDirfAux(12, 28)
		oDrf01.OutrRendIsentos13 = vtDirfGlo(13, 28) + vtDirfAux(13, 28)
		oDrf01.OutrRendIsentos14 = vtDirfGlo(14, 28) + vtDirfAux(14, 28)
		
		oDrf01.MedicoResidente01 = vtDirfGlo(1, 29) + vtDirfAux(1, 29)
		oDrf01.MedicoResidente02 = vtDirfGlo(2, 29) + vtDirfAux(2, 29)
		oDrf01.MedicoResidente03 = vtDirfGlo(3, 29) + vtDirfAux(3, 29)
		oDrf01.MedicoResidente04 = vtDirfGlo(4, 29) + vtDirfAux(4, 29)
		oDrf01.MedicoResidente05 = vtDirfGlo(5, 29) + vtDirfAux(5, 29)
		oDrf01.MedicoResidente06 = vtDirfGlo(6, 29) + vtDirfAux(6, 29)
		oDrf01.MedicoResidente07 = vtDirfGlo(7, 29) + vtDirfAux(7, 29)
		oDrf01.MedicoResidente08 = vtDirfGlo(8, 29) + vtDirfAux(8, 29)
		oDrf01.MedicoResidente09 = vtDirfGlo(9, 29) + vtDirfAux(9, 29)
		oDrf01.MedicoResidente10 = vtDirfGlo(10, 29) + vtDirfAux(10, 29)
		oDrf01.MedicoResidente11 = vtDirfGlo(11, 29) + vtDirfAux(11, 29)
		oDrf01.MedicoResidente12 = vtDirfGlo(12, 29) + vtDirfAux(12, 29)
		oDrf01.MedicoResidente13 = vtDirfGlo(13, 29) + vtDirfAux(13, 29)
		oDrf01.MedicoResidente14 = vtDirfGlo(14, 29) + vtDirfAux(14, 29)
		
		oDrf01.VoluntarioFifa01 = vtDirfGlo(1, 30) + vtDirfAux(1, 30)
		oDrf01.VoluntarioFifa02 = vtDirfGlo(2, 30) + vtDirfAux(2, 30)
		oDrf01.VoluntarioFifa03 = vtDirfGlo(3, 30) + vtDirfAux(3, 30)
		oDrf01.VoluntarioFifa04 = vtDirfGlo(4, 30) + vtDirfAux(4, 30)
		oDrf01.VoluntarioFifa05 = vtDirfGlo(5, 30) + vtDirfAux(5, 30)
		oDrf01.VoluntarioFifa06 = vtDirfGlo(6, 30) + vtDirfAux(6, 30)
		oDrf01.VoluntarioFifa07 = vtDirfGlo(7, 30) + vtDirfAux(7, 30)
		oDrf01.VoluntarioFifa08 = vtDirfGlo(8, 30) + vtDirfAux(8, 30)
		oDrf01.VoluntarioFifa09 = vtDirfGlo(9, 30) + vtDirfAux(9, 30)
		oDrf01.VoluntarioFifa10 = vtDirfGlo(10, 30) + vtDirfAux(10, 30)
		oDrf01.VoluntarioFifa11 = vtDirfGlo(11, 30) + vtDirfAux(11, 30)
		oDrf01.VoluntarioFifa12 = vtDirfGlo(12, 30) + vtDirfAux(12, 30)
		oDrf01.VoluntarioFifa13 = vtDirfGlo(13, 30) + vtDirfAux(13, 30)
		oDrf01.VoluntarioFifa14 = vtDirfGlo(14, 30) + vtDirfAux(14, 30)
		
        ' The empty If discards the Boolean result of BuscaChave, so Salva(1) runs whether it
        ' returns True or False.
        If oDrf01.BuscaChave() Then
        End If
        ' Salva(1) writes the merged record. If Salva raises an error, control goes to TrataErro
        ' after the earlier Exclui(1), and the clearing loop and the 3562 pass do not run.
        oDrf01.Salva(1)

        ' All 14 by 40 cells of vtDirfAux are zeroed after the save. This keeps columns 31 to 37
        ' at zero when the 3562 lookup below finds no record, so only the new amounts are written
        ' then. It also leaves columns 1 to 30 at zero for the next call. vtDirfAux must allow
        ' indices up to 14 and 40, or this loop jumps to TrataErro.
        For i1 = 1 To 14
            For j1 = 1 To 40
                vtDirfAux(i1, j1) = 0
            Next
        Next

        '------ DIRF 3562 - REINTEGRAÇÕES E DEVOLUÇÕES DE REC. RECEBIDOS ACUM. -------
        'Monta Totais da Retenção 3562
        oDrf01.CodEmpresa = sCodEmp
        ' Second pass, for retention code 3562, with the same company, branch and identification
        ' values as the first record. Only CodRetencao differs from the first lookup.
        oDrf01.NroFilial = filialAnt
        oDrf01.CodRetencao = "3562"
        oDrf01.Identificacao = identifAnt
        oDrf01.TotalSet = False
        ' MontaSet runs again for the 3562 key. As before, only a Retorno of 0 copies stored
        ' amounts and deletes the stored record.
        oDrf01.MontaSet()
        If oDrf01.Retorno = 0 Then
            ' Columns 31 to 37 mirror columns 1 to 7: 31 Rend, 32 Ded, 33 IR, 34 DedDp, 35
            ' DedPrevOfic, 36 DedPensaoAl, 37 DedPrevPriv. The groups kept in columns 21 to 30 are
            ' not read for this record, which matches the zeros written for them below.
            vtDirfAux(1, 31) = oDrf01.Rend01
            vtDirfAux(2, 31) = oDrf01.Rend02
            vtDirfAux(3, 31) = oDrf01.Rend03
            vtDirfAux(4, 31) = oDrf01.Rend04
            vtDirfAux(5, 31) = oDrf01.Rend05
            vtDirfAux(6, 31) = oDrf01.Rend06
            vtDirfAux(7, 31) = oDrf01.Rend07
            vtDirfAux(8, 31) = oDrf01.Rend08
            vtDirfAux(9, 31) = oDrf01.Rend09
            vtDirfAux(10, 31) = oDrf01.Rend10
            vtDirfAux(11, 31) = oDrf01.Rend11
            vtDirfAux(12, 31) = oDrf01.Rend12
            vtDirfAux(13, 31) = oDrf01.Rend13
            vtDirfAux(14, 31) = oDrf01.Rend14
            vtDirfAux(1, 32) = oDrf01.Ded01
            vtDirfAux(2, 32) = oDrf01.Ded02
            vtDirfAux(3, 32) = oDrf01.Ded03
            vtDirfAux(4, 32) = oDrf01.Ded04
            vtDirfAux(5, 32) = oDrf01.Ded05
            vtDirfAux(6, 32) = oDrf01.Ded06
            vtDirfAux(7, 32) = oDrf01.Ded07
            vtDirfAux(8, 32) = oDrf01.Ded08
            vtDirfAux(9, 32) = oDrf01.Ded09
            vtDirfAux(10, 32) = oDrf01.Ded10
            vtDirfAux(11, 32) = oDrf01.Ded11
            vtDirfAux(12, 32) = oDrf01.Ded12
            vtDirfAux(13, 32) = oDrf01.Ded13
            vtDirfAux(14, 32) = oDrf01.Ded14
            vtDirfAux(1, 33) = oDrf01.IR01
            vtDirfAux(2, 33) = oDrf01.IR02
            vtDirfAux(3, 33) = oDrf01.IR03
            vtDirfAux(4, 33) = oDrf01.IR04
            vtDirfAux(5, 33) = oDrf01.IR05
            vtDirfAux(6, 33) = oDrf01.IR06
            vtDirfAux(7, 33) = oDrf01.IR07
            vtDirfAux(8, 33) = oDrf01.IR08
            vtDirfAux(9, 33) = oDrf01.IR09
            vtDirfAux(10, 33) = oDrf01.IR10
            vtDirfAux(11, 33) = oDrf01.IR11
            vtDirfAux(12, 33) = oDrf01.IR12
            vtDirfAux(13, 33) = oDrf01.IR13
            vtDirfAux(14, 33) = oDrf01.IR14
            vtDirfAux(1, 34) = oDrf01.DedDp01
            vtDirfAux(2, 34) = oDrf01.DedDp02
            vtDirfAux(3, 34) = oDrf01.DedDp03
            vtDirfAux(4, 34) = oDrf01.DedDp04
            vtDirfAux(5, 34) = oDrf01.DedDp05
            vtDirfAux(6, 34) = oDrf01.DedDp06
            vtDirfAux(7, 34) = oDrf01.DedDp07
            vtDirfAux(8, 34) = oDrf01.DedDp08
            vtDirfAux(9, 34) = oDrf01.DedDp09
            vtDirfAux(10, 34) = oDrf01.DedDp10
            vtDirfAux(11, 34) = oDrf01.DedDp11
            vtDirfAux(12, 34) = oDrf01.DedDp12
            vtDirfAux(13, 34) = oDrf01.DedDp13
            vtDirfAux(14, 34) = oDrf01.DedDp14
            vtDirfAux(1, 35) = oDrf01.DedPrevOfic01
            vtDirfAux(2, 35) = oDrf01.DedPrevOfic02
            vtDirfAux(3, 35) = oDrf01.DedPrevOfic03
            vtDirfAux(4, 35) = oDrf01.DedPrevOfic04
            vtDirfAux(5, 35) = oDrf01.DedPrevOfic05
            vtDirfAux(6, 35) = oDrf01.DedPrevOfic06
            vtDirfAux(7, 35) = oDrf01.DedPrevOfic07
            vtDirfAux(8, 35) = oDrf01.DedPrevOfic08
            vtDirfAux(9, 35) = oDrf01.DedPrevOfic09
            vtDirfAux(10, 35) = oDrf01.DedPrevOfic10
            vtDirfAux(11, 35) = oDrf01.DedPrevOfic11
            vtDirfAux(12, 35) = oDrf01.DedPrevOfic12
            vtDirfAux(13, 35) = oDrf01.DedPrevOfic13
            vtDirfAux(14, 35) = oDrf01.DedPrevOfic14
            vtDirfAux(1, 36) = oDrf01.DedPensaoAl01
            vtDirfAux(2, 36) = oDrf01.DedPensaoAl02
            vtDirfAux(3, 36) = oDrf01.DedPensaoAl03
            vtDirfAux(4, 36) = oDrf01.DedPensaoAl04
            vtDirfAux(5, 36) = oDrf01.DedPensaoAl05
            vtDirfAux(6, 36) = oDrf01.DedPensaoAl06
            vtDirfAux(7, 36) = oDrf01.DedPensaoAl07
            vtDirfAux(8, 36) = oDrf01.DedPensaoAl08
            vtDirfAux(9, 36) = oDrf01.DedPensaoAl09
            vtDirfAux(10, 36) = oDrf01.DedPensaoAl10
            vtDirfAux(11, 36) = oDrf01.DedPensaoAl11
            vtDirfAux(12, 36) = oDrf01.DedPensaoAl12
            vtDirfAux(13, 36) = oDrf01.DedPensaoAl13
            vtDirfAux(14, 36) = oDrf01.DedPensaoAl14
            vtDirfAux(1, 37) = oDrf01.DedPrevPriv01
            vtDirfAux(2, 37) = oDrf01.DedPrevPriv02
            vtDirfAux(3, 37) = oDrf01.DedPrevPriv03
            vtDirfAux(4, 37) = oDrf01.DedPrevPriv04
            vtDirfAux(5, 37) = oDrf01.DedPrevPriv05
            vtDirfAux(6, 37) = oDrf01.DedPrevPriv06
            vtDirfAux(7, 37) = oDrf01.DedPrevPriv07
            vtDirfAux(8, 37) = oDrf01.DedPrevPriv08
            vtDirfAux(9, 37) = oDrf01.DedPrevPriv09
            vtDirfAux(10, 37) = oDrf01.DedPrevPriv10
            vtDirfAux(11, 37) = oDrf01.DedPrevPriv11
            vtDirfAux(12, 37) = oDrf01.DedPrevPriv12
            vtDirfAux(13, 37) = oDrf01.DedPrevPriv13
            vtDirfAux(14, 37) = oDrf01.DedPrevPriv14
            ' As in the first pass, the stored 3562 amounts exist only in vtDirfAux from here,
            ' before the record is deleted.
            oDrf01.FechaSetDirf()
            ' Same rule as for the first record: if a runtime error occurs after this delete and
            ' before the save below, control goes to TrataErro, the stored 3562 record stays deleted, and
            ' False is returned.
            oDrf01.Exclui(1)
        End If
		
        ' The 3562 record is written only when its row-14 Rend total, new plus stored, is above
        ' zero. Example: vtDirfGlo(14, 31) = 0 and vtDirfAux(14, 31) = 0 skip the block, while
        ' 0.01 on either side writes it. A negative total is skipped the same way. When the block
        ' is skipped after a stored 3562 record was found, that record has been deleted above and
        ' is not written again.
        If vtDirfGlo(14, 31) + vtDirfAux(14, 31) > 0 Then
            ' The key and identification fields are set again because the object was last used for
            ' MontaSet, FechaSetDirf and Exclui on the 3562 key. CodRetencao is fixed to 3562, and
            ' the other values match the first record.
            oDrf01.CodEmpresa = sCodEmp
            oDrf01.NroFilial = filialAnt
            oDrf01.CodRetencao = "3562"
            oDrf01.TipoPessoa = pTpPess
            oDrf01.Identificacao = identifAnt
            oDrf01.CodPessoa = codPesAnt
            oDrf01.NomeBenef = nomeAnt
            oDrf01.NroMatrExterno = matrExtAnt
            ' Rend, Ded and IR for 3562 are row-by-row sums of columns 31, 32 and 33, with no
            ' checkbox branch.
            oDrf01.Rend01 = vtDirfGlo(1, 31) + vtDirfAux(1, 31)
            oDrf01.Rend02 = vtDirfGlo(2, 31) + vtDirfAux(2, 31)
            oDrf01.Rend03 = vtDirfGlo(3, 31) + vtDirfAux(3, 31)
            oDrf01.Rend04 = vtDirfGlo(4, 31) + vtDirfAux(4, 31)
            oDrf01.Rend05 = vtDirfGlo(5, 31) + vtDirfAux(5, 31)
            oDrf01.Rend06 = vtDirfGlo(6, 31) + vtDirfAux(6, 31)
            oDrf01.Rend07 = vtDirfGlo(7, 31) + vtDirfAux(7, 31)
            oDrf01.Rend08 = vtDirfGlo(8, 31) + vtDirfAux(8, 31)
            oDrf01.Rend09 = vtDirfGlo(9, 31) + vtDirfAux(9, 31)
            oDrf01.Rend10 = vtDirfGlo(10, 31) + vtDirfAux(10, 31)
            oDrf01.Rend11 = vtDirfGlo(11, 31) + vtDirfAux(11, 31)
            oDrf01.Rend12 = vtDirfGlo(12, 31) + vtDirfAux(12, 31)
            oDrf01.Rend13 = vtDirfGlo(13, 31) + vtDirfAux(13, 31)
            oDrf01.Rend14 = vtDirfGlo(14, 31) + vtDirfAux(14, 31)
            oDrf01.Ded01 = vtDirfGlo(1, 32) + vtDirfAux(1, 32)
            oDrf01.Ded02 = vtDirfGlo(2, 32) + vtDirfAux(2, 32)
            oDrf01.Ded03 = vtDirfGlo(3, 32) + vtDirfAux(3, 32)
            oDrf01.Ded04 = vtDirfGlo(4, 32) + vtDirfAux(4, 32)
            oDrf01.Ded05 = vtDirfGlo(5, 32) + vtDirfAux(5, 32)
            oDrf01.Ded06 = vtDirfGlo(6, 32) + vtDirfAux(6, 32)
            oDrf01.Ded07 = vtDirfGlo(7, 32) + vtDirfAux(7, 32)
            oDrf01.Ded08 = vtDirfGlo(8, 32) + vtDirfAux(8, 32)
            oDrf01.Ded09 = vtDirfGlo(9, 32) + vtDirfAux(9, 32)
            oDrf01.Ded10 = vtDirfGlo(10, 32) + vtDirfAux(10, 32)
            oDrf01.Ded11 = vtDirfGlo(11, 32) + vtDirfAux(11, 32)
            oDrf01.Ded12 = vtDirfGlo(12, 32) + vtDirfAux(12, 32)
            oDrf01.Ded13 = vtDirfGlo(13, 32) + vtDirfAux(13, 32)
            oDrf01.Ded14 = vtDirfGlo(14, 32) + vtDirfAux(14, 32)
            oDrf01.IR01 = vtDirfGlo(1, 33) + vtDirfAux(1, 33)
            oDrf01.IR02 = vtDirfGlo(2, 33) + vtDirfAux(2, 33)
            oDrf01.IR03 = vtDirfGlo(3, 33) + vtDirfAux(3, 33)
            oDrf01.IR04 = vtDirfGlo(4, 33) + vtDirfAux(4, 33)
            oDrf01.IR05 = vtDirfGlo(5, 33) + vtDirfAux(5, 33)
            oDrf01.IR06 = vtDirfGlo(6, 33) + vtDirfAux(6, 33)
            oDrf01.IR07 = vtDirfGlo(7, 33) + vtDirfAux(7, 33)
            oDrf01.IR08 = vtDirfGlo(8, 33) + vtDirfAux(8, 33)
            oDrf01.IR09 = vtDirfGlo(9, 33) + vtDirfAux(9, 33)
            oDrf01.IR10 = vtDirfGlo(10, 33) + vtDirfAux(10, 33)
            oDrf01.IR11 = vtDirfGlo(11, 33) + vtDirfAux(11, 33)
            oDrf01.IR12 = vtDirfGlo(12, 33) + vtDirfAux(12, 33)
            oDrf01.IR13 = vtDirfGlo(13, 33) + vtDirfAux(13, 33)
            oDrf01.IR14 = vtDirfGlo(14, 33) + vtDirfAux(14, 33)

            ' Before the DedDp choice, only the first row of vtDirfGlo column 34 with a positive
            ' value is kept. Every later row among 1 to 13 is set to 0, so those rows fall back to
            ' the stored value. This changes vtDirfGlo itself, so the caller sees the zeroed cells
            ' after return. Example: rows 1 to 13 = 0, 0, 200, 200, ... leave 200 in row 3 and
            ' zero rows 4 to 13. If no row is positive nothing changes, and row 14 is never
            ' touched.
            For i1 = 1 To 13
                If vtDirfGlo(i1, 34) > 0 Then
                    For j1 = i1 + 1 To 13
                        vtDirfGlo(j1, 34) = 0
                    Next
                    Exit For
                End If
            Next
            ' The same choose-one rule as the first record, over the trimmed column 34: a nonzero
            ' new value wins, otherwise the stored value is used. Continuing the example with no
            ' stored record, DedDp03 = 200 and every other row is 0.
            oDrf01.DedDp01 = If(vtDirfGlo(1, 34) = 0, vtDirfAux(1, 34), vtDirfGlo(1, 34))
            oDrf01.DedDp02 = If(vtDirfGlo(2, 34) = 0, vtDirfAux(2, 34), vtDirfGlo(2, 34))
            oDrf01.DedDp03 = If(vtDirfGlo(3, 34) = 0, vtDirfAux(3, 34), vtDirfGlo(3, 34))
            oDrf01.DedDp04 = If(vtDirfGlo(4, 34) = 0, vtDirfAux(4, 34), vtDirfGlo(4, 34))
            oDrf01.DedDp05 = If(vtDirfGlo(5, 34) = 0, vtDirfAux(5, 34), vtDirfGlo(5, 34))
            oDrf01.DedDp06 = If(vtDirfGlo(6, 34) = 0, vtDirfAux(6, 34), vtDirfGlo(6, 34))
            oDrf01.DedDp07 = If(vtDirfGlo(7, 34) = 0, vtDirfAux(7, 34), vtDirfGlo(7, 34))
            oDrf01.DedDp08 = If(vtDirfGlo(8, 34) = 0, vtDirfAux(8, 34), vtDirfGlo(8, 34))
            oDrf01.DedDp09 = If(vtDirfGlo(9, 34) = 0, vtDirfAux(9, 34), vtDirfGlo(9, 34))
            oDrf01.DedDp10 = If(vtDirfGlo(10, 34) = 0, vtDirfAux(10, 34), vtDirfGlo(10, 34))
            oDrf01.DedDp11 = If(vtDirfGlo(11, 34) = 0, vtDirfAux(11, 34), vtDirfGlo(11, 34))
            oDrf01.DedDp12 = If(vtDirfGlo(12, 34) = 0, vtDirfAux(12, 34), vtDirfGlo(12, 34))
            oDrf01.DedDp13 = If(vtDirfGlo(13, 34) = 0, vtDirfAux(13, 34), vtDirfGlo(13, 34))

            ' Row 14 is again the sum of the thirteen chosen values, so in the example above
            ' DedDp14 = 200. i1 is reset here because the trim loop left it at the row where it
            ' stopped.
            dAcum = 0
            i1 = 1
            Do While i1 <= 13
                dAcum = dAcum + IIf(vtDirfGlo(i1, 34) = 0, vtDirfAux(i1, 34), vtDirfGlo(i1, 34))
                i1 = i1 + 1
            Loop

            ' vtDirfGlo(14, 34) and vtDirfAux(14, 34) take no part in this total.
            oDrf01.DedDp14 = dAcum

            ' DedPrevOfic, DedPensaoAl and DedPrevPriv for 3562 are plain row-by-row sums of
            ' columns 35, 36 and 37.
            oDrf01.DedPrevOfic01 = vtDirfGlo(1, 35) + vtDirfAux(1, 35)
            oDrf01.DedPrevOfic02 = vtDirfGlo(2, 35) + vtDirfAux(2, 35)
            oDrf01.DedPrevOfic03 = vtDirfGlo(3, 35) + vtDirfAux(3, 35)
            oDrf01.DedPrevOfic04 = vtDirfGlo(4, 35) + vtDirfAux(4, 35)
            oDrf01.DedPrevOfic05 = vtDirfGlo(5, 35) + vtDirfAux(5, 35)
            oDrf01.DedPrevOfic06 = vtDirfGlo(6, 35) + vtDirfAux(6, 35)
            oDrf01.DedPrevOfic07 = vtDirfGlo(7, 35) + vtDirfAux(7, 35)
            oDrf01.DedPrevOfic08 = vtDirfGlo(8, 35) + vtDirfAux(8, 35)
            oDrf01.DedPrevOfic09 = vtDirfGlo(9, 35) + vtDirfAux(9, 35)
            oDrf01.DedPrevOfic10 = vtDirfGlo(10, 35) + vtDirfAux(10, 35)
            oDrf01.DedPrevOfic11 = vtDirfGlo(11, 35) + vtDirfAux(11, 35)
            oDrf01.DedPrevOfic12 = vtDirfGlo(12, 35) + vtDirfAux(12, 35)
            oDrf01.DedPrevOfic13 = vtDirfGlo(13, 35) + vtDirfAux(13, 35)
            oDrf01.DedPrevOfic14 = vtDirfGlo(14, 35) + vtDirfAux(14, 35)

            oDrf01.DedPensaoAl01 = vtDirfGlo(1, 36) + vtDirfAux(1, 36)
            oDrf01.DedPensaoAl02 = vtDirfGlo(2, 36) + vtDirfAux(2, 36)
            oDrf01.DedPensaoAl03 = vtDirfGlo(3, 36) + vtDirfAux(3, 36)
            oDrf01.DedPensaoAl04 = vtDirfGlo(4, 36) + vtDirfAux(4, 36)
            oDrf01.DedPensaoAl05 = vtDirfGlo(5, 36) + vtDirfAux(5, 36)
            oDrf01.DedPensaoAl06 = vtDirfGlo(6, 36) + vtDirfAux(6, 36)
            oDrf01.DedPensaoAl07 = vtDirfGlo(7, 36) + vtDirfAux(7, 36)
            oDrf01.DedPensaoAl08 = vtDirfGlo(8, 36) + vtDirfAux(8, 36)
            oDrf01.DedPensaoAl09 = vtDirfGlo(9, 36) + vtDirfAux(9, 36)
            oDrf01.DedPensaoAl10 = vtDirfGlo(10, 36) + vtDirfAux(10, 36)
            oDrf01.DedPensaoAl11 = vtDirfGlo(11, 36) + vtDirfAux(11, 36)
            oDrf01.DedPensaoAl12 = vtDirfGlo(12, 36) + vtDirfAux(12, 36)
            oDrf01.DedPensaoAl13 = vtDirfGlo(13, 36) + vtDirfAux(13, 36)
            oDrf01.DedPensaoAl14 = vtDirfGlo(14, 36) + vtDirfAux(14, 36)

            oDrf01.DedPrevPriv01 = vtDirfGlo(1, 37) + vtDirfAux(1, 37)
            oDrf01.DedPrevPriv02 = vtDirfGlo(2, 37) + vtDirfAux(2, 37)
            oDrf01.DedPrevPriv03 = vtDirfGlo(3, 37) + vtDirfAux(3, 37)
            oDrf01.DedPrevPriv04 = vtDirfGlo(4, 37) + vtDirfAux(4, 37)
            oDrf01.DedPrevPriv05 = vtDirfGlo(5, 37) + vtDirfAux(5, 37)
            oDrf01.DedPrevPriv06 = vtDirfGlo(6, 37) + vtDirfAux(6, 37)
            oDrf01.DedPrevPriv07 = vtDirfGlo(7, 37) + vtDirfAux(7, 37)
            oDrf01.DedPrevPriv08 = vtDirfGlo(8, 37) + vtDirfAux(8, 37)
            oDrf01.DedPrevPriv09 = vtDirfGlo(9, 37) + vtDirfAux(9, 37)
            oDrf01.DedPrevPriv10 = vtDirfGlo(10, 37) + vtDirfAux(10, 37)
            oDrf01.DedPrevPriv11 = vtDirfGlo(11, 37) + vtDirfAux(11, 37)
            oDrf01.DedPrevPriv12 = vtDirfGlo(12, 37) + vtDirfAux(12, 37)
            oDrf01.DedPrevPriv13 = vtDirfGlo(13, 37) + vtDirfAux(13, 37)
            oDrf01.DedPrevPriv14 = vtDirfGlo(14, 37) + vtDirfAux(14, 37)

            ' The object may still hold the values assigned to these groups for the first record,
            ' or values left by MontaSet for 3562. Each field is therefore cleared explicitly;
            ' without these assignments Salva(1) could write those amounts into the 3562 record.
            oDrf01.DiariasAjudaCusto01 = 0
            oDrf01.DiariasAjudaCusto02 = 0
            oDrf01.DiariasAjudaCusto03 = 0
            oDrf01.DiariasAjudaCusto04 = 0
            oDrf01.DiariasAjudaCusto05 = 0
            oDrf01.DiariasAjudaCusto06 = 0
            oDrf01.DiariasAjudaCusto07 = 0
            oDrf01.DiariasAjudaCusto08 = 0
            oDrf01.DiariasAjudaCusto09 = 0
            oDrf01.DiariasAjudaCusto10 = 0
            oDrf01.DiariasAjudaCusto11 = 0
            oDrf01.DiariasAjudaCusto12 = 0
            oDrf01.DiariasAjudaCusto13 = 0
            oDrf01.DiariasAjudaCusto14 = 0

            oDrf01.IndenRescContrTrab01 = 0
            oDrf01.IndenRescContrTrab02 = 0
            oDrf01.IndenRescContrTrab03 = 0
            oDrf01.IndenRescContrTrab04 = 0
            oDrf01.IndenRescContrTrab05 = 0
            oDrf01.IndenRescContrTrab06 = 0
            oDrf01.IndenRescContrTrab07 = 0
            oDrf01.IndenRescContrTrab08 = 0
            oDrf01.IndenRescContrTrab09 = 0
            oDrf01.IndenRescContrTrab10 = 0
            oDrf01.IndenRescContrTrab11 = 0
            oDrf01.IndenRescContrTrab12 = 0
            oDrf01.IndenRescContrTrab13 = 0
            oDrf01.IndenRescContrTrab14 = 0

            oDrf01.AbonoPecuniario01 = 0
            oDrf01.AbonoPecuniario02 = 0
            oDrf01.AbonoPecuniario03 = 0
            oDrf01.AbonoPecuniario04 = 0
            oDrf01.AbonoPecuniario05 = 0
            oDrf01.AbonoPecuniario06 = 0
            oDrf01.AbonoPecuniario07 = 0
            oDrf01.AbonoPecuniario08 = 0
            oDrf01.AbonoPecuniario09 = 0
            oDrf01.AbonoPecuniario10 = 0
            oDrf01.AbonoPecuniario11 = 0
            oDrf01.AbonoPecuniario12 = 0
            oDrf01.AbonoPecuniario13 = 0
            oDrf01.AbonoPecuniario14 = 0

            oDrf01.PensaoAposRefor01 = 0
            oDrf01.PensaoAposRefor02 = 0
            oDrf01.PensaoAposRefor03 = 0
            oDrf01.PensaoAposRefor04 = 0
            oDrf01.PensaoAposRefor05 = 0
            oDrf01.PensaoAposRefor06 = 0
            oDrf01.PensaoAposRefor07 = 0
            oDrf01.PensaoAposRefor08 = 0
            oDrf01.PensaoAposRefor09 = 0
            oDrf01.PensaoAposRefor10 = 0
            oDrf01.PensaoAposRefor11 = 0
            oDrf01.PensaoAposRefor12 = 0
            oDrf01.PensaoAposRefor13 = 0
            oDrf01.PensaoAposRefor14 = 0

            oDrf01.ParcIsentaAposent01 = 0
            oDrf01.ParcIsentaAposent02 = 0
            oDrf01.ParcIsentaAposent03 = 0
            oDrf01.ParcIsentaAposent04 = 0
            oDrf01.ParcIsentaAposent05 = 0
            oDrf01.ParcIsentaAposent06 = 0
            oDrf01.ParcIsentaAposent07 = 0
            oDrf01.ParcIsentaAposent08 = 0
            oDrf01.ParcIsentaAposent09 = 0
            oDrf01.ParcIsentaAposent10 = 0
            oDrf01.ParcIsentaAposent11 = 0
            oDrf01.ParcIsentaAposent12 = 0
            oDrf01.ParcIsentaAposent13 = 0
            oDrf01.ParcIsentaAposent14 = 0

            oDrf01.LucrosDividPagos1996 = 0
            oDrf01.VlrPagTitualSocioEPP = 0
            ' The description is cleared for the same reason, so the 3562 record does not take
            ' over sDenomOutrRend from the first record.
            oDrf01.OutrRendIsentosDenom = ""

            oDrf01.OutrRendIsentos01 = 0
            oDrf01.OutrRendIsentos02 = 0
            oDrf01.OutrRendIsentos03 = 0
            oDrf01.OutrRendIsentos04 = 0
            oDrf01.OutrRendIsentos05 = 0
            oDrf01.OutrRendIsentos06 = 0
            oDrf01.OutrRendIsentos07 = 0
            oDrf01.OutrRendIsentos08 = 0
            oDrf01.OutrRendIsentos09 = 0
            oDrf01.OutrRendIsentos10 = 0
            oDrf01.OutrRendIsentos11 = 0
            oDrf01.OutrRendIsentos12 = 0
            oDrf01.OutrRendIsentos13 = 0
            oDrf01.OutrRendIsentos14 = 0

            oDrf01.MedicoResidente01 = 0
            oDrf01.MedicoResidente02 = 0
            oDrf01.MedicoResidente03 = 0
            oDrf01.MedicoResidente04 = 0
            oDrf01.MedicoResidente05 = 0
            oDrf01.MedicoResidente06 = 0
            oDrf01.MedicoResidente07 = 0
            oDrf01.MedicoResidente08 = 0
            oDrf01.MedicoResidente09 = 0
            oDrf01.MedicoResidente10 = 0
            oDrf01.MedicoResidente11 = 0
            oDrf01.MedicoResidente12 = 0
            oDrf01.MedicoResidente13 = 0
            oDrf01.MedicoResidente14 = 0

            oDrf01.VoluntarioFifa01 = 0
            oDrf01.VoluntarioFifa02 = 0
            oDrf01.VoluntarioFifa03 = 0
            oDrf01.VoluntarioFifa04 = 0
            oDrf01.VoluntarioFifa05 = 0
            oDrf01.VoluntarioFifa06 = 0
            oDrf01.VoluntarioFifa07 = 0
            oDrf01.VoluntarioFifa08 = 0
            oDrf01.VoluntarioFifa09 = 0
            oDrf01.VoluntarioFifa10 = 0
            oDrf01.VoluntarioFifa11 = 0
            oDrf01.VoluntarioFifa12 = 0
            oDrf01.VoluntarioFifa13 = 0
            oDrf01.VoluntarioFifa14 = 0

            ' As for the first record, the BuscaChave result is ignored and Salva(1) always
            ' follows.
            If oDrf01.BuscaChave() Then
            End If
            oDrf01.Salva(1)
        End If

        ' This releases only the local name. oDrf still refers to the object, and the error
        ' message at TrataErro reads from it.
        oDrf01 = Nothing
		
		' Reached only when no runtime error occurred. On return vtDirfAux is zero except columns
		' 31 to 37, which hold the amounts read from a stored 3562 record when one was found.
		' vtDirfGlo column 34 may have been trimmed by the loop above.
		Return True
		
TrataErro: 
		' This label is reached only through On Error GoTo TrataErro, because the normal path returns
		' True above it. Branch and registration in the message come from oDrf, which still holds
		' the record being handled when the error occurred.
		oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & oDrf.NroFilial & " Matr.: " & oDrf.NroMatrExterno)
		' False is the caller's only sign of failure. Whichever Exclui or Salva calls ran before
		' the error keep their effect.
		Return False
	End Function
End Class
