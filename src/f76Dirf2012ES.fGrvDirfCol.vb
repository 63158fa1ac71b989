' Walks a payroll recordset one row at a time and groups rows that share a branch, a retention
' code and a tax identifier (CPF or CNPJ) into one DIRF record. Per-row amounts arrive in vtDirf,
' are merged into the group total vtDirfGlo and are then cleared. Monthly INSS deductions wait in
' vtDedINSS until the group is closed. When the key changes, or the caller asks for a final flush,
' the closed group is adjusted, totalled, filtered against the minimum values on the form and
' passed to fGravaRegDirf. The next group is then started from the current row. The *Ant fields
' carry the previous key between calls, so rows must reach this function sorted by that key.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2012ES
	Inherits VBLibrary.VB6Form
	
	
	''' <summary>
	''' pPtGrv = 0 means a current row of dsethea is to be added. Any other value skips the key
	''' comparison and closes the pending group at once, and 1 also returns before the current row
	''' is read. pTpPess = 1 picks the CPF column and any other value picks the CNPJ column. The
	''' result is 0, or -1 when the write or any runtime step fails.
	''' </summary>
	Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		
		On Error GoTo TrataErro
		
		Dim iCol, iLin As Short
		
		' A null or blank identifier becomes "", so such rows group together when branch and code
		' also match.
		If pPtGrv = 0 Then
			If opRegRec(0).Value Then
				filialAtu = dsethea.Fields("fihNroFilial").Value
			Else
				filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
			End If
			
			If pTpPess = 1 Then
				If IsDbNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
					identifAtu = ""
				Else
					identifAtu = dsethea.Fields("pfiCPFNumeroDigito").Value
				End If
			Else
				If IsDbNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
					identifAtu = ""
				Else
					identifAtu = dsethea.Fields("pjuCGCCompleto").Value
				End If
			End If
			
			' All three parts of the key must equal the previous row's key. A change in any one of
			' them falls through to closing the group.
			If filialAtu = filialAnt Then
				If dsethea.Fields("tppCodRetencao").Value = codRetAnt Then
					If identifAtu = identifAnt Then
						' Slot 4 is not summed with the others. It is added at most once per month
						' for each kind of income (salary, vacation, PL) that the row has, tracked
						' in mesAntSal/Fer/PL. It is overwritten when the row has none of the
						' three.
						For iCol = 1 To 13
							For iLin = 1 To 3
								vtDirfGlo(iCol, iLin) = vtDirfGlo(iCol, iLin) + vtDirf(iCol, iLin)
							Next 
							For iLin = 5 To 7
								vtDirfGlo(iCol, iLin) = vtDirfGlo(iCol, iLin) + vtDirf(iCol, iLin)
							Next 
							vtDirfGlo(iCol, 11) = vtDirfGlo(iCol, 11) + vtDirf(iCol, 11)
							vtDirfGlo(iCol, 16) = vtDirfGlo(iCol, 16) + vtDirf(iCol, 16)
							For iLin = 21 To 30
								vtDirfGlo(iCol, iLin) = vtDirfGlo(iCol, iLin) + vtDirf(iCol, iLin)
							Next 
							
							If iCol < 13 Then
								' Example: two salary rows paid in March each carry slot 4 = 200.
								' The first adds 200 and sets mesAntSal to 3. The second sees
								' month 3 again and adds nothing.
								If vtDirf(iCol, 1) > 0 And vtDirf(iCol, 4) > 0 Then
									If RendSal > 0 Then
										If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
											vtDirfGlo(iCol, 4) = vtDirfGlo(iCol, 4) + vtDirf(iCol, 4)
											mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
										End If
									End If
									If RendFer > 0 Then
										If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
											vtDirfGlo(iCol, 4) = vtDirfGlo(iCol, 4) + vtDirf(iCol, 4)
											mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
										End If
									End If
									If RendPL > 0 Then
										If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
											vtDirfGlo(iCol, 4) = vtDirfGlo(iCol, 4) + vtDirf(iCol, 4)
											mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
										End If
									End If
								End If
								If vtDirf(iCol, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
									vtDirfGlo(iCol, 4) = vtDirf(iCol, 4)
								End If
								' Slot 14 collects slot 4 only for rows that also have a positive
								' slot 11.
								If vtDirf(iCol, 11) > 0 And vtDirf(iCol, 4) > 0 Then
									vtDirfGlo(iCol, 14) = vtDirfGlo(iCol, 14) + vtDirf(iCol, 4)
								End If
							Else
								If vtDirf(iCol, 4) > 0 Then
									vtDirfGlo(iCol, 4) = vtDirf(iCol, 4)
								End If
							End If
							' FIM Alteração
							
							vtDirf(iCol, 1) = 0
							vtDirf(iCol, 2) = 0
							vtDirf(iCol, 3) = 0
							vtDirf(iCol, 4) = 0
							vtDirf(iCol, 5) = 0
							vtDirf(iCol, 6) = 0
							vtDirf(iCol, 7) = 0
							vtDirf(iCol, 11) = 0
							vtDirf(iCol, 14) = 0
							vtDirf(iCol, 16) = 0
							For iLin = 21 To 30
								vtDirf(iCol, iLin) = 0
							Next 
						Next 
						
						' The row's INSS deductions are kept per payment month. They reach slot 5
						' only when the group is closed.
						vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
						
						vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
						DedTotINSS = 0
						DedParcINSS = 0
						RendSal = 0
						RendFer = 0
						RendPL = 0
						Return 0
					End If
				End If
			End If
		End If
		
		' Indexes 1 to 12 match the payment month used for vtDedINSS. A month whose total
		' deduction is negative contributes its partial deduction instead. Example: total -10 and
		' partial 5 add 5 to slot 5.
		For iCol = 1 To 12
			If vtDedINSS(1, iCol) >= 0 Then
				vtDirfGlo(iCol, 5) = vtDirfGlo(iCol, 5) + vtDedINSS(1, iCol)
			Else
				vtDirfGlo(iCol, 5) = vtDirfGlo(iCol, 5) + vtDedINSS(2, iCol)
			End If
		Next 
		
		' The deduction buckets and month trackers are cleared here so that the next group starts
		' fresh. This runs even when the closed group is later skipped.
		For iCol = 1 To 12
			vtDedINSS(1, iCol) = 0
			vtDedINSS(2, iCol) = 0
		Next 
		
		' Alteração demanda: 18928
		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0
		
		For iCol = 1 To 13
			
			' Slot 11 is taken out of slot 6 only when slot 16 is also positive. The result is
			' floored at zero and rounded to two decimals through Format6. Example: 100 minus 150
			' gives 0.
			If vtDirfGlo(iCol, 16) > 0 And vtDirfGlo(iCol, 11) > 0 Then
				vtDirfGlo(iCol, 6) = vtDirfGlo(iCol, 6) - vtDirfGlo(iCol, 11)
				If vtDirfGlo(iCol, 6) < 0 Then
					vtDirfGlo(iCol, 6) = 0
				End If
				vtDirfGlo(iCol, 6) = CDbl(Format6(vtDirfGlo(iCol, 6), "#,##0.00"))
			End If
			
		Next 
		
		' Alteração demanda: 22628
		
		If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
			' For these two customer IDs, each negative field is zeroed on its own and the other
			' fields of the same index are left as they are.
			For iCol = 1 To 13
				' l94296 - Retirar informação de rendimentos/deduções negativos
				If vtDirfGlo(iCol, 1) < 0 Then
					vtDirfGlo(iCol, 1) = 0
				End If
				If vtDirfGlo(iCol, 2) < 0 Then
					vtDirfGlo(iCol, 2) = 0
				End If
				If vtDirfGlo(iCol, 3) < 0 Then
					vtDirfGlo(iCol, 3) = 0
				End If
				If vtDirfGlo(iCol, 4) < 0 Then
					vtDirfGlo(iCol, 4) = 0
				End If
				If vtDirfGlo(iCol, 5) < 0 Then
					vtDirfGlo(iCol, 5) = 0
				End If
				If vtDirfGlo(iCol, 6) < 0 Then
					vtDirfGlo(iCol, 6) = 0
				End If
				If vtDirfGlo(iCol, 7) < 0 Then
					vtDirfGlo(iCol, 7) = 0
				End If
				If vtDirfGlo(iCol, 11) < 0 Then
					vtDirfGlo(iCol, 11) = 0
				End If
				If vtDirfGlo(iCol, 14) < 0 Then
					vtDirfGlo(iCol, 14) = 0
				End If
				If vtDirfGlo(iCol, 16) < 0 Then
					vtDirfGlo(iCol, 16) = 0
				End If
				If vtDirfGlo(iCol, 21) < 0 Then
					vtDirfGlo(iCol, 21) = 0
				End If
				If vtDirfGlo(iCol, 22) < 0 Then
					vtDirfGlo(iCol, 22) = 0
				End If
				If vtDirfGlo(iCol, 23) < 0 Then
					vtDirfGlo(iCol, 23) = 0
				End If
				If vtDirfGlo(iCol, 24) < 0 Then
					vtDirfGlo(iCol, 24) = 0
				End If
				If vtDirfGlo(iCol, 25) < 0 Then
					vtDirfGlo(iCol, 25) = 0
				End If
				If vtDirfGlo(iCol, 26) < 0 Then
					vtDirfGlo(iCol, 26) = 0
				End If
				If vtDirfGlo(iCol, 27) < 0 Then
					vtDirfGlo(iCol, 27) = 0
				End If
				If vtDirfGlo(iCol, 28) < 0 Then
					vtDirfGlo(iCol, 28) = 0
				End If
				If vtDirfGlo(iCol, 29) < 0 Then
					vtDirfGlo(iCol, 29) = 0
				End If
				If vtDirfGlo(iCol, 30) < 0 Then
					vtDirfGlo(iCol, 30) = 0
				End If
			Next 
			
		Else
			' Otherwise a non-positive slot 1 wipes slots 1 to 7 of that index, and slots 11, 14
			' and 16 too when slot 11 is also non-positive. Slots 21 to 30 are only floored at
			' zero.
			For iCol = 1 To 13
				If vtDirfGlo(iCol, 1) <= 0 Then
					vtDirfGlo(iCol, 1) = 0
					vtDirfGlo(iCol, 2) = 0
					vtDirfGlo(iCol, 3) = 0
					vtDirfGlo(iCol, 4) = 0
					vtDirfGlo(iCol, 5) = 0
					vtDirfGlo(iCol, 6) = 0
					vtDirfGlo(iCol, 7) = 0
					If vtDirfGlo(iCol, 11) <= 0 Then
						vtDirfGlo(iCol, 11) = 0
						vtDirfGlo(iCol, 14) = 0
						vtDirfGlo(iCol, 16) = 0
					End If
				End If
				If vtDirfGlo(iCol, 21) < 0 Then
					vtDirfGlo(iCol, 21) = 0
				End If
				If vtDirfGlo(iCol, 22) < 0 Then
					vtDirfGlo(iCol, 22) = 0
				End If
				If vtDirfGlo(iCol, 23) < 0 Then
					vtDirfGlo(iCol, 23) = 0
				End If
				If vtDirfGlo(iCol, 24) < 0 Then
					vtDirfGlo(iCol, 24) = 0
				End If
				If vtDirfGlo(iCol, 25) < 0 Then
					vtDirfGlo(iCol, 25) = 0
				End If
				If vtDirfGlo(iCol, 26) < 0 Then
					vtDirfGlo(iCol, 26) = 0
				End If
				If vtDirfGlo(iCol, 27) < 0 Then
					vtDirfGlo(iCol, 27) = 0
				End If
				If vtDirfGlo(iCol, 28) < 0 Then
					vtDirfGlo(iCol, 28) = 0
				End If
				If vtDirfGlo(iCol, 29) < 0 Then
					vtDirfGlo(iCol, 29) = 0
				End If
				If vtDirfGlo(iCol, 30) < 0 Then
					vtDirfGlo(iCol, 30) = 0
				End If
			Next 
		End If
		
		' Index 14 receives the sum of indexes 1 to 13 and serves as the annual total for every
		' test below.
		For iCol = 1 To 13
			For iLin = 1 To 7
				vtDirfGlo(14, iLin) = vtDirfGlo(14, iLin) + vtDirfGlo(iCol, iLin)
			Next 
			vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(iCol, 11)
			vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(iCol, 14)
			vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(iCol, 16)
			vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(iCol, 21)
			vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(iCol, 22)
			vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(iCol, 23)
			vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(iCol, 24)
			vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(iCol, 25)
			vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(iCol, 26)
			vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(iCol, 27)
			vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(iCol, 28)
			vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(iCol, 29)
			vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(iCol, 30)
		Next 
		
		' Slots 22, 26, 27 and 28 are dropped from every index, including the total, when their
		' annual total is below three times the annual minimum. Example: a minimum of 6000 drops
		' them below 18000. A non-numeric minimum makes CDbl raise, which ends in -1.
		If vtDirfGlo(14, 22) < 3 * CDbl(txValAnualMinimo.Text) Then
			For iLin = 1 To 14
				vtDirfGlo(iLin, 22) = 0
			Next 
		End If
		
		If vtDirfGlo(14, 26) < 3 * CDbl(txValAnualMinimo.Text) Then
			For iLin = 1 To 14
				vtDirfGlo(iLin, 26) = 0
			Next 
		End If
		
		If vtDirfGlo(14, 27) < 3 * CDbl(txValAnualMinimo.Text) Then
			For iLin = 1 To 14
				vtDirfGlo(iLin, 27) = 0
			Next 
		End If
		
		If vtDirfGlo(14, 28) < 3 * CDbl(txValAnualMinimo.Text) Then
			For iLin = 1 To 14
				vtDirfGlo(iLin, 28) = 0
			Next 
		End If
		
		' This sum is taken after the minimum filter above, so dropped slots do not count.
		TotRendIsentos = 0
		For iLin = 1 To 10
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, iLin + 20)
		Next 
		
		' Codes are compared as strings with leading zeros. These tests use the previous group's
		' code, because codRetAnt has not yet been replaced.
		If codRetAnt = "0561" Then
			If vtDirfGlo(14, 3) <= 0 Then
				If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
					
					If vtDirfGlo(14, 1) < CDbl(txValAnualMinimo.Text) Then
						If chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
							If TotRendIsentos = 0 Or TotRendIsentos <= vtDirfGlo(14, 23) Then
								GoTo L0
							End If
						Else
							If TotRendIsentos = 0 Then
								GoTo L0
							End If
						End If
					End If
				Else
					
					If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) < CDbl(txValAnualMinimo.Text) Then
						If vtDirfGlo(14, 11) <= 0 Then
							GoTo L0
						End If
					End If
				End If
			End If
		Else
			' For these two codes the limit comes from txVal and the comparison is inclusive,
			' unlike the strict comparison used for 0561.
			If codRetAnt = "0588" Or codRetAnt = "3208" Then
				If vtDirfGlo(14, 3) <= 0 Then
					If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
						
						If vtDirfGlo(14, 1) <= CDbl(txVal.Text) And TotRendIsentos = 0 Then
							GoTo L0
						End If
					Else
						
						If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) <= CDbl(txVal.Text) Then
							If vtDirfGlo(14, 11) <= 0 Then
								GoTo L0
							End If
						End If
					End If
				End If
			Else
				' Any other code skips the record only when slots 3 and 1 are both non-positive
				' and there is no exempt income.
				If vtDirfGlo(14, 3) <= 0 Then
					If vtDirfGlo(14, 1) <= 0 And TotRendIsentos = 0 Then
						GoTo L0
					End If
				End If
			End If
		End If
		
		' Slots 11, 14 and 16 and the total at index 14 are kept here. Only indexes 1 to 13 of the
		' other slots are cleared.
		If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			For iCol = 1 To 13
				vtDirfGlo(iCol, 1) = 0
				vtDirfGlo(iCol, 2) = 0
				vtDirfGlo(iCol, 3) = 0
				vtDirfGlo(iCol, 4) = 0
				vtDirfGlo(iCol, 5) = 0
				vtDirfGlo(iCol, 6) = 0
				vtDirfGlo(iCol, 7) = 0
				vtDirfGlo(iCol, 21) = 0
				vtDirfGlo(iCol, 22) = 0
				vtDirfGlo(iCol, 23) = 0
				vtDirfGlo(iCol, 24) = 0
				vtDirfGlo(iCol, 25) = 0
				vtDirfGlo(iCol, 26) = 0
				vtDirfGlo(iCol, 27) = 0
				vtDirfGlo(iCol, 28) = 0
				vtDirfGlo(iCol, 29) = 0
				vtDirfGlo(iCol, 30) = 0
			Next 
		End If
		
		' A group with a blank identifier is never written, and nothing is written before the
		' first key has been saved.
		If identifAnt <> "" Then
			
			For iCol = 1 To 14
				For iLin = 1 To 30
					vtDirfAux(iCol, iLin) = 0
				Next 
			Next 
			' vtDirfAux is cleared just before each write so that fGravaRegDirf starts from zeros.
			If Not fGravaRegDirf(pTpPess) Then
				Return -1
			End If
			DoEvents6()
		End If
		
