' Rolls per-record, per-month amounts into one total per beneficiary group and decides whether
' each finished group is written, while the form's toolbar closes it and activation sets the CPF
' edit format. fGrvDirfExt works as a control break over the current dsethea record: the group key
' is filial, retention code and CPF/CGC, and the previous key lives in filialAnt, codRetAnt and
' identifAnt. The caller fills vtDirf for the current record, then calls with pPtGrv = 0. A record
' in the same group is added into vtDirfGlo and vtDirf is cleared. A new group first has its
' pending totals clamped, totalled, filtered against the minimum fields and possibly written via
' fGravaRegDirf, then the group is restarted from the current record. A final call with pPtGrv = 1
' flushes the pending group without reading a new record.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class f76Dirf2015RRA
	Inherits VBLibrary.VB6Form
	
	'vtDirfAux(); variável que receberá o conteúdo do array de DIRF na leitura de DIRF de outras fpags. para impressão
	
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'** ROTINA........: fGrvDirfExt
	'** DESCRICAO.....: Essa funcao acumula os valores de DIRF do beneficiario
	'**                 e grava o registro quando muda o beneficiario
	'**
	'** PARAMETROS....: pPtGrv
	'**                 pTpPess (1 = CPF, senao CGC)
	'**
	'** OBSERVACOES....:
	'**
	'**
	'** ALTERACOES....: 05/01/2007
	''Primeira Versão.
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
		' iTrataErro receives the decision code returned by the shared error handler at L3.
		Dim iCont, j, iTrataErro As Short
		
		' Any runtime error, including CDbl failing on non-numeric text in txValAnualMinimo or
		' txVal, jumps to L3.
		On Error GoTo L3
		
		' Only pPtGrv = 0 reads the current record and tests for a group change; any other value
		' goes straight to the flush logic below.
		If pPtGrv = 0 Then
			' With opRegRec(0) selected the filial number is used as is; otherwise it is mapped
			' through vtRegRec, so several filiais can share one group.
			If opRegRec(0).Value Then
				filialAtu = dsethea.Fields("behNroFilial").Value
			Else
				filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
			End If
			' pTpPess picks CPF (1) or CGC as the identifier; a null or blank value both become
			' "", so such records share an empty identifier.
			If pTpPess = 1 Then
				If IsDBNull(dsethea.Fields("behCPF").Value) Then
					identifAtu = ""
				ElseIf VB.Trim(dsethea.Fields("behCPF").Value) = "" Then 
					identifAtu = ""
				Else
					identifAtu = dsethea.Fields("behCPF").Value
				End If
			Else
				If IsDBNull(dsethea.Fields("behCGC").Value) Then
					identifAtu = ""
				ElseIf VB.Trim(dsethea.Fields("behCGC").Value) = "" Then 
					identifAtu = ""
				Else
					identifAtu = dsethea.Fields("behCGC").Value
				End If
			End If
			' All three keys must equal the pending group's keys for the record to be merged; any
			' difference falls through to closing the group.
			If filialAtu = filialAnt Then
				If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
					If identifAtu = identifAnt Then
						' Months use rows 1 to 13, and row 14 is kept for annual totals. Only
						' columns 1-7 and 21-40 are carried; columns 41-120 of vtDirf are
						' discarded.
						For iCont = 1 To 13
							For j = 1 To 7
								vtDirfGlo(iCont, j) = vtDirfGlo(iCont, j) + vtDirf(iCont, j)
							Next j
							For j = 21 To 30
								vtDirfGlo(iCont, j) = vtDirfGlo(iCont, j) + vtDirf(iCont, j)
							Next j
							For j = 31 To 40
								vtDirfGlo(iCont, j) = vtDirfGlo(iCont, j) + vtDirf(iCont, j)
							Next j
							' Column 4 ends as the latest positive value, not a sum, because the
							' loop above already added it. Example: total 100, record 30 gives
							' 130, then 30. A record with 0 leaves 100.
							If vtDirf(iCont, 4) > 0 Then
								vtDirfGlo(iCont, 4) = vtDirf(iCont, 4)
							End If
							vtDirf(iCont, 4) = 0
							' Column 34 is likewise replaced by the record's value, but only when
							' the record's columns 31 and 34 are both positive; otherwise the
							' summed value stays.
							If vtDirf(iCont, 31) > 0 And vtDirf(iCont, 34) > 0 Then
								vtDirfGlo(iCont, 34) = vtDirf(iCont, 34)
							End If
							vtDirf(iCont, 34) = 0
							' vtDirf is cleared here so the next record's amounts start from zero
							' and are not added twice.
							vtDirf(iCont, 1) = 0
							vtDirf(iCont, 2) = 0
							vtDirf(iCont, 3) = 0
							vtDirf(iCont, 4) = 0
							vtDirf(iCont, 5) = 0
							vtDirf(iCont, 6) = 0
							vtDirf(iCont, 7) = 0
							vtDirf(iCont, 21) = 0
							vtDirf(iCont, 22) = 0
							vtDirf(iCont, 23) = 0
							vtDirf(iCont, 24) = 0
							vtDirf(iCont, 25) = 0
							vtDirf(iCont, 26) = 0
							vtDirf(iCont, 27) = 0
							vtDirf(iCont, 28) = 0
							vtDirf(iCont, 29) = 0
							vtDirf(iCont, 30) = 0
							vtDirf(iCont, 31) = 0
							vtDirf(iCont, 32) = 0
							vtDirf(iCont, 33) = 0
							vtDirf(iCont, 34) = 0
							vtDirf(iCont, 35) = 0
							vtDirf(iCont, 36) = 0
							vtDirf(iCont, 37) = 0
							vtDirf(iCont, 38) = 0
							vtDirf(iCont, 39) = 0
							vtDirf(iCont, 40) = 0
							For j = 41 To 120
								vtDirf(iCont, j) = 0
							Next j
						Next iCont
						' Returning 0 on a merge means nothing was written; the per-record totals
						' RendSal, RendFer and RendPL start over for the next record.
						RendSal = 0
						RendFer = 0
						RendPL = 0
						fGrvDirfExt = 0
						Exit Function
					End If
				End If
			End If
		End If
		
		' Reaching this point means the pending group is closing, either because a key changed or
		' because of a flush call.
		mesAntSalDD = 0
		mesAntFerDD = 0
		mesAntPLDD = 0
		
		' For these two CustomID values, every listed column is clamped to zero on its own.
		If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
			For iCont = 1 To 13
				If vtDirfGlo(iCont, 1) < 0 Then
					vtDirfGlo(iCont, 1) = 0
				End If
				If vtDirfGlo(iCont, 2) < 0 Then
					vtDirfGlo(iCont, 2) = 0
				End If
				If vtDirfGlo(iCont, 3) < 0 Then
					vtDirfGlo(iCont, 3) = 0
				End If
				If vtDirfGlo(iCont, 4) < 0 Then
					vtDirfGlo(iCont, 4) = 0
				End If
				If vtDirfGlo(iCont, 5) < 0 Then
					vtDirfGlo(iCont, 5) = 0
				End If
				If vtDirfGlo(iCont, 6) < 0 Then
					vtDirfGlo(iCont, 6) = 0
				End If
				If vtDirfGlo(iCont, 7) < 0 Then
					vtDirfGlo(iCont, 7) = 0
				End If
				If vtDirfGlo(iCont, 11) < 0 Then
					vtDirfGlo(iCont, 11) = 0
				End If
				If vtDirfGlo(iCont, 14) < 0 Then
					vtDirfGlo(iCont, 14) = 0
				End If
				If vtDirfGlo(iCont, 16) < 0 Then
					vtDirfGlo(iCont, 16) = 0
				End If
				If vtDirfGlo(iCont, 21) < 0 Then
					vtDirfGlo(iCont, 21) = 0
				End If
				If vtDirfGlo(iCont, 22) < 0 Then
					vtDirfGlo(iCont, 22) = 0
				End If
				If vtDirfGlo(iCont, 23) < 0 Then
					vtDirfGlo(iCont, 23) = 0
				End If
				If vtDirfGlo(iCont, 24) < 0 Then
					vtDirfGlo(iCont, 24) = 0
				End If
				If vtDirfGlo(iCont, 25) < 0 Then
					vtDirfGlo(iCont, 25) = 0
				End If
				If vtDirfGlo(iCont, 26) < 0 Then
					vtDirfGlo(iCont, 26) = 0
				End If
				If vtDirfGlo(iCont, 27) < 0 Then
					vtDirfGlo(iCont, 27) = 0
				End If
				If vtDirfGlo(iCont, 28) < 0 Then
					vtDirfGlo(iCont, 28) = 0
				End If
				If vtDirfGlo(iCont, 29) < 0 Then
					vtDirfGlo(iCont, 29) = 0
				End If
				If vtDirfGlo(iCont, 30) < 0 Then
					vtDirfGlo(iCont, 30) = 0
				End If
				If vtDirfGlo(iCont, 31) < 0 Then
					vtDirfGlo(iCont, 31) = 0
				End If
				If vtDirfGlo(iCont, 32) < 0 Then
					vtDirfGlo(iCont, 32) = 0
				End If
				If vtDirfGlo(iCont, 33) < 0 Then
					vtDirfGlo(iCont, 33) = 0
				End If
				If vtDirfGlo(iCont, 34) < 0 Then
					vtDirfGlo(iCont, 34) = 0
				End If
				If vtDirfGlo(iCont, 35) < 0 Then
					vtDirfGlo(iCont, 35) = 0
				End If
				If vtDirfGlo(iCont, 36) < 0 Then
					vtDirfGlo(iCont, 36) = 0
				End If
				If vtDirfGlo(iCont, 37) < 0 Then
					vtDirfGlo(iCont, 37) = 0
				End If
				If vtDirfGlo(iCont, 38) < 0 Then
					vtDirfGlo(iCont, 38) = 0
				End If
				If vtDirfGlo(iCont, 39) < 0 Then
					vtDirfGlo(iCont, 39) = 0
				End If
				If vtDirfGlo(iCont, 40) < 0 Then
					vtDirfGlo(iCont, 40) = 0
				End If
			Next iCont
		Else
			' Otherwise, a month whose column 1 is not positive has columns 1-7 zeroed together.
			' If column 11 is also not positive, columns 11, 14 and 16 are zeroed too. Columns
			' 21-40 are clamped one by one.
			For iCont = 1 To 13
				If vtDirfGlo(iCont, 1) <= 0 Then
					vtDirfGlo(iCont, 1) = 0
					vtDirfGlo(iCont, 2) = 0
					vtDirfGlo(iCont, 3) = 0
					vtDirfGlo(iCont, 4) = 0
					vtDirfGlo(iCont, 5) = 0
					vtDirfGlo(iCont, 6) = 0
					vtDirfGlo(iCont, 7) = 0
					If vtDirfGlo(iCont, 11) <= 0 Then
						vtDirfGlo(iCont, 11) = 0
						vtDirfGlo(iCont, 14) = 0
						vtDirfGlo(iCont, 16) = 0
					End If
				End If
				If vtDirfGlo(iCont, 21) < 0 Then
					vtDirfGlo(iCont, 21) = 0
				End If
				If vtDirfGlo(iCont, 22) < 0 Then
					vtDirfGlo(iCont, 22) = 0
				End If
				If vtDirfGlo(iCont, 23) < 0 Then
					vtDirfGlo(iCont, 23) = 0
				End If
				If vtDirfGlo(iCont, 24) < 0 Then
					vtDirfGlo(iCont, 24) = 0
				End If
				If vtDirfGlo(iCont, 25) < 0 Then
					vtDirfGlo(iCont, 25) = 0
				End If
				If vtDirfGlo(iCont, 26) < 0 Then
					vtDirfGlo(iCont, 26) = 0
				End If
				If vtDirfGlo(iCont, 27) < 0 Then
					vtDirfGlo(iCont, 27) = 0
				End If
				If vtDirfGlo(iCont, 28) < 0 Then
					vtDirfGlo(iCont, 28) = 0
				End If
				If vtDirfGlo(iCont, 29) < 0 Then
					vtDirfGlo(iCont, 29) = 0
				End If
				If vtDirfGlo(iCont, 30) < 0 Then
					vtDirfGlo(iCont, 30) = 0
				End If
				If vtDirfGlo(iCont, 31) < 0 Then
					vtDirfGlo(iCont, 31) = 0
				End If
				If vtDirfGlo(iCont, 32) < 0 Then
					vtDirfGlo(iCont, 32) = 0
				End If
				If vtDirfGlo(iCont, 33) < 0 Then
					vtDirfGlo(iCont, 33) = 0
				End If
				If vtDirfGlo(iCont, 34) < 0 Then
					vtDirfGlo(iCont, 34) = 0
				End If
				If vtDirfGlo(iCont, 35) < 0 Then
					vtDirfGlo(iCont, 35) = 0
				End If
				If vtDirfGlo(iCont, 36) < 0 Then
					vtDirfGlo(iCont, 36) = 0
				End If
				If vtDirfGlo(iCont, 37) < 0 Then
					vtDirfGlo(iCont, 37) = 0
				End If
				If vtDirfGlo(iCont, 38) < 0 Then
					vtDirfGlo(iCont, 38) = 0
				End If
				If vtDirfGlo(iCont, 39) < 0 Then
					vtDirfGlo(iCont, 39) = 0
				End If
				If vtDirfGlo(iCont, 40) < 0 Then
					vtDirfGlo(iCont, 40) = 0
				End If
			Next iCont
		End If
		
		' Row 14 totals columns 1-7 and 21-40 only; columns 11, 14 and 16 get no annual total. Row
		' 14 starts from zero because the reset at the end clears it.
		For iCont = 1 To 13
			For j = 1 To 7
				vtDirfGlo(14, j) = vtDirfGlo(14, j) + vtDirfGlo(iCont, j)
			Next j
			vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(iCont, 21)
			vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(iCont, 22)
			vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(iCont, 23)
			vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(iCont, 24)
			vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(iCont, 25)
			vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(iCont, 26)
			vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(iCont, 27)
			vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(iCont, 28)
			vtDirfGlo(14, 29) = vtDirfGlo(14, 29) + vtDirfGlo(iCont, 29)
			vtDirfGlo(14, 30) = vtDirfGlo(14, 30) + vtDirfGlo(iCont, 30)
			vtDirfGlo(14, 31) = vtDirfGlo(14, 31) + vtDirfGlo(iCont, 31)
			vtDirfGlo(14, 32) = vtDirfGlo(14, 32) + vtDirfGlo(iCont, 32)
			vtDirfGlo(14, 33) = vtDirfGlo(14, 33) + vtDirfGlo(iCont, 33)
			vtDirfGlo(14, 34) = vtDirfGlo(14, 34) + vtDirfGlo(iCont, 34)
			vtDirfGlo(14, 35) = vtDirfGlo(14, 35) + vtDirfGlo(iCont, 35)
			vtDirfGlo(14, 36) = vtDirfGlo(14, 36) + vtDirfGlo(iCont, 36)
			vtDirfGlo(14, 37) = vtDirfGlo(14, 37) + vtDirfGlo(iCont, 37)
			vtDirfGlo(14, 38) = vtDirfGlo(14, 38) + vtDirfGlo(iCont, 38)
			vtDirfGlo(14, 39) = vtDirfGlo(14, 39) + vtDirfGlo(iCont, 39)
			vtDirfGlo(14, 40) = vtDirfGlo(14, 40) + vtDirfGlo(iCont, 40)
		Next iCont
		'22(RendimRendimIsentos), 26(AvisoPrevIndeniz), 27(DecorTermoContFGTS), 28(JurosMora)
		If vtDirfGlo(14, 22) < CDbl(txValAnualMinimo.Text) Then
			' When a column's annual total is below the minimum, the column is zeroed in every
			' month and in the total. Example: with a minimum of 100 and a total of 80, all 14
			' rows become 0.
			For iCont = 1 To 14
				vtDirfGlo(iCont, 22) = 0
			Next 
		End If
		If vtDirfGlo(14, 26) < CDbl(txValAnualMinimo.Text) Then
			For iCont = 1 To 14
				vtDirfGlo(iCont, 26) = 0
			Next 
		End If
		If vtDirfGlo(14, 27) < CDbl(txValAnualMinimo.Text) Then
			For iCont = 1 To 14
				vtDirfGlo(iCont, 27) = 0
			Next 
		End If
		If vtDirfGlo(14, 28) < CDbl(txValAnualMinimo.Text) Then
			For iCont = 1 To 14
				vtDirfGlo(iCont, 28) = 0
			Next 
		End If
		
		' TotRendIsentos is taken after that zeroing, so columns dropped for being under the
		' minimum do not count.
		TotRendIsentos = 0
		For iCont = 1 To 10
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, iCont + 20)
		Next 
		For iCont = 1 To 10
			TotRendIsentos = TotRendIsentos + vtDirfGlo(14, iCont + 30)
		Next 
		
		' The test uses codRetAnt, the code of the group being closed. For 0561 the group is
		' written when: the column 3 total is positive; or, with chkExigSusp unchecked, column 1
		' reaches the minimum; or TotRendIsentos is nonzero. When chkTratamAbono is checked,
		' TotRendIsentos must also exceed the column 23 total (for example, 500 against 500 is not
		' written).
		If codRetAnt = "0561" Then
			If vtDirfGlo(14, 3) > 0 Then
				GoTo GravDirfGlob
			ElseIf chkExigSusp.Value = 0 Then 
				If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
					GoTo GravDirfGlob
				ElseIf chkTratamAbono.Value = 1 Then 
					If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
						GoTo GravDirfGlob
					Else
						GoTo NaoGravDirfGlob
					End If
				ElseIf TotRendIsentos <> 0 Then 
					GoTo GravDirfGlob
				Else
					GoTo NaoGravDirfGlob
				End If
			Else
				' With chkExigSusp checked, column 1 plus column 11 is compared to the minimum,
				' and any positive column 11 alone also writes.
				If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then
					GoTo GravDirfGlob
				ElseIf vtDirfGlo(14, 11) > 0 Then 
					GoTo GravDirfGlob
				Else
					GoTo NaoGravDirfGlob
				End If
			End If
		ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then 
			' For 0588 and 3208 the threshold is txVal rather than txValAnualMinimo, and the
			' comparison is strictly greater-than.
			If vtDirfGlo(14, 3) > 0 Then
				GoTo GravDirfGlob
			ElseIf chkExigSusp.Value = 0 Then 
				If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
					GoTo GravDirfGlob
				ElseIf TotRendIsentos <> 0 Then 
					GoTo GravDirfGlob
				Else
					GoTo NaoGravDirfGlob
				End If
			Else
				If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > CDbl(txVal.Text) Then
					GoTo GravDirfGlob
				ElseIf vtDirfGlo(14, 11) > 0 Then 
					GoTo GravDirfGlob
				Else
					GoTo NaoGravDirfGlob
				End If
			End If
		Else
			' For any other code, the group is written when the column 3 or column 1 total is
			' positive, or when TotRendIsentos is nonzero.
			If vtDirfGlo(14, 3) > 0 Then
				GoTo GravDirfGlob
			ElseIf vtDirfGlo(14, 1) > 0 Then 
				GoTo GravDirfGlob
			ElseIf TotRendIsentos <> 0 Then 
				GoTo GravDirfGlob
			Else
				GoTo NaoGravDirfGlob
			End If
		End If
		
