' Groups consecutive rows of the dsethea recordset into one DIRF beneficiary total and writes each
' finished group through fGravaRegDirf. fGrvDirfExt works as a control break. While branch,
' retention code and CPF/CGC stay the same, it folds the per-row matrix vtDirf into the running
' matrix vtDirfGlo. When a key changes, or on a flush call, it normalises and totals vtDirfGlo,
' decides whether the group is written, and then starts a new group. Form-level "Ant" variables
' carry the previous keys between calls, so rows of one beneficiary must be adjacent. The form
' also handles the exit button and loads the CPF edit mask on activation.
Option Strict Off
Option Explicit On

Imports VBLibrary
Partial Friend Class f76Dirf2017RRA
	Inherits VBLibrary.VB6Form
	
    '    Funcao.: Monta Arquivo para Emissao de DIRF(Rendimentos  ' |
    '             de Residentes no Exterior)                      ' |
	
	Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        Dim ic, ii As Short
		
        On Error GoTo TrataErro
		
		fGrvDirfExt = 0
		' Keys are compared only on normal rows; with pPtGrv nonzero the pending group always goes
		' on to the write decision.
		If pPtGrv = 0 Then
			
			' With option 0 the branch number is used as read; otherwise it is translated through
			' vtRegRec, so rows whose branches map to the same value fall into one group.
			If opRegRec.Item(0).Value = True Then 
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else 
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If
			
			If pTpPess = 1 Then
				' A null or blank CPF becomes an empty identifier, so such rows with the same
				' branch and code merge with each other.
				If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then 
					identifAtu = ""
				Else 
                    identifAtu = dsethea.Fields("behCPF").Value
                End If
			Else 
				If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then 
					identifAtu = ""
				Else 
                    identifAtu = dsethea.Fields("behCGC").Value
                End If
			End If
			' Same branch, code and identifier as the previous row means the row is folded into
			' the current group and the function returns without writing.
			If filialAtu = filialAnt Then 
				If dsethea.Fields("behCodRetencao").Value = codRetAnt Then 
					If identifAtu = identifAnt Then 
						' Only columns 1 to 7 and 21 to 40 are summed; columns 8 to 20 are not
						' carried across rows here.
						For ic = 1 To 13
							For ii = 1 To 7
								vtDirfGlo(ic, ii) = vtDirfGlo(ic, ii) + vtDirf(ic, ii)
							Next ii
							For ii = 21 To 30
								vtDirfGlo(ic, ii) = vtDirfGlo(ic, ii) + vtDirf(ic, ii)
							Next ii
							For ii = 31 To 40
								vtDirfGlo(ic, ii) = vtDirfGlo(ic, ii) + vtDirf(ic, ii)
							Next ii
							' Column 4 is not a running sum. After the addition it is overwritten
							' with the latest positive row value: a group value of 100 plus a row
							' value of 50 gives 150, then 50. A zero or negative row value keeps
							' the sum.
							If vtDirf(ic, 4) > 0 Then 
								vtDirfGlo(ic, 4) = vtDirf(ic, 4)
							End If
							vtDirf(ic, 4) = 0
							' Column 34 likewise takes the row value, but only when both columns
							' 31 and 34 of the row are positive.
							If vtDirf(ic, 31) > 0 And vtDirf(ic, 34) > 0 Then 
								vtDirfGlo(ic, 34) = vtDirf(ic, 34)
							End If
							' vtDirf is cleared so the next row starts from zero; otherwise its
							' values would be added again on the next fold.
							vtDirf(ic, 34) = 0
							vtDirf(ic, 1) = 0
							vtDirf(ic, 2) = 0
							vtDirf(ic, 3) = 0
							vtDirf(ic, 4) = 0
							vtDirf(ic, 5) = 0
							vtDirf(ic, 6) = 0
							vtDirf(ic, 7) = 0
							vtDirf(ic, 21) = 0
							vtDirf(ic, 22) = 0
							vtDirf(ic, 23) = 0
							vtDirf(ic, 24) = 0
							vtDirf(ic, 25) = 0
							vtDirf(ic, 26) = 0
							vtDirf(ic, 27) = 0
							vtDirf(ic, 28) = 0
							vtDirf(ic, 29) = 0
							vtDirf(ic, 30) = 0
							vtDirf(ic, 31) = 0
							vtDirf(ic, 32) = 0
							vtDirf(ic, 33) = 0
							vtDirf(ic, 34) = 0
							vtDirf(ic, 35) = 0
							vtDirf(ic, 36) = 0
							vtDirf(ic, 37) = 0
							vtDirf(ic, 38) = 0
							vtDirf(ic, 39) = 0
							vtDirf(ic, 40) = 0
							For ii = 41 To 260
								vtDirf(ic, ii) = 0
							Next ii
						Next ic
						' The per-row subtotals are reset together with vtDirf.
						RendSal = 0
						RendFer = 0
						RendPL = 0
						fGrvDirfExt = 0
						Exit Function
					End If
				End If
			End If
		End If
		
		' Reached on a key change or a flush call; vtDirfGlo now holds the complete previous
		' group.
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		
		' For these two custom IDs, each negative cell is clamped to zero independently.
		If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
			For ic = 1 To 13
				If vtDirfGlo(ic, 1) < 0 Then vtDirfGlo(ic, 1) = 0
				If vtDirfGlo(ic, 2) < 0 Then vtDirfGlo(ic, 2) = 0
				If vtDirfGlo(ic, 3) < 0 Then vtDirfGlo(ic, 3) = 0
				If vtDirfGlo(ic, 4) < 0 Then vtDirfGlo(ic, 4) = 0
				If vtDirfGlo(ic, 5) < 0 Then vtDirfGlo(ic, 5) = 0
				If vtDirfGlo(ic, 6) < 0 Then vtDirfGlo(ic, 6) = 0
				If vtDirfGlo(ic, 7) < 0 Then vtDirfGlo(ic, 7) = 0
				If vtDirfGlo(ic, 11) < 0 Then vtDirfGlo(ic, 11) = 0
				If vtDirfGlo(ic, 14) < 0 Then vtDirfGlo(ic, 14) = 0
				If vtDirfGlo(ic, 16) < 0 Then vtDirfGlo(ic, 16) = 0
				If vtDirfGlo(ic, 21) < 0 Then vtDirfGlo(ic, 21) = 0
				If vtDirfGlo(ic, 22) < 0 Then vtDirfGlo(ic, 22) = 0
				If vtDirfGlo(ic, 23) < 0 Then vtDirfGlo(ic, 23) = 0
				If vtDirfGlo(ic, 24) < 0 Then vtDirfGlo(ic, 24) = 0
				If vtDirfGlo(ic, 25) < 0 Then vtDirfGlo(ic, 25) = 0
				If vtDirfGlo(ic, 26) < 0 Then vtDirfGlo(ic, 26) = 0
				If vtDirfGlo(ic, 27) < 0 Then vtDirfGlo(ic, 27) = 0
				If vtDirfGlo(ic, 28) < 0 Then vtDirfGlo(ic, 28) = 0
				If vtDirfGlo(ic, 29) < 0 Then vtDirfGlo(ic, 29) = 0
				If vtDirfGlo(ic, 30) < 0 Then vtDirfGlo(ic, 30) = 0
				If vtDirfGlo(ic, 31) < 0 Then vtDirfGlo(ic, 31) = 0
				If vtDirfGlo(ic, 32) < 0 Then vtDirfGlo(ic, 32) = 0
				If vtDirfGlo(ic, 33) < 0 Then vtDirfGlo(ic, 33) = 0
				If vtDirfGlo(ic, 34) < 0 Then vtDirfGlo(ic, 34) = 0
				If vtDirfGlo(ic, 35) < 0 Then vtDirfGlo(ic, 35) = 0
				If vtDirfGlo(ic, 36) < 0 Then vtDirfGlo(ic, 36) = 0
				If vtDirfGlo(ic, 37) < 0 Then vtDirfGlo(ic, 37) = 0
				If vtDirfGlo(ic, 38) < 0 Then vtDirfGlo(ic, 38) = 0
				If vtDirfGlo(ic, 39) < 0 Then vtDirfGlo(ic, 39) = 0
				If vtDirfGlo(ic, 40) < 0 Then vtDirfGlo(ic, 40) = 0
			Next ic
		Else
			' Otherwise, a row whose column 1 is not positive loses columns 1 to 7. It also loses
			' 11, 14 and 16 when column 11 is not positive either. Columns 21 to 40 are only
			' clamped at zero.
			For ic = 1 To 13
				If vtDirfGlo(ic, 1) <= 0 Then
					vtDirfGlo(ic, 1) = 0
					vtDirfGlo(ic, 2) = 0
					vtDirfGlo(ic, 3) = 0
					vtDirfGlo(ic, 4) = 0
					vtDirfGlo(ic, 5) = 0
					vtDirfGlo(ic, 6) = 0
					vtDirfGlo(ic, 7) = 0
					If vtDirfGlo(ic, 11) <= 0 Then
						vtDirfGlo(ic, 11) = 0
						vtDirfGlo(ic, 14) = 0
						vtDirfGlo(ic, 16) = 0
					End If
				End If
				If vtDirfGlo(ic, 21) < 0 Then vtDirfGlo(ic, 21) = 0
				If vtDirfGlo(ic, 22) < 0 Then vtDirfGlo(ic, 22) = 0
				If vtDirfGlo(ic, 23) < 0 Then vtDirfGlo(ic, 23) = 0
				If vtDirfGlo(ic, 24) < 0 Then vtDirfGlo(ic, 24) = 0
				If vtDirfGlo(ic, 25) < 0 Then vtDirfGlo(ic, 25) = 0
				If vtDirfGlo(ic, 26) < 0 Then vtDirfGlo(ic, 26) = 0
				If vtDirfGlo(ic, 27) < 0 Then vtDirfGlo(ic, 27) = 0
				If vtDirfGlo(ic, 28) < 0 Then vtDirfGlo(ic, 28) = 0
				If vtDirfGlo(ic, 29) < 0 Then vtDirfGlo(ic, 29) = 0
				If vtDirfGlo(ic, 30) < 0 Then vtDirfGlo(ic, 30) = 0
				If vtDirfGlo(ic, 31) < 0 Then vtDirfGlo(ic, 31) = 0
				If vtDirfGlo(ic, 32) < 0 Then vtDirfGlo(ic, 32) = 0
				If vtDirfGlo(ic, 33) < 0 Then vtDirfGlo(ic, 33) = 0
				If vtDirfGlo(ic, 34) < 0 Then vtDirfGlo(ic, 34) = 0
				If vtDirfGlo(ic, 35) < 0 Then vtDirfGlo(ic, 35) = 0
				If vtDirfGlo(ic, 36) < 0 Then vtDirfGlo(ic, 36) = 0
				If vtDirfGlo(ic, 37) < 0 Then vtDirfGlo(ic, 37) = 0
				If vtDirfGlo(ic, 38) < 0 Then vtDirfGlo(ic, 38) = 0
				If vtDirfGlo(ic, 39) < 0 Then vtDirfGlo(ic, 39) = 0
				If vtDirfGlo(ic, 40) < 0 Then vtDirfGlo(ic, 40) = 0
			Next ic
		End If
		'Totalizar valores a serem retidos. Somando tributos e imposto retido
		For ic = 1 To 13
			' Row 14 starts at zero because vtDirfGlo is cleared when a group begins, so it ends
			' as the sum of rows 1 to 13.
			For ii = 1 To 7
				vtDirfGlo(14, ii) = vtDirfGlo(14, ii) + vtDirfGlo(ic, ii)
			Next ii
			vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(ic, 21)
			vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(ic, 22)
			vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(ic, 23)
			vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(ic, 24)
			vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(ic, 25)
			vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(ic, 26)
			vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(ic, 27)
			vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(ic, 28)
			vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(ic, 29)
			vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(ic, 30)
			vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(ic, 31)
			vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(ic, 32)
			vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(ic, 33)
			vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(ic, 34)
			vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(ic, 35)
			vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(ic, 36)
			vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(ic, 37)
			vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(ic, 38)
			vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(ic, 39)
			vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(ic, 40)
		Next ic
		'Verifica Valor Anual Minimo para Retencao Impostos
		If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
			For ic = 1 To 14
				vtDirfGlo(ic, 22) = 0
			Next ic
		End If
		'Valores de Plano de Saude nao sao isentos
		If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
			For ic = 1 To 14
				vtDirfGlo(ic, 26) = 0
			Next ic
		End If
		' Columns 26 to 28 follow the same minimum rule as column 22.
		If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
			For ic = 1 To 14
				vtDirfGlo(ic, 27) = 0
			Next ic
		End If
		If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
			For ic = 1 To 14
				vtDirfGlo(ic, 28) = 0
			Next ic
		End If
		
		If True Then
			'84976
			'Verificar se existem rendimentos isentos
			TotRendIsentos = 0
			' TotRendIsentos adds the row 14 totals of columns 21 to 30 (ic + 20) and 31 to 40 (ic
			' + 30).
			For ic = 1 To 10
				TotRendIsentos = TotRendIsentos + vtDirfGlo(14, ic + 20)
			Next ic
			For ic = 1 To 10
				TotRendIsentos = TotRendIsentos + vtDirfGlo(14, ic + 30)
			Next ic
			' Each branch jumps to GrvExterior (write) or PulaExterior (skip). A path that takes
			' neither GoTo falls through to GrvExterior, so the group is written.
			If codRetAnt = "0561" Then 
				' For code 0561, a positive column 3 total always writes. Otherwise, with
				' chkExigSusp unchecked, the column 1 total must reach the minimum (>=).
				If vtDirfGlo(14, 3) <= 0 Then 
					If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then 
						If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
							GoTo GrvExterior
						Else
							' Below the minimum with chkTratamAbono checked, the group is written
							' only when TotRendIsentos is nonzero and exceeds the column 23 total.
							' For example, exempt amounts of 800 against a column 23 total of 800
							' are skipped.
							If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then 
								If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
								Else
									GoTo PulaExterior
								End If
							Else 
								If TotRendIsentos = 0 Then
									GoTo PulaExterior
								End If
							End If
						End If
					Else 
						' With chkExigSusp checked, column 11 is added to column 1 for the
						' threshold. The group is skipped only when it falls short and column 11
						' is not positive.
						If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then
							GoTo GrvExterior
						Else
							If vtDirfGlo(14, 11) <= 0 Then
								GoTo PulaExterior
							End If
						End If
					End If
				Else
					GoTo GrvExterior
				End If
			ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then 
				' Codes 0588 and 3208 compare against txVal with a strict > instead of the yearly
				' minimum, and have no chkTratamAbono case.
				If vtDirfGlo(14, 3) <= 0 Then 
					If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then 
						If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
							GoTo GrvExterior
						Else
							If TotRendIsentos = 0 Then
								GoTo PulaExterior
							End If
						End If
					Else 
						If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then
							GoTo GrvExterior
						Else
							If vtDirfGlo(14, 11) <= 0 Then
								GoTo PulaExterior
							End If
						End If
					End If
				Else
					GoTo GrvExterior
				End If
			Else
				' Any other code is written when the column 3 or column 1 total is positive, and
				' skipped only when there are no exempt amounts either.
				If vtDirfGlo(14, 3) > 0 OrElse vtDirfGlo(14, 1) > 0 Then
					GoTo GrvExterior
				Else
					If TotRendIsentos = 0 Then
						GoTo PulaExterior
					End If
				End If
			End If
		GrvExterior: 
			' With chkExigSusp checked, columns 1 to 7 and 21 to 40 of rows 1 to 13 are cleared
			' before writing.
			If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbChecked Then 
				For ic = 1 To 13
					vtDirfGlo(ic, 1) = 0
					vtDirfGlo(ic, 2) = 0
					vtDirfGlo(ic, 3) = 0
					vtDirfGlo(ic, 4) = 0
					vtDirfGlo(ic, 5) = 0
					vtDirfGlo(ic, 6) = 0
					vtDirfGlo(ic, 7) = 0
					vtDirfGlo(ic, 21) = 0
					vtDirfGlo(ic, 22) = 0
					vtDirfGlo(ic, 23) = 0
					vtDirfGlo(ic, 24) = 0
					vtDirfGlo(ic, 25) = 0
					vtDirfGlo(ic, 26) = 0
					vtDirfGlo(ic, 27) = 0
					vtDirfGlo(ic, 28) = 0
					vtDirfGlo(ic, 29) = 0
					vtDirfGlo(ic, 30) = 0
					vtDirfGlo(ic, 31) = 0
					vtDirfGlo(ic, 32) = 0
					vtDirfGlo(ic, 33) = 0
					vtDirfGlo(ic, 34) = 0
					vtDirfGlo(ic, 35) = 0
					vtDirfGlo(ic, 36) = 0
					vtDirfGlo(ic, 37) = 0
					vtDirfGlo(ic, 38) = 0
					vtDirfGlo(ic, 39) = 0
					vtDirfGlo(ic, 40) = 0
					For ii = 41 To 260
						vtDirf(ic, ii) = 0
					Next ii
				Next ic
			End If
			' An empty previous identifier skips the write. vtDirfAux is reset over all 14 rows
			' and 260 columns before each call to fGravaRegDirf.
			If identifAnt <> "" Then 
				For ic = 1 To 14
					For ii = 1 To 260
						vtDirfAux(ic, ii) = 0
					Next ii
				Next ic
				
				If Not fGravaRegDirf(pTpPess) Then 
					' The message reports identifAnt, matrExtAnt and NROLINHAERRO, and the
					' function returns -1.
					VB6Methods.MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.Critical, "Erro Geração DIRF")
					fGrvDirfExt = -1
					Exit Function
				End If
				' Yields to the message loop after each written group so the form stays
				' responsive.
				VB6Methods.DoEvents6()
			End If
		End If
		
