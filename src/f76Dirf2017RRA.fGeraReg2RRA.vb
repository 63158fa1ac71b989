' Turns the beneficiary record held in oDrfRRA into the pipe-separated text lines of the register
' 2 block and passes each line to fGravaDirf. The order is fixed: a BPFRRA header, then RTRT,
' RTPO, RTIRF, one INFPA plus RTPA or ESPA pair for each dependent row read through oDrfDet, then
' RIMOG, DAJUD and finally QTMESES. Each line builds its thirteen values in the shared RegDirf02
' fields, runs them through fFmtVlr13x2 (or fFmtVlr3x1 for month counts) and joins them into
' RegDirf02Tx, so both buffers are overwritten for every line. The caller must have oDrfRRA loaded
' before the call. The result is 0 when everything is written or the beneficiary is skipped, and
' -1 as soon as a write reports -1 or the error handler gives up.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Friend Class f76Dirf2017RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns a Short, 0 or -1, instead of raising errors to the caller. Each group block tests
    ''' only its own total, the field with suffix 14, while suffixes 01 to 13 supply the thirteen
    ''' values written on the line. So a group whose total is zero produces no line, even when some
    ''' of its values 01 to 13 are not zero.
    ''' </summary>
    Private Function fGeraReg2RRA() As Short
        ' Any runtime error below jumps to TrataErro at the end, where CR_TrataErros decides
        ' whether to retry the statement, skip it or end with -1.
        On Error GoTo TrataErro

        '//Não gerar reg. 2 caso for estrangeiro
        If opSitEst(3).Value And vtSitEst(oDrfRRA.NroFilial) = "E" Then
            ' A skipped beneficiary counts as success: 0 is returned and nothing at all is
            ' written, not even the QTMESES line, so the caller carries on as if the block had
            ' been produced. The skip needs option 3 of opSitEst to be selected and the vtSitEst
            ' entry indexed by the record's NroFilial to equal E exactly.
            fGeraReg2RRA = 0
            Exit Function
        End If

        '//E linha 03-BPFRRA	CPF	nome	natureza_pagto
        If oDrfRRA.RTRT14 <> 0 Or oDrfRRA.RTPO14 <> 0 Or oDrfRRA.RTIRF14 <> 0 Or oDrfRRA.RTPA14 <> 0 Or oDrfRRA.RIMOG14 <> 0 Or oDrfRRA.DAJUD14 <> 0 Or oDrfRRA.QTMESES14 <> 0 Then 'Inc Rendimentos Tributáveis Recebidos de PJ
            ' Header line for the beneficiary, written when any total of the lines below is set,
            ' so none of them comes without it. The name is cut to 60 characters and the nature
            ' to 50 after fElimEsp. The field after the nature stays empty, and the next line adds
            ' a fixed S field.
            RegDirf02Tx = "BPFRRA|" & oDrfRRA.Identificacao & "|" & VB.Left(fElimEsp((oDrfRRA.NomeBenef)), 60) & "|" & VB.Left(fElimEsp((oDrfRRA.Natureza)), 50) & "||"
            RegDirf02Tx = RegDirf02Tx & "S|"
            ' A -1 from fGravaDirf ends the function at once with -1, and the same check follows
            ' every later write. Lines already handed to fGravaDirf before that point are not
            ' withdrawn by this function.
            If fGravaDirf(RegDirf02Tx) = -1 Then Return -1
        End If


        ' A numeric total used as an If condition converts to True whenever it is non-zero, so a
        ' negative total also emits the line. The RTPO, RTIRF, RTPA, RIMOG and DAJUD blocks below
        ' use the same test.
        If oDrfRRA.RTRT14 Then 'Inc Rendimentos Tributáveis Recebidos de PJ
            With oDrfRRA
                ' Each value is formatted with an eleven-integer, two-decimal mask, then rebuilt
                ' from its first 11 and last 2 characters, which drops the separator at position
                ' 12 whatever character it is. Example: 1234.5 formats as 00000001234.50, and
                ' 00000001234 joined with 50 gives 0000000123450, thirteen digits with implied
                ' cents.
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
                RegDirf02.Dir02Rend13 = VB.Left(VB6Methods.Format6(.RTRT13, "00000000000.00", 0, 0), 11) & VB.Right(VB6Methods.Format6(.RTRT13, "00000000000.00", 0, 0), 2)
            End With

            '//Retira os valores acima de 13 digitos e atribui valor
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

            ' Line layout: the tag, then values 01 to 13 in order, each followed by a pipe, so the
            ' text ends with a pipe; the values are exactly those returned by fFmtVlr13x2 above.
            RegDirf02Tx = "RTRT|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' The group lines reach fGravaDirf in the order the blocks appear in this function, so
            ' moving a block changes the order of lines in the output.
            If fGravaDirf(RegDirf02Tx) = -1 Then Return -1
        End If

        ' Same build as the RTRT block, reading the RTPO fields. All thirteen RegDirf02 fields are
        ' reassigned before the join, so no value from the previous group can reach this line.
        If oDrfRRA.RTPO14 Then 'Previdencia Oficial
            With oDrfRRA
                ' The same mask and 11 plus 2 character split as in RTRT; a change to the value
                ' width has to be made in every group block, because each one repeats the
                ' expression.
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

            '//Retira os valores acima de 13 digitos e atribui valor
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

            ' Joined the same way as RTRT, with the RTPO tag in front of the thirteen values.
            RegDirf02Tx = "RTPO|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' A failed RTPO write stops here, so RTIRF and the later groups are not written for
            ' this beneficiary.
            If fGravaDirf(RegDirf02Tx) = -1 Then Return -1
        End If

        ' Same build again, this time from the RTIRF fields, reusing the shared RegDirf02 buffer.
        If oDrfRRA.RTIRF14 Then 'Imposto de renda retido na fonte
            With oDrfRRA
                ' RTIRF01 to RTIRF13 get the same eleven-integer, two-decimal formatting and
                ' separator removal as the other amount groups.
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

            '//Retira os valores acima de 13 digitos e atribui valor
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

            ' RTIRF line: tag, thirteen values, trailing pipe, matching the layout of RTRT and
            ' RTPO.
            RegDirf02Tx = "RTIRF|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' On success, control moves on to the dependent block, which is only entered when
            ' RTPA14 is non-zero.
            If fGravaDirf(RegDirf02Tx) = -1 Then Return -1
        End If

        ' Unlike the other groups, the values here do not come from oDrfRRA. A non-zero RTPA14
        ' only triggers a read of dependent rows, and the written amounts come from each oDrfDet
        ' row.
        If oDrfRRA.RTPA14 Then 'Dependentes
            ' The company, branch, retention code, identification and NrRRA of the current
            ' beneficiary are copied into oDrfDet before MontaSet builds its set. They are
            ' reassigned on every call, so no value from an earlier beneficiary stays in them.
            oDrfDet.CodEmpresa = oDrfRRA.CodEmpresa
            oDrfDet.NroFilial = oDrfRRA.NroFilial
            oDrfDet.CodRetencao = oDrfRRA.CodRetencao
            oDrfDet.Identificacao = oDrfRRA.Identificacao
            oDrfDet.NrRRA = oDrfRRA.NrRRA

            ' Both settings are assigned before MontaSet, the one call that builds the set the
            ' loop below reads.
            oDrfDet.FltrNrRRA = 1
            oDrfDet.TotalSet = True
            oDrfDet.MontaSet()

            ' The loop runs while Retorno is 0. If the set yields no row, no INFPA or amount line
            ' is written, even though the RTPA14 total was non-zero.
            Do While oDrfDet.Retorno = 0
                With oDrf
                    ' The thirteen amounts of the current dependent row get the same 11 plus 2
                    ' character build as the beneficiary groups.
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

                    '//Retira os valores acima de 13 digitos e atribui valor
                    RegDirf02.Dir02Rend01 = fFmtVlr13x2(RegDirf02.Dir02Rend01)
                    ' As in the other groups, every field goes through fFmtVlr13x2 before the
                    ' join, and this happens again for each dependent row.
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

                    ' The INFPA line is written before the dependent's amount line. Its fields are
                    ' the CPF as stored, the birth date, the name and the relation code, each
                    ' closed by a pipe.
                    RegDirf02Tx = "INFPA|" & oDrfDet.DepCPF & "|"
                    ' When DepDtNascto is not a valid date the field is left empty but still
                    ' closed by a pipe, so the name and relation keep the same positions on the
                    ' line.
                    If Not VB6Methods.IsDate6(oDrfDet.DepDtNascto) Then
                        RegDirf02Tx = RegDirf02Tx & "|"
                    Else
                        ' The date becomes year, month and day with no separators, with month and
                        ' day padded to two digits by the 0# mask; 5 March 2010 gives 20100305.
                        ' The year is used exactly as Year returns it, without padding.
                        RegDirf02Tx = RegDirf02Tx & Year(oDrfDet.DepDtNascto) & VB6Methods.Format6(Month(oDrfDet.DepDtNascto), "0#", 0, 0) & VB6Methods.Format6(Day(oDrfDet.DepDtNascto), "0#", 0, 0) & "|"
                    End If
                    ' The dependent name passes through fElimEsp but, unlike the beneficiary name
                    ' in BPFRRA, is not cut to a fixed length.
                    RegDirf02Tx = RegDirf02Tx & fElimEsp((oDrfDet.NomeBenef)) & "|"
                    ' DepRelacao is written as stored, with no formatting, and the pipe after it
                    ' closes the INFPA line.
                    RegDirf02Tx = RegDirf02Tx & oDrfDet.DepRelacao & "|"

                    ' A failure on the INFPA write ends both the loop and the function with -1
                    ' before the matching amount line is built.
                    If fGravaDirf(RegDirf02Tx) = -1 Then Return -1

                    ' The tag depends on the form's checkbox. Only the unchecked state gives RTPA;
                    ' checked or any other state gives ESPA, followed by the same thirteen values.
                    RegDirf02Tx = If(chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked, "RTPA", "ESPA") & "|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
                    RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

                    ' Each dependent produces this INFPA and amount pair in sequence, so the pairs
                    ' in the output follow the row order of the oDrfDet set.
                    If fGravaDirf(RegDirf02Tx) = -1 Then Return -1

                    ' LeProximo must stay at the end of the loop body, because nothing else inside
                    ' the loop moves to the next row. Without it, the same dependent would be
                    ' written again on every pass.
                    oDrfDet.LeProximo()
                End With
            Loop
        End If


        ' Same build as RTRT, from the RIMOG fields. It runs after the dependent loop, so all
        ' INFPA and RTPA or ESPA lines fall between RTIRF and RIMOG in the output.
        If oDrfRRA.RIMOG14 Then 'Rend MOLÉSTIA GRAVE OU DOENÇA GRAVE
            With oDrfRRA
                ' RIMOG01 to RIMOG13 use the same mask and split, giving thirteen-character values
                ' with implied cents.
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

            '//Retira os valores acima de 13 digitos e atribui valor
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

            ' RIMOG line joined in the same tag, thirteen values, trailing pipe layout.
            RegDirf02Tx = "RIMOG|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' A failed RIMOG write returns -1, and DAJUD and QTMESES are then not written.
            If fGravaDirf(RegDirf02Tx) = -1 Then Return -1
        End If

        ' The last amount group, built from the DAJUD fields in the same way as the others.
        If oDrfRRA.DAJUD14 Then 'Rend Decisao Judiciarai
            With oDrfRRA
                ' DAJUD01 to DAJUD13 follow the same formatting; a change here must match the
                ' other groups if the file layout is to stay uniform.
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

            '//Retira os valores acima de 13 digitos e atribui valor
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

            ' DAJUD line, joined like every other amount group.
            RegDirf02Tx = "DAJUD|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
            RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|" & RegDirf02.Dir02Rend13 & "|"

            ' A failed write stops here. On success only the QTMESES line remains.
            If fGravaDirf(RegDirf02Tx) = -1 Then Return -1
        End If

        '//  Linha 15 – Meses Trabalhados
        '//QTMESES|quantidade_meses_tributados_normalmente|
        '//|meses_rendimentos_tributação_excl_jan|meses_rendimentos_tributação_excl_fev|
        '//meses_rendimentos_tributação_excl_abr|meses_rendimentos_tributação_excl_mai|
        '//meses_rendimentos_tributação_excl_jun|meses_rendimentos_tributação_excl_jul|
        '//meses_rendimentos_tributação_excl_ago|meses_rendimentos_tributação_excl_set|
        '//meses_rendimentos_tributação_excl_out|meses_rendimentos_tributação_excl_nov|
        '//meses_rendimentos_tributação_excl_dez|meses_ativo|
        With oDrfRRA
            ' The month counts use a three-integer, one-decimal mask and keep the first 3
            ' characters and the last one, dropping the separator. Example: 12 gives 012.0 and
            ' then 0120, and 1.5 gives 001.5 and then 0015.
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

        ' These four-character fields go through fFmtVlr3x1 rather than fFmtVlr13x2.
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

        ' QTMESES has no If around it. It is joined and written for every beneficiary that passed
        ' the check at the start, whether or not the BPFRRA header or any group line was written.
        RegDirf02Tx = "QTMESES|" & RegDirf02.Dir02Rend01 & "|" & RegDirf02.Dir02Rend02 & "|" & RegDirf02.Dir02Rend03
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend04 & "|" & RegDirf02.Dir02Rend05
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend06 & "|" & RegDirf02.Dir02Rend07
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend08 & "|" & RegDirf02.Dir02Rend09
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend10 & "|" & RegDirf02.Dir02Rend11
        RegDirf02Tx = RegDirf02Tx & "|" & RegDirf02.Dir02Rend12 & "|"

        ' Its result is checked like every other write, so -1 from the last line still reaches the
        ' caller.
        If fGravaDirf(RegDirf02Tx) = -1 Then Return -1

        ' The explicit Return 0 keeps the success path from running on into TrataErro; without it,
        ' control would fall into the handler with no error raised.
        Return 0

TrataErro:
        ' CR_TrataErros receives the error number, its message and a context string made of this
        ' step's label, filialCGCCompleto and the beneficiary's NroMatrExterno. Its result chooses
        ' the recovery path.
        Select Case oErr.CR_TrataErros(VB.Err.Number, VB.ErrorToString(), 0, "Geração DIRF - Reg2 -" & filialCGCCompleto & " Matr.: " & oDrfRRA.NroMatrExterno)
            Case 4
                ' A result of 4 makes Resume run the failing statement again. The same error comes
                ' straight back to this handler unless its cause has changed in the meantime.
                Resume
            Case 5
                ' A result of 5 continues with the statement after the one that failed. The line
                ' being built can then keep whatever the skipped assignment would have replaced in
                ' RegDirf02 or RegDirf02Tx.
                Resume Next
        End Select
        ' Any other result, including values not listed, ends the function with -1, the same value
        ' the caller gets from a failed write.
        Return -1
    End Function

End Class
