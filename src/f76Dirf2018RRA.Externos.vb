' Groups a form's per-row DIRF amounts by beneficiary and writes one record per group, and also
' handles a toolbar click and the CPF mask on activation. The caller reads a row from dsethea and
' fills vtDirf, then calls fGrvDirfExt. If the row has the same branch, retention code and
' identifier as the pending group, its amounts are added into vtDirfGlo. Otherwise the pending
' group is clamped, totalled into row 14, tested against thresholds and passed to fGravaRegDirf,
' and the current row then starts a new group. All of this state lives in form-level fields
' (filialAnt, codRetAnt, identifAnt, vtDirf, vtDirfGlo, vtDirfRRA) that persist between calls.
Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2018RRA
	Inherits VBLibrary.VB6Form


	''' <summary>
	''' Returns 0 on success and -1 when writing fails or an error is not resumed; pPtGrv 0 tries a
	''' merge first, and pTpPess 1 reads the identifier from behCPF, any other value from behCGC.
	''' </summary>
	Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		On Error GoTo Trata_Erro

		Dim vErr As Short
		Dim i, iv, j As Short

		'Retorno da Funcao
		'-1 - Erro na Gravação
		' 0 - Gravação OK

		If pPtGrv = 0 Then ' \ Gravação de Totalização

			' With opRegRec(0) selected the row's branch number is used as is; otherwise it is
			' mapped through vtRegRec, indexed by that number.
			If Me.opRegRec(0).Value Then ' \ Empresa Cadastro
				filialAtu = CShort(dsethea.Fields("behNroFilial").Value)
			Else
				filialAtu = CShort(vtRegRec(CInt(dsethea.Fields("behNroFilial").Value)))
			End If

			' A null or blank CPF/CGC becomes "", so such rows can still match a pending group
			' whose identifier is also "".
			If pTpPess = 1 Then

				If IsDBNull(dsethea.Fields("behCPF").Value) Then
					identifAtu = ""
				Else
					If Trim(CStr(dsethea.Fields("behCPF").Value)) = "" Then
						identifAtu = ""
					Else
						identifAtu = CStr(dsethea.Fields("behCPF").Value)
					End If
				End If

			Else

				If IsDBNull(dsethea.Fields("behCGC").Value) Then
					identifAtu = ""
				Else
					If Trim(CStr(dsethea.Fields("behCGC").Value)) = "" Then
						identifAtu = ""
					Else
						identifAtu = CStr(dsethea.Fields("behCGC").Value)
					End If
				End If

			End If

			' All three keys must equal the pending group's keys; for example, same branch and
			' identifier but a different retention code falls through and closes the pending
			' group.
			If filialAtu = filialAnt Then
				If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
					If identifAtu = identifAnt Then
						' Rows 1 to 13 are merged; only columns 1–7 and 21–40 are added, so
						' columns 8–20 of the row are dropped here.
						For iv = 1 To 13
							For j = 1 To 7
								vtDirfGlo(iv, j) = vtDirfGlo(iv, j) + vtDirf(iv, j)
							Next j
							For j = 21 To 30
								vtDirfGlo(iv, j) = vtDirfGlo(iv, j) + vtDirf(iv, j)
							Next j
							For j = 31 To 40
								vtDirfGlo(iv, j) = vtDirfGlo(iv, j) + vtDirf(iv, j)
							Next j
							' Column 4 was just summed above, but a positive new value replaces
							' the sum: pending 100 plus new 30 gives 130, then 30. Column 34 is
							' replaced the same way, but only when column 31 of the new row is
							' also positive.
							If vtDirf(iv, 4) > 0 Then vtDirfGlo(iv, 4) = vtDirf(iv, 4)
							vtDirf(iv, 4) = 0
							'UPGRADE_WARNING: O uso mais elevado de Então/Senão pode causar diferenças em tempo de execução. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
							If vtDirf(iv, 31) > 0 And vtDirf(iv, 34) > 0 Then vtDirfGlo(iv, 34) = vtDirf(iv, 34)
							vtDirf(iv, 34) = 0
							' vtDirf is cleared row by row, including columns 41–260, so the next
							' row's amounts start from zero.
							vtDirf(iv, 1) = 0
							vtDirf(iv, 2) = 0
							vtDirf(iv, 3) = 0

							vtDirf(iv, 4) = 0
							vtDirf(iv, 5) = 0
							vtDirf(iv, 6) = 0
							vtDirf(iv, 7) = 0
							vtDirf(iv, 21) = 0
							vtDirf(iv, 22) = 0

							vtDirf(iv, 23) = 0
							vtDirf(iv, 24) = 0
							vtDirf(iv, 25) = 0
							vtDirf(iv, 26) = 0
							vtDirf(iv, 27) = 0
							vtDirf(iv, 28) = 0
							vtDirf(iv, 29) = 0
							vtDirf(iv, 30) = 0
							vtDirf(iv, 31) = 0
							vtDirf(iv, 32) = 0
							vtDirf(iv, 33) = 0
							vtDirf(iv, 34) = 0
							vtDirf(iv, 35) = 0
							vtDirf(iv, 36) = 0
							vtDirf(iv, 37) = 0
							vtDirf(iv, 38) = 0
							vtDirf(iv, 39) = 0
							vtDirf(iv, 40) = 0
							For i = 41 To 260
								vtDirf(iv, i) = 0
							Next i
						Next iv

						RendSal = 0
						RendFer = 0
						RendPL = 0

						' A merged row returns here without writing anything and without touching
						' row 14 or the pending keys.
						fGrvDirfExt = 0
						Exit Function
					End If
				End If
			End If

		End If

		'Pessoas Jurídicas
		mesAntSalDD = 0
		' Reached when the keys differ or pPtGrv is nonzero; from here the pending group in
		' vtDirfGlo is closed.
		mesAntFerDD = 0
		mesAntPLDD = 0

		' For these two CustomID values each negative cell among columns 1–7, 11, 14, 16 and 21–40
		' is raised to zero on its own.
		If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then

			For iv = 1 To 13
				If vtDirfGlo(iv, 1) < 0 Then vtDirfGlo(iv, 1) = 0
				If vtDirfGlo(iv, 2) < 0 Then vtDirfGlo(iv, 2) = 0
				If vtDirfGlo(iv, 3) < 0 Then vtDirfGlo(iv, 3) = 0
				If vtDirfGlo(iv, 4) < 0 Then vtDirfGlo(iv, 4) = 0
				If vtDirfGlo(iv, 5) < 0 Then vtDirfGlo(iv, 5) = 0
				If vtDirfGlo(iv, 6) < 0 Then vtDirfGlo(iv, 6) = 0
				If vtDirfGlo(iv, 7) < 0 Then vtDirfGlo(iv, 7) = 0

				If vtDirfGlo(iv, 11) < 0 Then vtDirfGlo(iv, 11) = 0
				If vtDirfGlo(iv, 14) < 0 Then vtDirfGlo(iv, 14) = 0
				If vtDirfGlo(iv, 16) < 0 Then vtDirfGlo(iv, 16) = 0

				If vtDirfGlo(iv, 21) < 0 Then vtDirfGlo(iv, 21) = 0
				If vtDirfGlo(iv, 22) < 0 Then vtDirfGlo(iv, 22) = 0
				If vtDirfGlo(iv, 23) < 0 Then vtDirfGlo(iv, 23) = 0
				If vtDirfGlo(iv, 24) < 0 Then vtDirfGlo(iv, 24) = 0
				If vtDirfGlo(iv, 25) < 0 Then vtDirfGlo(iv, 25) = 0
				If vtDirfGlo(iv, 26) < 0 Then vtDirfGlo(iv, 26) = 0
				If vtDirfGlo(iv, 27) < 0 Then vtDirfGlo(iv, 27) = 0
				If vtDirfGlo(iv, 28) < 0 Then vtDirfGlo(iv, 28) = 0
				If vtDirfGlo(iv, 29) < 0 Then vtDirfGlo(iv, 29) = 0
				If vtDirfGlo(iv, 30) < 0 Then vtDirfGlo(iv, 30) = 0
				If vtDirfGlo(iv, 31) < 0 Then vtDirfGlo(iv, 31) = 0
				If vtDirfGlo(iv, 32) < 0 Then vtDirfGlo(iv, 32) = 0
				If vtDirfGlo(iv, 33) < 0 Then vtDirfGlo(iv, 33) = 0
				If vtDirfGlo(iv, 34) < 0 Then vtDirfGlo(iv, 34) = 0
				If vtDirfGlo(iv, 35) < 0 Then vtDirfGlo(iv, 35) = 0
				If vtDirfGlo(iv, 36) < 0 Then vtDirfGlo(iv, 36) = 0
				If vtDirfGlo(iv, 37) < 0 Then vtDirfGlo(iv, 37) = 0
				If vtDirfGlo(iv, 38) < 0 Then vtDirfGlo(iv, 38) = 0
				If vtDirfGlo(iv, 39) < 0 Then vtDirfGlo(iv, 39) = 0
				If vtDirfGlo(iv, 40) < 0 Then vtDirfGlo(iv, 40) = 0

			Next iv

		Else

			' Otherwise a non-positive column 1 wipes columns 1–7 of that row; for example, column
			' 1 = -5 and column 3 = 20 leave both at 0. Columns 11, 14 and 16 go too when column
			' 11 is also non-positive. Columns 21–40 are only floored at zero.
			For iv = 1 To 13
				If vtDirfGlo(iv, 1) <= 0 Then
					vtDirfGlo(iv, 1) = 0
					vtDirfGlo(iv, 2) = 0
					vtDirfGlo(iv, 3) = 0
					vtDirfGlo(iv, 4) = 0
					vtDirfGlo(iv, 5) = 0
					vtDirfGlo(iv, 6) = 0
					vtDirfGlo(iv, 7) = 0
					If vtDirfGlo(iv, 11) <= 0 Then
						vtDirfGlo(iv, 11) = 0
						vtDirfGlo(iv, 14) = 0
						vtDirfGlo(iv, 16) = 0
					End If
				End If

				If vtDirfGlo(iv, 21) < 0 Then vtDirfGlo(iv, 21) = 0
				If vtDirfGlo(iv, 22) < 0 Then vtDirfGlo(iv, 22) = 0
				If vtDirfGlo(iv, 23) < 0 Then vtDirfGlo(iv, 23) = 0
				If vtDirfGlo(iv, 24) < 0 Then vtDirfGlo(iv, 24) = 0
				If vtDirfGlo(iv, 25) < 0 Then vtDirfGlo(iv, 25) = 0
				If vtDirfGlo(iv, 26) < 0 Then vtDirfGlo(iv, 26) = 0
				If vtDirfGlo(iv, 27) < 0 Then vtDirfGlo(iv, 27) = 0
				If vtDirfGlo(iv, 28) < 0 Then vtDirfGlo(iv, 28) = 0
				If vtDirfGlo(iv, 29) < 0 Then vtDirfGlo(iv, 29) = 0
				If vtDirfGlo(iv, 30) < 0 Then vtDirfGlo(iv, 30) = 0
				If vtDirfGlo(iv, 31) < 0 Then vtDirfGlo(iv, 31) = 0
				If vtDirfGlo(iv, 32) < 0 Then vtDirfGlo(iv, 32) = 0
				If vtDirfGlo(iv, 33) < 0 Then vtDirfGlo(iv, 33) = 0
				If vtDirfGlo(iv, 34) < 0 Then vtDirfGlo(iv, 34) = 0
				If vtDirfGlo(iv, 35) < 0 Then vtDirfGlo(iv, 35) = 0
				If vtDirfGlo(iv, 36) < 0 Then vtDirfGlo(iv, 36) = 0
				If vtDirfGlo(iv, 37) < 0 Then vtDirfGlo(iv, 37) = 0
				If vtDirfGlo(iv, 38) < 0 Then vtDirfGlo(iv, 38) = 0
				If vtDirfGlo(iv, 39) < 0 Then vtDirfGlo(iv, 39) = 0
				If vtDirfGlo(iv, 40) < 0 Then vtDirfGlo(iv, 40) = 0

			Next iv
		End If

		' Row 14 becomes the group total of columns 1–7 and 21–40 over rows 1–13; it is fully
		' zeroed when a group starts, so it holds only this group.
		For iv = 1 To 13
			For j = 1 To 7
				vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(iv, j)
			Next j
			vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(iv, 21)
			vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(iv, 22)
			vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(iv, 23)
			vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(iv, 24)
			vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(iv, 25)
			vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(iv, 26)
			vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(iv, 27)
			vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(iv, 28)
			vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(iv, 29)
			vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(iv, 30)
			vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(iv, 31)
			vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(iv, 32)
			vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(iv, 33)
			vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(iv, 34)
			vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(iv, 35)
			vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(iv, 36)
			vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(iv, 37)
			vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(iv, 38)
			vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(iv, 39)
			vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(iv, 40)
		Next iv

		' Anulando Rendimentos Abaixo do Mínimo

		If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
			' Any of columns 22, 26, 27 whose yearly total is below the minimum in
			' txValAnualMinimo is cleared in all 14 rows. Column 28 follows the same rule only
			' when chkTratamOutrRendIsentos is checked. Non-numeric text makes CDbl throw, which
			' goes to Trata_Erro.
			For iv = 1 To 14
				vtDirfGlo(iv, 22) = 0
			Next iv
		End If

		If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
			For iv = 1 To 14
				vtDirfGlo(iv, 26) = 0
			Next iv
		End If

		If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
			For iv = 1 To 14
				vtDirfGlo(iv, 27) = 0
			Next iv
		End If

		If chkTratamOutrRendIsentos.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
				For iv = 1 To 14
					vtDirfGlo(iv, 28) = 0
				Next iv
			End If
		End If

		' TotRendIsentos adds row 14 columns 21–30 and 31–40 after the minimum rule, so cleared
		' columns no longer count.
		TotRendIsentos = 0
		For iv = 1 To 10
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, iv + 20)
		Next iv
		For iv = 1 To 10
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, iv + 30)
		Next iv

		'UPGRADE_WARNING: O uso mais elevado de Então/Senão pode causar diferenças em tempo de execução. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If codRetAnt = "0561" Then ' \ Aposentados

			' For retention 0561 a positive column 3 total always writes. Otherwise, with
			' chkExigSusp unchecked, column 1 at or above the minimum writes.
			If vtDirfGlo(14, 3) > 0 Then GoTo GraVAR_DIRF

			' Below that minimum, with chkTratamAbono checked, the exempt total must be nonzero
			' and exceed column 23: minimum 1000, column 1 800, exempt 300, column 23 300 skips
			' the write.
			If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then

				If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then GoTo GraVAR_DIRF

				' Se for para tratar abono, verificar também os ganhos isentos (PLEO E SALARIO FAMILIA
				' Se for para não tratar abono, podemos verificar, também, os Ganhos Isentos, porém,
				' já existe uma opção para tratamento do abono salarial. Se for retirado, podemos verificar
				' somente os ganhos isentos

				If chkTratamAbono.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
					If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
					Else
						GoTo NAO_GRAVA_DIRF
					End If
				Else

					If TotRendIsentos <> 0 Then
					Else
						GoTo NAO_GRAVA_DIRF
					End If

				End If

			Else

				' With chkExigSusp checked, columns 1 and 11 are compared together; failing that,
				' any positive column 11 still writes.
				If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then GoTo GraVAR_DIRF
				If vtDirfGlo(14, 11) > 0 Then

				Else
					GoTo NAO_GRAVA_DIRF
				End If

			End If

			'UPGRADE_WARNING: O uso mais elevado de Então/Senão pode causar diferenças em tempo de execução. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then

			' Codes 0588 and 3208 follow the same pattern but compare strictly greater against
			' txVal instead of the yearly minimum.
			If vtDirfGlo(14, 3) > 0 Then GoTo GraVAR_DIRF

			If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then

				If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then GoTo GraVAR_DIRF
				'UPGRADE_WARNING: O uso mais elevado de Então/Senão pode causar diferenças em tempo de execução. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
				If TotRendIsentos <> 0 Then
				Else
					GoTo NAO_GRAVA_DIRF
				End If

			Else

				If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then GoTo GraVAR_DIRF
				If vtDirfGlo(14, 11) > 0 Then

				Else
					GoTo NAO_GRAVA_DIRF
				End If

			End If
		Else

			' Other retention codes write whenever column 3 or column 1 is positive, or the exempt
			' total is nonzero.
			If vtDirfGlo(14, 3) > 0 Then GoTo GraVAR_DIRF
			If vtDirfGlo(14, 1) > 0 Then GoTo GraVAR_DIRF
			'UPGRADE_WARNING: O uso mais elevado de Então/Senão pode causar diferenças em tempo de execução. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
			If TotRendIsentos <> 0 Then
			Else
				GoTo NAO_GRAVA_DIRF
			End If

		End If

