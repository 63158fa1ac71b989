' Accumulates DIRF amounts for external beneficiaries read from the recordset dsethea and writes
' one record per group through fGravaRegDirf. Each call to fGrvDirfExt compares the current record
' with the open group. The group key is the branch, retention code and CPF/CGC, kept in filialAnt,
' codRetAnt and identifAnt. A matching record has its 13-month matrix vtDirf added into the group
' matrix vtDirfGlo. A new key, or a nonzero pPtGrv, finalises and possibly writes the open group.
' The load and activate handlers set up the database objects, the CPF format, the report manager
' and the option visibility that this processing relies on.
Imports VBLibrary
Imports CRLib80

Partial Friend Class f76Dirf2013ES
	Inherits VB6Form
	
	''' <summary>
	''' Returns 0 on success and -1 when writing fails or an error is not retried. pPtGrv = 0 means
	''' a normal record that may merge into the open group. Any other value forces the open group to
	''' be finalised, and 1 also stops before a new group is opened from the current record. pTpPess
	''' = 1 uses behCPF as identifier; any other value uses behCGC.
	''' </summary>
	Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		On Error GoTo Trata_Erro
		Dim iResp, i, j As Short
		Dim bGrava As Boolean
		
		' With opRegRec(0) selected the branch number is used as read. Otherwise it is mapped
		' through vtRegRec, so groups are keyed by the mapped branch.
		If pPtGrv = 0 Then
			If opRegRec(0).Value Then
				filialAtu = dsethea.Fields("behNroFilial").Value
			Else
				filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
			End If
			
			' A null or blank identifier is stored as empty, and a group with an empty identifier
			' is never passed to fGravaRegDirf.
			If pTpPess = 1 Then
				If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
					identifAtu = ""
				Else
					identifAtu = dsethea.Fields("behCPF").Value
				End If
			ElseIf IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
				identifAtu = ""
			Else
				identifAtu = dsethea.Fields("behCGC").Value
			End If
			
			' Same branch, retention code and identifier: merge this record into the open group
			' and return without writing.
			If filialAtu = filialAnt Then
				If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
					If identifAtu = identifAnt Then
						For i = 1 To 13
							For j = 1 To 7
								vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
							Next j
							For j = 21 To 30
								vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
							Next j
							For j = 31 To 40
								vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
							Next j
							' Column 4 is not a running sum. After the loop adds it, a positive
							' current value replaces the group value: group 100 plus current 30
							' gives 130, which is then overwritten with 30. A zero current value
							' keeps the sum.
							If vtDirf(i, 4) > 0 Then
								vtDirfGlo(i, 4) = vtDirf(i, 4)
							End If
							vtDirf(i, 4) = 0
							' Column 34 is likewise replaced by the current value, but only when
							' the record also has a positive column 31.
							If vtDirf(i, 31) > 0 And vtDirf(i, 34) > 0 Then
								vtDirfGlo(i, 34) = vtDirf(i, 34)
							End If
							vtDirf(i, 34) = 0
							' Clears the per-record matrix so the next record starts from zero;
							' columns 8 to 20 are not touched.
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
						Next i
						RendSal = 0
						RendFer = 0
						RendPL = 0
						fGrvDirfExt = 0
						Exit Function
					End If
				End If
			End If
		End If
		
		' From here the open group, whose keys are in the *Ant fields, is finalised.
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		
		' For these two custom IDs every negative cell is clamped to 0 on its own.
		If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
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
			Next i
		Else
			' A non-positive column 1 zeroes columns 1-7 of that month, and also columns 11, 14
			' and 16 when column 11 is non-positive too. Columns 21-40 are clamped one by one.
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
			Next i
		End If
		
		' Row 14 holds the annual totals of rows 1-13. It starts at zero because vtDirfGlo is
		' fully cleared whenever a new group opens.
		For i = 1 To 13
			For j = 1 To 7
				vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(i, j)
			Next j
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
		Next i
		
		' Columns 22, 26, 27 and 28 are zeroed in every row when their annual total is under three
		' times the annual minimum. A minimum of 6000 gives a threshold of 18000, so a total of
		' 15000 is dropped. A non-numeric text makes CDbl fail and jumps to Trata_Erro.
		If vtDirfGlo(14, 22) < 3 * CDbl(txValAnualMinimo.Text) Then
			For j = 1 To 14
				vtDirfGlo(j, 22) = 0
			Next j
		End If
		If vtDirfGlo(14, 26) < 3 * CDbl(txValAnualMinimo.Text) Then
			For j = 1 To 14
				vtDirfGlo(j, 26) = 0
			Next j
		End If
		If vtDirfGlo(14, 27) < 3 * CDbl(txValAnualMinimo.Text) Then
			For j = 1 To 14
				vtDirfGlo(j, 27) = 0
			Next j
		End If
		If vtDirfGlo(14, 28) < 3 * CDbl(txValAnualMinimo.Text) Then
			For j = 1 To 14
				vtDirfGlo(j, 28) = 0
			Next j
		End If
		
		' Summed from row 14 columns 21-40 after the zeroing above, so dropped columns do not
		' count.
		TotRendIsentos = 0
		For j = 1 To 10
			TotRendIsentos += vtDirfGlo(14, j + 20)
		Next j
		For j = 1 To 10
			TotRendIsentos += vtDirfGlo(14, j + 30)
		Next j
		
		bGrava = False
		' The decision depends on the open group's retention code. Example for 0561 with
		' chkExigSusp unchecked and chkTratamAbono checked: column 3 total is 0, column 1 total is
		' 5000 against a minimum of 6000, and TotRendIsentos and column 23 are both 800. Nothing
		' is written, since 800 is not greater than 800.
		If codRetAnt = "0561" Then
			If vtDirfGlo(14, 3) > 0 Then
				bGrava = True
			ElseIf chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
				If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
					bGrava = True
				ElseIf chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
					bGrava = Not (TotRendIsentos = 0) And TotRendIsentos > vtDirfGlo(14, 23)
				Else
					bGrava = TotRendIsentos <> 0
				End If
			Else
				bGrava = vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) OrElse vtDirfGlo(14, 11) > 0
			End If
		ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then
			If vtDirfGlo(14, 3) > 0 Then
				bGrava = True
			ElseIf chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
				bGrava = vtDirfGlo(14, 1) > CDbl(txVal.Text) OrElse TotRendIsentos <> 0
			Else
				bGrava = vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) OrElse vtDirfGlo(14, 11) > 0
			End If
		Else
			' Other codes are written when the column 3 or column 1 total is positive or
			' TotRendIsentos is nonzero.
			bGrava = vtDirfGlo(14, 3) > 0 OrElse vtDirfGlo(14, 1) > 0 OrElse TotRendIsentos <> 0
		End If
		
		If bGrava Then
			' With chkExigSusp checked, the monthly rows of columns 1-7 and 21-40 are cleared
			' before writing. Row 14 totals and columns 11, 14 and 16 are kept.
			If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbChecked Then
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
				Next i
			End If
			
			' vtDirfAux is cleared before each write. A failed write returns -1 and leaves
			' vtDirfGlo and the *Ant keys as they are. DoEvents lets the form process pending
			' events between groups.
			If identifAnt <> "" Then
				For i = 1 To 14
					For j = 1 To 40
						vtDirfAux(i, j) = 0
					Next j
				Next i
				If Not fGravaRegDirf(pTpPess) Then
					fGrvDirfExt = -1
					Exit Function
				End If
				VB6Methods.DoEvents6()
			End If
		End If
		
		' The final flush stops here without reading the record again or opening a group; the
		' function returns its default 0.
		If pPtGrv = 1 Then Exit Function
		
		' Opens a new group keyed by the current record; matrExtAnt copies codPesAnt for the error
		' message.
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
		ElseIf IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
			identifAnt = ""
		Else
			identifAnt = dsethea.Fields("behCGC").Value
		End If
		identifAtu = identifAnt
		
		' Full reset, including row 14 and columns 8-20, before seeding the group with the current
		' record's months.
		For i = 1 To 14
			For j = 1 To 40
				vtDirfGlo(i, j) = 0
			Next j
		Next i
		
		For i = 1 To 13
			For j = 1 To 7
				vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
			Next j
			For j = 21 To 30
				vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
			Next j
			For j = 31 To 40
				vtDirfGlo(i, j) = vtDirfGlo(i, j) + vtDirf(i, j)
			Next j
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
		Next i
		
		RendSal = 0
		RendFer = 0
		RendPL = 0
		
		fGrvDirfExt = 0
