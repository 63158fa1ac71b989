' Groups beneficiary records from the dsethea recordset by branch, retention code and the behCPF
' or behCGC identifier. fGrvDirfExt adds each record's monthly amounts from vtDirf into the group
' totals in vtDirfGlo. When the group changes it writes the pending group through fGravaRegDirf.
' State shared between calls is kept in form fields: filialAnt, codRetAnt, identifAnt and the
' arrays. A call with pPtGrv 0 tests for a group change, while a call with pPtGrv 1 flushes the
' pending group and reads no new record. The toolbar handler closes the form, and the activate
' handler sets the CPF edit format.
Imports VBLibrary

Partial Friend Class f76Dirf2016RRA
    Inherits VB6Form

    ''' <summary>
    ''' Returns 0 when the record was merged, the group was written or the group was skipped, and -1
    ''' when writing fails or the error handler gives up. It reads the current dsethea row. Neither
    ''' parameter is modified, even though both are ByRef.
    ''' </summary>
    Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short

        Dim i, j As Short

        On Error GoTo TrataErro

        'TESTA QUEBRA FILIAL 
        If pPtGrv = 0 Then
            ' The branch key is either the raw behNroFilial or that number mapped through
            ' vtRegRec, depending on which opRegRec option is selected.
            If opRegRec(0).Value = True Then
                filialAtu = CShort(dsethea.Fields("behNroFilial").Value)
            Else
                filialAtu = CShort(vtRegRec(CInt(dsethea.Fields("behNroFilial").Value)))
            End If
            ' pTpPess 1 reads behCPF and any other value reads behCGC. A null or blank field gives
            ' "", and an empty identifier later stops the group from being written.
            If pTpPess = 1 Then
                If IsDBNull(dsethea.Fields("behCPF").Value) = True OrElse Trim(CStr(dsethea.Fields("behCPF").Value)) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = CStr(dsethea.Fields("behCPF").Value)
                End If
            Else
                If IsDBNull(dsethea.Fields("behCGC").Value) = True OrElse Trim(CStr(dsethea.Fields("behCGC").Value)) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = CStr(dsethea.Fields("behCGC").Value)
                End If
            End If
            ' The record merges into the open group only when branch, retention code and
            ' identifier all equal the previous group's. Any difference falls through to flush the
            ' group.
            If filialAtu = filialAnt Then
                'TESTA QUEBRA CODRET 
                If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
                    'TESTA QUEBRA CODPES 
                    If identifAtu = identifAnt Then
                        For i = 1 To 13
                            For j = 1 To 7
                                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                            Next j

                            For j = 21 To 30
                                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                            Next j
                            For j = 31 To 40
                                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
                            Next j

                            ' Column 4 keeps the latest positive value instead of the sum. For
                            ' example, with Glo 100 and a record value of 150, the loop makes it
                            ' 250 and this line sets it to 150. A record value of 0 leaves it at
                            ' 100.
                            If vtDirf(i, 4) > 0 Then vtDirfGlo(i, 4) = vtDirf(i, 4)
                            vtDirf(i, 4) = 0
                            ' Column 34 is replaced the same way, but only when the record's
                            ' columns 31 and 34 are both positive. Otherwise the summed value
                            ' stands.
                            If vtDirf(i, 31) > 0 And vtDirf(i, 34) > 0 Then vtDirfGlo(i, 34) = vtDirf(i, 34)
                            vtDirf(i, 34) = 0

                            ' The processed record amounts are zeroed so the next call adds only
                            ' its own record and nothing is counted twice.
                            vtDirf(i, 1) = 0
                            vtDirf(i, 2) = 0
                            vtDirf(i, 3) = 0
                            vtDirf(i, 4) = 0
                            vtDirf(i, 5) = 0
                            vtDirf(i, 6) = 0
                            vtDirf(i, 7) = 0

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
                        ' The earnings accumulators are reset per record, because the group totals
                        ' already hold their effect in vtDirfGlo.
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                        fGrvDirfExt = 0
                        Exit Function
                    End If
                End If
            End If
        End If

        ' This point is reached on a key change or when pPtGrv is not 0, and it finalizes the
        ' pending group before any write decision.
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        ' For these two customer IDs, each negative column is clamped to zero on its own. Other
        ' customers use the row-wide rule below.
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
            For i = 1 To 13
                If vtDirfGlo(i, 1) < 0 Then vtDirfGlo(i, 1) = 0
                If vtDirfGlo(i, 2) < 0 Then vtDirfGlo(i, 2) = 0
                If vtDirfGlo(i, 3) < 0 Then vtDirfGlo(i, 3) = 0
                If vtDirfGlo(i, 4) < 0 Then vtDirfGlo(i, 4) = 0
                If vtDirfGlo(i, 5) < 0 Then vtDirfGlo(i, 5) = 0
                If vtDirfGlo(i, 6) < 0 Then vtDirfGlo(i, 6) = 0
                If vtDirfGlo(i, 7) < 0 Then vtDirfGlo(i, 7) = 0
                If vtDirfGlo(i, 11) < 0 Then vtDirfGlo(i, 11) = 0
                If vtDirfGlo(i, 14) < 0 Then vtDirfGlo(i, 14) = 0
                If vtDirfGlo(i, 16) < 0 Then vtDirfGlo(i, 16) = 0

                If vtDirfGlo(i, 21) < 0 Then vtDirfGlo(i, 21) = 0
                If vtDirfGlo(i, 22) < 0 Then vtDirfGlo(i, 22) = 0
                If vtDirfGlo(i, 23) < 0 Then vtDirfGlo(i, 23) = 0
                If vtDirfGlo(i, 24) < 0 Then vtDirfGlo(i, 24) = 0
                If vtDirfGlo(i, 25) < 0 Then vtDirfGlo(i, 25) = 0
                If vtDirfGlo(i, 26) < 0 Then vtDirfGlo(i, 26) = 0
                If vtDirfGlo(i, 27) < 0 Then vtDirfGlo(i, 27) = 0
                If vtDirfGlo(i, 28) < 0 Then vtDirfGlo(i, 28) = 0
                If vtDirfGlo(i, 29) < 0 Then vtDirfGlo(i, 29) = 0
                If vtDirfGlo(i, 30) < 0 Then vtDirfGlo(i, 30) = 0

                If vtDirfGlo(i, 31) < 0 Then vtDirfGlo(i, 31) = 0
                If vtDirfGlo(i, 32) < 0 Then vtDirfGlo(i, 32) = 0
                If vtDirfGlo(i, 33) < 0 Then vtDirfGlo(i, 33) = 0
                If vtDirfGlo(i, 34) < 0 Then vtDirfGlo(i, 34) = 0
                If vtDirfGlo(i, 35) < 0 Then vtDirfGlo(i, 35) = 0
                If vtDirfGlo(i, 36) < 0 Then vtDirfGlo(i, 36) = 0
                If vtDirfGlo(i, 37) < 0 Then vtDirfGlo(i, 37) = 0
                If vtDirfGlo(i, 38) < 0 Then vtDirfGlo(i, 38) = 0
                If vtDirfGlo(i, 39) < 0 Then vtDirfGlo(i, 39) = 0
                If vtDirfGlo(i, 40) < 0 Then vtDirfGlo(i, 40) = 0
            Next i
        Else
            For i = 1 To 13
                ' A month with no positive column 1 loses columns 1 to 7. Columns 11, 14 and 16
                ' are cleared only if column 11 is also not positive. For example, column 1 = -50
                ' with column 11 = 20 zeroes columns 1 to 7 and keeps 11, 14 and 16.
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

                If vtDirfGlo(i, 21) < 0 Then vtDirfGlo(i, 21) = 0
                If vtDirfGlo(i, 22) < 0 Then vtDirfGlo(i, 22) = 0
                If vtDirfGlo(i, 23) < 0 Then vtDirfGlo(i, 23) = 0
                If vtDirfGlo(i, 24) < 0 Then vtDirfGlo(i, 24) = 0
                If vtDirfGlo(i, 25) < 0 Then vtDirfGlo(i, 25) = 0
                If vtDirfGlo(i, 26) < 0 Then vtDirfGlo(i, 26) = 0
                If vtDirfGlo(i, 27) < 0 Then vtDirfGlo(i, 27) = 0
                If vtDirfGlo(i, 28) < 0 Then vtDirfGlo(i, 28) = 0
                If vtDirfGlo(i, 29) < 0 Then vtDirfGlo(i, 29) = 0
                If vtDirfGlo(i, 30) < 0 Then vtDirfGlo(i, 30) = 0

                If vtDirfGlo(i, 31) < 0 Then vtDirfGlo(i, 31) = 0
                If vtDirfGlo(i, 32) < 0 Then vtDirfGlo(i, 32) = 0
                If vtDirfGlo(i, 33) < 0 Then vtDirfGlo(i, 33) = 0
                If vtDirfGlo(i, 34) < 0 Then vtDirfGlo(i, 34) = 0
                If vtDirfGlo(i, 35) < 0 Then vtDirfGlo(i, 35) = 0
                If vtDirfGlo(i, 36) < 0 Then vtDirfGlo(i, 36) = 0
                If vtDirfGlo(i, 37) < 0 Then vtDirfGlo(i, 37) = 0
                If vtDirfGlo(i, 38) < 0 Then vtDirfGlo(i, 38) = 0
                If vtDirfGlo(i, 39) < 0 Then vtDirfGlo(i, 39) = 0
                If vtDirfGlo(i, 40) < 0 Then vtDirfGlo(i, 40) = 0
            Next i
        End If


        ' Row 14 becomes the annual total for columns 1 to 7 and 21 to 40. It was zeroed when the
        ' group started, so it holds only this group's months. Columns 11, 14 and 16 are not added
        ' into row 14 here.
        For i = 1 To 13
            For j = 1 To 7
                vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(i, j)
            Next j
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

        'CLIENTES TITULO DE CARGO ELETIVO
        If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
            ' The column is zeroed in all 14 rows, so neither the written record nor
            ' TotRendIsentos includes it. For example, with a minimum of 1000 and column 22
            ' totalling 800 for the year, column 22 becomes 0 everywhere.
            For i = 1 To 14
                vtDirfGlo(i, 22) = 0
            Next i
        End If
        'PREVIDENCIA OFICIAL
        If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
            For i = 1 To 14
                vtDirfGlo(i, 26) = 0
            Next i
        End If
        'PENSIONAMENTO
        If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
            For i = 1 To 14
                vtDirfGlo(i, 27) = 0
            Next i
        End If
        'PENSAO ALIMENTICIA
        If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
            For i = 1 To 14
                vtDirfGlo(i, 28) = 0
            Next i
        End If
        ' The exempt total is the sum of row 14 columns 21 to 40, taken after the minimum cuts
        ' above.
        TotRendIsentos = 0
        For i = 1 To 10
            TotRendIsentos += vtDirfGlo(14, i + 20)
        Next
        For i = 1 To 10
            TotRendIsentos += vtDirfGlo(14, i + 30)
        Next
        ' Retention code 0561 is written if column 3 has a positive total. Otherwise the decision
        ' depends on the suspension and abono checkboxes compared against txValAnualMinimo.
        If codRetAnt = "0561" Then
            If vtDirfGlo(14, 3) > 0 Then GoTo ImprimeReg
            If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                ' Below the minimum, the group is still written when it has exempt income. At or
                ' above the minimum it is always written.
                If vtDirfGlo(14, 1) < CDbl(txValAnualMinimo.Text) Then
                    If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
                        ' With abono treatment checked, the exempt total must exceed column 23 by
                        ' itself. For example, an exempt total of 500 with column 23 at 500 is not
                        ' written.
                        If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
                            GoTo ImprimeReg
                        End If
                    Else
                        If TotRendIsentos <> 0 Then
                            GoTo ImprimeReg
                        End If
                    End If
                Else
                    GoTo ImprimeReg
                End If
            Else
                ' With suspension checked, columns 1 and 11 are summed against the minimum. Any
                ' positive column 11 also forces a write.
                If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then
                    GoTo ImprimeReg
                Else
                    If vtDirfGlo(14, 11) > 0 Then
                        GoTo ImprimeReg
                    End If
                End If
            End If
        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
            'válido para 0588 e 3208
            If vtDirfGlo(14, 3) > 0 Then GoTo ImprimeReg
            If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                ' Codes 0588 and 3208 compare against txVal instead of txValAnualMinimo, using a
                ' strict greater-than, and they have no abono rule.
                If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
                    GoTo ImprimeReg
                Else
                    If TotRendIsentos <> 0 Then GoTo ImprimeReg
                End If
            Else
                If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then
                    GoTo ImprimeReg
                Else
                    If vtDirfGlo(14, 11) > 0 Then
                        GoTo ImprimeReg
                    End If
                End If
            End If
        Else
            ' Every other code is written when column 3 or column 1 is positive or when there is
            ' any exempt income.
            If vtDirfGlo(14, 3) > 0 Then GoTo ImprimeReg
            If vtDirfGlo(14, 1) > 0 Then GoTo ImprimeReg
            If TotRendIsentos <> 0 Then GoTo ImprimeReg
        End If
        ' A group that meets no condition is dropped unwritten, but the code still continues to
        ' SemPis to start the next group.
        GoTo SemPis

ImprimeReg:

        ' With suspension checked, rows 1 to 13 of columns 1 to 7 and 21 to 260 are cleared before
        ' writing. Row 14 totals and columns 11, 14 and 16 are kept.
        If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbChecked Then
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
                Next
            Next i
        End If
        ' An empty identifier skips writing without an error and still starts the new group.
        If identifAnt = "" Then GoTo SemPis
        ' vtDirfAux is zeroed in full so that fGravaRegDirf starts from a cleared auxiliary array.
        For i = 1 To 14
            For j = 1 To 260
                vtDirfAux(i, j) = 0
            Next j
        Next i

        ' On failure the message names the identifier, the matrícula and NROLINHAERRO. The
        ' function then returns -1 without starting a new group.
        If Not fGravaRegDirf(pTpPess) Then
            VB6Methods.MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.Critical, "Erro Geração DIRF")
            fGrvDirfExt = -1
            Exit Function
        End If
        ' DoEvents lets the form process pending messages between group writes.
        VB6Methods.DoEvents6()

SemPis:
        ' The final flush ends here with the default return of 0, so the current dsethea row is
        ' not read and the state is not reset.
        If pPtGrv = 1 Then Exit Function



        ' The new group's keys come from the current record. filialAtu was computed at the top of
        ' this call when pPtGrv is 0.
        filialAnt = filialAtu
        codRetAnt = CStr(dsethea.Fields("behCodRetencao").Value)
        codPesAnt = CInt(dsethea.Fields("behCodBenefExt").Value)
        nomeAnt = CStr(dsethea.Fields("behNomeBenef").Value)
        matrExtAnt = codPesAnt
        If pTpPess = 1 Then
            If IsDBNull(dsethea.Fields("behCPF").Value) = True OrElse Trim(CStr(dsethea.Fields("behCPF").Value)) = "" Then
                identifAnt = ""
            Else
                identifAnt = CStr(dsethea.Fields("behCPF").Value)
            End If
        Else
            If IsDBNull(dsethea.Fields("behCGC").Value) = True OrElse Trim(CStr(dsethea.Fields("behCGC").Value)) = "" Then
                identifAnt = ""
            Else
                identifAnt = CStr(dsethea.Fields("behCGC").Value)
            End If
        End If
        ' identifAtu is aligned with identifAnt so both describe the group now open.
        identifAtu = identifAnt

        ' All of vtDirfGlo is zeroed, row 14 included, so the annual totals restart with this
        ' group.
        For i = 1 To 14
            For j = 1 To 260
                vtDirfGlo(i, j) = 0
            Next j
        Next i

        'CABECALHO 
        For i = 0 To 9
            ' The ten vtDirfRRA header entries, indexed 0 to 9, are blanked so the new group
            ' carries no header data from the previous one.
            vtDirfRRA(i).CodRetencao = ""
            vtDirfRRA(i).DeclPagador = ""
            vtDirfRRA(i).IdTpAdv = ""
            vtDirfRRA(i).InscrAdv = ""
            vtDirfRRA(i).NomeAdv = ""
            vtDirfRRA(i).NroProcesso = ""
            vtDirfRRA(i).VrPgAdv = ""
        Next i

        ' vtDirfGlo was just zeroed, so these sums copy the first record into it. The overrides
        ' for columns 4 and 34 are unnecessary here because each sum already equals the record's
        ' value.
        For i = 1 To 13
            For j = 1 To 7
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            For j = 21 To 30
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            For j = 31 To 40
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
            Next j
            'LIMPAR REGIÕES PROCESSADAS 
            vtDirf(i, 1) = 0
            vtDirf(i, 2) = 0
            vtDirf(i, 3) = 0
            vtDirf(i, 4) = 0
            vtDirf(i, 5) = 0
            vtDirf(i, 6) = 0
            vtDirf(i, 7) = 0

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
        ' The same accumulator reset as on the merge path leaves both exits of a successful call
        ' in the same state.
        RendSal = 0
        RendFer = 0
        RendPL = 0
        fGrvDirfExt = 0
' This is the exit label used when the error handler gives up.
CR_GoToEnd:
        Exit Function

TrataErro:
        Dim vErrSql As Short
        ' CR_TrataErros chooses the recovery. Code 4 retries the failing statement, code 5
        ' continues after it, and any other code returns -1.
        vErrSql = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt)
        Select Case vErrSql
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGrvDirfExt = -1
        Resume CR_GoToEnd

    End Function

    ''' <summary>
    ''' Only the button with key "SAI" does anything, and it unloads the form. Other keys fall
    ''' through to Exit Sub.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal Button As Object) Handles CRTBAR1.Clicado

        Dim i As Short

        On Error GoTo TrataErro

        If Button.Key = "SAI" Then
            VB6Methods.Unload6(Me)
            Exit Sub
        End If

        Exit Sub

TrataErro:
        ' The error is shown through CR_ExibeErros, and the handler then ends.
        i = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub

    Private Sub Form_Activate() Handles Me.Activate
        ' If the edit-mask lookup returns a positive value, a message is shown. The format is
        ' still assigned to txeCPF afterwards with whatever value CPFFormat holds.
        If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            CR77Lib.oErr.CR_Msg(32, 16, "Crítica")
        End If
        Me.txeCPF.Format = CPFFormat
    End Sub

End Class
