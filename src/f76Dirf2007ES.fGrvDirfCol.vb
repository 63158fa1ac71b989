' Builds yearly value rows for one person, branch and retention code from a stream of records and
' writes each finished group through fGravaRegDirf. With pPtGrv = 0, a record whose branch,
' retention code and CPF/CGC identifier match the open group has its vtDirf rows folded into
' vtDirfGlo, and the function returns. Otherwise, or with pPtGrv = 1, the open group is closed:
' INSS deductions are merged, column 6 is netted, negatives are cleared, row 14 totals are built,
' the group is filtered and written. A new group is then seeded from the current record. State is
' shared through form fields, so the caller must refill vtDirf, RendSal, RendFer, RendPL and the
' INSS amounts before each call.
Partial Friend Class f76Dirf2007ES
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Returns 0 when it succeeds or skips a group. Returns -1 when fGravaRegDirf fails or any
	''' runtime error occurs.
	''' </summary>
	Private Function fGrvDirfCol(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		
		'Se pPtGrv = 0 - então é final de filial ou final da gravação
		'Se pPtGrv = 1 - então é para descarregar o Banco
		Dim IndL As Short
		Dim IndC As Short
		
		' On any runtime error, the handler below logs the previous group's branch and external
		' registration number and returns -1.
		On Error GoTo TrataERR
		
		' With pPtGrv = 1, the continuation check is skipped and the open group is flushed
		' straight away.
		If pPtGrv = 0 Then
			' When the first opRegRec option is selected, the raw branch number is the group key.
			' Otherwise it is mapped through vtRegRec.
			If opRegRec(0).Value = True Then 
				filialAtu = dsethea.Fields("fihNroFilial").Value
			Else 
				filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
			End If

			' Person type 1 is keyed by the CPF field and any other type by the CGC field. A null
			' or blank value becomes "", so such records group together.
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
			
			' Same branch, retention code and identifier means the record continues the open
			' group. Its values are added and nothing is written.
			If filialAtu = filialAnt AndAlso dsethea.Fields("tppCodRetencao").Value = codRetAnt AndAlso identifAtu = identifAnt Then
				' Rows 1 to 13 are summed for columns 1–3, 5–7, 11 and 16. Column 4 and row 13
				' need special handling below.
				For IndL = 1 To 13
					For IndC = 1 To 3
						vtDirfGlo(IndL, IndC) = vtDirfGlo(IndL, IndC) + vtDirf(IndL, IndC)
					Next IndC
					For IndC = 5 To 7
						vtDirfGlo(IndL, IndC) = vtDirfGlo(IndL, IndC) + vtDirf(IndL, IndC)
					Next 
					vtDirfGlo(IndL, 11) = vtDirfGlo(IndL, 11) + vtDirf(IndL, 11)
					vtDirfGlo(IndL, 16) = vtDirfGlo(IndL, 16) + vtDirf(IndL, 16)
					If IndL < 13 Then
						' para Deduzir da base de emprestimos os valores de Salário, 13 Sal e Féria
						If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And (pTpPess = 1) And (codRetAnt = "0561") Then
							' Only rows 8 to 12 take the salary, vacation and PL deductions. Row
							' 13 has its own rule further down.
							If (IndL >= 8 And IndL <= 12) Then
								' Salary deduction is capped at 100 per payment month. Example
								' with chkLimDed checked: the first record of a month has RendSal
								' = 60, so 60 is subtracted and vRedAcSL = 60. A later record in
								' the same month has RendSal = 70, so vRendAntSL = 130 and only
								' 100 − 60 = 40 is subtracted. After that vRedAcSL = 100 and
								' nothing more is taken. mesAntSalDD is set inside the row loop,
								' so later rows of the same call take the accumulation branch.
								If (vtDirf(IndL, 1) > 0 And RendSal > 0) Then
									If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSalDD Then
										' With chkLimDed unchecked, the full 100 is taken on the
										' first record of the month. vRedAcSL becomes 100, which
										' blocks any further reduction that month.
										If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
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
										vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedSL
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
											vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedSL
										End If
									End If
								End If
								' Same capped logic for vacation income, tracked by its own month
								' and accumulator fields.
								If (vtDirf(IndL, 1) > 0 And RendFer > 0) Then
									If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFerDD Then
										If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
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
										vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedFer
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
											vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedFer
										End If
									End If
								End If
								' Same capped logic for PL income, tracked separately again.
								If (vtDirf(IndL, 1) > 0 And RendPL > 0) Then
									If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPLDD Then
										If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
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
										vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedPL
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
											vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedPL
										End If
									End If
									
								End If
							End If
						End If
						' Column 4 is added at most once per payment month for each income source.
						' A second record in the same month does not add it again.
						If vtDirf(IndL, 1) > 0 And RendSal > 0 And vtDirf(IndL, 4) > 0 Then
							If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
								vtDirfGlo(IndL, 4) = vtDirfGlo(IndL, 4) + vtDirf(IndL, 4)
								mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
							End If
						End If
						If vtDirf(IndL, 1) > 0 And RendFer > 0 And vtDirf(IndL, 4) > 0 Then
							If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
								vtDirfGlo(IndL, 4) = vtDirfGlo(IndL, 4) + vtDirf(IndL, 4)
								mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
							End If
							
						End If
						If vtDirf(IndL, 1) > 0 And RendPL > 0 And vtDirf(IndL, 4) > 0 Then
							If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
								vtDirfGlo(IndL, 4) = vtDirfGlo(IndL, 4) + vtDirf(IndL, 4)
								mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
							End If
						End If
						' When the record has no salary, vacation or PL income, column 4 is
						' replaced rather than added.
						If (vtDirf(IndL, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0) Then
							vtDirfGlo(IndL, 4) = vtDirf(IndL, 4)
						End If
						' Column 14 collects the column 4 value for rows where column 11 is also
						' positive.
						If vtDirf(IndL, 11) > 0 And vtDirf(IndL, 4) > 0 Then
							vtDirfGlo(IndL, 14) = vtDirfGlo(IndL, 14) + vtDirf(IndL, 4)
						End If
					Else 
						' For row 13, column 4 is overwritten with the record's value instead of
						' being summed.
						If vtDirf(IndL, 4) > 0 Then
							vtDirfGlo(IndL, 4) = vtDirf(IndL, 4)
						End If
						' para Deduzir da base de emprestimos os valores de Salário, 13 Sal e Féria
						If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And (pTpPess = 1) And (codRetAnt = "0561") Then
							' Row 13's deduction is taken once per group, only for payments in
							' months 8 to 12. The amount is column 1 capped at 100, for example 80
							' gives 80 and 250 gives 100. It is a flat 100 when chkLimDed is
							' unchecked.
							If (Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12) Then
								If mes13SalDD = 0 Then
									If vtDirf(IndL, 1) > 0 Then
										If vtDirf(IndL, 1) < 100 Then
											vRed13 = vtDirf(IndL, 1)
										Else 
											vRed13 = 100
										End If
										If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
											vRed13 = 100
										End If
										vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRed13
										mes13SalDD = Month(dsethea.Fields("fihDataPagto").Value)
									End If
								End If
							End If
						End If
					End If
					' Clearing vtDirf after folding stops the values from being added twice.
					' Columns not listed here keep their contents.
					vtDirf(IndL, 1) = 0
					vtDirf(IndL, 2) = 0
					vtDirf(IndL, 3) = 0
					vtDirf(IndL, 4) = 0
					vtDirf(IndL, 5) = 0
					vtDirf(IndL, 6) = 0
					vtDirf(IndL, 7) = 0
					vtDirf(IndL, 11) = 0
					vtDirf(IndL, 14) = 0
					vtDirf(IndL, 16) = 0
				Next IndL
				' INSS deductions are kept by payment month, with row 1 for the total amount and
				' row 2 for the partial amount. They are merged into column 5 only when the group
				' closes.
				vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
				vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
				DedTotINSS = 0
				DedParcINSS = 0
				' Income markers are reset for every record, so the caller must set them again
				' before the next call.
				RendSal = 0
				RendFer = 0
				RendPL = 0
				Exit Function
			End If
		End If
		
		
		' For each month, column 5 gets the total INSS deduction when it is not negative, and the
		' partial amount otherwise. For example, a total of −5 and a partial of 30 adds 30.
		For IndL = 1 To 12
			If vtDedINSS(1, IndL) >= 0 Then
				vtDirfGlo(IndL, 5) = vtDirfGlo(IndL, 5) + vtDedINSS(1, IndL)
			Else 
				vtDirfGlo(IndL, 5) = vtDirfGlo(IndL, 5) + vtDedINSS(2, IndL)
			End If
		Next 
		For IndL = 1 To 12
			vtDedINSS(1, IndL) = 0
			vtDedINSS(2, IndL) = 0
		Next 
		
		' Para ZERAR as variáveis que deduzem da Base de Empréstimo (salário, férias, pl, 13sal).
		mesAntSal = 0
		mesAntFer = 0
		mesAntPL = 0
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		mes13SalDD = 0
		
		' Where columns 16 and 11 are both positive, column 6 is reduced by column 11 and floored
		' at 0. It is then passed through Format6 with a two-decimal mask before being stored
		' back.
		For IndL = 1 To 13
			If vtDirfGlo(IndL, 16) > 0 Then
				If vtDirfGlo(IndL, 11) > 0 Then
					vtDirfGlo(IndL, 6) = vtDirfGlo(IndL, 6) - vtDirfGlo(IndL, 11)
					If vtDirfGlo(IndL, 6) < 0 Then
						vtDirfGlo(IndL, 6) = 0
					End If
					vtDirfGlo(IndL, 6) = VBLibrary.VB6Methods.Format6(vtDirfGlo(IndL, 6), "#,##0.00", 0, 0)
				End If
			End If
		Next IndL

		'Setar zero em todos os componentes da array por coluna
		If (CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057") Then
			' For these two custom IDs, each listed column is floored at zero on its own. In the
			' other branch, a row with column 1 ≤ 0 loses columns 1–7, and loses 11, 14 and 16
			' only when column 11 is also ≤ 0.
			For IndL = 1 To 13
				If vtDirfGlo(IndL, 1) < 0 Then
					vtDirfGlo(IndL, 1) = 0
				End If
				If vtDirfGlo(IndL, 2) < 0 Then
					vtDirfGlo(IndL, 2) = 0
				End If
				If vtDirfGlo(IndL, 3) < 0 Then
					vtDirfGlo(IndL, 3) = 0
				End If
				If vtDirfGlo(IndL, 4) < 0 Then
					vtDirfGlo(IndL, 4) = 0
				End If
				If vtDirfGlo(IndL, 5) < 0 Then
					vtDirfGlo(IndL, 5) = 0
				End If
				If vtDirfGlo(IndL, 6) < 0 Then
					vtDirfGlo(IndL, 6) = 0
				End If
				If vtDirfGlo(IndL, 7) < 0 Then
					vtDirfGlo(IndL, 7) = 0
				End If
				If vtDirfGlo(IndL, 11) < 0 Then
					vtDirfGlo(IndL, 11) = 0
				End If
				If vtDirfGlo(IndL, 14) < 0 Then
					vtDirfGlo(IndL, 14) = 0
				End If
				If vtDirfGlo(IndL, 16) < 0 Then
					vtDirfGlo(IndL, 16) = 0
				End If
			Next IndL
		Else
			For IndL = 1 To 13
				If vtDirfGlo(IndL, 1) <= 0 Then
					vtDirfGlo(IndL, 1) = 0
					vtDirfGlo(IndL, 2) = 0
					vtDirfGlo(IndL, 3) = 0
					vtDirfGlo(IndL, 4) = 0
					vtDirfGlo(IndL, 5) = 0
					vtDirfGlo(IndL, 6) = 0
					vtDirfGlo(IndL, 7) = 0
					If vtDirfGlo(IndL, 11) <= 0 Then
						vtDirfGlo(IndL, 11) = 0
						vtDirfGlo(IndL, 14) = 0
						vtDirfGlo(IndL, 16) = 0
					End If
				End If
			Next IndL
		End If
		
		' Row 14 becomes the sum of rows 1–13. This relies on vtDirfGlo having been fully cleared
		' when the group was opened.
		For IndL = 1 To 13
			For IndC = 1 To 7
				vtDirfGlo(14, IndC) = vtDirfGlo(14, IndC) + vtDirfGlo(IndL, IndC)
			Next 
			vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(IndL, 11)
			vtDirfGlo(14, 14) = vtDirfGlo(14, 14) + vtDirfGlo(IndL, 14)
			vtDirfGlo(14, 16) = vtDirfGlo(14, 16) + vtDirfGlo(IndL, 16)
		Next IndL
		
		' For codes other than "0561", "0588" and "3208", the group is skipped unless the total of
		' column 1 or column 3 is positive. With chkExigSusp checked, it additionally needs a
		' positive column 11.
		If codRetAnt <> "0561" And codRetAnt <> "0588" And codRetAnt <> "3208" Then
			If chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked Then
				If Not (vtDirfGlo(14, 1) > 0 Or vtDirfGlo(14, 3) > 0) Then
					GoTo GravaReg
				End If
			Else 
				If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > 0 Or vtDirfGlo(14, 3) > 0 Then
					If Not (vtDirfGlo(14, 11) > 0) Then
						GoTo GravaReg
					End If
				Else
					GoTo GravaReg
				End If
			End If
		Else 
			' For those three codes, the threshold for column 1 is the value in txVal rather than
			' 0. For example, txVal "1000", a total of 800 and a column 3 of 0 means the group is
			' skipped.
			If chkExigSusp.Value = System.Windows.Forms.CheckState.Unchecked Then
				If Not (vtDirfGlo(14, 1) > txVal.Text Or vtDirfGlo(14, 3) > 0) Then
					GoTo GravaReg
				End If
			Else 
				If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > txVal.Text Or vtDirfGlo(14, 3) > 0 Then
					If Not (vtDirfGlo(14, 11) > 0) Then
						GoTo GravaReg
					End If
				Else
					GoTo GravaReg
				End If
			End If
		End If
		
		' With chkExigSusp checked, columns 1–7 of the monthly rows are zeroed before writing.
		' Columns 11, 14, 16 and the row 14 totals are kept.
		If chkExigSusp.Value = System.Windows.Forms.CheckState.Checked Then
			For IndL = 1 To 13
				vtDirfGlo(IndL, 1) = 0
				vtDirfGlo(IndL, 2) = 0
				vtDirfGlo(IndL, 3) = 0
				vtDirfGlo(IndL, 4) = 0
				vtDirfGlo(IndL, 5) = 0
				vtDirfGlo(IndL, 6) = 0
				vtDirfGlo(IndL, 7) = 0
			Next IndL
		End If
		
		' Groups with an empty identifier are never written. vtDirfAux is cleared before each
		' write so the writer starts from zeros.
		If identifAnt <> "" Then
			For IndL = 1 To 14
				For IndC = 1 To 20
					vtDirfAux(IndL, IndC) = 0
				Next IndC
			Next IndL
			' If the write fails, the function returns -1 before the new group is seeded, so the
			' previous-group fields stay as they were.
			If Not fGravaRegDirf(pTpPess) Then
				fGrvDirfCol = -1
				Exit Function
			End If
			VBLibrary.VB6Methods.DoEvents6()
		End If
		
		
' Skipped groups also jump here, which means they are dropped without being written.
GravaReg: 
		' A final flush stops here because there is no current record to start a new group.
		If pPtGrv = 1 Then
			Exit Function
		End If
		
		' The new group's key and descriptive fields are taken from the current record. These
		' later feed the write and the error message.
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
		' identifAtu is kept equal to the new key so both fields describe the same group.
		identifAtu = identifAnt
		' All 14 rows and 20 columns are cleared, including the row 14 totals, before the first
		' record is added.
		For IndL = 1 To 14
			For IndC = 1 To 20
				vtDirfGlo(IndL, IndC) = 0
			Next IndC
		Next IndL
		
		' The current record is folded into the new group by the same rules as a continuing
		' record.
		For IndL = 1 To 13
			For IndC = 1 To 3
				vtDirfGlo(IndL, IndC) = vtDirfGlo(IndL, IndC) + vtDirf(IndL, IndC)
			Next 
			For IndC = 5 To 7
				vtDirfGlo(IndL, IndC) = vtDirfGlo(IndL, IndC) + vtDirf(IndL, IndC)
			Next 
			vtDirfGlo(IndL, 11) = vtDirfGlo(IndL, 11) + vtDirf(IndL, 11)
			vtDirfGlo(IndL, 16) = vtDirfGlo(IndL, 16) + vtDirf(IndL, 16)
			If IndL < 13 Then
				' para Deduzir da base de emprestimos os valores de Salário, 13 Sal e Féria
				If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And (pTpPess = 1) And (codRetAnt = "0561") Then
					If (IndL >= 8 And IndL <= 12) Then
						If (vtDirf(IndL, 1) > 0 And RendSal > 0) Then
							If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSalDD Then
								If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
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
								vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedSL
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
									vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedSL
								End If
							End If
						End If
						If (vtDirf(IndL, 1) > 0 And RendFer > 0) Then
							If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFerDD Then
								If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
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
								vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedFer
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
									vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedFer
								End If
							End If
						End If
						If (vtDirf(IndL, 1) > 0 And RendPL > 0) Then
							If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPLDD Then
								If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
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
								vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedPL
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
									vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRedPL
								End If
							End If
						End If
					End If
				End If
				If vtDirf(IndL, 1) > 0 And RendSal > 0 And vtDirf(IndL, 4) > 0 Then
					If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntSal Then
						vtDirfGlo(IndL, 4) = vtDirfGlo(IndL, 4) + vtDirf(IndL, 4)
						mesAntSal = Month(dsethea.Fields("fihDataPagto").Value)
					End If
				End If
				If vtDirf(IndL, 1) > 0 And RendFer > 0 And vtDirf(IndL, 4) > 0 Then
					If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntFer Then
						vtDirfGlo(IndL, 4) = vtDirfGlo(IndL, 4) + vtDirf(IndL, 4)
						mesAntFer = Month(dsethea.Fields("fihDataPagto").Value)
					End If
				End If
				If vtDirf(IndL, 1) > 0 And RendPL > 0 And vtDirf(IndL, 4) > 0 Then
					If Month(dsethea.Fields("fihDataPagto").Value) <> mesAntPL Then
						vtDirfGlo(IndL, 4) = vtDirfGlo(IndL, 4) + vtDirf(IndL, 4)
						mesAntPL = Month(dsethea.Fields("fihDataPagto").Value)
					End If
				End If
				If (vtDirf(IndL, 4) > 0 And RendSal = 0 And RendFer = 0 And RendPL = 0) Then
					vtDirfGlo(IndL, 4) = vtDirf(IndL, 4)
				End If
				If vtDirf(IndL, 11) > 0 And vtDirf(IndL, 4) > 0 Then
					vtDirfGlo(IndL, 14) = vtDirfGlo(IndL, 14) + vtDirf(IndL, 4)
				End If
			Else 
				If vtDirf(IndL, 4) > 0 Then
					vtDirfGlo(IndL, 4) = vtDirf(IndL, 4)
				End If
				' para Deduzir da base de emprestimos os valores de Salário, 13 Sal e Féria
				If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And (pTpPess = 1) And (codRetAnt = "0561") Then
					If (Month(dsethea.Fields("fihDataPagto").Value) >= 8 And Month(dsethea.Fields("fihDataPagto").Value) <= 12) Then
						If mes13SalDD = 0 Then
							If vtDirf(IndL, 1) > 0 Then
								If vtDirf(IndL, 1) < 100 Then
									vRed13 = vtDirf(IndL, 1)
								Else 
									vRed13 = 100
								End If
								If chkLimDed.Value = System.Windows.Forms.CheckState.Unchecked Then
									vRed13 = 100
								End If
								vtDirfGlo(IndL, 1) = vtDirfGlo(IndL, 1) - vRed13
								mes13SalDD = Month(dsethea.Fields("fihDataPagto").Value)
							End If
						End If
					End If
				End If
			End If
			vtDirf(IndL, 1) = 0
			vtDirf(IndL, 2) = 0
			vtDirf(IndL, 3) = 0
			vtDirf(IndL, 4) = 0
			vtDirf(IndL, 5) = 0
			vtDirf(IndL, 6) = 0
			vtDirf(IndL, 7) = 0
			vtDirf(IndL, 11) = 0
			vtDirf(IndL, 14) = 0
			vtDirf(IndL, 16) = 0
		Next IndL
		' The current record's INSS deductions open the new group's monthly totals.
		vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(1, Month(dsethea.Fields("fihDataPagto").Value)) + DedTotINSS
		vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) = vtDedINSS(2, Month(dsethea.Fields("fihDataPagto").Value)) + DedParcINSS
		DedTotINSS = 0
		DedParcINSS = 0
		RendSal = 0
		RendFer = 0
		RendPL = 0
		Exit Function
		
Exit_fGrvDirfCol: 
		Exit Function
		
TrataERR: 
		' The message names the previous group, because that is the one being closed when most
		' errors occur.
		Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
		fGrvDirfCol = -1
		' Resuming at the exit label clears the error state and leaves the -1 return value in
		' place.
		Resume Exit_fGrvDirfCol
		
	End Function
End Class
