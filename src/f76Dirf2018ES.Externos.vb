' Accumulates amounts per beneficiary and writes one record for each run of consecutive rows of
' the dsethea recordset; the file also holds two form event handlers. fGrvDirfExt is called for
' each row with pPtGrv = 0, with vtDirf holding that row's amounts, and once more with pPtGrv = 1
' to flush the last group. A row with the same branch, retention code and identifier as the
' previous group is folded into vtDirfGlo. Any change closes the previous group: its amounts are
' clamped, totalled and checked against thresholds, and may be passed to fGravaRegDirf. The
' current row then starts a new group. The *Ant fields, vtDirf, vtDirfGlo and the Rend* totals are
' form state shared across these calls.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Dirf2018ES
  Inherits VBLibrary.VB6Form

  ''' <summary>
  ''' Returns 0 when a row was merged or a group was handled, and -1 when fGravaRegDirf fails or the
  ''' error handler aborts. With pPtGrv = 1 it leaves after the write step without setting the
  ''' result, so the Short default 0 is returned. pTpPess = 1 takes the identifier from behCPF; any
  ''' other value takes it from behCGC. Rows 1 to 13 of the arrays are summed into row 14.
  ''' </summary>
  Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short

    On Error GoTo L3

    'Function para gravação dos dados e registros da DIRF Extemporânea

    Dim i, j As Short

    ' Only pPtGrv = 0 may merge; any other value always closes the current group without reading a
    ' new row into it.
    If pPtGrv = 0 Then

      'Antes de processar o próximo colaborador verifica se
      'é a mesma filial e CPF
      'Se sim, agrupa o trabalho do colaborador anterior no trabalho do colaborador
      'atual

      'filial
      If opRegRec(0).Value Then
        ' With opRegRec(0) set, the raw behNroFilial is the branch key; otherwise vtRegRec maps
        ' it, so several raw branches can map to the same key.
        filialAtu = dsethea.Fields("behNroFilial").Value
      Else
        filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
      End If

      'codigo ou CPF do beneficiario
      If pTpPess = 1 Then
        ' Null and blank identifiers both become "", so consecutive rows without an identifier in
        ' the same branch and retention code compare equal and are merged.
        If IsDBNull(dsethea.Fields("behCPF").Value) Then
          identifAtu = ""
        Else
          If Trim(dsethea.Fields("behCPF").Value) = "" Then
            identifAtu = ""
          Else
            identifAtu = dsethea.Fields("behCPF").Value
          End If
        End If

      Else
        If IsDBNull(dsethea.Fields("behCGC").Value) Then
          identifAtu = ""
        Else
          If Trim(dsethea.Fields("behCGC").Value) = "" Then
            identifAtu = ""
          Else
            identifAtu = dsethea.Fields("behCGC").Value
          End If
        End If

      End If

      ' All three keys must match the group held in filialAnt, codRetAnt and identifAnt, so only
      ' adjacent rows merge and the caller's row order decides the grouping.
      If filialAtu = filialAnt Then
        If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
          If identifAtu = identifAnt Then

            'Agrupando o trabalho do colaborador anterior com o atual
            For i = 1 To 13
              For j = 1 To 7
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
              Next
              For j = 21 To 30
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
              Next
              For j = 31 To 40
                vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
              Next
              ' Column 4 is summed above and then replaced by the current row's value when that is
              ' positive, so 100 followed by 150 leaves 150, not 250.
              If vtDirf(i, 4) > 0 Then vtDirfGlo(i, 4) = vtDirf(i, 4)
              vtDirf(i, 4) = 0
              ' Column 34 follows the same replacement rule, but only when column 31 of the
              ' current row is also positive.
              If vtDirf(i, 31) > 0 And vtDirf(i, 34) > 0 Then vtDirfGlo(i, 34) = vtDirf(i, 34)
              vtDirf(i, 34) = 0

              ' Clearing vtDirf after folding it in keeps the next row from adding the same
              ' amounts twice; columns 8 to 20 are left as they are.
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
              Next

            Next
            ' The Rend* totals restart for the next row, and the function leaves through L2
            ' without writing.
            RendSal = 0
            RendFer = 0
            RendPL = 0
            fGrvDirfExt = 0
            GoTo L2

          End If
        End If
      End If
    End If


    ' From here the previous group is closed out, and vtDirfGlo still holds its merged amounts.
    mesAntSalDD = 0
    mesAntFerDD = 0
    mesAntPLDD = 0

    'Varre o vtDirfGlo antes de gravar qualquer informe para zerar valores negativos
    If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then

      ' For the two CustomID values above, each negative cell is raised to 0 on its own, including
      ' columns 11, 14 and 16.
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


      Next

    Else

      For i = 1 To 13

        ' Otherwise a non-positive column 1 wipes columns 1 to 7 of that row, and wipes columns
        ' 11, 14 and 16 only when column 11 is also non-positive. For example, column 1 = -50 with
        ' column 2 = 30 clears both, while column 1 = 10 keeps a negative column 2.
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

        ' Columns 21 to 40 are clamped cell by cell, the same way in both branches.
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

      Next


    End If
    'totalizando
    For i = 1 To 13
      ' Row 14 is only added to here. It starts at zero because the group preparation below clears
      ' all 14 rows, so totals never carry over between groups. Columns 14 and 16 get no total.
      For j = 1 To 7
        vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(i, j)
      Next
      vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(i, 11)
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

    Next

    'Esta rotina zera os valores que estão abaixo do valor minimo indicado

    If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
      ' A column whose row 14 total is below txValAnualMinimo is cleared in every row, including
      ' the total. With a minimum of 6000, column 22 totalling 4000 is dropped entirely, while
      ' column 26 at 7000 stays. Columns 22, 26 and 27 are always checked; column 28 is checked
      ' only when chkTratamOutrRendIsentos is ticked.
      For j = 1 To 14
        vtDirfGlo(j, 22) = 0
      Next
    End If
    If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
      For j = 1 To 14
        vtDirfGlo(j, 26) = 0
      Next
    End If
    If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
      For j = 1 To 14
        vtDirfGlo(j, 27) = 0
      Next
    End If
    If chkTratamOutrRendIsentos.Value = 1 Then
      If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
        For j = 1 To 14
          vtDirfGlo(j, 28) = 0
        Next
      End If
    End If

    'calcula total rendimentos isentos

    TotRendIsentos = 0
    ' TotRendIsentos sums row 14 columns 21 to 40 after the minimum check, so columns cleared
    ' above no longer count toward it.
    For j = 1 To 10
      TotRendIsentos = TotRendIsentos + vtDirfGlo(14, (j + 20))
    Next
    For j = 1 To 10
      TotRendIsentos = TotRendIsentos + vtDirfGlo(14, (j + 30))
    Next

    ' The retention code decides whether the group is written. Jumping to L0 writes it; falling
    ' through to L1 skips the write but still prepares the next group.
    If codRetAnt = "0561" Then

      ' A positive column 3 total writes the group whatever the other amounts are.
      If vtDirfGlo(14, 3) > 0 Then
        GoTo L0
      End If

      If chkExigSusp.Value = 0 Then
        'Não exige suspensão

        'total rendimentos tributáveis PF
        If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
          GoTo L0
        Else
          ' Take a minimum of 6000, a column 1 total of 5000, TotRendIsentos of 1200 and a column
          ' 23 total of 1200. With chkTratamAbono ticked, 1200 is not greater than 1200, so the
          ' group is skipped. Unticked, the nonzero TotRendIsentos writes it.
          If chkTratamAbono.Value = 1 Then
            If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
              GoTo L0
            End If
          Else
            If TotRendIsentos <> 0 Then
              GoTo L0
            End If
          End If
        End If

      Else
        'Exige suspensão

        If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then

          ' With chkExigSusp ticked, columns 1 and 11 together are compared with the minimum, and
          ' any positive column 11 total also writes the group on its own.
          GoTo L0

        End If

        If vtDirfGlo(14, 11) > 0 Then
          GoTo L0
        End If

      End If

    ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then

      If vtDirfGlo(14, 3) > 0 Then
        GoTo L0
      End If

      ' Codes 0588 and 3208 compare against txVal instead of txValAnualMinimo, use a strict
      ' greater-than, and have no chkTratamAbono case.
      If chkExigSusp.Value = 0 Then
        'Não exige suspensão
        'total rendimentos tributáveis PF
        If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
          GoTo L0
        Else
          If TotRendIsentos <> 0 Then
            GoTo L0
          End If
        End If

      Else
        'Exige suspensão
        If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then
          GoTo L0
        End If

        If vtDirfGlo(14, 11) > 0 Then
          GoTo L0
        End If

      End If

    Else

      ' Any other retention code is written as soon as the column 3 or column 1 total is positive
      ' or TotRendIsentos is nonzero; no minimum applies.
      If vtDirfGlo(14, 3) > 0 Then GoTo L0
      If vtDirfGlo(14, 1) > 0 Then GoTo L0
      If TotRendIsentos <> 0 Then
        GoTo L0
      End If

    End If

    GoTo L1

