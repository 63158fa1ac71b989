' Groups payroll records into one running total per branch, retention code and CPF or CNPJ
' identifier, and writes each group as a DIRF record when its key changes. The caller fills vtDirf
' for the current record, 14 rows by up to 260 columns, with rows 1 to 13 as months, before
' calling. If the key matches the open group, that record is merged into vtDirfGlo and vtDirf is
' cleared. Otherwise the open group goes through INSS deductions, negative clamping, totals in row
' 14, minimum-value checks and a write decision, and the current record then seeds a new group.
' The Ant fields, the mesAnt month trackers, vtDedINSS and the Rend/Ded accumulators carry state
' between calls. A call with pPtGrv = 1 only flushes, and it returns 0, or -1 after a write or
' runtime error.
Partial Friend Class f76Dirf2017RRA
    Inherits VBLibrary.VB6Form

    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        'pPtGrv = 0 Grava nome anterior
        'pPtGrv = 1 Grava nome corrente

        On Error GoTo L4
        Dim i, j As Short

        'Totalizar por filial se a matriz totaliza
        If pPtGrv = 0 Then
            ' When the first option is chosen, each record's own branch number is the grouping
            ' key. Otherwise the branch is mapped through vtRegRec, so several branches that map
            ' to the same value share one group; if vtRegRec(5) = 1, branches 5 and 1 total
            ' together.
            If opRegRec(0).Value Then
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If

            ' pTpPess = 1 keys on the CPF field and any other value keys on the CNPJ field. Null
            ' and blank values both become an empty identifier, which later suppresses the write.
            If pTpPess = 1 Then
                If (IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value)) Then
                    identifAtu = ""
                Else
                    If Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                        identifAtu = ""
                    Else
                        identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
                    End If
                End If
            Else
                If (IsDBNull(dsethea.Fields("pjuCGCCompleto").Value)) Then
                    identifAtu = ""
                Else
                    If Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                        identifAtu = ""
                    Else
                        identifAtu = dsethea.Fields("pjuCGCCompleto").Value
                    End If
                End If
            End If

            ' All three parts of the key must match the open group for a merge; any difference, or
            ' pPtGrv = 1, falls through to the flush.
            If filialAtu = filialAnt Then
                If dsethea.Fields("tppCodRetencao").Value = codRetAnt Then
                    If identifAtu = identifAnt Then
                        ' Only the listed column ranges are added. Column 4 and column 14 are
                        ' handled by the rules below, and columns 8 to 10, 12, 13, 15 and 17 to 20
                        ' are neither merged nor cleared here.
                        For i = 1 To 13
                            For j = 1 To 3
                                vtDirfGlo(i, j) += vtDirf(i, j)
                            Next j
                            For j = 5 To 7
                                vtDirfGlo(i, j) += vtDirf(i, j)
                            Next j
                            vtDirfGlo(i, 11) += vtDirf(i, 11)
                            vtDirfGlo(i, 16) += vtDirf(i, 16)
                            For j = 21 To 30
                                vtDirfGlo(i, j) += vtDirf(i, j)
                            Next j
                            For j = 31 To 40
                                vtDirfGlo(i, j) += vtDirf(i, j)
                            Next j
                            For j = 51 To 120
                                vtDirfGlo(i, j) += vtDirf(i, j)
                            Next j
                            For j = 131 To 161
                                vtDirfGlo(i, j) += vtDirf(i, j)
                            Next j
                            For j = 170 To 260
                                vtDirfGlo(i, j) += vtDirf(i, j)
                            Next
                            ' Rows 1 to 12 apply the per-month rules below. Row 13 only takes
                            ' column 4 from the latest record that has a positive value there.
                            If i < 13 Then
                                ' The payment month is the same for every row in one call. So the
                                ' first qualifying row sets mesAntSal, and later rows in this
                                ' call, as well as later records paid in the same month, skip the
                                ' addition. If two salary records are both paid in March, column 4
                                ' is added once.
                                If vtDirf(i, 1) > 0 And RendSal > 0 And vtDirf(i, 4) > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                                        vtDirfGlo(i, 4) += vtDirf(i, 4)
                                        mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                                    End If
                                End If
                                If vtDirf(i, 1) > 0 And RendFer > 0 And vtDirf(i, 4) > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                                        vtDirfGlo(i, 4) += vtDirf(i, 4)
                                        mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                                    End If
                                End If
                                If vtDirf(i, 1) > 0 And RendPL > 0 And vtDirf(i, 4) > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                                        vtDirfGlo(i, 4) += vtDirf(i, 4)
                                        mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                                    End If
                                End If
                                ' When none of the three income flags is set, column 4 is replaced
                                ' rather than added, so the last such record wins. Values of 10
                                ' and then 15 leave 15.
                                If vtDirf(i, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                                End If
                                ' Column 14 collects the column 4 value of every row that also has
                                ' a positive column 11.
                                If vtDirf(i, 11) > 0 And vtDirf(i, 4) > 0 Then
                                    vtDirfGlo(i, 14) += vtDirf(i, 4)
                                End If
                                ' Column 34 is overwritten, not summed, whenever the record has
                                ' positive values in both columns 31 and 34.
                                If vtDirf(i, 31) > 0 And vtDirf(i, 34) > 0 Then
                                    vtDirfGlo(i, 34) = vtDirf(i, 34)
                                End If
                            Else
                                If vtDirf(i, 4) > 0 Then
                                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                                End If
                            End If
                            ' vtDirf is cleared after merging so that the caller's next record
                            ' starts from zero in every merged column.
                            vtDirf(i, 1) = 0
                            vtDirf(i, 2) = 0
                            vtDirf(i, 3) = 0
                            vtDirf(i, 4) = 0
                            vtDirf(i, 5) = 0
                            vtDirf(i, 6) = 0
                            vtDirf(i, 7) = 0
                            vtDirf(i, 11) = 0
                            vtDirf(i, 14) = 0
                            vtDirf(i, 16) = 0
                            vtDirf(i, 21) = 0
                            vtDirf(i, 22) = 0
                            vtDirf(i, 23) = 0
                            vtDirf(i, 24) = 0
                            vtDirf(i, 25) = 0
                            vtDirf(i, 26) = 0
                            vtDirf(i, 27) = 0
                            vtDirf(i, 28) = 0
                            vtDirf(i, 29) = 0
                            vtDirf(i, 30) = 0
                            vtDirf(i, 31) = 0
                            vtDirf(i, 32) = 0
                            vtDirf(i, 33) = 0
                            vtDirf(i, 34) = 0
                            vtDirf(i, 35) = 0
                            vtDirf(i, 36) = 0
                            vtDirf(i, 37) = 0
                            vtDirf(i, 38) = 0
                            vtDirf(i, 39) = 0
                            vtDirf(i, 40) = 0
                            For j = 41 To 260
                                vtDirf(i, j) = 0
                            Next j
                        Next i
                        ' INSS deductions are kept per payment month (Month gives 1 to 12), with
                        ' the total amount in row 1 and the partial amount in row 2. They reach
                        ' vtDirfGlo column 5 only when the group is flushed.
                        vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) += DedTotINSS
                        vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) += DedParcINSS
                        DedTotINSS = 0
                        DedParcINSS = 0
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                        ' A merge returns 0 and writes nothing.
                        fGrvDirfCol = 0
                        Exit Function
                    End If
                End If
            End If
        End If

        ' Each month takes the total deduction when it is zero or more, and the partial deduction
        ' otherwise. A total of -50 with a partial of 30 adds 30 to column 5.
        For i = 1 To 12
            If vtDedINSS(1, i) >= 0 Then
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(1, i)
            Else
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(2, i)
            End If
        Next i

        ' Deductions and month trackers are reset before the flush so that the record seeding the
        ' next group is counted from a clean state.
        For i = 1 To 12
            vtDedINSS(1, i) = 0
            vtDedINSS(2, i) = 0
        Next i
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        ' When columns 16 and 11 are both positive, column 11 is subtracted from column 6, floored
        ' at zero, and passed through Format6 with two decimals. For example, 100 - 30 gives 70,
        ' and 20 - 30 gives 0.
        For i = 1 To 13
            If vtDirfGlo(i, 16) > 0 Then
                If vtDirfGlo(i, 11) > 0 Then
                    vtDirfGlo(i, 6) -= vtDirfGlo(i, 11)
                    If vtDirfGlo(i, 6) < 0 Then vtDirfGlo(i, 6) = 0
                    vtDirfGlo(i, 6) = VBLibrary.VB6Methods.Format6(vtDirfGlo(i, 6), "#,##0.00", 0, 0)
                End If
            End If
        Next
        'Caso a pessoa possua somente rendimento isento, regra válida para RRA e trabalho assalariado
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
            ' For the two listed customer IDs, each negative column is clamped to zero on its own
            ' and positive values are kept. Columns 8 to 10, 12, 13, 15, 17 to 20 and 41 to 50 are
            ' left as they are.
            For i = 1 To 13
                If vtDirfGlo(i, 1) < 0 Then
                    vtDirfGlo(i, 1) = 0
                End If
                If vtDirfGlo(i, 2) < 0 Then
                    vtDirfGlo(i, 2) = 0
                End If
                If vtDirfGlo(i, 3) < 0 Then
                    vtDirfGlo(i, 3) = 0
                End If
                If vtDirfGlo(i, 4) < 0 Then
                    vtDirfGlo(i, 4) = 0
                End If
                If vtDirfGlo(i, 5) < 0 Then
                    vtDirfGlo(i, 5) = 0
                End If
                If vtDirfGlo(i, 6) < 0 Then
                    vtDirfGlo(i, 6) = 0
                End If
                If vtDirfGlo(i, 7) < 0 Then
                    vtDirfGlo(i, 7) = 0
                End If
                If vtDirfGlo(i, 11) < 0 Then
                    vtDirfGlo(i, 11) = 0
                End If
                If vtDirfGlo(i, 14) < 0 Then
                    vtDirfGlo(i, 14) = 0
                End If
                If vtDirfGlo(i, 16) < 0 Then
                    vtDirfGlo(i, 16) = 0
                End If
                If vtDirfGlo(i, 21) < 0 Then
                    vtDirfGlo(i, 21) = 0
                End If
                If vtDirfGlo(i, 22) < 0 Then
                    vtDirfGlo(i, 22) = 0
                End If
                If vtDirfGlo(i, 23) < 0 Then
                    vtDirfGlo(i, 23) = 0
                End If
                If vtDirfGlo(i, 24) < 0 Then
                    vtDirfGlo(i, 24) = 0
                End If
                If vtDirfGlo(i, 25) < 0 Then
                    vtDirfGlo(i, 25) = 0
                End If
                If vtDirfGlo(i, 26) < 0 Then
                    vtDirfGlo(i, 26) = 0
                End If
                If vtDirfGlo(i, 27) < 0 Then
                    vtDirfGlo(i, 27) = 0
                End If
                If vtDirfGlo(i, 28) < 0 Then
                    vtDirfGlo(i, 28) = 0
                End If
                If vtDirfGlo(i, 29) < 0 Then
                    vtDirfGlo(i, 29) = 0
                End If
                If vtDirfGlo(i, 30) < 0 Then
                    vtDirfGlo(i, 30) = 0
                End If
                If vtDirfGlo(i, 31) < 0 Then
                    vtDirfGlo(i, 31) = 0
                End If
                If vtDirfGlo(i, 32) < 0 Then
                    vtDirfGlo(i, 32) = 0
                End If
                If vtDirfGlo(i, 33) < 0 Then
                    vtDirfGlo(i, 33) = 0
                End If
                If vtDirfGlo(i, 34) < 0 Then
                    vtDirfGlo(i, 34) = 0
                End If
                If vtDirfGlo(i, 35) < 0 Then
                    vtDirfGlo(i, 35) = 0
                End If
                If vtDirfGlo(i, 36) < 0 Then
                    vtDirfGlo(i, 36) = 0
                End If
                If vtDirfGlo(i, 37) < 0 Then
                    vtDirfGlo(i, 37) = 0
                End If
                If vtDirfGlo(i, 38) < 0 Then
                    vtDirfGlo(i, 38) = 0
                End If
                If vtDirfGlo(i, 39) < 0 Then
                    vtDirfGlo(i, 39) = 0
                End If
                If vtDirfGlo(i, 40) < 0 Then
                    vtDirfGlo(i, 40) = 0
                End If
                For j = 51 To 260
                    If vtDirfGlo(i, j) < 0 Then
                        vtDirfGlo(i, j) = 0
                    End If
                Next j
            Next i
        Else
            ' In every other case, a month whose column 1 is zero or less loses columns 1 to 7.
            ' Columns 11, 14 and 16 are cleared as well only if column 11 is also zero or less.
            ' From column 21 on, negatives are clamped the same way as in the branch above.
            For i = 1 To 13
                If vtDirfGlo(i, 1) <= 0 Then
                    vtDirfGlo(i, 1) = 0
                    vtDirfGlo(i, 2) = 0
                    vtDirfGlo(i, 3) = 0
                    vtDirfGlo(i, 4) = 0
                    vtDirfGlo(i, 5) = 0
                    vtDirfGlo(i, 6) = 0
                    vtDirfGlo(i, 7) = 0
                    If vtDirfGlo(i, 11) <= 0 Then
                        vtDirfGlo(i, 11) = 0
                        vtDirfGlo(i, 14) = 0
                        vtDirfGlo(i, 16) = 0
                    End If
                End If
                If vtDirfGlo(i, 21) < 0 Then
                    vtDirfGlo(i, 21) = 0
                End If
                If vtDirfGlo(i, 22) < 0 Then
                    vtDirfGlo(i, 22) = 0
                End If
                If vtDirfGlo(i, 23) < 0 Then
                    vtDirfGlo(i, 23) = 0
                End If
                If vtDirfGlo(i, 24) < 0 Then
                    vtDirfGlo(i, 24) = 0
                End If
                If vtDirfGlo(i, 25) < 0 Then
                    vtDirfGlo(i, 25) = 0
                End If
                If vtDirfGlo(i, 26) < 0 Then
                    vtDirfGlo(i, 26) = 0
                End If
                If vtDirfGlo(i, 27) < 0 Then
                    vtDirfGlo(i, 27) = 0
                End If
                If vtDirfGlo(i, 28) < 0 Then
                    vtDirfGlo(i, 28) = 0
                End If
                If vtDirfGlo(i, 29) < 0 Then
                    vtDirfGlo(i, 29) = 0
                End If
                If vtDirfGlo(i, 30) < 0 Then
                    vtDirfGlo(i, 30) = 0
                End If
                If vtDirfGlo(i, 31) < 0 Then
                    vtDirfGlo(i, 31) = 0
                End If
                If vtDirfGlo(i, 32) < 0 Then
                    vtDirfGlo(i, 32) = 0
                End If
                If vtDirfGlo(i, 33) < 0 Then
                    vtDirfGlo(i, 33) = 0
                End If
                If vtDirfGlo(i, 34) < 0 Then
                    vtDirfGlo(i, 34) = 0
                End If
                If vtDirfGlo(i, 35) < 0 Then
                    vtDirfGlo(i, 35) = 0
                End If
                If vtDirfGlo(i, 36) < 0 Then
                    vtDirfGlo(i, 36) = 0
                End If
                If vtDirfGlo(i, 37) < 0 Then
                    vtDirfGlo(i, 37) = 0
                End If
                If vtDirfGlo(i, 38) < 0 Then
                    vtDirfGlo(i, 38) = 0
                End If
                If vtDirfGlo(i, 39) < 0 Then
                    vtDirfGlo(i, 39) = 0
                End If
                If vtDirfGlo(i, 40) < 0 Then
                    vtDirfGlo(i, 40) = 0
                End If
                For j = 51 To 260
                    If vtDirfGlo(i, j) < 0 Then
                        vtDirfGlo(i, j) = 0
                    End If
                Next j
            Next i
        End If

        ' Row 14 becomes the annual total of rows 1 to 13. It starts from zero only because the
        ' reset after each flush clears all 14 rows.
        For i = 1 To 13
            For j = 1 To 7
                vtDirfGlo(14, j) += vtDirfGlo(i, j)
            Next j
            vtDirfGlo(14, 11) += vtDirfGlo(i, 11)
            vtDirfGlo(14, 14) += vtDirfGlo(i, 14)
            vtDirfGlo(14, 16) += vtDirfGlo(i, 16)
            vtDirfGlo(14, 21) += vtDirfGlo(i, 21)
            vtDirfGlo(14, 22) += vtDirfGlo(i, 22)
            vtDirfGlo(14, 23) += vtDirfGlo(i, 23)
            vtDirfGlo(14, 24) += vtDirfGlo(i, 24)
            vtDirfGlo(14, 25) += vtDirfGlo(i, 25)
            vtDirfGlo(14, 26) += vtDirfGlo(i, 26)
            vtDirfGlo(14, 27) += vtDirfGlo(i, 27)
            vtDirfGlo(14, 28) += vtDirfGlo(i, 28)
            vtDirfGlo(14, 29) += vtDirfGlo(i, 29)
            vtDirfGlo(14, 30) += vtDirfGlo(i, 30)
            vtDirfGlo(14, 31) += vtDirfGlo(i, 31)
            vtDirfGlo(14, 32) += vtDirfGlo(i, 32)
            vtDirfGlo(14, 33) += vtDirfGlo(i, 33)
            vtDirfGlo(14, 34) += vtDirfGlo(i, 34)
            vtDirfGlo(14, 35) += vtDirfGlo(i, 35)
            vtDirfGlo(14, 36) += vtDirfGlo(i, 36)
            vtDirfGlo(14, 37) += vtDirfGlo(i, 37)
            vtDirfGlo(14, 38) += vtDirfGlo(i, 38)
            vtDirfGlo(14, 39) += vtDirfGlo(i, 39)
            vtDirfGlo(14, 40) += vtDirfGlo(i, 40)
            For j = 51 To 260
                vtDirfGlo(14, j) += vtDirfGlo(i, j)
            Next j
        Next i

        'Verificar limites de imposto a reter
        If vtDirfGlo(14, 22) < txValAnualMinimo.Text Then
            ' The numeric total is compared with the text box contents through implicit
            ' conversion. A column whose annual total is below the minimum is cleared in all 14
            ' rows, so with a minimum of 10 an annual total of 8 becomes 0 everywhere.
            For j = 1 To 14
                vtDirfGlo(j, 22) = 0
            Next j
        End If

        If vtDirfGlo(14, 26) < txValAnualMinimo.Text Then
            For j = 1 To 14
                vtDirfGlo(j, 26) = 0
            Next j
        End If

        If vtDirfGlo(14, 27) < txValAnualMinimo.Text Then
            For j = 1 To 14
                vtDirfGlo(j, 27) = 0
            Next j
        End If
        If vtDirfGlo(14, 28) < txValAnualMinimo.Text Then
            For j = 1 To 14
                vtDirfGlo(j, 28) = 0
            Next j
        End If

        ' The annual totals of columns 21 to 40 are summed and then used in the write decision
        ' below.
        TotRendIsentos = 0
        For j = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, j + 20)
        Next j
        For j = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, j + 30)
        Next j

        ' TotRRA sums row 14 columns 50 to 59 for the group being flushed.
        TotRRA = 0
        For j = 50 To 59
            TotRRA = TotRRA + vtDirfGlo(14, j)
        Next

        'Verificar limites para grava
        If codRetAnt = "0561" Then
            ' For this code, a positive annual column 3 always writes the group. Without suspended
            ' exigibility, a column 1 total at or above the minimum also writes it.
            If vtDirfGlo(14, 3) > 0 Then
                GoTo L0
            Else
                If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    If vtDirfGlo(14, 1) >= txValAnualMinimo.Text Then
                        GoTo L0
                    Else
                        ' With the second checkbox ticked, the columns 21 to 40 sum must also
                        ' exceed column 23 on its own to count. Without that checkbox, any nonzero
                        ' sum is enough, and failing that, a nonzero TotRRA.
                        If chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                            If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
                                GoTo L0
                            Else
                                If TotRRA <> 0 Then
                                    GoTo L0
                                Else
                                    GoTo L1
                                End If
                            End If
                        Else
                            If TotRendIsentos <> 0 Then
                                GoTo L0
                            Else
                                If TotRRA <> 0 Then
                                    GoTo L0
                                Else
                                    GoTo L1
                                End If
                            End If
                        End If
                    End If
                Else
                    ' With suspended exigibility, columns 1 and 11 are tested together against the
                    ' minimum, and any positive column 11 also writes the group.
                    If (vtDirfGlo(14, 1) + vtDirfGlo(14, 11)) >= txValAnualMinimo.Text Then
                        GoTo L0
                    Else
                        If vtDirfGlo(14, 11) > 0 Then
                            GoTo L0
                        Else
                            GoTo L1
                        End If
                    End If
                End If
            End If
        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
            ' These two codes compare column 1 with txVal using a strict greater-than rather than
            ' txValAnualMinimo.
            If vtDirfGlo(14, 3) > 0 Then
                GoTo L0
            Else
                If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    If vtDirfGlo(14, 1) > txVal.Text Then
                        GoTo L0
                    Else
                        If TotRendIsentos <> 0 Then
                            GoTo L0
                        Else
                            If TotRRA <> 0 Then
                                GoTo L0
                            Else
                                GoTo L1
                            End If
                        End If
                    End If
                Else
                    If (vtDirfGlo(14, 1) + vtDirfGlo(14, 11)) > txVal.Text Then
                        GoTo L0
                    Else
                        If vtDirfGlo(14, 11) > 0 Then
                            GoTo L0
                        Else
                            If TotRRA <> 0 Then
                                GoTo L0
                            Else
                                GoTo L1
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' Any other retention code writes the group when column 3 or column 1 is positive, or
            ' when either sum is nonzero. L1 skips the write but still resets and reseeds.
            If vtDirfGlo(14, 3) > 0 Then
                GoTo L0
            Else
                If vtDirfGlo(14, 1) > 0 Then
                    GoTo L0
                Else
                    If TotRendIsentos <> 0 Then
                        GoTo L0
                    Else
                        If TotRRA <> 0 Then
                            GoTo L0
                        Else
                            GoTo L1
                        End If
                    End If
                End If
            End If
        End If

