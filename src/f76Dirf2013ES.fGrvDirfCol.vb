' Builds per-person yearly amounts from recordset rows, where each person is keyed by branch,
' retention code and CPF or CGC identifier. A row whose key matches the held group has its vtDirf
' amounts added into the consolidated matrix vtDirfGlo, and the function returns early. On a key
' change, or when pPtGrv is not 0, the held group is finished: INSS deductions are applied, values
' are clamped, row 14 totals are built and small columns are zeroed. The group is then written
' through fGravaRegDirf unless a skip rule jumps to Proxima. Unless pPtGrv is 1, the current row
' then starts the new group, so callers must load vtDirf, the INSS deduction values and the Rend
' flags before each call because this function consumes and clears them.
Partial Class f76Dirf2013ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 on success and -1 when fGravaRegDirf fails or an error is caught. pPtGrv 0 is a
    ''' normal row, any other value forces the held group to close, and 1 also stops before the
    ''' current row is taken. pTpPess 1 reads the CPF column; any other value reads the CGC column.
    ''' </summary>
    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        On Error GoTo Err_fGrvDirfCol
        Dim lngI As Short, lngJ As Short

        If pPtGrv = 0 Then
            ' With option 0 selected the raw branch number is the key; otherwise the branch is
            ' mapped through vtRegRec, so several branches mapped to one value are grouped as one.
            If opRegRec(0).Value = True Then
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If
            If pTpPess = 1 Then
                ' A null or blank identifier is stored as "", and a group held with "" is never
                ' passed to fGravaRegDirf.
                If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) = True OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
                End If
            Else
                If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) = True OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("pjuCGCCompleto").Value
                End If
            End If
            ' All three key parts must match the held group; any difference, including an unmapped
            ' branch, closes the held group instead of merging.
            If filialAtu = filialAnt AndAlso dsethea.Fields("tppCodRetencao").Value = codRetAnt AndAlso identifAtu = identifAnt Then
                'Atualiza Matriz Consolidada
                For lngI = 1 To 13
                    For lngJ = 1 To 3
                        vtDirfGlo(lngI, lngJ) = vtDirfGlo(lngI, lngJ) + vtDirf(lngI, lngJ)
                    Next lngJ
                    For lngJ = 5 To 7
                        vtDirfGlo(lngI, lngJ) = vtDirfGlo(lngI, lngJ) + vtDirf(lngI, lngJ)
                    Next lngJ
                    vtDirfGlo(lngI, 11) = vtDirfGlo(lngI, 11) + vtDirf(lngI, 11)
                    vtDirfGlo(lngI, 16) = vtDirfGlo(lngI, 16) + vtDirf(lngI, 16)
                    For lngJ = 21 To 30
                        vtDirfGlo(lngI, lngJ) = vtDirfGlo(lngI, lngJ) + vtDirf(lngI, lngJ)
                    Next lngJ
                    For lngJ = 31 To 40
                        vtDirfGlo(lngI, lngJ) = vtDirfGlo(lngI, lngJ) + vtDirf(lngI, lngJ)
                    Next lngJ
                    If lngI < 13 Then
                        ' Column 4 is added at most once per payment month for each income kind,
                        ' because the check uses the row's payment month, not lngI. Example: two
                        ' salary rows paid in March, each with 200 in column 4, give 200: the
                        ' first adds it and sets mesAntSal to 3, and the second sees 3 again and
                        ' adds nothing.
                        If vtDirf(lngI, 1) > 0 And RendSal > 0 And vtDirf(lngI, 4) > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                                vtDirfGlo(lngI, 4) = vtDirfGlo(lngI, 4) + vtDirf(lngI, 4)
                                mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If vtDirf(lngI, 1) > 0 And RendFer > 0 And vtDirf(lngI, 4) > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                                vtDirfGlo(lngI, 4) = vtDirfGlo(lngI, 4) + vtDirf(lngI, 4)
                                mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If vtDirf(lngI, 1) > 0 And RendPL > 0 And vtDirf(lngI, 4) > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                                vtDirfGlo(lngI, 4) = vtDirfGlo(lngI, 4) + vtDirf(lngI, 4)
                                mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        ' With no Rend flag set, column 4 is replaced by the row value rather than
                        ' added, so only the last such row counts.
                        If vtDirf(lngI, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then vtDirfGlo(lngI, 4) = vtDirf(lngI, 4)
                        ' Column 14 collects column 4 only for months that also carry a column 11
                        ' amount.
                        If vtDirf(lngI, 11) > 0 And vtDirf(lngI, 4) > 0 Then vtDirfGlo(lngI, 14) = vtDirfGlo(lngI, 14) + vtDirf(lngI, 4)
                        ' When columns 31 and 34 are both positive, column 34 is overwritten with
                        ' this row's value, discarding the sum made in the 31-40 loop.
                        If vtDirf(lngI, 31) > 0 And vtDirf(lngI, 34) > 0 Then vtDirfGlo(lngI, 34) = vtDirf(lngI, 34)
                    Else
                        'Demonstrativo do RRA (descontado meses anteriores no mesmo ano)
                        If vtDirf(lngI, 4) > 0 Then vtDirfGlo(lngI, 4) = vtDirf(lngI, 4)
                    End If
                    ' The row's amounts are cleared once consumed so a later call cannot count
                    ' them twice; columns 8-10, 12, 13, 15 and 17-20 are never read or cleared
                    ' here.
                    vtDirf(lngI, 1) = 0
                    vtDirf(lngI, 2) = 0
                    vtDirf(lngI, 3) = 0
                    vtDirf(lngI, 4) = 0
                    vtDirf(lngI, 5) = 0
                    vtDirf(lngI, 6) = 0
                    vtDirf(lngI, 7) = 0
                    vtDirf(lngI, 11) = 0
                    vtDirf(lngI, 14) = 0
                    vtDirf(lngI, 16) = 0
                    vtDirf(lngI, 21) = 0
                    vtDirf(lngI, 22) = 0
                    vtDirf(lngI, 23) = 0
                    vtDirf(lngI, 24) = 0
                    vtDirf(lngI, 25) = 0
                    vtDirf(lngI, 26) = 0
                    vtDirf(lngI, 27) = 0
                    vtDirf(lngI, 28) = 0
                    vtDirf(lngI, 29) = 0
                    vtDirf(lngI, 30) = 0
                    vtDirf(lngI, 31) = 0
                    vtDirf(lngI, 32) = 0
                    vtDirf(lngI, 33) = 0
                    vtDirf(lngI, 34) = 0
                    vtDirf(lngI, 35) = 0
                    vtDirf(lngI, 36) = 0
                    vtDirf(lngI, 37) = 0
                    vtDirf(lngI, 38) = 0
                    vtDirf(lngI, 39) = 0
                    vtDirf(lngI, 40) = 0
                Next lngI

                'Deducao INSS - Ini
                vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
                ' vtDedINSS row 1 gathers DedTotINSS and row 2 gathers DedParcINSS under the
                ' payment month, 1 to 12; both stay aside until the group closes, where one of the
                ' two is picked per month.
                vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
                ' Both values are cleared so the caller must supply fresh values for each row.
                DedTotINSS = 0
                DedParcINSS = 0
                'Deducao INSS - Fim
                'RRA
                RendSal = 0
                ' The Rend flags are per-row inputs and are cleared here after use.
                RendFer = 0
                RendPL = 0
                ' 0 here means the row was merged and nothing was written.
                fGrvDirfCol = 0
                Exit Function
            End If
        End If

        ' When a group closes, each month adds the total deduction to column 5 if it is not
        ' negative, otherwise the partial one. Example: month 4 with -50 total and 30 partial adds
        ' 30.
        For lngI = 1 To 12
            If vtDedINSS(1, lngI) >= 0 Then
                vtDirfGlo(lngI, 5) = vtDirfGlo(lngI, 5) + vtDedINSS(1, lngI)
            Else
                vtDirfGlo(lngI, 5) = vtDirfGlo(lngI, 5) + vtDedINSS(2, lngI)
            End If
        Next lngI

        ' Cleared only after being applied above so the next group starts with no deductions.
        For lngI = 1 To 12
            vtDedINSS(1, lngI) = 0
            vtDedINSS(2, lngI) = 0
        Next lngI

        ' The month trackers are reset so the first row of the next group always adds its column
        ' 4.
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        For lngI = 1 To 13
            ' Where columns 16 and 11 are both positive, column 6 is reduced by column 11 and
            ' floored at zero before the two-decimal format. Example: 500 minus 700 gives -200,
            ' stored as 0.
            If vtDirfGlo(lngI, 16) > 0 AndAlso vtDirfGlo(lngI, 11) > 0 Then
                vtDirfGlo(lngI, 6) = vtDirfGlo(lngI, 6) - vtDirfGlo(lngI, 11)
                If vtDirfGlo(lngI, 6) < 0 Then vtDirfGlo(lngI, 6) = 0
                vtDirfGlo(lngI, 6) = VBLibrary.VB6Methods.Format6(vtDirfGlo(lngI, 6), "#,##0.00", 0, 0)
            End If
        Next lngI

        ' For the two listed CustomID values, negatives in each column are only raised to zero;
        ' the other branch also wipes a month's taxable block when column 1 is not positive.
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or _
           CR77LibLogin.HSIS.CustomID = "CST0057" Then
            For lngI = 1 To 13
                If vtDirfGlo(lngI, 1) < 0 Then vtDirfGlo(lngI, 1) = 0
                If vtDirfGlo(lngI, 2) < 0 Then vtDirfGlo(lngI, 2) = 0
                If vtDirfGlo(lngI, 3) < 0 Then vtDirfGlo(lngI, 3) = 0
                If vtDirfGlo(lngI, 4) < 0 Then vtDirfGlo(lngI, 4) = 0
                If vtDirfGlo(lngI, 5) < 0 Then vtDirfGlo(lngI, 5) = 0
                If vtDirfGlo(lngI, 6) < 0 Then vtDirfGlo(lngI, 6) = 0
                If vtDirfGlo(lngI, 7) < 0 Then vtDirfGlo(lngI, 7) = 0
                If vtDirfGlo(lngI, 11) < 0 Then vtDirfGlo(lngI, 11) = 0
                If vtDirfGlo(lngI, 14) < 0 Then vtDirfGlo(lngI, 14) = 0
                If vtDirfGlo(lngI, 16) < 0 Then vtDirfGlo(lngI, 16) = 0
                If vtDirfGlo(lngI, 21) < 0 Then vtDirfGlo(lngI, 21) = 0
                If vtDirfGlo(lngI, 22) < 0 Then vtDirfGlo(lngI, 22) = 0
                If vtDirfGlo(lngI, 23) < 0 Then vtDirfGlo(lngI, 23) = 0
                If vtDirfGlo(lngI, 24) < 0 Then vtDirfGlo(lngI, 24) = 0
                If vtDirfGlo(lngI, 25) < 0 Then vtDirfGlo(lngI, 25) = 0
                If vtDirfGlo(lngI, 26) < 0 Then vtDirfGlo(lngI, 26) = 0
                If vtDirfGlo(lngI, 27) < 0 Then vtDirfGlo(lngI, 27) = 0
                If vtDirfGlo(lngI, 28) < 0 Then vtDirfGlo(lngI, 28) = 0
                If vtDirfGlo(lngI, 29) < 0 Then vtDirfGlo(lngI, 29) = 0
                If vtDirfGlo(lngI, 30) < 0 Then vtDirfGlo(lngI, 30) = 0
                If vtDirfGlo(lngI, 31) < 0 Then vtDirfGlo(lngI, 31) = 0
                If vtDirfGlo(lngI, 32) < 0 Then vtDirfGlo(lngI, 32) = 0
                If vtDirfGlo(lngI, 33) < 0 Then vtDirfGlo(lngI, 33) = 0
                If vtDirfGlo(lngI, 34) < 0 Then vtDirfGlo(lngI, 34) = 0
                If vtDirfGlo(lngI, 35) < 0 Then vtDirfGlo(lngI, 35) = 0
                If vtDirfGlo(lngI, 36) < 0 Then vtDirfGlo(lngI, 36) = 0
                If vtDirfGlo(lngI, 37) < 0 Then vtDirfGlo(lngI, 37) = 0
                If vtDirfGlo(lngI, 38) < 0 Then vtDirfGlo(lngI, 38) = 0
                If vtDirfGlo(lngI, 39) < 0 Then vtDirfGlo(lngI, 39) = 0
                If vtDirfGlo(lngI, 40) < 0 Then vtDirfGlo(lngI, 40) = 0
            Next lngI
        Else
            'Zera Trib. Exigib. Suspensa, caso Tot. Rend. Trib. <= 0
            For lngI = 1 To 13
                ' Example: column 1 at 0 with column 11 at 300 clears columns 1-7 but keeps 11, 14
                ' and 16; if column 11 is also zero or less, those three are cleared too.
                If vtDirfGlo(lngI, 1) <= 0 Then
                    vtDirfGlo(lngI, 1) = 0
                    vtDirfGlo(lngI, 2) = 0
                    vtDirfGlo(lngI, 3) = 0
                    vtDirfGlo(lngI, 4) = 0
                    vtDirfGlo(lngI, 5) = 0
                    vtDirfGlo(lngI, 6) = 0
                    vtDirfGlo(lngI, 7) = 0
                    If vtDirfGlo(lngI, 11) <= 0 Then
                        vtDirfGlo(lngI, 11) = 0
                        vtDirfGlo(lngI, 14) = 0
                        vtDirfGlo(lngI, 16) = 0
                    End If
                End If
                ' Columns 21-40 are clamped at zero in both branches whatever column 1 holds.
                If vtDirfGlo(lngI, 21) < 0 Then vtDirfGlo(lngI, 21) = 0
                If vtDirfGlo(lngI, 22) < 0 Then vtDirfGlo(lngI, 22) = 0
                If vtDirfGlo(lngI, 23) < 0 Then vtDirfGlo(lngI, 23) = 0
                If vtDirfGlo(lngI, 24) < 0 Then vtDirfGlo(lngI, 24) = 0
                If vtDirfGlo(lngI, 25) < 0 Then vtDirfGlo(lngI, 25) = 0
                If vtDirfGlo(lngI, 26) < 0 Then vtDirfGlo(lngI, 26) = 0
                If vtDirfGlo(lngI, 27) < 0 Then vtDirfGlo(lngI, 27) = 0
                If vtDirfGlo(lngI, 28) < 0 Then vtDirfGlo(lngI, 28) = 0
                If vtDirfGlo(lngI, 29) < 0 Then vtDirfGlo(lngI, 29) = 0
                If vtDirfGlo(lngI, 30) < 0 Then vtDirfGlo(lngI, 30) = 0
                If vtDirfGlo(lngI, 31) < 0 Then vtDirfGlo(lngI, 31) = 0
                If vtDirfGlo(lngI, 32) < 0 Then vtDirfGlo(lngI, 32) = 0
                If vtDirfGlo(lngI, 33) < 0 Then vtDirfGlo(lngI, 33) = 0
                If vtDirfGlo(lngI, 34) < 0 Then vtDirfGlo(lngI, 34) = 0
                If vtDirfGlo(lngI, 35) < 0 Then vtDirfGlo(lngI, 35) = 0
                If vtDirfGlo(lngI, 36) < 0 Then vtDirfGlo(lngI, 36) = 0
                If vtDirfGlo(lngI, 37) < 0 Then vtDirfGlo(lngI, 37) = 0
                If vtDirfGlo(lngI, 38) < 0 Then vtDirfGlo(lngI, 38) = 0
                If vtDirfGlo(lngI, 39) < 0 Then vtDirfGlo(lngI, 39) = 0
                If vtDirfGlo(lngI, 40) < 0 Then vtDirfGlo(lngI, 40) = 0
            Next lngI
        End If
        'Sub-Total
        For lngI = 1 To 13
            ' Row 14 becomes the sum of rows 1-13 after clamping; it starts at zero because the
            ' whole matrix is cleared when a group begins.
            For lngJ = 1 To 7
                vtDirfGlo(14, lngJ) = vtDirfGlo(14, lngJ) + vtDirfGlo(lngI, lngJ)
            Next lngJ
            vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(lngI, 11)
            vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(lngI, 14)
            vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(lngI, 16)
            vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(lngI, 21)
            vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(lngI, 22)
            vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(lngI, 23)
            vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(lngI, 24)
            vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(lngI, 25)
            vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(lngI, 26)
            vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(lngI, 27)
            vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(lngI, 28)
            vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(lngI, 29)
            vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(lngI, 30)
            vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(lngI, 31)
            vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(lngI, 32)
            vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(lngI, 33)
            vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(lngI, 34)
            vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(lngI, 35)
            vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(lngI, 36)
            vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(lngI, 37)
            vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(lngI, 38)
            vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(lngI, 39)
            vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(lngI, 40)

        Next lngI

        ' Columns 22, 26, 27 and 28 are each dropped for every row including the total when their
        ' yearly total is below three times txValAnualMinimo. Example: with 1000 as the minimum, a
        ' column 22 total of 2500 is below 3000 and the column is cleared. Non-numeric text makes
        ' CDbl raise an error, which reaches the handler.
        If vtDirfGlo(14, 22) < 3 * CDbl(txValAnualMinimo.Text) Then

            For lngJ = 1 To 14
                vtDirfGlo(lngJ, 22) = 0
            Next lngJ
        End If

        If vtDirfGlo(14, 26) < 3 * CDbl(txValAnualMinimo.Text) Then

            For lngJ = 1 To 14
                vtDirfGlo(lngJ, 26) = 0
            Next lngJ
        End If

        If vtDirfGlo(14, 27) < 3 * CDbl(txValAnualMinimo.Text) Then

            For lngJ = 1 To 14
                vtDirfGlo(lngJ, 27) = 0
            Next lngJ
        End If

        If vtDirfGlo(14, 28) < 3 * CDbl(txValAnualMinimo.Text) Then

            For lngJ = 1 To 14
                vtDirfGlo(lngJ, 28) = 0
            Next lngJ
        End If


        TotRendIsentos = 0
        For lngJ = 1 To 10
            ' TotRendIsentos sums the row 14 totals of columns 21-40, after the threshold clearing
            ' above, so dropped columns do not count.
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, lngJ + 20)
        Next lngJ
        For lngJ = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, lngJ + 30)
        Next lngJ

        'Verifica se Grava a Pessoa
        If codRetAnt = "0561" Then
            ' The skip rules use codRetAnt, the held group's code, and apply only when the column
            ' 3 total is zero or less. Under the first code, with the box unchecked, a column 1
            ' total below txValAnualMinimo is skipped when there are no amounts in columns 21-40.
            ' With the box checked, the group is skipped when columns 1 plus 11 fall below the
            ' minimum and column 11 is not positive.
            If vtDirfGlo(14, 3) <= 0 Then
                If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    If vtDirfGlo(14, 1) < CDbl(txValAnualMinimo.Text) Then
                        If chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                            ' With the abono option, amounts that total no more than column 23
                            ' also cause a skip. Example: TotRendIsentos 400 and column 23 at 400
                            ' skip the group.
                            If TotRendIsentos = 0 Or TotRendIsentos <= vtDirfGlo(14, 23) Then GoTo Proxima
                        Else
                            If TotRendIsentos = 0 Then GoTo Proxima
                        End If
                    End If
                Else
                    If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) < CDbl(txValAnualMinimo.Text) Then
                        If vtDirfGlo(14, 11) <= 0 Then GoTo Proxima
                    End If
                End If
            End If
        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
            ' These two codes follow the same shape but compare with txVal, use less-or-equal and
            ' have no abono option.
            If vtDirfGlo(14, 3) <= 0 Then
                If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    If vtDirfGlo(14, 1) <= CDbl(txVal.Text) Then
                        If TotRendIsentos = 0 Then GoTo Proxima
                    End If
                Else
                    If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) <= CDbl(txVal.Text) Then
                        If vtDirfGlo(14, 11) <= 0 Then GoTo Proxima
                    End If
                End If
            End If
        Else
            ' Any other code is skipped only when columns 3 and 1 total zero or less and
            ' TotRendIsentos is 0.
            If vtDirfGlo(14, 3) <= 0 Then
                If vtDirfGlo(14, 1) <= 0 Then
                    If TotRendIsentos = 0 Then GoTo Proxima
                End If
            End If
        End If


        ' With the box checked, months 1-13 lose columns 1-7 and 21-40 before writing, leaving 11,
        ' 14 and 16; row 14 totals are not cleared.
        If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            For lngI = 1 To 13
                vtDirfGlo(lngI, 1) = 0
                vtDirfGlo(lngI, 2) = 0
                vtDirfGlo(lngI, 3) = 0
                vtDirfGlo(lngI, 4) = 0
                vtDirfGlo(lngI, 5) = 0
                vtDirfGlo(lngI, 6) = 0
                vtDirfGlo(lngI, 7) = 0
                vtDirfGlo(lngI, 21) = 0
                vtDirfGlo(lngI, 22) = 0
                vtDirfGlo(lngI, 23) = 0
                vtDirfGlo(lngI, 24) = 0
                vtDirfGlo(lngI, 25) = 0
                vtDirfGlo(lngI, 26) = 0
                vtDirfGlo(lngI, 27) = 0
                vtDirfGlo(lngI, 28) = 0
                vtDirfGlo(lngI, 29) = 0
                vtDirfGlo(lngI, 30) = 0
                vtDirfGlo(lngI, 31) = 0
                vtDirfGlo(lngI, 32) = 0
                vtDirfGlo(lngI, 33) = 0
                vtDirfGlo(lngI, 34) = 0
                vtDirfGlo(lngI, 35) = 0
                vtDirfGlo(lngI, 36) = 0
                vtDirfGlo(lngI, 37) = 0
                vtDirfGlo(lngI, 38) = 0
                vtDirfGlo(lngI, 39) = 0
                vtDirfGlo(lngI, 40) = 0
            Next lngI
        End If

        'Grava o Ultimo empregado do Grupo
        If identifAnt <> "" Then
            'Zera Matriz 2nd
            For lngI = 1 To 14
                ' vtDirfAux is cleared in full before each call to fGravaRegDirf.
                For lngJ = 1 To 40
                    vtDirfAux(lngI, lngJ) = 0
                Next lngJ
            Next lngI
            ' On failure the function returns -1 at once: the held group stays in place and the
            ' current row is not taken.
            If Not fGravaRegDirf(pTpPess) Then
                fGrvDirfCol = -1
                Exit Function
            End If
            VBLibrary.VB6Methods.DoEvents6()
        End If
' Both written and skipped groups reach this point and are replaced by the current row.
Proxima:
        ' pPtGrv 1 closes the last group without reading the current row, so vtDirfGlo keeps the
        ' written group's values.
        If pPtGrv = 1 Then
            Exit Function
        End If
        'Guarda os Atributos
        filialAnt = filialAtu
        ' The key and descriptive fields of the current row are kept for the next write and for
        ' the error message.
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
        If pTpPess = 1 Then
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) = True OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If
        Else
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) = True OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pjuCGCCompleto").Value
            End If
        End If
        ' Set equal so the stored key and the current key agree for the new group.
        identifAtu = identifAnt
        'Zera Matriz Consolidada
        For lngI = 1 To 14
            ' The whole 14 by 40 matrix, totals row included, is cleared before the new group is
            ' seeded.
            For lngJ = 1 To 40
                vtDirfGlo(lngI, lngJ) = 0
            Next lngJ
        Next lngI

        ' The new group is seeded from the current row by the same rules as the merge path; the
        ' month trackers were reset above, so column 4 is always added here when a Rend flag is
        ' set.
        For lngI = 1 To 13
            For lngJ = 1 To 3
                vtDirfGlo(lngI, lngJ) = vtDirfGlo(lngI, lngJ) + vtDirf(lngI, lngJ)
            Next lngJ
            For lngJ = 5 To 7
                vtDirfGlo(lngI, lngJ) = vtDirfGlo(lngI, lngJ) + vtDirf(lngI, lngJ)
            Next lngJ
            vtDirfGlo(lngI, 11) = vtDirfGlo(lngI, 11) + vtDirf(lngI, 11)
            vtDirfGlo(lngI, 16) = vtDirfGlo(lngI, 16) + vtDirf(lngI, 16)
            For lngJ = 21 To 30
                vtDirfGlo(lngI, lngJ) = vtDirfGlo(lngI, lngJ) + vtDirf(lngI, lngJ)
            Next lngJ
            For lngJ = 31 To 40
                vtDirfGlo(lngI, lngJ) = vtDirfGlo(lngI, lngJ) + vtDirf(lngI, lngJ)
            Next lngJ
            If lngI < 13 Then
                If vtDirf(lngI, 1) > 0 And RendSal > 0 And vtDirf(lngI, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                        vtDirfGlo(lngI, 4) = vtDirfGlo(lngI, 4) + vtDirf(lngI, 4)
                        mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(lngI, 1) > 0 And RendFer > 0 And vtDirf(lngI, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                        vtDirfGlo(lngI, 4) = vtDirfGlo(lngI, 4) + vtDirf(lngI, 4)
                        mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(lngI, 1) > 0 And RendPL > 0 And vtDirf(lngI, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                        vtDirfGlo(lngI, 4) = vtDirfGlo(lngI, 4) + vtDirf(lngI, 4)
                        mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(lngI, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then vtDirfGlo(lngI, 4) = vtDirf(lngI, 4)
                If vtDirf(lngI, 11) > 0 And vtDirf(lngI, 4) > 0 Then vtDirfGlo(lngI, 14) = vtDirfGlo(lngI, 14) + vtDirf(lngI, 4)
                If vtDirf(lngI, 31) > 0 And vtDirf(lngI, 34) > 0 Then vtDirfGlo(lngI, 34) = vtDirf(lngI, 34)
            Else
                'Demonstrativo do RRA (descontado meses anteriores no mesmo ano)
                If vtDirf(lngI, 4) > 0 Then vtDirfGlo(lngI, 4) = vtDirf(lngI, 4)
            End If

            ' The row's amounts are cleared once consumed, as in the merge path.
            vtDirf(lngI, 1) = 0
            vtDirf(lngI, 2) = 0
            vtDirf(lngI, 3) = 0
            vtDirf(lngI, 4) = 0
            vtDirf(lngI, 5) = 0
            vtDirf(lngI, 6) = 0
            vtDirf(lngI, 7) = 0
            vtDirf(lngI, 11) = 0
            vtDirf(lngI, 14) = 0
            vtDirf(lngI, 16) = 0
            vtDirf(lngI, 21) = 0
            vtDirf(lngI, 22) = 0
            vtDirf(lngI, 23) = 0
            vtDirf(lngI, 24) = 0
            vtDirf(lngI, 25) = 0
            vtDirf(lngI, 26) = 0
            vtDirf(lngI, 27) = 0
            vtDirf(lngI, 28) = 0
            vtDirf(lngI, 29) = 0
            vtDirf(lngI, 30) = 0
            vtDirf(lngI, 31) = 0
            vtDirf(lngI, 32) = 0
            vtDirf(lngI, 33) = 0
            vtDirf(lngI, 34) = 0
            vtDirf(lngI, 35) = 0
            vtDirf(lngI, 36) = 0
            vtDirf(lngI, 37) = 0
            vtDirf(lngI, 38) = 0
            vtDirf(lngI, 39) = 0
            vtDirf(lngI, 40) = 0

        Next lngI
        'Deducao INSS - Ini
        vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
        ' The first row's INSS deductions are stored under its payment month for the new group.
        vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
        DedTotINSS = 0
        DedParcINSS = 0
        'Deducao INSS - Fim
        'RRA
        RendSal = 0
        RendFer = 0
        RendPL = 0
        ' 0 here means the held group was written or skipped and the current row now starts a new
        ' group.
        fGrvDirfCol = 0
        Exit Function

Exit_fGrvDirfCol:
        Exit Function

Err_fGrvDirfCol:
        ' filialAnt and matrExtAnt name the held group, which is the one being written when most
        ' errors occur.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
        ' The handler's -1 reaches the caller through the Resume to the exit label.
        fGrvDirfCol = -1
        Resume Exit_fGrvDirfCol
    End Function

End Class
