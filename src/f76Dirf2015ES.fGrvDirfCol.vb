' Folds the amounts of one recordset row at a time into a running per-person total, and closes and
' writes that total whenever the grouping key changes. Each call consumes the monthly amounts held
' in vtDirf (rows 1-13, columns 1-40) and the INSS and income-kind counters, adds them to
' vtDirfGlo and vtDedINSS, and clears them. When filial, retention code or CPF/CNPJ differs from
' the previous row, the open group is adjusted, totalled into row 14, filtered against the form's
' thresholds and passed to fGravaRegDirf. The current row then starts a new group. A call with
' pPtGrv = 1 only closes the pending group.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Dirf2015ES
    Inherits VBLibrary.VB6Form
#Region "Rotinas Compartilhadas Internas"

    ''' <summary>
    ''' Returns 0 on success and -1 when fGravaRegDirf fails or an error is trapped; the early Exit
    ''' Function paths leave the default 0. With pPtGrv = 0 the row is either merged or starts a new
    ''' group. With pPtGrv = 1 the key test is skipped, so the pending group is always closed, and
    ''' this routine reads no field of dsethea. Both parameters are only read.
    ''' </summary>
    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        'Grava DIRF Colaborador
        On Error GoTo TrataErro
        Dim i, j As Short

        'Controle de Grupos
        If pPtGrv = 0 Then
            If opRegRec(0).Value = True Then
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If

            ' pTpPess = 1 keys on the CPF column and any other value on pjuCGCCompleto; a null or
            ' blank value becomes an empty string, and a group with an empty identifier is never
            ' written.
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

            ' Same filial, retention code and identifier as the previous row: merge into the open
            ' group and return without writing. Any difference falls through and closes the group.
            If filialAtu = filialAnt AndAlso dsethea.Fields("tppCodRetencao").Value = codRetAnt AndAlso identifAtu = identifAnt Then
                ' Columns 1-3, 5-7, 11, 16 and 21-40 are plain sums. Column 4 is handled
                ' separately below because it is not always summed, and row 13 is treated apart
                ' from the monthly rows 1-12.
                For i = 1 To 13
                    For j = 1 To 3
                        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                    Next j
                    For j = 5 To 7
                        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                    Next j
                    vtDirfGlo(i, 11) = vtDirfGlo(i, 11) + vtDirf(i, 11)
                    vtDirfGlo(i, 16) = vtDirfGlo(i, 16) + vtDirf(i, 16)
                    For j = 21 To 30
                        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                    Next j
                    For j = 31 To 40
                        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                    Next j
                    ' In rows 1-12, column 4 is added at most once per payment month for each
                    ' income kind flagged by RendSal, RendFer or RendPL, tracked in mesAntSal,
                    ' mesAntFer and mesAntPL. Example: two salary rows paid in March, each with
                    ' 200 in vtDirf(3,4), give 200, not 400, because the second sees mesAntSal
                    ' already 3. The test uses the month of fihDataPagto, not i, and a row with
                    ' several kinds flagged adds column 4 once per kind.
                    If i < 13 Then
                        If vtDirf(i, 1) > 0 And RendSal > 0 And vtDirf(i, 4) > 0 Then
                            If VB.Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntSal = VB.Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If vtDirf(i, 1) > 0 And RendFer > 0 And vtDirf(i, 4) > 0 Then
                            If VB.Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntFer = VB.Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If vtDirf(i, 1) > 0 And RendPL > 0 And vtDirf(i, 4) > 0 Then
                            If VB.Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntPL = VB.Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        ' With no income kind flagged, column 4 is replaced rather than added, so
                        ' the last such row wins.
                        If vtDirf(i, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                            vtDirfGlo(i, 4) = vtDirf(i, 4)
                        End If
                        ' Column 14 collects column 4 only from rows whose column 11 is also
                        ' positive.
                        If vtDirf(i, 11) > 0 And vtDirf(i, 4) > 0 Then
                            vtDirfGlo(i, 14) = vtDirfGlo(i, 14) + vtDirf(i, 4)
                        End If
                        ' Column 34 is overwritten, not summed, when this row has both column 31
                        ' and column 34 positive.
                        If vtDirf(i, 31) > 0 And vtDirf(i, 34) > 0 Then
                            vtDirfGlo(i, 34) = vtDirf(i, 34)
                        End If
                    Else
                        ' Row 13 keeps the latest positive column 4, with no month tracking.
                        If vtDirf(i, 4) > 0 Then
                            vtDirfGlo(i, 4) = vtDirf(i, 4)
                        End If
                    End If
                    ' vtDirf is cleared for the merged columns plus 14, so each row's amounts
                    ' count once. Columns 8-10, 12-13, 15 and 17-20 are not touched.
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
                Next i

                ' INSS deductions are kept per payment month: row 1 of vtDedINSS collects
                ' DedTotINSS and row 2 collects DedParcINSS. They move into column 5 only when the
                ' group closes.
                vtDedINSS(1, VB.Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, VB.Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
                vtDedINSS(2, VB.Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, VB.Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
                ' The per-row counters are reset so the next row starts at zero; the group-switch
                ' path ends with the same resets.
                DedTotINSS = 0
                DedParcINSS = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
                ' The return value is still the default 0 here.
                Exit Function
            End If
        End If

        'Acumula vtDedINSS por Mês na vtDirfGlo
        For i = 1 To 12
            ' Group close starts here. For each month, column 5 gets the total deduction when it
            ' is zero or positive, otherwise the partial one. Example: month 5 with row 1 = -10
            ' and row 2 = 30 adds 30 to vtDirfGlo(5,5).
            If vtDedINSS(1, i) >= 0 Then
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(1, i)
            Else
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(2, i)
            End If
        Next i
        ' The deduction table and all month trackers, including the DD ones, are cleared whether
        ' or not the group is written, so the next group's once-per-month test starts fresh.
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

        'Elimina retenção do decimo terceito
        For i = 1 To 13
            ' Where a row has both column 16 and column 11 positive, column 11 is taken off column
            ' 6 and the result is floored at zero. Example: 500 minus 120 gives 380, while 500
            ' minus 600 gives 0.
            If vtDirfGlo(i, 16) > 0 AndAlso vtDirfGlo(i, 11) > 0 Then
                vtDirfGlo(i, 6) = vtDirfGlo(i, 6) - vtDirfGlo(i, 11)
                If vtDirfGlo(i, 6) < 0 Then
                    vtDirfGlo(i, 6) = 0
                End If
                ' The adjusted value goes through Format6 with two decimals and is stored back in
                ' the same cell.
                vtDirfGlo(i, 6) = VBLibrary.VB6Methods.Format6(vtDirfGlo(i, 6), "#,##0.00", 0, 0)
            End If
        Next i

        'Considera Rendtos <= Zero = Zero
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
            'Não zera valores negativos de N Retn 15 e 14
            For i = 1 To 13
                ' For the two custom IDs tested above, each column is clamped to zero on its own,
                ' so a negative in one column leaves the other columns of that month unchanged.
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
            Next i
        Else
            ' Default rule: a month whose column 1 is zero or negative loses columns 1-7, and also
            ' 11, 14 and 16 when column 11 is not positive. Example: column 1 = -50 and column 11
            ' = 80 zeroes 1-7 but keeps 11, 14 and 16. When column 1 is positive, negatives in
            ' 2-7, 11, 14 and 16 stay; columns 21-40 are only clamped.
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
            Next i
        End If

        'Acumula Colunas
        For i = 1 To 13
            ' Row 14 becomes the annual total of rows 1-13. It is built after the clamping, so the
            ' totals and the threshold tests below see the clamped values. Row 14 is written only
            ' here, and the whole table is cleared when a group opens.
            For j = 1 To 7
                vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(i, j)
            Next j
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
        Next i

        'Elimina Linha com < minimo
        If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
            ' Columns 22, 26, 27 and 28 are dropped in every row, including the total, when their
            ' annual total is under txValAnualMinimo; here j walks the rows. CDbl raises an error
            ' into TrataErro if the text is not numeric.
            For j = 1 To 14
                vtDirfGlo(j, 22) = 0
            Next j
        End If
        If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
            For j = 1 To 14
                vtDirfGlo(j, 26) = 0
            Next j
        End If
        If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
            For j = 1 To 14
                vtDirfGlo(j, 27) = 0
            Next j
        End If
        If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
            For j = 1 To 14
                vtDirfGlo(j, 28) = 0
            Next j
        End If

        'Calcula Rendimentos Isentos
        TotRendIsentos = 0
        ' TotRendIsentos sums the row-14 totals of columns 21-40 after the minimum filter, so
        ' columns dropped above no longer count.
        For j = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, j + 20)
        Next j
        For j = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, j + 30)
        Next j

        'Não Grava Retenção com valor total acumulado menor que Mínimo
        '  ou com imposto total zerado (retido em meses diferentes-PL),
        '  ou Rendimentos total acumulado menor que limite de isentos (122))
        If codRetAnt = "0561" Then
            ' For retention 0561, a positive withheld total in column 3 forces writing. Otherwise,
            ' without chkExigSusp, a column 1 total under txValAnualMinimo is skipped unless
            ' exempt amounts exist.
            If vtDirfGlo(14, 3) > 0 Then
                GoTo GravaDirf
            End If
            If chkExigSusp.Value = 0 Then
                If vtDirfGlo(14, 1) < CDbl(txValAnualMinimo.Text) Then
                    If chkTratamAbono.Value = 1 Then
                        ' With chkTratamAbono checked, the exempt total must also exceed the
                        ' column 23 total. Column 23 is part of that sum, so this passes only when
                        ' other exempt columns add something. Example: 1000 against 1000 is
                        ' skipped, while 1000 against 400 is written.
                        If (TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23)) = False Then
                            GoTo SaidaDirfCol
                        End If
                    Else
                        If TotRendIsentos = 0 Then
                            GoTo SaidaDirfCol
                        End If
                    End If
                End If
            Else
                ' With chkExigSusp checked, the test uses column 1 plus column 11. A group under
                ' the minimum is skipped only when column 11 is not positive.
                If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) < CDbl(txValAnualMinimo.Text) Then
                    If vtDirfGlo(14, 11) <= 0 Then
                        GoTo SaidaDirfCol
                    End If
                End If
            End If
        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then   's/VPL
            ' Retentions 0588 and 3208 follow the same pattern but compare against txVal with <=,
            ' so a total equal to txVal also counts as low. There is no chkTratamAbono case.
            If vtDirfGlo(14, 3) > 0 Then
                GoTo GravaDirf
            End If
            If chkExigSusp.Value = 0 Then
                If vtDirfGlo(14, 1) <= CDbl(txVal.Text) Then
                    If TotRendIsentos = 0 Then
                        GoTo SaidaDirfCol
                    End If
                End If
            Else
                If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) <= CDbl(txVal.Text) Then
                    If vtDirfGlo(14, 11) <= 0 Then
                        GoTo SaidaDirfCol
                    End If
                End If
            End If
        Else            'Outras
            ' Any other code is written when the column 3 or column 1 total is positive or exempt
            ' amounts exist, with no minimum applied.
            If vtDirfGlo(14, 3) > 0 Then
                GoTo GravaDirf
            End If
            If vtDirfGlo(14, 1) > 0 Then
                GoTo GravaDirf
            End If
            If TotRendIsentos <> 0 Then
                GoTo GravaDirf
            End If
            GoTo SaidaDirfCol
        End If

