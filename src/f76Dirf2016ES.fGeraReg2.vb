Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Dirf2016ES
    Inherits VBLibrary.VB6Form
    ''' <summary>
    ''' Writes the record-2 lines for the beneficiary currently held in oDrf. It writes a BPFDEC or
    ''' BPJDEC header, then one line per amount group whose control value is nonzero, in the fixed
    ''' order of the blocks below. Each line goes out through its own fGravaDirf call, so a -1
    ''' return leaves the lines already written in place. Returns 0 when all applicable lines were
    ''' written or the branch was skipped, and -1 when a write fails or the error handler gives up.
    ''' RegDirf02 and RegDirf02Tx are not declared here, and every block overwrites them before use.
    ''' </summary>
    Private Function fGeraReg2() As Short
        ' iResp keeps the answer that oErr.CR_TrataErros gives inside tratarErro. Only the Select
        ' Case there reads it: 4 re-runs the failed statement, 5 moves on to the next one, and any
        ' other value leads to the final -1.
        Dim iResp As Short
        ' iRet receives the return of each fGravaDirf call in turn. Every call is tested right
        ' after it, so the result of one write never decides the outcome of another.
        Dim iRet As Short
        ' sDado is filled only in the DedPrevPriv block, from the grouping lookup, and is then cut
        ' at its first two # signs. It starts empty so it holds a defined string even on runs
        ' where that block is skipped.
        Dim sDado As String = ""
        ' iStart is the 1-based position where the next piece of sDado begins. It moves to one
        ' past each # as the string is split, and the piece lengths are worked out from it.
        Dim iStart As Short
        ' iPosSep holds the position InStr finds for the next #, or 0 when no # is left. Each
        ' piece length is iPosSep minus iStart, so a missing separator gives a negative length.
        Dim iPosSep As Short
        ' sTipo is the first piece of sDado. Val turns it into the number that picks one of the
        ' four private pension tag pairs, or that sends control to the error handler when it is
        ' outside 1 to 4.
        Dim sTipo As String = ""
        ' sConteudo is the second piece of sDado. It goes unchanged into the first field after the
        ' INFPC tag, with no cleaning and no length limit.
        Dim sConteudo As String = ""
        ' mVal is declared as Object, but it only ever receives the string that Mid returns for
        ' the rest of sDado. Concatenation turns it back into text when the INFPC line is built.
        Dim mVal As Object = Nothing

        ' From here on, every runtime error goes to tratarErro instead of to the caller.
        On Error GoTo tratarErro


        ' VB And does not short-circuit, so vtSitEst(oDrf.NroFilial) is read even when option 3 is
        ' not selected. NroFilial therefore has to be a valid index of vtSitEst on every run. The
        ' early Return 0 reaches the caller as success, with no line written for this beneficiary.
        If opSitEst(3).Value And vtSitEst(oDrf.NroFilial) = "E" Then
            ' On Error is already active when the test above runs, so an index outside vtSitEst or
            ' a failed read of opSitEst(3) goes to tratarErro and not to the caller. The message
            ' built there then names this beneficiary.
            Return 0
        End If

        'Para Filiais com SitEst=E, o 01 já foi gravado e os demais não devem ser gerados
        If oDrf.Rend14 <> 0 Or oDrf.DedPrevOfic14 <> 0 Or oDrf.DedPrevPriv14 <> 0 Or oDrf.DedDp14 <> 0 Or oDrf.DedPensaoAl14 <> 0 Or oDrf.IR14 <> 0 _
            Or oDrf.ParcIsentaAposent14 <> 0 Or oDrf.DiariasAjudaCusto14 <> 0 Or oDrf.IndenRescContrTrab14 <> 0 Or oDrf.AbonoPecuniario14 <> 0 _
            Or oDrf.PensaoAposRefor14 <> 0 Or oDrf.VoluntarioFifa14 <> 0 Or oDrf.MedicoResidente14 <> 0 _
            Or oDrf.LucrosDividPagos1996 <> 0 Or oDrf.VlrPagTitualSocioEPP <> 0 Or oDrf.OutrRendIsentos14 <> 0 Then
            ' TipoPessoa 1 gets the BPFDEC layout, with the name cut to 60 characters and an extra
            ' empty field (two closing pipes). Every other value gets BPJDEC, with 150 characters
            ' and a single closing pipe. The cut is applied after fElimEsp, so the limit counts
            ' the cleaned name.
            If oDrf.TipoPessoa = 1 Then
                ' Example: with Identificacao "X" and NomeBenef " Ana.Maria ", fElimEsp trims the
                ' name and turns the dot into a space, giving "Ana Maria". The line is then
                ' "BPFDEC|X|Ana Maria||". A cleaned name longer than 60 characters keeps only its
                ' first 60.
                RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VBLibrary.VB6SpecialMethods.ByVal6(Of String)(oDrf.NomeBenef)), 60) & "||"
            Else
                ' Example: with TipoPessoa 2 and the same inputs, the line is "BPJDEC|X|Ana
                ' Maria|". A TipoPessoa of 0, or of any value other than 1, also takes this branch
                ' and gets the BPJDEC layout.
                RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & VB.Left(fElimEsp(VBLibrary.VB6SpecialMethods.ByVal6(Of String)(oDrf.NomeBenef)), 150) & "|"
            End If
            ' Every write is checked the same way: -1 stops the whole function and is passed up
            ' unchanged, and any other return is taken as success.
            iRet = fGravaDirf(RegDirf02Tx)
            ' The header test covers the same sixteen fields that gate the blocks below, one field
            ' per block. So any amount line this function writes has this header written before it
            ' in the same call. A beneficiary whose sixteen fields are all zero gets no line here
            ' at all.
            If iRet = -1 Then
                ' A failed header write returns before any amount block runs, so no amount line is
                ' written for this beneficiary. The caller receives the same -1 that tratarErro
                ' returns when it gives up.
                Return -1
            End If
        End If

        'Parte 2 de 7
        'Rendimentos Tributáveis, Costeio Previdenciário ou Pensão
        'Alimentícia
        '-----------------------------------------------------------
        If oDrf.Rend14 <> 0 Then
            ' Only months 01 to 13 are written. The 14 field serves only as the gate for the
            ' block.
            With oDrf
                ' The mask gives 11 integer digits, a separator and 2 decimals. Left 11 plus Right
                ' 2 drops the separator by position, whatever character it is. For example, 1234.5
                ' becomes "00000001234.50" and then "0000000123450". This only holds while the
                ' integer part fits in 11 digits. A longer string would lose a digit from the
                ' middle instead of the separator.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend01, "00000000000.00", 0, 0), 2)
                ' Month numbers and field numbers match one to one: Rend02 goes into Dir02Rend02,
                ' and so on. The join below reads the fields from 01 to 13, so the months appear
                ' on the line in that order.
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend06, "00000000000.00", 0, 0), 2)
                ' Example: a Rend07 of 0.07 formats as "00000000000.07", and Left 11 plus Right 2
                ' give "0000000000007". A zero month gives thirteen zeros, so an empty month still
                ' fills its place on the line.
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend12, "00000000000.00", 0, 0), 2)
                ' Rend13 is the last value taken for this line, and Rend14 is never formatted
                ' here. A nonzero Rend14 with all thirteen monthly fields at zero therefore still
                ' produces a line built from thirteen zero amounts.
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.Rend13, "00000000000.00", 0, 0), 2)
            End With
            ' The joins below use the results of fFmtVlr13x2, not the raw 13-digit strings. Every
            ' block keeps the two passes in this order.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' fFmtVlr13x2 receives the 13-digit string built above, and its result replaces that
            ' string in the same field. Each field goes through it exactly once per block. A
            ' second call would pass its own output back in as input.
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
            ' After this last call, all thirteen fields hold the form the line carries. Nothing
            ' between here and fGravaDirf changes them.
            RegDirf02.Dir02Rend13 = fFmtVlr13x2(RegDirf02.Dir02Rend13)
            ' chkExigSusp picks the tag, and only Unchecked gives the RT form; Checked and
            ' Indeterminate both give ES. The layout is the tag, then thirteen values in month
            ' order 01 to 13, each preceded by a pipe, then a closing pipe.
            RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTRT", "ESRT") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' The statement above starts the line with =, so no text from a previous line
            ' survives. These &= steps then add months 04 to 13 two at a time, each value with its
            ' own leading pipe.
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            ' The closing pipe after month 13 makes fourteen pipes in all. The line has the shape
            ' "RTRT|v01|v02|...|v13|", where each v is the fFmtVlr13x2 result for that month.
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' The line is written as soon as it is complete. The next block overwrites
            ' RegDirf02Tx, so this is the only point at which this text can be written.
            iRet = fGravaDirf(RegDirf02Tx)
            ' Returning here leaves the header already written, and none of the later blocks run
            ' for this beneficiary.
            If iRet = -1 Then
                Return -1
            End If
        End If

        'Parte 3 de 7
        'Contribuição à Previdência Oficial
        '-----------------------------------------------------------
        If oDrf.DedPrevOfic14 <> 0 Then
            ' The blocks run in this order: taxable income, official pension, dependents, withheld
            ' tax, private pension, alimony, then the exempt groups. Moving a block moves its
            ' lines within the beneficiary's record.
            With oDrf
                ' Every block reuses the same thirteen RegDirf02 fields. Each field is assigned
                ' again here, so values left by the taxable income block cannot appear on this
                ' line, even when that block ran.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevOfic13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass as in the taxable income block. It starts only after
            ' all thirteen DedPrevOfic months have been formatted.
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
            ' Example: with chkExigSusp unchecked the line begins "RTPO|", and with it checked or
            ' indeterminate it begins "ESPO|". The thirteen values follow in month order.
            RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTPO", "ESPO") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' This write comes after the taxable income write. Within a beneficiary, the RTRT or
            ' ESRT line, when one is due, therefore comes before this one.
            iRet = fGravaDirf(RegDirf02Tx)
            ' A failure here returns before the DedDp, IR and later blocks, so only the lines
            ' already written for this beneficiary remain.
            If iRet = -1 Then
                Return -1
            End If
        End If

        'Parte 4 de 7
        '-----------------------------------------------------------
        If oDrf.DedDp14 <> 0 Then
            ' The DedDp amounts go out under RTDP or ESDP, after the official pension line and
            ' before the withheld tax line.
            With oDrf
                ' DedDp14 is only the gate. The line carries DedDp01 to DedDp13, formatted with
                ' the same mask and the same cut as the other blocks.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.DedDp13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedDp13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass. Once it ends, Dir02Rend01 to Dir02Rend13 hold the
            ' DedDp amounts that go on the line.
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
            ' The chkExigSusp test runs again for each line. Every RT or ES line of a beneficiary
            ' therefore follows the state the check box has at the moment that line is built.
            RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTDP", "ESDP") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' The DedDp line is written only when DedDp14 is nonzero, and a -1 here skips every
            ' block after it.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        'Parte 5 de 7
        'Imposto Retido na Fonte
        '-----------------------------------------------------------
        If oDrf.IR14 <> 0 Then
            ' The withheld tax amounts come from IR01 to IR13. IR14 only decides whether this
            ' block runs at all.
            With oDrf
                ' Example: an IR01 of 98765.43 becomes "00000098765.43", then "0000009876543" once
                ' the character in the separator position is dropped.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.IR01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.IR02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.IR03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.IR04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.IR05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.IR06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.IR07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.IR08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.IR09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.IR10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.IR11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.IR12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.IR13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IR13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass, now over the thirteen IR amounts.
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
            ' The suspended tag is ESIR while the normal one is RTIRF. The two literals differ in
            ' length and share no common suffix, so each has to be kept exactly as written.
            RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTIRF", "ESIR") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' The withheld tax line goes out between the DedDp line and the private pension lines,
            ' in the block order described above.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        'Parte 6 de 7
        'Contribuição à Previdência Privada e a Fundos de Previdência
        'Complementar, Societário ou Instituidor, abertos ou fechados
        '-----------------------------------------------------------
        If oDrf.DedPrevPriv14 <> 0 Then
            ' Only this block writes two lines from one gate and depends on a lookup outside oDrf.
            ' A problem with that lookup sends control to tratarErro before either line of this
            ' block is written.
            With oDrf
                ' The 13 private pension amounts are formatted before the INFPC lookup. They stay
                ' in RegDirf02 until the amounts line below, and the INFPC write does not touch
                ' them.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DedPrevPriv13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass. The results stay in RegDirf02 across the INFPC write
            ' and are joined only after it.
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

            ' sDado is read as "type#content#value". The text before the first # goes to sTipo,
            ' the text between the first and second # goes to sConteudo, and everything after the
            ' second # goes to mVal. For example, "2#A#B" gives sTipo "2", sConteudo "A" and mVal
            ' "B". If either # is missing, InStr returns 0 and the length passed to Mid becomes
            ' negative. Mid then raises an error, which lands in tratarErro rather than producing
            ' a short line.
            sDado = oModObj.CR_f77GetExprGrupamento(P_EmpRubrica, vrCodGrupo, 207)
            ' Another example: "1#X#" gives sTipo "1", sConteudo "X" and an empty mVal, because
            ' Mid past the end returns an empty string. The plan line then becomes "INFPC|X||".
            iStart = 1
            ' The search from position 1 finds the first #. If sDado starts with #, iPosSep equals
            ' iStart and sTipo is empty. Val reads that as 0, so the type check below raises error
            ' 5.
            iPosSep = InStr(iStart, sDado, "#")
            ' iStart and iPosSep are Short, so a separator position past 32767 overflows and goes
            ' to the error handler.
            sTipo = Mid(sDado, iStart, CShort(iPosSep - iStart))
            ' iStart moves one past the first #, so the second search cannot find the same
            ' separator again.
            iStart = iPosSep + 1
            ' Only the next # is searched for, and any later # stays inside mVal. Example:
            ' "3#A#B#C" gives sConteudo "A" and mVal "B#C", which is written into the INFPC line
            ' unchanged.
            iPosSep = InStr(iStart, sDado, "#")
            ' When the two # signs are adjacent, as in "2##B", the length is 0 and sConteudo is
            ' empty. The INFPC line then carries an empty field: "INFPC||B|".
            sConteudo = Mid(sDado, iStart, CShort(iPosSep - iStart))
            ' iStart moves past the second #, so mVal starts at the character right after it.
            iStart = iPosSep + 1
            ' Mid without a length takes everything from iStart to the end. mVal therefore keeps
            ' trailing spaces and any further # signs exactly as the lookup returned them.
            mVal = Mid(sDado, iStart)
            ' A type other than 1 to 4 has no tag, so neither line can be written. It raises the
            ' error a malformed sDado raises, so tratarErro names the beneficiary.
            If Val(sTipo) <> 1 And Val(sTipo) <> 2 And Val(sTipo) <> 3 And Val(sTipo) <> 4 Then Err.Raise(5)

            ' The INFPC line must come before the amounts line it describes. Both come from a
            ' single lookup, so this block writes exactly one INFPC line and one amounts line per
            ' beneficiary.
            RegDirf02Tx = "INFPC|" & sConteudo & "|" & mVal & "|"

            ' If this write fails, the amounts line for the plan is not written either.
            iRet = fGravaDirf(RegDirf02Tx)
            ' Returning here means the DedPrevPriv amounts formatted above are never written.
            ' RegDirf02 still holds them, but every block of this function assigns a field before
            ' it reads it.
            If iRet = -1 Then
                Return -1
            End If

            ' Val reads the leading digits and ignores spaces, so " 3" and "3x" both count as 3.
            ' Only the values 1 to 4 select a tag, and each one still follows the RT or ES choice
            ' made by chkExigSusp.
            If Val(sTipo) = 1 Then
                ' Example: sTipo "1" with chkExigSusp unchecked starts the amounts line with
                ' "RTPP". Checked or indeterminate gives "ESPP".
                RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTPP", "ESPP")
            ElseIf Val(sTipo) = 2 Then
                ' sTipo "2" selects the FA pair, with the same RT or ES choice as the other types.
                RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTFA", "ESFA")
            ElseIf Val(sTipo) = 3 Then
                ' sTipo "3" selects the SP pair.
                RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTSP", "ESSP")
            ElseIf Val(sTipo) = 4 Then
                ' sTipo "4" selects the EP pair. The range check before the INFPC line means one
                ' of these four branches sets the tag on the normal path.
                RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTEP", "ESEP")
            End If
            ' This first join uses &= rather than =, because the tag chosen above has already
            ' started the line. After the tag, the layout matches the other monthly lines.
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' This write comes after the INFPC write, so the file shows the plan data first and
            ' its amounts on the next line.
            iRet = fGravaDirf(RegDirf02Tx)
            ' A failure here leaves the INFPC line written without its amounts line, and the
            ' alimony and exempt blocks do not run.
            If iRet = -1 Then
                Return -1
            End If
        End If

        'Parte 7 de 7
        'Pensão Alimentícia (valores pagos por decisão judicial a titulo de
        '                    pensão alimentícia, exceto os considerados
        '                    separadamente - parte acima)
        '-----------------------------------------------------------
        If oDrf.DedPensaoAl14 <> 0 Then
            ' The detail lookup takes its keys from the current oDrf row: company, branch,
            ' withholding code and identification. All of them, and TotalSet, are assigned before
            ' MontaSet is called.
            oDrfDet.CodEmpresa = oDrf.CodEmpresa
            oDrfDet.NroFilial = oDrf.NroFilial
            oDrfDet.CodRetencao = oDrf.CodRetencao
            oDrfDet.Identificacao = oDrf.Identificacao
            oDrfDet.TotalSet = True
            oDrfDet.MontaSet() 'Depende de Ordem (MontaSet)
            ' The loop runs while Retorno is 0 and advances only through LeProximo at the end of
            ' the body. If the set comes back empty, no INFPA or RTPA/ESPA line is written, even
            ' though DedPensaoAl14 is nonzero.
            Do While oDrfDet.Retorno = 0
                ' Each pass of the loop works on the detail row that MontaSet or the last
                ' LeProximo left current. It reads that row's RTPA fields, DepCPF, DepDtNascto,
                ' NomeBenef and DepRelacao.
                With oDrfDet
                    ' Each recipient in the set gets its own pair of lines: INFPA with the
                    ' recipient's data, then RTPA or ESPA with that recipient's 13 amounts.
                    RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 2)
                    ' These amounts come from the detail row, so the RTPA or ESPA line shows each
                    ' recipient's own months. DedPensaoAl14 on oDrf only decides whether the set
                    ' is read at all.
                    RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 2)
                End With
                ' The second pass runs inside the loop, once for each recipient, before either of
                ' that recipient's lines is built.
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
                'Pensão Alimentícia (valores pagos por decisão judicial)
                RegDirf02Tx = "INFPA|" & oDrfDet.DepCPF & "|"
                ' When DepDtNascto is not a date, the field is left empty. Otherwise it is written
                ' as year, two-digit month and two-digit day with no separators; for example, 5
                ' March 2010 gives "20100305". The year is not padded.
                If Not VBLibrary.VB6Methods.IsDate6(oDrfDet.DepDtNascto) Then
                    ' Example: a DepDtNascto that is not a date leaves "INFPA|cpf||" at this
                    ' point, with the empty date field between two pipes.
                    RegDirf02Tx &= "|"
                Else
                    ' The "0#" mask gives two digits for months and days below 10 and leaves 10 to
                    ' 31 unchanged. CDate converts the same value three times, once for each part.
                    RegDirf02Tx &= Year(CDate(oDrfDet.DepDtNascto)) & VBLibrary.VB6Methods.Format6(Month(CDate(oDrfDet.DepDtNascto)), "0#", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(CDate(oDrfDet.DepDtNascto)), "0#", 0, 0) & "|"
                End If
                ' Unlike the header name, this name is not cut to a maximum length.
                RegDirf02Tx &= fElimEsp(VBLibrary.VB6SpecialMethods.ByVal6(Of String)(oDrfDet.NomeBenef)) & "|"
                ' DepRelacao is written as stored, followed by the closing pipe.
                RegDirf02Tx &= oDrfDet.DepRelacao & "|"
                ' The INFPA line is written before the amounts, so a recipient's two lines always
                ' appear in that order.
                iRet = fGravaDirf(RegDirf02Tx)
                If iRet = -1 Then
                    ' Returning here leaves the pairs of earlier recipients in place, but writes
                    ' no amounts line for this recipient.
                    Return -1
                End If
                ' This starts a fresh line with =, replacing the INFPA text just written. The
                ' RegDirf02 fields still hold this recipient's amounts, because the INFPA line did
                ' not use them.
                RegDirf02Tx = If(chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' The amounts line follows its INFPA line directly. No other write happens between
                ' the two.
                iRet = fGravaDirf(RegDirf02Tx)
                If iRet = -1 Then
                    ' A failure here leaves this recipient's INFPA line without its amounts, and
                    ' LeProximo is not called for this set.
                    Return -1
                End If
                ' LeProximo must stay the last step of the body. The -1 returns above leave the
                ' loop before reaching it.
                oDrfDet.LeProximo()
            Loop
        End If

        ' The blocks from here on use fixed tags, and chkExigSusp does not switch them between RT
        ' and ES forms.
        If oDrf.ParcIsentaAposent14 <> 0 Then
            ' Each block from here on follows the same three steps: format thirteen months from
            ' oDrf, pass them through fFmtVlr13x2, then join them behind a fixed tag.
            With oDrf
                ' Example: a ParcIsentaAposent02 of 1234.5 becomes "0000000123450" before the
                ' second pass.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.ParcIsentaAposent13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass, over the ParcIsentaAposent amounts.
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
            ' RIP65 is written whatever the state of chkExigSusp, so a run with the box checked
            ' still uses this tag.
            RegDirf02Tx = "RIP65|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failure here returns before the DiariasAjudaCusto block and the blocks after it.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' The DiariasAjudaCusto group is gated by its 14 field, and its line carries months 01 to
        ' 13.
        If oDrf.DiariasAjudaCusto14 <> 0 Then
            With oDrf
                ' Each month follows the cut described for the taxable income block, so every
                ' value here is 13 digits before the second pass.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.DiariasAjudaCusto13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass, over the DiariasAjudaCusto amounts.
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
            ' The layout is the same fourteen-pipe layout as RIP65, with RIDAC as the fixed tag.
            RegDirf02Tx = "RIDAC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failure here returns before the IndenRescContrTrab, AbonoPecuniario and later
            ' groups.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' The IndenRescContrTrab group comes next. Its line goes out only when
        ' IndenRescContrTrab14 is nonzero.
        If oDrf.IndenRescContrTrab14 <> 0 Then
            With oDrf
                ' The fields are assigned again from IndenRescContrTrab01 to 13, replacing what
                ' the DiariasAjudaCusto block left there.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.IndenRescContrTrab13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass, over the IndenRescContrTrab amounts.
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
            ' RIIRP is the fixed tag for this group, followed by the thirteen values and the
            ' closing pipe.
            RegDirf02Tx = "RIIRP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' As in every block, any return other than -1 counts as success, and execution goes on
            ' to the next group.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' The AbonoPecuniario group is gated by its 14 field, like the monthly groups before it.
        If oDrf.AbonoPecuniario14 <> 0 Then
            With oDrf
                ' The thirteen AbonoPecuniario months go into the same shared fields, in month
                ' order.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.AbonoPecuniario13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass, over the AbonoPecuniario amounts.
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
            ' RIAP has four letters while most fixed tags here have five. The tag stands alone
            ' before the first pipe, so its length changes nothing else on the line.
            RegDirf02Tx = "RIAP|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failure here returns before the PensaoAposRefor, VoluntarioFifa and later groups.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' The PensaoAposRefor group uses the same monthly layout under its own fixed tag.
        If oDrf.PensaoAposRefor14 <> 0 Then
            With oDrf
                ' Months 01 to 13 of PensaoAposRefor overwrite the shared fields, so the line
                ' below shows only this group's values.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.PensaoAposRefor13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass, over the PensaoAposRefor amounts.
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
            ' RIMOG is the fixed tag for this group, and chkExigSusp plays no part in it.
            RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' The RIMOG line is written before the VoluntarioFifa line, in the order of the
            ' blocks.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' The VoluntarioFifa group is gated by its 14 field and written with the monthly layout.
        If oDrf.VoluntarioFifa14 <> 0 Then
            With oDrf
                ' The VoluntarioFifa months 01 to 13 are formatted into the shared fields, just as
                ' in the blocks above.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VoluntarioFifa13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass, over the VoluntarioFifa amounts.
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
            ' RIVC is one of the two four-letter fixed tags. The line layout after it matches the
            ' other monthly lines.
            RegDirf02Tx = "RIVC|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failure here returns before the MedicoResidente group and the single-value lines
            ' that follow.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' MedicoResidente is the last group with monthly values. After it, each block writes only
        ' one amount.
        If oDrf.MedicoResidente14 <> 0 Then
            With oDrf
                ' The thirteen MedicoResidente months take over the shared fields, in month order.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente01, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente02, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente03, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente04, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente05, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente06, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente07, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente08, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente09, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente10, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente11, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente12, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VBLibrary.VB6Methods.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.MedicoResidente13, "00000000000.00", 0, 0), 2)
            End With
            ' This is the same second pass, over the MedicoResidente amounts.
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
            ' RIBMR closes the run of fixed-tag monthly lines, with the same fourteen pipes as the
            ' others.
            RegDirf02Tx = "RIBMR|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' After this write, only the single-value blocks remain, and each is gated by its own
            ' field.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' This amount is a single annual value with no monthly fields. Only Dir02Rend01 is set,
        ' and the line carries that one value. Fields 02 to 13 still hold what the previous block
        ' left there, but they are not written.
        If oDrf.LucrosDividPagos1996 <> 0 Then
            ' LucrosDividPagos1996 is both the gate and the amount, so a nonzero value always
            ' appears on its own line.
            With oDrf
                ' Example: 1500 formats as "00000000015.00" and becomes "0000000001500". Only this
                ' one field is passed to fFmtVlr13x2.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.LucrosDividPagos1996, "00000000000.00", 0, 0), 2)
            End With
            ' Only Dir02Rend01 goes through the second pass. The other twelve fields are neither
            ' changed nor read here.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The line has the tag, one value and a closing pipe, two pipes in all, in the shape
            ' "RIL96|v|".
            RegDirf02Tx = "RIL96|" & RegDirf02.Dir02Rend01 & "|"
            ' A failure here returns before the RIPTS and RIO lines.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' Same single-value layout as RIL96, tested and written from the same field.
        If oDrf.VlrPagTitualSocioEPP <> 0 Then
            ' VlrPagTitualSocioEPP is read directly, with no monthly breakdown.
            With oDrf
                ' The value uses the same 11-plus-2 cut, so a number whose integer part needs more
                ' than 11 digits loses one in the middle, as in the monthly blocks.
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.VlrPagTitualSocioEPP, "00000000000.00", 0, 0), 2)
            End With
            ' This is the single-field second pass, as in RIL96.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The shape is "RIPTS|v|": one value between the tag and the closing pipe.
            RegDirf02Tx = "RIPTS|" & RegDirf02.Dir02Rend01 & "|"
            ' This write comes after RIL96 and before RIO, in the order of the blocks.
            iRet = fGravaDirf(RegDirf02Tx)
            If iRet = -1 Then
                Return -1
            End If
        End If

        ' This block writes the 14 total itself, not the monthly amounts.
        If oDrf.OutrRendIsentos14 <> 0 Then
            ' OutrRendIsentos14 here is both the gate and the amount written, so months 01 to 13
            ' of this group never reach the file.
            With oDrf
                ' Example: an OutrRendIsentos14 of 250 becomes "00000000250.00" and then
                ' "0000000025000".
                RegDirf02.Dir02Rend01 = VB.Left(VBLibrary.VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(.OutrRendIsentos14, "00000000000.00", 0, 0), 2)
            End With
            ' This is the single-field second pass, on the annual amount.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The description is cut to 60 characters but, unlike the beneficiary names, is not
            ' passed through fElimEsp.
            RegDirf02Tx = "RIO|" & RegDirf02.Dir02Rend01 & "|" & VB.Left(oDrf.OutrRendIsentosDenom, 60) & "|"
            ' Example: a denomination of 75 characters keeps its first 60. A shorter one is
            ' written whole, and an empty one gives "RIO|v||".
            iRet = fGravaDirf(RegDirf02Tx)
            ' RIO is the last block, so a failure here leaves every earlier line for the
            ' beneficiary already written.
            If iRet = -1 Then
                Return -1
            End If
        End If


        ' Reaching this point means every applicable block was written.
        Return 0

