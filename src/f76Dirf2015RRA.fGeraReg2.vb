Imports CR77DirfPrg.ModuloDirf
Imports VB = Microsoft.VisualBasic
Imports VB6 = VBLibrary.VB6Methods
Imports VBRUN = VBLibrary.VBRUN
Imports VBLibrary

Partial Class f76Dirf2015RRA
    Inherits VB6Form

    ''' <summary>
    ''' Writes the lines for the beneficiary held in oDrf. It returns 0 when it finishes, and also
    ''' when it skips the beneficiary or finds nothing to write. It returns -1 when the error
    ''' handler gives up. RegDirf02 and RegDirf02Tx are shared and reused for every line. Each block
    ''' overwrites the fields it writes before calling fGravaDirf. The blocks run in a fixed order,
    ''' and that order is the order of the lines in the output.
    ''' </summary>
    Private Function fGeraReg2() As Short

        ' The handler covers every statement below, including the formatting calls and each
        ' fGravaDirf call. An error in one block stops the blocks after it, unless CR_TrataErros
        ' chooses to resume.
        On Error GoTo TrataErro

        ' iRet is the only local the blocks use. Every fGravaDirf call overwrites it, and each
        ' test of it comes right after the call that set it, so no test ever reads a value left by
        ' an earlier block.
        Dim iRet As Short

        ' This exit writes nothing and returns 0, the same value as a full run. The caller cannot
        ' tell a skipped beneficiary from one that was written.
        If (opSitEst(3).Value) And (vtSitEst(oDrf.NroFilial) = "E") Then
            ' Leaving here without assigning fGeraReg2 returns the Short default of 0, which is
            ' why this skip looks like success. VB's And does not short-circuit, so
            ' vtSitEst(oDrf.NroFilial) is evaluated even when opSitEst(3) is off. Any error it
            ' raises reaches the handler before a line is written, whichever option is selected.
            Exit Function
        End If

        ' The identification line is written when any of these totals is nonzero, so it comes
        ' before every other line written for the beneficiary.
        If oDrf.Rend14 <> 0 Or oDrf.DedPrevOfic14 <> 0 Or oDrf.DedPrevPriv14 <> 0 Or oDrf.DedDp14 <> 0 Or oDrf.DedPensaoAl14 <> 0 Or oDrf.IR14 <> 0 Or oDrf.ParcIsentaAposent14 <> 0 Or oDrf.DiariasAjudaCusto14 <> 0 Or oDrf.IndenRescContrTrab14 <> 0 Or oDrf.AbonoPecuniario14 <> 0 Or oDrf.PensaoAposRefor14 <> 0 Or oDrf.VoluntarioFifa14 <> 0 Or oDrf.MedicoResidente14 <> 0 Or oDrf.LucrosDividPagos1996 <> 0 Or oDrf.VlrPagTitualSocioEPP <> 0 Or oDrf.OutrRendIsentos14 <> 0 Then

            ' Only the exact value 1 selects the BPFDEC form. The values 0 and 2, and any other
            ' value, take the BPJDEC branch with the 150-character limit. For example, a name of
            ' 80 characters after fElimEsp is cut to 60 when TipoPessoa is 1 and is kept whole
            ' otherwise.
            If oDrf.TipoPessoa = 1 Then
                ' The 60- and 150-character limits apply to the text returned by fElimEsp. The
                ' line for TipoPessoa = 1 ends with "||", one empty field more than the line for
                ' any other TipoPessoa.
                RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 60) & "||"
            Else
                ' Identificacao goes between its pipes as it stands, with no trimming, padding or
                ' length limit, so its length passes straight into the line. This branch closes
                ' with a single pipe after the name.
                RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 150) & "|"
            End If

            ' iRet is used only to detect -1. Any other value returned by fGravaDirf is
            ' ignored.
            iRet = fGravaDirf(RegDirf02Tx)
            ' Here and in every block below, only -1 counts as a failure, and any other result
            ' lets the next block run. A failure on this first line reaches the handler before any
            ' value line is built.
            If iRet = -1 Then
                ' A -1 from fGravaDirf jumps to TrataErro without raising a runtime error, so
                ' Err.Number is 0 when CR_TrataErros is called on this path. Lines written by
                ' earlier calls stay in the output.
                GoTo TrataErro
            End If
        End If

         
        ' Rend14 alone decides whether this line is written. When it is zero, no RTRT or ESRT line
        ' appears, even if some monthly values are nonzero.
        If oDrf.Rend14 <> 0 Then
            ' Each monthly value is formatted twice with the same mask, once for the Left part and
            ' once for the Right part. Both calls see the same number, so the two halves come from
            ' one formatted text. Only oDrf is in the With, so RegDirf02 is named in full.
            With oDrf
                ' The mask gives 11 integer digits, a separator and 2 decimals, 14 characters in
                ' all. Taking the first 11 and the last 2 drops the separator, whatever character
                ' the locale uses for it. For example, 1234.5 formats as "00000001234.50" and
                ' becomes "0000000123450", which is 13 digits with two implied decimals. If the
                ' formatted text is longer than 14 characters, as with a value of 100,000,000,000
                ' or more, Left keeps only the leading 11 characters. A digit in the middle is
                ' then lost without any error.
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.Rend01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend01, "00000000000.00", 0, 0), 2)
                ' A zero month is still written. 0 formats as "00000000000.00" and becomes
                ' "0000000000000", thirteen zeros, so a line whose total is nonzero has all
                ' thirteen fields filled.
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.Rend02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend02, "00000000000.00", 0, 0), 2)
                ' Rounding happens in the mask, before the split. 1234.567 formats as
                ' "00000001234.57", and the field becomes "0000000123457". The third decimal never
                ' reaches fFmtVlr13x2.
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.Rend03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend03, "00000000000.00", 0, 0), 2)
                ' The largest value that fits the 14-character text is 99999999999.99. It formats
                ' as "99999999999.99" and becomes "9999999999999". One cent more needs a twelfth
                ' integer digit and runs into the Left truncation described above.
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.Rend04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.Rend05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.Rend06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.Rend07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.Rend08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.Rend09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.Rend10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.Rend11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.Rend12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend12, "00000000000.00", 0, 0), 2)
                ' Rend13 fills the thirteenth field, after the twelve numbered months. Rend14 is
                ' read only by the gate above and is never placed in the line.
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.Rend13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.Rend13, "00000000000.00", 0, 0), 2)
            End With
            ' fFmtVlr13x2 receives the 13-digit string built above, not the number. Changing the
            ' mask or the Left/Right split therefore changes what it is given in every block of
            ' this function.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Each call reads a field and writes its result back into the same field, so these
            ' calls must come after the With block. If they ran before it, they would reformat
            ' what the previous block left in RegDirf02, the With block would then overwrite that,
            ' and the line would carry the raw 13-digit text.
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

            ' chkExigSusp changes only the record code: unchecked gives RTRT and checked gives
            ' ESRT. The thirteen values are the same either way. Each line is the code, then
            ' thirteen pipe-separated values, then a closing pipe. Fields 01 to 13 are written;
            ' the 14 field is only tested.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTRT", "ESRT") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' The line is built in pieces. The first statement holds the code and fields 01 to 03,
            ' and each += appends two more fields, each with its leading pipe. Every field after
            ' the code is preceded by exactly one pipe.
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            ' Only this last piece adds the closing pipe. There is one pipe after the code, twelve
            ' between the thirteen values and one at the end, fourteen in all. RTRT|a|b|...|m|
            ' therefore splits on "|" into fifteen pieces, and the last piece is empty.
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' RegDirf02Tx keeps this text after the call until the next block that runs replaces
            ' it. If this is the last block to run, the text is still in the shared field when the
            ' function returns.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                ' An RTRT failure leaves the identification line in the output with no value line
                ' after it. The blocks after this one are skipped, and the function returns -1,
                ' unless CR_TrataErros returns 4 or 5.
                GoTo TrataErro
            End If
        End If



        ' DedPrevOfic14 alone gates this line. The code is RTPO when chkExigSusp is unchecked and
        ' ESPO when it is checked.
        If oDrf.DedPrevOfic14 <> 0 Then
            ' This block repeats the RTRT block with the DedPrevOfic members. The mask, the
            ' 11-and-2 split and the field count are written out again in each block, so a change
            ' to the number format must be made in every block to keep the lines consistent.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 2)
                ' As in every block, the thirteenth field comes from the 13 member, and the 14
                ' member only decides whether the block runs. The total is never compared with the
                ' months. Months that sum to 500.00 under a total of 0 write nothing, and a total
                ' of 500.00 over thirteen zero months writes thirteen zero fields.
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
            End With
            ' All thirteen fields are rebuilt here, so no value from the RTRT block reaches this
            ' line.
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

            ' Any checkbox value other than vbUnchecked, such as grayed, gives the ES code.
            ' chkExigSusp is read again in each block rather than once, so each line takes the
            ' state the control has when that line is built.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPO", "ESPO") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' If this write fails after RTRT succeeded, the output keeps the identification and
            ' RTRT lines. Unless the handler resumes, nothing more is written for this
            ' beneficiary.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If
        End If


        ' DedPrevPriv14 alone gates this line. The code is RTPP when chkExigSusp is unchecked and
        ' ESPP when it is checked.
        If oDrf.DedPrevPriv14 <> 0 Then
            ' If CR_TrataErros returns 5 for an error raised in one of these assignments, Resume
            ' Next skips that assignment. The field then keeps the text left by the last block
            ' that ran. That text, already formatted once, passes through fFmtVlr13x2 a second
            ' time and is written on this line.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
            End With
            ' The thirteen fFmtVlr13x2 calls do not depend on one another. Their order matters
            ' only relative to the With block above and the concatenation below.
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

            ' RTPP and ESPP both have four characters, so the length of the code part does not
            ' change with the mode.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPP", "ESPP") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"


            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If

        ' DedDp14 alone gates this line. The code is RTDP when chkExigSusp is unchecked and ESDP
        ' when it is checked.
        If oDrf.DedDp14 <> 0 Then
            ' A nonzero DedDp14 writes this block even when Rend14 is zero and no RTRT line
            ' exists. The output can therefore hold RTDP without RTRT for the same beneficiary.
            ' The identification line is attempted before it whenever this block runs.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.DedDp01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.DedDp02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.DedDp03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.DedDp04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.DedDp05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.DedDp06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.DedDp07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.DedDp08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.DedDp09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.DedDp10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.DedDp11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.DedDp12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.DedDp13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedDp13, "00000000000.00", 0, 0), 2)
            End With
            ' fFmtVlr13x2 is called once for each field written. A beneficiary with all sixteen
            ' tested values nonzero takes 13 × 13 + 3 = 172 calls: thirteen for each of the
            ' thirteen monthly blocks and one for each single-value block. That is twice as many
            ' Format6 calls, and seventeen fGravaDirf calls counting the identification line.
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

            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTDP", "ESDP") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If


        ' DedPensaoAl14 alone gates this line. The code is RTPA when chkExigSusp is unchecked and
        ' ESPA when it is checked.
        If oDrf.DedPensaoAl14 <> 0 Then
            ' The blocks follow the same order as the sixteen fields tested for the identification
            ' line, from Rend14 through OutrRendIsentos14. Each field in that test therefore has
            ' exactly one block here, and any nonzero field writes both the identification line
            ' and its own line.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 2)
            End With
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

            ' Because the code is chosen line by line, switching the checkbox changes six codes,
            ' RTRT through RTIRF. The identification line and the other ten value lines are
            ' written the same either way.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"


            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If


        End If

        ' IR14 alone gates this line. It is the last of the six blocks whose code depends on
        ' chkExigSusp.
        If oDrf.IR14 <> 0 Then
            ' IR01 to IR13 use the same 13-digit conversion as the deduction blocks. A month
            ' holding 0.004 rounds to 0.00 in the mask and is written as thirteen zeros.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.IR01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.IR02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.IR03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.IR04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.IR05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.IR06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.IR07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.IR08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.IR09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.IR10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.IR11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.IR12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.IR13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IR13, "00000000000.00", 0, 0), 2)
            End With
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

            ' The unchecked code is the five-character RTIRF, while the checked code is the
            ' four-character ESIR. In the other pairs both codes have the same length.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTIRF", "ESIR") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' The pieces appended after the code are the same in both modes. The shorter ESIR code
            ' only moves the rest of the line one character to the left compared with RTIRF.
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If


        ' From here on, each block uses one fixed code that does not depend on chkExigSusp: RIP65,
        ' RIDAC, RIIRP, RIAP, RIMOG, RIVC and RIBMR, in that order. Each is written only when its
        ' own 14 total is nonzero. Each of them is also part of the test that writes the
        ' identification line.
        If oDrf.ParcIsentaAposent14 <> 0 Then
            ' ParcIsentaAposent01 to ParcIsentaAposent13 are converted exactly like the monthly
            ' values above. For example, 2500 formats as "00000002500.00" and becomes
            ' "0000000250000" before fFmtVlr13x2.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 2)
            End With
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

            'Alterado em 14.08.2014 OS 6762/14
            RegDirf02Tx = "RIP65|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If

        ' DiariasAjudaCusto14 alone gates the RIDAC line.
        If oDrf.DiariasAjudaCusto14 <> 0 Then
            ' DiariasAjudaCusto does not depend on Rend. A beneficiary whose only nonzero total is
            ' this one gets the identification line followed directly by RIDAC.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 2)
            End With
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


            RegDirf02Tx = "RIDAC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If


        ' IndenRescContrTrab14 alone gates the RIIRP line.
        If oDrf.IndenRescContrTrab14 <> 0 Then
            ' Months left at zero inside a nonzero total are written as zero fields. If
            ' IndenRescContrTrab05 is 1000, the total is 1000 and every other month is 0, the line
            ' carries twelve zero fields, and field 05 is "0000000100000" before fFmtVlr13x2.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 2)
            End With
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


            RegDirf02Tx = "RIIRP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' A -1 here keeps the lines already written, through RIDAC if those blocks ran. The
            ' blocks from RIAP on are not reached on this path.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If

        ' AbonoPecuniario14 alone gates the RIAP line.
        If oDrf.AbonoPecuniario14 <> 0 Then
            ' This block writes the same values whether or not chkExigSusp is checked. When it is
            ' checked, the output puts ES lines from the earlier blocks alongside RI lines from
            ' this one.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 2)
            End With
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

            RegDirf02Tx = "RIAP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"


            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If


        End If


        ' PensaoAposRefor14 alone gates the RIMOG line.
        If oDrf.PensaoAposRefor14 <> 0 Then
            ' PensaoAposRefor14 is tested on its own. Whether RIP65, which is built from
            ' ParcIsentaAposent, was written has no effect here.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 2)
            End With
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


            RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If


        End If

        ' VoluntarioFifa14 alone gates the RIVC line.
        If oDrf.VoluntarioFifa14 <> 0 Then
            ' VoluntarioFifa01 to VoluntarioFifa13 go through the same conversion. For example,
            ' 99.9 formats as "00000000099.90" and becomes "0000000009990".
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 2)
            End With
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


            RegDirf02Tx = "RIVC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"


            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If


        End If


        ' MedicoResidente14 alone gates the RIBMR line.
        If oDrf.MedicoResidente14 <> 0 Then
            ' RIBMR is the last block with thirteen values. After it, Dir02Rend02 to Dir02Rend13
            ' hold the MedicoResidente values if this block ran, and otherwise those of the last
            ' thirteen-value block that did.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.MedicoResidente01, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6.Format6(.MedicoResidente02, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6.Format6(.MedicoResidente03, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6.Format6(.MedicoResidente04, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6.Format6(.MedicoResidente05, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6.Format6(.MedicoResidente06, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6.Format6(.MedicoResidente07, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6.Format6(.MedicoResidente08, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6.Format6(.MedicoResidente09, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6.Format6(.MedicoResidente10, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6.Format6(.MedicoResidente11, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6.Format6(.MedicoResidente12, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 2)
            End With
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


            RegDirf02Tx = "RIBMR|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx += "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"


            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If


        ' RIL96 carries one yearly value rather than thirteen months, and its own field is the
        ' gate. Only Dir02Rend01 is refreshed, so Dir02Rend02 to Dir02Rend13 keep the values left
        ' by the previous block. That causes no harm while this line writes only Dir02Rend01.
        If oDrf.LucrosDividPagos1996 <> 0 Then


            ' The With covers a single statement here and only lets .LucrosDividPagos1996 be
            ' written without the oDrf prefix. The amount is a single value, so 350.75 formats as
            ' "00000000350.75" and becomes "0000000035075" before fFmtVlr13x2.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
            End With
            ' Dir02Rend01 is passed through fFmtVlr13x2 here in the same way as the monthly values
            ' above.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' The line has just two pipes, one after the code and one at the end, as in RIL96|x|
            ' where x is the fFmtVlr13x2 result. Fields 02 to 13 are not concatenated, even though
            ' RegDirf02 still holds them.
            RegDirf02Tx = "RIL96" & "|" & RegDirf02.Dir02Rend01 & "|"


            ' A failure here keeps every earlier line in the output, including all the
            ' thirteen-value lines written for this beneficiary.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If

        ' RIPTS follows the same rule as RIL96: a single value gated by itself. Only Dir02Rend01
        ' is rebuilt and written.
        If oDrf.VlrPagTitualSocioEPP <> 0 Then

            ' VlrPagTitualSocioEPP is read as one amount for the whole year, like
            ' LucrosDividPagos1996. No monthly members and no 14 total are involved in this block.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
            End With
            ' Only Dir02Rend01 is rebuilt. It replaces the RIL96 value if that block ran just
            ' before.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' This line has the same two-pipe shape as RIL96: the code, the converted value and a
            ' closing pipe.
            RegDirf02Tx = "RIPTS" & "|" & RegDirf02.Dir02Rend01 & "|"


            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If

        ' RIO writes the yearly total OutrRendIsentos14 as its only value, followed by
        ' OutrRendIsentosDenom cut to 60 characters. The description is only truncated, so a "|"
        ' inside it would add an extra field to the line.
        If oDrf.OutrRendIsentos14 <> 0 Then

            ' The 14 member is both the gate and the written value here. A total of 1200 formats
            ' as "00000001200.00" and becomes "0000000120000" before fFmtVlr13x2.
            With oDrf
                RegDirf02.Dir02Rend01 = VB.Left(VB6.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) & VB.Right(VB6.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
            End With
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' Unlike the beneficiary name, the description does not go through fElimEsp or ByVal6
            ' before truncation.
            RegDirf02Tx = "RIO|" & RegDirf02.Dir02Rend01 & "|" & VB.Left(oDrf.OutrRendIsentosDenom, 60) & "|"


            ' This is the last write. When it succeeds, control goes on to Return 0 below.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                GoTo TrataErro
            End If

        End If

        ' This is also reached when every total is zero. In that case no line is written for the
        ' beneficiary.
        Return 0

' This handler is reached in two ways: runtime errors through On Error, and -1 results from
' fGravaDirf through GoTo. CR_TrataErros returning 4 retries the failing statement with Resume.
' Returning 5 continues after it with Resume Next. Any other value ends the function with -1.
TrataErro:

        ' ErrCol receives the action code from CR_TrataErros, and the third argument is always 0.
        ' On the GoTo path from a -1 write no runtime error is pending, so the text from
        ' ErrorToString() carries no error detail either.
        Dim ErrCol As Short
        ' The context text carries filialCGCCompleto and oDrf.NroMatrExterno, so the message names
        ' the branch and the beneficiary being written.
        ErrCol = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & CStr(oDrf.NroMatrExterno))
        ' Only 4 and 5 have a Case. Any other result, including 0 or a negative value, leaves the
        ' Select and reaches the -1 assignment below.
        Select Case ErrCol
            Case 4
                ' This retries the statement that raised the error. It repeats for as long as
                ' CR_TrataErros keeps returning 4.
                Resume
            Case 5
                ' This skips the failing statement and continues with the next one. Lines already
                ' written stay, and the function can still return 0.
                Resume Next
        End Select

        ' -1 is the only failure value this function returns. Both the skipped-branch exit and a
        ' complete run return 0.
        fGeraReg2 = -1

        ' The caller receives the same -1 whichever block failed, so the result does not show how
        ' many lines were written for this beneficiary before the failure.
        Exit Function

    End Function


End Class