PulaExterior: 
		
		' A flush call ends here, after the last group has been handled.
		If pPtGrv = 1 Then Exit Function
		
		' The current row's keys become the previous keys compared on the next call.
		filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt
		If pTpPess = 1 Then
			If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then 
				identifAnt = ""
			Else 
                identifAnt = dsethea.Fields("behCPF").Value
            End If
		Else 
			If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then 
				identifAnt = ""
			Else 
                identifAnt = dsethea.Fields("behCGC").Value
            End If
		End If
		identifAtu = identifAnt
		
		' vtDirfGlo is cleared in all 14 rows so the totals and filters see only the new group.
		For ic = 1 To 14
			For ii = 1 To 260
				vtDirfGlo(ic, ii) = 0
			Next ii
		Next ic
		
		'Zera vetor RRA
		For ic = 0 To 9
			vtDirfRRA(ic).CodRetencao = ""
			vtDirfRRA(ic).DeclPagador = ""
			vtDirfRRA(ic).IdTpAdv = ""
			vtDirfRRA(ic).InscrAdv = ""
			vtDirfRRA(ic).NomeAdv = ""
			vtDirfRRA(ic).NroProcesso = ""
			vtDirfRRA(ic).VrPgAdv = ""
		Next ic
		
		' Seeds the new group with the current row, using the same fold as the matching-key path
		' but without the column 4 and 34 overrides.
		For ic = 1 To 13
			For ii = 1 To 7
				vtDirfGlo(ic, ii) = vtDirfGlo(ic, ii) + vtDirf(ic, ii)
			Next ii
			For ii = 21 To 30
				vtDirfGlo(ic, ii) = vtDirfGlo(ic, ii) + vtDirf(ic, ii)
			Next ii
			For ii = 31 To 40
				vtDirfGlo(ic, ii) = vtDirfGlo(ic, ii) + vtDirf(ic, ii)
			Next ii
			
			vtDirf(ic, 1) = 0
			vtDirf(ic, 2) = 0
			vtDirf(ic, 3) = 0
			vtDirf(ic, 4) = 0
			vtDirf(ic, 5) = 0
			vtDirf(ic, 6) = 0
			vtDirf(ic, 7) = 0
			vtDirf(ic, 21) = 0
			vtDirf(ic, 22) = 0
			vtDirf(ic, 23) = 0
			vtDirf(ic, 24) = 0
			vtDirf(ic, 25) = 0
			vtDirf(ic, 26) = 0
			vtDirf(ic, 27) = 0
			vtDirf(ic, 28) = 0
			vtDirf(ic, 29) = 0
			vtDirf(ic, 30) = 0
			vtDirf(ic, 31) = 0
			vtDirf(ic, 32) = 0
			vtDirf(ic, 33) = 0
			vtDirf(ic, 34) = 0
			vtDirf(ic, 35) = 0
			vtDirf(ic, 36) = 0
			vtDirf(ic, 37) = 0
			vtDirf(ic, 38) = 0
			vtDirf(ic, 39) = 0
			vtDirf(ic, 40) = 0
			For ii = 41 To 260
				vtDirf(ic, ii) = 0
			Next ii
		Next ic
		
		RendSal = 0
		RendFer = 0
		RendPL = 0
		
		fGrvDirfExt = 0
