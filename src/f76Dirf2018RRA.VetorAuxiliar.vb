' Copies a contributor's per-slot DIRF amounts from the oDrf object into the two-dimensional
' vtDirfAux array, and enforces two checkbox rules on the form. The copy fills rows 1 through 14
' of each category column, so later code can loop over the array by row and column instead of
' reading fourteen separately named properties per category. A pair of handlers keeps chkGlobal
' and chkProcUnif mutually exclusive, and chkIndDeclFalec controls whether a death date can be
' typed in txeDtObito. vtDirfAux and oDrf are class state declared outside this file, so oDrf must
' be loaded before sMoveOrigVetorAux runs.
Partial Friend Class f76Dirf2018RRA
	Inherits VBLibrary.VB6Form


    ''' <summary>
    ''' The first index is the slot number matching the property suffix (01 to 14), and the second
    ''' is a category column. Columns 1 to 7 and 21 to 30 are written here, while columns 8 to 20
    ''' keep whatever they already held. Nothing is summed or checked: each assignment overwrites
    ''' its cell, so running this twice with the same oDrf gives the same array.
    ''' </summary>
    Private Sub sMoveOrigVetorAux()
        'move dados da dirf do contribuinte para vetor auxiliar contendo
        'anos calculo e referencia e 9 indices basico

        '1 - Rendimentos totais como titular de empresa ind/prof
        vtDirfAux(01, 1) = oDrf.Rend01
        ' Row numbers match property suffixes one to one, e.g. Rend02 lands in vtDirfAux(2, 1). A
        ' mismatched pair in this block would silently move a value into another slot.
        vtDirfAux(02, 1) = oDrf.Rend02
        vtDirfAux(03, 1) = oDrf.Rend03
        vtDirfAux(04, 1) = oDrf.Rend04
        vtDirfAux(05, 1) = oDrf.Rend05
        vtDirfAux(06, 1) = oDrf.Rend06
        vtDirfAux(07, 1) = oDrf.Rend07
        vtDirfAux(08, 1) = oDrf.Rend08
        vtDirfAux(09, 1) = oDrf.Rend09
        vtDirfAux(10, 1) = oDrf.Rend10
        vtDirfAux(11, 1) = oDrf.Rend11
        vtDirfAux(12, 1) = oDrf.Rend12
        vtDirfAux(13, 1) = oDrf.Rend13
        vtDirfAux(14, 1) = oDrf.Rend14

        '2 - Deducoes totais como titular de empresa ind. prof.
        vtDirfAux(01, 2) = oDrf.Ded01
        ' Column 2 mirrors column 1 row for row, so code that pairs income with deductions can
        ' read (row, 1) and (row, 2) with the same row index.
        vtDirfAux(02, 2) = oDrf.Ded02
        vtDirfAux(03, 2) = oDrf.Ded03
        vtDirfAux(04, 2) = oDrf.Ded04
        vtDirfAux(05, 2) = oDrf.Ded05
        vtDirfAux(06, 2) = oDrf.Ded06
        vtDirfAux(07, 2) = oDrf.Ded07
        vtDirfAux(08, 2) = oDrf.Ded08
        vtDirfAux(09, 2) = oDrf.Ded09
        vtDirfAux(10, 2) = oDrf.Ded10
        vtDirfAux(11, 2) = oDrf.Ded11
        vtDirfAux(12, 2) = oDrf.Ded12
        vtDirfAux(13, 2) = oDrf.Ded13
        vtDirfAux(14, 2) = oDrf.Ded14

        '3 - Imposto retido
        vtDirfAux(01, 3) = oDrf.IR01
        ' Withheld tax goes to column 3 with the same 14-row layout as the two columns above.
        vtDirfAux(02, 3) = oDrf.IR02
        vtDirfAux(03, 3) = oDrf.IR03
        vtDirfAux(04, 3) = oDrf.IR04
        vtDirfAux(05, 3) = oDrf.IR05
        vtDirfAux(06, 3) = oDrf.IR06
        vtDirfAux(07, 3) = oDrf.IR07
        vtDirfAux(08, 3) = oDrf.IR08
        vtDirfAux(09, 3) = oDrf.IR09
        vtDirfAux(10, 3) = oDrf.IR10
        vtDirfAux(11, 3) = oDrf.IR11
        vtDirfAux(12, 3) = oDrf.IR12
        vtDirfAux(13, 3) = oDrf.IR13
        vtDirfAux(14, 3) = oDrf.IR14

        '4 - Dedução Dependente
        vtDirfAux(01, 4) = oDrf.DedDp01
        ' Dependant deductions fill column 4, again one row per suffix.
        vtDirfAux(02, 4) = oDrf.DedDp02
        vtDirfAux(03, 4) = oDrf.DedDp03
        vtDirfAux(04, 4) = oDrf.DedDp04
        vtDirfAux(05, 4) = oDrf.DedDp05
        vtDirfAux(06, 4) = oDrf.DedDp06
        vtDirfAux(07, 4) = oDrf.DedDp07
        vtDirfAux(08, 4) = oDrf.DedDp08
        vtDirfAux(09, 4) = oDrf.DedDp09
        vtDirfAux(10, 4) = oDrf.DedDp10
        vtDirfAux(11, 4) = oDrf.DedDp11
        vtDirfAux(12, 4) = oDrf.DedDp12
        vtDirfAux(13, 4) = oDrf.DedDp13
        vtDirfAux(14, 4) = oDrf.DedDp14

        '5 - Contribuicao Previdencia Publica da Uniao e Territorio
        vtDirfAux(01, 5) = oDrf.DedPrevOfic01
        vtDirfAux(02, 5) = oDrf.DedPrevOfic02
        vtDirfAux(03, 5) = oDrf.DedPrevOfic03
        vtDirfAux(04, 5) = oDrf.DedPrevOfic04
        vtDirfAux(05, 5) = oDrf.DedPrevOfic05
        vtDirfAux(06, 5) = oDrf.DedPrevOfic06
        vtDirfAux(07, 5) = oDrf.DedPrevOfic07
        vtDirfAux(08, 5) = oDrf.DedPrevOfic08
        vtDirfAux(09, 5) = oDrf.DedPrevOfic09
        vtDirfAux(10, 5) = oDrf.DedPrevOfic10
        vtDirfAux(11, 5) = oDrf.DedPrevOfic11
        vtDirfAux(12, 5) = oDrf.DedPrevOfic12
        vtDirfAux(13, 5) = oDrf.DedPrevOfic13
        vtDirfAux(14, 5) = oDrf.DedPrevOfic14

        '6 - Contribuicao Previdencia Privada e fundo de penao
        vtDirfAux(01, 6) = oDrf.DedPensaoAl01
        vtDirfAux(02, 6) = oDrf.DedPensaoAl02
        vtDirfAux(03, 6) = oDrf.DedPensaoAl03
        vtDirfAux(04, 6) = oDrf.DedPensaoAl04
        vtDirfAux(05, 6) = oDrf.DedPensaoAl05
        vtDirfAux(06, 6) = oDrf.DedPensaoAl06
        vtDirfAux(07, 6) = oDrf.DedPensaoAl07
        vtDirfAux(08, 6) = oDrf.DedPensaoAl08
        vtDirfAux(09, 6) = oDrf.DedPensaoAl09
        vtDirfAux(10, 6) = oDrf.DedPensaoAl10
        vtDirfAux(11, 6) = oDrf.DedPensaoAl11
        vtDirfAux(12, 6) = oDrf.DedPensaoAl12
        vtDirfAux(13, 6) = oDrf.DedPensaoAl13
        vtDirfAux(14, 6) = oDrf.DedPensaoAl14

        '7 - Previdencia Privada
        vtDirfAux(01, 7) = oDrf.DedPrevPriv01
        vtDirfAux(02, 7) = oDrf.DedPrevPriv02
        vtDirfAux(03, 7) = oDrf.DedPrevPriv03
        vtDirfAux(04, 7) = oDrf.DedPrevPriv04
        vtDirfAux(05, 7) = oDrf.DedPrevPriv05
        vtDirfAux(06, 7) = oDrf.DedPrevPriv06
        vtDirfAux(07, 7) = oDrf.DedPrevPriv07
        vtDirfAux(08, 7) = oDrf.DedPrevPriv08
        vtDirfAux(09, 7) = oDrf.DedPrevPriv09
        vtDirfAux(10, 7) = oDrf.DedPrevPriv10
        vtDirfAux(11, 7) = oDrf.DedPrevPriv11
        vtDirfAux(12, 7) = oDrf.DedPrevPriv12
        vtDirfAux(13, 7) = oDrf.DedPrevPriv13
        vtDirfAux(14, 7) = oDrf.DedPrevPriv14

        '8 - Diarias e Ajuda de custo (nao tem declaracao no proprio 93)
        vtDirfAux(01, 21) = oDrf.DiariasAjudaCusto01
        ' From here the column numbers jump from 7 to 21, so a loop over every category copied by
        ' this method needs two ranges, 1 to 7 and 21 to 30, rather than one contiguous range.
        vtDirfAux(02, 21) = oDrf.DiariasAjudaCusto02
        vtDirfAux(03, 21) = oDrf.DiariasAjudaCusto03
        vtDirfAux(04, 21) = oDrf.DiariasAjudaCusto04
        vtDirfAux(05, 21) = oDrf.DiariasAjudaCusto05
        vtDirfAux(06, 21) = oDrf.DiariasAjudaCusto06
        vtDirfAux(07, 21) = oDrf.DiariasAjudaCusto07
        vtDirfAux(08, 21) = oDrf.DiariasAjudaCusto08
        vtDirfAux(09, 21) = oDrf.DiariasAjudaCusto09
        vtDirfAux(10, 21) = oDrf.DiariasAjudaCusto10
        vtDirfAux(11, 21) = oDrf.DiariasAjudaCusto11
        vtDirfAux(12, 21) = oDrf.DiariasAjudaCusto12
        vtDirfAux(13, 21) = oDrf.DiariasAjudaCusto13
        vtDirfAux(14, 21) = oDrf.DiariasAjudaCusto14

        '9 - Rescisao do Contrato ou Indenizacao por Tempo de Trabalho
        vtDirfAux(01, 22) = oDrf.IndenRescContrTrab01
        ' Column 22 follows the full 14-row pattern, like column 21 above.
        vtDirfAux(02, 22) = oDrf.IndenRescContrTrab02
        vtDirfAux(03, 22) = oDrf.IndenRescContrTrab03
        vtDirfAux(04, 22) = oDrf.IndenRescContrTrab04
        vtDirfAux(05, 22) = oDrf.IndenRescContrTrab05
        vtDirfAux(06, 22) = oDrf.IndenRescContrTrab06
        vtDirfAux(07, 22) = oDrf.IndenRescContrTrab07
        vtDirfAux(08, 22) = oDrf.IndenRescContrTrab08
        vtDirfAux(09, 22) = oDrf.IndenRescContrTrab09
        vtDirfAux(10, 22) = oDrf.IndenRescContrTrab10
        vtDirfAux(11, 22) = oDrf.IndenRescContrTrab11
        vtDirfAux(12, 22) = oDrf.IndenRescContrTrab12
        vtDirfAux(13, 22) = oDrf.IndenRescContrTrab13
        vtDirfAux(14, 22) = oDrf.IndenRescContrTrab14

        '10 - Abono Pecuniário
        vtDirfAux(01, 23) = oDrf.AbonoPecuniario01
        vtDirfAux(02, 23) = oDrf.AbonoPecuniario02
        vtDirfAux(03, 23) = oDrf.AbonoPecuniario03
        vtDirfAux(04, 23) = oDrf.AbonoPecuniario04
        vtDirfAux(05, 23) = oDrf.AbonoPecuniario05
        vtDirfAux(06, 23) = oDrf.AbonoPecuniario06
        vtDirfAux(07, 23) = oDrf.AbonoPecuniario07
        vtDirfAux(08, 23) = oDrf.AbonoPecuniario08
        vtDirfAux(09, 23) = oDrf.AbonoPecuniario09
        vtDirfAux(10, 23) = oDrf.AbonoPecuniario10
        vtDirfAux(11, 23) = oDrf.AbonoPecuniario11
        vtDirfAux(12, 23) = oDrf.AbonoPecuniario12
        vtDirfAux(13, 23) = oDrf.AbonoPecuniario13
        vtDirfAux(14, 23) = oDrf.AbonoPecuniario14

        '11 - PENSAO 8003 RELATIVO A POS- REFORMA DA AERONAUTICA
        vtDirfAux(01, 24) = oDrf.PensaoAposRefor01
        ' Column 24 keeps the same row mapping: suffix 01 goes to row 1 and suffix 14 to row 14.
        vtDirfAux(02, 24) = oDrf.PensaoAposRefor02
        vtDirfAux(03, 24) = oDrf.PensaoAposRefor03
        vtDirfAux(04, 24) = oDrf.PensaoAposRefor04
        vtDirfAux(05, 24) = oDrf.PensaoAposRefor05
        vtDirfAux(06, 24) = oDrf.PensaoAposRefor06
        vtDirfAux(07, 24) = oDrf.PensaoAposRefor07
        vtDirfAux(08, 24) = oDrf.PensaoAposRefor08
        vtDirfAux(09, 24) = oDrf.PensaoAposRefor09
        vtDirfAux(10, 24) = oDrf.PensaoAposRefor10
        vtDirfAux(11, 24) = oDrf.PensaoAposRefor11
        vtDirfAux(12, 24) = oDrf.PensaoAposRefor12
        vtDirfAux(13, 24) = oDrf.PensaoAposRefor13
        vtDirfAux(14, 24) = oDrf.PensaoAposRefor14

        '12 - Parcela Isenta 65 anos
        vtDirfAux(01, 25) = oDrf.ParcIsentaAposent01
        vtDirfAux(02, 25) = oDrf.ParcIsentaAposent02
        vtDirfAux(03, 25) = oDrf.ParcIsentaAposent03
        vtDirfAux(04, 25) = oDrf.ParcIsentaAposent04
        vtDirfAux(05, 25) = oDrf.ParcIsentaAposent05
        vtDirfAux(06, 25) = oDrf.ParcIsentaAposent06
        vtDirfAux(07, 25) = oDrf.ParcIsentaAposent07
        vtDirfAux(08, 25) = oDrf.ParcIsentaAposent08
        vtDirfAux(09, 25) = oDrf.ParcIsentaAposent09
        vtDirfAux(10, 25) = oDrf.ParcIsentaAposent10
        vtDirfAux(11, 25) = oDrf.ParcIsentaAposent11
        vtDirfAux(12, 25) = oDrf.ParcIsentaAposent12
        vtDirfAux(13, 25) = oDrf.ParcIsentaAposent13
        vtDirfAux(14, 25) = oDrf.ParcIsentaAposent14

        '13 - LucroDIvidpago1996
        vtDirfAux(14, 26) = oDrf.LucrosDividPagos1996


        '14 - VlrPagoTitular/Soc EPP
        vtDirfAux(14, 27) = oDrf.VlrPagTitualSocioEPP

        '15 - Outr rend isentos
        vtDirfAux(01, 28) = oDrf.OutrRendIsentos01
        ' Columns 26 and 27, just above, are filled only in row 14 from single properties, so rows
        ' 1 to 13 of those columns keep any earlier value. Column 28 returns to the full 14-row
        ' pattern.
        vtDirfAux(02, 28) = oDrf.OutrRendIsentos02
        vtDirfAux(03, 28) = oDrf.OutrRendIsentos03
        vtDirfAux(04, 28) = oDrf.OutrRendIsentos04
        vtDirfAux(05, 28) = oDrf.OutrRendIsentos05
        vtDirfAux(06, 28) = oDrf.OutrRendIsentos06
        vtDirfAux(07, 28) = oDrf.OutrRendIsentos07
        vtDirfAux(08, 28) = oDrf.OutrRendIsentos08
        vtDirfAux(09, 28) = oDrf.OutrRendIsentos09
        vtDirfAux(10, 28) = oDrf.OutrRendIsentos10
        vtDirfAux(11, 28) = oDrf.OutrRendIsentos11
        vtDirfAux(12, 28) = oDrf.OutrRendIsentos12
        vtDirfAux(13, 28) = oDrf.OutrRendIsentos13
        vtDirfAux(14, 28) = oDrf.OutrRendIsentos14


        '16 - Medico Resid.
        vtDirfAux(01, 29) = oDrf.MedicoResidente01
        ' Column 29 is filled for all 14 rows, like column 28.
        vtDirfAux(02, 29) = oDrf.MedicoResidente02
        vtDirfAux(03, 29) = oDrf.MedicoResidente03
        vtDirfAux(04, 29) = oDrf.MedicoResidente04
        vtDirfAux(05, 29) = oDrf.MedicoResidente05
        vtDirfAux(06, 29) = oDrf.MedicoResidente06
        vtDirfAux(07, 29) = oDrf.MedicoResidente07
        vtDirfAux(08, 29) = oDrf.MedicoResidente08
        vtDirfAux(09, 29) = oDrf.MedicoResidente09
        vtDirfAux(10, 29) = oDrf.MedicoResidente10
        vtDirfAux(11, 29) = oDrf.MedicoResidente11
        vtDirfAux(12, 29) = oDrf.MedicoResidente12
        vtDirfAux(13, 29) = oDrf.MedicoResidente13
        vtDirfAux(14, 29) = oDrf.MedicoResidente14


        '17 - Voluntário FIFA
        vtDirfAux(01, 30) = oDrf.VoluntarioFifa01
        ' Column 30 is the highest one written, so every write in this method assumes vtDirfAux
        ' accepts row indices 1 to 14 and column indices up to 30.
        vtDirfAux(02, 30) = oDrf.VoluntarioFifa02
        vtDirfAux(03, 30) = oDrf.VoluntarioFifa03
        vtDirfAux(04, 30) = oDrf.VoluntarioFifa04
        vtDirfAux(05, 30) = oDrf.VoluntarioFifa05
        vtDirfAux(06, 30) = oDrf.VoluntarioFifa06
        vtDirfAux(07, 30) = oDrf.VoluntarioFifa07
        vtDirfAux(08, 30) = oDrf.VoluntarioFifa08
        vtDirfAux(09, 30) = oDrf.VoluntarioFifa09
        vtDirfAux(10, 30) = oDrf.VoluntarioFifa10
        vtDirfAux(11, 30) = oDrf.VoluntarioFifa11
        vtDirfAux(12, 30) = oDrf.VoluntarioFifa12
        vtDirfAux(13, 30) = oDrf.VoluntarioFifa13
        vtDirfAux(14, 30) = oDrf.VoluntarioFifa14


    End Sub


	''' <summary>
	''' Runs on each click of chkGlobal. The check is made only when the box has just become
	''' checked, so unchecking it never shows the message.
	''' </summary>
	Private Sub chkGlobal_Click() Handles chkGlobal.Click
		If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
				' This handler and chkProcUnif_Click raise the same message number 561 with the
				' same arguments, so the user sees one message whichever box was clicked second.
				oErr.CR_Msg(561, 16, "Crítica")
				' Unchecking reverts the click and keeps the rule that at most one of the two
				' boxes is checked. If setting Value raises Click again, the handler finds the box
				' unchecked and returns without a second message.
				chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
			End If
		End If

	End Sub


	''' <summary>
	''' Keeps txeDtObito usable only while this box is checked.
	''' </summary>
	Private Sub chkIndDeclFalec_Click() Handles chkIndDeclFalec.Click
		If chkIndDeclFalec.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			' Checking enables the field without filling it, so the date has to be typed
			' afterwards.
			txeDtObito.Enabled = True
		Else
			' The text is cleared before the field is disabled, so an old death date cannot stay
			' in the disabled field after the box is unchecked.
			txeDtObito.Text = ""
			txeDtObito.Enabled = False
		End If
	End Sub


	''' <summary>
	''' Mirrors chkGlobal_Click with the roles swapped. Together the two handlers ensure that the
	''' box clicked second is the one reverted, while the box already checked stays checked.
	''' </summary>
	Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
		If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
				oErr.CR_Msg(561, 16, "Crítica")
				' Only chkProcUnif is reset here, and chkGlobal keeps its checked state.
				chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
			End If
		End If

	End Sub
End Class
