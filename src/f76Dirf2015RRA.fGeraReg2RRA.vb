' Writes the lines for the record held in oDrfRRA and hands each pipe-delimited line to
' fGravaDirf. fGeraReg2RRA first writes a BPFRRA line, then one line for each income group (RTRT,
' RTPO, RTPA, RTIRF, RIMOG, DAJUD) whose field 14 is non-zero, and last a QTMESES line, in that
' fixed order. Every value line reuses the form-level RegDirf02 fields and the RegDirf02Tx buffer.
' For each line, thirteen amounts are turned into digit strings with no separator, passed through
' fFmtVlr13x2 or fFmtVlr3x1, joined and written. A -1 from fGravaDirf, or an error the handler
' does not resume, ends the run with -1; otherwise the result is 0.
Imports VBLibrary.VB6Methods

Partial Class f76Dirf2015RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when every line was written or when the opening test skips the record, and -1 when
    ''' fGravaDirf returns -1 or the error handler gives up. It reads oDrfRRA and form state and
    ''' overwrites RegDirf02 and RegDirf02Tx. Callers must therefore load oDrfRRA before each call
    ''' and must not count on those buffers keeping earlier contents.
    ''' </summary>
    Private Function fGeraReg2RRA() As Short

        ' Any run-time error that reaches this method jumps to ErrorHandler at the end. There
        ' CR_TrataErros decides between retrying the statement, skipping it or failing.
        On Error GoTo ErrorHandler

        ' When option 3 is selected and the vtSitEst entry for this record's NroFilial is "E",
        ' nothing is written. The function then leaves with the Short default of 0, which a caller
        ' cannot tell apart from success. VB's And evaluates both sides, so vtSitEst is indexed
        ' even when the option is off.
        If opSitEst(3).Value And vtSitEst(oDrfRRA.NroFilial) = "E" Then
            Exit Function
        End If

        '-------------------------------------------------------------------
        'tabela de codigos de rendimento
        '-------------------------------------------------------------------
        'RTPO - Rendimentos Tributaveis pagos pela fonte pagadora - (tabela 17)
        'RTPA - Rendimentos Tributaveis pagos sob ação judicial (tabela 18)
        'RTIRF - Rendimentos de Titularidade do Beneficiário do IRRF suspenso
        '       por decisão judicial (tabela 19)
        'RIMOG - Rendimentos isentos de moléstia grave ou aposentadoria de
        '       maiores de 65 anos (tabela 20)
        'DAJUD - Decisões Judiciais relativas ás verbas acima (tabela 21)
        'RTRT - Rendimentos Tributaveis pagos pela fonte pagadora a beneficiarios residentes ou domiciliados
        '       no territorio nacional (tabela 17)


        If oDrfRRA.RTRT14 <> 0 Or oDrfRRA.RTPO14 <> 0 Or oDrfRRA.RTIRF14 <> 0 Or oDrfRRA.RTPA14 <> 0 Or oDrfRRA.RIMOG14 <> 0 Or oDrfRRA.DAJUD14 <> 0 Or oDrfRRA.QTMESES14 <> 0 Then
            ' The beneficiary line is written when any total of the lines below is non-zero, so
            ' none of them comes without it. Name and nature pass through fElimEsp and are then
            ' cut to 60 and 50 characters. The trailing "||" leaves one empty field before the closing
            ' separator.
            RegDirf02Tx = "BPFRRA|" & oDrfRRA.Identificacao & "|" & Strings.Left(fElimEsp(VBLibrary.VB6SpecialMethods.ByVal6(Of String)(oDrfRRA.NomeBenef)), 60) _
                & "|" & Strings.Left(fElimEsp(VBLibrary.VB6SpecialMethods.ByVal6(Of String)(oDrfRRA.Natureza)), 50) & "||"

            ' The header's write result becomes the return value for now. A -1 stops the run here,
            ' so no value line follows a header that failed to write; any other result is replaced
            ' by later writes and finally by 0.
            fGeraReg2RRA = fGravaDirf(RegDirf02Tx)
            If fGeraReg2RRA = -1 Then Exit Function
        End If

        '-------------------------------------------------------------------
        'RTRT - Rendimentos Tributaveis a beneficiários residentes ou 
        '       domiciliados no território nacional (tabela 17)
        '-------------------------------------------------------------------
        If oDrfRRA.RTRT14 <> 0 Then
            ' Each month amount is formatted to eleven integer digits, a separator and two
            ' decimals. The left 11 and right 2 characters are then glued together, which drops
            ' the separator by position whatever character it is. If Format6 fills the mask as VB6
            ' Format does, 1234.5 gives "00000001234.50", then "00000001234" & "50" =
            ' "0000000123450". The split depends on the mask keeping exactly 11 digits before the
            ' separator.
            With oDrfRRA
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.RTRT01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.RTRT02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.RTRT03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.RTRT04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.RTRT05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.RTRT06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.RTRT07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.RTRT08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.RTRT09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.RTRT10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.RTRT11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.RTRT12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT12, "00000000000.00", 0, 0), 2)
                ' Positions 01 to 13 are output. Position 14 of each group is only used as the
                ' test that decides whether the group's line is written at all.
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.RTRT13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTRT13, "00000000000.00", 0, 0), 2)
            End With

            ' The fFmtVlr13x2 pass runs only after all thirteen digit strings exist, and its
            ' result replaces each field in place. The joined line below therefore carries the
            ' helper's output, not the raw Format6 text.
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

            ' The line is the tag followed by thirteen values, each preceded by "|", plus a
            ' closing "|": "RTRT|v01|v02|...|v13|". Values appear in the order 01 to 13.
            RegDirf02Tx = "RTRT|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' A -1 from fGravaDirf goes straight back to the caller and skips every later group
            ' and the QTMESES line.
            fGeraReg2RRA = fGravaDirf(RegDirf02Tx)
            If fGeraReg2RRA = -1 Then Exit Function
        End If

        '-------------------------------------------------------------------
        'RTPO - Rendimentos Tributaveis pagos pela fonte pagadora - (tabela 17)
        '-------------------------------------------------------------------
        If oDrfRRA.RTPO14 <> 0 Then
            ' RTPO reuses the same RegDirf02 fields as RTRT. Every one of the thirteen is
            ' reassigned here before use, so nothing from the previous group reaches this line.
            With oDrfRRA
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.RTPO01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.RTPO02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.RTPO03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.RTPO04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.RTPO05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.RTPO06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.RTPO07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.RTPO08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.RTPO09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.RTPO10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.RTPO11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.RTPO12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.RTPO13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPO13, "00000000000.00", 0, 0), 2)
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

            ' The layout matches the RTRT line with tag RTPO, so the groups in the output differ
            ' only by their first field.
            RegDirf02Tx = "RTPO|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' Stops on -1 as above. The group tests that follow do not depend on this one, so a
            ' record can produce any mix of group lines.
            fGeraReg2RRA = fGravaDirf(RegDirf02Tx)
            If fGeraReg2RRA = -1 Then Exit Function
        End If

        '-------------------------------------------------------------------
        'RTPA - Rendimentos paga acao judicial - (tabela 18)
        '-------------------------------------------------------------------
        If oDrfRRA.RTPA14 <> 0 Then
            ' RTPA is tested on its own field 14, and the groups are not exclusive. A record whose
            ' RTPA14 is non-zero but whose monthly RTPA values are all zero still gets a line of
            ' thirteen zero amounts.
            With oDrfRRA
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.RTPA01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.RTPA02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.RTPA03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.RTPA04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.RTPA05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.RTPA06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.RTPA07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.RTPA08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.RTPA09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.RTPA10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.RTPA11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.RTPA12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.RTPA13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTPA13, "00000000000.00", 0, 0), 2)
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

            ' Joined in the same order and with the same trailing "|" as the other groups. A
            ' change to the separator or the value count here has to be mirrored in every group
            ' block.
            RegDirf02Tx = "RTPA|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            fGeraReg2RRA = fGravaDirf(RegDirf02Tx)
            If fGeraReg2RRA = -1 Then Exit Function
        End If

        '-------------------------------------------------------------------
        'RTIRF - Rend. de Titularidade do Beneficiário do IRFF suspenso 
        '       por Decisao Judicial (tabela 19)
        '-------------------------------------------------------------------
        If oDrfRRA.RTIRF14 <> 0 Then
            ' RTIRF follows the same three steps (format, fFmtVlr13x2, join) and writes only when
            ' RTIRF14 is non-zero. It runs after RTPA, so a failed RTPA write leaves no RTIRF
            ' line.
            With oDrfRRA
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.RTIRF01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.RTIRF02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.RTIRF03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.RTIRF04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.RTIRF05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.RTIRF06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.RTIRF07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.RTIRF08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.RTIRF09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.RTIRF10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.RTIRF11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.RTIRF12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.RTIRF13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RTIRF13, "00000000000.00", 0, 0), 2)
            End With

            ' As in every group, the helper is applied field by field and in place. The fields are
            ' always Dir02Rend01 to Dir02Rend13, whatever the group.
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

            RegDirf02Tx = "RTIRF|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            fGeraReg2RRA = fGravaDirf(RegDirf02Tx)
            ' On -1 the run ends here, and no RIMOG, DAJUD or QTMESES line follows. Lines already
            ' passed to fGravaDirf for this record are not taken back.
            If fGeraReg2RRA = -1 Then Exit Function
        End If

        '-------------------------------------------------------------------
        'RIMOG - Rend. iIsentos moléstia grave ou aposentado maiores de 65 anos (tabela 20)
        '-------------------------------------------------------------------
        If oDrfRRA.RIMOG14 <> 0 Then
            ' Zero amounts still yield full width: 0 formats to "00000000000.00" and becomes
            ' "0000000000000". Every value field in a written line therefore has thirteen digits
            ' before fFmtVlr13x2 runs.
            With oDrfRRA
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.RIMOG01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.RIMOG02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.RIMOG03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.RIMOG04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.RIMOG05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.RIMOG06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.RIMOG07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.RIMOG08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.RIMOG09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.RIMOG10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.RIMOG11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.RIMOG12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.RIMOG13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.RIMOG13, "00000000000.00", 0, 0), 2)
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

            ' RIMOG appears in the output only after any RTRT, RTPO, RTPA and RTIRF lines, because
            ' the blocks run top to bottom in this fixed order.
            RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            fGeraReg2RRA = fGravaDirf(RegDirf02Tx)
            If fGeraReg2RRA = -1 Then Exit Function
        End If

        '--------------------------------------------------------------------------------
        'DAJUD - Decisões Judiciais relativas ás verbas acima (tabela 21)
        '--------------------------------------------------------------------------------
        If oDrfRRA.DAJUD14 <> 0 Then
            ' DAJUD is the last group tested on its field 14. After it, the RegDirf02 fields are
            ' reused once more for the month counts, with a shorter mask.
            With oDrfRRA
                RegDirf02.Dir02Rend01 = Strings.Left(Format6(.DAJUD01, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(Format6(.DAJUD02, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(Format6(.DAJUD03, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(Format6(.DAJUD04, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(Format6(.DAJUD05, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(Format6(.DAJUD06, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(Format6(.DAJUD07, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(Format6(.DAJUD08, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(Format6(.DAJUD09, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(Format6(.DAJUD10, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(Format6(.DAJUD11, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(Format6(.DAJUD12, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(Format6(.DAJUD13, "00000000000.00", 0, 0), 11) & Strings.Right(Format6(.DAJUD13, "00000000000.00", 0, 0), 2)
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

            ' DAJUD uses the same field layout, so all six group lines carry the same number of
            ' values.
            RegDirf02Tx = "DAJUD|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            fGeraReg2RRA = fGravaDirf(RegDirf02Tx)
            ' DAJUD's write is the last one that can stop the run before the QTMESES line.
            If fGeraReg2RRA = -1 Then Exit Function
        End If

        ' The QTMESES line has no zero test and is written for every record that passes the
        ' opening check, even one that got no BPFRRA line. The mask "000.0" keeps three integer
        ' digits and one decimal: 12.5 gives "012.5", then "012" & "5" = "0125", and 3 gives
        ' "0030".
        With oDrfRRA
            RegDirf02.Dir02Rend01 = Strings.Left(Format6(.QTMESES01, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES01, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend02 = Strings.Left(Format6(.QTMESES02, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES02, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend03 = Strings.Left(Format6(.QTMESES03, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES03, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend04 = Strings.Left(Format6(.QTMESES04, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES04, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend05 = Strings.Left(Format6(.QTMESES05, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES05, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend06 = Strings.Left(Format6(.QTMESES06, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES06, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend07 = Strings.Left(Format6(.QTMESES07, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES07, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend08 = Strings.Left(Format6(.QTMESES08, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES08, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend09 = Strings.Left(Format6(.QTMESES09, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES09, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend10 = Strings.Left(Format6(.QTMESES10, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES10, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend11 = Strings.Left(Format6(.QTMESES11, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES11, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend12 = Strings.Left(Format6(.QTMESES12, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES12, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend13 = Strings.Left(Format6(.QTMESES13, "000.0", 0, 0), 3) & Strings.Right(Format6(.QTMESES13, "000.0", 0, 0), 1)
        End With

        ' These four-digit strings go through fFmtVlr3x1 instead of fFmtVlr13x2 before being
        ' joined.
        RegDirf02.Dir02Rend01 = fFmtVlr3x1(RegDirf02.Dir02Rend01)
        RegDirf02.Dir02Rend02 = fFmtVlr3x1(RegDirf02.Dir02Rend02)
        RegDirf02.Dir02Rend03 = fFmtVlr3x1(RegDirf02.Dir02Rend03)
        RegDirf02.Dir02Rend04 = fFmtVlr3x1(RegDirf02.Dir02Rend04)
        RegDirf02.Dir02Rend05 = fFmtVlr3x1(RegDirf02.Dir02Rend05)
        RegDirf02.Dir02Rend06 = fFmtVlr3x1(RegDirf02.Dir02Rend06)
        RegDirf02.Dir02Rend07 = fFmtVlr3x1(RegDirf02.Dir02Rend07)
        RegDirf02.Dir02Rend08 = fFmtVlr3x1(RegDirf02.Dir02Rend08)
        RegDirf02.Dir02Rend09 = fFmtVlr3x1(RegDirf02.Dir02Rend09)
        RegDirf02.Dir02Rend10 = fFmtVlr3x1(RegDirf02.Dir02Rend10)
        RegDirf02.Dir02Rend11 = fFmtVlr3x1(RegDirf02.Dir02Rend11)
        RegDirf02.Dir02Rend12 = fFmtVlr3x1(RegDirf02.Dir02Rend12)
        RegDirf02.Dir02Rend13 = fFmtVlr3x1(RegDirf02.Dir02Rend13)

        ' Unlike the amount lines, this one joins only Dir02Rend01 to Dir02Rend12 and ends with
        ' "|" after the twelfth value, giving "QTMESES|q01|...|q12|".
        RegDirf02Tx = "QTMESES|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|"

        ' The result of this last write, including -1, is what a failing run returns.
        fGeraReg2RRA = fGravaDirf(RegDirf02Tx)
        If fGeraReg2RRA = -1 Then Exit Function

        ' Reaching here means no write returned -1. The result is reset to 0, so any other value
        ' fGravaDirf returned does not reach the caller.
        fGeraReg2RRA = 0
        ' Exit Function keeps execution from falling into ErrorHandler, which would overwrite the
        ' 0 with -1.
        Exit Function

ErrorHandler:

        Dim iResErro As Short

        ' CR_TrataErros receives the error number, its message text, and a context string with
        ' filialCGCCompleto and NroMatrExterno, so the report names the failing record. Its return
        ' code selects the recovery below.
        iResErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrfRRA.NroMatrExterno)
        Select Case iResErro
            Case 4
                ' Code 4 re-executes the statement that failed. If that statement fails again,
                ' control comes back here, so the retry only ends when the error clears or another
                ' code is returned.
                Resume
            Case 5
                ' Code 5 resumes at the statement after the one that failed. A line may then be
                ' built or written with whatever the buffers held, and the function can still
                ' return 0.
                Resume Next
        End Select

        ' Any other code reports failure with -1, the same value a failed write returns, so the
        ' caller sees a single failure code.
        fGeraReg2RRA = -1

    End Function

End Class
