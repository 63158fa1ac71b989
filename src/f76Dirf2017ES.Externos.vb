' Builds the yearly DIRF totals for external beneficiaries read row by row from the dsethea
' recordset, and writes each finished beneficiary group through fGravaRegDirf. Rows are grouped by
' branch, retention code and CPF or CGC. While these match, the amounts already placed in vtDirf
' for the current row are folded into vtDirfGlo. On a change, the pending vtDirfGlo group has its
' negatives removed, is totalled into row 14 and filtered against the minimum-value text boxes,
' and is written only when its retention-code rules allow. The previous-group fields and the
' vtDirf, vtDirfGlo and vtDirfAux arrays live outside the method and carry state between calls, so
' calls must follow recordset order. The form also closes on its toolbar exit key and loads the
' CPF edit mask each time it is activated.
Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2017ES
    Inherits VBLibrary.VB6Form

    '---------------------------------------------------------------------------------------
    'VARIAVEIS DO RECORDSET DB PARA MONTAGEM DO ARQUIVO
    '---------------------------------------------------------------------------------------


    '---------------------------------------------------------------------------------------
    'TOTAIS PARA VERIFICAR QUANDO ANULAR O REGISTRO 04
    '---------------------------------------------------------------------------------------
	''' <summary>
	''' Closes or extends the pending beneficiary group. It is called with pPtGrv 0 for each row of
	''' dsethea and with pPtGrv 1 to write the last group without starting a new one. When pTpPess
	''' is 1 the identifier comes from behCPF, otherwise from behCGC. Returns 0, or -1 when writing
	''' fails or an error is not retried.
	''' </summary>
	Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		'Verifica se a pessoa física do mesmo responsável tributário já possui registro
		On Error GoTo Trata_Erro
		Dim pfDesf12, codInd, codMes As Short
		
		' Only a per-row call can extend the current group. With pPtGrv 1 no row is compared, so
		' whatever is in vtDirf at that moment is not merged, and the pending group goes straight
		' to the closing checks.
		If pPtGrv = 0 Then
			'FECHAMENTO DE FILIAL
			If ((opRegRec(0).Value)) Then
				' With opRegRec(0) selected the row's own branch number is the group key;
				' otherwise the branch is mapped through vtRegRec, so branches mapped to one value
				' fall into one group.
				filialAtu = dsethea.Fields("behNroFilial").Value
			Else
				filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
			End If
			' A null or blank CPF/CGC becomes an empty identifier. Consecutive rows that both lack
			' it still compare equal and merge, and a group with an empty identifAnt is later
			' skipped rather than written.
			If pTpPess = 1 Then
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
			' Same branch, retention code and identifier as the previous row: the row is folded
			' into the open group and the call returns without writing anything.
			If filialAtu = filialAnt Then
				If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
					If identifAtu = identifAnt Then
						' Columns 1-7 and 21-40 of rows 1 to 13 are summed into vtDirfGlo; columns
						' 41-260 of vtDirf are not carried over.
						For codInd = 1 To 13 Step 1
							For codMes = 1 To 7 Step 1
								vtDirfGlo(codInd, codMes) = vtDirfGlo(codInd, codMes) + vtDirf(codInd, codMes)
							Next codMes
							For codMes = 21 To 30 Step 1
								vtDirfGlo(codInd, codMes) = vtDirfGlo(codInd, codMes) + vtDirf(codInd, codMes)
							Next codMes
							For codMes = 31 To 40 Step 1
								vtDirfGlo(codInd, codMes) = vtDirfGlo(codInd, codMes) + vtDirf(codInd, codMes)
							Next codMes
							'ANULA O 04
							'INFORMACOES DE BPC DO MES DEVEM SER CONSIDERADAS INDEPENDENTEMENTE DO MES DO RECEBIMENTO
							If (vtDirf(codInd, 4) > 0) Then
								' Column 4 was already summed above; a positive current value
								' replaces that sum instead. For example, group 100 and row 30
								' gives 30, while a row value of 0 leaves 100.
								vtDirfGlo(codInd, 4) = vtDirf(codInd, 4)
							End If
							vtDirf(codInd, 4) = 0
							'INFORMACAO DE PREVIDENCIA COMPLEMENTAR PAGA A TERCEIRO
							'CONSIDERAR APENAS COM O MESMO CPF DO RESP E SE TIVER DEPENDENTE COM DEDUCAO
							If (((vtDirf(codInd, 31) > 0) And (vtDirf(codInd, 34) > 0))) Then
								' Column 34 is likewise replaced rather than summed, but only when
								' the row has both column 31 and column 34 positive; otherwise the
								' summed value stays.
								vtDirfGlo(codInd, 34) = vtDirf(codInd, 34)
							End If
							vtDirf(codInd, 34) = 0
							' Clearing every column the row used leaves vtDirf empty for the next
							' row's amounts; without this the same values would be added again on
							' the next call.
							vtDirf(codInd, 1) = 0
							vtDirf(codInd, 2) = 0
							vtDirf(codInd, 3) = 0
							vtDirf(codInd, 4) = 0
							vtDirf(codInd, 5) = 0
							vtDirf(codInd, 6) = 0
							vtDirf(codInd, 7) = 0
							vtDirf(codInd, 21) = 0
							vtDirf(codInd, 22) = 0
							vtDirf(codInd, 23) = 0
							vtDirf(codInd, 24) = 0
							vtDirf(codInd, 25) = 0
							vtDirf(codInd, 26) = 0
							vtDirf(codInd, 27) = 0
							vtDirf(codInd, 28) = 0
							vtDirf(codInd, 29) = 0
							vtDirf(codInd, 30) = 0
							vtDirf(codInd, 31) = 0
							vtDirf(codInd, 32) = 0
							vtDirf(codInd, 33) = 0
							vtDirf(codInd, 34) = 0
							vtDirf(codInd, 35) = 0
							vtDirf(codInd, 36) = 0
							vtDirf(codInd, 37) = 0
							vtDirf(codInd, 38) = 0
							vtDirf(codInd, 39) = 0
							vtDirf(codInd, 40) = 0
							For pfDesf12 = 41 To 260 Step 1
								vtDirf(codInd, pfDesf12) = 0
							Next pfDesf12
						Next codInd
						' RendSal, RendFer and RendPL are reset after every row, whether it
						' extended the group or started a new one.
						RendSal = 0
						RendFer = 0
						RendPL = 0
						fGrvDirfExt = 0
						Exit Function
					End If
				End If
			End If
		End If
		' From here the pending group in vtDirfGlo is closed: negatives are removed, row 14 is
		' totalled, and the retention-code rules choose between writing and discarding.
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		' For these two custom IDs each negative in columns 1-7, 11, 14, 16 and 21-40 is simply
		' floored at 0, and other values are left untouched.
		If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
			'       q7 nao zera campo de rra
			For pfDesf12 = 1 To 13 Step 1
				If vtDirfGlo(pfDesf12, 1) < 0 Then
					vtDirfGlo(pfDesf12, 1) = 0
				End If
				If vtDirfGlo(pfDesf12, 2) < 0 Then
					vtDirfGlo(pfDesf12, 2) = 0
				End If
				If vtDirfGlo(pfDesf12, 3) < 0 Then
					vtDirfGlo(pfDesf12, 3) = 0
				End If
				If vtDirfGlo(pfDesf12, 4) < 0 Then
					vtDirfGlo(pfDesf12, 4) = 0
				End If
				If vtDirfGlo(pfDesf12, 5) < 0 Then
					vtDirfGlo(pfDesf12, 5) = 0
				End If
				If vtDirfGlo(pfDesf12, 6) < 0 Then
					vtDirfGlo(pfDesf12, 6) = 0
				End If
				If vtDirfGlo(pfDesf12, 7) < 0 Then
					vtDirfGlo(pfDesf12, 7) = 0
				End If
				If vtDirfGlo(pfDesf12, 11) < 0 Then
					vtDirfGlo(pfDesf12, 11) = 0
				End If
				If vtDirfGlo(pfDesf12, 14) < 0 Then
					vtDirfGlo(pfDesf12, 14) = 0
				End If
				If vtDirfGlo(pfDesf12, 16) < 0 Then
					vtDirfGlo(pfDesf12, 16) = 0
				End If
				If vtDirfGlo(pfDesf12, 21) < 0 Then
					vtDirfGlo(pfDesf12, 21) = 0
				End If
				If vtDirfGlo(pfDesf12, 22) < 0 Then
					vtDirfGlo(pfDesf12, 22) = 0
				End If
				If vtDirfGlo(pfDesf12, 23) < 0 Then
					vtDirfGlo(pfDesf12, 23) = 0
				End If
				If vtDirfGlo(pfDesf12, 24) < 0 Then
					vtDirfGlo(pfDesf12, 24) = 0
				End If
				If vtDirfGlo(pfDesf12, 25) < 0 Then
					vtDirfGlo(pfDesf12, 25) = 0
				End If
				If vtDirfGlo(pfDesf12, 26) < 0 Then
					vtDirfGlo(pfDesf12, 26) = 0
				End If
				If vtDirfGlo(pfDesf12, 27) < 0 Then
					vtDirfGlo(pfDesf12, 27) = 0
				End If
				If vtDirfGlo(pfDesf12, 28) < 0 Then
					vtDirfGlo(pfDesf12, 28) = 0
				End If
				If vtDirfGlo(pfDesf12, 29) < 0 Then
					vtDirfGlo(pfDesf12, 29) = 0
				End If
				If vtDirfGlo(pfDesf12, 30) < 0 Then
					vtDirfGlo(pfDesf12, 30) = 0
				End If
				If vtDirfGlo(pfDesf12, 31) < 0 Then
					vtDirfGlo(pfDesf12, 31) = 0
				End If
				If vtDirfGlo(pfDesf12, 32) < 0 Then
					vtDirfGlo(pfDesf12, 32) = 0
				End If
				If vtDirfGlo(pfDesf12, 33) < 0 Then
					vtDirfGlo(pfDesf12, 33) = 0
				End If
				If vtDirfGlo(pfDesf12, 34) < 0 Then
					vtDirfGlo(pfDesf12, 34) = 0
				End If
				If vtDirfGlo(pfDesf12, 35) < 0 Then
					vtDirfGlo(pfDesf12, 35) = 0
				End If
				If vtDirfGlo(pfDesf12, 36) < 0 Then
					vtDirfGlo(pfDesf12, 36) = 0
				End If
				If vtDirfGlo(pfDesf12, 37) < 0 Then
					vtDirfGlo(pfDesf12, 37) = 0
				End If
				If vtDirfGlo(pfDesf12, 38) < 0 Then
					vtDirfGlo(pfDesf12, 38) = 0
				End If
				If vtDirfGlo(pfDesf12, 39) < 0 Then
					vtDirfGlo(pfDesf12, 39) = 0
				End If
				If vtDirfGlo(pfDesf12, 40) < 0 Then
					vtDirfGlo(pfDesf12, 40) = 0
				End If
			Next pfDesf12
		Else
			For pfDesf12 = 1 To 13 Step 1
				'INFORMACOES DE BPC ZERADOS SERAO ZERADAS TB RRA
				If vtDirfGlo(pfDesf12, 1) <= 0 Then
					' When column 1 of a row is zero or negative, columns 1-7 of that row are
					' wiped, and columns 11, 14 and 16 are wiped too if column 11 is also not
					' positive. A row with a positive column 1 keeps its columns 2-7 as they are,
					' even negative ones.
					vtDirfGlo(pfDesf12, 1) = 0
					vtDirfGlo(pfDesf12, 2) = 0
					vtDirfGlo(pfDesf12, 3) = 0
					vtDirfGlo(pfDesf12, 4) = 0
					vtDirfGlo(pfDesf12, 5) = 0
					vtDirfGlo(pfDesf12, 6) = 0
					vtDirfGlo(pfDesf12, 7) = 0
					If vtDirfGlo(pfDesf12, 11) <= 0 Then
						vtDirfGlo(pfDesf12, 11) = 0
						vtDirfGlo(pfDesf12, 14) = 0
						vtDirfGlo(pfDesf12, 16) = 0
					End If
				End If
				' Columns 21-40 are floored at 0 one by one, independently of column 1.
				If vtDirfGlo(pfDesf12, 21) < 0 Then
					vtDirfGlo(pfDesf12, 21) = 0
				End If
				If vtDirfGlo(pfDesf12, 22) < 0 Then
					vtDirfGlo(pfDesf12, 22) = 0
				End If
				If vtDirfGlo(pfDesf12, 23) < 0 Then
					vtDirfGlo(pfDesf12, 23) = 0
				End If
				If vtDirfGlo(pfDesf12, 24) < 0 Then
					vtDirfGlo(pfDesf12, 24) = 0
				End If
				If vtDirfGlo(pfDesf12, 25) < 0 Then
					vtDirfGlo(pfDesf12, 25) = 0
				End If
				If vtDirfGlo(pfDesf12, 26) < 0 Then
					vtDirfGlo(pfDesf12, 26) = 0
				End If
				If vtDirfGlo(pfDesf12, 27) < 0 Then
					vtDirfGlo(pfDesf12, 27) = 0
				End If
				If vtDirfGlo(pfDesf12, 28) < 0 Then
					vtDirfGlo(pfDesf12, 28) = 0
				End If
				If vtDirfGlo(pfDesf12, 29) < 0 Then
					vtDirfGlo(pfDesf12, 29) = 0
				End If
				If vtDirfGlo(pfDesf12, 30) < 0 Then
					vtDirfGlo(pfDesf12, 30) = 0
				End If
				If vtDirfGlo(pfDesf12, 31) < 0 Then
					vtDirfGlo(pfDesf12, 31) = 0
				End If
				If vtDirfGlo(pfDesf12, 32) < 0 Then
					vtDirfGlo(pfDesf12, 32) = 0
				End If
				If vtDirfGlo(pfDesf12, 33) < 0 Then
					vtDirfGlo(pfDesf12, 33) = 0
				End If
				If vtDirfGlo(pfDesf12, 34) < 0 Then
					vtDirfGlo(pfDesf12, 34) = 0
				End If
				If vtDirfGlo(pfDesf12, 35) < 0 Then
					vtDirfGlo(pfDesf12, 35) = 0
				End If
				If vtDirfGlo(pfDesf12, 36) < 0 Then
					vtDirfGlo(pfDesf12, 36) = 0
				End If
				If vtDirfGlo(pfDesf12, 37) < 0 Then
					vtDirfGlo(pfDesf12, 37) = 0
				End If
				If vtDirfGlo(pfDesf12, 38) < 0 Then
					vtDirfGlo(pfDesf12, 38) = 0
				End If
				If vtDirfGlo(pfDesf12, 39) < 0 Then
					vtDirfGlo(pfDesf12, 39) = 0
				End If
				If vtDirfGlo(pfDesf12, 40) < 0 Then
					vtDirfGlo(pfDesf12, 40) = 0
				End If
			Next pfDesf12
		End If
		' Row 14 holds the group totals over rows 1-13 for columns 1-7, 11 and 21-40; columns 14
		' and 16 get no total. Row 14 starts from zero because the whole array is cleared whenever
		' a group is started below.
		For codInd = 1 To 13 Step 1
			For codMes = 1 To 7 Step 1
				vtDirfGlo(14, codMes) = vtDirfGlo(14, codMes) + vtDirfGlo(codInd, codMes)
			Next codMes
			vtDirfGlo(14, 11) = vtDirfGlo(14, 11) + vtDirfGlo(codInd, 11)
			vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(codInd, 21)
			vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(codInd, 22)
			vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(codInd, 23)
			vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(codInd, 24)
			vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(codInd, 25)
			vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(codInd, 26)
			vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(codInd, 27)
			vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(codInd, 28)
			vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(codInd, 29)
			vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(codInd, 30)
			vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(codInd, 31)
			vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(codInd, 32)
			vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(codInd, 33)
			vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(codInd, 34)
			vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(codInd, 35)
			vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(codInd, 36)
			vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(codInd, 37)
			vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(codInd, 38)
			vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(codInd, 39)
			vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(codInd, 40)
		Next codInd
		'ZERAR TUDO SE FOR MENOR QUE x,xx
		If vtDirfGlo(14, 22) < txValAnualMinimo.Text Then
			' When the group total of column 22, 26, 27 or 28 is under the minimum typed in
			' txValAnualMinimo, that column is zeroed in every row, the total included. Each
			' column is judged alone: a total of 40 against a minimum of 50 clears only that
			' column.
			For codInd = 1 To 14 Step 1
				vtDirfGlo(codInd, 22) = 0
			Next codInd
		End If
		If vtDirfGlo(14, 26) < txValAnualMinimo.Text Then
			For codInd = 1 To 14 Step 1
				vtDirfGlo(codInd, 26) = 0
			Next codInd
		End If
		If vtDirfGlo(14, 27) < txValAnualMinimo.Text Then
			For codInd = 1 To 14 Step 1
				vtDirfGlo(codInd, 27) = 0
			Next codInd
		End If
		If vtDirfGlo(14, 28) < txValAnualMinimo.Text Then
			For codInd = 1 To 14 Step 1
				vtDirfGlo(codInd, 28) = 0
			Next codInd
		End If
		' TotRendIsentos adds the row 14 totals of columns 21-40 after the minimum filters, so
		' columns just zeroed no longer count.
		TotRendIsentos = 0
		For codMes = 1 To 10 Step 1
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, codMes + 20)
		Next codMes
		For codMes = 1 To 10 Step 1
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, codMes + 30)
		Next codMes
		' The retention code of the pending group, not of the current row, chooses the rule. For
		' 0561 a positive column 3 total always writes. Otherwise, reaching txValAnualMinimo with
		' column 1 (plus column 11 when chkExigSusp is checked) writes, and the cases below decide
		' the rest. Any branch that ends without a GoTo drops through to Grava_Reg and writes.
		If codRetAnt = "0561" Then
			If vtDirfGlo(14, 3) > 0 Then
				GoTo Grava_Reg
			ElseIf chkExigSusp.Value = 0 Then
				If vtDirfGlo(14, 1) >= txValAnualMinimo.Text Then
					GoTo Grava_Reg
				ElseIf chkTratamAbono.Value = 1 Then
					' With chkTratamAbono checked, a below-minimum group is written only when
					' TotRendIsentos is non-zero and exceeds the column 23 total. For example, 500
					' against 200 writes, while 200 against 200 discards.
					If (TotRendIsentos <> 0) And (TotRendIsentos > vtDirfGlo(14, 23)) Then
					Else
						GoTo Reinicia_Arr
					End If
				ElseIf TotRendIsentos = 0 Then
					GoTo Reinicia_Arr
				End If
			Else
				' With chkExigSusp checked, any positive column 11 total writes even when the sum
				' stays under the minimum.
				If (vtDirfGlo(14, 1) + vtDirfGlo(14, 11)) >= txValAnualMinimo.Text Then
					GoTo Grava_Reg
				ElseIf vtDirfGlo(14, 11) > 0 Then
				Else
					GoTo Reinicia_Arr
				End If
			End If
		ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
			' For 0588 and 3208 the test uses txVal with a strict greater-than, so a column 1
			' total equal to txVal does not write by itself; the group is still written when
			' TotRendIsentos is non-zero.
			If vtDirfGlo(14, 3) > 0 Then
				GoTo Grava_Reg
			ElseIf chkExigSusp.Value = 0 Then
				If vtDirfGlo(14, 1) > txVal.Text Then
					GoTo Grava_Reg
				ElseIf TotRendIsentos = 0 Then
					GoTo Reinicia_Arr
				End If
			Else
				If (vtDirfGlo(14, 1) + vtDirfGlo(14, 11)) > txVal.Text Then
					GoTo Grava_Reg
				ElseIf vtDirfGlo(14, 11) > 0 Then
				Else
					GoTo Reinicia_Arr
				End If
			End If
		Else
			' Any other code writes when the column 3 or column 1 total is positive, or when
			' TotRendIsentos is non-zero; only a group with all three at zero is discarded.
			If vtDirfGlo(14, 3) > 0 Then
				GoTo Grava_Reg
			ElseIf vtDirfGlo(14, 1) > 0 Then
				GoTo Grava_Reg
			ElseIf TotRendIsentos = 0 Then
				GoTo Reinicia_Arr
			End If
		End If
