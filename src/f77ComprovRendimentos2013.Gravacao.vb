' Builds income-statement records for external beneficiaries and for health-plan beneficiaries,
' writing each one through the shared record object oCRndPago. fGravaCprExt sums each row's
' per-row grid vtCprRd into the per-person grid vtCprGlo while filial, retention code and CPF stay
' the same. When any of these changes, or when pPtGrv is 1, it writes one record per GRUPAMENTO
' subgroup and then seeds the grid from the new dsethea row. GeraRegBenefAssMed takes each entry
' of vtRegBenef and hands it to GravaDespesasPlanoSaude, which writes a group 998 record numbered
' by the running counter iNroBenPLS. Each function returns 0 on success and -1 on failure.
Option Strict Off
Option Explicit On

Imports VBLibrary

Partial Friend Class f77ComprovRendimentos2013
	Inherits VBLibrary.VB6Form
	'=========================================================================================
	'= PROGRAMA....: f77ComprovRendimentos2013
	'= DESCRICAO...: Geração do Comprovante de Rendimentos Pagos 2012
	'= DATA........: 29/01/2013
	'=========================================================================================

	Private Function GeraRegBenefAssMed(ByRef nroOC As Short, ByRef iFilialCentral As String) As Short
		Dim i As Short
		Dim imrStatus As Short

		imrStatus = 0

		' The loop starts at index 1, so element 0 of vtRegBenef is never written.
		For i = 1 To VB6ArrayMethods.UBound6(vtRegBenef, 1)

			' The record is filed under the person currently held in nomeAnt, not under the
			' entry's own Nome, which only goes into the subgroup text.
			oCRndPago.NomeBenef = nomeAnt
			' The masks pad with leading zeros and insert separators, e.g. CPF 12345678901 becomes
			' "123.456.789-01".
			oCRndPago.NomeSubGrupo = vtRegBenef(i).PrestadorNome & "  CNPJ: " & VB6Methods.Format6(vtRegBenef(i).PrestadorCNPJ, "00\.000\.###\/####\-##", 0, 0)
			oCRndPago.NomeSubGrupo = oCRndPago.NomeSubGrupo & "   " & vtRegBenef(i).Nome & "  CPF: " & VB6Methods.Format6(vtRegBenef(i).CPF, "000\.###\.###\-##", 0, 0)
			oCRndPago.VALOR = vtRegBenef(i).Valor

			' iNroBenPLS is not reset here, so subgroup numbers keep rising across calls.
			iNroBenPLS += 1
			nroOC = iNroBenPLS
			imrStatus = GravaDespesasPlanoSaude(nroOC, iFilialCentral)
			If imrStatus < 0 Then
				GeraRegBenefAssMed = imrStatus
				Exit Function
			End If

		Next i

		GeraRegBenefAssMed = imrStatus
		Exit Function


	End Function

	''' <summary>
	''' Writes one group 998 health-plan record from the fields the caller set on oCRndPago. It
	''' saves only when MontaSet reports Retorno = 1 and otherwise returns 0 without writing.
	''' </summary>
	Private Function GravaDespesasPlanoSaude(ByRef nroOC As Short, ByRef iFilialCentral As String) As Short
		Dim oCRndPagoAss As oCompRendPagos
		oCRndPagoAss = oCRndPago
		With oCRndPagoAss
			.CodEmpresa = sCodEmp
			.NroFilial = filialAnt
			.CodRetencao = codRetAnt
			.CPF = cpfAnt
			.CodGrupo = 998
			.CodSubGrupo = nroOC

			.MontaSet()

			' fGravaCprExt treats Retorno = 0 from MontaSet as an existing record, so this branch
			' runs only in the other case.
			If .Retorno = 1 Then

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

				' The central filial is the paying filial (option 0), the combo-box choice (option
				' 1), or a CR_fPesqPrFil lookup. When that lookup gives a non-numeric result, the
				' paying filial is used instead.
				If opIdFilial(0).Value = True Then
					.NroFilialCentral = filialAnt
				ElseIf opIdFilial(1).Value = True Then
					.NroFilialCentral = Val(cbFilialC.Text)
				Else
					oModObj.CR_CodEmpresa = sCodEmp
					' The lookup result is written back through the ByRef iFilialCentral, so the
					' caller sees it.
					iFilialCentral = oModObj.CR_fPesqPrFil(filialAnt, 14)
					If Not VB6Methods.IsNumeric6(iFilialCentral) Then
						.NroFilialCentral = filialAnt
					Else
						.NroFilialCentral = Val(iFilialCentral)
					End If
				End If

				' Text over 120 characters stops the whole loop with -1 before anything is saved.
				If VB6Methods.Len6(.NomeSubGrupo) > 120 Then
					VB6Methods.MsgBox6("Informação beneficiário assist.médica maior que 120 caracteres! Ajuste o nome da operadora. Texto: " & .NomeSubGrupo, MsgBoxStyle.Information, "Crítica Tamanho Campo: " & VB6Methods.Len6(.NomeSubGrupo) & " Caracteres")
					GravaDespesasPlanoSaude = -1
					Exit Function
				End If

				.Salva()

				' Any non-zero Retorno after Salva counts as a failure.
				If .Retorno Then
					GravaDespesasPlanoSaude = -1
					Exit Function
				End If
			End If
		End With
		oCRndPagoAss = Nothing

		VB6Methods.DoEvents6()
		' Because the caller resets nroOC from iNroBenPLS on every pass, this increment reaches
		' the caller only after the last entry.
		nroOC = ((nroOC + 1))

		GravaDespesasPlanoSaude = 0

	End Function

	''' <summary>
	''' With pPtGrv = 0 it processes the current dsethea row. It either merges the row into the same
	''' person or flushes the previous person and starts a new one; pPtGrv = 1 only flushes.
	''' </summary>
	Private Function fGravaCprExt(ByRef pPtGrv As Short) As Short
		On Error GoTo TrataErro

		Dim vrStatus, vPosKeys As Short
		Dim linha, coluna As Short
		Dim vrTipoRendimento As Short
		Dim sql As String
		Dim sFilCtr As String

		' Quando é mudança de pessoa, verifica se inclue os dados na mesma pessoa
		' deslocando os dados conforme a pessoa
		If pPtGrv = 0 Then
			If Not IsDBNull(dsethea.Fields("behCPF").Value) Then
				cpfAtu = IIf(Trim(dsethea.Fields("behCPF").Value) = "", "", dsethea.Fields("behCPF").Value)
			Else
				cpfAtu = ""
			End If
			' Checking the unification box merges rows from different filiais, provided the
			' retention code and CPF match.
			If (dsethea.Fields("behNroFilial").Value = filialAnt) Or (chkUnifCompr.Value = 1) Then
				If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
					If cpfAtu = cpfAnt Then
						For linha = 4 To 7
							For coluna = 1 To 40
								vtCprGlo(linha, coluna) = vtCprGlo(linha, coluna) + vtCprRd(linha, coluna)
							Next coluna
						Next linha

						' Código adicionado em 14/03/2005 - Início
						If (chkSubDD.Value = 1) And (CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004) And (txCdRetIR.Text = "0561") Then
							If iMesBE >= 8 And iMesBE <= 12 Then
								If vtCprRd(4, 1) > 0 And RendSal > 0 Then
									' The month markers keep each reduction to once per month per
									' person.
									If iMesBE <> mesAntSalDD Then
										If (RendSal < 100) And (chkLimDed.Value = 1) Then
											vRedExt = RendSal
										Else
											vRedExt = 100
										End If
										vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
										vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
										mesAntSalDD = iMesBE
									End If
								End If
								If vtCprRd(4, 1) > 0 And RendFer > 0 Then
									If iMesBE <> mesAntFerDD Then
										If (RendFer < 100) And (chkLimDed.Value = 1) Then
											vRedExt = RendFer
										Else
											vRedExt = 100
										End If
										vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
										vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
										mesAntFerDD = iMesBE
									End If
								End If
								If vtCprRd(4, 1) > 0 And RendPL > 0 Then
									If iMesBE <> mesAntPLDD Then
										If (RendPL < 100) And (chkLimDed.Value = 1) Then
											vRedExt = RendPL
										Else
											vRedExt = 100
										End If
										vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
										vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
										mesAntPLDD = iMesBE
									End If
								End If
							End If
						End If
						' The deduction total goes into (4,5) only once per month, tracked by
						' mesAnt.
						If vtCprRd(4, 1) > 0 And vlTotDed <> 0 Then
							If iMesBE <> mesAnt Then
								vtCprGlo(4, 5) = vtCprGlo(4, 5) + vlTotDed
								mesAnt = iMesBE
							End If
						End If
						' The dependent amounts are kept aside, subtracted from row 6 and 7 before
						' writing, and stored as DedDep of subgroups 601 and 702.
						If vtCprRd(6, 1) > 0 And vlTotDed <> 0 Then
							vlDepend = vlTotDed
						End If
						If vtCprRd(7, 2) > 0 And vlTotDedPL <> 0 Then
							vlDependPL = vlTotDedPL
						End If
						If (chkSubDD.Value = 1) And (CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004) And (txCdRetIR.Text = "0561") Then
							If iMesBE >= 8 And iMesBE <= 12 Then
								' The 13th-salary reduction happens once per person, because
								' mes13SalDD is cleared only when the CPF changes.
								If mes13SalDD = 0 Then
									If vtCprRd(6, 1) + Ded13S > 0 Then
										If (vtCprRd(6, 1) + Ded13S < 100) And (chkLimDed.Value = 1) Then vRedExt = vtCprRd(6, 1) + Ded13S Else vRedExt = 100
										vtCprGlo(6, 1) = vtCprGlo(6, 1) - vRedExt
										vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
										mes13SalDD = iMesBE
									End If
								End If
							End If
						End If
						' Código adicionado em 14/03/2005 - Final

						For linha = 4 To 7
							For coluna = 1 To 40
								vtCprRd(linha, coluna) = 0
							Next coluna
						Next linha
						vlTotDed = 0
						vlTotDedPL = 0

						RendSal = 0 : RendFer = 0 : RendPL = 0
						Ded13S = 0

						fGravaCprExt = 0

						Exit Function

					End If
				End If
			End If
		End If

		' This point is reached on a change of person or when pPtGrv = 1.
		mesAnt = 0

		If cpfAtu <> cpfAnt Then
			mesAntSalDD = 0
			mesAntFerDD = 0
			mesAntPLDD = 0

			mes13SalDD = 0
		End If

		vtCprGlo(6, 1) = vtCprGlo(6, 1) - vlDepend
		vtCprGlo(6, 3) = vtCprGlo(6, 3) - vlDependPL
		vtCprGlo(7, 2) = vtCprGlo(7, 2) - vlDependPL

		' Skips writing when the scope is not option 2, option indRet(1) is chosen and (4,6) is
		' not positive.
		If (opAbrang(2).Value = False) And (opIndRet(1).Value = True) And (vtCprGlo(4, 6) <= 0) Then   'não listar resolutivas
			GoTo Proxima
		End If

		If cpfAnt = "" Then
			GoTo Proxima
		End If

		' Without positive income in (4,1), the other amounts in row 4 are dropped.
		If vtCprGlo(4, 1) <= 0 Then
			vtCprGlo(4, 2) = 0
			vtCprGlo(4, 3) = 0
			vtCprGlo(4, 4) = 0
			vtCprGlo(4, 5) = 0
			vtCprGlo(4, 6) = 0
		End If

		Dim i_Linha, i_Coluna, i_Seq As Short
		Dim i_SgDenom As String

		i_Linha = 0 : i_Seq = 0
		' Single quotes are doubled so the company code fits in the SQL literal.
		sql = "SELECT * FROM GRUPAMENTO WHERE gsgCodEmpresa ='" & Replace(P_EmpRubrica, "'", "''") & "'"
		sql = sql & " AND gsgCodGrupo = " & vrCodGrupo
		sql = sql & " ORDER BY gsgCodSubGrupo"

		dsetgsg = HSIS.BDConexao.Execute(sql, , 0)
		Do While Not dsetgsg.EOF

			' Only subgroups 401 to 799 map into the grid, and grupamento 999 is excluded.
			If (dsetgsg.Fields("gsgCodSubGrupo").Value > 400) And (dsetgsg.Fields("gsgCodSubGrupo").Value < 800) Then
				If Trim(dsetgsg.Fields("gsgCodGrupamento").Value) <> "999" Then
					' The hundreds digit is the row and the last two digits are the column, e.g.
					' 601 gives row 6, column 1.
					linha = Strings.Left(VB6Methods.Format6(dsetgsg.Fields("gsgCodSubGrupo").Value, "000", 0, 0), 1)
					coluna = Strings.Right(VB6Methods.Format6(dsetgsg.Fields("gsgCodSubGrupo").Value, "000", 0, 0), 2)

					' Negative totals are stored as zero.
					If vtCprGlo(linha, coluna) < 0 Then vtCprGlo(linha, coluna) = 0

					' Grupamento 000 is written only when its value is non-zero.
					If Trim(dsetgsg.Fields("gsgCodGrupamento").Value) <> "000" Or vtCprGlo(linha, coluna) <> 0 Then
						' The sequence number restarts for each new row.
						If linha <> i_Linha Then
							i_Linha = linha
							i_Seq = 0
						End If

						Dim vlValorAnt, vlDedDepAnt As Double
						vlValorAnt = 0 : vlDedDepAnt = 0

						' An existing record is read and deleted, and its VALOR and DedDep are
						' added to the new value. For example, grid 500 with stored 300 and 50
						' gives 850.
						With oCRndPago
							.CodEmpresa = sCodEmp
							.NroFilial = filialAnt
							.CodRetencao = codRetAnt
							.CPF = cpfAnt
							.CodGrupo = vrCodGrupo
							.CodSubGrupo = dsetgsg.Fields("gsgCodSubGrupo").Value
							.MontaSet()
							If .Retorno = 0 Then
								vlValorAnt = oLib.CR_fFormataValor(.VALOR)
								vlDedDepAnt = oLib.CR_fFormataValor(.DedDep)
								.Exclui()
							End If
						End With

						With oCRndPago
							.CodEmpresa = sCodEmp
							.NroFilial = filialAnt
							.CodRetencao = codRetAnt
							.CPF = cpfAnt
							.CodPessoa = codPesAnt
							.NomeBenef = nomeAnt
							.CodGrupo = vrCodGrupo
							i_Seq = i_Seq + 1
							.CodCampo = i_Linha
							.CodSubGrupo = dsetgsg.Fields("gsgCodSubGrupo").Value
							.NomeSubGrupo = dsetgsg.Fields("gsgDenomGrupamento").Value
							.VALOR = vtCprGlo(linha, coluna) + vlValorAnt + vlDedDepAnt

							.NroSeqSGrupo = i_Seq

							' Only subgroups 601 and 702 carry a dependent deduction.
							If .CodSubGrupo = 601 Then
								.DedDep = vlDepend
							ElseIf .CodSubGrupo = 702 Then
								.DedDep = vlDependPL
							Else
								.DedDep = 0
							End If

							If opIdFilial(0).Value = True Then 'No caso de redução de ganhos o código da filial, companhia ou concessionária é o mesmo da fonte pagadora, pois esta informação não é disponível na recisão avulsa
								.NroFilialCentral = filialAnt
							ElseIf opIdFilial(1).Value = True Then
								.NroFilialCentral = Val(cbFilialC.Text)
							Else
								oModObj.CR_CodEmpresa = sCodEmp
								sFilCtr = oModObj.CR_fPesqPrFil(filialAnt, 14)
								If Not VB6Methods.IsNumeric6(sFilCtr) Then
									.NroFilialCentral = filialAnt
								Else
									.NroFilialCentral = Val(sFilCtr)
								End If
							End If

							.Salva()
							If .Retorno Then
								fGravaCprExt = -1
								Exit Function
							End If
						End With
					End If
				End If
			End If

			dsetgsg.MoveNext()
			VB6Methods.DoEvents6()
		Loop
		'Próxima
