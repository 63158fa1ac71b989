Partial Class f76Dirf2018ES
    Inherits VBLibrary.VB6Form

#Region "Funções do Relatório"

    ''' <summary>
    ''' Writes every line for the current beneficiary in oDrf, in the order of the blocks below. It
    ''' returns -1 through the error handler or when fGravaDirf fails. A result of -1 from fGravaDirf
    ''' at any step stops the function before any later line is written.
    ''' </summary>
    Private Function fGeraReg2() As Short

        ' Holds the result of fGravaDirf, where -1 means the write failed. The error handler later
        ' reuses it for the result of CR_TrataErros.
        Dim lRet As Short
        ' Starts empty so the Trim tests work before any fetch. Within this function it is filled
        ' by CR_f77GetExprGrupamento for group 207, once in the header step for TipoPessoa 1 and
        ' again in the private-pension block, and only those two places read it.
        Dim vCodExpr As String = ""
        ' Start position of the part of a compound expression being cut out, 1-based as InStr and
        ' Mid$ expect. For "2#045#A,B" it is 1, then 3, then 7.
        Dim vPosIni As Short
        ' Position of the "#" that ends the current part, as InStr returns it. For "2#045#A,B" it
        ' is 2 and then 6, so the part lengths are 2 - 1 = 1 and 6 - 3 = 3.
        Dim vPosFim As Short
        ' Stays empty when the expression is empty, and Val then gives 0.
        Dim vNaturezaRecebimento As String = ""
        ' Gets the text between the first and second "#" of a compound expression and becomes the
        ' second field of the INFPC line. It stays empty when the expression is empty or is a
        ' single nature from "1" to "4", and in those cases no INFPC line is written.
        Dim vCodOutrosRendiment As String = ""
        ' Holds everything after the second "#" of the expression, unchanged.
        Dim vListaSerie As Object

        ' Any runtime error in parsing, formatting or writing jumps to Trata_Erro. This includes
        ' the Mid$ calls and the date conversion.
        On Error GoTo Trata_Erro

        ' This condition skips the beneficiary entirely. No line is written, and the function
        ' returns its default of 0.
        If (opSitEst(3).Value And (vtSitEst(oDrf.NroFilial) = "E")) Then
            ' The skip is decided per branch. vtSitEst is indexed by oDrf.NroFilial, so while
            ' opSitEst(3) is set, every beneficiary with a NroFilial whose entry is "E" is
            ' skipped, and beneficiaries of other branches are processed normally.
            Exit Function
        End If

        ' Any exit before the end of the function from here on returns -1.
        fGeraReg2 = -1


        ' Rendimentos sujeitos a tabela progressiva
        If ((oDrf.Rend14 <> 0) Or (oDrf.DedPrevOfic14 <> 0) Or (oDrf.DedPrevPriv14 <> 0) Or (oDrf.DedDp14 <> 0) Or (oDrf.DedPensaoAl14 <> 0) Or (oDrf.IR14 <> 0) Or (oDrf.IndenRescContrTrab14 <> 0) Or (oDrf.OutrRendIsentos14 <> 0)) Then
            ' The header line is written only when at least one of the eight annual totals tested
            ' above is nonzero. The exempt-income blocks further down test their own fields, so
            ' they can write lines even when this header was not written.
            If (oDrf.TipoPessoa = 1) Then
                ' Naturera de rendimento do recebimento, caso for 1 = judicial, colocar 'S' no campo da DIRF, caso contrario, enviar em branco.
                vCodExpr = oModObj.CR_f77GetExprGrupamento(P_EmpRubrica, vrCodGrupo, 207)
                ' The BPFDEC line is laid out as code, identification, name cut to 60 characters
                ' after fElimEsp, an empty field, a fixed "S", and the N/S field added below.
                RegDirf02Tx = "BPFDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(oDrf.NomeBenef), 60) & "||"
                ' This fixed "S" is added to every TipoPessoa 1 header, whatever the group 207
                ' expression holds. Only the field after it depends on the expression.
                RegDirf02Tx = RegDirf02Tx & "S" & "|"
                ' The last field of the BPFDEC line is "N" when the expression is empty or is
                ' exactly one of "1" to "4". Any other non-empty expression, meaning the compound
                ' form parsed further down, gives "S".
                If (Trim(vCodExpr) = "") Then
                    ' An expression made only of blanks also lands here, since Trim reduces it to
                    ' "". For example, a result of "   " gives a header ending in "||S|N|".
                    RegDirf02Tx = RegDirf02Tx & "N|"
                    ' Para o caso de não haver rubrica do tipo natureza do recebimento, então não preencher.
                ElseIf ((Trim(vCodExpr) = "1") Or (Trim(vCodExpr) = "2") Or (Trim(vCodExpr) = "3") Or (Trim(vCodExpr) = "4")) Then
                    ' Trim is applied before each comparison, so " 3 " also counts as the single
                    ' nature 3 and gives "N".
                    RegDirf02Tx = RegDirf02Tx & "N|"
                Else
                    ' The header does not check the compound form itself, so any other text,
                    ' usable or not, gives "S" here. An expression the private-pension block
                    ' cannot use raises its error only in that block, and that block runs only
                    ' when DedPrevPriv14 is nonzero.
                    RegDirf02Tx = RegDirf02Tx & "S|"
                End If
            Else
                ' Any TipoPessoa other than 1 gets BPJDEC, with the name cut to 150 characters and
                ' no further fields.
                RegDirf02Tx = "BPJDEC|" & oDrf.Identificacao & "|" & Strings.Left(fElimEsp(oDrf.NomeBenef), 150) & "|"
            End If

            ' A result of -1 stops output for this beneficiary, so none of the value lines below
            ' are written.
            lRet = fGravaDirf(RegDirf02Tx)
            If (lRet = -1) Then Exit Function

        End If

        ' The taxable income block runs only when the annual total (field 14) is nonzero. Fields
        ' 01 to 13 become the 13 columns of the line, and field 14 itself is never written.
        If (oDrf.Rend14 <> 0) Then
            ' Fields Rend01 to Rend13 map one to one onto slots Dir02Rend01 to Dir02Rend13, so a
            ' slot's position on the line matches its field number.
            With oDrf
                ' Each amount becomes a 13-digit field with no separator. Format gives 11 integer
                ' digits, the separator and 2 decimals, and Left 11 plus Right 2 drop the
                ' separator. For example, 1234.5 formats as "00000001234.50" and is written as
                ' "0000000123450". The layout holds only for non-negative amounts below
                ' 100,000,000,000, since a minus sign or a twelfth integer digit would take one of
                ' the 11 leading places.
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.Rend01, "00000000000.00"), 11) & Strings.Right(Format(.Rend01, "00000000000.00"), 2)
                ' Left 11 and Right 2 cut by position instead of searching for a point, so the
                ' result is the same whichever one-character decimal separator the current culture
                ' gives Format. The pattern has no grouping comma, so no thousands separators
                ' appear.
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.Rend02, "00000000000.00"), 11) & Strings.Right(Format(.Rend02, "00000000000.00"), 2)
                ' Format rounds to two decimals before the separator is dropped. For example,
                ' 7.126 formats as "00000000007.13" and is written as "0000000000713".
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.Rend03, "00000000000.00"), 11) & Strings.Right(Format(.Rend03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.Rend04, "00000000000.00"), 11) & Strings.Right(Format(.Rend04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.Rend05, "00000000000.00"), 11) & Strings.Right(Format(.Rend05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.Rend06, "00000000000.00"), 11) & Strings.Right(Format(.Rend06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.Rend07, "00000000000.00"), 11) & Strings.Right(Format(.Rend07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.Rend08, "00000000000.00"), 11) & Strings.Right(Format(.Rend08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.Rend09, "00000000000.00"), 11) & Strings.Right(Format(.Rend09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.Rend10, "00000000000.00"), 11) & Strings.Right(Format(.Rend10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.Rend11, "00000000000.00"), 11) & Strings.Right(Format(.Rend11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.Rend12, "00000000000.00"), 11) & Strings.Right(Format(.Rend12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.Rend13, "00000000000.00"), 11) & Strings.Right(Format(.Rend13, "00000000000.00"), 2)
            End With

            ' fFmtVlr13x2 always receives the 13-digit string built above, with the separator
            ' already removed.
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Each slot is replaced by whatever fFmtVlr13x2 returns, so the text that reaches the
            ' line is that result and not the 13-digit string built above.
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

            ' When chkExigSusp is unchecked (0), the taxable blocks use the RT codes. Any other
            ' value switches every one of them to the ES codes for suspended liability. The line
            ' is the code, then 13 pipe-separated amounts, then a closing pipe.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTRT", "ESRT") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            ' The line is built in several steps: the code and slots 01 to 03 first, then two
            ' slots per step, which keeps the amounts in month order 01 to 13.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            ' After this step the line has the code followed by 14 pipes, one before each amount
            ' and one closing the line.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' fGravaDirf receives the whole line at once. Only a result of -1 counts as failure,
            ' and any other value lets the next block run.
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The social-security deduction block uses the same layout as the income block, with RTPO
        ' or ESPO as the code.
        If (oDrf.DedPrevOfic14 <> 0) Then
            ' The steps are the same as in the income block, applied to DedPrevOfic01 to
            ' DedPrevOfic13. RegDirf02 is shared by all blocks, so all 13 slots are set again here
            ' before use.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.DedPrevOfic01, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.DedPrevOfic02, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.DedPrevOfic03, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.DedPrevOfic04, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.DedPrevOfic05, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.DedPrevOfic06, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.DedPrevOfic07, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.DedPrevOfic08, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.DedPrevOfic09, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.DedPrevOfic10, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.DedPrevOfic11, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.DedPrevOfic12, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.DedPrevOfic13, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevOfic13, "00000000000.00"), 2)
            End With

            ' Each block follows the same order of steps: format, then fFmtVlr13x2, then
            ' concatenation. The concatenation reads the slots as they stand, so skipping this
            ' pass would put the unconverted strings on the line.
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

            ' Only the four-letter code differs from the income line. The 13 amounts follow in the
            ' same order and end with the same closing pipe.
            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPO", "ESPO") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Blocks run in the fixed order of this function, so when both exist the
            ' social-security line always comes after the income line.
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The dependants deduction block follows the same layout, with RTDP or ESDP.
        If (oDrf.DedDp14 <> 0) Then
            ' DedDp01 to DedDp13 fill the 13 slots and overwrite the social-security values the
            ' previous block left there.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.DedDp01, "00000000000.00"), 11) & Strings.Right(Format(.DedDp01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.DedDp02, "00000000000.00"), 11) & Strings.Right(Format(.DedDp02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.DedDp03, "00000000000.00"), 11) & Strings.Right(Format(.DedDp03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.DedDp04, "00000000000.00"), 11) & Strings.Right(Format(.DedDp04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.DedDp05, "00000000000.00"), 11) & Strings.Right(Format(.DedDp05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.DedDp06, "00000000000.00"), 11) & Strings.Right(Format(.DedDp06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.DedDp07, "00000000000.00"), 11) & Strings.Right(Format(.DedDp07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.DedDp08, "00000000000.00"), 11) & Strings.Right(Format(.DedDp08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.DedDp09, "00000000000.00"), 11) & Strings.Right(Format(.DedDp09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.DedDp10, "00000000000.00"), 11) & Strings.Right(Format(.DedDp10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.DedDp11, "00000000000.00"), 11) & Strings.Right(Format(.DedDp11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.DedDp12, "00000000000.00"), 11) & Strings.Right(Format(.DedDp12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.DedDp13, "00000000000.00"), 11) & Strings.Right(Format(.DedDp13, "00000000000.00"), 2)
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

            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTDP", "ESDP") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failure here stops the function before the tax-withheld block. The file then holds
            ' the header and any earlier value lines for this beneficiary, but nothing after them.
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The tax withheld block follows the same layout. Its codes are RTIRF and ESIR, exactly as
        ' written here.
        If (oDrf.IR14 <> 0) Then
            ' Like the other monthly blocks, this one is gated only by its field 14. A zero
            ' withholding total therefore writes no tax line, even if some month from IR01 to IR13
            ' is nonzero.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.IR01, "00000000000.00"), 11) & Strings.Right(Format(.IR01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.IR02, "00000000000.00"), 11) & Strings.Right(Format(.IR02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.IR03, "00000000000.00"), 11) & Strings.Right(Format(.IR03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.IR04, "00000000000.00"), 11) & Strings.Right(Format(.IR04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.IR05, "00000000000.00"), 11) & Strings.Right(Format(.IR05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.IR06, "00000000000.00"), 11) & Strings.Right(Format(.IR06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.IR07, "00000000000.00"), 11) & Strings.Right(Format(.IR07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.IR08, "00000000000.00"), 11) & Strings.Right(Format(.IR08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.IR09, "00000000000.00"), 11) & Strings.Right(Format(.IR09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.IR10, "00000000000.00"), 11) & Strings.Right(Format(.IR10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.IR11, "00000000000.00"), 11) & Strings.Right(Format(.IR11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.IR12, "00000000000.00"), 11) & Strings.Right(Format(.IR12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.IR13, "00000000000.00"), 11) & Strings.Right(Format(.IR13, "00000000000.00"), 2)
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

            RegDirf02Tx = If(chkExigSusp.Value = 0, "RTIRF", "ESIR") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' When they exist, the tax line comes after the income, social-security and dependants
            ' lines and before the private-pension lines.
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The private-pension block formats its 13 amounts first. Its record code depends on the
        ' nature read from group 207 below.
        If (oDrf.DedPrevPriv14 <> 0) Then
            ' DedPrevPriv01 to DedPrevPriv13 fill the slots before the expression is read. Nothing
            ' between here and the value line changes RegDirf02, so the INFPC write in between
            ' leaves these amounts intact.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.DedPrevPriv01, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.DedPrevPriv02, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.DedPrevPriv03, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.DedPrevPriv04, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.DedPrevPriv05, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.DedPrevPriv06, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.DedPrevPriv07, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.DedPrevPriv08, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.DedPrevPriv09, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.DedPrevPriv10, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.DedPrevPriv11, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.DedPrevPriv12, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.DedPrevPriv13, "00000000000.00"), 11) & Strings.Right(Format(.DedPrevPriv13, "00000000000.00"), 2)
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

            ' The expression is fetched again here rather than reused from the header step,
            ' because that step only runs when TipoPessoa is 1 and one of the header totals is
            ' nonzero. In every other case vCodExpr would still be its initial empty string at
            ' this point.
            vCodExpr = oModObj.CR_f77GetExprGrupamento(P_EmpRubrica, vrCodGrupo, 207)
            ' With an empty expression, vNaturezaRecebimento stays empty, Val gives 0 and the
            ' check below raises error 5. A nonzero private-pension total with no group 207
            ' expression therefore goes to the error handler.
            If (Trim(vCodExpr) <> "") Then
                ' A single value from "1" to "4" is the nature itself, and no INFPC line is
                ' written for it.
                If ((Trim(vCodExpr) = "1") Or (Trim(vCodExpr) = "2") Or (Trim(vCodExpr) = "3") Or (Trim(vCodExpr) = "4")) Then
                    ' The untrimmed text is kept. Val skips blanks, so a value such as " 3 " still
                    ' selects nature 3 below.
                    vNaturezaRecebimento = vCodExpr
                Else
                    ' A compound expression has the form nature#code#list; for example "2#045#A,B"
                    ' gives nature "2", code "045" and list "A,B". With fewer than two "#"
                    ' characters InStr returns 0, the length passed to Mid$ becomes negative, and
                    ' the resulting runtime error goes to Trata_Erro. A "#" in the first position
                    ' gives an empty nature, which Val later reads as 0.
                    vPosIni = 1
                    ' This is the first "#". For "2#045#A,B" InStr returns 2, so the nature is the
                    ' single character at position 1.
                    vPosFim = InStr(vPosIni, vCodExpr, "#")
                    ' The length is vPosFim - vPosIni, which leaves out the "#" itself; for the
                    ' example that is 2 - 1 = 1 character, "2".
                    vNaturezaRecebimento = Mid$(vCodExpr, vPosIni, vPosFim - vPosIni)
                    ' Moves past the "#" so the next search starts at the code, at position 3 in
                    ' the example.
                    vPosIni = vPosFim + 1
                    ' The search starts after the first "#", so it finds the second one, at
                    ' position 6 in the example.
                    vPosFim = InStr(vPosIni, vCodExpr, "#")
                    ' For the example, 6 - 3 = 3 characters give "045". Two adjacent "#"
                    ' characters give a length of 0 and an empty code, which is still written as
                    ' an empty INFPC field.
                    vCodOutrosRendiment = Mid$(vCodExpr, vPosIni, vPosFim - vPosIni)
                    ' Now points just past the second "#", at position 7 in the example.
                    vPosIni = vPosFim + 1
                    ' Mid$ with no length takes the rest of the text, "A,B" in the example. If the
                    ' text ends at the second "#", the start is past the end and the list is
                    ' empty.
                    vListaSerie = Mid$(vCodExpr, vPosIni)

                    'PREENCHE O CODIGO, DESCRICAO  E VALOR DE INFORMACOES COMPLEMENTARES DO REG03.
                    RegDirf02Tx = "INFPC" & "|" & vCodOutrosRendiment & "|" & vListaSerie & "|"
                    ' The INFPC line is written only for the compound expression, and always
                    ' before the private-pension value line that follows.
                    lRet = fGravaDirf(RegDirf02Tx)

                    ' A failed INFPC write exits with -1 before the private-pension value line is
                    ' built, so that value line is not written without its INFPC line.
                    If (lRet = -1) Then Exit Function
                End If
            End If

            ' Only a nature of 1 to 4 selects the record code for the private-pension line. The
            ' prefix follows the same RT/ES rule as the other taxable blocks. Any other nature has
            ' no record code, so it raises the error a malformed expression raises.
            If Val(vNaturezaRecebimento) <> 1 And Val(vNaturezaRecebimento) <> 2 And Val(vNaturezaRecebimento) <> 3 And Val(vNaturezaRecebimento) <> 4 Then Err.Raise(5)
            ' The four natures map to PP, FA, SP and EP after the RT or ES prefix. For example,
            ' nature 3 with chkExigSusp unchecked gives "RTSP".
            If (Val(vNaturezaRecebimento) = 1) Then
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPP", "ESPP")
            ElseIf (Val(vNaturezaRecebimento) = 2) Then
                ' Val compares the number and not the text, so a nature written as "02" also lands
                ' in this branch.
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTFA", "ESFA")
            ElseIf (Val(vNaturezaRecebimento) = 3) Then
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTSP", "ESSP")
            ElseIf (Val(vNaturezaRecebimento) = 4) Then
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTEP", "ESEP")
            End If

            ' These 13 amounts are added to the record code chosen above.
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' The nature comes from one expression, so one call writes the whole DedPrevPriv
            ' amount under a single private-pension code.
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The alimony block writes one pair of lines per dependant found in oDrfDet, and nothing
        ' else.
        If (oDrf.DedPensaoAl14 <> 0) Then
            ' The detail set is selected by company, branch, retention code and identification.
            ' Copying them from oDrf ties the dependants to the beneficiary being written, and a
            ' key left over from an earlier beneficiary would select that beneficiary's rows.
            oDrfDet.CodEmpresa = oDrf.CodEmpresa
            oDrfDet.NroFilial = oDrf.NroFilial
            oDrfDet.CodRetencao = oDrf.CodRetencao
            oDrfDet.Identificacao = oDrf.Identificacao
            oDrfDet.TotalSet = True
            ' TotalSet and the four keys have to be set before MontaSet so that the set is built
            ' for this beneficiary.
            oDrfDet.MontaSet()

            ' The loop runs once per detail row of the set built from the four keys copied from
            ' oDrf, so each dependant's rows belong to this beneficiary. LeProximo has to stay the
            ' last step of the body, because the loop advances only through it and ends when
            ' Retorno is no longer 0. Nothing is written when the first read already leaves
            ' Retorno nonzero.
            Do While (oDrfDet.Retorno = 0)
                ' Imprime pensao alimenticia
                With oDrfDet
                    ' Visual Basic names are not case sensitive, so oDrfDet.RtPa01 and .RTPA01
                    ' refer to the same member of oDrfDet.
                    RegDirf02.Dir02Rend01 = Strings.Left(Format(oDrfDet.RtPa01, "00000000000.00"), 11) & Strings.Right(Format(.RTPA01, "00000000000.00"), 2)
                    ' All 13 slots are set again for each detail row, so no amount carries over
                    ' from the previous dependant or from an earlier block.
                    RegDirf02.Dir02Rend02 = Strings.Left(Format(oDrfDet.RtPa02, "00000000000.00"), 11) & Strings.Right(Format(.RTPA02, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend03 = Strings.Left(Format(oDrfDet.RtPa03, "00000000000.00"), 11) & Strings.Right(Format(.RTPA03, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend04 = Strings.Left(Format(oDrfDet.RtPa04, "00000000000.00"), 11) & Strings.Right(Format(.RTPA04, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend05 = Strings.Left(Format(oDrfDet.RtPa05, "00000000000.00"), 11) & Strings.Right(Format(.RTPA05, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend06 = Strings.Left(Format(oDrfDet.RtPa06, "00000000000.00"), 11) & Strings.Right(Format(.RTPA06, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend07 = Strings.Left(Format(oDrfDet.RtPa07, "00000000000.00"), 11) & Strings.Right(Format(.RTPA07, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend08 = Strings.Left(Format(oDrfDet.RtPa08, "00000000000.00"), 11) & Strings.Right(Format(.RTPA08, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend09 = Strings.Left(Format(oDrfDet.RtPa09, "00000000000.00"), 11) & Strings.Right(Format(.RTPA09, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend10 = Strings.Left(Format(oDrfDet.RtPa10, "00000000000.00"), 11) & Strings.Right(Format(.RTPA10, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend11 = Strings.Left(Format(oDrfDet.RtPa11, "00000000000.00"), 11) & Strings.Right(Format(.RTPA11, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend12 = Strings.Left(Format(oDrfDet.RtPa12, "00000000000.00"), 11) & Strings.Right(Format(.RTPA12, "00000000000.00"), 2)
                    RegDirf02.Dir02Rend13 = Strings.Left(Format(oDrfDet.RtPa13, "00000000000.00"), 11) & Strings.Right(Format(.RTPA13, "00000000000.00"), 2)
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

                ' The INFPA line is laid out as CPF, birth date, name after fElimEsp, and
                ' relation. Unlike the header, the name is not cut to a length.
                RegDirf02Tx = "INFPA" & "|" & oDrfDet.DepCPF & "|"
                ' An invalid or missing birth date still writes an empty field, so the name and
                ' relation stay in their positions.
                If Not IsDate(oDrfDet.DepDtNascto) Then
                    RegDirf02Tx = RegDirf02Tx & "|"
                Else
                    ' The date is written as yyyymmdd. For example, 5 March 2010 becomes
                    ' "20100305", with month and day padded to two digits.
                    RegDirf02Tx = RegDirf02Tx & CStr(Year(CDate(oDrfDet.DepDtNascto))) & Format$(Month(CDate(oDrfDet.DepDtNascto)), "0#") & Format$(Day(CDate(oDrfDet.DepDtNascto)), "0#") & "|"
                End If
                ' The name is read from the detail row in oDrfDet and not from oDrf, so each INFPA
                ' line carries the name stored for that row.
                RegDirf02Tx = RegDirf02Tx & fElimEsp(oDrfDet.NomeBenef) & "|"
                ' DepRelacao is written as stored, followed by the pipe that closes the INFPA
                ' line.
                RegDirf02Tx = RegDirf02Tx & oDrfDet.DepRelacao & "|"

                ' The INFPA line for a dependant always comes before that dependant's RTPA or ESPA
                ' line. The amounts were formatted before it so that both lines refer to the same
                ' detail row.
                lRet = fGravaDirf(RegDirf02Tx)
                ' If the INFPA write fails, the function exits with -1. That dependant keeps its
                ' INFPA line but gets no amounts line, and later dependants are not read.
                If (lRet = -1) Then Exit Function

                ' RTPA or ESPA carries this dependant's 13 amounts.
                RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                lRet = fGravaDirf(RegDirf02Tx)
                ' A failed amounts line also exits before LeProximo is called for this row.
                If (lRet = -1) Then Exit Function
                ' This is the only step that advances the detail set.
                oDrfDet.LeProximo()
            Loop
        End If
        ' The exempt-income blocks from here on use fixed codes, and chkExigSusp has no effect on
        ' them. Each block is written only when its own annual total (field 14) is nonzero.
        If (oDrf.ParcIsentaAposent14 <> 0) Then
            ' The only exempt totals that are also in the header condition are
            ' IndenRescContrTrab14 and OutrRendIsentos14. So RIP65, RIDAC, RIAP, RIMOG, RIVC,
            ' RIBMR, RIL96 and RIPTS can be written for a beneficiary whose header line was not
            ' written.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.ParcIsentaAposent01, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.ParcIsentaAposent02, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.ParcIsentaAposent03, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.ParcIsentaAposent04, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.ParcIsentaAposent05, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.ParcIsentaAposent06, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.ParcIsentaAposent07, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.ParcIsentaAposent08, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.ParcIsentaAposent09, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.ParcIsentaAposent10, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.ParcIsentaAposent11, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.ParcIsentaAposent12, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.ParcIsentaAposent13, "00000000000.00"), 11) & Strings.Right(Format(.ParcIsentaAposent13, "00000000000.00"), 2)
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

            ' The exempt lines use the same layout as the taxable ones: code, 13 amounts, closing
            ' pipe.
            RegDirf02Tx = "RIP65" & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The allowances block uses code RIDAC, with no ES variant.
        If (oDrf.DiariasAjudaCusto14 <> 0) Then
            ' DiariasAjudaCusto01 to DiariasAjudaCusto13 replace the retirement amounts the block
            ' above left in the slots.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.DiariasAjudaCusto01, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.DiariasAjudaCusto02, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.DiariasAjudaCusto03, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.DiariasAjudaCusto04, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.DiariasAjudaCusto05, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.DiariasAjudaCusto06, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.DiariasAjudaCusto07, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.DiariasAjudaCusto08, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.DiariasAjudaCusto09, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.DiariasAjudaCusto10, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.DiariasAjudaCusto11, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.DiariasAjudaCusto12, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.DiariasAjudaCusto13, "00000000000.00"), 11) & Strings.Right(Format(.DiariasAjudaCusto13, "00000000000.00"), 2)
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

            RegDirf02Tx = "RIDAC" & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' A failed RIDAC write stops the function before the indemnity block and every block
            ' after it.
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The contract-termination indemnity block uses code RIIRP.
        If (oDrf.IndenRescContrTrab14 <> 0) Then
            ' IndenRescContrTrab14 is one of the header's trigger totals. Reaching this block with
            ' it nonzero means the header step ran and its write did not return -1.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.IndenRescContrTrab01, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.IndenRescContrTrab02, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.IndenRescContrTrab03, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.IndenRescContrTrab04, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.IndenRescContrTrab05, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.IndenRescContrTrab06, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.IndenRescContrTrab07, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.IndenRescContrTrab08, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.IndenRescContrTrab09, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.IndenRescContrTrab10, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.IndenRescContrTrab11, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.IndenRescContrTrab12, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.IndenRescContrTrab13, "00000000000.00"), 11) & Strings.Right(Format(.IndenRescContrTrab13, "00000000000.00"), 2)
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

            RegDirf02Tx = "RIIRP" & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The pecuniary-bonus block uses code RIAP.
        If (oDrf.AbonoPecuniario14 <> 0) Then
            ' AbonoPecuniario01 to AbonoPecuniario13 become the 13 RIAP columns in month order.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.AbonoPecuniario01, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.AbonoPecuniario02, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.AbonoPecuniario03, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.AbonoPecuniario04, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.AbonoPecuniario05, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.AbonoPecuniario06, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.AbonoPecuniario07, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.AbonoPecuniario08, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.AbonoPecuniario09, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.AbonoPecuniario10, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.AbonoPecuniario11, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.AbonoPecuniario12, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.AbonoPecuniario13, "00000000000.00"), 11) & Strings.Right(Format(.AbonoPecuniario13, "00000000000.00"), 2)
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

            RegDirf02Tx = "RIAP" & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The pension block tested on PensaoAposRefor uses code RIMOG.
        If (oDrf.PensaoAposRefor14 <> 0) Then
            ' The slots are filled from PensaoAposRefor01 to PensaoAposRefor13, and field 14 only
            ' gates the block.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.PensaoAposRefor01, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.PensaoAposRefor02, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.PensaoAposRefor03, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.PensaoAposRefor04, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.PensaoAposRefor05, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.PensaoAposRefor06, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.PensaoAposRefor07, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.PensaoAposRefor08, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.PensaoAposRefor09, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.PensaoAposRefor10, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.PensaoAposRefor11, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.PensaoAposRefor12, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.PensaoAposRefor13, "00000000000.00"), 11) & Strings.Right(Format(.PensaoAposRefor13, "00000000000.00"), 2)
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

            RegDirf02Tx = "RIMOG" & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The block tested on VoluntarioFifa uses code RIVC.
        If (oDrf.VoluntarioFifa14 <> 0) Then
            ' VoluntarioFifa01 to VoluntarioFifa13 fill the slots. If every earlier block was
            ' skipped, including the header, this can be the first line written for the
            ' beneficiary.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.VoluntarioFifa01, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.VoluntarioFifa02, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.VoluntarioFifa03, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.VoluntarioFifa04, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.VoluntarioFifa05, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.VoluntarioFifa06, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.VoluntarioFifa07, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.VoluntarioFifa08, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.VoluntarioFifa09, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.VoluntarioFifa10, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.VoluntarioFifa11, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.VoluntarioFifa12, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.VoluntarioFifa13, "00000000000.00"), 11) & Strings.Right(Format(.VoluntarioFifa13, "00000000000.00"), 2)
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

            RegDirf02Tx = "RIVC" & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' The block tested on MedicoResidente uses code RIBMR.
        If (oDrf.MedicoResidente14 <> 0) Then
            ' This is the last of the monthly exempt blocks. The blocks after it each carry a
            ' single amount.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.MedicoResidente01, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente01, "00000000000.00"), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format(.MedicoResidente02, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente02, "00000000000.00"), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format(.MedicoResidente03, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente03, "00000000000.00"), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format(.MedicoResidente04, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente04, "00000000000.00"), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format(.MedicoResidente05, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente05, "00000000000.00"), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format(.MedicoResidente06, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente06, "00000000000.00"), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format(.MedicoResidente07, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente07, "00000000000.00"), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format(.MedicoResidente08, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente08, "00000000000.00"), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format(.MedicoResidente09, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente09, "00000000000.00"), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format(.MedicoResidente10, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente10, "00000000000.00"), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format(.MedicoResidente11, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente11, "00000000000.00"), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format(.MedicoResidente12, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente12, "00000000000.00"), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format(.MedicoResidente13, "00000000000.00"), 11) & Strings.Right(Format(.MedicoResidente13, "00000000000.00"), 2)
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

            RegDirf02Tx = "RIBMR" & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
            ' Only single-amount lines can follow this write.
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' This value is a single annual amount rather than 13 monthly ones, so only Dir02Rend01 is
        ' set and written. The other slots are left holding earlier values but are not used on
        ' this line.
        If (oDrf.LucrosDividPagos1996 <> 0) Then
            ' LucrosDividPagos1996 is both the test and the value here. It is one field with no
            ' monthly parts and no field 14, unlike the monthly blocks.
            With oDrf
                ' For example, 1500 formats as "00000001500.00" and becomes "0000000150000" before
                ' it goes through fFmtVlr13x2.
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.LucrosDividPagos1996, "00000000000.00"), 11) & Strings.Right(Format(.LucrosDividPagos1996, "00000000000.00"), 2)
            End With
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' The line holds the code, this one amount and a closing pipe, two pipes in all.
            RegDirf02Tx = "RIL96" & "|" & RegDirf02.Dir02Rend01 & "|"
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function

        End If
        ' Also a single annual amount, which gives a code followed by one value.
        If (oDrf.VlrPagTitualSocioEPP <> 0) Then
            ' VlrPagTitualSocioEPP follows the same single-amount steps as RIL96 and is tested on
            ' its own value.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.VlrPagTitualSocioEPP, "00000000000.00"), 11) & Strings.Right(Format(.VlrPagTitualSocioEPP, "00000000000.00"), 2)
            End With
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            RegDirf02Tx = "RIPTS" & "|" & RegDirf02.Dir02Rend01 & "|"
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function
        End If
        ' The OTHER exempt income is written as one annual total (field 14) and its description.
        ' Left$ cuts the description to 60 characters, with no fElimEsp applied to it.
        If (oDrf.OutrRendIsentos14 <> 0) Then
            ' The annual total is formatted directly, and no monthly OutrRendIsentos field is read
            ' in this function.
            With oDrf
                RegDirf02.Dir02Rend01 = Strings.Left(Format(.OutrRendIsentos14, "00000000000.00"), 11) & Strings.Right(Format(.OutrRendIsentos14, "00000000000.00"), 2)
            End With
            RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
            ' Strings.Left$ returns the whole description when it is shorter than 60 characters,
            ' so a short description is written unchanged.
            RegDirf02Tx = "RIO" & "|" & RegDirf02.Dir02Rend01 & "|" & Strings.Left$(oDrf.OutrRendIsentosDenom, 60) & "|"
            ' This is the last line the function can write for the beneficiary.
            lRet = fGravaDirf(RegDirf02Tx)

            If (lRet = -1) Then Exit Function
        End If

        ' The success result is 0, the same value the early skip above returns.
        fGeraReg2 = 0
        ' Keeps the success path from running on into the handler code below.
        Exit Function

' Reached only through On Error GoTo, so Err still holds the number and message of the failure
' here.
Trata_Erro:
        ' The handler passes the error number, the message, and a context built from
        ' filialCGCCompleto and NroMatrExterno to CR_TrataErros. A result of 4 retries the failing
        ' statement, so it repeats for as long as that result keeps coming back. A result of 5
        ' continues with the statement after the failing one. Any other result makes the function
        ' return -1.
        lRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrf.NroMatrExterno)
        Select Case lRet
            ' Resume runs the failing statement again. For the Err.Raise(5) in the nature check,
            ' that statement raises the same error again, so CR_TrataErros is called once more.
            Case 4 : Resume
            ' Execution continues after the failing statement with values as they were when it
            ' failed. For example, a failing Mid$ leaves its target variable unchanged.
            Case 5 : Resume Next
        End Select

        ' Any handler result other than 4 or 5 ends here, and the caller receives -1.
        fGeraReg2 = -1

    End Function

#End Region

End Class
