' Accumulates yearly DIRF figures per person from the current dsethea row, and writes out the
' previous person's group when its key changes. With pPtGrv = 0, each call compares the row's
' branch, retention code and CPF/CGC identifier with the values saved from the prior call. On a
' match, the row's vtDirf figures are merged into vtDirfGlo. Otherwise the stored group is
' adjusted, totalled, filtered and passed to fGravaRegDirf, and then vtDirfGlo is reseeded from
' the current row. Calling with pPtGrv = 1 flushes the last group without starting a new one.
' vtDirf must be filled before each call and is cleared here, while vtDedINSS and the Rend, Ded
' and mesAnt fields carry state between calls.
Imports VB = Microsoft.VisualBasic
Partial Class f76Dirf2010ES
	Inherits VBLibrary.VB6Form
	
	
#Region "Código gerado pelo Windows Form Designer"
#End Region
	''' <summary>
	''' Returns 0 on success and -1 when fGravaRegDirf fails or a runtime error is trapped. pTpPess
	''' = 1 reads the CPF column; any other value reads the CGC column.
	''' </summary>
	Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		On Error GoTo TrataErro
		
		Dim i, j As Short
		
		' Only pPtGrv = 0 can merge into the current group; any other value goes straight to the
		' flush below.
		If pPtGrv = 0 Then
			' When opRegRec(0) is not selected, the raw branch number is used as an index into
			' vtRegRec, and the mapped value becomes the grouping branch.
			If opRegRec(0).Value Then
				filialAtu = dsethea.Fields("fihNroFilial").Value
			Else
				filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
			End If
			' A null identifier and a blank one both become "", so either one compares equal to a
			' previous empty identifier.
			If pTpPess = 1 Then
				If VB.IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then
					identifAtu = ""
				Else
					If VB.Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
						identifAtu = ""
					Else
						identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
					End If
				End If
			Else
				If VB.IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) Then
					identifAtu = ""
				Else
					If VB.Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
						identifAtu = ""
					Else
						identifAtu = dsethea.Fields("pjuCGCCompleto").Value
					End If
				End If
			End If
			' codRetAnt and identifAnt still describe the group being accumulated, so a change in
			' any one of the three keys starts a new group.
			If filialAtu = filialAnt AndAlso dsethea.Fields("tppCodRetencao").Value = codRetAnt AndAlso identifAtu = identifAnt Then 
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
					' Column 4 is not simply summed. Rows 1 to 12 use the per-month rules below,
					' and row 13 takes the latest positive value.
					If i < 13 Then
						' Column 4 is added at most once per payment month for each income kind.
						' For example, two salary rows paid in March each carrying 200 add 200
						' once, and mesAntSal becomes 3.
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
						' With no income kind flagged, the value overwrites rather than adds, so
						' the last such row wins.
						If vtDirf(i, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then 
							vtDirfGlo(i, 4) = vtDirf(i, 4)
						End If
						' Column 14 collects column 4 only for rows where column 11 is positive.
						If vtDirf(i, 11) > 0 And vtDirf(i, 4) > 0 Then 
							vtDirfGlo(i, 14) = vtDirfGlo(i, 14) + vtDirf(i, 4)
						End If
					Else
						If vtDirf(i, 4) > 0 Then 
							vtDirfGlo(i, 4) = vtDirf(i, 4)
						End If
					End If
					' Clearing here lets the caller fill the next row's vtDirf from zero.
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
				Next i
				' INSS deductions are bucketed by payment month, from 1 to 12. They reach column 5
				' only when the group is flushed.
				vtDedINSS(1, VB.Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, VB.Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
				vtDedINSS(2, VB.Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, VB.Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
				
				' Deductions and income flags belong to one row, so they reset before the next
				' call.
				DedTotINSS = 0
				DedParcINSS = 0
				
				RendSal = 0
				RendFer = 0
				RendPL = 0
				
				fGrvDirfCol = 0
				Exit Function
			End If
		End If
		
		' For each month, the total deduction is used when it is not negative; otherwise the
		' partial deduction is used.
		For i = 1 To 12
			If vtDedINSS(1, i) >= 0 Then 
				vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(1, i)
			Else
				vtDirfGlo(i, 5) = vtDirfGlo(i, 5) + vtDedINSS(2, i)
			End If
		Next i
		
		For i = 1 To 12
			vtDedINSS(1, i) = 0
			vtDedINSS(2, i) = 0
		Next i
		
		' The month trackers reset so that the next group's first payment month is counted.
		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0
		
		For i = 1 To 13
			' Column 6 is reduced by column 11 and floored at zero. For example, 500 minus 800
			' gives 0.
			If vtDirfGlo(i, 16) > 0 And vtDirfGlo(i, 11) > 0 Then 
				vtDirfGlo(i, 6) = vtDirfGlo(i, 6) - vtDirfGlo(i, 11)
				If vtDirfGlo(i, 6) < 0 Then 
					vtDirfGlo(i, 6) = 0
				End If
				vtDirfGlo(i, 6) = VBLibrary.VB6Methods.Format6(vtDirfGlo(i, 6), "#,##0.00", 0, 0)
			End If
		Next i
		
		' For these two customer IDs, each column is clamped on its own. Elsewhere, a non-positive
		' column 1 zeroes columns 1 to 7, and it also zeroes 11, 14 and 16 only when column 11 is
		' not positive.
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
			Next i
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
			Next i
		End If
		' Row 14 holds the yearly total of rows 1 to 13. It starts at zero because the reseed
		' below clears all 14 rows.
		For i = 1 To 13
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
		Next i
		' If txValAnualMinimo is 6000, a column 22 total of 15000 is below 18000, so column 22 is
		' zeroed in every row, including the total.
		If vtDirfGlo(14, 22) < 3 * CDbl(txValAnualMinimo.Text) Then
			For i = 1 To 14
				vtDirfGlo(i, 22) = 0
			Next i
		End If
		If vtDirfGlo(14, 26) < 3 * CDbl(txValAnualMinimo.Text) Then
			For i = 1 To 14
				vtDirfGlo(i, 26) = 0
			Next i
		End If
		If vtDirfGlo(14, 27) < 3 * CDbl(txValAnualMinimo.Text) Then
			For i = 1 To 14
				vtDirfGlo(i, 27) = 0
			Next i
		End If
		If vtDirfGlo(14, 28) < 3 * CDbl(txValAnualMinimo.Text) Then
			For i = 1 To 14
				vtDirfGlo(i, 28) = 0
			Next i
		End If
		
		' The sum covers columns 21 to 28 and is taken after the threshold zeroing, so dropped
		' columns do not count.
		TotRendIsentos = 0
		For i = 1 To 8
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, i + 20)
		Next i
		
		' Each GoTo L0 skips writing the group. codRetAnt is still the flushed group's code
		' because it is replaced only after L0.
		Select Case codRetAnt
			' For 0561 with the checkbox unchecked, a group with column 3 at or below 0 and column
			' 1 under the minimum is skipped unless it has exempt income.
			Case "0561"
				If vtDirfGlo(14, 3) <= 0 Then 
					If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then 
						If vtDirfGlo(14, 1) < CDbl(txValAnualMinimo.Text) Then 
							If chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then 
								' When abono treatment is checked, the group is also skipped if
								' its exempt total does not exceed column 23.
								If Not (TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23)) Then 
									GoTo L0
								End If
							Else
								If TotRendIsentos = 0 Then 
									GoTo L0
								End If
							End If
						End If
					Else
						If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) < CDbl(txValAnualMinimo.Text) And vtDirfGlo(14, 11) <= 0 Then 
							GoTo L0
						End If
					End If
				End If
			' These codes compare against txVal, inclusive, instead of the annual minimum.
			Case "0588", "3208"
				If vtDirfGlo(14, 3) <= 0 Then 
					If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then 
						If vtDirfGlo(14, 1) <= CDbl(txVal.Text) And TotRendIsentos = 0 Then 
							GoTo L0
						End If
					Else
						If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) <= CDbl(txVal.Text) And vtDirfGlo(14, 11) <= 0 Then 
							GoTo L0
						End If
					End If
				End If
			Case Else
				' For other codes, a group is skipped only when columns 3 and 1 are both
				' non-positive and there is no exempt income.
				If vtDirfGlo(14, 3) <= 0 And vtDirfGlo(14, 1) <= 0 And TotRendIsentos = 0 Then 
					GoTo L0
				End If
		End Select
		' Monthly rows are zeroed, but row 14 totals and columns 11, 14 and 16 are kept.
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
			Next i
		End If
		' A group with an empty identifier is never written. vtDirfAux is cleared before each
		' write.
		If identifAnt <> "" Then 
			For i = 1 To 14
				For j = 1 To 30
					vtDirfAux(i, j) = 0
				Next j
			Next i
			If fGravaRegDirf(pTpPess) = False Then 
				fGrvDirfCol = -1
				Exit Function
			End If
			' Yields to the UI between written groups.
			VBLibrary.VB6Methods.DoEvents6()
		End If
