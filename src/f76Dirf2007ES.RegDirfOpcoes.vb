' Combines a beneficiary's newly computed DIRF amounts with any amounts already stored for the
' same key, and keeps some option checkboxes on the form consistent with each other. fGravaRegDirf
' uses oDrf in two steps. First it looks up the row for company, branch, retention code and
' identification, copies its seven groups of 14 values into vtDirfAux, and calls Exclui(1). Then
' it refills oDrf from vtDirfGlo plus vtDirfAux and saves. The function relies on form-level state
' set before the call: oDrf, the *Ant key fields and both arrays. The click handlers stop
' chkGlobal and chkProcUnif from both being checked, and make chkLimDed depend on chkSubDD.
Imports VBLibrary
Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Dirf2007ES
	Inherits VB6Form
	
	''' <summary>
	''' Returns True when both the read step and the write step finish. Any runtime error sends
	''' control to TrataErro, which returns False. Nothing here reverses a step that already ran,
	''' such as Exclui(1).
	''' </summary>
	Function fGravaRegDirf(pTpPess As Short) As Boolean
		
		On Error GoTo TrataErro
	
        ' Loop counter for adding up the 13 chosen dependant-deduction values.
        Dim wcntL As Short
        ' Running total that becomes DedDp14.
        Dim wAux As Double
		
		With oDrf
			.CodEmpresa = sCodEmp
			.NroFilial = filialAnt
			.CodRetencao = codRetAnt
			' When pTpPess is 1, the lookup key gets the prefix "000" (identifAnt "123" becomes
			' "000123"). The same rule is applied again before writing, so the key that is read
			' matches the key that is written.
			If pTpPess = 1 Then 
				.Identificacao = "000" & identifAnt
			Else
				.Identificacao = identifAnt
			End If
			' MontaSet is called with TotalSet cleared. The code below treats Retorno = 0 as
			' meaning a stored row was found for the key.
			.TotalSet = False 
			Call .MontaSet()
			If .Retorno = 0 Then 
				' vtDirfAux uses its first index (1 to 14) for the value slot. Its second index (1
				' to 7) selects the group, in this order: Rend, Ded, IR, DedDp, DedPrevOfic,
				' DedPensaoAl, DedPrevPriv. The array is only refreshed when a row was found; if
				' not, it keeps whatever it held before and that is what gets added below.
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
				
				' FechaSetDirf and Exclui(1) run only after every stored value has been copied
				' into vtDirfAux, so the old amounts survive the call to Exclui(1).
				Call .FechaSetDirf()
				Call .Exclui(1)
			End If
			
			' The key is set again, together with TipoPessoa and the beneficiary's descriptive
			' fields, because oDrf is now being filled for the record that will be written.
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
			
			' The income source depends on chkExigSusp. When it is unchecked, vtDirfGlo column 1
			' is used; when checked, column 11 is used. The stored part always comes from
			' vtDirfAux column 1. Example: vtDirfGlo(3, 1) = 1000 and vtDirfAux(3, 1) = 250 give
			' Rend03 = 1250 when unchecked.
			If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then 
				.Rend01 = CDbl(vtDirfGlo(1, 1) + vtDirfAux(1, 1))
				.Rend02 = CDbl(vtDirfGlo(2, 1) + vtDirfAux(2, 1))
				.Rend03 = CDbl(vtDirfGlo(3, 1) + vtDirfAux(3, 1))
				.Rend04 = CDbl(vtDirfGlo(4, 1) + vtDirfAux(4, 1))
				.Rend05 = CDbl(vtDirfGlo(5, 1) + vtDirfAux(5, 1))
				.Rend06 = CDbl(vtDirfGlo(6, 1) + vtDirfAux(6, 1))
				.Rend07 = CDbl(vtDirfGlo(7, 1) + vtDirfAux(7, 1))
				.Rend08 = CDbl(vtDirfGlo(8, 1) + vtDirfAux(8, 1))
				.Rend09 = CDbl(vtDirfGlo(9, 1) + vtDirfAux(9, 1))
				.Rend10 = CDbl(vtDirfGlo(10, 1) + vtDirfAux(10, 1))
				.Rend11 = CDbl(vtDirfGlo(11, 1) + vtDirfAux(11, 1))
				.Rend12 = CDbl(vtDirfGlo(12, 1) + vtDirfAux(12, 1))
				.Rend13 = CDbl(vtDirfGlo(13, 1) + vtDirfAux(13, 1))
				.Rend14 = CDbl(vtDirfGlo(14, 1) + vtDirfAux(14, 1))
            Else
                ' Checked case: the income comes from vtDirfGlo column 11, still added to the
                ' stored vtDirfAux column 1.
                .Rend01 = CDbl(vtDirfGlo(1, 11) + vtDirfAux(1, 1))
                .Rend02 = CDbl(vtDirfGlo(2, 11) + vtDirfAux(2, 1))
                .Rend03 = CDbl(vtDirfGlo(3, 11) + vtDirfAux(3, 1))
                .Rend04 = CDbl(vtDirfGlo(4, 11) + vtDirfAux(4, 1))
                .Rend05 = CDbl(vtDirfGlo(5, 11) + vtDirfAux(5, 1))
                .Rend06 = CDbl(vtDirfGlo(6, 11) + vtDirfAux(6, 1))
                .Rend07 = CDbl(vtDirfGlo(7, 11) + vtDirfAux(7, 1))
                .Rend08 = CDbl(vtDirfGlo(8, 11) + vtDirfAux(8, 1))
                .Rend09 = CDbl(vtDirfGlo(9, 11) + vtDirfAux(9, 1))
                .Rend10 = CDbl(vtDirfGlo(10, 11) + vtDirfAux(10, 1))
                .Rend11 = CDbl(vtDirfGlo(11, 11) + vtDirfAux(11, 1))
                .Rend12 = CDbl(vtDirfGlo(12, 11) + vtDirfAux(12, 1))
                .Rend13 = CDbl(vtDirfGlo(13, 11) + vtDirfAux(13, 1))
                .Rend14 = CDbl(vtDirfGlo(14, 11) + vtDirfAux(14, 1))
			End If
			
            ' Ded, IR, DedPrevOfic and DedPrevPriv are added up from the same columns whatever
            ' chkExigSusp holds. Only Rend, DedDp and DedPensaoAl switch to another vtDirfGlo
            ' column.
            .Ded01 = CDbl(vtDirfGlo(1, 2) + vtDirfAux(1, 2))
            .Ded02 = CDbl(vtDirfGlo(2, 2) + vtDirfAux(2, 2))
            .Ded03 = CDbl(vtDirfGlo(3, 2) + vtDirfAux(3, 2))
            .Ded04 = CDbl(vtDirfGlo(4, 2) + vtDirfAux(4, 2))
            .Ded05 = CDbl(vtDirfGlo(5, 2) + vtDirfAux(5, 2))
            .Ded06 = CDbl(vtDirfGlo(6, 2) + vtDirfAux(6, 2))
            .Ded07 = CDbl(vtDirfGlo(7, 2) + vtDirfAux(7, 2))
            .Ded08 = CDbl(vtDirfGlo(8, 2) + vtDirfAux(8, 2))
            .Ded09 = CDbl(vtDirfGlo(9, 2) + vtDirfAux(9, 2))
            .Ded10 = CDbl(vtDirfGlo(10, 2) + vtDirfAux(10, 2))
            .Ded11 = CDbl(vtDirfGlo(11, 2) + vtDirfAux(11, 2))
            .Ded12 = CDbl(vtDirfGlo(12, 2) + vtDirfAux(12, 2))
            .Ded13 = CDbl(vtDirfGlo(13, 2) + vtDirfAux(13, 2))
            .Ded14 = CDbl(vtDirfGlo(14, 2) + vtDirfAux(14, 2))
            
            .IR01 = CDbl(vtDirfGlo(1, 3) + vtDirfAux(1, 3))
            .IR02 = CDbl(vtDirfGlo(2, 3) + vtDirfAux(2, 3))
            .IR03 = CDbl(vtDirfGlo(3, 3) + vtDirfAux(3, 3))
            .IR04 = CDbl(vtDirfGlo(4, 3) + vtDirfAux(4, 3))
            .IR05 = CDbl(vtDirfGlo(5, 3) + vtDirfAux(5, 3))
            .IR06 = CDbl(vtDirfGlo(6, 3) + vtDirfAux(6, 3))
            .IR07 = CDbl(vtDirfGlo(7, 3) + vtDirfAux(7, 3))
            .IR08 = CDbl(vtDirfGlo(8, 3) + vtDirfAux(8, 3))
            .IR09 = CDbl(vtDirfGlo(9, 3) + vtDirfAux(9, 3))
            .IR10 = CDbl(vtDirfGlo(10, 3) + vtDirfAux(10, 3))
            .IR11 = CDbl(vtDirfGlo(11, 3) + vtDirfAux(11, 3))
            .IR12 = CDbl(vtDirfGlo(12, 3) + vtDirfAux(12, 3))
            .IR13 = CDbl(vtDirfGlo(13, 3) + vtDirfAux(13, 3))
            .IR14 = CDbl(vtDirfGlo(14, 3) + vtDirfAux(14, 3))
			
			' Dependant deductions are not added together like the other groups. For each slot,
			' the new value is used when it is non-zero, and the stored value only fills in a
			' zero. Example: vtDirfGlo(2, 4) = 200 and vtDirfAux(2, 4) = 150 give DedDp02 = 200.
			' vtDirfGlo(1, 4) = 0 and vtDirfAux(1, 4) = 150 give DedDp01 = 150.
			If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then 
				.DedDp01 = CDbl(IIf(vtDirfGlo(1, 4) <> 0, vtDirfGlo(1, 4), vtDirfAux(1, 4)))
				.DedDp02 = CDbl(IIf(vtDirfGlo(2, 4) <> 0, vtDirfGlo(2, 4), vtDirfAux(2, 4)))
				.DedDp03 = CDbl(IIf(vtDirfGlo(3, 4) <> 0, vtDirfGlo(3, 4), vtDirfAux(3, 4)))
				.DedDp04 = CDbl(IIf(vtDirfGlo(4, 4) <> 0, vtDirfGlo(4, 4), vtDirfAux(4, 4)))
				.DedDp05 = CDbl(IIf(vtDirfGlo(5, 4) <> 0, vtDirfGlo(5, 4), vtDirfAux(5, 4)))
				.DedDp06 = CDbl(IIf(vtDirfGlo(6, 4) <> 0, vtDirfGlo(6, 4), vtDirfAux(6, 4)))
				.DedDp07 = CDbl(IIf(vtDirfGlo(7, 4) <> 0, vtDirfGlo(7, 4), vtDirfAux(7, 4)))
				.DedDp08 = CDbl(IIf(vtDirfGlo(8, 4) <> 0, vtDirfGlo(8, 4), vtDirfAux(8, 4)))
				.DedDp09 = CDbl(IIf(vtDirfGlo(9, 4) <> 0, vtDirfGlo(9, 4), vtDirfAux(9, 4)))
				.DedDp10 = CDbl(IIf(vtDirfGlo(10, 4) <> 0, vtDirfGlo(10, 4), vtDirfAux(10, 4)))
				.DedDp11 = CDbl(IIf(vtDirfGlo(11, 4) <> 0, vtDirfGlo(11, 4), vtDirfAux(11, 4)))
				.DedDp12 = CDbl(IIf(vtDirfGlo(12, 4) <> 0, vtDirfGlo(12, 4), vtDirfAux(12, 4)))
				.DedDp13 = CDbl(IIf(vtDirfGlo(13, 4) <> 0, vtDirfGlo(13, 4), vtDirfAux(13, 4)))
				
				' DedDp14 is not taken from either array. It is rebuilt as the sum of the 13
				' values chosen by the same non-zero rule, so slot 14 of column 4 is never read.
				' Example: if every slot picks 100, DedDp14 = 1300.
				wAux = 0
				
				For wcntL = 1 To 13
					
					wAux = wAux + CDbl(IIf(vtDirfGlo(wcntL, 4) <> 0, vtDirfGlo(wcntL, 4), vtDirfAux(wcntL, 4)))
				Next 
				.DedDp14 = wAux
			Else
				' Checked case: the same fill-in rule, but with vtDirfGlo column 14 compared
				' against vtDirfAux column 4.
				.DedDp01 = CDbl(IIf(vtDirfGlo(1, 14) <> 0, vtDirfGlo(1, 14), vtDirfAux(1, 4)))
				.DedDp02 = CDbl(IIf(vtDirfGlo(2, 14) <> 0, vtDirfGlo(2, 14), vtDirfAux(2, 4)))
				.DedDp03 = CDbl(IIf(vtDirfGlo(3, 14) <> 0, vtDirfGlo(3, 14), vtDirfAux(3, 4)))
				.DedDp04 = CDbl(IIf(vtDirfGlo(4, 14) <> 0, vtDirfGlo(4, 14), vtDirfAux(4, 4)))
				.DedDp05 = CDbl(IIf(vtDirfGlo(5, 14) <> 0, vtDirfGlo(5, 14), vtDirfAux(5, 4)))
				.DedDp06 = CDbl(IIf(vtDirfGlo(6, 14) <> 0, vtDirfGlo(6, 14), vtDirfAux(6, 4)))
				.DedDp07 = CDbl(IIf(vtDirfGlo(7, 14) <> 0, vtDirfGlo(7, 14), vtDirfAux(7, 4)))
				.DedDp08 = CDbl(IIf(vtDirfGlo(8, 14) <> 0, vtDirfGlo(8, 14), vtDirfAux(8, 4)))
				.DedDp09 = CDbl(IIf(vtDirfGlo(9, 14) <> 0, vtDirfGlo(9, 14), vtDirfAux(9, 4)))
				.DedDp10 = CDbl(IIf(vtDirfGlo(10, 14) <> 0, vtDirfGlo(10, 14), vtDirfAux(10, 4)))
				.DedDp11 = CDbl(IIf(vtDirfGlo(11, 14) <> 0, vtDirfGlo(11, 14), vtDirfAux(11, 4)))
				.DedDp12 = CDbl(IIf(vtDirfGlo(12, 14) <> 0, vtDirfGlo(12, 14), vtDirfAux(12, 4)))
				.DedDp13 = CDbl(IIf(vtDirfGlo(13, 14) <> 0, vtDirfGlo(13, 14), vtDirfAux(13, 4)))
				
				' The total is rebuilt from the column-14 choices in the same way, so it always
				' agrees with DedDp01 to DedDp13 as written just above.
				wAux = 0
				
				For wcntL = 1 To 13
					
					wAux = wAux + CDbl(IIf(vtDirfGlo(wcntL, 14) <> 0, vtDirfGlo(wcntL, 14), vtDirfAux(wcntL, 4)))
				Next 
				.DedDp14 = wAux
			End If
			
			' The official pension deduction is added up across all 14 slots, including slot 14
			' taken directly from the arrays.
			.DedPrevOfic01 = CDbl(vtDirfGlo(1, 5) + vtDirfAux(1, 5))
			.DedPrevOfic02 = CDbl(vtDirfGlo(2, 5) + vtDirfAux(2, 5))
			.DedPrevOfic03 = CDbl(vtDirfGlo(3, 5) + vtDirfAux(3, 5))
			.DedPrevOfic04 = CDbl(vtDirfGlo(4, 5) + vtDirfAux(4, 5))
			.DedPrevOfic05 = CDbl(vtDirfGlo(5, 5) + vtDirfAux(5, 5))
			.DedPrevOfic06 = CDbl(vtDirfGlo(6, 5) + vtDirfAux(6, 5))
			.DedPrevOfic07 = CDbl(vtDirfGlo(7, 5) + vtDirfAux(7, 5))
			.DedPrevOfic08 = CDbl(vtDirfGlo(8, 5) + vtDirfAux(8, 5))
			.DedPrevOfic09 = CDbl(vtDirfGlo(9, 5) + vtDirfAux(9, 5))
			.DedPrevOfic10 = CDbl(vtDirfGlo(10, 5) + vtDirfAux(10, 5))
			.DedPrevOfic11 = CDbl(vtDirfGlo(11, 5) + vtDirfAux(11, 5))
			.DedPrevOfic12 = CDbl(vtDirfGlo(12, 5) + vtDirfAux(12, 5))
			.DedPrevOfic13 = CDbl(vtDirfGlo(13, 5) + vtDirfAux(13, 5))
			.DedPrevOfic14 = CDbl(vtDirfGlo(14, 5) + vtDirfAux(14, 5))
			
			' The alimony source column depends on chkExigSusp. It is column 6 of vtDirfGlo when
			' unchecked and column 16 when checked, and it is always added to vtDirfAux column 6.
			If chkExigSusp.Value = VBRUN.CheckBoxConstants.vbUnchecked Then 
				.DedPensaoAl01 = CDbl(vtDirfGlo(1, 6) + vtDirfAux(1, 6))
				.DedPensaoAl02 = CDbl(vtDirfGlo(2, 6) + vtDirfAux(2, 6))
				.DedPensaoAl03 = CDbl(vtDirfGlo(3, 6) + vtDirfAux(3, 6))
				.DedPensaoAl04 = CDbl(vtDirfGlo(4, 6) + vtDirfAux(4, 6))
				.DedPensaoAl05 = CDbl(vtDirfGlo(5, 6) + vtDirfAux(5, 6))
				.DedPensaoAl06 = CDbl(vtDirfGlo(6, 6) + vtDirfAux(6, 6))
				.DedPensaoAl07 = CDbl(vtDirfGlo(7, 6) + vtDirfAux(7, 6))
				.DedPensaoAl08 = CDbl(vtDirfGlo(8, 6) + vtDirfAux(8, 6))
				.DedPensaoAl09 = CDbl(vtDirfGlo(9, 6) + vtDirfAux(9, 6))
				.DedPensaoAl10 = CDbl(vtDirfGlo(10, 6) + vtDirfAux(10, 6))
				.DedPensaoAl11 = CDbl(vtDirfGlo(11, 6) + vtDirfAux(11, 6))
				.DedPensaoAl12 = CDbl(vtDirfGlo(12, 6) + vtDirfAux(12, 6))
				.DedPensaoAl13 = CDbl(vtDirfGlo(13, 6) + vtDirfAux(13, 6))
				.DedPensaoAl14 = CDbl(vtDirfGlo(14, 6) + vtDirfAux(14, 6))
			Else
				.DedPensaoAl01 = CDbl(vtDirfGlo(1, 16) + vtDirfAux(1, 6))
				.DedPensaoAl02 = CDbl(vtDirfGlo(2, 16) + vtDirfAux(2, 6))
				.DedPensaoAl03 = CDbl(vtDirfGlo(3, 16) + vtDirfAux(3, 6))
				.DedPensaoAl04 = CDbl(vtDirfGlo(4, 16) + vtDirfAux(4, 6))
				.DedPensaoAl05 = CDbl(vtDirfGlo(5, 16) + vtDirfAux(5, 6))
				.DedPensaoAl06 = CDbl(vtDirfGlo(6, 16) + vtDirfAux(6, 6))
				.DedPensaoAl07 = CDbl(vtDirfGlo(7, 16) + vtDirfAux(7, 6))
				.DedPensaoAl08 = CDbl(vtDirfGlo(8, 16) + vtDirfAux(8, 6))
				.DedPensaoAl09 = CDbl(vtDirfGlo(9, 16) + vtDirfAux(9, 6))
				.DedPensaoAl10 = CDbl(vtDirfGlo(10, 16) + vtDirfAux(10, 6))
				.DedPensaoAl11 = CDbl(vtDirfGlo(11, 16) + vtDirfAux(11, 6))
				.DedPensaoAl12 = CDbl(vtDirfGlo(12, 16) + vtDirfAux(12, 6))
				.DedPensaoAl13 = CDbl(vtDirfGlo(13, 16) + vtDirfAux(13, 6))
				.DedPensaoAl14 = CDbl(vtDirfGlo(14, 16) + vtDirfAux(14, 6))
			End If
			
			' The private pension deduction is always the sum of column 7 from both arrays.
			.DedPrevPriv01 = CDbl(vtDirfGlo(1, 7) + vtDirfAux(1, 7))
			.DedPrevPriv02 = CDbl(vtDirfGlo(2, 7) + vtDirfAux(2, 7))
			.DedPrevPriv03 = CDbl(vtDirfGlo(3, 7) + vtDirfAux(3, 7))
			.DedPrevPriv04 = CDbl(vtDirfGlo(4, 7) + vtDirfAux(4, 7))
			.DedPrevPriv05 = CDbl(vtDirfGlo(5, 7) + vtDirfAux(5, 7))
			.DedPrevPriv06 = CDbl(vtDirfGlo(6, 7) + vtDirfAux(6, 7))
			.DedPrevPriv07 = CDbl(vtDirfGlo(7, 7) + vtDirfAux(7, 7))
			.DedPrevPriv08 = CDbl(vtDirfGlo(8, 7) + vtDirfAux(8, 7))
			.DedPrevPriv09 = CDbl(vtDirfGlo(9, 7) + vtDirfAux(9, 7))
			.DedPrevPriv10 = CDbl(vtDirfGlo(10, 7) + vtDirfAux(10, 7))
			.DedPrevPriv11 = CDbl(vtDirfGlo(11, 7) + vtDirfAux(11, 7))
			.DedPrevPriv12 = CDbl(vtDirfGlo(12, 7) + vtDirfAux(12, 7))
			.DedPrevPriv13 = CDbl(vtDirfGlo(13, 7) + vtDirfAux(13, 7))
			.DedPrevPriv14 = CDbl(vtDirfGlo(14, 7) + vtDirfAux(14, 7))
			
			' Salva(1) inserts, so it runs only when BuscaChave finds no row for the key.
			If Not .BuscaChave() Then
                Call .Salva(1)
			End If
		End With
		
		' Reached only when no error happened in either step.
		fGravaRegDirf = True
		
		Exit Function
		
TrataErro: 
		' The message shows the branch and registration number held in oDrf when the error
		' happened. These come from the key fields and matrExtAnt assigned in the second step, or
		' from earlier values if the error came before those assignments.
		Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da DIRF - Filial: " & oDrf.NroFilial & " Matr.: " & oDrf.NroMatrExterno)
		fGravaRegDirf = False
		Exit Function
	End Function
    ''' <summary>
    ''' Stops chkGlobal and chkProcUnif from being checked at the same time. Checking chkGlobal
    ''' while chkProcUnif is checked shows message 561 and unchecks chkGlobal again, so the earlier
    ''' choice stays in place.
    ''' </summary>
    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked And chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            Call oErr.CR_Msg(561, vbCritical, "Crítica")
            chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub
    ''' <summary>
    ''' The same rule seen from the other checkbox: the box just clicked is the one that gets
    ''' unchecked, and chkGlobal stays as it was.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked And chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            Call oErr.CR_Msg(561, vbCritical, "Crítica")
            chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub
    ''' <summary>
    ''' chkLimDed only counts while chkSubDD is checked. Unchecking chkSubDD clears chkLimDed and
    ''' locks it, so it cannot stay checked on its own.
    ''' </summary>
    Private Sub chkSubDD_Click() Handles chkSubDD.Click
        If chkSubDD.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked
            chkLimDed.Enabled = False
        Else
            ' Checking chkSubDD again only unlocks chkLimDed. Its value stays unchecked until the
            ' user sets it.
            chkLimDed.Enabled = True
        End If
    End Sub
    
End Class