Proxima:

		' A flush call stops here and does not load a next person from dsethea.
		If pPtGrv = 1 Then Exit Function

		' The current row becomes the new person, and its keys drive the next comparison.
		filialAnt = dsethea.Fields("behNroFilial").Value
		codRetAnt = dsethea.Fields("behCodRetencao").Value
		codPesAnt = dsethea.Fields("behCodBenefExt").Value
		nomeAnt = dsethea.Fields("behNomeBenef").Value
		If IsDBNull(dsethea.Fields("behCPF").Value) Then
			cpfAnt = ""
		Else
			cpfAnt = IIf(Trim(dsethea.Fields("behCPF").Value) = "", "", dsethea.Fields("behCPF").Value)
		End If
		cpfAtu = cpfAnt

		' The grid is cleared and seeded with this row's amounts under the same 2004 and deduction
		' rules as the merge path.
		For linha = 4 To 7
			For coluna = 1 To 40
				vtCprGlo(linha, coluna) = 0
			Next coluna
		Next linha
		vlDepend = 0 : vlDependPL = 0

		For linha = 4 To 7
			For coluna = 1 To 40
				vtCprGlo(linha, coluna) = vtCprGlo(linha, coluna) + vtCprRd(linha, coluna)
			Next coluna
		Next linha

		' Código adicionado em 14/03/2005 - Início
		If (chkSubDD.Value = 1) And (CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004) And (txCdRetIR.Text = "0561") Then
			If iMesBE >= 8 And iMesBE <= 12 Then
				If vtCprRd(4, 1) > 0 And RendSal > 0 Then
					If iMesBE <> mesAntSalDD Then
						If (RendSal < 100) And (chkLimDed.Value = 1) Then
							vRedExt = RendSal
						Else
							vRedExt = 100
						End If
						vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
						vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
						mesAntSalDD = iMesBE
					End If
				End If
				If vtCprRd(4, 1) > 0 And RendFer > 0 Then
					If iMesBE <> mesAntFerDD Then
						If (RendFer < 100) And (chkLimDed.Value = 1) Then
							vRedExt = RendFer
						Else
							vRedExt = 100
						End If
						vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
						vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
						mesAntFerDD = iMesBE
					End If
				End If
				If vtCprRd(4, 1) > 0 And RendPL > 0 Then
					If iMesBE <> mesAntPLDD Then
						If (RendPL < 100) And (chkLimDed.Value = 1) Then
							vRedExt = RendPL
						Else
							vRedExt = 100
						End If
						vtCprGlo(4, 1) = vtCprGlo(4, 1) - vRedExt
						vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
						mesAntPLDD = iMesBE
					End If
				End If
			End If
		End If
		If vtCprRd(4, 1) > 0 And vlTotDed <> 0 Then
			If iMesBE <> mesAnt Then
				vtCprGlo(4, 5) = vtCprGlo(4, 5) + vlTotDed
				mesAnt = iMesBE
			End If
		End If
		If vtCprRd(6, 1) > 0 And vlTotDed <> 0 Then
			vlDepend = vlTotDed
		End If
		If vtCprRd(7, 2) > 0 And vlTotDedPL <> 0 Then
			vlDependPL = vlTotDedPL
		End If
		If (chkSubDD.Value = 1) And (CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004) And (txCdRetIR.Text = "0561") Then
			If iMesBE >= 8 And iMesBE <= 12 Then
				If mes13SalDD = 0 Then
					If vtCprRd(6, 1) + Ded13S > 0 Then
						If (vtCprRd(6, 1) + Ded13S < 100) And (chkLimDed.Value = 1) Then vRedExt = vtCprRd(6, 1) + Ded13S Else vRedExt = 100
						vtCprGlo(6, 1) = vtCprGlo(6, 1) - vRedExt
						vtCprGlo(5, 7) = vtCprGlo(5, 7) + vRedExt
						mes13SalDD = iMesBE
					End If
				End If
			End If
		End If
		' Código adicionado em 14/03/2005 - Final

		For linha = 4 To 7
			For coluna = 1 To 40
				vtCprRd(linha, coluna) = 0
			Next coluna
		Next linha
		vlTotDed = 0
		vlTotDedPL = 0

		RendSal = 0 : RendFer = 0 : RendPL = 0
		Ded13S = 0

		fGravaCprExt = 0

Fim:
		Exit Function

TrataErro:
		' Error 9 (subscript out of range), which can come from a subgroup whose column falls
		' outside the grid, gets a message asking to review the subgroups.
		If Err.Number = 9 Then
			vrStatus = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Comprovante Benef. Externos - Revise os Subgrupos")
		Else
			vrStatus = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Comprovante Benef. Externos")
		End If
		' Status 4 retries the failing line and status 5 skips it. Any other status ends the
		' function with -1.
		Select Case vrStatus
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fGravaCprExt = -1
		Resume Fim

	End Function
End Class