GraVAR_DIRF:

		' With chkExigSusp checked, columns 1–7 and 21–40 of rows 1–13 are zeroed before writing
		' while row 14 keeps its totals; columns 41–260 are cleared in vtDirf, not vtDirfGlo.
		If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			For iv = 1 To 13
				vtDirfGlo(iv, 1) = 0
				vtDirfGlo(iv, 2) = 0
				vtDirfGlo(iv, 3) = 0
				vtDirfGlo(iv, 4) = 0
				vtDirfGlo(iv, 5) = 0
				vtDirfGlo(iv, 6) = 0
				vtDirfGlo(iv, 7) = 0
				vtDirfGlo(iv, 21) = 0
				vtDirfGlo(iv, 22) = 0
				vtDirfGlo(iv, 23) = 0
				vtDirfGlo(iv, 24) = 0
				vtDirfGlo(iv, 25) = 0
				vtDirfGlo(iv, 26) = 0
				vtDirfGlo(iv, 27) = 0
				vtDirfGlo(iv, 28) = 0
				vtDirfGlo(iv, 29) = 0
				vtDirfGlo(iv, 30) = 0
				vtDirfGlo(iv, 31) = 0
				vtDirfGlo(iv, 32) = 0
				vtDirfGlo(iv, 33) = 0
				vtDirfGlo(iv, 34) = 0
				vtDirfGlo(iv, 35) = 0
				vtDirfGlo(iv, 36) = 0
				vtDirfGlo(iv, 37) = 0
				vtDirfGlo(iv, 38) = 0
				vtDirfGlo(iv, 39) = 0
				vtDirfGlo(iv, 40) = 0
				For i = 41 To 260
					vtDirf(iv, i) = 0
				Next i
			Next iv
		End If

		' A group with an empty identifier is never written and is discarded silently when the
		' next group starts.
		If identifAnt = "" Then
			' \ Não grava Record 02
		Else
			' vtDirfAux is zeroed in full before each write and is then filled by fGravaRegDirf.
			For iv = 1 To 14
				For j = 1 To 260
					vtDirfAux(iv, j) = 0
				Next j
			Next iv

			If fGravaRegDirf(pTpPess) Then
			Else
				' On failure the message names the pending group, and -1 is returned before the
				' current row is loaded, so the pending keys and vtDirfGlo stay as they were.
				MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & matrExtAnt & " Lin.: " & NROLINHAERRO, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Erro Geração DIRF")
				fGrvDirfExt = -1
				Exit Function
			End If
			' Lets the UI process pending events between record writes.
			DoEvents6()
		End If