SaiFuncao: 
		Exit Function
		
TrataErro: 
		' CR_TrataErros chooses the recovery: 4 retries the failing statement, 5 continues with
		' the next one, and any other result returns -1 through SaiFuncao.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt)
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		
		fGrvDirfExt = -1
		Resume SaiFuncao
		
	End Function
	
	''' <summary>
	''' Only the button keyed "SAI" acts, by unloading the form. Errors are shown through
	''' CR_ExibeErros, whose return value is discarded.
	''' </summary>
	Private Sub CRTBAR1_Clicado(ByVal Button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
		On Error GoTo TrataErro
		
		Dim oErro As CRErro80.CRGerenciadorDeErros
		
		Dim sButtonName As String
		
		sButtonName = Button.Key
		Select Case True
			Case sButtonName = "SAI" 'Botao Sair
				VB6Methods.Unload6(Me)
		End Select
		Exit Sub
TrataErro: 
		oErro = CR77Lib.oErr
		Dim ignored As Short
		ignored = oErro.CR_ExibeErros(Err.Number, Err.Description, 16, "Opera" & ChrW(231) & ChrW(227) & "o", 0)
	End Sub
	
	
	''' <summary>
	''' Each activation reloads the CPF mask through CR_fGetMascEdicao. A positive result shows
	''' message 32, but CPFFormat is still applied to txeCPF.
	''' </summary>
	Private Sub Form_Activate() Handles Me.Activate
		
		If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
			CR77Lib.oErr.CR_Msg(32, 16, "Crítica")
		End If
		txeCPF.Format = CPFFormat
		
	End Sub
	
End Class
