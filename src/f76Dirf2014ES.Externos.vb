' Groups beneficiary records read from dsethea into yearly withholding totals and decides, for
' each group, whether to pass the totals to fGravaRegDirf for writing. Each call to fGrvDirfExt
' either adds the current record's monthly amounts in vtDirf to the open group in vtDirfGlo, or
' closes the previous group and starts a new one from the current record. The group key lives in
' shared fields (filialAnt, codRetAnt, identifAnt and the other Ant fields), so records with the
' same key are merged only when they arrive one after another. A last call with pPtGrv = 1 is
' needed to write the final group. The toolbar closes the form, and activation loads the CPF edit
' format.
Partial Class f76Dirf2014ES
    Inherits VBLibrary.VB6Form
#Region "Escopo da tela"
    'CR*****************************************************************
    'CR*
    'CR*   TELA: f76Dirf2014ES
    'CR*   TIPO: FORMULÁRIO DE CAPTAÇÃO DE DADOS
    'CR*   SISTEMA: Rotinas Anuais
    'CR*
    'CR*   OBJETIVO: Efetuar a captação do ano base e conteúdo da mídia
    'CR*             Servidor Público
    'CR*
    'CR*   OBSERVAÇÕES: Pode ser disparado por outro programa
    'CR*
    '*****************************************************************
#End Region
#Region "Controles"
#End Region
#Region "Variáveis Form"
    '** Array Principal com os totais DIRF que serão gravados em arquivo
    '' Vetor para registros de regimes de contratação

#End Region

