' Folds each record's withholding figures into a running total for one beneficiary, and writes
' that total when the grouping key changes or on a final call. Each call reads the current row of
' dsethea and the 13-row vtDirf grid. While the branch, retention code and CPF/CNPJ match the
' previous call, vtDirf is added into vtDirfGlo and then cleared. On a key change the previous
' group gets its INSS deductions, cleanup, a 14th totals row and a skip test, fGravaRegDirf writes
' it, and a new group is seeded from the current record. Form-level fields (the *Ant keys, month
' markers, RendSal/RendFer/RendPL, DedTotINSS/DedParcINSS) carry state between calls, so only
' consecutive records with the same key are merged.
Option Strict Off
Option Explicit On
Partial Friend Class f76Dirf2015RRA
    Inherits VBLibrary.VB6Form
	
    ''' <summary>
    ''' Returns 0 when a record is merged or a group is written, and -1 when fGravaRegDirf fails or
    ''' an error is trapped. pPtGrv 0 marks a normal record; any other value skips the key
    ''' comparison and forces a flush, and with 1 the function also stops after the flush without
    ''' seeding a new group. pTpPess 1 takes the identifier from the CPF column; any other value
    ''' takes it from the CNPJ column.
    ''' </summary>
    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        ' Any runtime error, including a failed field read or conversion, jumps to L2, which
        ' reports it and returns -1.
        On Error GoTo L2

        Dim i As Short
        Dim J As Short

        If pPtGrv = 0 Then
            ' With the first option selected, the branch number is the record's own; otherwise it
            ' is remapped through vtRegRec, indexed by that number, so an index outside vtRegRec
            ' raises and goes to the error handler.
            If opRegRec.Item(0).Value = True Then
                filialAtu = CShort(dsethea.Fields("fihNroFilial").Value)
            Else
                filialAtu = CShort(vtRegRec(CInt(dsethea.Fields("fihNroFilial").Value)))
            End If
            ' A null or blank identifier becomes the empty string, and an empty identifier later
            ' blocks writing at the flush (see the identifAnt test further down).
            If pTpPess = 1 Then
                If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
                End If
            Else
                If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("pjuCGCCompleto").Value
                End If
            End If
            ' A record with the same branch, retention code and identifier as the open group is
            ' merged, and the function returns without writing. Example: of two consecutive
            ' payslips for the same CPF in branch 3 under code 0561, the second lands here.
            If filialAtu = filialAnt AndAlso dsethea.Fields("tppCodRetencao").Value = codRetAnt AndAlso identifAtu = identifAnt Then
                ' Only rows 1 to 13 are merged, because row 14 is built at the flush as the annual
                ' total. Columns 1-3, 5-7, 11, 16, 21-40 and 51-120 are simply summed, while
                ' columns 4, 14 and 34 follow their own rules below.
                For i = 1 To 13
                    For J = 1 To 3
                        vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
                    Next J
                    For J = 5 To 7
                        vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
                    Next J
                    vtDirfGlo(i, 11) = vtDirfGlo(i, 11) + vtDirf(i, 11)
                    vtDirfGlo(i, 16) = vtDirfGlo(i, 16) + vtDirf(i, 16)
                    For J = 21 To 30
                        vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
                    Next J
                    For J = 31 To 40
                        vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
                    Next J
                    For J = 51 To 120
                        vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
                    Next J
                    ' Rows 1 to 12 use the payment-month markers; row 13 has no marker and takes
                    ' column 4 as an overwrite when it is positive.
                    If i < 13 Then
                        ' Column 4 is added at most once per payment month for each income kind
                        ' flagged by RendSal, RendFer or RendPL, tracked by mesAntSal, mesAntFer
                        ' and mesAntPL. Example: a salary record paid in March adds its column 4
                        ' and sets mesAntSal to 3; a second salary record paid in March is
                        ' skipped. The month compared is the record's, not i, so once one row in
                        ' this loop adds, later rows in the same call skip that kind.
                        If vtDirf(i, 1) > 0 And RendSal > 0 And vtDirf(i, 4) > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If vtDirf(i, 1) > 0 And RendFer > 0 And vtDirf(i, 4) > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If vtDirf(i, 1) > 0 And RendPL > 0 And vtDirf(i, 4) > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        ' When no income kind is flagged, column 4 is replaced rather than summed,
                        ' so the last such record's value wins.
                        If vtDirf(i, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                            vtDirfGlo(i, 4) = vtDirf(i, 4)
                        End If
                        ' Column 14 collects column 4 only for rows that also carry a positive
                        ' column-11 amount.
                        If vtDirf(i, 11) > 0 And vtDirf(i, 4) > 0 Then
                            vtDirfGlo(i, 14) = vtDirfGlo(i, 14) + vtDirf(i, 4)
                        End If
                        ' Column 34 is replaced, not summed, when both column 31 and column 34 are
                        ' positive.
                        If vtDirf(i, 31) > 0 And vtDirf(i, 34) > 0 Then
                            vtDirfGlo(i, 34) = vtDirf(i, 34)
                        End If
                    Else
                        If vtDirf(i, 4) > 0 Then
                            vtDirfGlo(i, 4) = vtDirf(i, 4)
                        End If
                    End If
                    ' vtDirf is cleared after each merge so the caller can fill it again for the
                    ' next record.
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
                    For J = 41 To 120
                        vtDirf(i, J) = 0
                    Next J
                Next i
                ' INSS deductions are filed under the payment month (1 to 12) in vtDedINSS, row 1
                ' for the total amount and row 2 for the partial amount. They move into column 5
                ' only at the flush.
                vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
                vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
                ' These per-record accumulators are zeroed so the next record starts from nothing.
                DedTotINSS = 0
                DedParcINSS = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
                fGrvDirfCol = 0
                Exit Function
            End If
        End If
        ' The flush of the previous group starts here, reached on a key change or whenever pPtGrv
        ' is not 0.
        For i = 1 To 12
            ' Row 1 is used when it is zero or positive, so row 2 counts only for a month whose
            ' total deduction went negative. Example: month 5 with row 1 at 120 and row 2 at 80
            ' adds 120 to vtDirfGlo(5, 5).
            If vtDedINSS(1, i) >= 0 Then
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(1, i)
            Else
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(2, i)
            End If
        Next i
        ' vtDedINSS and the month markers are cleared here so they cannot leak into the next
        ' group; the seeding below records the current record's deduction and months afresh.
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
        For i = 1 To 13
            ' When both column 16 and column 11 are positive, column 11 is taken out of column 6.
            ' The result is floored at zero, then passed through the "#,##0.00" mask and converted
            ' back to a number. Example: 1500.456 minus 200 gives 1300.456, kept as 1300.46.
            If vtDirfGlo(i, 16) > 0 AndAlso vtDirfGlo(i, 11) > 0 Then
                vtDirfGlo(i, 6) = vtDirfGlo(i, 6) - vtDirfGlo(i, 11)
                If vtDirfGlo(i, 6) < 0 Then
                    vtDirfGlo(i, 6) = 0
                End If
                vtDirfGlo(i, 6) = CDbl(VBLibrary.VB6Methods.Format6(vtDirfGlo(i, 6), "#,##0.00", 0, 0))
            End If
        Next i
        ' For two customer IDs, every negative column is simply clamped to zero. All other
        ' customers get the rule below, which also wipes a month's taxable block when its column 1
        ' is not positive.
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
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
                For J = 51 To 120
                    If vtDirfGlo(i, J) < 0 Then
                        vtDirfGlo(i, J) = 0
                    End If
                Next J
            Next i
        Else
            For i = 1 To 13
                ' A month with no positive column-1 amount loses columns 1-7, and if column 11 is
                ' not positive either, it also loses columns 11, 14 and 16. Example: a month whose
                ' column 1 nets to -50 after a reversal is zeroed in columns 1-7, not clamped
                ' column by column.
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
                ' Columns 21-40 and 51-120 are clamped one by one, whatever column 1 holds.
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
                For J = 51 To 120
                    If vtDirfGlo(i, J) < 0 Then
                        vtDirfGlo(i, J) = 0
                    End If
                Next J
            Next i
        End If
        ' Row 14 becomes the annual total of rows 1 to 13 for columns 1-7, 11, 14, 16, 21-40 and
        ' 51-120. It is summed after clamping, so negative months never reduce it.
        For i = 1 To 13
            For J = 1 To 7
                vtDirfGlo(14, J) = vtDirfGlo(14, J) + vtDirfGlo(i, J)
            Next J
            vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(i, 11)
            vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(i, 14)
            vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(i, 16)
            vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(i, 21)
            vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(i, 22)
            vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(i, 23)
            vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(i, 24)
            vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(i, 25)
            vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(i, 26)
            vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(i, 27)
            vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(i, 28)
            vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(i, 29)
            vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(i, 30)
            vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(i, 31)
            vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(i, 32)
            vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(i, 33)
            vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(i, 34)
            vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(i, 35)
            vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(i, 36)
            vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(i, 37)
            vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(i, 38)
            vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(i, 39)
            vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(i, 40)
            For J = 51 To 120
                vtDirfGlo(14, J) = vtDirfGlo(14, J) + vtDirfGlo(i, J)
            Next J
        Next i
        ' Columns 22, 26, 27 and 28 are dropped in all 14 rows when their annual total is below
        ' the typed minimum. Under Option Strict Off the text box is converted to a number for the
        ' comparison, so non-numeric text raises and goes to the error handler. Example: a minimum
        ' of 6000 and a column 22 total of 5000 zeroes column 22 everywhere.
        If vtDirfGlo(14, 22) < txValAnualMinimo.Text Then
            For J = 1 To 14
                vtDirfGlo(J, 22) = 0
            Next J
        End If
        If vtDirfGlo(14, 26) < txValAnualMinimo.Text Then
            For J = 1 To 14
                vtDirfGlo(J, 26) = 0
            Next J
        End If
        If vtDirfGlo(14, 27) < txValAnualMinimo.Text Then
            For J = 1 To 14
                vtDirfGlo(J, 27) = 0
            Next J
        End If
        If vtDirfGlo(14, 28) < txValAnualMinimo.Text Then
            For J = 1 To 14
                vtDirfGlo(J, 28) = 0
            Next J
        End If
        ' TotRendIsentos is the annual sum of columns 21 to 40 taken after that threshold, so
        ' zeroed columns no longer count.
        TotRendIsentos = 0
        For J = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, J + 20)
        Next J
        For J = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, J + 30)
        Next J
        ' TotRRA sums row 14 over columns 50 to 59; both totals feed the skip tests below.
        TotRRA = 0
        For J = 50 To 59
            TotRRA = TotRRA + vtDirfGlo(14, J)
        Next J
        ' The skip tests use the previous group's retention code. A GoTo L0 jumps past the write,
        ' so the group is dropped while the next group is still seeded.
        If codRetAnt = "0561" Then
            If vtDirfGlo(14, 3) <= 0 Then
                ' With the suspended-requirement box clear, a 0561 group with no positive column-3
                ' total and a column-1 total under the minimum becomes a candidate for skipping.
                If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then '(1)
                    If vtDirfGlo(14, 1) < txValAnualMinimo.Text Then
                        If chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then '(1.1)
                            ' Exempt income made up only of column 23 still allows the skip.
                            ' TotRendIsentos includes column 23, and the other exempt columns were
                            ' clamped to zero or more, so TotRendIsentos exceeds column 23 only
                            ' when some other exempt column is positive.
                            If Not (TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23)) AndAlso TotRRA = 0 Then '(1.1.1)
                                GoTo L0
                            End If
                        Else '(1.1)
                            ' Without the abono box, any exempt income or TotRRA amount keeps the
                            ' group.
                            If TotRendIsentos = 0 And TotRRA = 0 Then '(1.1.2)
                                GoTo L0
                            End If
                        End If
                    End If
                Else '(1)
                    ' With the box checked, column 11 counts toward the minimum, and the group is
                    ' skipped only when it has no positive column-11 total.
                    If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) < txValAnualMinimo.Text Then
                        If vtDirfGlo(14, 11) <= 0 Then
                            GoTo L0
                        End If
                    End If
                End If
            End If
        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
            ' Codes 0588 and 3208 compare against txVal instead of the annual minimum and use <=,
            ' so a total equal to txVal is still skipped.
            If vtDirfGlo(14, 3) <= 0 Then
                If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then '(2)
                    If vtDirfGlo(14, 1) <= txVal.Text And TotRendIsentos = 0 And TotRRA = 0 Then '(2.1)
                        GoTo L0
                    End If
                Else '(2)
                    If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) <= txVal.Text And vtDirfGlo(14, 11) <= 0 And TotRRA = 0 Then '(2.2)
                        GoTo L0
                    End If
                End If
            End If
        Else
            ' Any other code is skipped only when the group has no positive column-3 or column-1
            ' total and no exempt income or TotRRA amount.
            If vtDirfGlo(14, 3) <= 0 And vtDirfGlo(14, 1) <= 0 And TotRendIsentos = 0 And TotRRA = 0 Then
                GoTo L0
            End If
        End If
        ' With the suspended-requirement box checked, rows 1 to 13 are zeroed in columns 1-7 and
        ' 21-120 after the skip test. Columns 11, 14 and 16 and all of row 14 are left for
        ' fGravaRegDirf.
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
                For J = 41 To 120
                    vtDirfGlo(i, J) = 0
                Next J
            Next i
        End If
        ' An empty previous identifier writes nothing. Before each write, vtDirfAux is zeroed in
        ' all 14 rows and 120 columns.
        If identifAnt <> "" Then
            For i = 1 To 14
                For J = 1 To 120
                    vtDirfAux(i, J) = 0
                Next J
            Next i
            ' A failed write returns -1 at once, so the *Ant keys and vtDirfGlo are not updated
            ' for the current record.
            If fGravaRegDirf(pTpPess) = False Then
                fGrvDirfCol = -1
                Exit Function
            End If
            ' DoEvents6 lets the form process pending events between written groups.
            VBLibrary.VB6Methods.DoEvents6()
        End If
L0:
        ' With pPtGrv 1 the function ends after the flush, leaving the return value at its default
        ' 0 and no new group open.
        If pPtGrv = 1 Then
            Exit Function
        End If
        ' From here a new group is seeded from the current record. Its branch, code, person, name
        ' and external registration become the *Ant values used by the next key comparison and by
        ' the error message.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
        If pTpPess = 1 Then
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If
        Else
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pjuCGCCompleto").Value
            End If
        End If
        ' identifAtu is set to the same value so both fields hold the new group's identifier.
        identifAtu = identifAnt
        ' vtDirfGlo and the ten vtDirfRRA entries are wiped so nothing from the written group
        ' carries over.
        For i = 1 To 14
            For J = 1 To 120
                vtDirfGlo(i, J) = 0
            Next J
        Next i
        For J = 0 To 9
            vtDirfRRA(J).CodRetencao = ""
            vtDirfRRA(J).DeclPagador = ""
            vtDirfRRA(J).IdTpAdv = ""
            vtDirfRRA(J).InscrAdv = ""
            vtDirfRRA(J).NomeAdv = ""
            vtDirfRRA(J).NroProcesso = ""
        Next J
        ' The current record's vtDirf is merged by the same rules as the same-key branch above,
        ' making it the first member of the new group.
        For i = 1 To 13
            For J = 1 To 3
                vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
            Next J
            For J = 5 To 7
                vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
            Next J
            vtDirfGlo(i, 11) = vtDirfGlo(i, 11) + vtDirf(i, 11)
            vtDirfGlo(i, 16) = vtDirfGlo(i, 16) + vtDirf(i, 16)
            For J = 21 To 30
                vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
            Next J
            For J = 31 To 40
                vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
            Next J
            For J = 51 To 120
                vtDirfGlo(i, J) = vtDirfGlo(i, J) + vtDirf(i, J)
            Next J
            If i < 13 Then
                If vtDirf(i, 1) > 0 And RendSal > 0 And vtDirf(i, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(i, 1) > 0 And RendFer > 0 And vtDirf(i, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(i, 1) > 0 And RendPL > 0 And vtDirf(i, 4) > 0 Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(i, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                End If
                If vtDirf(i, 11) > 0 And vtDirf(i, 4) > 0 Then
                    vtDirfGlo(i, 14) = vtDirfGlo(i, 14) + vtDirf(i, 4)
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
            For J = 41 To 120
                vtDirf(i, J) = 0
            Next J
        Next i
        ' The deduction for the current record's payment month is recorded for the new group,
        ' after vtDedINSS was cleared during the flush.
        vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
        vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0
        fGrvDirfCol = 0
        Exit Function
L1:
        Exit Function
L2:
        ' The message carries identifAnt and matrExtAnt, which still name the group open when the
        ' error arose. Resume L1 then leaves the function with -1.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, vbOKOnly, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt)
        fGrvDirfCol = -1
        Resume L1
    End Function
End Class
