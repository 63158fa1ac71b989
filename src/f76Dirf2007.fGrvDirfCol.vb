' Builds DIRF totals for each payee from the records read from dsethea, and writes one DIRF record
' each time the group key changes. With pPtGrv = 0, fGrvDirfCol is called once per record. A
' record whose branch, retention code and identifier match the open group is folded from the
' per-record array vtDirf into the group totals vtDirfGlo. A changed key first closes the previous
' group and then opens a new one from the current record, while pPtGrv = 1 closes the last group
' without reading the recordset. All group state lives in form fields shared between calls (the
' *Ant keys, month trackers, running reductions and vtDedINSS), so the records of one group must
' arrive one after another.
Partial Friend Class f76Dirf2007
	Inherits VBLibrary.VB6Form
    
    ''' <summary>
    ''' Returns 0 on success, and -1 when fGravaRegDirf reports failure or a runtime error is
    ''' raised. pTpPess = 1 takes the identifier from pfiCPFNumeroDigito and makes the reduction
    ''' rules possible; any other value takes pjuCGCCompleto. Any pPtGrv other than 0 skips the
    ''' merge test and goes straight to closing the group.
    ''' </summary>
    Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        
        ' Any runtime error jumps to the handler at the end, which reports it and returns -1.
        On Error GoTo err_fGrvDirfCol
        
        Dim i, j As Short
        
        fGrvDirfCol = 0
        
        ' Only with pPtGrv = 0 can the current record join the open group.
        If pPtGrv = 0 Then
            
            ' When opRegRec(0) is not selected, the record's branch number is mapped through
            ' vtRegRec, so different branches can produce the same group key.
            If opRegRec(0).Value = True Then
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If
            
            ' A null or blank identifier becomes "". Such a group is still totalled, but it is
            ' never written, because of the identifAnt check further down.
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
            
            ' All three keys must equal the open group's keys. Any mismatch falls through to close
            ' that group and open a new one from this record.
            If filialAtu = filialAnt AndAlso dsethea.Fields("tppCodRetencao").Value = codRetAnt AndAlso identifAtu = identifAnt Then
                
                'Somando na DIRF da tabela Auxiliar
                For i = 1 To 13
                    ' Columns 1–3 and 5–7 are plain sums. Column 4 is handled below, because it
                    ' must not be added more than once per payment month.
                    For j = 1 To 3
                        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                    Next j
                    For j = 5 To 7
                        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                    Next j
                    ' Rows 1–12 are months: vtDedINSS is indexed by the month of fihDataPagto and
                    ' poured into rows 1–12 when the group closes. Row 13 takes the Else branch.
                    If i < 13 Then
                        ' Reductions apply only when chkSubDD is checked, txeAnoRef holds 2004,
                        ' pTpPess = 1 and the retention code is "0561". Here codRetAnt equals the
                        ' current record's code, because the keys matched.
                        If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561" Then
                            
                            ' Only rows 8 through 12 receive these reductions.
                            If (i >= 8 And i <= 12) Then
                                ' The salary reduction subtracted from column 1 is capped at 100
                                ' per payment month, summed over the records of that month. The
                                ' first record of a new month starts the running totals vRedAcSL
                                ' and vRendAntSL, and later records of the same month add to them.
                                If vtDirf(i, 1) > 0 And RendSal > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSalDD Then
                                        ' With chkLimDed unchecked, RendSal is overwritten with
                                        ' 100, so the full 100 is taken on the first record of the
                                        ' month. vRedAcSL is then 100, so nothing more is taken
                                        ' that month. RendSal stays 100 until it is reset at the
                                        ' end of the call.
                                        If chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                                            RendSal = 100
                                        End If
                                        ' For RendSal of 100 or more, vRedAcSL takes RendSal
                                        ' itself, for example 150. Because that is not below 100,
                                        ' later records of the same month subtract nothing.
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
                                        ' Example: the first record of the month had RendSal 60,
                                        ' so 60 was taken and vRedAcSL is 60. The next record has
                                        ' RendSal 70, so vRendAntSL becomes 130, which is not
                                        ' below 100. vRedSL is then 100 − 60 = 40, and vRedAcSL
                                        ' becomes 100, which blocks further reductions this month.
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
                                ' Uses the same capped scheme as the block above, with its own
                                ' trackers mesAntFerDD, vRedAcFer and vRendAntFer, so RendFer has
                                ' a separate cap of 100 per month.
                                If vtDirf(i, 1) > 0 And RendFer > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFerDD Then
                                        If chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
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
                                    Else 'se for o mesmo mes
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
                                ' Uses the same capped scheme again, for RendPL, with trackers
                                ' mesAntPLDD, vRedAcPL and vRendAntPL.
                                If vtDirf(i, 1) > 0 And RendPL > 0 Then
                                    If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPLDD Then
                                        If chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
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
                        
                        ' Column 4 is added once per payment month for each of RendSal, RendFer
                        ' and RendPL, and mesAntSal, mesAntFer and mesAntPL remember the last
                        ' month used. The three checks are independent, so a record with two of
                        ' them above zero passes two checks.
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
                        
                        ' When none of the three values is set, column 4 is overwritten, not
                        ' summed, so the last such record's value stands.
                        If vtDirf(i, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                            vtDirfGlo(i, 4) = vtDirf(i, 4)
                        End If
                        
                    Else
                        
                        ' Row 13's column 4 is likewise overwritten with the current value.
                        If vtDirf(i, 4) > 0 Then
                            vtDirfGlo(i, 4) = vtDirf(i, 4)
                        End If
                        
                        If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561" Then
                            ' Row 13's reduction is applied once per group. After the first
                            ' application mes13SalDD is no longer 0, which blocks further ones
                            ' until it is reset when the group closes.
                            If Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12 And mes13SalDD = 0 Then
                                ' Example: with chkLimDed checked and vtDirf(13,1) = 40, vRed13 is
                                ' 40. With chkLimDed unchecked, vRed13 is 100 whatever the value.
                                If vtDirf(i, 1) > 0 Then
                                    If vtDirf(i, 1) < 100 Then
                                        vRed13 = vtDirf(i, 1)
                                    Else
                                        vRed13 = 100
                                    End If
                                    If chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                                        vRed13 = 100
                                    End If
                                    vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRed13
                                    mes13SalDD = Month(dsethea.Fields("fihDataPagto").Value)
                                End If
                            End If
                        End If
                        
                    End If
                    ' Clearing the per-record row keeps these values from being added a second
                    ' time on a later call.
                    vtDirf(i, 1) = 0
                    vtDirf(i, 2) = 0
                    vtDirf(i, 3) = 0
                    vtDirf(i, 4) = 0
                    vtDirf(i, 5) = 0
                    vtDirf(i, 6) = 0
                    vtDirf(i, 7) = 0
                Next i
                
                ' INSS deductions collect per payment month, DedTotINSS in row 1 and DedParcINSS
                ' in row 2. They reach column 5 of vtDirfGlo only when the group closes.
                vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
                vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
                DedTotINSS = 0
                DedParcINSS = 0
                
                ' These are reset so the next record's checks see only the values set for that
                ' record.
                RendSal = 0
                RendFer = 0
                RendPL = 0
                ' A continuing group writes nothing, and the call returns 0.
                Exit Function
                
            End If
            
        End If
        
        'Guardando a Dedução INSS da Tabela auxiliar
        For i = 1 To 12
            ' For each month, the row-1 total is used when it is not negative; otherwise the row-2
            ' total is used. Example: if month 3 holds −20 in row 1 and 15 in row 2, column 5 of
            ' row 3 gains 15.
            If vtDedINSS(1, i) >= 0 Then
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(1, i)
            Else
                vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(2, i)
            End If
        Next i
        
        'Zerando o Mes da Dedução INSS da Tabela auxiliar
        For i = 1 To 12
            ' Cleared so the next group's deductions start from zero.
            vtDedINSS(1, i) = 0
            vtDedINSS(2, i) = 0
        Next i
        
        ' Resetting the month trackers makes the next group's first record in any month count as a
        ' new month. Resetting mes13SalDD makes the row-13 reduction possible again.
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
        
        'Zerando valores zerados da DIRF da tabela Auxiliar
        For i = 1 To 13
            ' A row whose column 1 ended at zero or below, for example after reductions, is wiped
            ' in every column, so it adds nothing to the total row.
            If vtDirfGlo(i, 1) <= 0 Then
                vtDirfGlo(i, 1) = 0
                vtDirfGlo(i, 2) = 0
                vtDirfGlo(i, 3) = 0
                vtDirfGlo(i, 4) = 0
                vtDirfGlo(i, 5) = 0
                vtDirfGlo(i, 6) = 0
                vtDirfGlo(i, 7) = 0
            End If
        Next i
        
        'Somando a coluna TOTAL na linha TOTAL
        For i = 1 To 13
            ' Row 14 is a running sum. It depends on vtDirfGlo, row 14 included, having been
            ' zeroed when the group was opened.
            For j = 1 To 7
                vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(i, j)
            Next j
        Next i
        
        ' For codes other than these three, the group is skipped only when both column 1 and
        ' column 3 totals are at or below 0. For the three codes, column 1 must exceed the value
        ' in txVal, or column 3 must be positive. Example: txVal 1000, column 1 total 800, column
        ' 3 total 0 means no record is written.
        If codRetAnt <> "0561" And codRetAnt <> "0588" And codRetAnt <> "3208" Then
            If vtDirfGlo(14, 1) <= 0 And vtDirfGlo(14, 3) <= 0 Then GoTo err_fGrvDirfCol_a
        ElseIf vtDirfGlo(14, 1) <= txVal.Text And vtDirfGlo(14, 3) <= 0 Then
            GoTo err_fGrvDirfCol_a
        End If
        
        'Gravando o Registro de DIRF
        If identifAnt <> "" Then
            
            'Zerando a Tabela Auxiliar de todos os meses
            For i = 1 To 14
                ' vtDirfAux rows 1–14 are cleared before each write.
                For j = 1 To 7
                    vtDirfAux(i, j) = 0
                Next j
            Next i
            
            'Gravando o Registro de DIRF Colaborador
            If fGravaRegDirf(pTpPess) = False Then
                ' On failure the call ends at once. The new group is not opened, the *Ant keys
                ' keep the old group, and vtDirf still holds the current record's values.
                fGrvDirfCol = -1
                Exit Function
            End If
            
            VBLibrary.VB6Methods.DoEvents6()
            
        End If
        
' Both paths arrive here: after a write, or when the group was skipped.
err_fGrvDirfCol_a:
        
        ' The final call ends here with the result 0, leaving the closed group's totals in
        ' vtDirfGlo.
        If pPtGrv = 1 Then Exit Function
        
        ' The keys are replaced only after the write, so the closed group's keys stay in place for
        ' the write and for the error message.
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
        ' identifAtu is kept equal to the new group's identifier.
        identifAtu = identifAnt
        
        'Iniciando Zerado o Totalizador Geral
        'para a nova filial
        For i = 1 To 14
            ' Rows 1–14 are zeroed, total row included, so the new group's sums and the later
            ' total row start from zero.
            For j = 1 To 7
                vtDirfGlo(i, j) = 0
            Next j
        Next i
        
        'Somando na DIRF da tabela Auxiliar
        'Para criar novo codret no DIRC virtual ou grava-lo se tiver outras filiais.
        For i = 1 To 13
            ' The current record is folded in by the same rules as in the merge branch above. Both
            ' copies must be changed together, or new and continuing groups will be totalled
            ' differently.
            For j = 1 To 3
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            For j = 5 To 7
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            If i < 13 Then
                ' codRetAnt now holds the current record's code, set just above.
                If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561" Then
                    If (i >= 8 And i <= 12) Then
                        If vtDirf(i, 1) > 0 And RendSal > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSalDD Then
                                If chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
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
                        If vtDirf(i, 1) > 0 And RendFer > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFerDD Then
                                If chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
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
                            Else 'se for o mesmo mes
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
                        If vtDirf(i, 1) > 0 And RendPL > 0 Then
                            If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPLDD Then
                                If chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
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
                ' Column 4 is handled once per month for each value, as in the merge branch. The
                ' month trackers were reset when the previous group closed.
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
                If vtDirf(i, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                End If
            Else
                ' Row 13's column 4 is overwritten, as in the merge branch.
                If vtDirf(i, 4) > 0 Then
                    vtDirfGlo(i, 4) = vtDirf(i, 4)
                End If
                If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561" Then
                    If Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12 And mes13SalDD = 0 Then
                        If vtDirf(i, 1) > 0 Then
                            If vtDirf(i, 1) < 100 Then
                                vRed13 = vtDirf(i, 1)
                            Else
                                vRed13 = 100
                            End If
                            If chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                                vRed13 = 100
                            End If
                            vtDirfGlo(i, 1) = vtDirfGlo(i, 1) - vRed13
                            mes13SalDD = Month(dsethea.Fields("fihDataPagto").Value)
                        End If
                    End If
                End If
            End If
            ' The per-record row is cleared after folding it into the new group.
            vtDirf(i, 1) = 0
            vtDirf(i, 2) = 0
            vtDirf(i, 3) = 0
            vtDirf(i, 4) = 0
            vtDirf(i, 5) = 0
            vtDirf(i, 6) = 0
            vtDirf(i, 7) = 0
        Next i
        
        ' The current record's INSS values go into the month buckets that were cleared when the
        ' previous group closed.
        vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
        vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
        DedTotINSS = 0
        DedParcINSS = 0
        
        RendSal = 0
        RendFer = 0
        RendPL = 0
        ' Opening a group returns 0.
        Exit Function

sai_fGrvDirfCol:
        Exit Function

err_fGrvDirfCol:
        ' The error is reported with the open group's branch and matrExtAnt. The result is set to
        ' −1, and Resume sends control to the exit, leaving the shared state as it was when the
        ' error occurred.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
        fGrvDirfCol = -1
        Resume sai_fGrvDirfCol
        
    End Function
        
End Class
