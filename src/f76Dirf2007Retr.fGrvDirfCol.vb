' Groups payroll payment records from the recordset dsethea by branch, retention code and CPF or
' CGC identifier, and builds per-month totals for one payee before writing them out. Each call
' compares the current record's key with the key of the open group. When they match, the record's
' month matrix vtDirf is merged into the group matrix vtDirfGlo. When they differ, or a flush is
' requested, vtDirfGlo is finalized and passed to fGravaRegDirf, and a new group is seeded from
' the current record. Group state lives in form-level fields such as filialAnt, codRetAnt,
' identifAnt, the month markers and the INSS per-month matrix. Calls must therefore follow record
' order and end with a flush call after the last record.
Option Strict Off
Option Explicit On
Partial Friend Class f76Dirf2007Retr
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when it only merges, or when it writes and seeds successfully. Returns -1 when
    ''' fGravaRegDirf fails or a runtime error is raised. pPtGrv = 0 is a record call that may merge
    ''' into the open group. pPtGrv = 1 finalizes and writes the open group without starting a new
    ''' one. Any other value skips the key comparison, so the open group is flushed and a new one is
    ''' seeded. pTpPess = 1 reads the CPF column and any other value reads the CGC column, both for
    ''' the key and for the write.
    ''' </summary>
    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short

        ' Any runtime error, for example a non-numeric txVal text in the threshold test, jumps to
        ' the handler at the end, which reports the error and returns -1.
        On Error GoTo GrvDirfColAbend

        Dim i, j As Short

        ' Only record calls try to merge. When the key test below fails, execution leaves this
        ' block and falls into the finalize-and-write section.
        If pPtGrv = 0 Then  'chamada da função para fazer upload de registrios

            ' With the first opRegRec option selected, the branch number is used as stored.
            ' Otherwise it is translated through vtRegRec, indexed by the stored branch number.
            If opRegRec(0).Value Then
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If

            ' A null or blank identifier becomes an empty string. A group whose identifier is
            ' empty is later skipped by the write step.
            If pTpPess = 1 Then
                If (IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value)) Then
                    identifAtu = ""
                ElseIf Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
                End If
            Else
                If (IsDBNull(dsethea.Fields("pjuCGCCompleto").Value)) Then
                    identifAtu = ""
                ElseIf Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("pjuCGCCompleto").Value
                End If
            End If

            ' Same branch, same retention code and same identifier means the record belongs to the
            ' open group. Its values are merged and the function returns without writing.
            If filialAtu = filialAnt AndAlso dsethea.Fields("tppCodRetencao").Value = codRetAnt AndAlso identifAtu = identifAnt Then
                ' Rows 1 to 12 are indexed like payment months and row 13 takes its own path
                ' further down. Columns 1–3 and 5–7 are plain sums, while column 4 follows the
                ' per-month rules below.
                For i = 1 To 13
                    For j = 1 To 3
                        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                    Next
                    For j = 5 To 7
                        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                    Next
                    If (i < 13) Then
                        ' The limited reduction runs only when all of these hold: chkSubDD is
                        ' checked, the year in txeAnoRef is 2004, pTpPess is 1 and the retention
                        ' code is "0561". Within that case it touches only rows 8 to 12.
                        If (chkSubDD.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561") Then
                            If i >= 8 And i <= 12 Then
                                ' RendSal, RendFer and RendPL each reduce column 1 independently.
                                ' Each has its own month marker, running income and accumulated
                                ' reduction, and the reduction is capped at 100 per payment month.
                                If (vtDirf(i, 1) > 0) And (RendSal > 0) Then
                                    ' A new payment month starts a fresh cap. The reduction is the
                                    ' smaller of RendSal and 100, or exactly 100 when chkLimDed is
                                    ' unchecked, because RendSal is then overwritten with 100.
                                    ' Example with chkLimDed checked: RendSal 60 subtracts 60 and
                                    ' leaves vRedAcSL at 60.
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSalDD Then
                                        If chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                                            RendSal = 100
                                        End If
                                        If RendSal < 100 Then
                                            vRedSL = RendSal
                                            vRedAcSL = RendSal
                                        Else
                                            vRedSL = 100
                                            vRedAcSL = RendSal
                                        End If
                                        vRendAntSL = RendSal
                                        vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedSL
                                        ' The marker is updated inside the row loop. A second
                                        ' qualifying row of the same record therefore takes the
                                        ' same-month branch below.
                                        mesAntSalDD = Month(dsethea.Fields("fihDataPagto").Value)
                                    Else
                                        ' Later records in the same month keep reducing only until
                                        ' the accumulated reduction reaches 100. Continuing the
                                        ' example, a second record with RendSal 70 raises
                                        ' vRendAntSL to 130, so vRedSL = 100 − 60 = 40 and
                                        ' vRedAcSL becomes 100. A third record in that month
                                        ' subtracts nothing.
                                        If vRedAcSL < 100 Then
                                            vRendAntSL = vRendAntSL + RendSal
                                            If vRendAntSL < 100 Then
                                                vRedSL = RendSal
                                                vRedAcSL = vRedAcSL + vRedSL
                                            Else
                                                vRedSL = 100 - vRedAcSL
                                                vRedAcSL = 100
                                            End If
                                            vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedSL
                                        End If
                                    End If
                                End If

                                ' Same capped per-month reduction as for RendSal, using the
                                ' RendFer month marker and accumulators.
                                If (vtDirf(i, 1) > 0) And (RendFer > 0) Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFerDD Then
                                        If chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                                            RendFer = 100
                                        End If
                                        If RendFer < 100 Then
                                            vRedFer = RendFer
                                            vRedAcFer = RendFer
                                        Else
                                            vRedFer = 100
                                            vRedAcFer = RendFer
                                        End If
                                        vRendAntFer = RendFer
                                        vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedFer
                                        mesAntFerDD = Month(dsethea.Fields("fihDataPagto").Value)
                                    Else
                                        If vRedAcFer < 100 Then
                                            vRendAntFer = vRendAntFer + RendFer
                                            If vRendAntFer < 100 Then
                                                vRedFer = RendFer
                                                vRedAcFer = vRedAcFer + vRedFer
                                            Else
                                                vRedFer = 100 - vRedAcFer
                                                vRedAcFer = 100
                                            End If
                                            vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedFer
                                        End If
                                    End If
                                End If

                                ' Same capped per-month reduction again, using the RendPL month
                                ' marker and accumulators.
                                If (vtDirf(i, 1) > 0) And (RendPL > 0) Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPLDD Then
                                        If chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                                            RendPL = 100
                                        End If
                                        If RendPL < 100 Then
                                            vRedPL = RendPL
                                            vRedAcPL = RendPL
                                        Else
                                            vRedPL = 100
                                            vRedAcPL = RendPL
                                        End If
                                        vRendAntPL = RendPL
                                        vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedPL
                                        mesAntPLDD = Month(dsethea.Fields("fihDataPagto").Value)
                                    Else
                                        If vRedAcPL < 100 Then
                                            vRendAntPL = vRendAntPL + RendPL
                                            If vRendAntPL < 100 Then
                                                vRedPL = RendPL
                                                vRedAcPL = vRedAcPL + vRedPL
                                            Else
                                                vRedPL = 100 - vRedAcPL
                                                vRedAcPL = 100
                                            End If
                                            vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedPL
                                        End If
                                    End If

                                End If
                            End If
                        End If
                        ' Column 4 of a month row is added at most once per payment month for each
                        ' income kind with a positive amount. This is tracked through mesAntSal,
                        ' mesAntFer and mesAntPL, so a repeated month leaves the group's column 4
                        ' unchanged for that kind.
                        If (vtDirf(i, 1) > 0) And (RendSal > 0) And (vtDirf(i, 4) > 0) Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If (vtDirf(i, 1) > 0) And (RendFer > 0) And (vtDirf(i, 4) > 0) Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                        If (vtDirf(i, 1) > 0) And (RendPL > 0) And (vtDirf(i, 4) > 0) Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                                vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                                mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If

                        ' When the record has no RendSal, RendFer or RendPL, column 4 is replaced
                        ' rather than summed, so the last positive value wins.
                        If (vtDirf(i, 4) > 0) And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                            vtDirfGlo(i, 4) = vtDirf(i, 4)
                        End If

                    Else

                        ' Row 13 also takes column 4 by replacement, never by summing.
                        If vtDirf(i, 4) > 0 Then
                            vtDirfGlo(i, 4) = vtDirf(i, 4)
                        End If
                        ' Row 13 gets one reduction per group, and only for a payment month from 8
                        ' to 12 while mes13SalDD is still 0. It subtracts the smaller of
                        ' vtDirf(13,1) and 100, or 100 when chkLimDed is unchecked. For example,
                        ' 80 subtracts 80 and 250 subtracts 100. Setting mes13SalDD blocks later
                        ' records until finalization clears it.
                        If (chkSubDD.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561") Then
                            If Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12 Then
                                If mes13SalDD = 0 Then
                                    If vtDirf(i, 1) > 0 Then
                                        If vtDirf(i, 1) < 100 Then
                                            vRed13 = vtDirf(i, 1)
                                        Else
                                            vRed13 = 100
                                        End If
                                        If chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                                            vRed13 = 100
                                        End If
                                        vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRed13
                                        mes13SalDD = Month(dsethea.Fields("fihDataPagto").Value)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    'voltando os acumuladores principais para zero para iniciar o processamento do próximo ano
                    vtDirf(i, 1) = 0
                    vtDirf(i, 2) = 0
                    vtDirf(i, 3) = 0
                    vtDirf(i, 4) = 0
                    vtDirf(i, 5) = 0
                    vtDirf(i, 6) = 0
                    vtDirf(i, 7) = 0
                Next

                ' INSS amounts are collected into the slot of the record's payment month:
                ' DedTotINSS into row 1 and DedParcINSS into row 2 of vtDedINSS.
                vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
                vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS

                ' These per-record amounts are cleared once consumed, so the next call does not
                ' count them a second time.
                DedTotINSS = 0
                DedParcINSS = 0

                RendSal = 0
                RendFer = 0
                RendPL = 0

                ' Merge finished. The function returns 0 without writing.
                Exit Function
            End If

        End If

        ' Finalizing starts here. For each month, column 5 receives the INSS total when that total
        ' is zero or positive, and falls back to the partial amount when it is negative. For
        ' example, a total of −10 with a partial of 30 adds 30.
        For i = 1 To 12
            If vtDedINSS(1, i) >= 0 Then
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(1, i)
            Else
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(2, i)
            End If
        Next

        ' The INSS slots and all month markers are reset before the write decision. The next group
        ' therefore starts clean even when this group is not written.
        For i = 1 To 12
            vtDedINSS(1, i) = 0
            vtDedINSS(2, i) = 0
        Next
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        ' For the two listed CustomID values, each negative cell is clamped to 0 on its own. For
        ' all other values, a row whose column 1 is zero or negative is cleared entirely, dropping
        ' its other columns too.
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
            Next
        Else
            For i = 1 To 13
                If vtDirfGlo(i, 1) <= 0 Then
                    vtDirfGlo(i, 1) = 0
                    vtDirfGlo(i, 2) = 0
                    vtDirfGlo(i, 3) = 0
                    vtDirfGlo(i, 4) = 0
                    vtDirfGlo(i, 5) = 0
                    vtDirfGlo(i, 6) = 0
                    vtDirfGlo(i, 7) = 0
                End If
            Next
        End If

        ' Row 14 collects the column totals of rows 1 to 13. It is zeroed only when a group is
        ' seeded, so at this point it holds this group's totals.
        For i = 1 To 13
            For j = 1 To 7
                vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(i, j)
            Next
        Next

        ' For retention codes other than "0561", "0588" and "3208", any positive column 1 or
        ' column 3 total triggers a write. For those three codes, column 1 must exceed the value
        ' typed in txVal unless column 3 is positive. For example, with txVal 1000, a column 1
        ' total of 800 and column 3 at 0, the write is skipped.
        If codRetAnt <> "0561" And codRetAnt <> "0588" And codRetAnt <> "3208" Then
            If vtDirfGlo(14, 1) > 0 Or vtDirfGlo(14, 3) > 0 Then
                GoTo GrvDirfCol
            End If
        Else
            If vtDirfGlo(14, 1) > CDbl(txVal.Text) Or vtDirfGlo(14, 3) > 0 Then
                GoTo GrvDirfCol
            End If
        End If

' Without a qualifying total, the write is skipped and control goes straight to the seeding step.
GoTo GrvDirfColContinua
GrvDirfCol:
        ' A group with an empty identifier is never written. For the others, the auxiliary 14×7
        ' matrix is cleared before fGravaRegDirf is called.
        If identifAnt <> "" Then
            For i = 1 To 14
                For j = 1 To 7
                    vtDirfAux(i, j) = 0
                Next
            Next
            ' UPLOAD A ANTERIOR

            If Not fGravaRegDirf(pTpPess) Then
                ' A failed write returns -1 at once. The previous group's key and matrices stay in
                ' place and the current record is not merged.
                fGrvDirfCol = -1
                Exit Function
            End If
            ' Yields to the message loop after each written group, so the form keeps processing
            ' events during long runs.
            VBLibrary.VB6Methods.DoEvents6()
        End If

GrvDirfColContinua:

        ' The flush call stops here, so it neither reads the current record nor seeds a new group.
        If pPtGrv = 1 Then
            Exit Function
        End If

        ' Seeding a new group: the current record's key and payee fields become the values later
        ' calls compare against. The error report also uses them.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        If pTpPess = 1 Then
            If (IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value)) Then
                identifAnt = ""
            ElseIf Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If
        Else
            If (IsDBNull(dsethea.Fields("pjuCGCCompleto").Value)) Then
                identifAnt = ""
            ElseIf Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pjuCGCCompleto").Value
            End If
        End If

        ' identifAtu is aligned with identifAnt so that both hold the new group's key.
        identifAtu = identifAnt
        ' The whole group matrix, totals row 14 included, is cleared first, so nothing from the
        ' group just written carries over.
        For i = 1 To 14
            For j = 1 To 7
                vtDirfGlo(i, j) = 0
            Next
        Next
        ' The current record is merged exactly as in the matching-key branch, using the codRetAnt
        ' just assigned.
        For i = 1 To 13
            For j = 1 To 3
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next
            For j = 5 To 7
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next
            If (i < 13) Then
                ' Same special-case test as in the merge branch. Its limited reduction restarts
                ' from the month markers that finalization reset to 0.
                If (chkSubDD.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561") Then
                    If (i >= 8 And i <= 12) Then 'final de ano
                        If (vtDirf(i, 1) > 0) And (RendSal > 0) Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSalDD Then
                                If chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                                    RendSal = 100
                                End If
                                If RendSal < 100 Then
                                    vRedSL = RendSal
                                    vRedAcSL = RendSal
                                Else
                                    vRedSL = 100
                                    vRedAcSL = RendSal
                                End If
                                vRendAntSL = RendSal
                                vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedSL
                                mesAntSalDD = Month(dsethea.Fields("fihDataPagto").Value)
                            Else
                                If vRedAcSL < 100 Then
                                    vRendAntSL = vRendAntSL + RendSal
                                    If vRendAntSL < 100 Then
                                        vRedSL = RendSal
                                        vRedAcSL = vRedAcSL + vRedSL
                                    Else
                                        vRedSL = 100 - vRedAcSL
                                        vRedAcSL = 100
                                    End If
                                    vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedSL
                                End If
                            End If
                        End If

                        If (vtDirf(i, 1) > 0) And (RendFer > 0) Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFerDD Then
                                If chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                                    RendFer = 100
                                End If
                                If RendFer < 100 Then
                                    vRedFer = RendFer
                                    vRedAcFer = RendFer
                                Else
                                    vRedFer = 100
                                    vRedAcFer = RendFer
                                End If
                                vRendAntFer = RendFer
                                vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedFer
                                mesAntFerDD = Month(dsethea.Fields("fihDataPagto").Value)
                            Else
                                If vRedAcFer < 100 Then
                                    vRendAntFer = vRendAntFer + RendFer
                                    If vRendAntFer < 100 Then
                                        vRedFer = RendFer
                                        vRedAcFer = vRedAcFer + vRedFer
                                    Else
                                        vRedFer = 100 - vRedAcFer
                                        vRedAcFer = 100
                                    End If
                                    vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedFer
                                End If
                            End If
                        End If

                        If (vtDirf(i, 1) > 0) And (RendPL > 0) Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPLDD Then
                                If chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                                    RendPL = 100
                                End If
                                If RendPL < 100 Then
                                    vRedPL = RendPL
                                    vRedAcPL = RendPL
                                Else
                                    vRedPL = 100
                                    vRedAcPL = RendPL
                                End If
                                vRendAntPL = RendPL
                                vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedPL
                                mesAntPLDD = Month(dsethea.Fields("fihDataPagto").Value)
                            Else
                                If vRedAcPL < 100 Then
                                    vRendAntPL = vRendAntPL + RendPL
                                    If vRendAntPL < 100 Then
                                        vRedPL = RendPL
                                        vRedAcPL = vRedAcPL + vRedPL
                                    Else
                                        vRedPL = 100 - vRedAcPL
                                        vRedAcPL = 100
                                    End If
                                    vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRedPL
                                End If
                            End If

                        End If
                    End If
                End If

                ' Column 4 again follows the once-per-payment-month rule for each income kind.
                If (vtDirf(i, 1) > 0) And (RendSal > 0) And (vtDirf(i, 4) > 0) Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If (vtDirf(i, 1) > 0) And (RendFer > 0) And (vtDirf(i, 4) > 0) Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If
                If (vtDirf(i, 1) > 0) And (RendPL > 0) And (vtDirf(i, 4) > 0) Then
                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
                        vtDirfGlo(i, 4) = vtDirfGlo(i, 4) + vtDirf(i, 4)
                        mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
                    End If
                End If

                ' Again, without any income-kind amount, column 4 is replaced instead of summed.
                If (vtDirf(i, 4) > 0) And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                End If

            Else

                ' Row 13 takes column 4 by replacement, and its one-time reduction below is
                ' available again because mes13SalDD was reset during finalization.
                If vtDirf(i, 4) > 0 Then
                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                End If
                If (chkSubDD.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561") Then
                    If Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12 Then
                        If mes13SalDD = 0 Then
                            If vtDirf(i, 1) > 0 Then
                                If vtDirf(i, 1) < 100 Then
                                    vRed13 = vtDirf(i, 1)
                                Else
                                    vRed13 = 100
                                End If
                                If chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                                    vRed13 = 100
                                End If
                                vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRed13
                                mes13SalDD = Month(dsethea.Fields("fihDataPagto").Value)
                            End If
                        End If
                    End If
                End If
            End If
            'voltando os acumuladores principais para zero para iniciar o processamento do próximo ano
            vtDirf(i, 1) = 0
            vtDirf(i, 2) = 0
            vtDirf(i, 3) = 0
            vtDirf(i, 4) = 0
            vtDirf(i, 5) = 0
            vtDirf(i, 6) = 0
            vtDirf(i, 7) = 0
        Next

        ' The current record's INSS amounts go into the per-month slots cleared during
        ' finalization, starting the new group's totals.
        vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
        vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS

        ' Cleared so that the following call does not add these amounts again.
        DedTotINSS = 0
        DedParcINSS = 0

        RendSal = 0
        RendFer = 0
        RendPL = 0

        ' Seeding finished. The function returns 0.
        Exit Function

' Target of the Resume in the handler, so the error path leaves through an ordinary exit.
GrvDirfColRet:
        Exit Function
GrvDirfColAbend:
        ' The report names filialAnt and matrExtAnt, the branch and external registration of the
        ' open group when the error was raised.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
        ' -1 is the same failure value a failed write returns, so callers treat both cases alike.
        fGrvDirfCol = -1
        Resume GrvDirfColRet
    End Function

End Class
