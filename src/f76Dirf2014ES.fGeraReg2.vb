Imports VBLibrary

Partial Friend Class f76Dirf2014ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Writes the header and the amount lines for the beneficiary currently held in oDrf. It
    ''' returns 0 when the beneficiary is written or skipped, and -1 when a write fails or the error
    ''' handler does not resume. It reads form state (opSitEst, vtSitEst, chkExigSusp) and reuses
    ''' the shared RegDirf02 and RegDirf02Tx for every line, so each line must be fully rebuilt
    ''' before it is written.
    ''' </summary>
    Private Function fGeraReg2() As Short
        ' Any runtime error in this function goes to Err_Rotina. That includes errors raised
        ' inside fGravaDirf and not handled there.
        On Error GoTo Err_Rotina

        ' i holds each fGravaDirf result, and only -1 is treated as failure; any other return
        ' counts as success. j holds the handler's decision code.
        Dim i, j As Short

        ' n?o gera R2 para matrizes sem filiais com informa??es
        If opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E" Then
            ' Returning 0 here gives the caller the same code as a beneficiary whose lines were
            ' all written, so the result alone does not show a skip. Comparison binds tighter than
            ' And, so the test reads as opSitEst(3).Value And (vtSitEst(oDrf.NroFilial) = "E").
            ' And does not short-circuit, so vtSitEst is indexed by NroFilial even when option 3
            ' is clear.
            fGeraReg2 = 0
            ' Leaving here comes before the header test, so neither the header nor any amount line
            ' is written. RegDirf02 and RegDirf02Tx keep whatever the previous beneficiary left in
            ' them.
            Exit Function
        End If

        ' Every total that gates a line below is tested here, including the exempt totals
        ' (ParcIsentaAposent14 onward) and the single values near the end, so the header is
        ' rebuilt for any beneficiary that has at least one line.
        If oDrf.Rend14 <> 0.0# Or oDrf.DedPrevOfic14 <> 0# Or oDrf.DedPrevPriv14 <> 0# Or oDrf.DedDp14 <> 0.0# Or oDrf.DedPensaoAl14 <> 0.0# Or oDrf.IR14 <> 0.0# Or oDrf.ParcIsentaAposent14 <> 0.0# Or oDrf.DiariasAjudaCusto14 <> 0.0# Or oDrf.IndenRescContrTrab14 <> 0.0# Or oDrf.AbonoPecuniario14 <> 0.0# Or oDrf.PensaoAposRefor14 <> 0.0# Or oDrf.VoluntarioFifa14 <> 0.0# Or oDrf.MedicoResidente14 <> 0.0# Or oDrf.LucrosDividPagos1996 <> 0.0# Or oDrf.VlrPagTitualSocioEPP <> 0.0# Or oDrf.OutrRendIsentos14 <> 0.0# Then
            ' Only the exact value 1 takes this branch; 0, 2 or any other number goes to BPJDEC.
            ' Example: TipoPessoa 1 with a cleaned name of 75 characters writes "BPFDEC|", the
            ' Identificacao, a pipe, the first 60 characters of the name and then the two closing
            ' pipes.
            If oDrf.TipoPessoa = 1 Then
                ' TipoPessoa 1 gives the BPFDEC header, with the name cut to 60 characters and an
                ' extra empty field ("||"). Every other value, including 0, gives BPJDEC with up
                ' to 150 characters and one closing pipe. Strings.Left returns the whole name when
                ' it is shorter than the limit.
                RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 60) & "||"
            Else
                ' Identificacao is inserted as it stands in both branches, with no cleanup or cut.
                ' Only the name passes through ByVal6, then fElimEsp, then the length cut.
                ' Example: an 80-character name is kept whole here because it is under 150, while
                ' the BPFDEC branch would keep only its first 60.
                RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 150) & "|"
            End If
            ' The header is written before any amount line, so every amount line for this beneficiary
            ' follows it in the file. If this write returns -1, the function stops and no amount line
            ' is attempted.
            i = fGravaDirf(RegDirf02Tx)
            ' In a single-line If, both statements after Then belong to the condition, so the
            ' return value is set and the function leaves only when i is -1. Any other value,
            ' including 0, lets control reach the first amount block. When the header test fails
            ' this line is not reached, and i keeps its default of 0.
            If i = -1 Then fGeraReg2 = -1 : Exit Function
        End If

        ' 01 - Rendimentos Tribut?veis do Trabalho
        With oDrf
            ' Only the 14 field decides whether this line is written. If it is zero, nothing is
            ' written, even when some of the 01 to 13 values are non-zero.
            If .Rend14 <> 0.0# Then
                ' The format always gives 11 integer digits, a separator and 2 decimals, which is
                ' 14 characters. Taking the first 11 and the last 2 drops the separator, whatever
                ' character the format puts there. Example: 1234.5 becomes "00000001234.50", then
                ' "0000000123450", which is 13 characters with the cents implied. A zero month
                ' becomes thirteen zeros, so every slot is filled. The split only holds while the
                ' value stays between 0 and 99,999,999,999.99, because it assumes exactly 14
                ' characters.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 2)
                ' Field nn always lands in slot Dir02Rendnn, and the line is later assembled in
                ' slot order, so month order in the file follows the field numbers. Example:
                ' Rend02 = 2500 formats as "00000002500.00", the first 11 characters are
                ' "00000002500" and the last 2 are "00", giving "0000000250000".
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 2)
                ' Format6 is called twice with identical arguments, once for each half, so both
                ' halves come from the same formatted text. Example: Rend03 = 0.07 gives
                ' "00000000000.07", and the slot becomes eleven zeros followed by "07".
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 2)
                ' Example: Rend05 = 12345678.9 formats as "00012345678.90". Left 11 gives
                ' "00012345678" and Right 2 gives "90", so the slot holds "0001234567890". The
                ' separator never reaches the slot.
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 2)
                ' A value with more than two decimal places is rounded by the two-decimal format
                ' before the split, so a slot never carries more than two implied decimal digits.
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 2)
                ' Rend14 is never copied into any slot; it only decides whether this line exists.
                ' The thirteen slots come from fields 01 to 13 alone.
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 2)
                ' Rend13 is the last field copied. Once this line runs, all thirteen slots hold
                ' this block's raw 13-character strings, and nothing from a previous beneficiary
                ' remains in them.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 2)
                ' fFmtVlr13x2 receives the 13-character string built above, not the number itself.
                ' All thirteen slots are converted before the line is assembled, so assembly only
                ' ever sees converted text.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                ' Each call reads a slot and writes its result back into the same slot, so after
                ' these thirteen lines the raw strings built above are gone. Code that needs them
                ' must read them before this point.
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                ' Slots are converted independently, so the order of these thirteen lines does not
                ' change the result. What matters is that every slot is converted before assembly
                ' reads it.
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                ' If this call raised and the handler returned code 5, Resume Next would skip the
                ' assignment. Slot 13 would then reach the line still holding its raw string from
                ' above.
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' A chkExigSusp value of 0 gives the RT identifier, and any other value gives ES.
                ' The thirteen amounts are the same in both cases; only the identifier changes.
                RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTRT", "ESRT")
                ' Line layout: the identifier, then thirteen values each preceded by a pipe, then
                ' a closing pipe, giving 14 pipes in all. Example:
                ' "RTRT|0000000123450|...|0000000000000|".
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                ' After this step the text holds the identifier and slots 01 to 05, each behind a
                ' pipe, with no closing pipe yet, for example "RTRT|a|b|c|d|e".
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                ' Values are appended two at a time, each preceded by its own pipe, so the pipes
                ' between slots are neither doubled nor missing however the steps are split.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                ' Slots 08 and 09 follow here. The line carries no field names, only positions, so
                ' a value appended out of order would simply take another month's place.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                ' Slots 10 and 11 are added; after this step eleven values are in the text and two
                ' remain.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' This is the only step that appends a pipe with no value after it. Without it the
                ' line would end in slot 13's digits.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' The finished line is passed as one string, and only the returned code is kept in
                ' i. If the call raises instead of returning, i keeps its previous value and
                ' control goes to Err_Rotina with this line still in RegDirf02Tx.
                i = fGravaDirf(RegDirf02Tx)
                ' A -1 ends the whole beneficiary. The categories after this one are not
                ' attempted, and the function returns -1.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 02 - Contribui??o Previdenci?ria Oficial
        With oDrf
            ' This block has the same layout and zero rule as the income block. The identifier is
            ' RTPO or ESPO, chosen by the same chkExigSusp test.
            If .DedPrevOfic14 <> 0.0# Then
                ' All thirteen slots are overwritten before the line is built, so no value from
                ' the income line carries into this one. A block that set fewer slots would
                ' inherit the previous block's values.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 2)
                ' DedPrevOfic02 goes into slot 02, the same slot the income line used for Rend02.
                ' Example: 350.4 formats as "00000000350.40" and becomes "0000000035040".
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 2)
                ' Slot 08 gets DedPrevOfic08 through the same two-call split; only the source
                ' field differs from the income block.
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 2)
                ' DedPrevOfic13 is the last value copied. DedPrevOfic14, which opened this block,
                ' does not appear in the line.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
                ' Conversion begins only after all thirteen slots hold this block's strings, so
                ' every value passed in here comes from DedPrevOfic and none from the income line.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                ' With slot 13 converted, RegDirf02 holds only this block's values and is ready
                ' for assembly.
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' The test is equality with vbUnchecked, so both vbChecked and vbGrayed select
                ' ESPO. The checkbox is read again in each block rather than once, so the lines of
                ' one beneficiary agree only while its value stays the same during the run.
                RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPO", "ESPO")
                ' Assembly starts from the identifier just assigned, so the line begins with RTPO
                ' or ESPO, followed at once by the first pipe and slot 01.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The closing pipe here ends the line exactly as for the income line, so both have
                ' the same field count.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' This write is reached only when the income write did not return -1, or when
                ' Rend14 was zero and the income block was skipped.
                i = fGravaDirf(RegDirf02Tx)
                ' A -1 here leaves the header and any income line already written, with none of
                ' the later categories after them.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 03 - Contribui??o a Entidade de Previd?ncia Privada
        With oDrf
            ' Only DedPrevPriv14 gates this line. The identifier is RTPP or ESPP, by the same
            ' flag.
            If .DedPrevPriv14 <> 0.0# Then
                ' DedPrevPriv01 fills slot 01. Example: 75.25 formats as "00000000075.25" and
                ' becomes "0000000007525".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 2)
                ' Slot 07 takes DedPrevPriv07. Each month is formatted on its own, with no carry
                ' or running total across months.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 2)
                ' DedPrevPriv13 fills the last slot. DedPrevPriv14 gates the block but is never
                ' written.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
                ' All thirteen slots now hold this block's raw strings, and the conversion pass
                ' begins from slot 01.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                ' After this, every slot has been rebuilt from DedPrevPriv fields. Equal values in
                ' two consecutive lines each come from their own fields, not from a leftover.
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' Unchecked gives RTPP, and vbChecked or vbGrayed gives ESPP, the same rule as in
                ' the two blocks before.
                RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPP", "ESPP")
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The line ends with slot 13 and the closing pipe; nothing else follows on the
                ' same line.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' Reached only when every earlier write for this beneficiary returned something
                ' other than -1.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the dependants block and everything after it are not attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 04 - Dependentes
        With oDrf
            ' Only DedDp14 gates this line. The identifier is RTDP or ESDP, by the same flag.
            If .DedDp14 <> 0.0# Then
                ' DedDp01 fills slot 01. Example: 189.59 formats as "00000000189.59" and becomes
                ' "0000000018959".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DedDp01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DedDp02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DedDp03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DedDp04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DedDp05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DedDp06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp06, "00000000000.00", 0, 0), 2)
                ' Slot 07 gets DedDp07 through the same split. The character dropped between Left
                ' and Right is whatever Format6 placed at position 12.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DedDp07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DedDp08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DedDp09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DedDp10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DedDp11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DedDp12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp12, "00000000000.00", 0, 0), 2)
                ' DedDp13 is the last field copied into the shared slots; DedDp14 is not copied.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DedDp13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp13, "00000000000.00", 0, 0), 2)
                ' The conversion pass reads the strings just built from DedDp, one slot per line,
                ' and writes each result back into its own slot.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' Unchecked gives RTDP, and any other checkbox state gives ESDP.
                RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTDP", "ESDP")
                ' Assembly restarts from the identifier, so nothing from the preceding line's text
                ' stays in RegDirf02Tx.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The closing pipe is appended with slot 13, which completes a line with the same
                ' shape as the three before it.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' The dependants line is written after the income and both contribution lines, so
                ' in the file it follows whichever of them exist.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the alimony block and everything after it are skipped.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 05 - Pens?o Aliment?cia (judicial)
        With oDrf
            ' Only DedPensaoAl14 gates this line. The identifier is RTPA or ESPA, by the same
            ' flag.
            If .DedPensaoAl14 <> 0.0# Then
                ' DedPensaoAl01 fills slot 01. Example: 1500 formats as "00000001500.00" and
                ' becomes "0000000150000".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 2)
                ' Slot 07 gets DedPensaoAl07. As in every monthly block, a month whose field is
                ' zero still gets a full slot and is not left out of the line.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 2)
                ' DedPensaoAl13 fills the last slot, and the 14 field stays out of the line.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 2)
                ' Conversion starts only once all thirteen DedPensaoAl strings are in place.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' Unchecked gives RTPA, and vbChecked or vbGrayed gives ESPA.
                RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPA", "ESPA")
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' Slots 12 and 13 and the closing pipe end the line.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' Written only after each of the five earlier categories either wrote without a -1
                ' or was skipped by its zero gate.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the withheld tax line and all later categories are not attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 06- Imposto sobre a Renda Retido na Fonte
        With oDrf
            ' Only IR14 gates this line. Its RT and ES identifiers differ in length; see the
            ' selection below.
            If .IR14 <> 0.0# Then
                ' IR01 fills slot 01. Example: 123.45 formats as "00000000123.45" and becomes
                ' "0000000012345".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.IR01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.IR02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.IR03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.IR04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.IR05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.IR06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR06, "00000000000.00", 0, 0), 2)
                ' Slot 07 takes IR07 through the same split as every other month.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.IR07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.IR08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.IR09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.IR10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.IR11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.IR12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR12, "00000000000.00", 0, 0), 2)
                ' IR13 is the last field copied. IR14 gates the block and is not written.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.IR13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR13, "00000000000.00", 0, 0), 2)
                ' The conversion pass begins over the IR strings, and each result replaces its own
                ' slot.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                ' Converting slot 13 ends the pass, and the shared slots now hold IR values only.
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' This pair does not follow the pattern of the others. RTIRF has five letters and
                ' ESIR has four, so the ES identifier cannot be derived from the RT one by
                ' swapping the prefix.
                RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTIRF", "ESIR")
                ' For the same thirteen values, the RTIRF line is one character longer than the
                ' ESIR line. The pipes and value positions after the identifier are the same.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The closing pipe after slot 13 completes the withheld tax line.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' This is the last line whose identifier depends on chkExigSusp; every line after
                ' it uses a fixed identifier.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 none of the exempt-income lines below are attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 07 - Rendimentos Isentos de Aposentadoria Idade 65 anos
        With oDrf
            ' This total is also among those tested before the header, and its line is written
            ' here when it is non-zero.
            If .ParcIsentaAposent14 <> 0.0# Then
                ' ParcIsentaAposent01 fills slot 01. Example: 1787.77 formats as "00000001787.77"
                ' and becomes "0000000178777".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 2)
                ' Slot 07 gets ParcIsentaAposent07 through the same split.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 2)
                ' ParcIsentaAposent13 fills the last slot; the 14 field is used only in the gate.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 2)
                ' The conversion pass is the same as in the blocks above; only the identifier that
                ' follows is handled differently.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' The exempt lines from here to RIBMR use a fixed identifier. chkExigSusp is not
                ' consulted, so the same identifier is written whichever way it is set.
                RegDirf02Tx = "RIP65"
                ' Because RIP65 is fixed, a run with chkExigSusp checked can write an ESRT line
                ' above and an RIP65 line here for the same beneficiary.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The closing pipe after slot 13 gives this line the same field layout as the RT
                ' and ES lines.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' Written only after the six flag-dependent categories have all been handled
                ' without a -1.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the remaining exempt categories and the single-value lines are not
                ' attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 08 - Di?rias e Ajudas de Custo
        With oDrf
            ' Gated only by DiariasAjudaCusto14. The identifier is fixed as RIDAC.
            If .DiariasAjudaCusto14 <> 0.0# Then
                ' DiariasAjudaCusto01 fills slot 01. Example: 640 formats as "00000000640.00" and
                ' becomes "0000000064000".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 2)
                ' Slot 07 gets DiariasAjudaCusto07. All thirteen slots are overwritten, so no
                ' RIP65 value carries into this line.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 2)
                ' DiariasAjudaCusto13 fills the last slot.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 2)
                ' Conversion of the DiariasAjudaCusto strings starts here, one slot per line.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' The fixed identifier replaces the whole previous text, so the RIP65 line built
                ' before cannot leak into this one.
                RegDirf02Tx = "RIDAC"
                ' Assembly appends slots 01 to 03 to the fixed RIDAC identifier.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' Slots 12 and 13 and the closing pipe end the line.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' The RIDAC line is written after RIP65 when both exist.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the lines from RIIRP onward are not attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 09 - Indeniza??es de Rescis?o de Contrato de Trabalho
        With oDrf
            ' Gated only by IndenRescContrTrab14. The identifier is fixed as RIIRP.
            If .IndenRescContrTrab14 <> 0.0# Then
                ' IndenRescContrTrab01 fills slot 01. Example: 9000.1 formats as "00000009000.10"
                ' and becomes "0000000900010".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 2)
                ' Slot 07 gets IndenRescContrTrab07 through the same split.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 2)
                ' IndenRescContrTrab13 fills the last slot, and the 14 field stays out of the
                ' line.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' RIIRP is fixed, and chkExigSusp is not read in this block.
                RegDirf02Tx = "RIIRP"
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The closing pipe after slot 13 ends the RIIRP line.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' Reached only when every earlier write returned something other than -1.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the lines from RIAP onward are not attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 10 - Abono Pecuni?rio
        With oDrf
            ' Gated only by AbonoPecuniario14. The identifier is fixed as RIAP.
            If .AbonoPecuniario14 <> 0.0# Then
                ' AbonoPecuniario01 fills slot 01. Example: 1333.33 formats as "00000001333.33"
                ' and becomes "0000000133333".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 2)
                ' Slot 07 gets AbonoPecuniario07 through the same split.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 2)
                ' AbonoPecuniario13 fills the last slot.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' RIAP has four letters where its neighbours have five, so for equal values the
                ' line is one character shorter. The fields after the identifier sit in the same
                ' order.
                RegDirf02Tx = "RIAP"
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The closing pipe after slot 13 ends the RIAP line.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' Written after RIIRP when both exist.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the lines from RIMOG onward are not attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 11 - Pens?o, proventos de aposentadoria ou reforma por mol?stia ou acidente em servi?o
        With oDrf
            ' Gated only by PensaoAposRefor14. The identifier is fixed as RIMOG.
            If .PensaoAposRefor14 <> 0.0# Then
                ' PensaoAposRefor01 fills slot 01. Example: 2100.5 formats as "00000002100.50" and
                ' becomes "0000000210050".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 2)
                ' PensaoAposRefor13 fills the last slot; the 14 field is not written.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' RIMOG is fixed, whatever chkExigSusp holds.
                RegDirf02Tx = "RIMOG"
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The closing pipe after slot 13 ends the RIMOG line.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' Written after RIAP when both exist.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the lines from RIVC onward are not attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 12 - Volunt?rio da Fifa
        With oDrf
            ' Gated only by VoluntarioFifa14. The identifier is fixed as RIVC.
            If .VoluntarioFifa14 <> 0.0# Then
                ' Slot 01 takes this block's 01 field. Example: 45 formats as "00000000045.00" and
                ' becomes "0000000004500".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 2)
                ' This block's 13 field fills the last slot.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' RIVC has four letters, like RIAP, and is fixed.
                RegDirf02Tx = "RIVC"
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' The closing pipe after slot 13 ends the RIVC line.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' Written after RIMOG when both exist.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the RIBMR line and the single-value lines are not attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 13 - M?dico Residente ou em Treinamento (Lei 12.514/011)
        With oDrf
            ' Gated only by MedicoResidente14. The identifier is fixed as RIBMR. This is the last
            ' monthly block before the single-value lines.
            If .MedicoResidente14 <> 0.0# Then
                ' MedicoResidente01 fills slot 01. Example: 2976.26 formats as "00000002976.26"
                ' and becomes "0000000297626".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.MedicoResidente01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.MedicoResidente02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.MedicoResidente03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.MedicoResidente04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.MedicoResidente05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.MedicoResidente06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.MedicoResidente07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.MedicoResidente08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.MedicoResidente09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.MedicoResidente10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.MedicoResidente11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.MedicoResidente12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente12, "00000000000.00", 0, 0), 2)
                ' MedicoResidente13 is the last month field copied in the function; after this,
                ' only slot 01 changes.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                RegDirf02.Dir02Rend02 = fFmtVlr13x2(RegDirf02.Dir02Rend02)
                RegDirf02.Dir02Rend03 = fFmtVlr13x2(RegDirf02.Dir02Rend03)
                RegDirf02.Dir02Rend04 = fFmtVlr13x2(RegDirf02.Dir02Rend04)
                RegDirf02.Dir02Rend05 = fFmtVlr13x2(RegDirf02.Dir02Rend05)
                RegDirf02.Dir02Rend06 = fFmtVlr13x2(RegDirf02.Dir02Rend06)
                RegDirf02.Dir02Rend07 = fFmtVlr13x2(RegDirf02.Dir02Rend07)
                RegDirf02.Dir02Rend08 = fFmtVlr13x2(RegDirf02.Dir02Rend08)
                RegDirf02.Dir02Rend09 = fFmtVlr13x2(RegDirf02.Dir02Rend09)
                RegDirf02.Dir02Rend10 = fFmtVlr13x2(RegDirf02.Dir02Rend10)
                RegDirf02.Dir02Rend11 = fFmtVlr13x2(RegDirf02.Dir02Rend11)
                RegDirf02.Dir02Rend12 = fFmtVlr13x2(RegDirf02.Dir02Rend12)
                RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
                ' RIBMR is the last fixed identifier on a thirteen-slot line.
                RegDirf02Tx = "RIBMR"
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                ' This closing pipe ends the last thirteen-slot line of the function.
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' When present, RIBMR follows every other monthly line for the beneficiary.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 none of the three single-value lines are attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 80 - Lucros e Dividendos recebidos por S?cios Pessoa Jur?dica (Ano Base de 1996)
        With oDrf
            ' The three single-value lines are written in code order: RIL96, then RIPTS, then RIO.
            ' That is after all thirteen monthly blocks, whatever the numbers 80, 15 and 81 in the
            ' headings suggest.
            If .LucrosDividPagos1996 <> 0.0# Then
                ' This line carries a single value. Only Dir02Rend01 is overwritten, and slots 02
                ' to 13 still hold the last monthly block's values. They are not used here, so the
                ' line is just "RIL96|value|".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
                ' Example: LucrosDividPagos1996 = 15000 formats as "00000015000.00", and the split
                ' gives "0000001500000", which is the string this call receives.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                ' With one value, the line has two pipes instead of fourteen, and the identifier
                ' does not depend on chkExigSusp.
                RegDirf02Tx = "RIL96" & "|" & RegDirf02.Dir02Rend01 & "|"
                ' The first single-value write follows every monthly line for the beneficiary.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 neither RIPTS nor RIO is attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 15 - Valor Pago ao Titular ou S?cio de Empresa de Pequeno Porte - EPP
        With oDrf
            ' This is a single value with no month fields, written as "RIPTS|value|". Only
            ' Dir02Rend01 is refreshed.
            If .VlrPagTitualSocioEPP <> 0.0# Then
                ' VlrPagTitualSocioEPP is read directly, with no 01 to 13 fields behind it.
                ' Example: 60000 formats as "00000060000.00" and becomes "0000006000000".
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
                ' Only slot 01 is converted; slots 02 to 13 stay as the last monthly block set
                ' them.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                ' The line is built from a literal and slot 01 alone, so the previous line's text
                ' is fully replaced.
                RegDirf02Tx = "RIPTS" & "|" & RegDirf02.Dir02Rend01 & "|"
                ' Written after RIL96 when both exist.
                i = fGravaDirf(RegDirf02Tx)
                ' On -1 the RIO line is not attempted.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' 81 - Outros Rendimentos Isentos
        With oDrf
            ' Here the gate and the written value are the same field, unlike the monthly blocks,
            ' where the 14 field only decides whether the line exists. The identifier is fixed as
            ' RIO.
            If .OutrRendIsentos14 <> 0.0# Then
                ' OutrRendIsentos14 itself is written as the one value, with no monthly breakdown.
                ' The line has a third field holding the description.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
                ' Only slot 01 is converted, as in the two single-value lines above.
                RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                ' The description is cut to 60 characters as it stands and does not go through the
                ' fElimEsp pass used for the beneficiary name.
                RegDirf02Tx = "RIO" & "|" & RegDirf02.Dir02Rend01 & "|" & Strings.Left(oDrf.OutrRendIsentosDenom, 60) & "|"
                ' This is the last write the function makes. Example: a value of 250 and a
                ' description "ABC" give a line that starts "RIO|", then the converted value, then
                ' "|ABC|".
                i = fGravaDirf(RegDirf02Tx)
                ' A -1 from this last write still makes the function return -1, even though every
                ' other line for the beneficiary was written.
                If i = -1 Then fGeraReg2 = -1 : Exit Function
            End If
        End With

        ' Reached only when no write returned -1. Categories whose gate value was zero simply have
        ' no line.
        fGeraReg2 = 0
        ' Without this exit, a successful run would fall into Err_Rotina and run the handler code
        ' with no error raised, and it could end by replacing the 0 just set with -1.
        Exit Function
' One handler serves every statement above, including the header, each conversion and each write.
' The message names the branch and the beneficiary but not the category being built.
Err_Rotina:
        ' filialCGCCompleto and oDrf.NroMatrExterno are passed to the handler so the message
        ' identifies the branch and beneficiary that failed.
        j = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrf.NroMatrExterno)
        ' Code 4 uses Resume to run the failing statement again, so an error that keeps recurring
        ' comes back through the handler each time. Code 5 uses Resume Next to skip the failing
        ' statement, and whatever it was assigning keeps its previous value, such as a month slot
        ' left from an earlier block. Any other code falls through to return -1.
        Select Case j
            ' With code 4, Resume returns to the exact statement that raised. For a failed
            ' fGravaDirf call, the same RegDirf02Tx is sent again.
            Case 4
                ' If the retried statement then succeeds, the function carries on from there, and
                ' later lines are built and written normally.
                Resume
            ' Example: if the RIDAC write raises and code 5 comes back, execution continues at the
            ' If i = -1 test with i still holding the previous write's result. A previous success
            ' then lets the run go on to RIIRP.
            Case 5
                ' For an error in a slot assignment, Resume Next moves to the next statement, so
                ' the line is still assembled and written with that slot unchanged.
                Resume Next
        End Select
        ' Reached for any handler code other than 4 or 5. The caller sees the same -1 as for a
        ' failed write.
        fGeraReg2 = -1

    End Function


End Class