L0:

    ' With chkExigSusp ticked, rows 1 to 13 of columns 1 to 7 and 21 to 40 are cleared first. Of
    ' those columns, only the row 14 totals are left in vtDirfGlo when fGravaRegDirf runs.
    If chkExigSusp.Value = 1 Then
      'inicializa o array de trabalho com 0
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
          vtDirf(i, j) = 0
        Next

      Next
    End If

    ' A group whose identifier is "" is never written, though it still goes through the checks
    ' above.
    If identifAnt = "" Then
    Else
      'Zera Vetor que recebe DIRF
      For i = 1 To 14
        For j = 1 To 260
          vtDirfAux(i, j) = 0
        Next
      Next

      If fGravaRegDirf(pTpPess) = False Then
        VBLibrary.VB6Methods.MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.Critical, "Erro Geração DIRF")
        fGrvDirfExt = -1
        Exit Function
      End If

      VBLibrary.VB6Methods.DoEvents6()

    End If

L1:

    ' The flush call ends here: no recordset field is read, and vtDirfGlo keeps the group just
    ' handled.
    If pPtGrv = 1 Then
      Exit Function
    End If

    'Preparar para o próximo colaborador
    'Obtem dados (prepara o próximo colaborador)
    filialAnt = filialAtu
    ' The current row's fields become the new group key, and identifAnt is derived with the same
    ' null and blank rules as identifAtu.
    codRetAnt = dsethea.Fields("behCodRetencao").Value
    codPesAnt = dsethea.Fields("behCodBenefExt").Value
    nomeAnt = dsethea.Fields("behNomeBenef").Value
    matrExtAnt = codPesAnt
    'codigo ou CPF do beneficiario
    If pTpPess = 1 Then
      If IsDBNull(dsethea.Fields("behCPF").Value) Then
        identifAnt = ""
      Else
        If Trim(dsethea.Fields("behCPF").Value) = "" Then
          identifAnt = ""
        Else
          identifAnt = dsethea.Fields("behCPF").Value
        End If
      End If

    Else
      If IsDBNull(dsethea.Fields("behCGC").Value) Then
        identifAnt = ""
      Else
        If Trim(dsethea.Fields("behCGC").Value) = "" Then
          identifAnt = ""
        Else
          identifAnt = dsethea.Fields("behCGC").Value
        End If
      End If

    End If
    identifAtu = identifAnt

    'inicializa o array de trabalho com 0
    For i = 1 To 14
      For j = 1 To 260
        vtDirfGlo(i, j) = 0
      Next
    Next

    'joga para o vetor gravador e inicializa o vetor de trabalho

    For i = 1 To 13
      ' The current row's vtDirf becomes the first member of the new group and is then cleared.
      ' This matches the merge path, except that columns 4 and 34 are plain copies here because
      ' vtDirfGlo starts at zero.
      For j = 1 To 7
        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
      Next
      For j = 21 To 30
        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
      Next
      For j = 31 To 40
        vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
      Next

      'inicializa o array de trabalho com 0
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
      Next
    Next


    ' Returning 0 here means the previous group was handled and a new one has started.
    RendSal = 0
    RendFer = 0
    RendPL = 0
    fGrvDirfExt = 0