L0:
        ' With exigibility suspended, columns 1 to 7 and 21 to 40 of rows 1 to 13 are cleared
        ' before writing, while columns 11, 14 and 16 are kept and row 14 keeps its totals. The 41
        ' to 260 loop clears those columns of rows 1 to 13 too.
        If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            For i = 1 To 13
                vtDirfGlo(i, 1) = 0
                vtDirfGlo(i, 2) = 0
                vtDirfGlo(i, 3) = 0
                vtDirfGlo(i, 4) = 0
                vtDirfGlo(i, 5) = 0
                vtDirfGlo(i, 6) = 0
                vtDirfGlo(i, 7) = 0
                vtDirfGlo(i, 21) = 0
                vtDirfGlo(i, 22) = 0
                vtDirfGlo(i, 23) = 0
                vtDirfGlo(i, 24) = 0
                vtDirfGlo(i, 25) = 0
                vtDirfGlo(i, 26) = 0
                vtDirfGlo(i, 27) = 0
                vtDirfGlo(i, 28) = 0
                vtDirfGlo(i, 29) = 0
                vtDirfGlo(i, 30) = 0
                vtDirfGlo(i, 31) = 0
                vtDirfGlo(i, 32) = 0
                vtDirfGlo(i, 33) = 0
                vtDirfGlo(i, 34) = 0
                vtDirfGlo(i, 35) = 0
                vtDirfGlo(i, 36) = 0
                vtDirfGlo(i, 37) = 0
                vtDirfGlo(i, 38) = 0
                vtDirfGlo(i, 39) = 0
                vtDirfGlo(i, 40) = 0
                For j = 41 To 260
                    vtDirfGlo(i, j) = 0
                Next j
            Next i
        End If

        ' An empty identifier skips the write entirely and goes straight on to the reset and
        ' reseed.
        If identifAnt = "" Then

        Else

            ' vtDirfAux is cleared over all 14 rows and 260 columns before each write call.
            For i = 1 To 14
                For j = 1 To 260
                    vtDirfAux(i, j) = 0
                Next j
            Next i

            ' A failed write reports the identifier, matrix number and NROLINHAERRO, then returns
            ' -1 without resetting. The group totals and Ant keys stay as they were.
            If fGravaRegDirf(pTpPess) = False Then
                VBLibrary.VB6Methods.MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.Critical, "Erro Geração DIRF")
                fGrvDirfCol = -1
                Exit Function
            End If

            ' DoEvents lets pending window messages run between groups during a long generation.
            VBLibrary.VB6Methods.DoEvents6()
        End If
