' Merges one beneficiary's DIRF totals into the stored record and keeps three option checkboxes
' consistent on the form. fGravaRegDirf looks up the record by company, branch, retention code and
' identification and copies any existing values into vtDirfAux. It then deletes that record and
' writes a new one whose fields come from vtDirfGlo combined with vtDirfAux. The caller must fill
' vtDirfGlo and the fields sCodEmp, filialAnt, codRetAnt, identifAnt, codPesAnt, nomeAnt and
' matrExtAnt before calling it. The click handlers keep chkGlobal and chkProcUnif from both being
' checked, and make chkLimDed depend on chkSubDD.
Option Strict Off
Option Explicit On

Imports VBLibrary
Imports System
Partial Friend Class f76Dirf2007
	Inherits VB6Form
	
	''' <summary>
	''' Returns True once the merged record has been saved, and False when any runtime error sends
	''' control to TrataErro. Both arrays use rows 1 to 14 and columns 1 to 7, and the columns
	''' follow the groups Rend, Ded, IR, DedDp, DedPrevOfic, DedPensaoAl and DedPrevPriv.
	''' </summary>
	Public Function fGravaRegDirf(ByVal pTpPess As Short) As Boolean
		On Error GoTo TrataErro
		
		' The lookup key and the save key are built the same way, so the record deleted below is
		' the one being replaced. When pTpPess is 1, identifAnt gets the prefix "000"; any other
		' value uses identifAnt unchanged.
		With oDrf
			.CodEmpresa = sCodEmp
			.NroFilial = filialAnt
			.CodRetencao = codRetAnt
			If pTpPess = 1 Then
				.Identificacao = "000" & identifAnt
			Else
				.Identificacao = identifAnt
			End If
			' A Retorno of 0 after MontaSet is taken as a match on the key, and only then are the
			' stored values read and the record removed.
			.TotalSet = False
			.MontaSet()
			If .Retorno = 0 Then
				' Each stored property goes into vtDirfAux by its row suffix and its group column,
				' so Rend03 lands in vtDirfAux(3, 1) and DedPrevPriv14 in vtDirfAux(14, 7).
				vtDirfAux(1, 1) = .Rend01
				vtDirfAux(2, 1) = .Rend02
				vtDirfAux(3, 1) = .Rend03
				vtDirfAux(4, 1) = .Rend04
				vtDirfAux(5, 1) = .Rend05
				vtDirfAux(6, 1) = .Rend06
				vtDirfAux(7, 1) = .Rend07
				vtDirfAux(8, 1) = .Rend08
				vtDirfAux(9, 1) = .Rend09
				vtDirfAux(10, 1) = .Rend10
				vtDirfAux(11, 1) = .Rend11
				vtDirfAux(12, 1) = .Rend12
				vtDirfAux(13, 1) = .Rend13
				vtDirfAux(14, 1) = .Rend14
				vtDirfAux(1, 2) = .Ded01
				vtDirfAux(2, 2) = .Ded02
				vtDirfAux(3, 2) = .Ded03
				vtDirfAux(4, 2) = .Ded04
				vtDirfAux(5, 2) = .Ded05
				vtDirfAux(6, 2) = .Ded06
				vtDirfAux(7, 2) = .Ded07
				vtDirfAux(8, 2) = .Ded08
				vtDirfAux(9, 2) = .Ded09
				vtDirfAux(10, 2) = .Ded10
				vtDirfAux(11, 2) = .Ded11
				vtDirfAux(12, 2) = .Ded12
				vtDirfAux(13, 2) = .Ded13
				vtDirfAux(14, 2) = .Ded14
				vtDirfAux(1, 3) = .IR01
				vtDirfAux(2, 3) = .IR02
				vtDirfAux(3, 3) = .IR03
				vtDirfAux(4, 3) = .IR04
				vtDirfAux(5, 3) = .IR05
				vtDirfAux(6, 3) = .IR06
				vtDirfAux(7, 3) = .IR07
				vtDirfAux(8, 3) = .IR08
				vtDirfAux(9, 3) = .IR09
				vtDirfAux(10, 3) = .IR10
				vtDirfAux(11, 3) = .IR11
				vtDirfAux(12, 3) = .IR12
				vtDirfAux(13, 3) = .IR13
				vtDirfAux(14, 3) = .IR14
				vtDirfAux(1, 4) = .DedDp01
				vtDirfAux(2, 4) = .DedDp02
				vtDirfAux(3, 4) = .DedDp03
				vtDirfAux(4, 4) = .DedDp04
				vtDirfAux(5, 4) = .DedDp05
				vtDirfAux(6, 4) = .DedDp06
				vtDirfAux(7, 4) = .DedDp07
				vtDirfAux(8, 4) = .DedDp08
				vtDirfAux(9, 4) = .DedDp09
				vtDirfAux(10, 4) = .DedDp10
				vtDirfAux(11, 4) = .DedDp11
				vtDirfAux(12, 4) = .DedDp12
				vtDirfAux(13, 4) = .DedDp13
				vtDirfAux(14, 4) = .DedDp14
				vtDirfAux(1, 5) = .DedPrevOfic01
				vtDirfAux(2, 5) = .DedPrevOfic02
				vtDirfAux(3, 5) = .DedPrevOfic03
				vtDirfAux(4, 5) = .DedPrevOfic04
				vtDirfAux(5, 5) = .DedPrevOfic05
				vtDirfAux(6, 5) = .DedPrevOfic06
				vtDirfAux(7, 5) = .DedPrevOfic07
				vtDirfAux(8, 5) = .DedPrevOfic08
				vtDirfAux(9, 5) = .DedPrevOfic09
				vtDirfAux(10, 5) = .DedPrevOfic10
				vtDirfAux(11, 5) = .DedPrevOfic11
				vtDirfAux(12, 5) = .DedPrevOfic12
				vtDirfAux(13, 5) = .DedPrevOfic13
				vtDirfAux(14, 5) = .DedPrevOfic14
				vtDirfAux(1, 6) = .DedPensaoAl01
				vtDirfAux(2, 6) = .DedPensaoAl02
				vtDirfAux(3, 6) = .DedPensaoAl03
				vtDirfAux(4, 6) = .DedPensaoAl04
				vtDirfAux(5, 6) = .DedPensaoAl05
				vtDirfAux(6, 6) = .DedPensaoAl06
				vtDirfAux(7, 6) = .DedPensaoAl07
				vtDirfAux(8, 6) = .DedPensaoAl08
				vtDirfAux(9, 6) = .DedPensaoAl09
				vtDirfAux(10, 6) = .DedPensaoAl10
				vtDirfAux(11, 6) = .DedPensaoAl11
				vtDirfAux(12, 6) = .DedPensaoAl12
				vtDirfAux(13, 6) = .DedPensaoAl13
				vtDirfAux(14, 6) = .DedPensaoAl14
				vtDirfAux(1, 7) = .DedPrevPriv01
				vtDirfAux(2, 7) = .DedPrevPriv02
				vtDirfAux(3, 7) = .DedPrevPriv03
				vtDirfAux(4, 7) = .DedPrevPriv04
				vtDirfAux(5, 7) = .DedPrevPriv05
				vtDirfAux(6, 7) = .DedPrevPriv06
				vtDirfAux(7, 7) = .DedPrevPriv07
				vtDirfAux(8, 7) = .DedPrevPriv08
				vtDirfAux(9, 7) = .DedPrevPriv09
				vtDirfAux(10, 7) = .DedPrevPriv10
				vtDirfAux(11, 7) = .DedPrevPriv11
				vtDirfAux(12, 7) = .DedPrevPriv12
				vtDirfAux(13, 7) = .DedPrevPriv13
				vtDirfAux(14, 7) = .DedPrevPriv14
				' The set is closed before Exclui(1) runs. From here on, the old values survive
				' only in vtDirfAux.
				.FechaSetDirf()
				.Exclui(1)
			End If
			' The key is set again, and the non-key fields (TipoPessoa, CodPessoa, NomeBenef,
			' NroMatrExterno) are set only here. They therefore describe the record being written,
			' not the one that was read.
			.CodEmpresa = sCodEmp
			.NroFilial = filialAnt
			.CodRetencao = codRetAnt
			.TipoPessoa = pTpPess
			If pTpPess = 1 Then
				.Identificacao = "000" & identifAnt
			Else
				.Identificacao = identifAnt
			End If
			.CodPessoa = codPesAnt
			.NomeBenef = nomeAnt
			.NroMatrExterno = matrExtAnt
			' Rend, Ded, IR, DedPrevOfic, DedPensaoAl and DedPrevPriv are added cell by cell. For
			' example, vtDirfGlo(3, 1) = 1000 and vtDirfAux(3, 1) = 250 give Rend03 = 1250.
			.Rend01 = vtDirfGlo(1, 1) + vtDirfAux(1, 1)
			.Rend02 = vtDirfGlo(2, 1) + vtDirfAux(2, 1)
			.Rend03 = vtDirfGlo(3, 1) + vtDirfAux(3, 1)
			.Rend04 = vtDirfGlo(4, 1) + vtDirfAux(4, 1)
			.Rend05 = vtDirfGlo(5, 1) + vtDirfAux(5, 1)
			.Rend06 = vtDirfGlo(6, 1) + vtDirfAux(6, 1)
			.Rend07 = vtDirfGlo(7, 1) + vtDirfAux(7, 1)
			.Rend08 = vtDirfGlo(8, 1) + vtDirfAux(8, 1)
			.Rend09 = vtDirfGlo(9, 1) + vtDirfAux(9, 1)
			.Rend10 = vtDirfGlo(10, 1) + vtDirfAux(10, 1)
			.Rend11 = vtDirfGlo(11, 1) + vtDirfAux(11, 1)
			.Rend12 = vtDirfGlo(12, 1) + vtDirfAux(12, 1)
			.Rend13 = vtDirfGlo(13, 1) + vtDirfAux(13, 1)
			.Rend14 = vtDirfGlo(14, 1) + vtDirfAux(14, 1)
			.Ded01 = vtDirfGlo(1, 2) + vtDirfAux(1, 2)
			.Ded02 = vtDirfGlo(2, 2) + vtDirfAux(2, 2)
			.Ded03 = vtDirfGlo(3, 2) + vtDirfAux(3, 2)
			.Ded04 = vtDirfGlo(4, 2) + vtDirfAux(4, 2)
			.Ded05 = vtDirfGlo(5, 2) + vtDirfAux(5, 2)
			.Ded06 = vtDirfGlo(6, 2) + vtDirfAux(6, 2)
			.Ded07 = vtDirfGlo(7, 2) + vtDirfAux(7, 2)
			.Ded08 = vtDirfGlo(8, 2) + vtDirfAux(8, 2)
			.Ded09 = vtDirfGlo(9, 2) + vtDirfAux(9, 2)
			.Ded10 = vtDirfGlo(10, 2) + vtDirfAux(10, 2)
			.Ded11 = vtDirfGlo(11, 2) + vtDirfAux(11, 2)
			.Ded12 = vtDirfGlo(12, 2) + vtDirfAux(12, 2)
			.Ded13 = vtDirfGlo(13, 2) + vtDirfAux(13, 2)
			.Ded14 = vtDirfGlo(14, 2) + vtDirfAux(14, 2)
			.IR01 = vtDirfGlo(1, 3) + vtDirfAux(1, 3)
			.IR02 = vtDirfGlo(2, 3) + vtDirfAux(2, 3)
			.IR03 = vtDirfGlo(3, 3) + vtDirfAux(3, 3)
			.IR04 = vtDirfGlo(4, 3) + vtDirfAux(4, 3)
			.IR05 = vtDirfGlo(5, 3) + vtDirfAux(5, 3)
			.IR06 = vtDirfGlo(6, 3) + vtDirfAux(6, 3)
			.IR07 = vtDirfGlo(7, 3) + vtDirfAux(7, 3)
			.IR08 = vtDirfGlo(8, 3) + vtDirfAux(8, 3)
			.IR09 = vtDirfGlo(9, 3) + vtDirfAux(9, 3)
			.IR10 = vtDirfGlo(10, 3) + vtDirfAux(10, 3)
			.IR11 = vtDirfGlo(11, 3) + vtDirfAux(11, 3)
			.IR12 = vtDirfGlo(12, 3) + vtDirfAux(12, 3)
			.IR13 = vtDirfGlo(13, 3) + vtDirfAux(13, 3)
			.IR14 = vtDirfGlo(14, 3) + vtDirfAux(14, 3)
			' DedDp values are not added. A nonzero vtDirfGlo value replaces the stored one, and a
			' zero falls back to vtDirfAux. For example, Glo 0 with Aux 189.59 gives 189.59, while
			' Glo 379.18 with Aux 189.59 gives 379.18.
			.DedDp01 = IIf(vtDirfGlo(1, 4) <> 0, vtDirfGlo(1, 4), vtDirfAux(1, 4))
			.DedDp02 = IIf(vtDirfGlo(2, 4) <> 0, vtDirfGlo(2, 4), vtDirfAux(2, 4))
			.DedDp03 = IIf(vtDirfGlo(3, 4) <> 0, vtDirfGlo(3, 4), vtDirfAux(3, 4))
			.DedDp04 = IIf(vtDirfGlo(4, 4) <> 0, vtDirfGlo(4, 4), vtDirfAux(4, 4))
			.DedDp05 = IIf(vtDirfGlo(5, 4) <> 0, vtDirfGlo(5, 4), vtDirfAux(5, 4))
			.DedDp06 = IIf(vtDirfGlo(6, 4) <> 0, vtDirfGlo(6, 4), vtDirfAux(6, 4))
			.DedDp07 = IIf(vtDirfGlo(7, 4) <> 0, vtDirfGlo(7, 4), vtDirfAux(7, 4))
			.DedDp08 = IIf(vtDirfGlo(8, 4) <> 0, vtDirfGlo(8, 4), vtDirfAux(8, 4))
			.DedDp09 = IIf(vtDirfGlo(9, 4) <> 0, vtDirfGlo(9, 4), vtDirfAux(9, 4))
			.DedDp10 = IIf(vtDirfGlo(10, 4) <> 0, vtDirfGlo(10, 4), vtDirfAux(10, 4))
			.DedDp11 = IIf(vtDirfGlo(11, 4) <> 0, vtDirfGlo(11, 4), vtDirfAux(11, 4))
			.DedDp12 = IIf(vtDirfGlo(12, 4) <> 0, vtDirfGlo(12, 4), vtDirfAux(12, 4))
			.DedDp13 = IIf(vtDirfGlo(13, 4) <> 0, vtDirfGlo(13, 4), vtDirfAux(13, 4))
			' DedDp14 is the sum of the thirteen values chosen by the rule above. Neither
			' vtDirfGlo(14, 4) nor vtDirfAux(14, 4) is read. For example, if rows 1 and 2 yield
			' 100 and 200 and rows 3 to 13 yield 0, DedDp14 is 300.
			Dim wdedDp14 As Double
			
			wdedDp14 = 0
			For iInd As Short = 1 To 13
				wdedDp14 = wdedDp14 + IIf(vtDirfGlo(iInd, 4) <> 0, vtDirfGlo(iInd, 4), vtDirfAux(iInd, 4))
			Next iInd
			.DedDp14 = wdedDp14
			.DedPrevOfic01 = vtDirfGlo(1, 5) + vtDirfAux(1, 5)
			.DedPrevOfic02 = vtDirfGlo(2, 5) + vtDirfAux(2, 5)
			.DedPrevOfic03 = vtDirfGlo(3, 5) + vtDirfAux(3, 5)
			.DedPrevOfic04 = vtDirfGlo(4, 5) + vtDirfAux(4, 5)
			.DedPrevOfic05 = vtDirfGlo(5, 5) + vtDirfAux(5, 5)
			.DedPrevOfic06 = vtDirfGlo(6, 5) + vtDirfAux(6, 5)
			.DedPrevOfic07 = vtDirfGlo(7, 5) + vtDirfAux(7, 5)
			.DedPrevOfic08 = vtDirfGlo(8, 5) + vtDirfAux(8, 5)
			.DedPrevOfic09 = vtDirfGlo(9, 5) + vtDirfAux(9, 5)
			.DedPrevOfic10 = vtDirfGlo(10, 5) + vtDirfAux(10, 5)
			.DedPrevOfic11 = vtDirfGlo(11, 5) + vtDirfAux(11, 5)
			.DedPrevOfic12 = vtDirfGlo(12, 5) + vtDirfAux(12, 5)
			.DedPrevOfic13 = vtDirfGlo(13, 5) + vtDirfAux(13, 5)
			.DedPrevOfic14 = vtDirfGlo(14, 5) + vtDirfAux(14, 5)
			.DedPensaoAl01 = vtDirfGlo(1, 6) + vtDirfAux(1, 6)
			.DedPensaoAl02 = vtDirfGlo(2, 6) + vtDirfAux(2, 6)
			.DedPensaoAl03 = vtDirfGlo(3, 6) + vtDirfAux(3, 6)
			.DedPensaoAl04 = vtDirfGlo(4, 6) + vtDirfAux(4, 6)
			.DedPensaoAl05 = vtDirfGlo(5, 6) + vtDirfAux(5, 6)
			.DedPensaoAl06 = vtDirfGlo(6, 6) + vtDirfAux(6, 6)
			.DedPensaoAl07 = vtDirfGlo(7, 6) + vtDirfAux(7, 6)
			.DedPensaoAl08 = vtDirfGlo(8, 6) + vtDirfAux(8, 6)
			.DedPensaoAl09 = vtDirfGlo(9, 6) + vtDirfAux(9, 6)
			.DedPensaoAl10 = vtDirfGlo(10, 6) + vtDirfAux(10, 6)
			.DedPensaoAl11 = vtDirfGlo(11, 6) + vtDirfAux(11, 6)
			.DedPensaoAl12 = vtDirfGlo(12, 6) + vtDirfAux(12, 6)
			.DedPensaoAl13 = vtDirfGlo(13, 6) + vtDirfAux(13, 6)
			.DedPensaoAl14 = vtDirfGlo(14, 6) + vtDirfAux(14, 6)
			.DedPrevPriv01 = vtDirfGlo(1, 7) + vtDirfAux(1, 7)
			.DedPrevPriv02 = vtDirfGlo(2, 7) + vtDirfAux(2, 7)
			.DedPrevPriv03 = vtDirfGlo(3, 7) + vtDirfAux(3, 7)
			.DedPrevPriv04 = vtDirfGlo(4, 7) + vtDirfAux(4, 7)
			.DedPrevPriv05 = vtDirfGlo(5, 7) + vtDirfAux(5, 7)
			.DedPrevPriv06 = vtDirfGlo(6, 7) + vtDirfAux(6, 7)
			.DedPrevPriv07 = vtDirfGlo(7, 7) + vtDirfAux(7, 7)
			.DedPrevPriv08 = vtDirfGlo(8, 7) + vtDirfAux(8, 7)
			.DedPrevPriv09 = vtDirfGlo(9, 7) + vtDirfAux(9, 7)
			.DedPrevPriv10 = vtDirfGlo(10, 7) + vtDirfAux(10, 7)
			.DedPrevPriv11 = vtDirfGlo(11, 7) + vtDirfAux(11, 7)
			.DedPrevPriv12 = vtDirfGlo(12, 7) + vtDirfAux(12, 7)
			.DedPrevPriv13 = vtDirfGlo(13, 7) + vtDirfAux(13, 7)
			.DedPrevPriv14 = vtDirfGlo(14, 7) + vtDirfAux(14, 7)
			
			Dim iRetAux As Short = .BuscaChave()
			.Salva(1)
		End With
		
		' This is reached only when every step above, including Salva(1), ran without raising an
		' error.
		fGravaRegDirf = True
		Exit Function
		
TrataErro: 
		' The message shows oDrf.NroFilial and oDrf.NroMatrExterno as they stand when the error
		' occurs. A failure after Exclui(1) arrives here with the old record already removed and
		' the new one not yet written.
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & CStr(oDrf.NroFilial) & " Matr.: " & CStr(oDrf.NroMatrExterno))
		fGravaRegDirf = False
	End Function
	
	''' <summary>
	''' Checking chkGlobal while chkProcUnif is checked shows message 561 and clears chkGlobal
	''' again. If setting Value raises Click once more, the outer test is false on that pass, so
	''' nothing repeats.
	''' </summary>
	Private Sub chkGlobal_Click() Handles chkGlobal.Click
		If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
			If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
				CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
				chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked
			End If
		End If
	End Sub
	
	''' <summary>
	''' This mirrors chkGlobal_Click. The box just clicked is the one cleared, so whichever option
	''' was checked first stays checked.
	''' </summary>
	Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
			If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
				CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
				chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked
			End If
		End If
	End Sub
	
	''' <summary>
	''' Unchecking chkSubDD clears and disables chkLimDed. Checking it again only re-enables
	''' chkLimDed and leaves it unchecked.
	''' </summary>
	Private Sub chkSubDD_Click() Handles chkSubDD.Click
		If chkSubDD.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked
			chkLimDed.Enabled = False
		Else
			chkLimDed.Enabled = True
		End If
	End Sub
End Class