L2:
    Exit Function

L3:
    '**********************************************************************
    '* ROTINA TRATADORA DE ERRO: disp. conf. o tipo, evento de erro e seu *
    '* erro. EVENTOS DE RECUPERAÇÃO POSSIVEIS: 4=Resume;5=Resume Next;    *
    '* 0,1=Aborta rotina (este ultimo = sem notificação ao usuario).     *
    '**********************************************************************

    Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Identificador: " & identifAnt & " Matr.: " & matrExtAnt)
      ' Any code other than 4 or 5 from CR_TrataErros sets -1 and resumes at L2, which clears the
      ' error state before the function exits.
      Case 4
        Resume 'reprocessa linha que causou erro

      Case 5
        Resume Next 'retoma execução da linha seguinte a que causou o erro

    End Select

    '* sendo a opção de erro default aborta a rotina *
    fGrvDirfExt = -1
    Resume L2

    '* Fim da rotina tratadora de erro *

  End Function

  ''' <summary>
  ''' Only the button whose Key is SAI acts, and it unloads the form; any other key does nothing.
  ''' Errors raised here are shown through CR_ExibeErros instead of propagating.
  ''' </summary>
  Private Sub CRTBAR1_Clicado(ByVal Button As Object) Handles CRTBAR1.Clicado
    'Rotina Disparada para cada botao pressionado na toolbar
    On Error GoTo L0

    If Button.Key = "SAI" Then
      VBLibrary.VB6Methods.Unload6(Me)
    End If

    Exit Sub

L0:
    CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)

  End Sub

  ''' <summary>
  ''' Runs on every activation. The CPF edit mask is fetched into CPFMask and CPFFormat, a positive
  ''' result shows message 32, and txeCPF.Format is still set to CPFFormat in that case.
  ''' </summary>
  Private Sub Form_Activate() Handles Me.Activate
    If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
      CR77Lib.oErr.CR_Msg(32, 16, "Crítica")
    End If

    txeCPF.Format = CPFFormat

  End Sub

End Class