L1:
        ' A final flush ends here and returns the default 0. The totals of the written group
        ' remain in vtDirfGlo, and the previous-key fields are left unchanged.
        If pPtGrv = 1 Then Exit Function
        ' The current record's key and name fields become the open group's key, so the next call
        ' compares against them.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        If pTpPess = 1 Then
            If (IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value)) Then
                identifAnt = ""
            Else
                If Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    identifAnt = ""
                Else
                    identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
                End If
            End If
        Else
            If (IsDBNull(dsethea.Fields("pjuCGCCompleto").Value)) Then
                identifAnt = ""
            Else
                If Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                    identifAnt = ""
                Else
                    identifAnt = dsethea.Fields("pjuCGCCompleto").Value
                End If
            End If
        End If

        ' identifAtu is set equal to identifAnt, so both hold the new group's identifier.
        identifAtu = identifAnt

        'Zerar totaliza
        For i = 1 To 14
            For j = 1 To 260
                vtDirfGlo(i, j) = 0
            Next j
        Next i
        ' The ten RRA detail slots are cleared for the new group.
        For j = 0 To 9
            vtDirfRRA(j).CodRetencao = ""
            vtDirfRRA(j).DeclPagador = ""
            vtDirfRRA(j).IdTpAdv = ""
            vtDirfRRA(j).InscrAdv = ""
            vtDirfRRA(j).NomeAdv = ""
            vtDirfRRA(j).NroProcesso = ""
            vtDirfRRA(j).VrPgAdv = ""
        Next
        ' The current record seeds the new group using the same column rules as the merge branch.
        ' The month trackers were reset during the flush, so its column 4 is counted.
        For i = 1 To 13
            For j = 1 To 3
                vtDirfGlo(i, j) += vtDirf(i, j)
            Next j
            For j = 5 To 7
                vtDirfGlo(i, j) += vtDirf(i, j)
            Next j
            vtDirfGlo(i, 11) += vtDirf(i, 11)
            vtDirfGlo(i, 16) += vtDirf(i, 16)
            For j = 21 To 30
                vtDirfGlo(i, j) += vtDirf(i, j)
            Next j
            For j = 31 To 40
                vtDirfGlo(i, j) += vtDirf(i, j)
            Next j
            For j = 51 To 120
                vtDirfGlo(i, j) += vtDirf(i, j)
            Next j
            For j = 131 To 161
                vtDirfGlo(i, j) += vtDirf(i, j)
            Next j
            For j = 170 To 260
                vtDirfGlo(i, j) += vtDirf(i, j)
            Next
            If i < 13 Then
                If vtDirf(i, 1) > 0 And RendSal > 0 And vtDirf(i, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                        vtDirfGlo(i, 4) += vtDirf(i, 4)
                        mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(i, 1) > 0 And RendFer > 0 And vtDirf(i, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                        vtDirfGlo(i, 4) += vtDirf(i, 4)
                        mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(i, 1) > 0 And RendPL > 0 And vtDirf(i, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                        vtDirfGlo(i, 4) += vtDirf(i, 4)
                        mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(i, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                End If
                If vtDirf(i, 11) > 0 And vtDirf(i, 4) > 0 Then
                    vtDirfGlo(i, 14) += vtDirf(i, 4)
                End If
                If vtDirf(i, 31) > 0 And vtDirf(i, 34) > 0 Then
                    vtDirfGlo(i, 34) = vtDirf(i, 34)
                End If
            Else
                If vtDirf(i, 4) > 0 Then
                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                End If
            End If
            vtDirf(i, 1) = 0
            vtDirf(i, 2) = 0
            vtDirf(i, 3) = 0
            vtDirf(i, 4) = 0
            vtDirf(i, 5) = 0
            vtDirf(i, 6) = 0
            vtDirf(i, 7) = 0
            vtDirf(i, 11) = 0
            vtDirf(i, 14) = 0
            vtDirf(i, 16) = 0
            vtDirf(i, 21) = 0
            vtDirf(i, 22) = 0
            vtDirf(i, 23) = 0
            vtDirf(i, 24) = 0
            vtDirf(i, 25) = 0
            vtDirf(i, 26) = 0
            vtDirf(i, 27) = 0
            vtDirf(i, 28) = 0
            vtDirf(i, 29) = 0
            vtDirf(i, 30) = 0
            vtDirf(i, 31) = 0
            vtDirf(i, 32) = 0
            vtDirf(i, 33) = 0
            vtDirf(i, 34) = 0
            vtDirf(i, 35) = 0
            vtDirf(i, 36) = 0
            vtDirf(i, 37) = 0
            vtDirf(i, 38) = 0
            vtDirf(i, 39) = 0
            vtDirf(i, 40) = 0
            For j = 41 To 260
                vtDirf(i, j) = 0
            Next j
        Next i
        ' The current record's INSS deductions start the new group's monthly buckets, which were
        ' cleared during the flush.
        vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) += DedTotINSS
        vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) += DedParcINSS
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0
        fGrvDirfCol = 0
L3:
        Exit Function

L4:
        'TRATAMENTO DE ERROS
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt)
        fGrvDirfCol = -1
        Resume L3

    End Function

End Class
