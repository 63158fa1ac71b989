' Merges the amounts gathered for one beneficiary in vtDirfGlo with any amounts oDrf already holds
' under the same company, branch, retention code and identification, and writes the combined entry
' back through oDrf. fGravaRegDirf looks the entry up with MontaSet, copies any values it finds
' into vtDirfAux, and calls FechaSetDirf and Exclui(1). It then reloads the key and person fields
' from the form-level "Ant" fields, fills every amount from the two arrays and calls Salva(1).
' Each amount is read from the same row and column in both arrays, except that a checked
' chkExigSusp switches the Rend, DedDp and DedPensaoAl figures to other columns of vtDirfGlo.
' Errors go to CR77Lib.oErr.CR_TrataErros.
Partial Friend Class f76Dirf2010ES
	Inherits VBLibrary.VB6Form
    ''' <summary>
    ''' pTpPess becomes TipoPessoa of the saved entry; the result is True when lookup, merge and
    ''' save all finish without a runtime error, and False otherwise.
    ''' </summary>
    Function fGravaRegDirf(ByVal pTpPess As Short) As Boolean

        ' A runtime error in the lookup, the copying or the save jumps to the handler at the end,
        ' so Return True is reached only when every step has finished.
        On Error GoTo Erro_fGravaRegDirf
        ' i is the loop index and d accumulates slot 14 of the DedDp family in the checkbox
        ' branches below.
        Dim i As Short
        Dim d As Double

        ' Only these four fields are set before MontaSet, so they alone select the stored entry;
        ' TipoPessoa and the person fields are assigned later, for the save.
        With oDrf
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = codRetAnt
            .Identificacao = identifAnt
            .TotalSet = False
            ' MontaSet reports its outcome in Retorno, and only 0 is treated as a found entry
            ' here.
            .MontaSet()
            ' When Retorno is nonzero, nothing in this method writes vtDirfAux, so the sums
            ' further down add whatever the array held on entry.
            If .Retorno = 0 Then
                ' Found values are copied by position: the first index runs 1 to 14 and matches
                ' the property's numeric suffix, while the second picks the family (1 Rend, 2 Ded,
                ' 3 IR, 4 DedDp, 5 DedPrevOfic, 6 DedPensaoAl, 7 DedPrevPriv, then 21 to 28). This
                ' layout must match vtDirfGlo, because the two arrays are combined slot by slot
                ' later.
                vtDirfAux(1, 1) = .Rend01
                vtDirfAux(2, 1) = .Rend02
                vtDirfAux(3, 1) = .Rend03
                vtDirfAux(4, 1) = .Rend04
                vtDirfAux(5, 1) = .Rend05
                vtDirfAux(6, 1) = .Rend06
                vtDirfAux(7, 1) = .Rend07
                vtDirfAux(8, 1) = .Rend08
                vtDirfAux(9, 1) = .Rend09
                vtDirfAux(10, 1) = .Rend10
                vtDirfAux(11, 1) = .Rend11
                vtDirfAux(12, 1) = .Rend12
                vtDirfAux(13, 1) = .Rend13
                vtDirfAux(14, 1) = .Rend14
                ' Ded values go to column 2 and are later added to vtDirfGlo column 2 whatever the
                ' checkbox state.
                vtDirfAux(1, 2) = .Ded01
                vtDirfAux(2, 2) = .Ded02
                vtDirfAux(3, 2) = .Ded03
                vtDirfAux(4, 2) = .Ded04
                vtDirfAux(5, 2) = .Ded05
                vtDirfAux(6, 2) = .Ded06
                vtDirfAux(7, 2) = .Ded07
                vtDirfAux(8, 2) = .Ded08
                vtDirfAux(9, 2) = .Ded09
                vtDirfAux(10, 2) = .Ded10
                vtDirfAux(11, 2) = .Ded11
                vtDirfAux(12, 2) = .Ded12
                vtDirfAux(13, 2) = .Ded13
                vtDirfAux(14, 2) = .Ded14
                ' IR values go to column 3, which is also summed back with no checkbox variant.
                vtDirfAux(1, 3) = .IR01
                vtDirfAux(2, 3) = .IR02
                vtDirfAux(3, 3) = .IR03
                vtDirfAux(4, 3) = .IR04
                vtDirfAux(5, 3) = .IR05
                vtDirfAux(6, 3) = .IR06
                vtDirfAux(7, 3) = .IR07
                vtDirfAux(8, 3) = .IR08
                vtDirfAux(9, 3) = .IR09
                vtDirfAux(10, 3) = .IR10
                vtDirfAux(11, 3) = .IR11
                vtDirfAux(12, 3) = .IR12
                vtDirfAux(13, 3) = .IR13
                vtDirfAux(14, 3) = .IR14
                ' DedDp values in column 4 are not added later; each serves only as a fallback
                ' when the matching new slot is zero.
                vtDirfAux(1, 4) = .DedDp01
                vtDirfAux(2, 4) = .DedDp02
                vtDirfAux(3, 4) = .DedDp03
                vtDirfAux(4, 4) = .DedDp04
                vtDirfAux(5, 4) = .DedDp05
                vtDirfAux(6, 4) = .DedDp06
                vtDirfAux(7, 4) = .DedDp07
                vtDirfAux(8, 4) = .DedDp08
                vtDirfAux(9, 4) = .DedDp09
                vtDirfAux(10, 4) = .DedDp10
                vtDirfAux(11, 4) = .DedDp11
                vtDirfAux(12, 4) = .DedDp12
                vtDirfAux(13, 4) = .DedDp13
                vtDirfAux(14, 4) = .DedDp14
                ' DedPrevOfic goes to column 5 and is later summed back unchanged.
                vtDirfAux(1, 5) = .DedPrevOfic01
                vtDirfAux(2, 5) = .DedPrevOfic02
                vtDirfAux(3, 5) = .DedPrevOfic03
                vtDirfAux(4, 5) = .DedPrevOfic04
                vtDirfAux(5, 5) = .DedPrevOfic05
                vtDirfAux(6, 5) = .DedPrevOfic06
                vtDirfAux(7, 5) = .DedPrevOfic07
                vtDirfAux(8, 5) = .DedPrevOfic08
                vtDirfAux(9, 5) = .DedPrevOfic09
                vtDirfAux(10, 5) = .DedPrevOfic10
                vtDirfAux(11, 5) = .DedPrevOfic11
                vtDirfAux(12, 5) = .DedPrevOfic12
                vtDirfAux(13, 5) = .DedPrevOfic13
                vtDirfAux(14, 5) = .DedPrevOfic14
                ' Column 6 is later added to vtDirfGlo column 6 or column 16, depending on
                ' chkExigSusp.
                vtDirfAux(1, 6) = .DedPensaoAl01
                vtDirfAux(2, 6) = .DedPensaoAl02
                vtDirfAux(3, 6) = .DedPensaoAl03
                vtDirfAux(4, 6) = .DedPensaoAl04
                vtDirfAux(5, 6) = .DedPensaoAl05
                vtDirfAux(6, 6) = .DedPensaoAl06
                vtDirfAux(7, 6) = .DedPensaoAl07
                vtDirfAux(8, 6) = .DedPensaoAl08
                vtDirfAux(9, 6) = .DedPensaoAl09
                vtDirfAux(10, 6) = .DedPensaoAl10
                vtDirfAux(11, 6) = .DedPensaoAl11
                vtDirfAux(12, 6) = .DedPensaoAl12
                vtDirfAux(13, 6) = .DedPensaoAl13
                vtDirfAux(14, 6) = .DedPensaoAl14
                ' DedPrevPriv goes to column 7 and is summed back unchanged.
                vtDirfAux(1, 7) = .DedPrevPriv01
                vtDirfAux(2, 7) = .DedPrevPriv02
                vtDirfAux(3, 7) = .DedPrevPriv03
                vtDirfAux(4, 7) = .DedPrevPriv04
                vtDirfAux(5, 7) = .DedPrevPriv05
                vtDirfAux(6, 7) = .DedPrevPriv06
                vtDirfAux(7, 7) = .DedPrevPriv07
                vtDirfAux(8, 7) = .DedPrevPriv08
                vtDirfAux(9, 7) = .DedPrevPriv09
                vtDirfAux(10, 7) = .DedPrevPriv10
                vtDirfAux(11, 7) = .DedPrevPriv11
                vtDirfAux(12, 7) = .DedPrevPriv12
                vtDirfAux(13, 7) = .DedPrevPriv13
                vtDirfAux(14, 7) = .DedPrevPriv14
                ' Columns 8 to 20 are skipped here. The remaining families start at column 21, and
                ' the same column numbers are read from vtDirfGlo when the entry is rebuilt.
                vtDirfAux(1, 21) = .DiariasAjudaCusto01
                vtDirfAux(2, 21) = .DiariasAjudaCusto02
                vtDirfAux(3, 21) = .DiariasAjudaCusto03
                vtDirfAux(4, 21) = .DiariasAjudaCusto04
                vtDirfAux(5, 21) = .DiariasAjudaCusto05
                vtDirfAux(6, 21) = .DiariasAjudaCusto06
                vtDirfAux(7, 21) = .DiariasAjudaCusto07
                vtDirfAux(8, 21) = .DiariasAjudaCusto08
                vtDirfAux(9, 21) = .DiariasAjudaCusto09
                vtDirfAux(10, 21) = .DiariasAjudaCusto10
                vtDirfAux(11, 21) = .DiariasAjudaCusto11
                vtDirfAux(12, 21) = .DiariasAjudaCusto12
                vtDirfAux(13, 21) = .DiariasAjudaCusto13
                vtDirfAux(14, 21) = .DiariasAjudaCusto14
                ' Column 22, fourteen slots, summed back slot by slot later.
                vtDirfAux(1, 22) = .IndenRescContrTrab01
                vtDirfAux(2, 22) = .IndenRescContrTrab02
                vtDirfAux(3, 22) = .IndenRescContrTrab03
                vtDirfAux(4, 22) = .IndenRescContrTrab04
                vtDirfAux(5, 22) = .IndenRescContrTrab05
                vtDirfAux(6, 22) = .IndenRescContrTrab06
                vtDirfAux(7, 22) = .IndenRescContrTrab07
                vtDirfAux(8, 22) = .IndenRescContrTrab08
                vtDirfAux(9, 22) = .IndenRescContrTrab09
                vtDirfAux(10, 22) = .IndenRescContrTrab10
                vtDirfAux(11, 22) = .IndenRescContrTrab11
                vtDirfAux(12, 22) = .IndenRescContrTrab12
                vtDirfAux(13, 22) = .IndenRescContrTrab13
                vtDirfAux(14, 22) = .IndenRescContrTrab14
                ' Column 23, fourteen slots, summed back slot by slot later.
                vtDirfAux(1, 23) = .AbonoPecuniario01
                vtDirfAux(2, 23) = .AbonoPecuniario02
                vtDirfAux(3, 23) = .AbonoPecuniario03
                vtDirfAux(4, 23) = .AbonoPecuniario04
                vtDirfAux(5, 23) = .AbonoPecuniario05
                vtDirfAux(6, 23) = .AbonoPecuniario06
                vtDirfAux(7, 23) = .AbonoPecuniario07
                vtDirfAux(8, 23) = .AbonoPecuniario08
                vtDirfAux(9, 23) = .AbonoPecuniario09
                vtDirfAux(10, 23) = .AbonoPecuniario10
                vtDirfAux(11, 23) = .AbonoPecuniario11
                vtDirfAux(12, 23) = .AbonoPecuniario12
                vtDirfAux(13, 23) = .AbonoPecuniario13
                vtDirfAux(14, 23) = .AbonoPecuniario14
                ' Column 24, fourteen slots, summed back slot by slot later.
                vtDirfAux(1, 24) = .PensaoAposRefor01
                vtDirfAux(2, 24) = .PensaoAposRefor02
                vtDirfAux(3, 24) = .PensaoAposRefor03
                vtDirfAux(4, 24) = .PensaoAposRefor04
                vtDirfAux(5, 24) = .PensaoAposRefor05
                vtDirfAux(6, 24) = .PensaoAposRefor06
                vtDirfAux(7, 24) = .PensaoAposRefor07
                vtDirfAux(8, 24) = .PensaoAposRefor08
                vtDirfAux(9, 24) = .PensaoAposRefor09
                vtDirfAux(10, 24) = .PensaoAposRefor10
                vtDirfAux(11, 24) = .PensaoAposRefor11
                vtDirfAux(12, 24) = .PensaoAposRefor12
                vtDirfAux(13, 24) = .PensaoAposRefor13
                vtDirfAux(14, 24) = .PensaoAposRefor14
                ' Column 25, fourteen slots, summed back slot by slot later.
                vtDirfAux(1, 25) = .ParcIsentaAposent01
                vtDirfAux(2, 25) = .ParcIsentaAposent02
                vtDirfAux(3, 25) = .ParcIsentaAposent03
                vtDirfAux(4, 25) = .ParcIsentaAposent04
                vtDirfAux(5, 25) = .ParcIsentaAposent05
                vtDirfAux(6, 25) = .ParcIsentaAposent06
                vtDirfAux(7, 25) = .ParcIsentaAposent07
                vtDirfAux(8, 25) = .ParcIsentaAposent08
                vtDirfAux(9, 25) = .ParcIsentaAposent09
                vtDirfAux(10, 25) = .ParcIsentaAposent10
                vtDirfAux(11, 25) = .ParcIsentaAposent11
                vtDirfAux(12, 25) = .ParcIsentaAposent12
                vtDirfAux(13, 25) = .ParcIsentaAposent13
                vtDirfAux(14, 25) = .ParcIsentaAposent14
                ' These two properties have a single value each, kept only in row 14 of columns 26
                ' and 27; rows 1 to 13 of those columns are neither read nor written here.
                vtDirfAux(14, 26) = .LucrosDividPagos1996
                vtDirfAux(14, 27) = .VlrPagTitualSocioEPP
                ' Column 28 holds the amounts only; the OutrRendIsentosDenom label is not copied
                ' and is later taken from sDenomOutrRend.
                vtDirfAux(1, 28) = .OutrRendIsentos01
                vtDirfAux(2, 28) = .OutrRendIsentos02
                vtDirfAux(3, 28) = .OutrRendIsentos03
                vtDirfAux(4, 28) = .OutrRendIsentos04
                vtDirfAux(5, 28) = .OutrRendIsentos05
                vtDirfAux(6, 28) = .OutrRendIsentos06
                vtDirfAux(7, 28) = .OutrRendIsentos07
                vtDirfAux(8, 28) = .OutrRendIsentos08
                vtDirfAux(9, 28) = .OutrRendIsentos09
                vtDirfAux(10, 28) = .OutrRendIsentos10
                vtDirfAux(11, 28) = .OutrRendIsentos11
                vtDirfAux(12, 28) = .OutrRendIsentos12
                vtDirfAux(13, 28) = .OutrRendIsentos13
                vtDirfAux(14, 28) = .OutrRendIsentos14
                ' FechaSetDirf runs only after every value has been copied and before Exclui(1).
                ' Both calls happen only when the lookup succeeded.
                .FechaSetDirf()
                ' Exclui(1) runs on the found entry after its amounts are already in vtDirfAux, so
                ' those amounts carry into the entry passed to Salva(1) below.
                .Exclui(1)
            End If
            ' The key is assigned again, to the same form-level values, so the entry passed to
            ' Salva carries the key MontaSet used, whether or not a stored entry was found.
            .CodEmpresa = sCodEmp
            .NroFilial = filialAnt
            .CodRetencao = codRetAnt
            ' The person code, name and NroMatrExterno come from form-level fields that must be
            ' filled before this method is called.
            .TipoPessoa = pTpPess
            .Identificacao = identifAnt
            .CodPessoa = codPesAnt
            .NomeBenef = nomeAnt
            ' NroMatrExterno is also read by the error handler to build its message.
            .NroMatrExterno = matrExtAnt
            ' Unchecked, Rend takes its new amounts from vtDirfGlo column 1; checked, from column
            ' 11. The stored part always comes from vtDirfAux column 1. Example: Glo(3,1)=500,
            ' Glo(3,11)=200 and Aux(3,1)=50 give Rend03 = 550 unchecked and 250 checked.
            If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                .Rend01 = vtDirfGlo(1, 1) + vtDirfAux(1, 1)
                .Rend02 = vtDirfGlo(2, 1) + vtDirfAux(2, 1)
                .Rend03 = vtDirfGlo(3, 1) + vtDirfAux(3, 1)
                .Rend04 = vtDirfGlo(4, 1) + vtDirfAux(4, 1)
                .Rend05 = vtDirfGlo(5, 1) + vtDirfAux(5, 1)
                .Rend06 = vtDirfGlo(6, 1) + vtDirfAux(6, 1)
                .Rend07 = vtDirfGlo(7, 1) + vtDirfAux(7, 1)
                .Rend08 = vtDirfGlo(8, 1) + vtDirfAux(8, 1)
                .Rend09 = vtDirfGlo(9, 1) + vtDirfAux(9, 1)
                .Rend10 = vtDirfGlo(10, 1) + vtDirfAux(10, 1)
                .Rend11 = vtDirfGlo(11, 1) + vtDirfAux(11, 1)
                .Rend12 = vtDirfGlo(12, 1) + vtDirfAux(12, 1)
                .Rend13 = vtDirfGlo(13, 1) + vtDirfAux(13, 1)
                .Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
            Else
                ' Any value other than vbUnchecked takes this branch, including a grayed checkbox.
                .Rend01 = vtDirfGlo(1, 11) + vtDirfAux(1, 1)
                .Rend02 = vtDirfGlo(2, 11) + vtDirfAux(2, 1)
                .Rend03 = vtDirfGlo(3, 11) + vtDirfAux(3, 1)
                .Rend04 = vtDirfGlo(4, 11) + vtDirfAux(4, 1)
                .Rend05 = vtDirfGlo(5, 11) + vtDirfAux(5, 1)
                .Rend06 = vtDirfGlo(6, 11) + vtDirfAux(6, 1)
                .Rend07 = vtDirfGlo(7, 11) + vtDirfAux(7, 1)
                .Rend08 = vtDirfGlo(8, 11) + vtDirfAux(8, 1)
                .Rend09 = vtDirfGlo(9, 11) + vtDirfAux(9, 1)
                .Rend10 = vtDirfGlo(10, 11) + vtDirfAux(10, 1)
                .Rend11 = vtDirfGlo(11, 11) + vtDirfAux(11, 1)
                .Rend12 = vtDirfGlo(12, 11) + vtDirfAux(12, 1)
                .Rend13 = vtDirfGlo(13, 11) + vtDirfAux(13, 1)
                .Rend14 = vtDirfGlo(14, 11) + vtDirfAux(14, 1)
            End If
            ' Ded is summed slot by slot with no checkbox variant. Slot 14 is summed the same way
            ' and is not recomputed from slots 1 to 13.
            .Ded01 = vtDirfGlo(1, 2) + vtDirfAux(1, 2)
            .Ded02 = vtDirfGlo(2, 2) + vtDirfAux(2, 2)
            .Ded03 = vtDirfGlo(3, 2) + vtDirfAux(3, 2)
            .Ded04 = vtDirfGlo(4, 2) + vtDirfAux(4, 2)
            .Ded05 = vtDirfGlo(5, 2) + vtDirfAux(5, 2)
            .Ded06 = vtDirfGlo(6, 2) + vtDirfAux(6, 2)
            .Ded07 = vtDirfGlo(7, 2) + vtDirfAux(7, 2)
            .Ded08 = vtDirfGlo(8, 2) + vtDirfAux(8, 2)
            .Ded09 = vtDirfGlo(9, 2) + vtDirfAux(9, 2)
            .Ded10 = vtDirfGlo(10, 2) + vtDirfAux(10, 2)
            .Ded11 = vtDirfGlo(11, 2) + vtDirfAux(11, 2)
            .Ded12 = vtDirfGlo(12, 2) + vtDirfAux(12, 2)
            .Ded13 = vtDirfGlo(13, 2) + vtDirfAux(13, 2)
            .Ded14 = vtDirfGlo(14, 2) + vtDirfAux(14, 2)
            ' IR uses the same slot-by-slot sum on column 3.
            .IR01 = vtDirfGlo(1, 3) + vtDirfAux(1, 3)
            .IR02 = vtDirfGlo(2, 3) + vtDirfAux(2, 3)
            .IR03 = vtDirfGlo(3, 3) + vtDirfAux(3, 3)
            .IR04 = vtDirfGlo(4, 3) + vtDirfAux(4, 3)
            .IR05 = vtDirfGlo(5, 3) + vtDirfAux(5, 3)
            .IR06 = vtDirfGlo(6, 3) + vtDirfAux(6, 3)
            .IR07 = vtDirfGlo(7, 3) + vtDirfAux(7, 3)
            .IR08 = vtDirfGlo(8, 3) + vtDirfAux(8, 3)
            .IR09 = vtDirfGlo(9, 3) + vtDirfAux(9, 3)
            .IR10 = vtDirfGlo(10, 3) + vtDirfAux(10, 3)
            .IR11 = vtDirfGlo(11, 3) + vtDirfAux(11, 3)
            .IR12 = vtDirfGlo(12, 3) + vtDirfAux(12, 3)
            .IR13 = vtDirfGlo(13, 3) + vtDirfAux(13, 3)
            .IR14 = vtDirfGlo(14, 3) + vtDirfAux(14, 3)
            ' DedDp is chosen, not summed: a nonzero new value replaces the stored one, and the
            ' stored value is kept only when the new slot is exactly zero. Example: Glo(1,4)=120
            ' and Aux(1,4)=90 give DedDp01 = 120, while Glo(2,4)=0 and Aux(2,4)=90 give DedDp02 =
            ' 90.
            If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                .DedDp01 = If(vtDirfGlo(1, 4) <> 0, vtDirfGlo(1, 4), vtDirfAux(1, 4))
                .DedDp02 = If(vtDirfGlo(2, 4) <> 0, vtDirfGlo(2, 4), vtDirfAux(2, 4))
                .DedDp03 = If(vtDirfGlo(3, 4) <> 0, vtDirfGlo(3, 4), vtDirfAux(3, 4))
                .DedDp04 = If(vtDirfGlo(4, 4) <> 0, vtDirfGlo(4, 4), vtDirfAux(4, 4))
                .DedDp05 = If(vtDirfGlo(5, 4) <> 0, vtDirfGlo(5, 4), vtDirfAux(5, 4))
                .DedDp06 = If(vtDirfGlo(6, 4) <> 0, vtDirfGlo(6, 4), vtDirfAux(6, 4))
                .DedDp07 = If(vtDirfGlo(7, 4) <> 0, vtDirfGlo(7, 4), vtDirfAux(7, 4))
                .DedDp08 = If(vtDirfGlo(8, 4) <> 0, vtDirfGlo(8, 4), vtDirfAux(8, 4))
                .DedDp09 = If(vtDirfGlo(9, 4) <> 0, vtDirfGlo(9, 4), vtDirfAux(9, 4))
                .DedDp10 = If(vtDirfGlo(10, 4) <> 0, vtDirfGlo(10, 4), vtDirfAux(10, 4))
                .DedDp11 = If(vtDirfGlo(11, 4) <> 0, vtDirfGlo(11, 4), vtDirfAux(11, 4))
                .DedDp12 = If(vtDirfGlo(12, 4) <> 0, vtDirfGlo(12, 4), vtDirfAux(12, 4))
                .DedDp13 = If(vtDirfGlo(13, 4) <> 0, vtDirfGlo(13, 4), vtDirfAux(13, 4))
                ' d restarts at zero so that slot 14 is built from the same choices made for slots
                ' 1 to 13, and vtDirfGlo(14,4) and vtDirfAux(14,4) are never read. Continuing the
                ' example with the other eleven slots at zero, DedDp14 = 120 + 90 = 210.
                d = 0
                ' The loop repeats the per-slot choice instead of reading back DedDp01 to DedDp13,
                ' so a change to the rule above must be made here too to keep slot 14 consistent.
                For i = 1 To 13
                    d = d + If(vtDirfGlo(i, 4) <> 0, vtDirfGlo(i, 4), vtDirfAux(i, 4))
                Next
                .DedDp14 = d
            Else
                ' Checked: the new value comes from vtDirfGlo column 14, while the fallback still
                ' comes from vtDirfAux column 4, the only column where stored DedDp values were
                ' copied.
                .DedDp01 = If(vtDirfGlo(1, 14) <> 0, vtDirfGlo(1, 14), vtDirfAux(1, 4))
                .DedDp02 = If(vtDirfGlo(2, 14) <> 0, vtDirfGlo(2, 14), vtDirfAux(2, 4))
                .DedDp03 = If(vtDirfGlo(3, 14) <> 0, vtDirfGlo(3, 14), vtDirfAux(3, 4))
                .DedDp04 = If(vtDirfGlo(4, 14) <> 0, vtDirfGlo(4, 14), vtDirfAux(4, 4))
                .DedDp05 = If(vtDirfGlo(5, 14) <> 0, vtDirfGlo(5, 14), vtDirfAux(5, 4))
                .DedDp06 = If(vtDirfGlo(6, 14) <> 0, vtDirfGlo(6, 14), vtDirfAux(6, 4))
                .DedDp07 = If(vtDirfGlo(7, 14) <> 0, vtDirfGlo(7, 14), vtDirfAux(7, 4))
                .DedDp08 = If(vtDirfGlo(8, 14) <> 0, vtDirfGlo(8, 14), vtDirfAux(8, 4))
                .DedDp09 = If(vtDirfGlo(9, 14) <> 0, vtDirfGlo(9, 14), vtDirfAux(9, 4))
                .DedDp10 = If(vtDirfGlo(10, 14) <> 0, vtDirfGlo(10, 14), vtDirfAux(10, 4))
                .DedDp11 = If(vtDirfGlo(11, 14) <> 0, vtDirfGlo(11, 14), vtDirfAux(11, 4))
                .DedDp12 = If(vtDirfGlo(12, 14) <> 0, vtDirfGlo(12, 14), vtDirfAux(12, 4))
                .DedDp13 = If(vtDirfGlo(13, 14) <> 0, vtDirfGlo(13, 14), vtDirfAux(13, 4))
                ' Slot 14 is again the sum of the thirteen chosen values, using column 14 on the
                ' new side.
                d = 0
                For i = 1 To 13
                    d = d + If(vtDirfGlo(i, 14) <> 0, vtDirfGlo(i, 14), vtDirfAux(i, 4))
                Next
                .DedDp14 = d
            End If
            ' DedPrevOfic is summed slot by slot from column 5 in both arrays, with no checkbox
            ' variant.
            .DedPrevOfic01 = vtDirfGlo(1, 5) + vtDirfAux(1, 5)
            .DedPrevOfic02 = vtDirfGlo(2, 5) + vtDirfAux(2, 5)
            .DedPrevOfic03 = vtDirfGlo(3, 5) + vtDirfAux(3, 5)
            .DedPrevOfic04 = vtDirfGlo(4, 5) + vtDirfAux(4, 5)
            .DedPrevOfic05 = vtDirfGlo(5, 5) + vtDirfAux(5, 5)
            .DedPrevOfic06 = vtDirfGlo(6, 5) + vtDirfAux(6, 5)
            .DedPrevOfic07 = vtDirfGlo(7, 5) + vtDirfAux(7, 5)
            .DedPrevOfic08 = vtDirfGlo(8, 5) + vtDirfAux(8, 5)
            .DedPrevOfic09 = vtDirfGlo(9, 5) + vtDirfAux(9, 5)
            .DedPrevOfic10 = vtDirfGlo(10, 5) + vtDirfAux(10, 5)
            .DedPrevOfic11 = vtDirfGlo(11, 5) + vtDirfAux(11, 5)
            .DedPrevOfic12 = vtDirfGlo(12, 5) + vtDirfAux(12, 5)
            .DedPrevOfic13 = vtDirfGlo(13, 5) + vtDirfAux(13, 5)
            .DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)
            ' DedPensaoAl follows the Rend pattern: new amounts come from column 6 when unchecked
            ' and from column 16 when checked, always plus vtDirfAux column 6.
            If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                .DedPensaoAl01 = vtDirfGlo(1, 6) + vtDirfAux(1, 6)
                .DedPensaoAl02 = vtDirfGlo(2, 6) + vtDirfAux(2, 6)
                .DedPensaoAl03 = vtDirfGlo(3, 6) + vtDirfAux(3, 6)
                .DedPensaoAl04 = vtDirfGlo(4, 6) + vtDirfAux(4, 6)
                .DedPensaoAl05 = vtDirfGlo(5, 6) + vtDirfAux(5, 6)
                .DedPensaoAl06 = vtDirfGlo(6, 6) + vtDirfAux(6, 6)
                .DedPensaoAl07 = vtDirfGlo(7, 6) + vtDirfAux(7, 6)
                .DedPensaoAl08 = vtDirfGlo(8, 6) + vtDirfAux(8, 6)
                .DedPensaoAl09 = vtDirfGlo(9, 6) + vtDirfAux(9, 6)
                .DedPensaoAl10 = vtDirfGlo(10, 6) + vtDirfAux(10, 6)
                .DedPensaoAl11 = vtDirfGlo(11, 6) + vtDirfAux(11, 6)
                .DedPensaoAl12 = vtDirfGlo(12, 6) + vtDirfAux(12, 6)
                .DedPensaoAl13 = vtDirfGlo(13, 6) + vtDirfAux(13, 6)
                .DedPensaoAl14 = vtDirfGlo(14, 6) + vtDirfAux(14, 6)
            Else
                ' Fourteen slots, each taking column 16 of vtDirfGlo plus column 6 of vtDirfAux.
                .DedPensaoAl01 = vtDirfGlo(1, 16) + vtDirfAux(1, 6)
                .DedPensaoAl02 = vtDirfGlo(2, 16) + vtDirfAux(2, 6)
                .DedPensaoAl03 = vtDirfGlo(3, 16) + vtDirfAux(3, 6)
                .DedPensaoAl04 = vtDirfGlo(4, 16) + vtDirfAux(4, 6)
                .DedPensaoAl05 = vtDirfGlo(5, 16) + vtDirfAux(5, 6)
                .DedPensaoAl06 = vtDirfGlo(6, 16) + vtDirfAux(6, 6)
                .DedPensaoAl07 = vtDirfGlo(7, 16) + vtDirfAux(7, 6)
                .DedPensaoAl08 = vtDirfGlo(8, 16) + vtDirfAux(8, 6)
                .DedPensaoAl09 = vtDirfGlo(9, 16) + vtDirfAux(9, 6)
                .DedPensaoAl10 = vtDirfGlo(10, 16) + vtDirfAux(10, 6)
                .DedPensaoAl11 = vtDirfGlo(11, 16) + vtDirfAux(11, 6)
                .DedPensaoAl12 = vtDirfGlo(12, 16) + vtDirfAux(12, 6)
                .DedPensaoAl13 = vtDirfGlo(13, 16) + vtDirfAux(13, 6)
                .DedPensaoAl14 = vtDirfGlo(14, 16) + vtDirfAux(14, 6)
            End If
            ' DedPrevPriv is summed from column 7 on both sides, with no checkbox variant.
            .DedPrevPriv01 = vtDirfGlo(1, 7) + vtDirfAux(1, 7)
            .DedPrevPriv02 = vtDirfGlo(2, 7) + vtDirfAux(2, 7)
            .DedPrevPriv03 = vtDirfGlo(3, 7) + vtDirfAux(3, 7)
            .DedPrevPriv04 = vtDirfGlo(4, 7) + vtDirfAux(4, 7)
            .DedPrevPriv05 = vtDirfGlo(5, 7) + vtDirfAux(5, 7)
            .DedPrevPriv06 = vtDirfGlo(6, 7) + vtDirfAux(6, 7)
            .DedPrevPriv07 = vtDirfGlo(7, 7) + vtDirfAux(7, 7)
            .DedPrevPriv08 = vtDirfGlo(8, 7) + vtDirfAux(8, 7)
            .DedPrevPriv09 = vtDirfGlo(9, 7) + vtDirfAux(9, 7)
            .DedPrevPriv10 = vtDirfGlo(10, 7) + vtDirfAux(10, 7)
            .DedPrevPriv11 = vtDirfGlo(11, 7) + vtDirfAux(11, 7)
            .DedPrevPriv12 = vtDirfGlo(12, 7) + vtDirfAux(12, 7)
            .DedPrevPriv13 = vtDirfGlo(13, 7) + vtDirfAux(13, 7)
            .DedPrevPriv14 = vtDirfGlo(14, 7) + vtDirfAux(14, 7)

            ' Columns 21 to 25 and 28 are summed slot by slot over all fourteen positions, with no
            ' checkbox variant.
            .DiariasAjudaCusto01 = vtDirfGlo(1, 21) + vtDirfAux(1, 21)
            .DiariasAjudaCusto02 = vtDirfGlo(2, 21) + vtDirfAux(2, 21)
            .DiariasAjudaCusto03 = vtDirfGlo(3, 21) + vtDirfAux(3, 21)
            .DiariasAjudaCusto04 = vtDirfGlo(4, 21) + vtDirfAux(4, 21)
            .DiariasAjudaCusto05 = vtDirfGlo(5, 21) + vtDirfAux(5, 21)
            .DiariasAjudaCusto06 = vtDirfGlo(6, 21) + vtDirfAux(6, 21)
            .DiariasAjudaCusto07 = vtDirfGlo(7, 21) + vtDirfAux(7, 21)
            .DiariasAjudaCusto08 = vtDirfGlo(8, 21) + vtDirfAux(8, 21)
            .DiariasAjudaCusto09 = vtDirfGlo(9, 21) + vtDirfAux(9, 21)
            .DiariasAjudaCusto10 = vtDirfGlo(10, 21) + vtDirfAux(10, 21)
            .DiariasAjudaCusto11 = vtDirfGlo(11, 21) + vtDirfAux(11, 21)
            .DiariasAjudaCusto12 = vtDirfGlo(12, 21) + vtDirfAux(12, 21)
            .DiariasAjudaCusto13 = vtDirfGlo(13, 21) + vtDirfAux(13, 21)
            .DiariasAjudaCusto14 = vtDirfGlo(14, 21) + vtDirfAux(14, 21)

            ' Column 22 on both sides.
            .IndenRescContrTrab01 = vtDirfGlo(1, 22) + vtDirfAux(1, 22)
            .IndenRescContrTrab02 = vtDirfGlo(2, 22) + vtDirfAux(2, 22)
            .IndenRescContrTrab03 = vtDirfGlo(3, 22) + vtDirfAux(3, 22)
            .IndenRescContrTrab04 = vtDirfGlo(4, 22) + vtDirfAux(4, 22)
            .IndenRescContrTrab05 = vtDirfGlo(5, 22) + vtDirfAux(5, 22)
            .IndenRescContrTrab06 = vtDirfGlo(6, 22) + vtDirfAux(6, 22)
            .IndenRescContrTrab07 = vtDirfGlo(7, 22) + vtDirfAux(7, 22)
            .IndenRescContrTrab08 = vtDirfGlo(8, 22) + vtDirfAux(8, 22)
            .IndenRescContrTrab09 = vtDirfGlo(9, 22) + vtDirfAux(9, 22)
            .IndenRescContrTrab10 = vtDirfGlo(10, 22) + vtDirfAux(10, 22)
            .IndenRescContrTrab11 = vtDirfGlo(11, 22) + vtDirfAux(11, 22)
            .IndenRescContrTrab12 = vtDirfGlo(12, 22) + vtDirfAux(12, 22)
            .IndenRescContrTrab13 = vtDirfGlo(13, 22) + vtDirfAux(13, 22)
            .IndenRescContrTrab14 = vtDirfGlo(14, 22) + vtDirfAux(14, 22)

            ' Column 23 on both sides.
            .AbonoPecuniario01 = vtDirfGlo(1, 23) + vtDirfAux(1, 23)
            .AbonoPecuniario02 = vtDirfGlo(2, 23) + vtDirfAux(2, 23)
            .AbonoPecuniario03 = vtDirfGlo(3, 23) + vtDirfAux(3, 23)
            .AbonoPecuniario04 = vtDirfGlo(4, 23) + vtDirfAux(4, 23)
            .AbonoPecuniario05 = vtDirfGlo(5, 23) + vtDirfAux(5, 23)
            .AbonoPecuniario06 = vtDirfGlo(6, 23) + vtDirfAux(6, 23)
            .AbonoPecuniario07 = vtDirfGlo(7, 23) + vtDirfAux(7, 23)
            .AbonoPecuniario08 = vtDirfGlo(8, 23) + vtDirfAux(8, 23)
            .AbonoPecuniario09 = vtDirfGlo(9, 23) + vtDirfAux(9, 23)
            .AbonoPecuniario10 = vtDirfGlo(10, 23) + vtDirfAux(10, 23)
            .AbonoPecuniario11 = vtDirfGlo(11, 23) + vtDirfAux(11, 23)
            .AbonoPecuniario12 = vtDirfGlo(12, 23) + vtDirfAux(12, 23)
            .AbonoPecuniario13 = vtDirfGlo(13, 23) + vtDirfAux(13, 23)
            .AbonoPecuniario14 = vtDirfGlo(14, 23) + vtDirfAux(14, 23)

            ' Column 24 on both sides.
            .PensaoAposRefor01 = vtDirfGlo(1, 24) + vtDirfAux(1, 24)
            .PensaoAposRefor02 = vtDirfGlo(2, 24) + vtDirfAux(2, 24)
            .PensaoAposRefor03 = vtDirfGlo(3, 24) + vtDirfAux(3, 24)
            .PensaoAposRefor04 = vtDirfGlo(4, 24) + vtDirfAux(4, 24)
            .PensaoAposRefor05 = vtDirfGlo(5, 24) + vtDirfAux(5, 24)
            .PensaoAposRefor06 = vtDirfGlo(6, 24) + vtDirfAux(6, 24)
            .PensaoAposRefor07 = vtDirfGlo(7, 24) + vtDirfAux(7, 24)
            .PensaoAposRefor08 = vtDirfGlo(8, 24) + vtDirfAux(8, 24)
            .PensaoAposRefor09 = vtDirfGlo(9, 24) + vtDirfAux(9, 24)
            .PensaoAposRefor10 = vtDirfGlo(10, 24) + vtDirfAux(10, 24)
            .PensaoAposRefor11 = vtDirfGlo(11, 24) + vtDirfAux(11, 24)
            .PensaoAposRefor12 = vtDirfGlo(12, 24) + vtDirfAux(12, 24)
            .PensaoAposRefor13 = vtDirfGlo(13, 24) + vtDirfAux(13, 24)
            .PensaoAposRefor14 = vtDirfGlo(14, 24) + vtDirfAux(14, 24)

            ' Column 25 on both sides.
            .ParcIsentaAposent01 = vtDirfGlo(1, 25) + vtDirfAux(1, 25)
            .ParcIsentaAposent02 = vtDirfGlo(2, 25) + vtDirfAux(2, 25)
            .ParcIsentaAposent03 = vtDirfGlo(3, 25) + vtDirfAux(3, 25)
            .ParcIsentaAposent04 = vtDirfGlo(4, 25) + vtDirfAux(4, 25)
            .ParcIsentaAposent05 = vtDirfGlo(5, 25) + vtDirfAux(5, 25)
            .ParcIsentaAposent06 = vtDirfGlo(6, 25) + vtDirfAux(6, 25)
            .ParcIsentaAposent07 = vtDirfGlo(7, 25) + vtDirfAux(7, 25)
            .ParcIsentaAposent08 = vtDirfGlo(8, 25) + vtDirfAux(8, 25)
            .ParcIsentaAposent09 = vtDirfGlo(9, 25) + vtDirfAux(9, 25)
            .ParcIsentaAposent10 = vtDirfGlo(10, 25) + vtDirfAux(10, 25)
            .ParcIsentaAposent11 = vtDirfGlo(11, 25) + vtDirfAux(11, 25)
            .ParcIsentaAposent12 = vtDirfGlo(12, 25) + vtDirfAux(12, 25)
            .ParcIsentaAposent13 = vtDirfGlo(13, 25) + vtDirfAux(13, 25)
            .ParcIsentaAposent14 = vtDirfGlo(14, 25) + vtDirfAux(14, 25)

            ' Only slot 14 exists for these two values, so each is a single sum of row 14.
            .LucrosDividPagos1996 = vtDirfGlo(14, 26) + vtDirfAux(14, 26)
            .VlrPagTitualSocioEPP = vtDirfGlo(14, 27) + vtDirfAux(14, 27)
            ' The label comes from sDenomOutrRend, so whatever label the old entry carried is
            ' replaced.
            .OutrRendIsentosDenom = sDenomOutrRend
            ' Column 28 on both sides, fourteen slots.
            .OutrRendIsentos01 = vtDirfGlo(1, 28) + vtDirfAux(1, 28)
            .OutrRendIsentos02 = vtDirfGlo(2, 28) + vtDirfAux(2, 28)
            .OutrRendIsentos03 = vtDirfGlo(3, 28) + vtDirfAux(3, 28)
            .OutrRendIsentos04 = vtDirfGlo(4, 28) + vtDirfAux(4, 28)
            .OutrRendIsentos05 = vtDirfGlo(5, 28) + vtDirfAux(5, 28)
            .OutrRendIsentos06 = vtDirfGlo(6, 28) + vtDirfAux(6, 28)
            .OutrRendIsentos07 = vtDirfGlo(7, 28) + vtDirfAux(7, 28)
            .OutrRendIsentos08 = vtDirfGlo(8, 28) + vtDirfAux(8, 28)
            .OutrRendIsentos09 = vtDirfGlo(9, 28) + vtDirfAux(9, 28)
            .OutrRendIsentos10 = vtDirfGlo(10, 28) + vtDirfAux(10, 28)
            .OutrRendIsentos11 = vtDirfGlo(11, 28) + vtDirfAux(11, 28)
            .OutrRendIsentos12 = vtDirfGlo(12, 28) + vtDirfAux(12, 28)
            .OutrRendIsentos13 = vtDirfGlo(13, 28) + vtDirfAux(13, 28)
            .OutrRendIsentos14 = vtDirfGlo(14, 28) + vtDirfAux(14, 28)
            Dim iBuscaChave As Short = .BuscaChave()
            ' Salva(1) is the last step. If it raises an error, control goes to the handler and
            ' the function returns False, even though Exclui(1) may already have run for the found
            ' entry.
            .Salva(1)
        End With
        ' Return True leaves before the label, so the handler runs only after an error.
        Return True
' No return value is assigned on this path, so the function gives its default of False once the
' handler returns.
Erro_fGravaRegDirf: 
        ' The message reads NroFilial and NroMatrExterno from oDrf as they stand at the time of
        ' the error. An error raised before the person fields were reassigned reports whatever
        ' NroMatrExterno oDrf held then.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & CStr(oDrf.NroFilial) & " Matr.: " & CStr(oDrf.NroMatrExterno))

    End Function
End Class