GravDirfGlob: 
		' With chkExigSusp checked, months 1-13 lose columns 1-7 and 21-120 before writing,
		' leaving columns 8-20 such as 11. The row 14 totals keep their values.
		If chkExigSusp.Value = 1 Then
			For iCont = 1 To 13
				vtDirfGlo(iCont, 1) = 0
				vtDirfGlo(iCont, 2) = 0
				vtDirfGlo(iCont, 3) = 0
				vtDirfGlo(iCont, 4) = 0
				vtDirfGlo(iCont, 5) = 0
				vtDirfGlo(iCont, 6) = 0
				vtDirfGlo(iCont, 7) = 0
				vtDirfGlo(iCont, 21) = 0
				vtDirfGlo(iCont, 22) = 0
				vtDirfGlo(iCont, 23) = 0
				vtDirfGlo(iCont, 24) = 0
				vtDirfGlo(iCont, 25) = 0
				vtDirfGlo(iCont, 26) = 0
				vtDirfGlo(iCont, 27) = 0
				vtDirfGlo(iCont, 28) = 0
				vtDirfGlo(iCont, 29) = 0
				vtDirfGlo(iCont, 30) = 0
				vtDirfGlo(iCont, 31) = 0
				vtDirfGlo(iCont, 32) = 0
				vtDirfGlo(iCont, 33) = 0
				vtDirfGlo(iCont, 34) = 0
				vtDirfGlo(iCont, 35) = 0
				vtDirfGlo(iCont, 36) = 0
				vtDirfGlo(iCont, 37) = 0
				vtDirfGlo(iCont, 38) = 0
				vtDirfGlo(iCont, 39) = 0
				vtDirfGlo(iCont, 40) = 0
				For j = 41 To 120
					vtDirfGlo(iCont, j) = 0
				Next j
			Next iCont
		End If
		' A group with an empty identifier is never written, even when it passed the tests above.
		If identifAnt = "" Then
			GoTo NaoGravDirfGlob
		Else
			' vtDirfAux is cleared before fGravaRegDirf runs; a return of 0 from fGravaRegDirf is
			' treated as failure and ends this function with -1.
			For iCont = 1 To 14
				For j = 1 To 120
					vtDirfAux(iCont, j) = 0
				Next j
			Next iCont
			If fGravaRegDirf(pTpPess) = 0 Then
				fGrvDirfExt = -1
				Exit Function
			End If
			' DoEvents6 yields to the UI after each written group.
			VBLibrary.VB6Methods.DoEvents6()
		End If
		