L0: 
		' The final flush stops here, leaving the return value at its default 0 and not reading
		' dsethea.
		If pPtGrv = 1 Then 
			Exit Function
		End If
		' The current row becomes the new group key. This must follow the flush, which relies on
		' the previous values.
		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("tppCodRetencao").Value
		codPesAnt = dsethea.Fields("fihCodPessoa").Value
		nomeAnt = dsethea.Fields("mteNomeExtenso").Value
		matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
		If pTpPess = 1 Then 
			If VB.IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then 
				identifAnt = ""
			Else
				If VB.Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then 
					identifAnt = ""
				Else
					identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
				End If
			End If
		Else
			If VB.IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) Then 
				identifAnt = ""
			Else
				If VB.Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then 
					identifAnt = ""
				Else
					identifAnt = dsethea.Fields("pjuCGCCompleto").Value
				End If
			End If
		End If
		' Keeps identifAtu equal to identifAnt until the next row is read.
		identifAtu = identifAnt
		' All 14 rows are cleared, including the total row, before seeding from the current row.
		For i = 1 To 14
			For j = 1 To 30
				vtDirfGlo(i, j) = 0
			Next j
		Next i
		' This seeding mirrors the merge block above, so changes to either must be made to both.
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
		Next i
		vtDedINSS(1, VB.Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, VB.Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
		vtDedINSS(2, VB.Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, VB.Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
		DedTotINSS = 0
		DedParcINSS = 0
		RendSal = 0
		RendFer = 0
		RendPL = 0
        fGrvDirfCol = 0
        Exit Function
Saida: 
		Exit Function
		
TrataErro: 
		' The error message names the previous group's branch and registration. Resume Saida then
		' returns -1.
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & CStr(matrExtAnt))
		
		fGrvDirfCol = -1
		Resume Saida
	End Function
End Class
