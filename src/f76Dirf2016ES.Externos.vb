' Accumulates per-record withholding figures for external beneficiaries, read from the current row
' of dsethea, into groups keyed by branch, retention code and identifier. It decides whether a
' finished group qualifies, and writes it through fGravaRegDirf. vtDirf holds the current record's
' values in rows 1 to 13, vtDirfGlo holds the group's running totals, and row 14 of vtDirfGlo
' holds their annual sum. The previous key lives in filialAnt, codRetAnt and identifAnt, and the
' caller must fill vtDirf before each call made with pPtGrv = 0. A final call with pPtGrv = 1
' flushes the pending group. The form events handle the toolbar exit and the CPF edit mask.
Option Strict Off
Option Explicit On

Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2016ES
    Inherits VBLibrary.VB6Form
#Region "Controles"
#End Region
#Region "VariaveisModulo"
	'Totais por identificador
	'INICIO - TFSBR-28241 - Parte 9
	'FIM - TFSBR-28241 - Parte 9
#End Region
#Region "Funcoes"
	''' <summary>
	''' Returns 0 on success and -1 when the write fails or error handling aborts. With pPtGrv = 0,
	''' a record whose branch, retention code and identifier all match the previous one is only
	''' folded into vtDirfGlo. Any other record closes the old group, which may be written, and
	''' seeds a new one. Any nonzero pPtGrv skips the key comparison and forces evaluation of the
	''' pending group.
	''' </summary>
	Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		On Error GoTo L3
		Dim x As Short
		Dim j As Short
		If pPtGrv = 0 Then
			' With opRegRec(0) selected the branch number is used as stored; otherwise it is
			' mapped through vtRegRec, so grouping compares mapped branches.
			If opRegRec(0).Value Then
				filialAtu = dsethea.Fields("behNroFilial").Value
			Else
				filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
			End If
			' pTpPess = 1 reads behCPF and any other value reads behCGC. Null and blank both
			' become "", so such records group together.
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
			' All three keys must match to merge; a change in any one of them ends the group.
			If filialAtu = filialAnt Then
				If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
					If identifAtu = identifAnt Then
						' Only columns 1-7 and 21-40 are accumulated here; columns 8-20 and 41-260
						' of vtDirf are cleared without being summed.
						For x = 1 To 13 Step 1
							For j = 1 To 7 Step 1 'Condicao Anterior
								vtDirfGlo(x, j) = vtDirfGlo(x, j) + vtDirf(x, j)
							Next 
							For j = 21 To 30 Step 1
								vtDirfGlo(x, j) = vtDirfGlo(x, j) + vtDirf(x, j)
							Next 
							For j = 31 To 40 Step 1
								vtDirfGlo(x, j) = vtDirfGlo(x, j) + vtDirf(x, j)
							Next 
							'Acerta Rendimentos Pagos Isentos
							If vtDirf(x, 4) > 0 Then
								' The sum above is replaced with the latest record's value when
								' that value is positive. Example: group 100, new 30 gives 130 on
								' the add, then 30 here.
								vtDirfGlo(x, 4) = vtDirf(x, 4)
							End If
							vtDirf(x, 4) = 0
							'Acerta Imposto Devido
							If (vtDirf(x, 31) > 0) And (vtDirf(x, 34) > 0) Then
								' Column 34 keeps only the latest value, and only when both column
								' 31 and column 34 of the new record are positive.
								vtDirfGlo(x, 34) = vtDirf(x, 34)
							End If
							vtDirf(x, 34) = 0
							' vtDirf rows are cleared after merging so the caller can load the
							' next record into them.
							vtDirf(x, 1) = 0
							vtDirf(x, 2) = 0
							vtDirf(x, 3) = 0
							vtDirf(x, 4) = 0
							vtDirf(x, 5) = 0
							vtDirf(x, 6) = 0
							vtDirf(x, 7) = 0
							vtDirf(x, 21) = 0
							vtDirf(x, 22) = 0
							vtDirf(x, 23) = 0
							vtDirf(x, 24) = 0
							vtDirf(x, 25) = 0
							vtDirf(x, 26) = 0
							vtDirf(x, 27) = 0
							vtDirf(x, 28) = 0
							vtDirf(x, 29) = 0
							vtDirf(x, 30) = 0
							vtDirf(x, 31) = 0
							vtDirf(x, 32) = 0
							vtDirf(x, 33) = 0
							vtDirf(x, 34) = 0
							vtDirf(x, 35) = 0
							vtDirf(x, 36) = 0
							vtDirf(x, 37) = 0
							vtDirf(x, 38) = 0
							vtDirf(x, 39) = 0
							vtDirf(x, 40) = 0
							For j = 41 To 260 Step 1
								vtDirf(x, j) = 0
							Next 
						Next 
						' These are reset on every merge, not only when a group closes.
						RendSal = 0
						RendFer = 0
						RendPL = 0
						fGrvDirfExt = 0
						Exit Function
					End If
				End If
			End If
		End If
		'Veiculo Parc. Lucros Distr.Dezembro / 13 Salario Dezembro anterior
		'(Seguranca para analise)
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		'Caso a CST seja
		'igual a CST0041 ou CST0057
		'entao o resultado liquido nao olha o identificador e totaliza por codigo de retencao
		If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
			For x = 1 To 13 Step 1 'Condicao Anterior
				If vtDirfGlo(x, 1) < 0 Then vtDirfGlo(x, 1) = 0
				If vtDirfGlo(x, 2) < 0 Then vtDirfGlo(x, 2) = 0
				If vtDirfGlo(x, 3) < 0 Then vtDirfGlo(x, 3) = 0
				If vtDirfGlo(x, 4) < 0 Then vtDirfGlo(x, 4) = 0
				If vtDirfGlo(x, 5) < 0 Then vtDirfGlo(x, 5) = 0
				If vtDirfGlo(x, 6) < 0 Then vtDirfGlo(x, 6) = 0
				If vtDirfGlo(x, 7) < 0 Then vtDirfGlo(x, 7) = 0
				'Plano de Saude - zerar se aparecer negativo
				If vtDirfGlo(x, 11) < 0 Then vtDirfGlo(x, 11) = 0
				If vtDirfGlo(x, 14) < 0 Then vtDirfGlo(x, 14) = 0
				If vtDirfGlo(x, 16) < 0 Then vtDirfGlo(x, 16) = 0
				If vtDirfGlo(x, 21) < 0 Then vtDirfGlo(x, 21) = 0
				If vtDirfGlo(x, 22) < 0 Then vtDirfGlo(x, 22) = 0
				If vtDirfGlo(x, 23) < 0 Then vtDirfGlo(x, 23) = 0
				If vtDirfGlo(x, 24) < 0 Then vtDirfGlo(x, 24) = 0
				If vtDirfGlo(x, 25) < 0 Then vtDirfGlo(x, 25) = 0
				If vtDirfGlo(x, 26) < 0 Then vtDirfGlo(x, 26) = 0
				If vtDirfGlo(x, 27) < 0 Then vtDirfGlo(x, 27) = 0
				If vtDirfGlo(x, 28) < 0 Then vtDirfGlo(x, 28) = 0
				If vtDirfGlo(x, 29) < 0 Then vtDirfGlo(x, 29) = 0
				If vtDirfGlo(x, 30) < 0 Then vtDirfGlo(x, 30) = 0
				If vtDirfGlo(x, 31) < 0 Then vtDirfGlo(x, 31) = 0
				If vtDirfGlo(x, 32) < 0 Then vtDirfGlo(x, 32) = 0
				If vtDirfGlo(x, 33) < 0 Then vtDirfGlo(x, 33) = 0
				If vtDirfGlo(x, 34) < 0 Then vtDirfGlo(x, 34) = 0
				If vtDirfGlo(x, 35) < 0 Then vtDirfGlo(x, 35) = 0
				If vtDirfGlo(x, 36) < 0 Then vtDirfGlo(x, 36) = 0
				If vtDirfGlo(x, 37) < 0 Then vtDirfGlo(x, 37) = 0
				If vtDirfGlo(x, 38) < 0 Then vtDirfGlo(x, 38) = 0
				If vtDirfGlo(x, 39) < 0 Then vtDirfGlo(x, 39) = 0
				If vtDirfGlo(x, 40) < 0 Then vtDirfGlo(x, 40) = 0
			Next 
		Else
			'Caso contrario considera por identificador
			For x = 1 To 13 Step 1 'Condicao Anterior
				'Zerar pois pode estar negativo
				If vtDirfGlo(x, 1) <= 0 Then
					' In this branch a non-positive column 1 zeroes all of columns 1-7 for that
					' row, while a positive column 1 leaves negatives in columns 2-7 as they are.
					' Example: column 1 = -50 and column 3 = 20 both become 0.
					vtDirfGlo(x, 1) = 0
					vtDirfGlo(x, 2) = 0
					vtDirfGlo(x, 3) = 0
					vtDirfGlo(x, 4) = 0
					vtDirfGlo(x, 5) = 0
					vtDirfGlo(x, 6) = 0
					vtDirfGlo(x, 7) = 0
					'Plano de Saude - zerar se aparecer negativo
					If vtDirfGlo(x, 11) <= 0 Then
						' Columns 11, 14 and 16 are zeroed only when both column 1 and column 11
						' are non-positive.
						vtDirfGlo(x, 11) = 0
						vtDirfGlo(x, 14) = 0
						vtDirfGlo(x, 16) = 0
					End If
				End If
				' Columns 21-40 are clamped individually in both branches.
				If vtDirfGlo(x, 21) < 0 Then vtDirfGlo(x, 21) = 0
				If vtDirfGlo(x, 22) < 0 Then vtDirfGlo(x, 22) = 0
				If vtDirfGlo(x, 23) < 0 Then vtDirfGlo(x, 23) = 0
				If vtDirfGlo(x, 24) < 0 Then vtDirfGlo(x, 24) = 0
				If vtDirfGlo(x, 25) < 0 Then vtDirfGlo(x, 25) = 0
				If vtDirfGlo(x, 26) < 0 Then vtDirfGlo(x, 26) = 0
				If vtDirfGlo(x, 27) < 0 Then vtDirfGlo(x, 27) = 0
				If vtDirfGlo(x, 28) < 0 Then vtDirfGlo(x, 28) = 0
				If vtDirfGlo(x, 29) < 0 Then vtDirfGlo(x, 29) = 0
				If vtDirfGlo(x, 30) < 0 Then vtDirfGlo(x, 30) = 0
				If vtDirfGlo(x, 31) < 0 Then vtDirfGlo(x, 31) = 0
				If vtDirfGlo(x, 32) < 0 Then vtDirfGlo(x, 32) = 0
				If vtDirfGlo(x, 33) < 0 Then vtDirfGlo(x, 33) = 0
				If vtDirfGlo(x, 34) < 0 Then vtDirfGlo(x, 34) = 0
				If vtDirfGlo(x, 35) < 0 Then vtDirfGlo(x, 35) = 0
				If vtDirfGlo(x, 36) < 0 Then vtDirfGlo(x, 36) = 0
				If vtDirfGlo(x, 37) < 0 Then vtDirfGlo(x, 37) = 0
				If vtDirfGlo(x, 38) < 0 Then vtDirfGlo(x, 38) = 0
				If vtDirfGlo(x, 39) < 0 Then vtDirfGlo(x, 39) = 0
				If vtDirfGlo(x, 40) < 0 Then vtDirfGlo(x, 40) = 0
			Next 
		End If
		' Row 14 sums the clamped rows 1-13. It starts from zero because vtDirfGlo is fully
		' cleared each time a group is seeded.
		For x = 1 To 13 Step 1
			For j = 1 To 7 Step 1 'Condicao Anterior
				vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(x, j)
			Next 
			vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(x, 21)
			vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(x, 22)
			vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(x, 23)
			vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(x, 24)
			vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(x, 25)
			vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(x, 26)
			vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(x, 27)
			vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(x, 28)
			vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(x, 29)
			vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(x, 30)
			vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(x, 31)
			vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(x, 32)
			vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(x, 33)
			vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(x, 34)
			vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(x, 35)
			vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(x, 36)
			vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(x, 37)
			vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(x, 38)
			vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(x, 39)
			vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(x, 40)
		Next 
		' The annual minimum comes from txValAnualMinimo.Text; non-numeric text makes CDbl raise,
		' which goes to L3. Columns 22, 26, 27 and 28 whose yearly total is below it are zeroed in
		' all 14 rows. Example: minimum 1000 and a column 22 total of 800 clears column 22
		' everywhere.
		If (vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text)) Then
			'zerar o codigo para nao gerar
			For j = 1 To 14 'limitar teste para x=14
				vtDirfGlo(j, 22) = 0
			Next 
		End If
		If (vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text)) Then
			'zerar o codigo para nao gerar
			For j = 1 To 14 'limitar teste para x=14
				vtDirfGlo(j, 26) = 0
			Next 
		End If
		
		If (vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text)) Then
			'zerar o codigo para nao gerar
			For j = 1 To 14 'limitar teste para x=14
				vtDirfGlo(j, 27) = 0
			Next 
		End If
		If (vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text)) Then
			'zerar o codigo para nao gerar
			For j = 1 To 14 'limitar teste para x=14
				vtDirfGlo(j, 28) = 0
			Next 
		End If
		'Se houver uma verba de rendimento isento diferente de zero, linka todos rendimentos isentos
		'INICIO - TFSBR-28241 - Parte 18
		'INICIO - TFSBR-28241 - Parte 4
		TotRendIsentos = 0
		' The sum is taken after the minimum test, so columns zeroed there do not count toward
		' TotRendIsentos.
		For j = 1 To 10 Step 1
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, j + 20)
		Next 
		For j = 1 To 10 Step 1
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, j + 30)
		Next 
		'FIM - TFSBR-28241 - Parte 4
		'FIM - TFSBR-28241 - Parte 18
		Select Case codRetAnt
			' For 0561, a positive column 3 total writes at once. Otherwise, with chkExigSusp
			' unchecked, column 1 must reach the minimum (>=), or the exempt total must be
			' nonzero. With chkTratamAbono checked, that exempt total must also exceed column 23:
			' 500 against 500 does not write.
			Case "0561"
				If vtDirfGlo(14, 3) > 0 Then GoTo Grava_DIRF
				'INICIO - TFSBR-28241 - Parte 9
				If chkExigSusp.Value = 0 Then
					If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
						GoTo Grava_DIRF
					Else
						'INICIO - TFSBR-28241 - Parte 21
						If chkTratamAbono.Value = 1 Then
							If (TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23)) Then
								GoTo Grava_DIRF
							End If
						Else
							If (TotRendIsentos <> 0) Then
								GoTo Grava_DIRF
							End If
						End If
						'FIM - TFSBR-28241 - Parte 21
					End If
				Else
					' With chkExigSusp checked, column 11 is added to column 1, and any positive
					' column 11 on its own also writes.
					If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then
						GoTo Grava_DIRF
					Else
						If vtDirfGlo(14, 11) > 0 Then
							GoTo Grava_DIRF
						End If
					End If
				End If
			'FIM - TFSBR-28241 - Parte 9
			Case "0588", "3208"
				' These codes compare against txVal with a strict > instead of the annual minimum.
				If vtDirfGlo(14, 3) > 0 Then GoTo Grava_DIRF
				'INICIO - TFSBR-28241 - Parte 9
				If chkExigSusp.Value = 0 Then
					If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
						GoTo Grava_DIRF
					Else
						If (TotRendIsentos <> 0) Then
							GoTo Grava_DIRF
						End If
					End If
				Else
					If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then
						GoTo Grava_DIRF
					Else
						If vtDirfGlo(14, 11) > 0 Then
							GoTo Grava_DIRF
						End If
					End If
				End If
			'FIM - TFSBR-28241 - Parte 9
			Case Else
				' Any other code writes on a positive column 1 or 3, or on a nonzero exempt total.
				If vtDirfGlo(14, 3) > 0 Then GoTo Grava_DIRF
				If vtDirfGlo(14, 1) > 0 Then GoTo Grava_DIRF
				If (TotRendIsentos <> 0) Then
					GoTo Grava_DIRF
				End If
		End Select
		' Failing every test skips the write, but the next group is still seeded.
		GoTo Nao_Grava
Grava_DIRF: 
		' Columns 1 to 7 and 21 to 260 of rows 1 to 13 are cleared before writing. Row 14 keeps its
		' totals.
		If chkExigSusp.Value = 1 Then
			For x = 1 To 13 Step 1
				vtDirfGlo(x, 1) = 0
				vtDirfGlo(x, 2) = 0
				vtDirfGlo(x, 3) = 0
				vtDirfGlo(x, 4) = 0
				vtDirfGlo(x, 5) = 0
				vtDirfGlo(x, 6) = 0
				vtDirfGlo(x, 7) = 0
				vtDirfGlo(x, 21) = 0
				vtDirfGlo(x, 22) = 0
				vtDirfGlo(x, 23) = 0
				vtDirfGlo(x, 24) = 0
				vtDirfGlo(x, 25) = 0
				vtDirfGlo(x, 26) = 0
				vtDirfGlo(x, 27) = 0
				vtDirfGlo(x, 28) = 0
				vtDirfGlo(x, 29) = 0
				vtDirfGlo(x, 30) = 0
				vtDirfGlo(x, 31) = 0
				vtDirfGlo(x, 32) = 0
				vtDirfGlo(x, 33) = 0
				vtDirfGlo(x, 34) = 0
				vtDirfGlo(x, 35) = 0
				vtDirfGlo(x, 36) = 0
				vtDirfGlo(x, 37) = 0
				vtDirfGlo(x, 38) = 0
				vtDirfGlo(x, 39) = 0
				vtDirfGlo(x, 40) = 0
				For j = 41 To 260 Step 1
					vtDirfGlo(x, j) = 0
				Next 
			Next 
		End If
		' An empty previous identifier skips the write, so groups whose behCPF or behCGC was null
		' or blank are not written.
		If identifAnt = "" Then
		Else
			' vtDirfAux is zeroed before fGravaRegDirf runs. On a False return the message shows
			' identifAnt, matrExtAnt and NROLINHAERRO, and the function returns -1 without seeding
			' a new group.
			For x = 1 To 14 Step 1
				For j = 1 To 260 Step 1
					vtDirfAux(x, j) = 0
				Next 
			Next 
			If Not fGravaRegDirf(pTpPess) Then
				Call MsgBox6("Gravação DIRF Colab. - Indentificador: " & identifAnt & " Matr.: " & CStr(matrExtAnt) & " Lin.: " & CStr(NROLINHAERRO), MsgBoxStyle.Critical, "Erro Geração DIRF")
				fGrvDirfExt = -1
				Exit Function
			End If
			DoEvents6()
		End If
Nao_Grava: 
		' With pPtGrv = 1 the function stops here, returning 0 and leaving the group state as it
		' was. Other nonzero values go on to load the current record.
		If pPtGrv = 1 Then Exit Function
		' The current record becomes the new group key, and codPesAnt and matrExtAnt both take
		' behCodBenefExt.
		filialAnt = filialAtu
		codRetAnt = dsethea.Fields("behCodRetencao").Value
		codPesAnt = dsethea.Fields("behCodBenefExt").Value
		nomeAnt = dsethea.Fields("behNomeBenef").Value
		matrExtAnt = codPesAnt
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
		' The identifier is read again rather than copied from identifAtu, because identifAtu is
		' only set when pPtGrv = 0.
		identifAtu = identifAnt
		' Clearing all 14 rows before seeding keeps totals from carrying across groups.
		For x = 1 To 14 Step 1
			For j = 1 To 260 Step 1
				vtDirfGlo(x, j) = 0
			Next 
		Next 
		' Seeding copies columns 1-7 and 21-40 from vtDirf and clears them, like the merge path
		' but without the column 4 and 34 replacements.
		For x = 1 To 13 Step 1
			For j = 1 To 7 Step 1
				vtDirfGlo(x, j) = vtDirfGlo(x, j) + vtDirf(x, j)
			Next 
			For j = 21 To 30 Step 1
				vtDirfGlo(x, j) = vtDirfGlo(x, j) + vtDirf(x, j)
			Next 
			For j = 31 To 40 Step 1
				vtDirfGlo(x, j) = vtDirfGlo(x, j) + vtDirf(x, j)
			Next 
			vtDirf(x, 1) = 0
			vtDirf(x, 2) = 0
			vtDirf(x, 3) = 0
			vtDirf(x, 4) = 0
			vtDirf(x, 5) = 0
			vtDirf(x, 6) = 0
			vtDirf(x, 7) = 0
			vtDirf(x, 21) = 0
			vtDirf(x, 22) = 0
			vtDirf(x, 23) = 0
			vtDirf(x, 24) = 0
			vtDirf(x, 25) = 0
			vtDirf(x, 26) = 0
			vtDirf(x, 27) = 0
			vtDirf(x, 28) = 0
			vtDirf(x, 29) = 0
			vtDirf(x, 30) = 0
			vtDirf(x, 31) = 0
			vtDirf(x, 32) = 0
			vtDirf(x, 33) = 0
			vtDirf(x, 34) = 0
			vtDirf(x, 35) = 0
			vtDirf(x, 36) = 0
			vtDirf(x, 37) = 0
			vtDirf(x, 38) = 0
			vtDirf(x, 39) = 0
			vtDirf(x, 40) = 0
			For j = 41 To 260 Step 1
				vtDirf(x, j) = 0
			Next 
		Next 
		RendSal = 0
		RendFer = 0
		RendPL = 0
		fGrvDirfExt = 0
L2: 
		Exit Function
L3: 
		' A result of 4 retries the failing statement, 5 resumes at the next one, and anything
		' else returns -1 through L2.
		Select Case oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Identificador: " & identifAnt & " Matr.: " & CStr(matrExtAnt))
			Case 4 'Reenviar
				Resume 
			Case 5 'Ignorar
				Resume Next
			Case Else 'Abortar
				fGrvDirfExt = -1
				Resume L2
		End Select
	End Function
#End Region
#Region "Eventos"
	''' <summary>
	''' Only the "SAI" key unloads the form; errors are shown through CR_ExibeErros.
	''' </summary>
	Private Sub CRTBAR1_Clicado(ByVal Button As Object) Handles CRTBAR1.Clicado
		Dim k As Short
		On Error GoTo L0
		Select Case Button.Key
			Case "SAI"
				Call Unload6(Me)
		End Select
		Exit Sub
L0: 
		k = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
	End Sub
	
	Private Sub Form_Activate() Handles Me.Activate
		'Carrega Mascara para edicao de CPF
		If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
			oErr.CR_Msg(32, 16, "Crítica")
		End If
		txeCPF.Format = CPFFormat
	End Sub
#End Region
End Class
