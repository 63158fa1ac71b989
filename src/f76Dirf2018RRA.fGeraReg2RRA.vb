' Turns one RRA record held in oDrfRRA into pipe-delimited text lines and hands each one to
' fGravaDirf as soon as it is built. A BPFRRA header comes first. Then come 13-amount lines for
' RTRT, RTPO and RTIRF when their 14th field is nonzero, an INFPA line plus an RTPA or ESPA line
' for each row of the oDrfDet detail set, lines for RIMOG and DAJUD, and a QTMESES line last.
' Every block reuses the class-level RegDirf02 fields and the RegDirf02Tx text, so each line is
' written before the next block overwrites them. The result is 0 or -1, and the first write that
' reports -1 stops the method.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Friend Class f76Dirf2018RRA
    Inherits VB6Form
    ''' <summary>
    ''' Returns 0 when every line it attempted was written, and also when the skip at the start
    ''' applies. Returns -1 as soon as fGravaDirf reports -1, or when the error handler neither
    ''' retries nor skips. Lines already handed to fGravaDirf before a failure are not withdrawn
    ''' here, so a caller that gets -1 may be left with only part of this record's lines.
    ''' </summary>
    Private Function fGeraReg2RRA() As Short
        ' Holds each fGravaDirf result. Only -1 counts as failure; any other value lets the method
        ' go on to the next line.
        Dim nRet As Short

        ' From here on, any runtime error jumps to L0. There the CR77Lib handler's answer decides
        ' whether to retry the statement, skip it, or give up with -1.
        On Error GoTo L0

        ' When option 3 of opSitEst is selected and vtSitEst holds "E" for this record's
        ' NroFilial, nothing at all is written. Exit Function leaves the Short result at its
        ' default 0, so the caller sees the same value as a full success. VB's And does not
        ' short-circuit, so vtSitEst is indexed by NroFilial even when the option is off.
        If opSitEst(3).Value And vtSitEst(oDrfRRA.NroFilial) = "E" Then
            'Não gera estes movimentos
            Exit Function
        End If

        ' The BPFRRA header is written when any total of the lines below is set, so none of
        ' them comes without it. After fElimEsp the name is cut to 60 characters and the nature
        ' to 50. The double pipe keeps an empty field between the nature and the S.
        If oDrfRRA.RTRT14 <> 0 Or oDrfRRA.RTPO14 <> 0 Or oDrfRRA.RTIRF14 <> 0 Or oDrfRRA.RTPA14 <> 0 Or oDrfRRA.RIMOG14 <> 0 Or oDrfRRA.DAJUD14 <> 0 Or oDrfRRA.QTMESES14 <> 0 Then
            'Rendtos Informados como Exigibilidade Suspensa devem ir para os totais no Informe
            RegDirf02Tx = "BPFRRA|" & oDrfRRA.Identificacao & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrfRRA.NomeBenef)), 60) & "|" & VB.Left(fElimEsp(VB6SpecialMethods.ByVal6(oDrfRRA.Natureza)), 50) & "||" : RegDirf02Tx = RegDirf02Tx & "S|" 'Dir.02
            ' The value lines below carry only a tag and numbers, with no identification of their
            ' own. The header is therefore sent first, and a failure here returns before any of
            ' them is attempted.
            nRet = fGravaDirf(RegDirf02Tx)
            ' A -1 from fGravaDirf ends the method at once with -1, and no later line is
            ' attempted.
            If nRet = -1 Then
                fGeraReg2RRA = -1
                Exit Function
            End If
        End If

        ' The 14th field is only tested and never written. VB turns the number into a Boolean, so
        ' any nonzero value, negative included, produces the RTRT line, while zero leaves it out
        ' entirely.
        If oDrfRRA.RTRT14 Then
            With oDrfRRA
                ' Each amount is formatted with 11 integer digits and 2 decimals. Joining the
                ' first 11 and last 2 characters drops the separator, giving 13 digits with
                ' implied cents: 1234.5 becomes "00000001234.50" and then "0000000123450". The cut
                ' works by position, so it lines up only while the formatted text is exactly 14
                ' characters, which holds for non-negative values below 100,000,000,000.
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.RTRT01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.RTRT02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.RTRT03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.RTRT04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.RTRT05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.RTRT06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.RTRT07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.RTRT08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.RTRT09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.RTRT10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.RTRT11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.RTRT12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT12, "00000000000.00", 0, 0), 2)
                ' Month 13 is built the same way as the other twelve, and all 13 fields go into
                ' the line.
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.RTRT13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT13, "00000000000.00", 0, 0), 2)
            End With
            ' The 13-digit text is passed through fFmtVlr13x2, and its result, not the raw digits,
            ' is what the line carries. All 13 fields are replaced before the line is built, so
            ' nothing from another block survives in RegDirf02.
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
            ' The line is the tag followed by the 13 monthly values, each closed by a pipe. That
            ' gives 14 pipes, with one at the end: RTRT|v01|v02|...|v13|.
            RegDirf02Tx = "RTRT|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|" 'Dir.02
            ' RegDirf02Tx is reassigned by the next block, so this line has to be sent here,
            ' before the method moves on.
            nRet = fGravaDirf(RegDirf02Tx)
            If nRet = -1 Then
                fGeraReg2RRA = -1
                Exit Function
            End If
        End If

        ' Same steps as the RTRT block, gated by RTPO14 and reading RTPO01 to RTPO13. Its line
        ' follows the RTRT line in the output whenever both are present.
        If oDrfRRA.RTPO14 Then
            With oDrfRRA
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.RTPO01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.RTPO02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.RTPO03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.RTPO04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.RTPO05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.RTPO06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.RTPO07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.RTPO08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.RTPO09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.RTPO10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.RTPO11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.RTPO12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.RTPO13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTPO13, "00000000000.00", 0, 0), 2)
            End With
            ' As above, fFmtVlr13x2 turns each 13-digit string into the text placed in the line.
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
            ' Only the tag differs from the RTRT line; the 13 values and the trailing pipe are
            ' laid out the same way.
            RegDirf02Tx = "RTPO|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|" 'Dir02
            ' If this write fails, the header and any RTRT line are already sent, and the method
            ' returns -1.
            nRet = fGravaDirf(RegDirf02Tx)
            If nRet = -1 Then
                fGeraReg2RRA = -1
                Exit Function
            End If
        End If

        ' RTIRF follows the same pattern, gated by RTIRF14, and its line comes after the RTPO
        ' line.
        If oDrfRRA.RTIRF14 Then
            With oDrfRRA
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.RTIRF01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.RTIRF02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.RTIRF03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.RTIRF04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.RTIRF05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.RTIRF06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.RTIRF07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.RTIRF08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.RTIRF09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.RTIRF10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.RTIRF11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.RTIRF12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.RTIRF13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTIRF13, "00000000000.00", 0, 0), 2)
            End With
            ' The RTIRF values get the same 13-digit treatment through fFmtVlr13x2 before they are
            ' joined.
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
            ' The layout matches the other value lines: the tag, then 13 values, each closed by a
            ' pipe.
            RegDirf02Tx = "RTIRF|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|" 'Dir02
            nRet = fGravaDirf(RegDirf02Tx)
            If nRet = -1 Then
                fGeraReg2RRA = -1
                Exit Function
            End If
        End If

        ' Unlike the other series, these amounts come from each row of the oDrfDet detail set, not
        ' from oDrfRRA. RTPA14 on the record only decides whether that set is read at all.
        If oDrfRRA.RTPA14 Then
            'Beneficiario
            oDrfDet.CodEmpresa = oDrfRRA.CodEmpresa
            ' Company, branch, retention code, identification and NrRRA are copied from oDrfRRA,
            ' and FltrNrRRA and TotalSet are assigned, all before MontaSet is called. The loop
            ' then reads whatever set MontaSet produced.
            oDrfDet.NroFilial = oDrfRRA.NroFilial
            oDrfDet.CodRetencao = oDrfRRA.CodRetencao
            oDrfDet.Identificacao = oDrfRRA.Identificacao
            oDrfDet.NrRRA = oDrfRRA.NrRRA
            oDrfDet.FltrNrRRA = 1
            oDrfDet.TotalSet = True
            oDrfDet.MontaSet()
            ' The loop runs while Retorno is 0, and LeProximo at the end of each pass is what
            ' moves it on. If Retorno is already nonzero right after MontaSet, this block writes
            ' nothing even though RTPA14 was nonzero.
            Do While oDrfDet.Retorno = 0
                With oDrf
                    'DocTecnico 371
                    RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 2)
                    RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 2)
                    ' The amounts are run through fFmtVlr13x2 now, but they are written only after
                    ' the INFPA line below.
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
                    '...Informações dos Dependentes e do Beneficiário que formam uma nova linha em Reg.02
                    RegDirf02Tx = "INFPA|" & oDrfDet.DepCPF & "|"
                    ' A birth date that IsDate6 rejects becomes an empty field: only the closing
                    ' pipe is added. A valid date is written as the year, a two-digit month and a
                    ' two-digit day with no separators, so 7 March 1985 gives 19850307.
                    If Not VB6Methods.IsDate6(oDrfDet.DepDtNascto) Then
                        RegDirf02Tx = RegDirf02Tx & "|"
                    Else
                        RegDirf02Tx = RegDirf02Tx & Year(oDrfDet.DepDtNascto) & VB6Methods.Format6(Month(oDrfDet.DepDtNascto), "0#", 0, 0) & VB6Methods.Format6(VB.Day(oDrfDet.DepDtNascto), "0#", 0, 0) & "|"
                    End If
                    ' The name is passed through fElimEsp but, unlike in the header, is not cut to
                    ' any length.
                    RegDirf02Tx = RegDirf02Tx & fElimEsp(VB6SpecialMethods.ByVal6(oDrfDet.NomeBenef)) & "|"
                    ' DepRelacao goes in as it stands and closes the INFPA line: DepCPF, date,
                    ' name and relation, each followed by a pipe.
                    RegDirf02Tx = RegDirf02Tx & oDrfDet.DepRelacao & "|"
                    ' The INFPA line is written before its values line, so each row's amounts come
                    ' straight after that row's own data. A -1 here returns before the values line
                    ' is written.
                    nRet = fGravaDirf(RegDirf02Tx)
                    If nRet = -1 Then
                        fGeraReg2RRA = -1
                        Exit Function
                    End If
                    ' The tag is RTPA when chkExigSusp is unchecked (Value 0) and ESPA for any
                    ' other value; the rest of the line matches the other value lines. The
                    ' checkbox is read again on every row.
                    RegDirf02Tx = If(chkExigSusp.Value = 0, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|" 'Dir.02
                    ' A failure here leaves this row's INFPA line already written without its
                    ' values line, and the method returns -1.
                    nRet = fGravaDirf(RegDirf02Tx)
                    If nRet = -1 Then
                        fGeraReg2RRA = -1
                        Exit Function
                    End If
                End With
                ' This call must stay after both writes. If it moved before the INFPA line, that
                ' line would take the next row's DepCPF, date and name while RegDirf02 still held
                ' this row's amounts. Without it, the loop would never end.
                oDrfDet.LeProximo()
            Loop
        End If

        ' RIMOG follows the same pattern as RTRT, gated by RIMOG14, and its line comes after all
        ' the detail-row pairs.
        If oDrfRRA.RIMOG14 Then
            With oDrfRRA
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.RIMOG01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.RIMOG02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.RIMOG03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.RIMOG04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.RIMOG05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.RIMOG06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.RIMOG07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.RIMOG08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.RIMOG09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.RIMOG10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.RIMOG11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.RIMOG12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.RIMOG13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RIMOG13, "00000000000.00", 0, 0), 2)
            End With
            ' The RIMOG values get the same fFmtVlr13x2 treatment as every other amount series.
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
            ' The RIMOG line has the same 13-value layout, closed by a trailing pipe.
            RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|" 'Dir02
            ' A -1 here returns -1 with every earlier line of this record already sent.
            nRet = fGravaDirf(RegDirf02Tx)
            If nRet = -1 Then
                fGeraReg2RRA = -1
                Exit Function
            End If
        End If

        ' DAJUD is the last amount series, gated by DAJUD14, and its line comes just before
        ' QTMESES.
        If oDrfRRA.DAJUD14 Then
            With oDrfRRA
                RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.DAJUD01, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.DAJUD02, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.DAJUD03, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.DAJUD04, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.DAJUD05, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.DAJUD06, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.DAJUD07, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.DAJUD08, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.DAJUD09, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.DAJUD10, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.DAJUD11, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.DAJUD12, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.DAJUD13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.DAJUD13, "00000000000.00", 0, 0), 2)
            End With
            ' As in the other series, fFmtVlr13x2 produces the text that is actually joined into
            ' the line.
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
            ' The DAJUD line has the same layout of tag, 13 values and trailing pipe.
            RegDirf02Tx = "DAJUD|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|" 'Dir02
            nRet = fGravaDirf(RegDirf02Tx)
            If nRet = -1 Then
                fGeraReg2RRA = -1
                Exit Function
            End If
        End If

        ' Unlike every block above, the month counts are not gated by their 14th field. This line
        ' is written on every run that gets this far, even when all counts are zero and no header
        ' was written.
        With oDrfRRA
            ' Counts use 3 integer digits and 1 decimal, joined without the separator into 4
            ' digits: 12 gives "012.0" and then "0120", and 1.5 gives "0015". The cut lines up
            ' only while the formatted text is 5 characters, which holds for non-negative counts
            ' below 1000.
            RegDirf02.Dir02Rend01 = VB.Left(VB6Methods.Format6(.QTMESES01, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES01, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend02 = VB.Left(VB6Methods.Format6(.QTMESES02, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES02, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend03 = VB.Left(VB6Methods.Format6(.QTMESES03, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES03, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend04 = VB.Left(VB6Methods.Format6(.QTMESES04, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES04, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend05 = VB.Left(VB6Methods.Format6(.QTMESES05, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES05, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend06 = VB.Left(VB6Methods.Format6(.QTMESES06, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES06, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend07 = VB.Left(VB6Methods.Format6(.QTMESES07, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES07, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend08 = VB.Left(VB6Methods.Format6(.QTMESES08, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES08, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend09 = VB.Left(VB6Methods.Format6(.QTMESES09, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES09, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend10 = VB.Left(VB6Methods.Format6(.QTMESES10, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES10, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend11 = VB.Left(VB6Methods.Format6(.QTMESES11, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES11, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend12 = VB.Left(VB6Methods.Format6(.QTMESES12, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES12, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.QTMESES13, "000.0", 0, 0), 3) & VB.Right(VB6Methods.Format6(.QTMESES13, "000.0", 0, 0), 1)
        End With
        ' fFmtVlr3x1 takes the place of fFmtVlr13x2 for this 4-digit layout.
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
        ' This line carries the values for months 01 to 12 only, so it has 12 values and 13 pipes,
        ' for example QTMESES|0120|0010|...|0010|.
        RegDirf02Tx = "QTMESES|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12 & "|"
        ' This is the last write. A -1 here still returns -1, although every other line has
        ' already been sent.
        nRet = fGravaDirf(RegDirf02Tx)
        If nRet = -1 Then
            fGeraReg2RRA = -1
            Exit Function
        End If

        ' Reached only when no write on the path returned -1, or when errors were resumed past.
        fGeraReg2RRA = 0
        Exit Function

L0:
        ' CR_TrataErros receives the error number and text plus a context string built from
        ' filialCGCCompleto and the record's NroMatrExterno. Its answer picks the branch below.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrfRRA.NroMatrExterno)
            Case 4
                ' An answer of 4 re-runs the statement that raised the error. If that statement
                ' fails again, control returns here, so the retry repeats for as long as the
                ' handler keeps answering 4.
                Resume
            Case 5
                ' An answer of 5 skips the failing statement and carries on with the next one, so
                ' the method can still reach the end and return 0.
                Resume Next
        End Select
        ' Any other answer from the handler ends the method with -1.
        fGeraReg2RRA = -1
    End Function
End Class
