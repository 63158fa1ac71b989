Imports VBLibrary
Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2010ES
	Inherits VB6Form

    'Registro 02 - Rendimentos 
    Private Function fGeraReg2() As Short
        ' Writes one beneficiary's lines in a fixed order. First the identification line, then up
        ' to five RT/ES monthly lines and the RTIRF/ESIR line. Then five fixed-code exempt monthly
        ' lines and three single-value lines. Returns 0 when it finishes or skips the beneficiary.
        ' Returns -1 when a write returns -1, or when a runtime error is neither retried nor
        ' ignored. RegDirf02 and RegDirf02Tx are declared outside this function and are rebuilt
        ' for every line, so their contents after a call belong to whichever line was built last.
        ' From here on every runtime error, including one raised inside a called routine, goes to
        ' TrataErro.
        On Error GoTo TrataErro

        ' When opSitEst(3) is selected and vtSitEst holds "E" at oDrf.NroFilial, the beneficiary
        ' is skipped before anything is written. The result has not been assigned yet, so the
        ' function returns 0 and the caller sees success, not failure. VB's And does not
        ' short-circuit, so vtSitEst is indexed even when the option is off. oDrf.NroFilial must
        ' therefore be a valid index for every beneficiary.
        If opSitEst(3).Value And _
           vtSitEst(oDrf.NroFilial) = "E" Then Exit Function
        If oDrf.TipoPessoa = 1 Then
            ' For TipoPessoa = 1 the line is BPFDEC, with the name cut to 60 characters and ending
            ' in "||", which leaves an empty last field.
            RegDirf02Tx = "BPFDEC" & "|" & oDrf.Identificacao & _
                          "|" & Strings.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 60) & "||"
        Else
            ' Every other TipoPessoa gives BPJDEC, with the name cut to 150 characters and a
            ' single closing "|".
            RegDirf02Tx = "BPJDEC" & "|" & oDrf.Identificacao & _
                          "|" & Strings.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrf.NomeBenef)), 150) & "|"
        End If
        ' The identification line is always written first. If this write returns -1, nothing else
        ' is written for the beneficiary and -1 goes back to the caller.
        fGeraReg2 = fGravaDirf(RegDirf02Tx)
        If fGeraReg2 = -1 Then Exit Function

        ' The 14 field is only a gate; a non-zero value counts as True. When it is set, the whole
        ' line is written, including months whose own amount is zero. When it is zero, no line is
        ' written for this type. The months come from Rend01..Rend13.
        If oDrf.Rend14 Then
            ' Inside the With, each dotted name reads oDrf, while every target is a slot of the
            ' shared RegDirf02 record. Nothing in RegDirf02 is read while the thirteen values are
            ' built, so slot contents left by the previous beneficiary play no part in them.
            With oDrf
                ' Each amount becomes 13 digits with no separator. The mask gives 11 integer
                ' digits, a separator and 2 decimals. Left 11 plus Right 2 keep the digits on
                ' either side of the separator, whatever character it is. Example: 1234.5 formats
                ' as "00000001234.50" and becomes "0000000123450". The split holds only while
                ' Format6 returns exactly those 14 characters. A minus sign or a twelfth integer
                ' digit (100,000,000,000 or more) makes the text longer, and Left 11 then drops
                ' the last integer digit. For example, -1234.5 gives "-000000012350". Every amount
                ' in this function goes through this same conversion.
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.Rend01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend01, "00000000000.00", 0, 0), 2)
                ' Each statement calls Format6 twice with the same value and the same mask: once
                ' for the left 11 characters and once for the right 2. Both halves must come from
                ' the same source field. Otherwise the integer part of one month would be joined
                ' to the cents of another. Source field N always feeds slot N.
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.Rend02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend02, "00000000000.00", 0, 0), 2)
                ' Example for month 3: an amount of 12.3 formats as "00000000012.30". Left 11
                ' gives "00000000012" and Right 2 gives "30", so the slot receives
                ' "0000000001230".
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.Rend03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend03, "00000000000.00", 0, 0), 2)
                ' A zero amount still yields a full value: "00000000000.00" becomes
                ' "0000000000000", thirteen zeros. This is how a month with no amount keeps its
                ' column once the gate is open.
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.Rend04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend04, "00000000000.00", 0, 0), 2)
                ' Example with cents only: 0.05 formats as "00000000000.05" and becomes
                ' "0000000000005". The leading zeros come from the mask, so every non-negative
                ' amount below the limit gives a slot of exactly 13 characters.
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.Rend05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend05, "00000000000.00", 0, 0), 2)
                ' The largest amount that keeps the 14-character layout is 99999999999.99, which
                ' becomes "9999999999999".
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.Rend06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend06, "00000000000.00", 0, 0), 2)
                ' Months 07 to 12 follow in order. Each statement writes only its own slot, so the
                ' order of these statements does not matter. A wrong slot name, however, would
                ' move an amount into another month's column without any error.
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.Rend07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.Rend08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.Rend09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.Rend10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.Rend11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.Rend12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend12, "00000000000.00", 0, 0), 2)
                ' Rend13 is the thirteenth and last value carried on the line. Rend14 itself is
                ' never formatted or written here; it only decides whether the line exists.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.Rend13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.Rend13, "00000000000.00", 0, 0), 2)
            End With
            ' Each slot is overwritten with the result of fFmtVlr13x2, so the joined line carries
            ' that result, not the raw 13 digits. All 13 slots are assigned above before this
            ' step, so no value from an earlier block can reach this line.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Second pass. Every slot is converted exactly once, after all thirteen digit strings
            ' exist. Running fFmtVlr13x2 on a slot that was already converted would feed its own
            ' output back into it.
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
            ' After this statement all thirteen slots hold converted text. The raw digit strings
            ' are not read again.
            RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
            ' chkExigSusp picks the code: 0 gives the RT code, any other value gives the ES code.
            ' The line is the code, then months 01 to 13 each preceded by "|", then a closing "|",
            ' for 14 separators in all. The text is joined over several statements. Each statement
            ' must keep a "|" between neighbouring months, or every later month shifts one
            ' position.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTRT", "ESRT") & "|" & _
                          RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                          RegDirf02.Dir02Rend03
            ' The first statement placed three "|", after the code and after months 01 and 02.
            ' This one adds two more, before months 04 and 05, giving five.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            ' Adds the sixth and seventh separators, before months 06 and 07.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            ' Adds the eighth and ninth separators, before months 08 and 09.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            ' Adds the tenth and eleventh separators, before months 10 and 11.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            ' Adds the twelfth and thirteenth separators, before months 12 and 13, and the closing
            ' "|" makes fourteen. With chkExigSusp checked the line has the shape
            ' "ESRT|m01|m02|...|m13|", where each mNN is the converted slot text.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' Each line is written as soon as it is built. A -1 stops the function, so lines
            ' already written stay in the file and later types are not written. The order of the
            ' blocks below is the order of the lines in the file.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            ' Only -1 stops here. Any other result stays in fGeraReg2 and control moves on to the
            ' next gate. The blocks do not depend on each other, so a beneficiary can get any
            ' combination of amount lines, including none.
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Same layout and gate rule as the RTRT block, taking DedPrevOfic01..13 when DedPrevOfic14
        ' is non-zero. The code is RTPO or ESPO.
        If oDrf.DedPrevOfic14 Then
            ' From here the thirteen slots are reused for DedPrevOfic values. Every slot is
            ' reassigned before the join, so nothing from the RTRT line can appear in this line,
            ' even when that line was written just before.
            With oDrf
                ' Same conversion as the income block, with the same limits. An amount of 350.75
                ' formats as "00000000350.75", and the slot receives "0000000035075".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass over the DedPrevOfic slots, one conversion per slot, done only after all
            ' thirteen digit strings exist.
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
            ' chkExigSusp is read again for this line rather than stored once. Each RT/ES line
            ' therefore takes its prefix from the control's state at the moment that line is
            ' built. Unchecked gives RTPO; checked or any other state gives ESPO.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPO", "ESPO") & "|" & _
                          RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                          RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            ' Separators thirteen and fourteen plus the closing "|" complete the line. It has the
            ' same field count as the RTRT line: the code followed by thirteen amounts.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' The line is written at once. A -1 from this write leaves the identification line,
            ' and any RTRT line, in the file and stops before the private-plan block.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Same layout and gate rule, taking DedPrevPriv01..13 under DedPrevPriv14. The code is
        ' RTPP or ESPP.
        If oDrf.DedPrevPriv14 Then
            ' DedPrevPriv01..13 now refill the thirteen slots, mapped one to one onto slots
            ' 01..13.
            With oDrf
                ' Example: 1000 formats as "00000001000.00", and the slot receives
                ' "0000000100000". The two decimals are always the last two digits of a slot.
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the DedPrevPriv line, following the same once-per-slot rule.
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
            ' Unchecked gives RTPP; any other checkbox state gives ESPP. Both codes are four
            ' characters long.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPP", "ESPP") & "|" & _
                          RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                          RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 here stops before the dependant, alimony and IR lines are written.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Same layout and gate rule, taking DedDp01..13 under DedDp14. The code is RTDP or ESDP.
        If oDrf.DedDp14 Then
            ' The thirteen slots are refilled from DedDp01..13.
            With oDrf
                ' Example: 189.59 formats as "00000000189.59", and the slot receives
                ' "0000000018959".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedDp01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedDp02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedDp03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedDp04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedDp05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedDp06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedDp07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedDp08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedDp09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedDp10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedDp11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedDp12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedDp13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedDp13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the DedDp slots.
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
            ' With the checkbox unchecked, the line begins "RTDP|" and is followed by the thirteen
            ' converted amounts, each closed by "|".
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTDP", "ESDP") & "|" & _
                          RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                          RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 here stops before the alimony line, the IR line and every fixed-code line.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Same layout and gate rule, taking DedPensaoAl01..13 under DedPensaoAl14. The code is
        ' RTPA or ESPA.
        If oDrf.DedPensaoAl14 Then
            ' The DedPensaoAl fields take the slots next, and all thirteen are reassigned again.
            With oDrf
                ' A negative monthly amount passes through the same Left 11 and Right 2 split as
                ' every other amount. Nothing in this block checks the sign first.
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DedPensaoAl13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the DedPensaoAl slots.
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
            ' Unchecked gives RTPA; any other state gives ESPA.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPA", "ESPA") & "|" & _
                          RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                          RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 here stops before the IR line and the fixed-code lines.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' The explicit <> 0 has the same effect as the implicit tests on the other 14 fields.
        ' Unlike the other pairs, the two codes differ in length: RTIRF when chkExigSusp is 0,
        ' ESIR otherwise.
        If oDrf.IR14 <> 0 Then
            ' The slots now take IR01..13. This is the last block whose code depends on the
            ' checkbox.
            With oDrf
                ' Example: 45.6 formats as "00000000045.60", and the slot receives
                ' "0000000004560".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.IR01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.IR02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.IR03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.IR04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.IR05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.IR06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.IR07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.IR08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.IR09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.IR10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.IR11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.IR12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.IR13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IR13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the IR slots.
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
            ' The unchecked code has five characters and the checked one four. With equal amounts,
            ' an RTIRF line is therefore one character longer than an ESIR line, but the field
            ' count does not change.
            RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTIRF", "ESIR") & "|" & _
                          RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & _
                          RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 here stops before any of the fixed-code exempt lines.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' From here on the code is fixed and chkExigSusp has no effect. This block writes RIP65
        ' from ParcIsentaAposent01..13 when ParcIsentaAposent14 is non-zero.
        If oDrf.ParcIsentaAposent14 Then
            ' The ParcIsentaAposent fields refill all thirteen slots.
            With oDrf
                ' Example: 1903.98 formats as "00000001903.98", and the slot receives
                ' "0000000190398".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the ParcIsentaAposent slots.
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
            ' A literal code replaces the If choice, so this line is identical whether chkExigSusp
            ' is checked or not. It has the same fourteen separators as the RT/ES lines.
            RegDirf02Tx = "RIP65" & "|" & RegDirf02.Dir02Rend01 & "|" & _
                          RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 here stops before RIDAC and every later line.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Fixed code RIDAC, from DiariasAjudaCusto01..13 under DiariasAjudaCusto14.
        If oDrf.DiariasAjudaCusto14 Then
            ' The DiariasAjudaCusto fields refill all thirteen slots.
            With oDrf
                ' Example: 2500 formats as "00000002500.00", and the slot receives
                ' "0000000250000".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the DiariasAjudaCusto slots.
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
            ' The RIDAC line has the code, thirteen amounts and fourteen separators, like every
            ' monthly line.
            RegDirf02Tx = "RIDAC" & "|" & RegDirf02.Dir02Rend01 & "|" & _
                          RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 here stops before the RIIRP line.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Fixed code RIIRP, from IndenRescContrTrab01..13 under IndenRescContrTrab14.
        If oDrf.IndenRescContrTrab14 Then
            ' The IndenRescContrTrab fields refill all thirteen slots.
            With oDrf
                ' Example: 0.5 formats as "00000000000.50", and the slot receives "0000000000050".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the IndenRescContrTrab slots.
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
            ' The RIIRP line uses the same layout as the other fixed-code monthly lines.
            RegDirf02Tx = "RIIRP" & "|" & RegDirf02.Dir02Rend01 & "|" & _
                          RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 here stops before the RIAP line.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Fixed code RIAP, from AbonoPecuniario01..13 under AbonoPecuniario14.
        If oDrf.AbonoPecuniario14 Then
            ' The AbonoPecuniario fields refill all thirteen slots.
            With oDrf
                ' Example: 10 formats as "00000000010.00", and the slot receives "0000000001000".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the AbonoPecuniario slots.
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
            ' RIAP has four characters while the other fixed codes in this group have five. The
            ' code is only the first field, so its length does not move any amount field.
            RegDirf02Tx = "RIAP" & "|" & RegDirf02.Dir02Rend01 & "|" & _
                          RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 here stops before the RIMOG line.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Fixed code RIMOG, from PensaoAposRefor01..13 under PensaoAposRefor14. This is the last
        ' monthly line.
        If oDrf.PensaoAposRefor14 Then
            ' The PensaoAposRefor fields refill all thirteen slots for the last time in this
            ' function.
            With oDrf
                ' Example: 777.77 formats as "00000000777.77", and the slot receives
                ' "0000000077777".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 2)
            End With
            ' Second pass for the PensaoAposRefor slots.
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
            ' The RIMOG line uses the same fourteen-separator layout.
            RegDirf02Tx = "RIMOG" & "|" & RegDirf02.Dir02Rend01 & "|" & _
                          RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & _
                          RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & _
                          RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & _
                          RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & _
                          RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & _
                          RegDirf02.Dir02Rend13 & "|"
            ' A -1 from this write stops before every single-value line.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Single-value lines start here. Each has the form "code|amount|", and the amount goes
        ' through the same 13-digit conversion and fFmtVlr13x2 as the monthly ones.
        If oDrf.LucrosDividPagos1996 Then
            ' The With reads a single field, LucrosDividPagos1996, for the one amount on this
            ' line.
            With oDrf
                ' Only Dir02Rend01 of RegDirf02 is refreshed here. Dir02Rend02..13 still hold the
                ' last monthly block's values but are not part of this line. The same field serves
                ' as both the gate and the amount written.
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) & _
                              Strings.Right(Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
            End With
            ' Only slot 01 is converted, because it is the only slot this line joins.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Two separators, so the line carries exactly one amount field after RIL96.
            RegDirf02Tx = "RIL96" & "|" & RegDirf02.Dir02Rend01 & "|"
            ' A -1 here stops before the RIPTS and RIO lines.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' Same single-value rule: VlrPagTitualSocioEPP is both gate and amount, written under
        ' RIPTS.
        If oDrf.VlrPagTitualSocioEPP Then
            With oDrf
                ' Example: 5000 formats as "00000005000.00", and slot 01 receives "0000000500000".
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) & _
                                            Strings.Right(Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
            End With
            ' One conversion, on slot 01 only.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The line has the same two-separator form as the RIL96 line: the code, then one
            ' amount.
            RegDirf02Tx = "RIPTS" & "|" & RegDirf02.Dir02Rend01 & "|"
            ' A -1 here stops before the RIO line.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' OutrRendIsentos14 is both gate and amount here; no monthly values are written for this
        ' type.
        If oDrf.OutrRendIsentos14 Then
            ' No field other than OutrRendIsentos14 and OutrRendIsentosDenom is read to build this
            ' line.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) & _
                                            Strings.Right(Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
            End With
            ' One conversion, on slot 01 only.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Three fields: the RIO code, the amount, and OutrRendIsentosDenom cut to 60
            ' characters, followed by a closing "|".
            RegDirf02Tx = "RIO" & "|" & RegDirf02.Dir02Rend01 & "|" & Strings.Left(oDrf.OutrRendIsentosDenom, 60) & "|"
            ' Unlike the name on the identification line, this text does not pass through fElimEsp
            ' or ByVal6, so it goes on the line as stored. A 75-character text keeps its first 60
            ' characters, and a shorter text goes in whole.
            fGeraReg2 = fGravaDirf(RegDirf02Tx)
            ' This is the last write. A -1 still returns -1; any other result falls through to the
            ' final 0 below.
            If fGeraReg2 = -1 Then Exit Function
        End If

        ' fGeraReg2 is set explicitly because until here it holds whatever the last write
        ' returned, and only -1 stopped the run. A complete run now reports 0 regardless of those
        ' values. This includes a run where no amount line was written because every gate was
        ' zero.
        fGeraReg2 = 0
        ' Keeps the normal path from falling into the handler below.
        Exit Function
' Control reaches this label only through the On Error jump. Err.Number and ErrorToString()
' describe the error being handled. The context text is built here, so it shows the values
' filialCGCCompleto and oDrf.NroMatrExterno hold at the time of the error.
TrataErro:
        ' CR_TrataErros receives the error plus a context text built from filialCGCCompleto and
        ' oDrf.NroMatrExterno, so the message points at the beneficiary being exported. Its answer
        ' decides the flow. 4 runs the failing statement again, 5 continues with the statement
        ' after it, and any other answer returns -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & _
                                       " Matr.: " & CStr(oDrf.NroMatrExterno))
            ' When the error was raised inside a called routine such as fGravaDirf, Resume re-runs
            ' the statement in this function that made the call. That called routine therefore
            ' starts again from its beginning.
            Case 4 '--- retry
                ' Resume re-executes the statement that raised the error. This repeats for as long
                ' as the same error recurs and the handler keeps answering 4.
                Resume
            ' For an error raised inside a called routine, execution continues after the statement
            ' in this function that made the call. If the skipped statement was a slot conversion,
            ' that slot keeps its earlier text and is still joined into the line.
            Case 5 '--- ignore
                ' Resume Next skips the failing statement. If that statement was a write, its line
                ' is absent from the file and fGeraReg2 keeps its earlier value. The -1 test that
                ' follows reads that earlier value.
                Resume Next
        End Select
        ' -1 is the value the rest of this function already treats as a failed write. Callers
        ' therefore test one code for both a failed write and an error that was not retried or
        ' ignored.
        fGeraReg2 = -1
    End Function
End Class