NaoGravDirfGlob: 
		' A flush call ends here, leaving the group keys and vtDirfGlo as they were.
		If pPtGrv = 1 Then
			fGrvDirfExt = 0
			Exit Function
		Else
			' The new group's keys come from the current record. matrExtAnt mirrors codPesAnt and
			' appears in the error message.
			filialAnt = filialAtu
			codRetAnt = dsethea.Fields("behCodRetencao").Value
			codPesAnt = dsethea.Fields("behCodBenefExt").Value
			nomeAnt = dsethea.Fields("behNomeBenef").Value
			matrExtAnt = codPesAnt
			If pTpPess = 1 Then
				If IsDBNull(dsethea.Fields("behCPF").Value) Then
					identifAnt = ""
				ElseIf VB.Trim(dsethea.Fields("behCPF").Value) = "" Then 
					identifAnt = ""
				Else
					identifAnt = dsethea.Fields("behCPF").Value
				End If
			Else
				If IsDBNull(dsethea.Fields("behCGC").Value) Then
					identifAnt = ""
				ElseIf VB.Trim(dsethea.Fields("behCGC").Value) = "" Then 
					identifAnt = ""
				Else
					identifAnt = dsethea.Fields("behCGC").Value
				End If
			End If
			identifAtu = identifAnt
			' All 120 columns of every row, including the row 14 totals, are cleared so the new
			' group starts empty.
			For iCont = 1 To 14
				For j = 1 To 120
					vtDirfGlo(iCont, j) = 0
				Next j
			Next iCont
			' The ten vtDirfRRA entries are blanked for the new group.
			For j = 0 To 9
				vtDirfRRA(j).CodRetencao = ""
				vtDirfRRA(j).DeclPagador = ""
				vtDirfRRA(j).IdTpAdv = ""
				vtDirfRRA(j).InscrAdv = ""
				vtDirfRRA(j).NomeAdv = ""
				vtDirfRRA(j).NroProcesso = ""
			Next j
			' The new group is seeded with the current record's vtDirf. Because vtDirfGlo was just
			' cleared, columns 4 and 34 hold the record's own values, the same result the
			' overwrite rule gives.
			For iCont = 1 To 13
				For j = 1 To 7
					vtDirfGlo(iCont, j) = vtDirfGlo(iCont, j) + vtDirf(iCont, j)
				Next j
				For j = 21 To 30
					vtDirfGlo(iCont, j) = vtDirfGlo(iCont, j) + vtDirf(iCont, j)
				Next j
				For j = 31 To 40
					vtDirfGlo(iCont, j) = vtDirfGlo(iCont, j) + vtDirf(iCont, j)
				Next j
				vtDirf(iCont, 1) = 0
				vtDirf(iCont, 2) = 0
				vtDirf(iCont, 3) = 0
				vtDirf(iCont, 4) = 0
				vtDirf(iCont, 5) = 0
				vtDirf(iCont, 6) = 0
				vtDirf(iCont, 7) = 0
				vtDirf(iCont, 21) = 0
				vtDirf(iCont, 22) = 0
				vtDirf(iCont, 23) = 0
				vtDirf(iCont, 24) = 0
				vtDirf(iCont, 25) = 0
				vtDirf(iCont, 26) = 0
				vtDirf(iCont, 27) = 0
				vtDirf(iCont, 28) = 0
				vtDirf(iCont, 29) = 0
				vtDirf(iCont, 30) = 0
				vtDirf(iCont, 31) = 0
				vtDirf(iCont, 32) = 0
				vtDirf(iCont, 33) = 0
				vtDirf(iCont, 34) = 0
				vtDirf(iCont, 35) = 0
				vtDirf(iCont, 36) = 0
				vtDirf(iCont, 37) = 0
				vtDirf(iCont, 38) = 0
				vtDirf(iCont, 39) = 0
				vtDirf(iCont, 40) = 0
				For j = 41 To 120
					vtDirf(iCont, j) = 0
				Next j
			Next iCont
			RendSal = 0
			RendFer = 0
			RendPL = 0
			fGrvDirfExt = 0
		End If
		
