' Groups payroll header rows by branch, retention code and person identifier, and for each group
' keeps a 14×40 table of amounts: rows 1–12 are months, row 13 is a separate period, and row 14
' holds the totals. The caller passes one row at a time from dsetHea, after vtDirf has been filled
' with that row's amounts. While the key stays the same, those amounts are folded into vtDirfGlo.
' When the key changes, or a final call is made with pPtGrv = 1, the finished group is cleaned,
' totalled and tested against the form's thresholds. Groups that pass are handed to fGravaRegDirf,
' and then the current row opens a new group.
Partial Class f76Dirf2014ES
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' pPtGrv = 0 is a normal row and 1 is the final flush. pTpPess = 1 reads the identifier from
	''' pfiCPFNumeroDigito and any other value reads pjuCGCCompleto. The result is False (0) when
	''' processing can go on, and True (nonzero) when fGravaRegDirf fails or a runtime error occurs.
	''' </summary>
	Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
    ' Any runtime error jumps to TrataErro, which reports it and makes the function return True.
    On Error GoTo TrataErro
    Dim I As Short
    Dim j As Short
    Dim Lin As Short
    
    ' Only a normal row (pPtGrv = 0) is compared with the stored key; any other value goes
    ' straight to closing the current group.
    If pPtGrv = 0 Then
      ' With the first option selected, the branch number is used as it is; otherwise it is mapped
      ' through vtRegRec. This lets several branches fall into one group.
      If opRegRec(0).Value = True Then
        filialAtu = dsetHea.Fields("fihNroFilial").Value
      Else
        filialAtu = vtRegRec(dsetHea.Fields("fihNroFilial").Value)
      End If
      ' A null or blank identifier becomes "", so blank-identifier rows share a key and compare
      ' equal to one another.
      If pTpPess = 1 Then
        If IsDBNull(dsetHea.Fields("pfiCPFNumeroDigito").Value) Then
          identifAtu = ""
        ElseIf Trim(dsetHea.Fields("pfiCPFNumeroDigito").Value) = "" Then
          identifAtu = ""
        Else
          identifAtu = dsetHea.Fields("pfiCPFNumeroDigito").Value
        End If
      Else
        If IsDBNull(dsetHea.Fields("pjuCGCCompleto").Value) Then
          identifAtu = ""
        ElseIf Trim(dsetHea.Fields("pjuCGCCompleto").Value) = "" Then
          identifAtu = ""
        Else
          identifAtu = dsetHea.Fields("pjuCGCCompleto").Value
        End If
      End If
      ' All three parts of the key must match for the row to join the open group. A change in any
      ' one of them, for example the retention code, closes the group below.
      If filialAtu = filialAnt AndAlso dsetHea.Fields("tppCodRetencao").Value = codRetAnt AndAlso identifAtu = identifAnt Then
    
        'grava o DIRF
        For I = 1 To 13
          ' Column 4 is left out of these straight sums because the month rules below decide
          ' whether it is added, overwritten or skipped.
          For Lin = 1 To 3
            vtDirfGlo(I, Lin) = vtDirfGlo(I, Lin) + vtDirf(I, Lin)
          Next Lin
          For Lin = 5 To 7
            vtDirfGlo(I, Lin) = vtDirfGlo(I, Lin) + vtDirf(I, Lin)
          Next Lin
          vtDirfGlo(I, 11) = vtDirfGlo(I, 11) + vtDirf(I, 11)
          vtDirfGlo(I, 16) = vtDirfGlo(I, 16) + vtDirf(I, 16)
          For Lin = 21 To 30
            vtDirfGlo(I, Lin) = vtDirfGlo(I, Lin) + vtDirf(I, Lin)
          Next Lin
          For Lin = 31 To 40
            vtDirfGlo(I, Lin) = vtDirfGlo(I, Lin) + vtDirf(I, Lin)
          Next Lin
          ' Rows 1–12 use the per-month rules for column 4; row 13 only overwrites column 4.
          If I < 13 Then
            'trata IRRF normal
            If vtDirf(I, 1) > 0 And RendSal > 0 And vtDirf(I, 4) > 0 Then
              ' Column 4 is added at most once per payment month for each income kind whose
              ' accumulator is positive. Example: two salary rows paid in March, each with column
              ' 4 = 100. The first adds 100 and sets mesAntSal = 3; the second finds the same
              ' month and adds nothing, so column 4 stays at 100.
              If Month(dsetHea.Fields("fihDataPagto").Value) <> mesAntSal Then
                vtDirfGlo(I, 4) = vtDirfGlo(I, 4) + vtDirf(I, 4)
                mesAntSal = Month(dsetHea.Fields("fihDataPagto").Value)
              End If
            End If
            If vtDirf(I, 1) > 0 And RendFer > 0 And vtDirf(I, 4) > 0 Then
              If Month(dsetHea.Fields("fihDataPagto").Value) <> mesAntFer Then
                vtDirfGlo(I, 4) = vtDirfGlo(I, 4) + vtDirf(I, 4)
                mesAntFer = Month(dsetHea.Fields("fihDataPagto").Value)
              End If
            End If
            If vtDirf(I, 1) > 0 And RendPL > 0 And vtDirf(I, 4) > 0 Then
              If Month(dsetHea.Fields("fihDataPagto").Value) <> mesAntPL Then
                vtDirfGlo(I, 4) = vtDirfGlo(I, 4) + vtDirf(I, 4)
                mesAntPL = Month(dsetHea.Fields("fihDataPagto").Value)
              End If
            End If
            ' When no income kind was flagged, the row's column 4 replaces the group value instead
            ' of adding to it.
            If vtDirf(I, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
              vtDirfGlo(I, 4) = vtDirf(I, 4)
            End If
            
            'trata 13 com IRRF junto
            If vtDirf(I, 11) > 0 And vtDirf(I, 4) > 0 Then
             vtDirfGlo(I, 14) = vtDirfGlo(I, 14) + vtDirf(I, 4)
            End If
            'trata DESPJUD
            If vtDirf(I, 31) > 0 And vtDirf(I, 34) > 0 Then
              vtDirfGlo(I, 34) = vtDirf(I, 34)
            End If
          Else
            'trata 13
            If vtDirf(I, 4) > 0 Then
             vtDirfGlo(I, 4) = vtDirf(I, 4)
            End If
          End If
          ' vtDirf is cleared once it has been folded in, so the next call works only with amounts
          ' loaded after this point.
          vtDirf(I, 1) = 0: vtDirf(I, 2) = 0: vtDirf(I, 3) = 0: vtDirf(I, 4) = 0: vtDirf(I, 5) = 0: vtDirf(I, 6) = 0: vtDirf(I, 7) = 0
          vtDirf(I, 11) = 0: vtDirf(I, 14) = 0: vtDirf(I, 16) = 0
          vtDirf(I, 21) = 0: vtDirf(I, 22) = 0: vtDirf(I, 23) = 0: vtDirf(I, 24) = 0: vtDirf(I, 25) = 0: vtDirf(I, 26) = 0: vtDirf(I, 27) = 0: vtDirf(I, 28) = 0: vtDirf(I, 29) = 0: vtDirf(I, 30) = 0
          vtDirf(I, 31) = 0: vtDirf(I, 32) = 0: vtDirf(I, 33) = 0: vtDirf(I, 34) = 0: vtDirf(I, 35) = 0: vtDirf(I, 36) = 0: vtDirf(I, 37) = 0: vtDirf(I, 38) = 0: vtDirf(I, 39) = 0: vtDirf(I, 40) = 0
        Next I

        ' Both deduction kinds are summed by payment month; that month (1–12) is the column index
        ' into vtDedINSS.
        vtDedINSS(1, Month(dsetHea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsetHea.Fields("fihDataPagto").Value)) + DedTotINSS
        vtDedINSS(2, Month(dsetHea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsetHea.Fields("fihDataPagto").Value)) + DedParcINSS
        DedTotINSS = 0: DedParcINSS = 0
          
        'zera acumuladores do Colaborador
        RendSal = 0: RendFer = 0: RendPL = 0
        
        ' The group stays open and nothing is written yet.
        Return False
      End If
    End If
    
    ' For each month, row 1 of vtDedINSS goes into column 5 when it is not negative; otherwise row
    ' 2 is used. Example: month 4 with row 1 = -50 and row 2 = 30 adds 30 to column 5.
    For I = 1 To 12
      If vtDedINSS(1, I) >= 0 Then
        'comum
        vtDirfGlo(I, 5) = vtDirfGlo(I, 5) + vtDedINSS(1, I)
      Else
        'devolução
        vtDirfGlo(I, 5) = vtDirfGlo(I, 5) + vtDedINSS(2, I)
      End If
    Next I
    
    ' Clearing vtDedINSS here means the deductions of the next group do not mix with this one.
    For I = 1 To 12
      vtDedINSS(1, I) = 0
      vtDedINSS(2, I) = 0
    Next I

    'acerta meses auxiliares e volores de descontos de adiantamentos (com e sem 13o)
    mesAntSal = 0: mesAntFer = 0: mesAntPL = 0
    ' Together with the line above, resetting the month trackers lets the first row of the next
    ' group add its column 4 again.
    mesAntSalDD = 0: mesAntFerDD = 0: mesAntPLDD = 0: mes13SalDD = 0
    
    'deduz os adiantamentos em caso de 13o com IRRF junto
    For I = 1 To 13
      ' Column 11 is taken off column 6, with zero as the floor. Example: column 6 = 500 and
      ' column 11 = 700 gives -200, which becomes 0.
      If vtDirfGlo(I, 16) > 0 And vtDirfGlo(I, 11) > 0 Then
        'dedução da 1a. parte
        vtDirfGlo(I, 6) = vtDirfGlo(I, 6) - vtDirfGlo(I, 11)
        If vtDirfGlo(I, 6) < 0 Then vtDirfGlo(I, 6) = 0
        ' The result is passed through Format6 with a two-decimal pattern and assigned back into
        ' the table.
        vtDirfGlo(I, 6) = VBLibrary.VB6Methods.Format6(vtDirfGlo(I, 6), "#,##0.00", 0, 0)
      End If
    Next I
    
    ' For these two custom IDs every negative cell in rows 1–13 is raised to zero, and nothing
    ' else changes.
    If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then 'retirada de todos os negativos
      For I = 1 To 13
        If vtDirfGlo(I, 1) < 0 Then vtDirfGlo(I, 1) = 0
        If vtDirfGlo(I, 2) < 0 Then vtDirfGlo(I, 2) = 0
        If vtDirfGlo(I, 3) < 0 Then vtDirfGlo(I, 3) = 0
        If vtDirfGlo(I, 4) < 0 Then vtDirfGlo(I, 4) = 0
        If vtDirfGlo(I, 5) < 0 Then vtDirfGlo(I, 5) = 0
        If vtDirfGlo(I, 6) < 0 Then vtDirfGlo(I, 6) = 0
        If vtDirfGlo(I, 7) < 0 Then vtDirfGlo(I, 7) = 0
        If vtDirfGlo(I, 11) < 0 Then vtDirfGlo(I, 11) = 0
        If vtDirfGlo(I, 14) < 0 Then vtDirfGlo(I, 14) = 0
        If vtDirfGlo(I, 16) < 0 Then vtDirfGlo(I, 16) = 0
        If vtDirfGlo(I, 21) < 0 Then vtDirfGlo(I, 21) = 0
        If vtDirfGlo(I, 22) < 0 Then vtDirfGlo(I, 22) = 0
        If vtDirfGlo(I, 23) < 0 Then vtDirfGlo(I, 23) = 0
        If vtDirfGlo(I, 24) < 0 Then vtDirfGlo(I, 24) = 0
        If vtDirfGlo(I, 25) < 0 Then vtDirfGlo(I, 25) = 0
        If vtDirfGlo(I, 26) < 0 Then vtDirfGlo(I, 26) = 0
        If vtDirfGlo(I, 27) < 0 Then vtDirfGlo(I, 27) = 0
        If vtDirfGlo(I, 28) < 0 Then vtDirfGlo(I, 28) = 0
        If vtDirfGlo(I, 29) < 0 Then vtDirfGlo(I, 29) = 0
        If vtDirfGlo(I, 30) < 0 Then vtDirfGlo(I, 30) = 0
        If vtDirfGlo(I, 31) < 0 Then vtDirfGlo(I, 31) = 0
        If vtDirfGlo(I, 32) < 0 Then vtDirfGlo(I, 32) = 0
        If vtDirfGlo(I, 33) < 0 Then vtDirfGlo(I, 33) = 0
        If vtDirfGlo(I, 34) < 0 Then vtDirfGlo(I, 34) = 0
        If vtDirfGlo(I, 35) < 0 Then vtDirfGlo(I, 35) = 0
        If vtDirfGlo(I, 36) < 0 Then vtDirfGlo(I, 36) = 0
        If vtDirfGlo(I, 37) < 0 Then vtDirfGlo(I, 37) = 0
        If vtDirfGlo(I, 38) < 0 Then vtDirfGlo(I, 38) = 0
        If vtDirfGlo(I, 39) < 0 Then vtDirfGlo(I, 39) = 0
        If vtDirfGlo(I, 40) < 0 Then vtDirfGlo(I, 40) = 0
      Next I
    Else 'retirada de apenas valores zerados
      For I = 1 To 13
        ' For all other installations, a row whose column 1 is zero or negative loses columns 1–7.
        ' Columns 11, 14 and 16 are cleared only when column 11 is also not positive, and columns
        ' 21–40 are only raised from negative to zero.
        If vtDirfGlo(I, 1) <= 0 Then
          vtDirfGlo(I, 1) = 0: vtDirfGlo(I, 2) = 0: vtDirfGlo(I, 3) = 0: vtDirfGlo(I, 4) = 0
          vtDirfGlo(I, 5) = 0: vtDirfGlo(I, 6) = 0: vtDirfGlo(I, 7) = 0
          If vtDirfGlo(I, 11) <= 0 Then
            vtDirfGlo(I, 11) = 0: vtDirfGlo(I, 14) = 0: vtDirfGlo(I, 16) = 0
          End If
        End If
        If vtDirfGlo(I, 21) < 0 Then vtDirfGlo(I, 21) = 0
        If vtDirfGlo(I, 22) < 0 Then vtDirfGlo(I, 22) = 0
        If vtDirfGlo(I, 23) < 0 Then vtDirfGlo(I, 23) = 0
        If vtDirfGlo(I, 24) < 0 Then vtDirfGlo(I, 24) = 0
        If vtDirfGlo(I, 25) < 0 Then vtDirfGlo(I, 25) = 0
        If vtDirfGlo(I, 26) < 0 Then vtDirfGlo(I, 26) = 0
        If vtDirfGlo(I, 27) < 0 Then vtDirfGlo(I, 27) = 0
        If vtDirfGlo(I, 28) < 0 Then vtDirfGlo(I, 28) = 0
        If vtDirfGlo(I, 29) < 0 Then vtDirfGlo(I, 29) = 0
        If vtDirfGlo(I, 30) < 0 Then vtDirfGlo(I, 30) = 0
        If vtDirfGlo(I, 31) < 0 Then vtDirfGlo(I, 31) = 0
        If vtDirfGlo(I, 32) < 0 Then vtDirfGlo(I, 32) = 0
        If vtDirfGlo(I, 33) < 0 Then vtDirfGlo(I, 33) = 0
        If vtDirfGlo(I, 34) < 0 Then vtDirfGlo(I, 34) = 0
        If vtDirfGlo(I, 35) < 0 Then vtDirfGlo(I, 35) = 0
        If vtDirfGlo(I, 36) < 0 Then vtDirfGlo(I, 36) = 0
        If vtDirfGlo(I, 37) < 0 Then vtDirfGlo(I, 37) = 0
        If vtDirfGlo(I, 38) < 0 Then vtDirfGlo(I, 38) = 0
        If vtDirfGlo(I, 39) < 0 Then vtDirfGlo(I, 39) = 0
        If vtDirfGlo(I, 40) < 0 Then vtDirfGlo(I, 40) = 0
      Next I
    End If
    
    'grava totais do grupo
    For I = 1 To 13
      ' Row 14 is built after the clean-up, so the totals use the cleaned values. It starts from
      ' zero because the group reset further down clears all 14 rows.
      For j = 1 To 7
        vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(I, j)
      Next j
      vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(I, 11)
      vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(I, 14)
      vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(I, 16)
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
    Next I
    
    'retira base de cálculo, se total anual não for maior que valor anual mínimo informado
    If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
      For I = 1 To 14
        vtDirfGlo(I, 22) = 0
      Next I
    End If
    
    'retira bases de cálculo, se total anual não for maior que valor anual mínimo informado
    'tabela 26
    If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
      For I = 1 To 14
        vtDirfGlo(I, 26) = 0
      Next I
    End If
    'tabela 27
    If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
      For I = 1 To 14
        vtDirfGlo(I, 27) = 0
      Next I
    End If
    'tabela 28
    If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
      For I = 1 To 14
        vtDirfGlo(I, 28) = 0
      Next I
    End If
    
    'verifica se existem rendimentos isentos
    TotRendIsentos = 0
    ' The sum takes the row-14 totals of columns 21–30 and 31–40. It is computed after the
    ' minimum-value clearing above, so cleared columns add nothing.
    For I = 1 To 10
      TotRendIsentos = TotRendIsentos + vtDirfGlo(14, I + 20)
    Next I
    For I = 1 To 10
      TotRendIsentos = TotRendIsentos + vtDirfGlo(14, I + 30)
    Next I
    
    'não grava irrf <= 10 conforme codigo de retencao (dois livros fiscais)
    If codRetAnt = "0561" Then 'LF
      ' For code 0561 with no positive column 3 total, the group can be skipped. Example with
      ' chkExigSusp unchecked and chkTratamAbono checked: column 1 = 5000, minimum = 6000,
      ' TotRendIsentos = 800 and column 23 = 800. Because 800 is not greater than 800, the group
      ' is skipped.
      If vtDirfGlo(14, 3) <= 0 Then
        If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
          If vtDirfGlo(14, 1) < CDbl(txValAnualMinimo.Text) Then
            If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
              If Not (TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23)) Then 'LF tabela 23
                GoTo Voltar
              End If
            Else
              If TotRendIsentos = 0 Then 'LF
                GoTo Voltar
              End If
            End If
          End If
        Else 'LC
          ' With chkExigSusp checked, columns 1 and 11 are summed for the minimum test. The group
          ' is skipped only if that sum is below the minimum and column 11 is not positive.
          If (vtDirfGlo(14, 1) + vtDirfGlo(14, 11)) < CDbl(txValAnualMinimo.Text) Then
            If vtDirfGlo(14, 11) <= 0 Then 'LC
              GoTo Voltar
            End If
          End If
        End If
      End If
    ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then 'TAE/TseF
      ' These two codes compare against txVal rather than the annual minimum, and use
      ' less-than-or-equal.
      If vtDirfGlo(14, 3) <= 0 Then
        If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
          If vtDirfGlo(14, 1) <= CDbl(txVal.Text) And TotRendIsentos = 0 Then
            GoTo Voltar
          End If
        Else 'LC
          If (vtDirfGlo(14, 1) + vtDirfGlo(14, 11)) <= CDbl(txVal.Text) Then
            If vtDirfGlo(14, 11) <= 0 Then 'LC
              GoTo Voltar
            End If
          End If
        End If
      End If
    Else
      ' Any other code skips the group only when columns 3 and 1 are both not positive and there
      ' are no amounts in columns 21–40.
      If vtDirfGlo(14, 3) <= 0 And vtDirfGlo(14, 1) <= 0 And TotRendIsentos = 0 Then GoTo Voltar
    End If

    
    'zera rendimentos com retenção se não tiver retenção
    If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbChecked Then
      ' When chkExigSusp is checked, rows 1–13 lose columns 1–7 and 21–40 before writing. Columns
      ' 11, 14 and 16, and all of row 14, are left as they are.
      For I = 1 To 13
        vtDirfGlo(I, 1) = 0: vtDirfGlo(I, 2) = 0: vtDirfGlo(I, 3) = 0: vtDirfGlo(I, 4) = 0
        vtDirfGlo(I, 5) = 0: vtDirfGlo(I, 6) = 0: vtDirfGlo(I, 7) = 0
        vtDirfGlo(I, 21) = 0: vtDirfGlo(I, 22) = 0: vtDirfGlo(I, 23) = 0: vtDirfGlo(I, 24) = 0: vtDirfGlo(I, 25) = 0: vtDirfGlo(I, 26) = 0: vtDirfGlo(I, 27) = 0: vtDirfGlo(I, 28) = 0: vtDirfGlo(I, 29) = 0: vtDirfGlo(I, 30) = 0
        vtDirfGlo(I, 31) = 0: vtDirfGlo(I, 32) = 0: vtDirfGlo(I, 33) = 0: vtDirfGlo(I, 34) = 0: vtDirfGlo(I, 35) = 0: vtDirfGlo(I, 36) = 0: vtDirfGlo(I, 37) = 0: vtDirfGlo(I, 38) = 0: vtDirfGlo(I, 39) = 0: vtDirfGlo(I, 40) = 0
      Next I
    End If

    ' Groups whose stored identifier is blank are never written, and that includes the starting
    ' state before any group has been loaded.
    If identifAnt <> "" Then
      For I = 1 To 14
        For j = 1 To 40
          ' vtDirfAux is cleared right before fGravaRegDirf is called for this group.
          vtDirfAux(I, j) = 0
        Next j
      Next I
      'grava o colaborador
      If Not fGravaRegDirf(pTpPess) Then
        ' A failed write ends processing with True, without loading the current row.
        Return True
      End If
      ' Lets the form handle pending window messages between groups.
      VBLibrary.VB6Methods.DoEvents6()
    End If
Voltar:
    
    ' On the final flush the return value has not been assigned on this path, so it is False, and
    ' the current row is not loaded into a new group.
    If pPtGrv = 1 Then Return fGrvDirfCol
    
    ' The current row's values become the stored key and the details later used in error messages.
    filialAnt = filialAtu
    codRetAnt = dsetHea.Fields("tppCodRetencao").Value
    codPesAnt = dsetHea.Fields("fihCodPessoa").Value
    nomeAnt = dsetHea.Fields("mteNomeExtenso").Value
    matrExtAnt = dsetHea.Fields("mteNroMatrExterno").Value
    If pTpPess = 1 Then
      If IsDBNull(dsetHea.Fields("pfiCPFNumeroDigito").Value) Then
        identifAnt = ""
      ElseIf Trim(dsetHea.Fields("pfiCPFNumeroDigito").Value) = "" Then
        identifAnt = ""
      Else
        identifAnt = dsetHea.Fields("pfiCPFNumeroDigito").Value
      End If
    Else
      If IsDBNull(dsetHea.Fields("pjuCGCCompleto").Value) Then
        identifAnt = ""
      ElseIf Trim(dsetHea.Fields("pjuCGCCompleto").Value) = "" Then
        identifAnt = ""
      Else
        identifAnt = dsetHea.Fields("pjuCGCCompleto").Value
      End If
    End If
    ' identifAtu is brought into line with the new key.
    identifAtu = identifAnt
    
    'zera grupo
    For I = 1 To 14
      ' The whole group is cleared, including row 14, so the next set of totals starts from zero.
      For j = 1 To 40
        vtDirfGlo(I, j) = 0
      Next j
    Next I

    ' The current row is loaded with the same rules as above. Because the month trackers were
    ' reset, its column 4 is always added.
    For I = 1 To 13
      For Lin = 1 To 3
        vtDirfGlo(I, Lin) = vtDirfGlo(I, Lin) + vtDirf(I, Lin)
      Next Lin
      For Lin = 5 To 7
        vtDirfGlo(I, Lin) = vtDirfGlo(I, Lin) + vtDirf(I, Lin)
      Next Lin
      vtDirfGlo(I, 11) = vtDirfGlo(I, 11) + vtDirf(I, 11)
      vtDirfGlo(I, 16) = vtDirfGlo(I, 16) + vtDirf(I, 16)
      For Lin = 21 To 30
        vtDirfGlo(I, Lin) = vtDirfGlo(I, Lin) + vtDirf(I, Lin)
      Next Lin
      For Lin = 31 To 40
        vtDirfGlo(I, Lin) = vtDirfGlo(I, Lin) + vtDirf(I, Lin)
      Next Lin
      If I < 13 Then
        'trata IRRF normal
        If vtDirf(I, 1) > 0 And RendSal > 0 And vtDirf(I, 4) > 0 Then
          If Month(dsetHea.Fields("fihDataPagto").Value) <> mesAntSal Then
            vtDirfGlo(I, 4) = vtDirfGlo(I, 4) + vtDirf(I, 4)
            mesAntSal = Month(dsetHea.Fields("fihDataPagto").Value)
          End If
        End If
        If vtDirf(I, 1) > 0 And RendFer > 0 And vtDirf(I, 4) > 0 Then
          If Month(dsetHea.Fields("fihDataPagto").Value) <> mesAntFer Then
            vtDirfGlo(I, 4) = vtDirfGlo(I, 4) + vtDirf(I, 4)
            mesAntFer = Month(dsetHea.Fields("fihDataPagto").Value)
          End If
        End If
        If vtDirf(I, 1) > 0 And RendPL > 0 And vtDirf(I, 4) > 0 Then
          If Month(dsetHea.Fields("fihDataPagto").Value) <> mesAntPL Then
            vtDirfGlo(I, 4) = vtDirfGlo(I, 4) + vtDirf(I, 4)
            mesAntPL = Month(dsetHea.Fields("fihDataPagto").Value)
          End If
        End If
        If vtDirf(I, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
          vtDirfGlo(I, 4) = vtDirf(I, 4)
        End If
        
        'trata 13 com IRRF junto
        If vtDirf(I, 11) > 0 And vtDirf(I, 4) > 0 Then
         vtDirfGlo(I, 14) = vtDirfGlo(I, 14) + vtDirf(I, 4)
        End If
        'trata DESPJUD
        If vtDirf(I, 31) > 0 And vtDirf(I, 34) > 0 Then
          vtDirfGlo(I, 34) = vtDirf(I, 34)
        End If
      Else
        'trata 13
        If vtDirf(I, 4) > 0 Then
         vtDirfGlo(I, 4) = vtDirf(I, 4)
        End If
      End If
      vtDirf(I, 1) = 0: vtDirf(I, 2) = 0: vtDirf(I, 3) = 0: vtDirf(I, 4) = 0: vtDirf(I, 5) = 0: vtDirf(I, 6) = 0: vtDirf(I, 7) = 0
      vtDirf(I, 11) = 0: vtDirf(I, 14) = 0: vtDirf(I, 16) = 0
      vtDirf(I, 21) = 0: vtDirf(I, 22) = 0: vtDirf(I, 23) = 0: vtDirf(I, 24) = 0: vtDirf(I, 25) = 0: vtDirf(I, 26) = 0: vtDirf(I, 27) = 0: vtDirf(I, 28) = 0: vtDirf(I, 29) = 0: vtDirf(I, 30) = 0
      vtDirf(I, 31) = 0: vtDirf(I, 32) = 0: vtDirf(I, 33) = 0: vtDirf(I, 34) = 0: vtDirf(I, 35) = 0: vtDirf(I, 36) = 0: vtDirf(I, 37) = 0: vtDirf(I, 38) = 0: vtDirf(I, 39) = 0: vtDirf(I, 40) = 0
    Next I

      ' The deductions for the row that opened the group are recorded under its payment month.
      vtDedINSS(1, Month(dsetHea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsetHea.Fields("fihDataPagto").Value)) + DedTotINSS
      vtDedINSS(2, Month(dsetHea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsetHea.Fields("fihDataPagto").Value)) + DedParcINSS
      DedTotINSS = 0: DedParcINSS = 0
        
      'zera acumuladores do Colaborador
      RendSal = 0: RendFer = 0: RendPL = 0
      
      ' The new group stays open until the key changes again or a final flush is made.
      Return False
Voltar1:
      Exit Function
TrataErro:
    ' The message shows the identifier and external registration of the last stored key, followed
    ' by the line number reported by Erl.
    CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt & "Lin.: " & Erl)
    ' Setting True tells the caller to stop.
    fGrvDirfCol = True
    ' Execution resumes at Voltar1, which leaves the function with the True set above.
    Resume Voltar1
	End Function

End Class
