Imports VBLibrary

Partial Friend Class f76Dirf2012ES
	Inherits VB6Form

    ''' <summary>
    ''' Writes the lines for the beneficiary currently loaded in oDrf. Returns 0 when all lines were
    ''' written or the beneficiary was skipped. Returns -1 as soon as one write fails or an error is
    ''' not resumed. RegDirf02 and RegDirf02Tx are not local and are overwritten on every call.
    ''' </summary>
    Private Function fGeraReg2() As Short
        ' Holds the action code returned by CR_TrataErros and is used only in the handler.
        Dim d As Short
        ' The handler also covers the branch filter, so a failing vtSitEst index ends in TrataErro
        ' instead of leaving the function.
        On Error GoTo TrataErro

        ' And evaluates both operands, so vtSitEst is indexed with oDrf.NroFilial even when option
        ' 3 is not selected. A skipped beneficiary leaves with the default result 0, so the caller
        ' sees success while no line at all is written for it.
        If opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E" Then Exit Function

        ' TipoPessoa 1 gets the BPFDEC line, with the name cut to 60 characters and one extra
        ' empty field before the closing pipe. Every other value gets BPJDEC, with up to 150
        ' characters.
        If oDrf.TipoPessoa = 1 Then
            ' The cut applies to the text returned by fElimEsp, so the 60-character limit counts
            ' what is left after that call.
            RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 60) & "||"
        Else
            ' Any TipoPessoa other than 1 lands here, including 0 or an unset value. The name
            ' limit is 150 characters, and the line ends right after the name field, so this line
            ' has one pipe fewer than the BPFDEC form. Identificacao is inserted as it stands in
            ' both branches, with no trimming and no length cut. For example, a name whose
            ' fElimEsp result is 180 characters long is written as its first 150 characters.
            RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 150) & "|"
        End If

        ' Stopping here guarantees that no value line is ever written without the identification
        ' line before it.
        If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        ' A group is written only when its member 14 is non-zero. Members 01 to 13 are not
        ' checked, so non-zero months under a zero member 14 produce no line, and member 14 itself
        ' is never written in the monthly groups. Groups are written in the order of these If
        ' blocks, which fixes the order of lines for each beneficiary.
        If oDrf.Rend14 <> 0 Then
            ' With only shortens the member access, and all thirteen reads below come from the
            ' same oDrf instance. The cut works by position, not by searching for a separator.
            ' Whatever decimal character Format6 produces is therefore dropped the same way, as
            ' long as the text is eleven digits, one separator and two decimals.
            With oDrf
                ' Left 11 plus Right 2 keeps the first eleven and last two characters of the
                ' formatted text and drops whatever lies between. For a 14-character result such
                ' as 00000001234.50 that is the decimal separator, so 1234.5 becomes
                ' 0000000123450: thirteen digits with two implied decimals.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 2)
                ' Worked example for a zero month: Rend02 = 0 formats to 00000000000.00. Left 11
                ' gives eleven zeros and Right 2 gives 00, so the field becomes 0000000000000.
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 2)
                ' Worked example: Rend03 = 98765.43 formats to 00000098765.43. Left 11 is
                ' 00000098765 and Right 2 is 43, which gives 0000009876543.
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 2)
                ' Both Format6 calls on a line use the same member and pattern, so the Left and
                ' Right halves come from the same text. Changing the pattern in one call and not
                ' the other would join pieces of two different layouts.
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 2)
                ' Field and member suffixes must match by hand, because the join below places each
                ' field by its name and not by any index.
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 2)
                ' Month 12 fills the last of the twelve numbered months. Member 13 is filled next,
                ' and member 14 is read only by the gate.
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 2)
                ' Member 13 is filled like the others. Each monthly line always carries thirteen
                ' values, zero or not, once its gate passes.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 2)
            End With

            ' This second pass receives the separator-free thirteen-character text built above.
            ' Swapping the two passes would hand it the raw formatted text instead.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' fFmtVlr13x2 takes the field text, and its return value replaces that text in place.
            ' After this line Dir02Rend01 no longer holds the raw cut text.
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
            ' After this call all thirteen fields hold the text the join uses. Nothing else
            ' changes them before the write.
            RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

            ' chkExigSusp.Value 0 selects the RT tag. Any other value selects the ES tag, not only
            ' the checked state. The line holds the tag and thirteen values, each followed by a
            ' pipe.
            RegDirf02Tx = CStr(IIf(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTRT", "ESRT")) & "|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            ' Each continuation statement adds a separator and then two fields. After this one the
            ' text reads tag|01|02|03|04|05, still without a closing pipe.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            ' Adds fields 06 and 07, each preceded by a pipe. At this point the number of pipes
            ' equals the number of value fields.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            ' Adds fields 08 and 09. The order of these appends is the column order of the output
            ' line, so swapping two statements would swap months in the file.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            ' Adds fields 10 and 11. Only the final statement adds the closing pipe after field
            ' 13.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            ' The trailing pipe closes the thirteenth field. Every monthly line ends this way, so
            ' each has fourteen pipe-terminated fields counting the tag.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failed write stops at once. Lines already passed to fGravaDirf for this
            ' beneficiary are not withdrawn, and the remaining groups are not written.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If


        ' This group and the following monthly ones repeat the same three steps as the first
        ' group: format the thirteen members, reformat them with fFmtVlr13x2, then join and write
        ' them. Every field of RegDirf02 is overwritten before the join, so nothing carries over
        ' between these groups.
        If oDrf.DedPrevOfic14 <> 0 Then
            ' Fills the same RegDirf02 fields as the previous group, this time from the
            ' DedPrevOfic members. The previous group's text is lost here, which does not matter
            ' only because that line was already passed to fGravaDirf.
            With oDrf
                ' Worked example: DedPrevOfic01 = 0.5 formats to 00000000000.50 and becomes
                ' 0000000000050, thirteen characters whose last two are the decimals.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 2)
                ' Member 13 of this group goes to Dir02Rend13. DedPrevOfic14 is used only as the
                ' gate.
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
            End With
            ' The same in-place second pass as in the first group, applied to the DedPrevOfic
            ' text.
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

            ' CStr is applied because IIf returns an Object, and the concatenation needs a String.
            ' The checkbox is read again here rather than once per call. Both tags, RTPO and ESPO,
            ' are four characters, and the rest of the line has the same fourteen-field shape as
            ' the first group.
            RegDirf02Tx = CStr(IIf(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPO", "ESPO")) & "|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            ' Closes the PO line with a pipe after field 13.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Only a return of exactly -1 counts as failure. Any other value from fGravaDirf,
            ' including other negative numbers, lets the next group run.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gates are independent, so a beneficiary can get any combination of group lines. Example:
        ' if Rend14 and DedPrevPriv14 are the only non-zero gates, three lines are written: the
        ' identification line, the RT/ES line of the first group, and this PP line.
        If oDrf.DedPrevPriv14 <> 0 Then
            With oDrf
                ' Reads DedPrevPriv01. If the PO group ran, its month-01 text is overwritten here.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the DedPrevPriv text, field by field, in the same order as in the
            ' first group.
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

            ' chkExigSusp chooses between RTPP and ESPP here, read anew as in each group before.
            RegDirf02Tx = CStr(IIf(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPP", "ESPP")) & "|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Passes the complete PP line to fGravaDirf. The same -1 test decides whether the DP
            ' group is reached.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the DP group. The test is a plain non-zero comparison, so a negative DedDp14
        ' also opens the group.
        If oDrf.DedDp14 <> 0 Then
            With oDrf
                ' DedDp01 replaces whatever month-01 text the last executed group left in the
                ' field.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DedDp01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DedDp02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DedDp03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DedDp04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DedDp05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DedDp06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DedDp07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DedDp08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DedDp09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DedDp10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DedDp11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DedDp12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DedDp13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedDp13, "00000000000.00", 0, 0), 2)
            End With
            ' Reformatting runs only for groups whose gate passed. The fields of a skipped group
            ' are never touched by this call.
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

            ' RTDP when the box is unchecked, ESDP for any other checkbox value.
            RegDirf02Tx = CStr(IIf(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTDP", "ESDP")) & "|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failed DP write ends the call before the PA and IR groups are checked.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the PA group. Because it follows the DP block, a PA line always comes after the
        ' DP line of the same beneficiary when both exist.
        If oDrf.DedPensaoAl14 <> 0 Then
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the DedPensaoAl text.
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

            ' Fourth checkbox-dependent group, choosing between RTPA and ESPA.
            RegDirf02Tx = CStr(IIf(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPA", "ESPA")) & "|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Writes the PA line and stops with -1 on failure.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the IR group, the last group whose tag depends on chkExigSusp.
        If oDrf.IR14 <> 0 Then
            With oDrf
                ' IR01 fills field 01 with the same thirteen-character cut used by every other
                ' group.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.IR01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.IR02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.IR03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.IR04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.IR05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.IR06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.IR07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.IR08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.IR09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.IR10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.IR11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.IR12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.IR13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IR13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the IR text.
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

            RegDirf02Tx = CStr(IIf(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTIRF", "ESIR")) & "|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failed IR write skips all the fixed-tag groups below.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the RIP65 group. Its line has the same fourteen-field layout as the RT/ES
        ' groups, and only the tag differs.
        If oDrf.ParcIsentaAposent14 <> 0 Then
            With oDrf
                ' ParcIsentaAposent01 overwrites the month-01 text of whichever earlier group ran
                ' last.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the ParcIsentaAposent text.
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

            ' For this group and the monthly groups after it, the tag is fixed and chkExigSusp is
            ' not consulted.
            RegDirf02Tx = "RIP65|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            ' Tag and fields 01 to 03 were joined in the statement above. This continues with 04
            ' and 05, exactly as in the earlier groups.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failed RIP65 write returns -1. The lines of earlier groups already handed to
            ' fGravaDirf remain.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the RIDAC group, checked after the RIP65 group has either been written or
        ' skipped.
        If oDrf.DiariasAjudaCusto14 <> 0 Then
            With oDrf
                ' DiariasAjudaCusto01 goes into the shared field 01.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the DiariasAjudaCusto text.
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

            ' The fixed tag RIDAC opens the line, and the fields follow in month order from 01 to
            ' 13.
            RegDirf02Tx = "RIDAC|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Writes the RIDAC line and stops with -1 on failure.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the RIIRP group. It is evaluated whatever happened to the RIDAC group, since a
        ' skipped group does not end the function.
        If oDrf.IndenRescContrTrab14 <> 0 Then
            With oDrf
                ' IndenRescContrTrab01 goes into the shared field 01.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the IndenRescContrTrab text.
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

            ' The RIIRP line, built from the IndenRescContrTrab fields in the same fourteen-field
            ' layout.
            RegDirf02Tx = "RIIRP|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Writes the RIIRP line and stops with -1 on failure.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the RIAP group, taken from AbonoPecuniario14.
        If oDrf.AbonoPecuniario14 <> 0 Then
            With oDrf
                ' AbonoPecuniario01 goes into the shared field 01.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the AbonoPecuniario text.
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

            ' The fixed tag RIAP is four characters and is still followed by a pipe, so the first
            ' value always starts right after the first pipe, whatever the tag length.
            RegDirf02Tx = "RIAP|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Writes the RIAP line and stops with -1 on failure.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the RIMOG group, taken from PensaoAposRefor14.
        If oDrf.PensaoAposRefor14 <> 0 Then
            With oDrf
                ' PensaoAposRefor01 goes into the shared field 01.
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
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the PensaoAposRefor text.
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

            ' The fixed tag RIMOG opens the line.
            RegDirf02Tx = "RIMOG|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Writes the RIMOG line and stops with -1 on failure.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the RIVC group, taken from VoluntarioFifa14.
        If oDrf.VoluntarioFifa14 <> 0 Then
            With oDrf
                ' VoluntarioFifa01 goes into the shared field 01.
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
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the VoluntarioFifa text.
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

            ' The fixed tag RIVC opens the line.
            RegDirf02Tx = "RIVC|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Writes the RIVC line and stops with -1 on failure.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Gate for the RIBMR group, the last group with thirteen values. Only single-value groups
        ' follow it.
        If oDrf.MedicoResidente14 <> 0 Then
            With oDrf
                ' MedicoResidente01 goes into the shared field 01.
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
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the MedicoResidente text.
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

            ' The fixed tag RIBMR opens the line.
            RegDirf02Tx = "RIBMR|" & _
                      RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                      RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Last write of a thirteen-value line. If it fails, the RIL96, RIPTS and RIO groups
            ' are skipped as well.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' This group has no monthly breakdown. The gate and the single written value are the same
        ' member, so the line is the tag plus one value.
        If oDrf.LucrosDividPagos1996 <> 0 Then
            ' The With block here reads a single member that has no month suffix.
            With oDrf
                ' Only Dir02Rend01 is refreshed here. Dir02Rend02 to Dir02Rend13 still hold the
                ' previous group's values, which stay out of the output only while this line
                ' writes field 01 alone.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
            End With
            ' Only field 01 gets the second pass in this group.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' The line is RIL96, a pipe, the reformatted value and a closing pipe: two
            ' pipe-terminated fields in all.
            RegDirf02Tx = "RIL96|" & _
                      RegDirf02.Dir02Rend01 & "|"
            ' A failure here stops before the RIPTS and RIO groups.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' A single-value group like the one above, gated on the same member it writes, and with
        ' the same limit of refreshing only Dir02Rend01.
        If oDrf.VlrPagTitualSocioEPP <> 0 Then
            ' The With block reads a single member that has no month suffix.
            With oDrf
                ' Worked example: VlrPagTitualSocioEPP = 250 formats to 00000000250.00 and is cut
                ' to 0000000025000 before the second pass.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass on field 01 only.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' The fixed tag RIPTS and one pipe-terminated value, the same shape as the RIL96 line.
            RegDirf02Tx = "RIPTS|" & _
                      RegDirf02.Dir02Rend01 & "|"
            ' A failure here stops before the RIO group.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' If every gate above was zero and this one is too, the identification line is the only
        ' line written for the beneficiary, and the result is still 0. OutrRendIsentos01 to 13 are
        ' not read anywhere in this function.
        If oDrf.OutrRendIsentos14 <> 0 Then
            With oDrf
                ' Unlike the monthly groups, this one writes member 14 itself, the same member
                ' that gated it.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass on field 01 only.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' The description is cut to 60 characters but does not pass through fElimEsp. It
            ' follows the value as a separate field.
            RegDirf02Tx = "RIO|" & RegDirf02.Dir02Rend01 & "|" & Strings.Left(oDrf.OutrRendIsentosDenom, 60) & "|"
            ' Final write. On success, control reaches the Exit Function below and the caller gets
            ' 0.
            If fGravaDirf(RegDirf02Tx) = -1 Then fGeraReg2 = -1 : Exit Function

        End If

        ' Keeps the success path out of the handler, so the result stays at its default 0.
        Exit Function
' Reached only through On Error, since normal flow leaves at the Exit Function above. An error
' raised while this handler runs is not caught by it and passes to the caller.
TrataErro:
        ' The result of CR_TrataErros decides what happens next. 4 retries the failing statement,
        ' 5 carries on with the statement after it, and any other result returns -1. The message
        ' includes filialCGCCompleto and oDrf.NroMatrExterno so the failing record can be found.
        d = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrf.NroMatrExterno)
        ' d is assigned only in the handler, so its value always comes from the error being
        ' handled now.
        Select Case d
            ' Example: if the identification write raises an error and CR_TrataErros returns 4,
            ' that same fGravaDirf call is made again.
            Case 4
                ' Resume repeats the same statement, so this loops for as long as the statement
                ' keeps failing and the handler keeps returning 4.
                Resume
            ' Example: if the error came from the opSitEst filter line and the result is 5,
            ' execution goes on to build the identification line. That beneficiary is then
            ' processed instead of skipped.
            Case 5
                ' After Resume Next, a failed assignment inside a group leaves that RegDirf02
                ' field with whatever the previous group or beneficiary put there, and that value
                ' is then written.
                Resume Next
        End Select
        ' Reached for every handler result other than 4 and 5.
        fGeraReg2 = -1

    End Function


End Class