Sair: 
		Exit Function
		
Trata_Erro: 
		' CR_TrataErros picks the recovery: 4 retries the failing statement, 5 skips it, and any
		' other answer returns -1. The message names the open group's branch and beneficiary.
		iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
		Select Case iResp
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGrvDirfExt = -1
		Resume Sair
	End Function
	
	''' <summary>
	''' Only the SAI button is handled; it unloads the form.
	''' </summary>
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
		On Error GoTo Trata_Erro

		Select Case button.Key
			Case "SAI"
				VB6Methods.Unload6(Me)

		End Select
		Exit Sub
Trata_Erro: 
		CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
	End Sub
	
	Private Sub Form_Activate() Handles Me.Activate
		' Loads the CPF mask and format. A positive result is reported as message 32, but
		' txeCPF.Format is still assigned.
		If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
			CR77Lib.oErr.CR_Msg(32, 16, "Crítica")
		End If
		txeCPF.Format = CPFFormat
	End Sub
	
	''' <summary>
	''' Prepares the toolbar, database objects, option visibility, report manager and audit entry on
	''' load.
	''' </summary>
	Private Sub Form_Load() Handles MyBase.Load
		
		CR77Lib.setaHelpContextID(Me)
		
		Me.Top = 45
		Me.Left = 45
		Me.Icon = CR77LibView.FMDI.Icon
		CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
		CRTBAR1.CR_SetBarra("0000000")
		
		If CR77Lib.oSegMgr.CR_Restricao = 0 Then
			chkGlobal.Enabled = True
		Else
			chkGlobal.Enabled = False
		End If
		
		chkGlobal.Enabled = False
		
		sCodEmp = CR77LibLogin.HSIS.CodEmpresa
		
		' Both DIRF objects take the session's connection and database class.
		With oDrf
			.BD = CR77LibLogin.HSIS.BDConexao
			.TipoBanco = CR77LibLogin.HSIS.BDClasse
		End With
		
		With oDrfOcor
			.BD = CR77LibLogin.HSIS.BDConexao
			.TipoBanco = CR77LibLogin.HSIS.BDClasse
		End With
		
		' chkExigSusp is shown only for these custom IDs, although fGrvDirfExt reads its value for
		' every customer.
		If CR77LibLogin.HSIS.CustomID = "CST0037" Or CR77LibLogin.HSIS.CustomID = "DMS0000" Then
			chkExigSusp.Visible = True
		Else
			chkExigSusp.Visible = False
		End If
		
		' A new report manager is created on each load and set up for the DIRF preview.
		Report1 = New CRRelMgr80.CRGerenciadorRelatorios
		
		CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")
		CR77Lib.oAudit.CR_Registra("DIRF")
		
		' Increments the library-wide I_ProcGeracaoAtivo counter once per load.
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1
	End Sub
End Class