' Reached by GoTo, or by falling through the 0561 and 0588/3208 checks when no skip applied.
GravaDirf:
        'Elimina Rendimentos sem retenção
        If chkExigSusp.Value = 1 Then
            ' With chkExigSusp checked, rows 1-13 keep only columns 11, 14 and 16, and row 14 is
            ' left as totalled above.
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
            Next i
        End If

        'Grava Arquivo
        If identifAnt <> "" Then

            'Zera Registros do vtDirfAux
            For i = 1 To 14
                ' All 14 rows and 40 columns of vtDirfAux are zeroed before fGravaRegDirf is
                ' called for a group with a non-empty identifier.
                For j = 1 To 40
                    vtDirfAux(i, j) = 0
                Next j
            Next i

            ' A False result returns -1 before the new group is opened, so the previous-key
            ' variables, vtDirfGlo and vtDirf keep their current contents.
            If fGravaRegDirf(pTpPess) = False Then
                fGrvDirfCol = -1
                Exit Function
            End If

            ' Lets the form process pending window messages between groups.
            VBLibrary.VB6Methods.DoEvents6()
        End If

SaidaDirfCol:
        ' Flush call: stop after closing the group, without reading or merging the current row.
        If pPtGrv = 1 Then
            Exit Function
        End If

        ' The current row's key and descriptive fields become the open group. matrExtAnt also
        ' feeds the error message below.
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

        ' identifAtu is synced to the new key.
        identifAtu = identifAnt

        'Limpa área
        For i = 1 To 14
            For j = 1 To 40
                ' Every cell is cleared, including the row-14 totals, so nothing from the closed
                ' group carries into the next one.
                vtDirfGlo(i, j) = 0
            Next j
        Next i

        'Controle de Grupos
        For i = 1 To 13
            ' The new group is seeded with the current row using the same rules as the merge
            ' branch, with the month trackers just reset. A change to either block must be
            ' mirrored in the other.
            For j = 1 To 3
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            For j = 5 To 7
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            vtDirfGlo(i, 11) = vtDirfGlo(i, 11) + vtDirf(i, 11)
            vtDirfGlo(i, 16) = vtDirfGlo(i, 16) + vtDirf(i, 16)
            For j = 21 To 30
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            For j = 31 To 40
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            If i < 13 Then
                If vtDirf(i, 1) > 0 And RendSal > 0 And vtDirf(i, 4) > 0 Then
                    If VB.Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntSal = VB.Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(i, 1) > 0 And RendFer > 0 And vtDirf(i, 4) > 0 Then
                    If VB.Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntFer = VB.Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If vtDirf(i, 1) > 0 And RendPL > 0 And vtDirf(i, 4) > 0 Then
                    If VB.Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntPL = VB.Month(dsethea.Fields("fihDataPagto").Value)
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
        Next i
        ' The current row's INSS deductions open the new group's per-month table, which was
        ' cleared during the close.
        vtDedINSS(1, VB.Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, VB.Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
        vtDedINSS(2, VB.Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, VB.Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0
        ' Success for the group-switch path.
        fGrvDirfCol = 0

        Exit Function

SaidaErro:
        Exit Function

TrataErro:
        ' Any runtime error is reported with the previous identifier and external registration
        ' number, then Resume SaidaErro leaves with -1.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt)
        fGrvDirfCol = -1
        Resume SaidaErro

    End Function

#End Region

End Class