NAO_GRAVA_DIRF:

		' With pPtGrv 1 the function stops after writing and does not load the current row or
		' reset vtDirfGlo and vtDirf.
		If pPtGrv = 1 Then ' \ Gravação de Pessoas Jurídicas
			fGrvDirfExt = 0
			Exit Function
		End If

		' The current row becomes the new pending group; its beneficiary code serves both as
		' codPesAnt and as matrExtAnt, which appears in error messages.
		filialAnt = filialAtu
		codRetAnt = CStr(dsethea.Fields("behCodRetencao").Value)
		codPesAnt = CInt(dsethea.Fields("behCodBenefExt").Value)
		nomeAnt = CStr(dsethea.Fields("behNomeBenef").Value)
		matrExtAnt = codPesAnt
		If pTpPess = 1 Then
			If IsDBNull(dsethea.Fields("behCPF").Value) Then
				identifAnt = ""
			Else
				If Trim(CStr(dsethea.Fields("behCPF").Value)) = "" Then
					identifAnt = ""
				Else
					identifAnt = CStr(dsethea.Fields("behCPF").Value)
				End If
			End If
		Else
			If IsDBNull(dsethea.Fields("behCGC").Value) Then
				identifAnt = ""
			Else
				If Trim(CStr(dsethea.Fields("behCGC").Value)) = "" Then
					identifAnt = ""
				Else
					identifAnt = CStr(dsethea.Fields("behCGC").Value)
				End If
			End If
		End If
		' identifAtu is aligned with the new group so both hold the same identifier until the next
		' call.
		identifAtu = identifAnt
		' All 14 rows and 260 columns are reset, so totals from the closed group cannot leak into
		' row 14 of the new one.
		For iv = 1 To 14
			For j = 1 To 260
				vtDirfGlo(iv, j) = 0
			Next j
		Next iv

		' Slots 0 to 9 of vtDirfRRA are emptied for the new group.
		For j = 0 To 9
			vtDirfRRA(j).CodRetencao = ""
			vtDirfRRA(j).DeclPagador = ""
			vtDirfRRA(j).IdTpAdv = ""
			vtDirfRRA(j).InscrAdv = ""
			vtDirfRRA(j).NomeAdv = ""
			vtDirfRRA(j).NroProcesso = ""
			vtDirfRRA(j).VrPgAdv = ""
		Next j

		' The current row is added into the freshly zeroed matrix; since every cell starts at 0,
		' the column 4 and 34 replacement rule is not needed here.
		For iv = 1 To 13
			For j = 1 To 7
				vtDirfGlo(iv, j) = vtDirfGlo(iv, j) + vtDirf(iv, j)
			Next j
			For j = 21 To 30
				vtDirfGlo(iv, j) = vtDirfGlo(iv, j) + vtDirf(iv, j)
			Next j
			For j = 31 To 40
				vtDirfGlo(iv, j) = vtDirfGlo(iv, j) + vtDirf(iv, j)
			Next j
			' \ Não acumula os Meses Anteriores no Abs
			' \    "    "        "      "        "          "
			vtDirf(iv, 1) = 0
			vtDirf(iv, 2) = 0
			vtDirf(iv, 3) = 0

			vtDirf(iv, 4) = 0
			vtDirf(iv, 5) = 0
			vtDirf(iv, 6) = 0
			vtDirf(iv, 7) = 0
			vtDirf(iv, 21) = 0
			vtDirf(iv, 22) = 0

			vtDirf(iv, 23) = 0
			vtDirf(iv, 24) = 0
			vtDirf(iv, 25) = 0
			vtDirf(iv, 26) = 0
			vtDirf(iv, 27) = 0
			vtDirf(iv, 28) = 0
			vtDirf(iv, 29) = 0
			vtDirf(iv, 30) = 0
			vtDirf(iv, 31) = 0
			vtDirf(iv, 32) = 0
			vtDirf(iv, 33) = 0
			vtDirf(iv, 34) = 0
			vtDirf(iv, 35) = 0
			vtDirf(iv, 36) = 0
			vtDirf(iv, 37) = 0
			vtDirf(iv, 38) = 0
			vtDirf(iv, 39) = 0
			vtDirf(iv, 40) = 0
			For i = 41 To 260
				vtDirf(iv, i) = 0
			Next i
		Next iv

		RendSal = 0
		RendFer = 0
		RendPL = 0

		fGrvDirfExt = 0
		Exit Function