' tratarErro receives any runtime error raised after On Error, including errors that called
' routines do not handle themselves. The message carries the branch and the external registration
' number, so the log points at the beneficiary being written.
tratarErro:
        'Foi necessário alterar o tratamento de erro, se for implementado no
        'Chamador poderia gerar loops indesejados
        iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & CStr(oDrf.NroMatrExterno))
        ' A 4 resumes at the statement that failed, so a persistent cause such as a malformed
        ' sDado raises the same error again and comes back here. A 5 continues with the next
        ' statement and leaves whatever the failed statement should have set at its previous
        ' value. Any other answer ends with -1, which the caller cannot tell apart from a failed
        ' write.
        Select Case iResp
            ' Case 4 and Case 5 both keep execution inside fGeraReg2. Only the other answers
            ' return to the caller.
            Case 4
                ' Resume runs the failing statement again with the inputs it had. After the
                ' Err.Raise on an unknown sTipo, it runs the raise itself again.
                Resume
            ' Case 5 moves on from the failed statement without repeating it.
            Case 5
                ' If the failure happened inside the alimony loop, Resume Next stays in that loop,
                ' so the remaining statements of that pass, LeProximo included, still run.
                Resume Next
        End Select
        ' This return also ends the alimony loop when the error came from inside it, so no further
        ' detail rows are read. Lines written before the error stay written.
        Return -1

    End Function
End Class