L2: 
		Exit Function
		
L3: 
		' CR_TrataErros decides the outcome. Code 4 retries the failing statement, 5 skips it, and
		' any other code returns -1 through L2. The message carries identifAnt and matrExtAnt of
		' the pending group.
		iTrataErro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & identifAnt & " Matr.: " & matrExtAnt)
		Select Case iTrataErro
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGrvDirfExt = -1
		Resume L2
	End Function
	
	
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'** ROTINA........: CRTBAR1_Clicado
	'** DESCRICAO.....: Evento de click dos botões da barra de botões
	'**
	'** PARAMETROS....:
	'**
	'** OBSERVACOES....:
	'**
	'**
	'** ALTERACOES....: 03/08/2000
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
		Dim iErro As Short
		
		On Error GoTo L0
		
		' Only the "SAI" key is handled; it unloads the form, and other keys do nothing.
		Select Case button.Key
			Case "SAI"
				VBLibrary.VB6Methods.Unload6(Me)
		End Select
		
		Exit Sub
		
L0: 
		' Errors raised here are shown to the user through CR_ExibeErros.
		iErro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
	End Sub
	
	
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'** ROTINA........: Form_Activate
	'** DESCRICAO.....: It is executed when the form is activated
	'**
	'** PARAMETROS....:
	'**
	'** OBSERVACOES....:
	'**
	'**
	'** ALTERACOES....: 13/06/2003
	'**                 Criar uma mascara para o CPF. Os nada consta nao ficam
	'**                 mais com mascara. A Filial continua tendo 4 posicoes e o
	'**                 CPF tem 11 posicoes.
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub Form_Activate() Handles Me.Activate
		' CR_fGetMascEdicao fills CPFMask and CPFFormat. A positive return shows message 32, yet
		' CPFFormat is still applied to txeCPF on the next line.
		If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
			CR77Lib.oErr.CR_Msg(32, 16, "Crítica")
		End If
		txeCPF.Format = CPFFormat
	End Sub
End Class