Trata_Erro: 
		' CR_TrataErros picks the recovery: 4 retries the failing statement, 5 continues after it,
		' and any other value returns -1 through L2.
		vErr = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt)
		Select Case vErr
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGrvDirfExt = -1

		Resume L2

L2: 

	End Function

	Private Sub CRTBAR1_Clicado(ByVal Button As Object) Handles CRTBAR1.Clicado

		On Error GoTo Trata_Erro

		' Only the button keyed "SAI" closes the form; other keys do nothing.
		If Button.Key = "SAI" Then Unload6(Me)
		Exit Sub

Trata_Erro: 
		Dim vErr As Short
		vErr = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)

		' Errors are shown and execution resumes after the failing line.
		Resume Next

	End Sub

	Private Sub Form_Activate() Handles Me.Activate
		' FUNÇÃO: Ativação.
		' -----------------------------------------------------------------------
		' ENTRADAS: ------
		'  SAÍDAS: ------
		' COMENTÁRIO: -----
		' -----------------------------------------------------------------------

		Dim fRet As Short

		'Define as máscaras de edição
		fRet = CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat)
		' A positive return only shows message 32; CPFFormat is still assigned to txeCPF below, on
		' every activation.
		If fRet > 0 Then CR77Lib.oErr.CR_Msg(32, 16, "Crítica")

		txeCPF.Format = CPFFormat

	End Sub

End Class