Grava_Reg: 
		' With chkExigSusp checked, columns 1-7 and 21-40 of rows 1-13 are zeroed before writing,
		' while columns 11, 14 and 16 and the row 14 totals are kept. Columns 41-260 are cleared
		' in vtDirf, not in vtDirfGlo.
		If chkExigSusp.Value = 1 Then
			For codInd = 1 To 13 Step 1
				vtDirfGlo(codInd, 1) = 0
				vtDirfGlo(codInd, 2) = 0
				vtDirfGlo(codInd, 3) = 0
				vtDirfGlo(codInd, 4) = 0
				vtDirfGlo(codInd, 5) = 0
				vtDirfGlo(codInd, 6) = 0
				vtDirfGlo(codInd, 7) = 0
				vtDirfGlo(codInd, 21) = 0
				vtDirfGlo(codInd, 22) = 0
				vtDirfGlo(codInd, 23) = 0
				vtDirfGlo(codInd, 24) = 0
				vtDirfGlo(codInd, 25) = 0
				vtDirfGlo(codInd, 26) = 0
				vtDirfGlo(codInd, 27) = 0
				vtDirfGlo(codInd, 28) = 0
				vtDirfGlo(codInd, 29) = 0
				vtDirfGlo(codInd, 30) = 0
				vtDirfGlo(codInd, 31) = 0
				vtDirfGlo(codInd, 32) = 0
				vtDirfGlo(codInd, 33) = 0
				vtDirfGlo(codInd, 34) = 0
				vtDirfGlo(codInd, 35) = 0
				vtDirfGlo(codInd, 36) = 0
				vtDirfGlo(codInd, 37) = 0
				vtDirfGlo(codInd, 38) = 0
				vtDirfGlo(codInd, 39) = 0
				vtDirfGlo(codInd, 40) = 0
				For pfDesf12 = 41 To 260 Step 1
					vtDirf(codInd, pfDesf12) = 0
				Next pfDesf12
			Next codInd
		End If
		' An empty identifier means the group has no CPF/CGC, so nothing is written and the code
		' goes on to start the next group.
		If identifAnt = "" Then
		Else
			'GERACAO DO LAYOUT DA DIRF A PARTIR DO REGISTRO 1 AO 14 POIS O PODE
			'TER RRA MAS NAO POSSUI OUTROS REGISTROS
			For codInd = 1 To 14 Step 1
				' vtDirfAux is cleared over all 14 rows and 260 columns before each write, so no
				' values from the previous write remain in it.
				For codMes = 1 To 260 Step 1
					vtDirfAux(codInd, codMes) = 0
				Next codMes
			Next codInd
			' A failed write stops the run: the message names the identifier, matrExtAnt and
			' NROLINHAERRO, and -1 is returned without starting a new group, so the previous-group
			' fields still describe the failed group.
			If Not fGravaRegDirf(pTpPess) Then
				MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.Critical, "Erro Geração DIRF")
				fGrvDirfExt = -1
				Exit Function
			End If
			DoEvents6()
		End If
