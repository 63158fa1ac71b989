' Writes the pipe-delimited lines for the current oDrfRRA record, one at a time, through
' fGravaDirf. It first checks for a closed branch and may leave early. Otherwise a BPFRRA header
' comes first, then the RTRT, RTPO and RTIRF lines, then an INFPA plus RTPA or ESPA pair for each
' oDrfDet row, then RIMOG and DAJUD. Each of these lines depends on its own 14th field, and the
' QTMESES line closes the set. Every block reuses the shared RegDirf02 fields and the form's
' RegDirf02Tx text, overwriting them before building its own line. The order of the blocks is
' therefore the order of the lines in the output.
Imports VBLibrary

Partial Class f76Dirf2016RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when the last line has been written or when the record is skipped at the
    ''' closed-branch check. Returns -1 after any failed fGravaDirf call, or when TrataErro gives up
    ''' on a run-time error.
    ''' </summary>
    Private Function fGeraReg2RRA() As Short
        ' Any run-time error below jumps to TrataErro. There, the action returned by
        ' oErr.CR_TrataErros decides whether the failing statement runs again, is skipped, or ends
        ' the method with -1.
        On Error GoTo TrataErro

        ' Holds the result of the latest fGravaDirf call. Only -1 counts as failure; any other
        ' value lets the next line be built.
        Dim intRet As Short

        ' Because = binds tighter than And, this tests opSitEst(3).Value And (vtSitEst(NroFilial)
        ' = "E"). When it holds, nothing is written for the record, not even the QTMESES line, and
        ' 0 comes back just as for a normal finish.
        If (opSitEst(3).Value And vtSitEst(oDrfRRA.NroFilial) = "E") Then
            ' Se estiver fechado, nao gera RRA,
            ' por exemplo, falecimento no primeiro dia de trabalho da pessoa/ano
            Return 0
        End If

        With oDrfRRA
            ' The header is written when any of the amount lines below or the month count is
            ' non-zero, so no line of this beneficiary comes without it.
            If .RTRT14 <> 0 Or .RTPO14 <> 0 Or .RTIRF14 <> 0 Or .RTPA14 <> 0 Or .RIMOG14 <> 0 Or .DAJUD14 <> 0 Or .QTMESES14 <> 0 Then

                'Cabeçalho dos Rendimentos de Trabalho
                Me.RegDirf02Tx = "BPFRRA|" & .Identificacao & "|" & Strings.Left(fElimEsp(VB6SpecialMethods.ByVal6(Of String)(.NomeBenef)), 60) & "|" & Strings.Left(fElimEsp(VB6SpecialMethods.ByVal6(Of String)(.Natureza)), 50) & "||"
                ' The header holds Identificacao, then NomeBenef cut to 60 characters and Natureza
                ' cut to 50, each cut applied to the fElimEsp output. It ends with an empty field
                ' ("||"). If this write fails, the method returns before any amount line is built.
                intRet = fGravaDirf(Me.RegDirf02Tx)
                ' Every write below follows the same pattern: -1 ends the method at once and skips
                ' all later blocks. Lines already passed to fGravaDirf are not undone here.
                If intRet = -1 Then
                    ' fGravaDirf já escreveu a msg
                    Return -1
                End If
            End If

        End With

        'Rendimentos Tribut. Trabalho Assalariado
        With oDrfRRA
            ' The gate is RTRT14 alone, but the line carries RTRT01 through RTRT13 and never
            ' RTRT14. So when RTRT14 is zero, nothing is written for RTRT even if some monthly
            ' values are non-zero.
            If .RTRT14 <> 0 Then
                ' Format6 with "00000000000.00" gives 11 integer digits, a separator and 2
                ' decimals. Left 11 plus Right 2 then drops the separator, whatever character it
                ' is. For example, 1234.5 becomes "00000001234.50", then "00000001234" & "50" =
                ' "0000000123450". The cut assumes a 14-character result, so a sign or more than
                ' 11 integer digits would change which digits are kept.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.RTRT01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.RTRT02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.RTRT03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.RTRT04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.RTRT05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.RTRT06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.RTRT07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.RTRT08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.RTRT09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.RTRT10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.RTRT11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.RTRT12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.RTRT13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTRT13, "00000000000.00", 0, 0), 2)

                ' The string passed to fFmtVlr13x2 is the 13-digit text built above, and its
                ' return is what goes into the line. The line-building code below reads RegDirf02,
                ' not the raw amounts, so every field must pass through here first.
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

                ' The layout is the tag, then the 13 values each preceded by a pipe, then a
                ' closing pipe: "RTRT|v01|...|v13|". RegDirf02Tx is overwritten here, so the
                ' header text is gone by this point.
                Me.RegDirf02Tx = "RTRT|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

                ' This write happens only once all 13 fields are in the text. A -1 here means RTPO
                ' and every later block never run for this record.
                intRet = fGravaDirf(Me.RegDirf02Tx)
                If intRet = -1 Then
                    ' fGravaDirf já escreveu a msg
                    Return -1
                End If

            End If

            'Rendimentos Trabalho Previdência Oficial
            If .RTPO14 <> 0 Then
                ' Same layout as RTRT but gated only on RTPO14.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.RTPO01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.RTPO02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.RTPO03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.RTPO04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.RTPO05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.RTPO06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.RTPO07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.RTPO08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.RTPO09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.RTPO10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.RTPO11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.RTPO12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.RTPO13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTPO13, "00000000000.00", 0, 0), 2)

                ' The conversion works in place on the shared RegDirf02 fields, which held RTRT
                ' text until the lines above overwrote all 13. A block that set fewer fields would
                ' carry the earlier block's values into its line.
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

                ' Only the tag differs from the RTRT line; the column order, 01 to 13, is the
                ' same.
                Me.RegDirf02Tx = "RTPO|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

                ' A failure here leaves RTIRF and every later line unwritten for this record.
                intRet = fGravaDirf(Me.RegDirf02Tx)
                If intRet = -1 Then
                    ' fGravaDirf já escreveu a msg
                    Return -1
                End If

            End If

            'IMPOSTO RENDIMENTO RETIDO NA FONTE
            If .RTIRF14 <> 0 Then
                ' RTIRF uses the same 14-character cut. It depends only on RTIRF14, whether or not
                ' the RTRT or RTPO lines were written.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.RTIRF01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.RTIRF02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.RTIRF03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.RTIRF04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.RTIRF05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.RTIRF06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.RTIRF07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.RTIRF08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.RTIRF09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.RTIRF10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.RTIRF11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.RTIRF12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.RTIRF13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RTIRF13, "00000000000.00", 0, 0), 2)

                ' Withheld tax goes through the same fFmtVlr13x2 step as income values, so both
                ' share the same 13-digit layout in the file.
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

                Me.RegDirf02Tx = "RTIRF|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"
                ' The RTIRF text replaced the RTPO text in RegDirf02Tx just before this write.
                intRet = fGravaDirf(Me.RegDirf02Tx)
                If intRet = -1 Then
                    ' fGravaDirf já escreveu a msg
                    Return -1
                End If
            End If

            'PENS	O ALIMENT	CIA
            If .RTPA14 <> 0 Then

                ' These keys come from the current oDrfRRA record and are all set before MontaSet
                ' runs below. A change to the RRA record's keys must be copied here too.
                oDrfDet.CodEmpresa = .CodEmpresa
                oDrfDet.NroFilial = .NroFilial
                oDrfDet.CodRetencao = .CodRetencao
                oDrfDet.Identificacao = .Identificacao
                oDrfDet.NrRRA = .NrRRA

                ' Filtra pelo NrRRA
                oDrfDet.FltrNrRRA = 1

                oDrfDet.TotalSet = True
                ' If Retorno is not 0 right after MontaSet, no INFPA or RTPA/ESPA line
                ' is written even though RTPA14 is nonzero.
                oDrfDet.MontaSet()
                'Monta Detalhes do Reg 02
                Do While (oDrfDet.Retorno = 0)
                    ' Each pass handles one detail row. The amounts come from oDrfDet's current
                    ' row, so in this method oDrfRRA's RTPA fields matter only through RTPA14 as
                    ' the gate.
                    With oDrf
                        ' This applies the same 11+2 digit cut as RTRT, this time to the current
                        ' detail row's RTPA01 to RTPA13.
                        RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA01, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA02, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA03, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA04, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA05, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA06, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA07, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA08, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA09, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA10, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA11, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA12, "00000000000.00", 0, 0), 2)
                        RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(oDrfDet.RTPA13, "00000000000.00", 0, 0), 2)
                        ' These fields are finished before the INFPA line is written. INFPA does
                        ' not touch them, so the RTPA or ESPA line below still carries this row's
                        ' values.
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

                        ' The INFPA line holds DepCPF, the birth date, the name and DepRelacao,
                        ' each followed by a pipe.
                        Me.RegDirf02Tx = "INFPA|" & oDrfDet.DepCPF & "|"
                        ' When IsDate6 rejects DepDtNascto, the date field is left empty
                        ' ("INFPA|cpf||...") and CDate is never called on the bad value.
                        If (VB6Methods.IsDate6(oDrfDet.DepDtNascto) = False) Then
                            Me.RegDirf02Tx &= "|"
                        Else
                            ' The date is written as year, two-digit month and two-digit day with
                            ' no separators. For example, 7 March 1990 becomes 19900307, because
                            ' "0#" pads 3 to "03".
                            Me.RegDirf02Tx &= Year(CDate(oDrfDet.DepDtNascto))
                            Me.RegDirf02Tx &= VB6Methods.Format6(Month(CDate(oDrfDet.DepDtNascto)), "0#", 0, 0) & VB6Methods.Format6(Day(CDate(oDrfDet.DepDtNascto)), "0#", 0, 0) & "|"
                        End If
                        ' The dependant name goes through fElimEsp but gets no length cut, unlike
                        ' the 60-character limit on the header name.
                        Me.RegDirf02Tx &= fElimEsp(VB6SpecialMethods.ByVal6(Of String)(oDrfDet.NomeBenef)) & "|"
                        Me.RegDirf02Tx &= oDrfDet.DepRelacao & "|"
                        ' INFPA goes out before its amount line. If it fails, -1 is returned and
                        ' this row's amount line is never written.
                        intRet = fGravaDirf(Me.RegDirf02Tx)
                        If intRet = -1 Then
                            ' fGravaDirf já escreveu a msg
                            Return -1
                        End If

                        ' The tag depends on chkExigSusp: only vbUnchecked gives RTPA, while
                        ' checked and grayed both give ESPA. The check box is read again on each
                        ' pass of the loop.
                        Me.RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02
                        Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend03 & "|" & RegDirf02.Dir02Rend04
                        Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend05 & "|" & RegDirf02.Dir02Rend06
                        Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend07 & "|" & RegDirf02.Dir02Rend08
                        Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend09 & "|" & RegDirf02.Dir02Rend10
                        Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend11 & "|" & RegDirf02.Dir02Rend12
                        Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend13 & "|"
                        ' The INFPA then RTPA/ESPA pair repeats for each detail row, so the output
                        ' alternates between the two tags row by row rather than grouping lines by
                        ' tag.
                        intRet = fGravaDirf(Me.RegDirf02Tx)
                        If intRet = -1 Then
                            ' fGravaDirf já escreveu a msg
                            Return -1
                        End If
                    End With
                    ' The loop reaches the next row only here. Without this call, Retorno would
                    ' stay as it was and the same row would be written again.
                    oDrfDet.LeProximo()
                Loop
            End If

            'IMPOSTO RETIDO SOBRE MOLESTIA GRAVE
            If .RIMOG14 <> 0 Then
                ' The RIMOG block runs after the dependant loop, so its line follows every INFPA
                ' and RTPA/ESPA line of this record.
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.RIMOG01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.RIMOG02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.RIMOG03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.RIMOG04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.RIMOG05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.RIMOG06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.RIMOG07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.RIMOG08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.RIMOG09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.RIMOG10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.RIMOG11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.RIMOG12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.RIMOG13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.RIMOG13, "00000000000.00", 0, 0), 2)

                ' RIMOG values share the 13-digit format of the income lines above.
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

                Me.RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

                ' A failure here leaves DAJUD and QTMESES unwritten.
                intRet = fGravaDirf(Me.RegDirf02Tx)
                If intRet = -1 Then
                    ' fGravaDirf já escreveu a msg
                    Return -1
                End If
            End If

            ' DAJUD depends on DAJUD14 alone and is the last of the gated amount blocks. It uses
            ' the same 13-column layout as RTRT.
            If .DAJUD14 <> 0 Then
                RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.DAJUD01, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD01, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.DAJUD02, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD02, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.DAJUD03, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD03, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.DAJUD04, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD04, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.DAJUD05, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD05, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.DAJUD06, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD06, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.DAJUD07, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD07, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.DAJUD08, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD08, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.DAJUD09, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD09, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.DAJUD10, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD10, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.DAJUD11, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD11, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.DAJUD12, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD12, "00000000000.00", 0, 0), 2)
                RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.DAJUD13, "00000000000.00", 0, 0), 11) & Strings.Right(VB6Methods.Format6(.DAJUD13, "00000000000.00", 0, 0), 2)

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

                ' The DAJUD line follows the same shape: tag, 13 values each preceded by a pipe,
                ' and a closing pipe.
                Me.RegDirf02Tx = "DAJUD|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

                intRet = fGravaDirf(Me.RegDirf02Tx)
                If intRet = -1 Then
                    ' fGravaDirf já escreveu a msg
                    Return -1
                End If
            End If

        End With

        ' The QTMESES line has no gate. It is written on every call that gets past the early
        ' return, even when every 14th field, QTMESES14 included, is zero and no BPFRRA header was
        ' written.
        With oDrfRRA
            ' The "000.0" format gives three integer digits, a separator and one decimal, and Left
            ' 3 & Right 1 drops the separator. For example, 12.5 becomes "012.5", then "012" & "5"
            ' = "0125". The cut assumes a 5-character result, so values of 1000 or more, or
            ' negative values, change which digits are kept.
            RegDirf02.Dir02Rend01 = Strings.Left(VB6Methods.Format6(.QTMESES01, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES01, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend02 = Strings.Left(VB6Methods.Format6(.QTMESES02, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES02, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend03 = Strings.Left(VB6Methods.Format6(.QTMESES03, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES03, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend04 = Strings.Left(VB6Methods.Format6(.QTMESES04, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES04, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend05 = Strings.Left(VB6Methods.Format6(.QTMESES05, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES05, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend06 = Strings.Left(VB6Methods.Format6(.QTMESES06, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES06, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend07 = Strings.Left(VB6Methods.Format6(.QTMESES07, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES07, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend08 = Strings.Left(VB6Methods.Format6(.QTMESES08, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES08, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend09 = Strings.Left(VB6Methods.Format6(.QTMESES09, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES09, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend10 = Strings.Left(VB6Methods.Format6(.QTMESES10, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES10, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend11 = Strings.Left(VB6Methods.Format6(.QTMESES11, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES11, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend12 = Strings.Left(VB6Methods.Format6(.QTMESES12, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES12, "000.0", 0, 0), 1)
            RegDirf02.Dir02Rend13 = Strings.Left(VB6Methods.Format6(.QTMESES13, "000.0", 0, 0), 3) & Strings.Right(VB6Methods.Format6(.QTMESES13, "000.0", 0, 0), 1)

            ' fFmtVlr3x1 takes the 4-digit strings built above, and its return is what goes into
            ' the QTMESES line.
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

            ' The QTMESES line carries columns 01 to 12, each followed by a pipe, after the tag.
            Me.RegDirf02Tx = "QTMESES|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            Me.RegDirf02Tx &= "|" & RegDirf02.Dir02Rend12 & "|"
            ' This is the last write. If it succeeds, the method goes on to return 0.
            intRet = fGravaDirf(Me.RegDirf02Tx)
            If intRet = -1 Then
                ' fGravaDirf já escreveu a msg
                Return -1
            End If

        End With

        ' This return keeps the normal path from falling into TrataErro below.
        Return 0

TrataErro:
        Dim gAcao As Short
        ' The error is reported with the branch's filialCGCCompleto and the record's
        ' NroMatrExterno. The action code that comes back decides what happens next.
        gAcao = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrfRRA.NroMatrExterno)
        ' Resume runs the failing statement again, so a lasting fault that keeps getting 4 will
        ' repeat. Resume Next carries on after it; for example, a failed Format6 line leaves that
        ' Rend field holding the previous block's text. Any other code falls through to -1.
        Select Case gAcao
            Case 4   'Retry
                Resume
            Case 5 ' Skip Next
                Resume Next
        End Select
        ' This is reached for every action other than 4 or 5. The -1 is the same value a failed
        ' write returns, so the return value alone does not tell the two apart.
        Return -1

    End Function
End Class
