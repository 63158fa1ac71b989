Imports ADODB
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6SpecialMethods

Partial Friend Class f76Dirf2017ES
    Inherits VB6Form

    ''' <summary>
    ''' Writes every declaration line for the beneficiary already loaded in oDrf. It returns 0 when
    ''' it finishes or when it skips the beneficiary, and -1 when a write fails or an error is not
    ''' resumed. RegDirf02 and RegDirf02Tx are shared fields that each block overwrites, so after
    ''' return they hold only the last line built.
    ''' </summary>
    Private Function fGeraReg2() As Short
        ' iRetorno carries two kinds of result in turn: the status of each fGravaDirf call and,
        ' inside the error handler, the code returned by CR_TrataErros. The body tests it only
        ' against -1, so a write that returns any other value counts as success and the next block
        ' runs. The handler tests it only against 4 and 5.
        Dim iRetorno As Short
        ' sExprGrupamento is assigned only in the private-pension block. On every other path it
        ' keeps the empty string it starts with and is never read, so the split code below never
        ' sees a value left by another block in the same call.
        Dim sExprGrupamento As String = ""
        ' wInicio and wFim are character positions used to cut sExprGrupamento into its parts.
        ' wInicio is where the current part starts and wFim is where the next '#' sits, so each
        ' part's length is wFim - wInicio.
        Dim wFim As Short
        Dim wInicio As Short
        ' sTipoRendimento holds the first part as text, and Val converts it at each comparison.
        ' Val reads leading digits and stops at the first character it cannot use, so "2x" counts
        ' as 2 and "x2" counts as 0, which the range check then rejects.
        Dim sTipoRendimento As String = ""
        ' sCodRubrica holds the middle part of the grouping string. It is copied into the INFPC
        ' line exactly as cut, with no trimming or length limit.
        Dim sCodRubrica As String = ""
        ' sDescrRubrica starts as Nothing, but the Mid$ result replaces it before the INFPC line
        ' reads it.
        Dim sDescrRubrica As Object = Nothing

        ' The handler stays active for the whole body, including the dependant loop. An error that
        ' reaches this function from MontaSet, LeProximo, CR_f77GetExprGrupamento or fGravaDirf is
        ' therefore routed to Erro_Renamed too. A retry result there runs that same call again,
        ' and a continue result moves to the statement after it, still inside the same block.
        On Error GoTo Erro_Renamed

        ' When option 3 is selected and the beneficiary's branch has status "E", nothing is
        ' written at all. This still returns 0, so the caller treats it as success.
        If opSitEst(3).Value = True And vtSitEst(oDrf.NroFilial) = "E" Then Return 0

        ' The identification line is written only when one of these seven totals is nonzero. The
        ' exempt totals tested further down are not part of this check, so a beneficiary who has
        ' only exempt amounts gets exempt lines but no BPFDEC or BPJDEC line.
        If oDrf.Rend14 <> 0 Or _
           oDrf.DedPrevOfic14 <> 0 Or _
           oDrf.DedPrevPriv14 <> 0 Or _
           oDrf.DedDp14 <> 0 Or _
           oDrf.DedPensaoAl14 <> 0 Or _
           oDrf.IR14 <> 0 Or _
           oDrf.IndenRescContrTrab14 <> 0 Then 'Dtp. Tipo Pessoa Beneficiário - 1-Física, 2-Jurídica

            ' Only TipoPessoa 1 gives a BPFDEC line. Any other value, not just 2, gives BPJDEC.
            If oDrf.TipoPessoa = 1 Then
                ' The person name is cut to 60 characters and followed by one empty field, then
                ' two fixed "S" fields. Every field, including the last, ends with '|'.
                RegDirf02Tx = "BPFDEC|" + oDrf.Identificacao + "|" + Strings.Left(fElimEsp(ByVal6(oDrf.NomeBenef)), 60) + "||"
                ' With an identification of "X" and a cleaned name of "NAME", the two statements
                ' give "BPFDEC|X|NAME||S|S|". That is the tag, the identification, the name, the
                ' empty field, the two "S" fields and the closing pipe. Splitting the text over
                ' two statements does not change the result, because the second statement only
                ' appends.
                RegDirf02Tx = RegDirf02Tx + "S|S|"
            Else
                ' The company name is cut to 150 characters, and the line ends straight after it.
                RegDirf02Tx = "BPJDEC|" + oDrf.Identificacao + "|" + Strings.Left(fElimEsp(ByVal6(oDrf.NomeBenef)), 150) + "|"
            End If

            ' A -1 from fGravaDirf stops the function at once, and every later block for this
            ' beneficiary is skipped. Every write in this function follows the same rule.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        'Imprime rendimentos tributáveis
        If oDrf.Rend14 <> 0 Then
            ' Only the 14 field gates the block, and the line carries fields 01 to 13. If the 14
            ' value is zero, nothing is written, even when some of the 01 to 13 fields are
            ' nonzero.
            With oDrf
                ' Format6 gives 11 integer digits, a point and 2 decimals. Left 11 plus Right 2
                ' drops the point, so 1234.56 becomes "00000001234.56" and then "0000000123456",
                ' and zero becomes 13 zeros. An amount needing more than 11 integer digits makes
                ' the formatted text longer, and Left then keeps only its first 11 characters.
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.Rend01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend01, "00000000000.00", 0, 0), 2)
                ' Each month calls Format6 twice with the same value and mask, once for the Left
                ' part and once for the Right part. Both calls must use the same mask, or the 11
                ' integer characters and the 2 decimal characters would be cut from differently
                ' shaped texts.
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.Rend02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.Rend03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.Rend04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.Rend05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.Rend06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend06, "00000000000.00", 0, 0), 2)
                ' Slot numbers follow the field numbers one to one, here Rend06 into Dir02Rend06.
                ' Reordering these assignments without renaming both sides would move a month into
                ' another column of the line.
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.Rend07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.Rend08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.Rend09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.Rend10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.Rend11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.Rend12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend12, "00000000000.00", 0, 0), 2)
                ' Rend13 fills the last slot. Rend14, the total that opened this block, is not
                ' copied into any slot, so the line carries thirteen values and no total.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.Rend13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.Rend13, "00000000000.00", 0, 0), 2)
            End With

            ' Each slot is overwritten with the fFmtVlr13x2 result, so the line gets that output
            ' and not the raw 13 digits. Skipping any of these thirteen calls leaves that month in
            ' a different form from its neighbours.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Each call reads the slot it is about to overwrite, so the conversion must run once
            ' per slot and only after the raw value above is in place. Calling it twice on the
            ' same slot would feed its own output back to it as input.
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
            ' From here on the line building reads only the thirteen slots and never oDrf. Any
            ' change to how a month is shown therefore has to be made in the formatting steps
            ' above, not in the concatenation below.
            RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)

            ' A chkExigSusp value of 0 gives the RT tag, and any other value gives the ES tag. The
            ' full line reads tag|v01|v02|...|v13|, which is 13 value fields followed by a closing
            ' pipe.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTRT", "ESRT") + "|" + _
                            RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                            RegDirf02.Dir02Rend03

            ' Every continuation statement begins with "|" before its first value, while the first
            ' statement puts its separator straight after the tag. A complete line therefore has
            ' 14 pipes: one after the tag, twelve between values and the closing one.
            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            ' Values are appended in pairs: 04 and 05, 06 and 07, 08 and 09, 10 and 11, then 12
            ' and 13 with the closing pipe. Moving a slot from one statement to another keeps the
            ' output the same only if the left-to-right order of slots is kept.
            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            ' The trailing '|' after the 13th value is part of the line layout, and every monthly
            ' line ends the same way.
            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            ' Rend14 is one of the seven totals that gate the identification line. On the normal
            ' path, then, the BPFDEC or BPJDEC line has already been written when this write runs,
            ' and the taxable line follows it in the file.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' The official-pension deduction uses the same 13-slot layout as taxable income, under the
        ' RTPO or ESPO tag.
        If oDrf.DedPrevOfic14 <> 0 Then
            ' The slots still hold the converted taxable-income text from the block above. All
            ' thirteen are overwritten below before any is read, so none of that text reaches this
            ' line. Leaving out one assignment would carry the previous block's month into it.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 2)
                ' DedPrevOfic13 fills the last slot. DedPrevOfic14, which gated the block, is not
                ' written, the same rule as for taxable income.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
            End With

            ' This pass must run after all thirteen raw assignments above and before the
            ' concatenation, in the same order as the taxable block.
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

            ' Apart from the tag pair, this line is built exactly like the taxable one. The blocks
            ' share no helper, so a change to the layout has to be repeated in every block.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPO", "ESPO") + "|" + _
                            RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                            RegDirf02.Dir02Rend03

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            ' The blocks run in a fixed order. For one beneficiary the file holds the taxable
            ' line, then this official-pension line, then dependants, withheld tax, private
            ' pension and pension dependants, each only when its gate is nonzero.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' The dependant deduction amounts go under RTDP or ESDP, with the same gate and layout.
        If oDrf.DedDp14 <> 0 Then
            ' As in the previous blocks, all thirteen slots are overwritten here, replacing the
            ' official-pension text left in them.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedDp01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedDp02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedDp03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedDp04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedDp05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedDp06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedDp07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedDp08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedDp09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedDp10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedDp11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedDp12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp12, "00000000000.00", 0, 0), 2)
                ' DedDp13 is the last value on the line. DedDp14 is the gate and is not among the
                ' values written.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedDp13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedDp13, "00000000000.00", 0, 0), 2)
            End With

            ' The conversion again works in place, each slot going from the 13-digit text to the
            ' fFmtVlr13x2 result.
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

            ' With chkExigSusp at 0 this line starts "RTDP|", and with any other value it starts
            ' "ESDP|". The control is read again here rather than once per call, so each tagged
            ' block uses the control's value at the moment the block runs.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTDP", "ESDP") + "|" + _
                            RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                            RegDirf02.Dir02Rend03

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            ' A -1 here also stops the withheld-tax block, the private-pension block and every
            ' later block for this beneficiary.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' The tax-withheld line follows the same layout as the other monthly lines.
        If oDrf.IR14 <> 0 Then
            ' IR14 is one of the identification-gate totals. A beneficiary whose only nonzero
            ' total is IR14 therefore still gets the BPFDEC or BPJDEC line, followed by this one.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.IR01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.IR02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.IR03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.IR04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.IR05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.IR06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.IR07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.IR08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.IR09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.IR10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.IR11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.IR12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR12, "00000000000.00", 0, 0), 2)
                ' IR13 fills the last slot. IR14 gates the block and is not written.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.IR13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IR13, "00000000000.00", 0, 0), 2)
            End With

            ' This is the same in-place conversion as above, and the concatenation below reads the
            ' slots only after all thirteen have been converted.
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

            ' This tag pair, RTIRF and ESIR, does not follow the two-letter suffix pattern of the
            ' other pairs. Each pair has to be written out as it stands and cannot be built from a
            ' common suffix.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTIRF", "ESIR") + "|" + _
                        RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + RegDirf02.Dir02Rend03

            ' The line breaks in these statements differ from the other blocks, but the pipes and
            ' the slot order are the same, so the line has the same 13-value layout.
            RegDirf02Tx = RegDirf02Tx + "|" + _
                RegDirf02.Dir02Rend04 + "|" + RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + _
                RegDirf02.Dir02Rend06 + "|" + RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + _
                        RegDirf02.Dir02Rend08 + "|" + RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + _
                        RegDirf02.Dir02Rend10 + "|" + RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + _
                        RegDirf02.Dir02Rend12 + "|" + RegDirf02.Dir02Rend13 + "|"

            ' This is the last write that uses only oDrf values under an RT or ES tag. The
            ' private-pension block next also depends on the grouping lookup.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' Private pension writes two lines: INFPC from the grouping data, then the value line
        ' whose tag depends on the grouping code.
        If oDrf.DedPrevPriv14 <> 0 Then
            ' The private-pension values are formatted and converted before
            ' CR_f77GetExprGrupamento runs. If the lookup or the split then fails and the handler
            ' continues, the slots already hold this block's values.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 2)
                ' DedPrevPriv13 fills the last slot. The gate total DedPrevPriv14 is not written.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
            End With

            ' The conversion runs here, before the lookup, so the value line later in this block
            ' needs no further formatting whichever tag it gets.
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

            ' The result is read as three parts separated by '#'. None of the arguments come from
            ' oDrf, so every beneficiary in the same P_EmpRubrica and vrCodGrupo gets the same
            ' INFPC data and the same tag choice.
            sExprGrupamento = oModObj.CR_f77GetExprGrupamento(P_EmpRubrica, vrCodGrupo, 207)

            ' Split example: "1#AAA#BBB" gives sTipoRendimento = "1", sCodRubrica = "AAA" and sDescrRubrica = "BBB". The third
            ' part runs to the end of the string, so any further '#' stays inside sDescrRubrica. If a '#' is
            ' missing, InStr returns 0 and the Mid length goes negative, which raises an error
            ' handled at Erro_Renamed.
            wInicio = 1
            ' wFim is the position of the '#' itself, so the part ends one character before it.
            ' For "1#AAA#BBB" this call returns 2, and Mid$ from 1 with length 1 gives "1".
            wFim = InStr(wInicio, sExprGrupamento, "#")
            sTipoRendimento = Mid$(sExprGrupamento, wInicio, wFim - wInicio)
            ' Moving wInicio past the '#' makes the next InStr search start after the separator
            ' just found. It therefore finds the second '#' rather than the first one again.
            wInicio = wFim + 1
            ' For "1#AAA#BBB", with wInicio at 3, this call returns 6, and the length 6 - 3 gives
            ' "AAA".
            wFim = InStr(wInicio, sExprGrupamento, "#")
            sCodRubrica = Mid$(sExprGrupamento, wInicio, wFim - wInicio)
            wInicio = wFim + 1
            ' Mid$ with no length keeps everything from wInicio to the end, so the third part is
            ' not cut short even when it is long or contains spaces. For "1#AAA#BBB", wInicio is 7
            ' and the result is "BBB".
            sDescrRubrica = Mid$(sExprGrupamento, wInicio)
            ' A first part other than 1 to 4 has no tag pair, so neither line can be written. It
            ' raises the error a malformed string raises, so the handler names the beneficiary.
            If Val(sTipoRendimento) <> 1 And Val(sTipoRendimento) <> 2 And Val(sTipoRendimento) <> 3 And Val(sTipoRendimento) <> 4 Then Err.Raise(5)

            ' sDescrRubrica is an Object, so it is joined with & rather than +.
            RegDirf02Tx = "INFPC|" & sCodRubrica & "|" & sDescrRubrica & "|"

            ' INFPC must be written before the private-pension value line. If this write fails,
            ' the value line is never written.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1

            ' Val turns the first part into a number, and Val returns 0 for text that does not
            ' start with digits. Codes 1 to 4 each pick their own tag pair, and the RT or ES
            ' prefix again follows chkExigSusp.
            If Val(sTipoRendimento) = 1 Then
                ' With code 1 and chkExigSusp at 0 the line starts "RTPP", and with the box
                ' checked it starts "ESPP". Val is evaluated again in each branch, but
                ' sTipoRendimento does not change in between, so all four tests read the same
                ' number.
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPP", "ESPP")
            ElseIf Val(sTipoRendimento) = 2 Then
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTFA", "ESFA")
            ElseIf Val(sTipoRendimento) = 3 Then
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTSP", "ESSP")
            ElseIf Val(sTipoRendimento) = 4 Then
                ' The range check above lists exactly the codes 1 to 4 that these branches handle.
                ' On the normal path, a code that passed the check matches one branch here.
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTEP", "ESEP")
            End If

            ' The monthly values were formatted before the grouping lookup, so they are ready here
            ' whatever tag was chosen.
            RegDirf02Tx = RegDirf02Tx + "|" + _
                            RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                            RegDirf02.Dir02Rend03

            ' From here the value line is built with the same pairs and pipes as the other monthly
            ' lines. Only the tag differs between the four grouping codes.
            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            ' The INFPC text depends only on the grouping, not on the beneficiary. Each
            ' beneficiary with a nonzero DedPrevPriv14 therefore gets its own copy of the same
            ' INFPC line, placed right before that beneficiary's value line.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' Each pension dependant comes from oDrfDet, keyed by the same company, branch, retention
        ' code and identification as the beneficiary. All four keys must be set before MontaSet
        ' opens the set.
        If oDrf.DedPensaoAl14 <> 0 Then
            ' These four assignments overwrite whatever keys oDrfDet held for the previous
            ' beneficiary. Nothing here restores them, so after return oDrfDet keeps this
            ' beneficiary's keys.
            oDrfDet.CodEmpresa = oDrf.CodEmpresa
            oDrfDet.NroFilial = oDrf.NroFilial
            oDrfDet.CodRetencao = oDrf.CodRetencao
            oDrfDet.Identificacao = oDrf.Identificacao
            ' TotalSet is set on every call, just before MontaSet. Its value when the set is
            ' opened therefore does not depend on anything done to oDrfDet since the previous
            ' beneficiary.
            oDrfDet.TotalSet = True
            ' Nothing runs between this call and the first Retorno test, so the state MontaSet
            ' leaves decides whether any dependant is written.
            oDrfDet.MontaSet()

            ' The loop runs while Retorno stays 0. If the first read gives a nonzero Retorno, no
            ' INFPA or RTPA line is written, even though DedPensaoAl14 is nonzero.
            Do While oDrfDet.Retorno = 0
                ' The With block names oDrfDet, but each read below still spells out oDrfDet in
                ' full, so the With changes nothing about which object is read.
                With oDrfDet
                    ' The amounts come from RTPA01 to RTPA13 of the current dependant record,
                    ' mapped one to one onto slots 01 to 13.
                    RegDirf02.Dir02Rend01 = Strings.Left(Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend02 = Strings.Left(Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend03 = Strings.Left(Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend04 = Strings.Left(Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend05 = Strings.Left(Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend06 = Strings.Left(Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend07 = Strings.Left(Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend08 = Strings.Left(Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend09 = Strings.Left(Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend10 = Strings.Left(Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend11 = Strings.Left(Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend12 = Strings.Left(Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 2)
                    ' RTPA13 fills the last slot. No RTPA14 is read, so unlike the oDrf blocks
                    ' there is no per-dependant total gate, and the loop condition alone decides.
                    RegDirf02.Dir02Rend13 = Strings.Left(Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 2)
                End With

                ' The conversion runs inside the loop, so each dependant's slots are formatted
                ' from its own record before its lines are built.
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

                ' DepCPF is written exactly as stored, with no trimming or reformatting.
                RegDirf02Tx = "INFPA|" + oDrfDet.DepCPF + "|"

                ' A birth date that IsDate6 rejects leaves an empty field, so the field count of
                ' the INFPA line stays the same.
                If Not IsDate6(oDrfDet.DepDtNascto) Then
                    ' IsDate6 is tested first, so Year, Month and Day are reached only for a value
                    ' it accepts. For a rejected date, this branch adds the pipe that closes the
                    ' empty date field.
                    RegDirf02Tx = RegDirf02Tx + "|"
                Else
                    ' A valid date is written as year, month and day with no separators. For
                    ' example, 5 March 1990 becomes "19900305", because month and day are padded
                    ' to two digits.
                    RegDirf02Tx = RegDirf02Tx + CStr(Year(oDrfDet.DepDtNascto)) + _
                                                Format6(Month(oDrfDet.DepDtNascto), "0#", 0, 0) + _
                                                Format6(Day(oDrfDet.DepDtNascto), "0#", 0, 0) + "|"
                End If

                ' Unlike the beneficiary name, the dependant name has no length limit applied
                ' here.
                RegDirf02Tx = RegDirf02Tx + _
                    fElimEsp(ByVal6(oDrfDet.NomeBenef)) + "|"

                ' DepRelacao is written as stored, and it is the last field on the INFPA line.
                RegDirf02Tx = RegDirf02Tx + oDrfDet.DepRelacao + "|"

                ' Each dependant writes its INFPA line first and then its RTPA or ESPA line, so
                ' the pairs stay together in the file in the order MontaSet returns them.
                iRetorno = fGravaDirf(RegDirf02Tx)
                ' A failed INFPA write returns before this dependant's RTPA or ESPA line is built
                ' and before LeProximo runs, so no further dependant is read.
                If iRetorno = -1 Then Return -1

                ' The amounts come from the dependant's RTPA fields, not from oDrf. Each dependant
                ' line therefore carries only that dependant's share.
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPA", "ESPA") + "|" + _
                                RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                                RegDirf02.Dir02Rend03

                ' The RTPA or ESPA line uses the same pairs and pipes as the monthly lines above,
                ' with thirteen values and fourteen pipes.
                RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                                RegDirf02.Dir02Rend05

                RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                                RegDirf02.Dir02Rend07

                RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                                RegDirf02.Dir02Rend09

                RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                                RegDirf02.Dir02Rend11

                RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                                RegDirf02.Dir02Rend13 + "|"

                ' The value line is written right after its INFPA line, with nothing else written
                ' in between, so each dependant's pair sits together in the file.
                iRetorno = fGravaDirf(RegDirf02Tx)
                ' Returning here skips LeProximo, so oDrfDet is left on the dependant whose value
                ' line failed.
                If iRetorno = -1 Then Return -1

                ' LeProximo is the only thing here that changes Retorno. Without it the same
                ' dependant would be written forever.
                oDrfDet.LeProximo()
            Loop
        End If

        ' From here on the exempt-income lines have fixed tags. chkExigSusp has no effect on them.
        If oDrf.ParcIsentaAposent14 <> 0 Then
            ' Depending on which blocks ran, the slots may still hold private-pension values or
            ' the last dependant's values at this point. All thirteen are overwritten here before
            ' this line is built.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 2)
                ' ParcIsentaAposent13 fills the last slot. ParcIsentaAposent14 gates the block
                ' without being written.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 2)
            End With

            ' This is the same in-place conversion as the taxable block, run after all thirteen
            ' raw values are set.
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

            ' RIP65 uses the same 13-value layout as the taxable lines.
            RegDirf02Tx = "RIP65|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                        RegDirf02.Dir02Rend03

            ' The tag text "RIP65|" already includes the separator after the tag, so this
            ' statement starts with the pipe before slot 04.
            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                                RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            ' ParcIsentaAposent14 is not in the identification gate. This write can therefore be
            ' the first line for a beneficiary whose seven gated totals are all zero.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' Daily allowances and expense aid are written under RIDAC, gated by their own 14 total.
        If oDrf.DiariasAjudaCusto14 <> 0 Then
            ' DiariasAjudaCusto14 is not one of the identification totals either, and this block
            ' runs regardless of whether any earlier block ran.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 2)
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

            ' Suppose only DiariasAjudaCusto01 is 10.00 and the other months are zero. Before
            ' fFmtVlr13x2 converted them, slot 01 held "0000000001000" and slots 02 to 13 held
            ' thirteen zeros each. The line then lists the thirteen converted values after
            ' "RIDAC|".
            RegDirf02Tx = "RIDAC|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                        RegDirf02.Dir02Rend03

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            ' A -1 here returns before the RIIRP block and every later exempt block run.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' Termination indemnity amounts are written under RIIRP, with the same gate and layout.
        If oDrf.IndenRescContrTrab14 <> 0 Then
            ' Unlike the other exempt totals, IndenRescContrTrab14 is one of the seven
            ' identification-gate totals. A beneficiary with only this amount therefore still gets
            ' the BPFDEC or BPJDEC line before this one.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 2)
                ' IndenRescContrTrab13 fills the last slot. The 14 total is not written.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 2)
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

            ' The RIIRP line has the same 13-value layout as RIP65 and RIDAC, and chkExigSusp does
            ' not affect its tag.
            RegDirf02Tx = "RIIRP|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                        RegDirf02.Dir02Rend03

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' Pecuniary bonus amounts are written under RIAP, with the same gate and layout.
        If oDrf.AbonoPecuniario14 <> 0 Then
            ' AbonoPecuniario14 gates this block only. It is not part of the identification check,
            ' so this line can appear without an identification line before it.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 2)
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

            ' The tag is shorter than the others, but the field count depends only on the thirteen
            ' slots and their pipes, not on the tag's length.
            RegDirf02Tx = "RIAP|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                        RegDirf02.Dir02Rend03

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' The PensaoAposRefor amounts are written under RIMOG.
        If oDrf.PensaoAposRefor14 <> 0 Then
            ' The slots are overwritten with PensaoAposRefor01 to 13. PensaoAposRefor14 gates the
            ' block and is not written.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 2)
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

            ' If all thirteen months are zero but PensaoAposRefor14 is nonzero, the block still
            ' runs, because only the 14 total is tested. It then writes thirteen converted zeros.
            RegDirf02Tx = "RIMOG|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                        RegDirf02.Dir02Rend03

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' The VoluntarioFifa amounts are written under RIVC.
        If oDrf.VoluntarioFifa14 <> 0 Then
            ' The same rule applies here. The gate is VoluntarioFifa14, and the values are
            ' VoluntarioFifa01 to 13.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 2)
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

            RegDirf02Tx = "RIVC|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                        RegDirf02.Dir02Rend03

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                            RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' The MedicoResidente amounts are written under RIBMR.
        If oDrf.MedicoResidente14 <> 0 Then
            ' MedicoResidente14 is the gate, and MedicoResidente01 to 13 fill the slots.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.MedicoResidente01, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.MedicoResidente02, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.MedicoResidente03, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.MedicoResidente04, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.MedicoResidente05, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.MedicoResidente06, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.MedicoResidente07, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.MedicoResidente08, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.MedicoResidente09, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.MedicoResidente10, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.MedicoResidente11, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.MedicoResidente12, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.MedicoResidente13, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.MedicoResidente13, "00000000000.00", 0, 0), 2)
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

            ' This is the last of the 13-value exempt lines. The blocks that follow write a single
            ' value each.
            RegDirf02Tx = "RIBMR|" + RegDirf02.Dir02Rend01 + "|" + RegDirf02.Dir02Rend02 + "|" + _
                        RegDirf02.Dir02Rend03

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend04 + "|" + _
                        RegDirf02.Dir02Rend05

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend06 + "|" + _
                            RegDirf02.Dir02Rend07

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend08 + "|" + _
                            RegDirf02.Dir02Rend09

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend10 + "|" + _
                            RegDirf02.Dir02Rend11

            RegDirf02Tx = RegDirf02Tx + "|" + RegDirf02.Dir02Rend12 + "|" + _
                            RegDirf02.Dir02Rend13 + "|"

            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' This is a single annual amount with no monthly fields, so only the first slot is filled
        ' and the line has one value.
        If oDrf.LucrosDividPagos1996 <> 0 Then
            ' This field has no month suffix, so the same value is both the gate and the amount
            ' written. For 1234.56 the slot holds "0000000123456" before conversion.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
            End With

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' Only Dir02Rend01 is refreshed in this block. Slots 02 to 13 still hold values from
            ' an earlier block but are not written.
            RegDirf02Tx = "RIL96|" + RegDirf02.Dir02Rend01 + "|"

            ' The RIL96 line is "RIL96|" followed by one converted value and a closing pipe, two
            ' pipes in total.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' VlrPagTitualSocioEPP is a single amount, written on one line under RIPTS.
        If oDrf.VlrPagTitualSocioEPP <> 0 Then
            ' As with RIL96, the gate and the written amount are the same field,
            ' VlrPagTitualSocioEPP.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
            End With

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            RegDirf02Tx = "RIPTS|" + RegDirf02.Dir02Rend01 + "|"

            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' This block tests the 14 total and writes that same total as the only value, so no
        ' monthly breakdown is written.
        If oDrf.OutrRendIsentos14 <> 0 Then
            ' For an OutrRendIsentos14 of 250.00 the slot holds "0000000025000" before conversion.
            ' The monthly fields for this income are not read at all.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) + Strings.Right(Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
            End With

            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)

            ' The description is cut to 60 characters. Unlike the names, it is not passed through
            ' fElimEsp or ByVal6.
            RegDirf02Tx = "RIO|" + RegDirf02.Dir02Rend01 + "|" + _
                            Strings.Left(oDrf.OutrRendIsentosDenom, 60) + "|"

            ' RIO is the last block, so on the normal path this is the final line written for a
            ' beneficiary. A -1 here returns before the Return 0 below.
            iRetorno = fGravaDirf(RegDirf02Tx)
            If iRetorno = -1 Then Return -1
        End If

        ' The function reaches this point only after every block has either written its line or
        ' been skipped because its gate was zero.
        Return 0

' Only runtime errors come here. A write that fails by returning -1 leaves through its own Return
' -1 and never passes through this handler.
Erro_Renamed:

        ' Every runtime error in the function ends up here, including a failed split of the
        ' grouping string. The message names the branch CGC and the external registration so that
        ' the failing beneficiary can be found.
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, _
            "Geração DIRF - Reg2 -" + filialCGCCompleto + " Matr.: " + CStr(oDrf.NroMatrExterno))

        ' A result of 4 retries the statement that failed, and this repeats for as long as
        ' CR_TrataErros keeps returning 4. A result of 5 goes on with the next statement, so the
        ' line being built may be left half-formed. Any other result ends the function with -1.
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                ' After Resume Next the function carries on inside whichever block failed and can
                ' still reach the final Return 0. A 0 result therefore does not by itself show
                ' that no error occurred.
                Resume Next
        End Select

        ' The -1 here is the same value a failed write returns, so the caller cannot tell a
        ' runtime error from a write failure by the result alone.
        Return -1

    End Function

End Class
