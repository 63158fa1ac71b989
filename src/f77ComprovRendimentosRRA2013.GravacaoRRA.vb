' Writes one beneficiary's income-statement records, keyed by filialAnt, cpfAnt and codPesAnt,
' through two record objects. GeraRegBenefAssMed walks vtRegBenef and, for each health-plan entry,
' fills oCRndPago's text and value, then calls GravaDespesasPlanoSaude to save it under group 998
' with a number from the shared counter iNroBenPLS. fGravaRegRRA loads every stored RRA row for
' code 1889 into auxiliary arrays and calls Exclui on each. It then writes slots 0 to 9 back,
' merging those loaded values with vtCprRRA and vtCprGlo. Both writers pick the central branch the
' same way.
Imports VBLibrary

Partial Friend Class f77ComprovRendimentosRRA2013
	Inherits VB6Form

	''' <summary>
	''' Index 0 of vtRegBenef is skipped. Returns 0 when every entry is handled or the loop does not
	''' run; otherwise it stops at the first negative result and returns it, and entries already
	''' saved remain.
	''' </summary>
	Private Function GeraRegBenefAssMed(ByRef nroOC As Short, ByRef iFilialCentral As String) As Short
		Dim LoopControl As Integer
		Dim iRet As Short

		iRet = 0

		For LoopControl = 1 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
			oCRndPago.NomeBenef = nomeAnt

			' The combined provider and beneficiary text is checked later, and text over 120
			' characters aborts the save.
			oCRndPago.NomeSubGrupo = vtRegBenef(LoopControl).PrestadorNome & "  CNPJ: " & VB6Methods.Format6(vtRegBenef(LoopControl).PrestadorCNPJ, "00\.000\.###\/####\-##", 0, 0)
			oCRndPago.NomeSubGrupo = oCRndPago.NomeSubGrupo & "   " & vtRegBenef(LoopControl).Nome & "  CPF: " & VB6Methods.Format6(vtRegBenef(LoopControl).CPF, "000\.###\.###\-##", 0, 0)

			oCRndPago.VALOR = vtRegBenef(LoopControl).Valor

			' iNroBenPLS keeps counting across calls, so each entry gets a new number. nroOC is
			' overwritten here, so the increment inside GravaDespesasPlanoSaude reaches the caller
			' only after the last entry.
			iNroBenPLS = iNroBenPLS + 1
			nroOC = iNroBenPLS

			iRet = GravaDespesasPlanoSaude(nroOC, iFilialCentral)
			If iRet < 0 Then
				GeraRegBenefAssMed = iRet
				Exit Function
			End If
		Next

		GeraRegBenefAssMed = iRet
	End Function
	''' <summary>
	''' nroOC serves as both subgroup code and sequence number. If MontaSet on the key does not give
	''' Retorno 1, nothing is written and 0 is still returned. It returns -1 on overlong text or a
	''' failed Salva.
	''' </summary>
	Private Function GravaDespesasPlanoSaude(ByRef nroOC As Short, ByRef iFilialCentral As String) As Short

		With oCRndPago
			.CodEmpresa = sCodEmp
			.NroFilial = filialAnt
			.CodRetencao = codRetAnt
			.CPF = cpfAnt
			.CodGrupo = 998
			.CodSubGrupo = nroOC
			.MontaSet()
			If .Retorno = 1 Then
				' The key is set again after MontaSet, together with the remaining fields, before
				' Salva.
				.CodEmpresa = sCodEmp
				.NroFilial = filialAnt
				.CodRetencao = codRetAnt
				.CPF = cpfAnt
				.CodPessoa = codPesAnt
				.CodGrupo = 998
				.CodCampo = 998
				.CPFDepend = ""
				.DedDep = 1
				.CodSubGrupo = nroOC

				.NroSeqSGrupo = nroOC

				' Option 0 uses the own branch and option 1 uses the number in cbFilialC.
				' Otherwise CR77Lib is queried with argument 14, falling back to the own branch
				' when the answer is not numeric.
				If opIdFilial(0).Value = True Then
					.NroFilialCentral = filialAnt
				ElseIf opIdFilial(1).Value = True Then
					.NroFilialCentral = Val(cbFilialC.Text)
				Else
					CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
					iFilialCentral = CR77Lib.oModObj.CR_fPesqPrFil(filialAnt, 14)
					If Not VB6Methods.IsNumeric6(iFilialCentral) Then
						.NroFilialCentral = filialAnt
					Else
						.NroFilialCentral = Val(iFilialCentral)
					End If
				End If

				If VB6Methods.Len6(.NomeSubGrupo) > 120 Then
					VB6Methods.MsgBox6(("Informação beneficiário assist.médica maior que 120 caracteres! Ajuste o nome da operadora. Texto: " & .NomeSubGrupo), MsgBoxStyle.Information, "Crítica Tamanho Campo: " & VB6Methods.Len6(.NomeSubGrupo) & " Caracteres")
					GravaDespesasPlanoSaude = -1
					Exit Function
				End If

				.Salva()

				If .Retorno <> 0 Then
					GravaDespesasPlanoSaude = -1
					Exit Function
				End If

			End If
		End With

		VB6Methods.DoEvents6()
		' Because nroOC is passed ByRef, the caller sees the next number.
		nroOC = nroOC + 1
		GravaDespesasPlanoSaude = 0

	End Function
	''' <summary>
	''' Any runtime error jumps to Proc_Erro, which reports the branch and external registration and
	''' returns False.
	''' </summary>
	Public Function fGravaRegRRA() As Boolean
		Dim LoopControl As Short
		Dim iFilialCentral As String = ""
		Dim iMesAtu As Short
		With oCRndPagoRRA
			On Error GoTo Proc_Erro
			'Zera o Vetor Auxiliar
			For LoopControl = 4 To 8 'Geral Rend Pagos
				For iMesAtu = 1 To 120
					vtCprGloAux(LoopControl, iMesAtu) = 0
				Next
			Next
			For LoopControl = 0 To 9
				vtCprRRAAux(LoopControl).CodRetencao = ""
				vtCprRRAAux(LoopControl).DeclPagador = ""
				vtCprRRAAux(LoopControl).IdTpAdv = ""
				vtCprRRAAux(LoopControl).InscrAdv = ""
				vtCprRRAAux(LoopControl).NomeAdv = ""
				vtCprRRAAux(LoopControl).NroProcesso = ""
				vtCprRRAAux(LoopControl).Natureza = ""
				vtCprRRAAux(LoopControl).Observacao = ""
			Next

			.CodEmpresa = sCodEmp
			.NroFilial = filialAnt
			.CodRetencao = "1889"
			.CPF = cpfAnt
			.TotalSet = False
			.MontaSet()
			' NrRRA picks the slot, and the seven amounts go to column offset plus NrRRA. For
			' example, NrRRA 3 stores QTMESES at 53 and DAJUD at 113. Since Exclui deletes each
			' row, its data lives only in these arrays until rewritten.
			While .Retorno = 0
				vtCprRRAAux(.NrRRA).CodRetencao = .CodRetencao
				vtCprRRAAux(.NrRRA).DeclPagador = .DeclPagador
				vtCprRRAAux(.NrRRA).IdTpAdv = .IdTpAdv
				vtCprRRAAux(.NrRRA).InscrAdv = .InscrAdv
				vtCprRRAAux(.NrRRA).NomeAdv = .NomeAdv
				vtCprRRAAux(.NrRRA).NroProcesso = .NroProcesso
				vtCprRRAAux(.NrRRA).Natureza = .Natureza
				vtCprRRAAux(.NrRRA).Observacao = .Observacao

				vtCprGloAux(8, 50 + .NrRRA) = .QTMESES
				vtCprGloAux(8, 60 + .NrRRA) = .RTRT
				vtCprGloAux(8, 70 + .NrRRA) = .RTPO
				vtCprGloAux(8, 80 + .NrRRA) = .RTPA
				vtCprGloAux(8, 90 + .NrRRA) = .RTIRF
				vtCprGloAux(8, 100 + .NrRRA) = .RIMOG
				vtCprGloAux(8, 110 + .NrRRA) = .DAJUD

				.Exclui(1)
				.LeProximo()
			End While

			Dim bNovo As Boolean
			bNovo = True

			' bNovo stays True only if no slot has a code in either array; then slot 0 is written
			' anyway.
			For LoopControl = 0 To 9
				If (vtCprRRA(LoopControl).CodRetencao <> "") Or (vtCprRRAAux(LoopControl).CodRetencao <> "") Then
					bNovo = False
				End If
			Next

			For LoopControl = 0 To 9
				If (vtCprRRA(LoopControl).CodRetencao <> "") Or (vtCprRRAAux(LoopControl).CodRetencao <> "") Or bNovo Then
					.CodEmpresa = sCodEmp
					.NroFilial = filialAnt
					.CodRetencao = "1889"
					.CPF = cpfAnt
					.CodPessoa = codPesAnt
					.NomeBenef = nomeAnt
					.NrRRA = LoopControl
					' Loaded text wins over vtCprRRA, and an empty code falls back to 1889.
					.CodRetencao = If(Trim(vtCprRRAAux(.NrRRA).CodRetencao) <> "", vtCprRRAAux(.NrRRA).CodRetencao, vtCprRRA(.NrRRA).CodRetencao)
					If Trim(.CodRetencao) = "" Then .CodRetencao = "1889"
					.DeclPagador = If(vtCprRRAAux(.NrRRA).DeclPagador <> "", vtCprRRAAux(.NrRRA).DeclPagador, Val(vtCprRRA(.NrRRA).DeclPagador))
					.IdTpAdv = If(vtCprRRAAux(.NrRRA).IdTpAdv <> "", vtCprRRAAux(.NrRRA).IdTpAdv, Val(vtCprRRA(.NrRRA).IdTpAdv))
					.InscrAdv = If(vtCprRRAAux(.NrRRA).InscrAdv <> "", vtCprRRAAux(.NrRRA).InscrAdv, vtCprRRA(.NrRRA).InscrAdv)
					.NomeAdv = If(vtCprRRAAux(.NrRRA).NomeAdv <> "", vtCprRRAAux(.NrRRA).NomeAdv, vtCprRRA(.NrRRA).NomeAdv)
					.NroProcesso = If(vtCprRRAAux(.NrRRA).NroProcesso <> "", vtCprRRAAux(.NrRRA).NroProcesso, vtCprRRA(.NrRRA).NroProcesso)
					.Natureza = If(vtCprRRAAux(.NrRRA).Natureza <> "", vtCprRRAAux(.NrRRA).Natureza, vtCprRRA(.NrRRA).Natureza)
					.Observacao = If(vtCprRRAAux(.NrRRA).Observacao <> "", vtCprRRAAux(.NrRRA).Observacao, vtCprRRA(.NrRRA).Observacao)

					' QTMESES uses the loaded value when nonzero, while amounts are summed. For
					' example, loaded RTRT 100 plus vtCprGlo 50 writes 150.
					.QTMESES = If(vtCprGloAux(8, 50 + .NrRRA) <> 0, vtCprGloAux(8, 50 + .NrRRA), vtCprGlo(8, 50 + .NrRRA))
					.RTRT = vtCprGlo(8, 60 + .NrRRA) + vtCprGloAux(8, 60 + .NrRRA)
					.RTPO = vtCprGlo(8, 70 + .NrRRA) + vtCprGloAux(8, 70 + .NrRRA)
					.RTPA = vtCprGlo(8, 80 + .NrRRA) + vtCprGloAux(8, 80 + .NrRRA)
					.RTIRF = vtCprGlo(8, 90 + .NrRRA) + vtCprGloAux(8, 90 + .NrRRA)
					.RIMOG = vtCprGlo(8, 100 + .NrRRA) + vtCprGloAux(8, 100 + .NrRRA)
					.DAJUD = vtCprGlo(8, 110 + .NrRRA) + vtCprGloAux(8, 110 + .NrRRA)

					If opIdFilial(0).Value = True Then
						.NroFilialCentral = filialAnt
					ElseIf opIdFilial(1).Value = True Then
						.NroFilialCentral = Val(cbFilialC.Text)
					Else
						CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
						iFilialCentral = CR77Lib.oModObj.CR_fPesqPrFil(filialAnt, 14)
						If Not VB6Methods.IsNumeric6(iFilialCentral) Then
							.NroFilialCentral = filialAnt
						Else
							.NroFilialCentral = Val(iFilialCentral)
						End If
					End If

					' An existing key is updated with Salva(0), and a new key inserted with Salva(1).
					If .BuscaChave Then
						.Salva(0)
					Else
						.Salva(1)
					End If

					' Clearing bNovo limits the forced write to a single slot.
					bNovo = False
				End If
			Next
		End With

		Return True

Proc_Erro:
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação do Reg. da Compr.Rend.RRA - Filial: " & CStr(oCRndPagoRRA.NroFilial) & " Matr.: " & CStr(CR77Lib.oModObj.CR_fGetMatrExterna(oCRndPagoRRA.CodPessoa)))

		Return False

	End Function
End Class