L0: 
		' A final flush returns 0 here, because the return variable is only set in the error
		' handler. The closed group has no following row to start from.
		If pPtGrv = 1 Then
			Return fGrvDirfCol
		End If
		
		' The current row's branch, code, person, name and external registration become the new
		' previous key. matrExtAnt is also what the error message reports.
		filialAnt = filialAtu
		
		codRetAnt = dsethea.Fields("tppCodRetencao").Value
		codPesAnt = dsethea.Fields("fihCodPessoa").Value
		
		nomeAnt = dsethea.Fields("mteNomeExtenso").Value
		matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
		
		If pTpPess = 1 Then
			If IsDbNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
				identifAnt = ""
			Else
				identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
			End If
		Else
			If IsDbNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
				identifAnt = ""
			Else
				identifAnt = dsethea.Fields("pjuCGCCompleto").Value
			End If
		End If
		identifAtu = identifAnt
		
		' The total is cleared before the current row is merged, so the new group starts with this
		' row alone.
		For iCol = 1 To 14
			For iLin = 1 To 30
				vtDirfGlo(iCol, iLin) = 0
			Next 
		Next 
		
		' This repeats the merge done for a matching key, with the month trackers already reset,
		' so slot 4 is counted again for the new group's first row.
		For iCol = 1 To 13
			' Alteração demanda: 18928
			For iLin = 1 To 3
				vtDirfGlo(iCol, iLin) = vtDirfGlo(iCol, iLin) + vtDirf(iCol, iLin)
			Next 
			For iLin = 5 To 7
				vtDirfGlo(iCol, iLin) = vtDirfGlo(iCol, iLin) + vtDirf(iCol, iLin)
			Next 
			vtDirfGlo(iCol, 11) = vtDirfGlo(iCol, 11) + vtDirf(iCol, 11)
			vtDirfGlo(iCol, 16) = vtDirfGlo(iCol, 16) + vtDirf(iCol, 16)
			For iLin = 21 To 30
				vtDirfGlo(iCol, iLin) = vtDirfGlo(iCol, iLin) + vtDirf(iCol, iLin)
			Next 
			
			If iCol < 13 Then
				If vtDirf(iCol, 1) > 0 And vtDirf(iCol, 4) > 0 Then
					If RendSal > 0 Then
						If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
							vtDirfGlo(iCol, 4) = vtDirfGlo(iCol, 4) + vtDirf(iCol, 4)
							mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
						End If
					End If
					If RendFer > 0 Then
						If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
							vtDirfGlo(iCol, 4) = vtDirfGlo(iCol, 4) + vtDirf(iCol, 4)
							mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
						End If
					End If
					If RendPL > 0 Then
						If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
							vtDirfGlo(iCol, 4) = vtDirfGlo(iCol, 4) + vtDirf(iCol, 4)
							mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
						End If
					End If
				End If
				If vtDirf(iCol, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0 Then
					vtDirfGlo(iCol, 4) = vtDirf(iCol, 4)
				End If
				If vtDirf(iCol, 11) > 0 And vtDirf(iCol, 4) > 0 Then
					vtDirfGlo(iCol, 14) = vtDirfGlo(iCol, 14) + vtDirf(iCol, 4)
				End If
			Else
				If vtDirf(iCol, 4) > 0 Then
					vtDirfGlo(iCol, 4) = vtDirf(iCol, 4)
				End If
			End If
			' FIM Alteração
			
			vtDirf(iCol, 1) = 0
			vtDirf(iCol, 2) = 0
			vtDirf(iCol, 3) = 0
			vtDirf(iCol, 4) = 0
			vtDirf(iCol, 5) = 0
			vtDirf(iCol, 6) = 0
			vtDirf(iCol, 7) = 0
			vtDirf(iCol, 11) = 0
			vtDirf(iCol, 14) = 0
			vtDirf(iCol, 16) = 0
			vtDirf(iCol, 21) = 0
			vtDirf(iCol, 22) = 0
			vtDirf(iCol, 23) = 0
			vtDirf(iCol, 24) = 0
			vtDirf(iCol, 25) = 0
			vtDirf(iCol, 26) = 0
			vtDirf(iCol, 27) = 0
			vtDirf(iCol, 28) = 0
			vtDirf(iCol, 29) = 0
			vtDirf(iCol, 30) = 0
		Next 
		
		' The row's deductions open the new group's monthly buckets, which were emptied while the
		' previous group was closed.
		vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
		
		vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
		DedTotINSS = 0
		DedParcINSS = 0
		RendSal = 0
		RendFer = 0
		RendPL = 0
		Return 0
Saida: 
		Return fGrvDirfCol
		
TrataErro: 
		' Any runtime error is reported with the last saved identifier and external registration,
		' and Resume Saida returns the -1 set below.
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt)
		fGrvDirfCol = -1
		Resume Saida
		
	End Function
End Class