Reinicia_Arr: 
		' The final call stops here: nothing is read from dsethea, and the return value stays at
		' the Short default of 0.
		If pPtGrv = 1 Then
			Exit Function
		End If
		' The current row becomes the new group key; codPesAnt is also copied to matrExtAnt, which
		' the error messages show.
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
		' The whole 14 by 260 vtDirfGlo, row 14 totals included, is cleared before the current
		' row's amounts seed the new group, using the same columns as the merge step.
		For codInd = 1 To 14 Step 1
			For codMes = 1 To 260 Step 1
				vtDirfGlo(codInd, codMes) = 0
			Next codMes
		Next codInd
		For codInd = 1 To 13 Step 1
			For codMes = 1 To 7 Step 1
				vtDirfGlo(codInd, codMes) = vtDirfGlo(codInd, codMes) + vtDirf(codInd, codMes)
			Next codMes
			For codMes = 21 To 30 Step 1
				vtDirfGlo(codInd, codMes) = vtDirfGlo(codInd, codMes) + vtDirf(codInd, codMes)
			Next codMes
			For codMes = 31 To 40 Step 1
				vtDirfGlo(codInd, codMes) = vtDirfGlo(codInd, codMes) + vtDirf(codInd, codMes)
			Next codMes
			vtDirf(codInd, 1) = 0
			vtDirf(codInd, 2) = 0
			vtDirf(codInd, 3) = 0
			vtDirf(codInd, 4) = 0
			vtDirf(codInd, 5) = 0
			vtDirf(codInd, 6) = 0
			vtDirf(codInd, 7) = 0
			vtDirf(codInd, 21) = 0
			vtDirf(codInd, 22) = 0
			vtDirf(codInd, 23) = 0
			vtDirf(codInd, 24) = 0
			vtDirf(codInd, 25) = 0
			vtDirf(codInd, 26) = 0
			vtDirf(codInd, 27) = 0
			vtDirf(codInd, 28) = 0
			vtDirf(codInd, 29) = 0
			vtDirf(codInd, 30) = 0
			vtDirf(codInd, 31) = 0
			vtDirf(codInd, 32) = 0
			vtDirf(codInd, 33) = 0
			vtDirf(codInd, 34) = 0
			vtDirf(codInd, 35) = 0
			vtDirf(codInd, 36) = 0
			vtDirf(codInd, 37) = 0
			vtDirf(codInd, 38) = 0
			vtDirf(codInd, 39) = 0
			vtDirf(codInd, 40) = 0
			For pfDesf12 = 41 To 260 Step 1
				vtDirf(codInd, pfDesf12) = 0
			Next pfDesf12
		Next codInd
		RendSal = 0
		RendFer = 0
		RendPL = 0
		fGrvDirfExt = 0
TrataFim: 
		Exit Function
Trata_Erro: 
		Dim lRet As Short
		' CR_TrataErros decides recovery: 4 retries the failing statement, 5 continues after it,
		' and any other answer returns -1.
		lRet = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Identificador: " & identifAnt & " Matr.: " & matrExtAnt)
		Select Case lRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGrvDirfExt = -1
		Resume TrataFim
	End Function
	
	Private Sub CRTBAR1_Clicado(ByVal Button As Object) Handles CRTBAR1.Clicado
		On Error GoTo Trata_Erro
		' Only the SAI key unloads the form; other buttons do nothing here.
		If Button.Key = "SAI" Then
			Unload6((Me))
		End If
		Exit Sub
Trata_Erro: 
		Dim lRet As Short
		lRet = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
	End Sub
	
	Private Sub Form_Activate() Handles Me.Activate
		
		' The CPF mask is read on every activation. A positive result shows message 32, yet
		' txeCPF.Format is still set from whatever CPFFormat then holds.
		If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
			oErr.CR_Msg(32, 16, "Crítica")
		End If
		txeCPF.Format = CPFFormat
		
	End Sub
	
End Class