#Region "Trecho das Callbacks de Form"
#Region "Rotinas Auxiliares"
    ''' <summary>
    ''' Returns 0 when the record was merged or the group was handled, and -1 when fGravaRegDirf
    ''' fails or the error handler gives up. With pPtGrv = 0 the current record is compared with the
    ''' previous key. Any other value skips that comparison and sends the previous group through the
    ''' write checks, and only pPtGrv = 1 stops before the current record becomes a new group.
    ''' pTpPess = 1 uses the CPF column as identifier; any other value uses the CGC column.
    ''' </summary>
    Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        Dim I As Short
        Dim J As Short
        Dim c_DirfExt As Short
        On Error GoTo Trata_erro
        If pPtGrv = 0 Then
            If opRegRec(0).Value Then
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else
                ' With the second option selected, the raw branch number is mapped through
                ' vtRegRec, so branches mapped to the same value fall into one group.
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If
            ' A null or blank identifier becomes an empty string, so consecutive records without
            ' CPF/CGC still match each other and merge, and an empty identifAnt later blocks the
            ' write.
            If pTpPess = 1 Then
                If IsDBNull(dsethea.Fields("behCPF").Value) Then
                    identifAtu = ""
                ElseIf Trim(dsethea.Fields("behCPF").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("behCPF").Value
                End If
            Else
                If IsDBNull(dsethea.Fields("behCGC").Value) Then
                    identifAtu = ""
                ElseIf Trim(dsethea.Fields("behCGC").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("behCGC").Value
                End If
            End If
            ' Same branch, retention code and identifier as the previous record: merge into the
            ' open group and return without writing.
            If filialAtu = filialAnt Then
                If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
                    If (identifAtu = identifAnt) Then
                        ' Month rows 1 to 13 are summed column by column; row 14 is left for the
                        ' annual total built when the group closes.
                        For I = 1 To 13
                            For J = 1 To 7
                                vtDirfGlo(I, J) = vtDirfGlo(I, J) + vtDirf(I, J)
                            Next
                            For J = 21 To 30
                                vtDirfGlo(I, J) = vtDirfGlo(I, J) + vtDirf(I, J)
                            Next
                            For J = 31 To 40
                                vtDirfGlo(I, J) = vtDirfGlo(I, J) + vtDirf(I, J)
                            Next
                            ' Column 4 is replaced by the newest positive value rather than
                            ' summed. For example, 150 then 200 gives 200, not 350. A zero keeps
                            ' the earlier value, while a negative one stays subtracted by the loop
                            ' above.
                            If vtDirf(I, 4) > 0 Then
                                vtDirfGlo(I, 4) = vtDirf(I, 4)
                            End If
                            vtDirf(I, 4) = 0
                            ' Column 34 is likewise replaced by the current value, but only when
                            ' both column 31 and column 34 of the current record are positive;
                            ' otherwise the summed value stands.
                            If vtDirf(I, 31) > 0 And vtDirf(I, 34) > 0 Then
                                vtDirfGlo(I, 34) = vtDirf(I, 34)
                            End If
                            ' The current record's buffer is cleared so it can be filled for the
                            ' next record.
                            vtDirf(I, 34) = 0
                            vtDirf(I, 1) = 0
                            vtDirf(I, 2) = 0
                            vtDirf(I, 3) = 0
                            vtDirf(I, 4) = 0
                            vtDirf(I, 5) = 0
                            vtDirf(I, 6) = 0
                            vtDirf(I, 7) = 0
                            vtDirf(I, 21) = 0
                            vtDirf(I, 22) = 0
                            vtDirf(I, 23) = 0
                            vtDirf(I, 24) = 0
                            vtDirf(I, 25) = 0
                            vtDirf(I, 26) = 0
                            vtDirf(I, 27) = 0
                            vtDirf(I, 28) = 0
                            vtDirf(I, 29) = 0
                            vtDirf(I, 30) = 0
                            vtDirf(I, 31) = 0
                            vtDirf(I, 32) = 0
                            vtDirf(I, 33) = 0
                            vtDirf(I, 34) = 0
                            vtDirf(I, 35) = 0
                            vtDirf(I, 36) = 0
                            vtDirf(I, 37) = 0
                            vtDirf(I, 38) = 0
                            vtDirf(I, 39) = 0
                            vtDirf(I, 40) = 0
                        Next
                        ' RendSal, RendFer and RendPL are reset together with vtDirf on each path
                        ' that consumes the current record.
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                        ' Leaving here returns 0 and keeps all Ant fields, so the next call
                        ' compares against the same key.
                        Exit Function
                    End If
                End If
            End If
        End If
        ' From here on, the previous group in vtDirfGlo is being closed, either because the key
        ' changed or because pPtGrv forced it.
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        ' For these two customer IDs, each negative monthly cell is clamped to zero on its own.
        ' For example, a month with -50 in column 2 and 300 in column 1 keeps 300 and gets 0 in
        ' column 2.
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
            For I = 1 To 13
                If vtDirfGlo(I, 1) < 0 Then
                    vtDirfGlo(I, 1) = 0
                End If
                If vtDirfGlo(I, 2) < 0 Then
                    vtDirfGlo(I, 2) = 0
                End If
                If vtDirfGlo(I, 3) < 0 Then
                    vtDirfGlo(I, 3) = 0
                End If
                If vtDirfGlo(I, 4) < 0 Then
                    vtDirfGlo(I, 4) = 0
                End If
                If vtDirfGlo(I, 5) < 0 Then
                    vtDirfGlo(I, 5) = 0
                End If
                If vtDirfGlo(I, 6) < 0 Then
                    vtDirfGlo(I, 6) = 0
                End If
                If vtDirfGlo(I, 7) < 0 Then
                    vtDirfGlo(I, 7) = 0
                End If
                If vtDirfGlo(I, 11) < 0 Then
                    vtDirfGlo(I, 11) = 0
                End If
                If vtDirfGlo(I, 14) < 0 Then
                    vtDirfGlo(I, 14) = 0
                End If
                If vtDirfGlo(I, 16) < 0 Then
                    vtDirfGlo(I, 16) = 0
                End If
                If vtDirfGlo(I, 21) < 0 Then
                    vtDirfGlo(I, 21) = 0
                End If
                If vtDirfGlo(I, 22) < 0 Then
                    vtDirfGlo(I, 22) = 0
                End If
                If vtDirfGlo(I, 23) < 0 Then
                    vtDirfGlo(I, 23) = 0
                End If
                If vtDirfGlo(I, 24) < 0 Then
                    vtDirfGlo(I, 24) = 0
                End If
                If vtDirfGlo(I, 25) < 0 Then
                    vtDirfGlo(I, 25) = 0
                End If
                If vtDirfGlo(I, 26) < 0 Then
                    vtDirfGlo(I, 26) = 0
                End If
                If vtDirfGlo(I, 27) < 0 Then
                    vtDirfGlo(I, 27) = 0
                End If
                If vtDirfGlo(I, 28) < 0 Then
                    vtDirfGlo(I, 28) = 0
                End If
                If vtDirfGlo(I, 29) < 0 Then
                    vtDirfGlo(I, 29) = 0
                End If
                If vtDirfGlo(I, 30) < 0 Then
                    vtDirfGlo(I, 30) = 0
                End If
                If vtDirfGlo(I, 31) < 0 Then
                    vtDirfGlo(I, 31) = 0
                End If
                If vtDirfGlo(I, 32) < 0 Then
                    vtDirfGlo(I, 32) = 0
                End If
                If vtDirfGlo(I, 33) < 0 Then
                    vtDirfGlo(I, 33) = 0
                End If
                If vtDirfGlo(I, 34) < 0 Then
                    vtDirfGlo(I, 34) = 0
                End If
                If vtDirfGlo(I, 35) < 0 Then
                    vtDirfGlo(I, 35) = 0
                End If
                If vtDirfGlo(I, 36) < 0 Then
                    vtDirfGlo(I, 36) = 0
                End If
                If vtDirfGlo(I, 37) < 0 Then
                    vtDirfGlo(I, 37) = 0
                End If
                If vtDirfGlo(I, 38) < 0 Then
                    vtDirfGlo(I, 38) = 0
                End If
                If vtDirfGlo(I, 39) < 0 Then
                    vtDirfGlo(I, 39) = 0
                End If
                If vtDirfGlo(I, 40) < 0 Then
                    vtDirfGlo(I, 40) = 0
                End If
            Next
        Else
            ' For all other customers, a month whose column 1 is zero or negative loses all of
            ' columns 1 to 7. For example, column 1 = -20 with column 3 = 40 leaves both at 0. A
            ' positive column 1 keeps columns 2 to 7 even when they are negative.
            For I = 1 To 13
                If vtDirfGlo(I, 1) <= 0 Then
                    vtDirfGlo(I, 1) = 0
                    vtDirfGlo(I, 2) = 0
                    vtDirfGlo(I, 3) = 0
                    vtDirfGlo(I, 4) = 0
                    vtDirfGlo(I, 5) = 0
                    vtDirfGlo(I, 6) = 0
                    vtDirfGlo(I, 7) = 0
                    ' Columns 11, 14 and 16 are cleared only when column 1 and column 11 are both
                    ' non-positive; otherwise negatives there are kept.
                    If vtDirfGlo(I, 11) <= 0 Then
                        vtDirfGlo(I, 11) = 0
                        vtDirfGlo(I, 14) = 0
                        vtDirfGlo(I, 16) = 0
                    End If
                End If
                If vtDirfGlo(I, 21) < 0 Then
                    vtDirfGlo(I, 21) = 0
                End If
                If vtDirfGlo(I, 22) < 0 Then
                    vtDirfGlo(I, 22) = 0
                End If
                If vtDirfGlo(I, 23) < 0 Then
                    vtDirfGlo(I, 23) = 0
                End If
                If vtDirfGlo(I, 24) < 0 Then
                    vtDirfGlo(I, 24) = 0
                End If
                If vtDirfGlo(I, 25) < 0 Then
                    vtDirfGlo(I, 25) = 0
                End If
                If vtDirfGlo(I, 26) < 0 Then
                    vtDirfGlo(I, 26) = 0
                End If
                If vtDirfGlo(I, 27) < 0 Then
                    vtDirfGlo(I, 27) = 0
                End If
                If vtDirfGlo(I, 28) < 0 Then
                    vtDirfGlo(I, 28) = 0
                End If
                If vtDirfGlo(I, 29) < 0 Then
                    vtDirfGlo(I, 29) = 0
                End If
                If vtDirfGlo(I, 30) < 0 Then
                    vtDirfGlo(I, 30) = 0
                End If
                If vtDirfGlo(I, 31) < 0 Then
                    vtDirfGlo(I, 31) = 0
                End If
                If vtDirfGlo(I, 32) < 0 Then
                    vtDirfGlo(I, 32) = 0
                End If
                If vtDirfGlo(I, 33) < 0 Then
                    vtDirfGlo(I, 33) = 0
                End If
                If vtDirfGlo(I, 34) < 0 Then
                    vtDirfGlo(I, 34) = 0
                End If
                If vtDirfGlo(I, 35) < 0 Then
                    vtDirfGlo(I, 35) = 0
                End If
                If vtDirfGlo(I, 36) < 0 Then
                    vtDirfGlo(I, 36) = 0
                End If
                If vtDirfGlo(I, 37) < 0 Then
                    vtDirfGlo(I, 37) = 0
                End If
                If vtDirfGlo(I, 38) < 0 Then
                    vtDirfGlo(I, 38) = 0
                End If
                If vtDirfGlo(I, 39) < 0 Then
                    vtDirfGlo(I, 39) = 0
                End If
                If vtDirfGlo(I, 40) < 0 Then
                    vtDirfGlo(I, 40) = 0
                End If
            Next
        End If
        ' Row 14 accumulates the month sums for columns 1 to 7 and 21 to 40; columns 11, 14 and 16
        ' are not added into row 14 here. After a new group is seeded, row 14 starts from zero
        ' because that step clears all of vtDirfGlo.
        For I = 1 To 13
            For J = 1 To 7
                vtDirfGlo(14, J) = vtDirfGlo(14, J) + vtDirfGlo(I, J)
            Next
            vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(I, 21)
            vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(I, 22)
            vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(I, 23)
            vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(I, 24)
            vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(I, 25)
            vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(I, 26)
            vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(I, 27)
            vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(I, 28)
            vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(I, 29)
            vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(I, 30)
            vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(I, 31)
            vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(I, 32)
            vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(I, 33)
            vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(I, 34)
            vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(I, 35)
            vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(I, 36)
            vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(I, 37)
            vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(I, 38)
            vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(I, 39)
            vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(I, 40)
        Next
        ' Each of columns 22, 26, 27 and 28 whose annual total is below txValAnualMinimo is wiped
        ' in all 14 rows. For example, a minimum of 6000 and a column 22 total of 5999.99 clears
        ' column 22 entirely. CDbl throws on non-numeric text, which ends in the error handler.
        If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
            For J = 1 To 14
                vtDirfGlo(J, 22) = 0
            Next
        End If
        If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
            For J = 1 To 14
                vtDirfGlo(J, 26) = 0
            Next
        End If
        If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
            For J = 1 To 14
                vtDirfGlo(J, 27) = 0
            Next
        End If
        If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
            For J = 1 To 14
                vtDirfGlo(J, 28) = 0
            Next
        End If
        ' The exempt total is the sum of row 14 columns 21 to 40. It is read after the
        ' minimum-value wipe, so wiped columns no longer count.
        TotRendIsentos = 0
        For J = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, J + 20)
        Next
        For J = 1 To 10
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, J + 30)
        Next
        ' The decision uses the previous group's retention code. Each branch jumps to Grava to
        ' write, or to Zera to drop the group and start the next one.
        If codRetAnt = "0561" Then
            If vtDirfGlo(14, 3) > 0 Then
                GoTo Grava
            ElseIf chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                ' Without the suspended-demand option, reaching txValAnualMinimo in column 1
                ' writes. For example, a minimum of 6000 and a total of 6000 writes, because the
                ' test is >=.
                If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
                    GoTo Grava
                ElseIf chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
                    ' With the abono option, a group below the minimum is dropped when it has no
                    ' exempt amounts or when they do not exceed column 23. For example, exempt 800
                    ' with column 23 = 800 drops the group, while 900 writes it.
                    If (TotRendIsentos = 0) Or (TotRendIsentos <= vtDirfGlo(14, 23)) Then
                        GoTo Zera
                    Else
                        GoTo Grava
                    End If
                ElseIf (TotRendIsentos = 0) Then
                    GoTo Zera
                Else
                    GoTo Grava
                End If
            Else
                ' With the suspended-demand option, column 1 plus column 11 is compared with the
                ' minimum; below it, the group is written only if column 11 is positive.
                If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then
                    GoTo Grava
                ElseIf vtDirfGlo(14, 11) <= 0 Then
                    GoTo Zera
                Else
                    GoTo Grava
                End If
            End If
        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
            ' For these two codes the threshold is txVal and the comparisons are strict, so a
            ' column 1 total equal to txVal does not write on its own; there is no abono branch.
            If vtDirfGlo(14, 3) > 0 Then
                GoTo Grava
            ElseIf chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
                    GoTo Grava
                ElseIf (TotRendIsentos = 0) Then
                    GoTo Zera
                Else
                    GoTo Grava
                End If
            Else
                If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then
                    GoTo Grava
                ElseIf vtDirfGlo(14, 11) <= 0 Then
                    GoTo Zera
                Else
                    GoTo Grava
                End If
            End If
        ElseIf vtDirfGlo(14, 3) > 0 Then
            ' Any other code writes when column 3 or column 1 has a positive total, or when the
            ' exempt total is not zero.
            GoTo Grava
        ElseIf vtDirfGlo(14, 1) > 0 Then
            GoTo Grava
        ElseIf (TotRendIsentos = 0) Then
            GoTo Zera
        Else
            GoTo Grava
        End If
Grava:
        'TutorIR2010.30.3199.10151 - Início
        'TutorIR2010.30.3199.10157 - Início
        If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbChecked Then
            ' With the suspended-demand option, every month row of columns 1 to 7 and 21 to 40 is
            ' cleared before writing. Row 14 and columns 11, 14 and 16 keep their values for
            ' fGravaRegDirf.
            For I = 1 To 13
                vtDirfGlo(I, 1) = 0
                vtDirfGlo(I, 2) = 0
                vtDirfGlo(I, 3) = 0
                vtDirfGlo(I, 4) = 0
                vtDirfGlo(I, 5) = 0
                vtDirfGlo(I, 6) = 0
                vtDirfGlo(I, 7) = 0
                vtDirfGlo(I, 21) = 0
                vtDirfGlo(I, 22) = 0
                vtDirfGlo(I, 23) = 0
                vtDirfGlo(I, 24) = 0
                vtDirfGlo(I, 25) = 0
                vtDirfGlo(I, 26) = 0
                vtDirfGlo(I, 27) = 0
                vtDirfGlo(I, 28) = 0
                vtDirfGlo(I, 29) = 0
                vtDirfGlo(I, 30) = 0
                vtDirfGlo(I, 31) = 0
                vtDirfGlo(I, 32) = 0
                vtDirfGlo(I, 33) = 0
                vtDirfGlo(I, 34) = 0
                vtDirfGlo(I, 35) = 0
                vtDirfGlo(I, 36) = 0
                vtDirfGlo(I, 37) = 0
                vtDirfGlo(I, 38) = 0
                vtDirfGlo(I, 39) = 0
                vtDirfGlo(I, 40) = 0
            Next
        End If
        'TutorIR2010.30.3199.10151 - Fim
        'TutorIR2010.30.3199.10157 - Fim
        If identifAnt <> "" Then
            ' Groups with an empty identifier pass the checks but are never written. All 14 by 40
            ' cells of vtDirfAux are cleared before each write.
            For I = 1 To 14
                For J = 1 To 40
                    vtDirfAux(I, J) = 0
                Next
            Next
            ' A failed write returns -1 at once and leaves the Ant fields, vtDirfGlo and vtDirf
            ' untouched, so the current record is not taken in. After a successful write, DoEvents
            ' lets the form process pending messages.
            If Not fGravaRegDirf(pTpPess) Then
                fGrvDirfExt = -1
                Exit Function
            Else
                VBLibrary.VB6Methods.DoEvents6()
            End If
        End If
Zera:
        ' pPtGrv = 1 is the final flush: no current record is taken in, and vtDirfGlo and the Ant
        ' fields keep the closed group's values.
        If pPtGrv = 1 Then Exit Function
        ' The current record's values become the key that the next call compares against.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        ' The external beneficiary code doubles as the registration shown in error messages.
        matrExtAnt = codPesAnt
        ' The identifier is re-read with the same null and blank rules as above, because
        ' identifAtu is not set in this call when pPtGrv is not 0.
        If pTpPess = 1 Then
            If IsDBNull(dsethea.Fields("behCPF").Value) Then
                identifAnt = ""
            ElseIf Trim(dsethea.Fields("behCPF").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If
        Else
            If IsDBNull(dsethea.Fields("behCGC").Value) Then
                identifAnt = ""
            ElseIf Trim(dsethea.Fields("behCGC").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If
        End If
        identifAtu = identifAnt
        ' The accumulator is fully cleared, including row 14 and columns 8 to 20, and then seeded
        ' with the current record. Unlike merging, columns 4 and 34 are copied as they are.
        For I = 1 To 14
            For J = 1 To 40
                vtDirfGlo(I, J) = 0
            Next
        Next
        For I = 1 To 13
            For J = 1 To 7
                vtDirfGlo(I, J) = vtDirfGlo(I, J) + vtDirf(I, J)
            Next
            For J = 21 To 30
                vtDirfGlo(I, J) = vtDirfGlo(I, J) + vtDirf(I, J)
            Next
            For J = 31 To 40
                vtDirfGlo(I, J) = vtDirfGlo(I, J) + vtDirf(I, J)
            Next
            vtDirf(I, 1) = 0
            vtDirf(I, 2) = 0
            vtDirf(I, 3) = 0
            vtDirf(I, 4) = 0
            vtDirf(I, 5) = 0
            vtDirf(I, 6) = 0
            vtDirf(I, 7) = 0
            vtDirf(I, 21) = 0
            vtDirf(I, 22) = 0
            vtDirf(I, 23) = 0
            vtDirf(I, 24) = 0
            vtDirf(I, 25) = 0
            vtDirf(I, 26) = 0
            vtDirf(I, 27) = 0
            vtDirf(I, 28) = 0
            vtDirf(I, 29) = 0
            vtDirf(I, 30) = 0
            vtDirf(I, 31) = 0
            vtDirf(I, 32) = 0
            vtDirf(I, 33) = 0
            vtDirf(I, 34) = 0
            vtDirf(I, 35) = 0
            vtDirf(I, 36) = 0
            vtDirf(I, 37) = 0
            vtDirf(I, 38) = 0
            vtDirf(I, 39) = 0
            vtDirf(I, 40) = 0
        Next
        RendSal = 0
        RendFer = 0
        RendPL = 0
        ' Both the merge path and this path return 0.
        Exit Function
Trata_erro:
        ' CR_TrataErros receives the error with identifAnt, matrExtAnt and Erl(). A result of 4
        ' retries the failing statement, 5 continues after it, and anything else returns -1.
        c_DirfExt = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt & "Lin.: " & Erl())
        Select Case c_DirfExt
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGrvDirfExt = -1
        Resume Saida
Saida:
    End Function
#End Region
    ''' <summary>
    ''' Only the SAI key is acted on, by unloading the form; other keys fall through with no effect.
    ''' Errors are shown through CR_ExibeErros and are not retried.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo Trata_erro
        Dim NomeBotao As String
        NomeBotao = button.Key
        Select Case NomeBotao
            Case "SAI"
                VBLibrary.VB6Methods.Unload6(Me)
                Exit Sub
        End Select
        Exit Sub
Trata_erro:
        Dim C_CRTBAR18 As Short
        C_CRTBAR18 = CR77Lib.oErr.CR_ExibeErros(Err().Number, Err().Description, 16, "Operação", 0)
        Exit Sub
    End Sub

    Private Sub Form_Activate() Handles Me.Activate
        ' Runs on every activation. Mask 6 from the global set is read into CPFMask and CPFFormat,
        ' and a positive result shows message 32. The format is applied to txeCPF even in that
        ' case.
        If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            CR77Lib.oErr.CR_Msg(32, 16, "Crítica")
        End If
        txeCPF.Format = CPFFormat
    End Sub
#End Region
End Class
