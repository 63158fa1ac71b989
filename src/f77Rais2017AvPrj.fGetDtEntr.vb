' Works out an employee's admission date, admission type and first month for the report period
' from the contract start date and the HIST_MOVIMENTACAO history. It reads the current record in
' dsetrat and writes oRais.dtAdm, oRais.TpAdm, oRais.CodEmpresaAnt, oRais.NroFilialAnt, dtEntrada
' and primMes, which are form-level state. It starts from the contract start date and then lets
' later history rows overwrite these values. Entry rows (CE/FE/IE/TE) are checked against exit
' rows (CS/FS/IS/TS) and the dtInicio/DtFinal window. It returns False on success and True when
' the error handler gives up.
#Region "Imports"

Imports VBLibrary.VB6Methods
Imports VB = Microsoft.VisualBasic

#End Region

Partial Friend Class f77Rais2017AvPrj
	Inherits VBLibrary.VB6Form

	'Variavel que recebe o valor da empresa anterior onde o historico se torna o mais atual

    Private Function fGetDtEntr() As Short
		' Errors go to trata_erro, which can retry, skip the failing statement or abort through
		' the cleanup at finaliza.
		On Error GoTo trata_erro
		Dim rsHist As ADODB.Recordset
		Dim rsHistEmp As ADODB.Recordset
		Dim rsMovEmp As ADODB.Recordset
		' Makes sure the branch-change check on the first movement dated on or after dtInicio runs
		' only once per call.
		Dim trava_Filial As Boolean
		trava_Filial = False
		'*****************************
		'Atribui a Dt de entrada como data de admissao.
		oRais.dtAdm = Format6(VB.Day(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "00", 0, 0) & Format6(VB.Month(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "00", 0, 0) & Format6(VB.Year(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "0000", 0, 0)
		' The dtAdm line above builds a ddmmyyyy string from the contract start, so 5 March 2017
		' becomes "05032017". dtEntrada keeps the raw field value.
		dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value
		''Mov. Rais
		If Not IsDBNull(dsetrat.Fields("pffRAISTpAdmissao").Value) Then
			' fGetCodRAIS converts the stored admission type through its "TPADRAIS" table. A blank
			' result falls back to "00".
			vrCodRAIS = fGetCodRAIS("TPADRAIS", dsetrat.Fields("pffRAISTpAdmissao").Value)
			If Trim(vrCodRAIS) = "" Then
				oRais.TpAdm = "00"
			Else
				' Pads the code on the left to two characters: "2" becomes "002", then "02", and
				' "35" stays "35".
				oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
			End If
		Else
			oRais.TpAdm = "00"
		End If
		oRais.CodEmpresaAnt = sCodEmp
		oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
		' The dates are compared as "yyyy/mm/dd" strings, which sort in date order. For example, a
		' start of 2016/10/01 against dtInicio 2017/01/01 gives primMes = 1.
		If Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd", 0, 0) >= Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
			primMes = VB.Month(CDate(dsetrat.Fields("pfuDtInicioContrato").Value))
		Else
			primMes = 1
		End If
		'Mov Global de funcion e filial
		'testa funcion
		Sql = "SELECT * FROM HIST_MOVIMENTACAO " & "WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
		Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
		Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
		Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
		Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
		Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
		rsHist = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		If Not rsHist.EOF Then
			Do While Not rsHist.EOF
				' Movements before dtInicio only update the result when they are at the record's
				' branch. Because rows come oldest first, the last such entry wins and the loop
				' goes on.
				If Format6(rsHist.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
					If rsHist.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
						'*****************************
						'Atribui a Dt de entrada  a ultima data de entrada antes do movimento 40062011
						oRais.dtAdm = Format6(VB.Day(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & Format6(VB.Month(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & Format6(VB.Year(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
						dtEntrada = rsHist.Fields("hmvDataMovimentacao").Value
						''Mov. Rais
						If Not IsDBNull(rsHist.Fields("hmvCodMovimRAIS").Value) Then
							vrCodRAIS = fGetCodRAIS("MOVRAIS", rsHist.Fields("hmvCodMovimRAIS").Value)
							If Trim(vrCodRAIS) = "" Then
								oRais.TpAdm = "00"
							Else
								oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
							End If
						Else
							oRais.TpAdm = "00"
						End If
						' Inside this branch the date is already before dtInicio, so primMes ends
						' up as 1.
						If Format6(rsHist.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
							primMes = VB.Month(CDate(rsHist.Fields("hmvDataMovimentacao").Value))
						Else
							primMes = 1
						End If
						oRais.CodEmpresaAnt = sCodEmp
						oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
					End If
				Else
					' Handles only the first movement dated on or after dtInicio.
					If Not trava_Filial Then
						trava_Filial = True
						' If that movement is at another branch and the latest exit up to its date
						' was at the record's branch, the loop ends. The values already set are
						' kept.
						If rsHist.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then
							'testa filial com sinal
							Sql = "SELECT * FROM HIST_MOVIMENTACAO " & "WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
							Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
							Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(rsHist.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
							Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
							Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
							Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
							rsHistEmp = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
							If Not rsHistEmp.EOF Then
								If rsHistEmp.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
									Exit Do
								End If
							End If
						End If
					End If
					' The first in-period entry at the record's branch always ends the loop,
					' through one of the three Exit Do paths below.
					If rsHist.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
						'testa entrada após apontamento
						Sql = "SELECT * FROM HIST_MOVIMENTACAO " & "WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
						Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
						Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
						Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(rsHist.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
						Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
						Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
						Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
						' Closes any recordset left open by the branch check before rsHistEmp is
						' reused.
						If Not rsHistEmp Is Nothing AndAlso rsHistEmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsHistEmp.Close()
						rsHistEmp = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
						' Finds the latest exit at this branch up to the current entry's date.
						If Not rsHistEmp.EOF Then
							'se tiver movimento de saída com essa empresa antes da entrada, testa se teve entrada com essa empresa antes da saída ter acontecido/foi informada
							'Caso trabalhador tenha movimentacao de saída e entrada anterior a data base de inicio da rais na mesma data.
							Sql = "SELECT * FROM HIST_MOVIMENTACAO " & "WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
							Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
							Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
							Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(rsHistEmp.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
							Sql = Sql & " AND hmvDataMovimentacao >= " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
							Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
							Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
							Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
							rsMovEmp = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
							' If such an entry exists, it becomes the admission instead of the
							' current row.
							If Not rsMovEmp.EOF Then
								oRais.dtAdm = Format6(VB.Day(CDate(rsMovEmp.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & Format6(VB.Month(CDate(rsMovEmp.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & Format6(VB.Year(CDate(rsMovEmp.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
								dtEntrada = rsMovEmp.Fields("hmvDataMovimentacao").Value
								''Mov. Rais
								If Not IsDBNull(rsMovEmp.Fields("hmvCodMovimRAIS").Value) Then
									vrCodRAIS = fGetCodRAIS("MOVRAIS", rsMovEmp.Fields("hmvCodMovimRAIS").Value)
									If Trim(vrCodRAIS) = "" Then
										oRais.TpAdm = "00"
									Else
										oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
									End If
								Else
									oRais.TpAdm = "00"
								End If
								If Format6(rsMovEmp.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
									primMes = VB.Month(CDate(rsMovEmp.Fields("hmvDataMovimentacao").Value))
								Else
									primMes = 1
								End If
								oRais.CodEmpresaAnt = sCodEmp
								oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
								Exit Do
							End If
							' When no entry lies between dtInicio and the exit, the current
							' history row is used as the admission.
							oRais.dtAdm = Format6(VB.Day(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & Format6(VB.Month(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & Format6(VB.Year(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
							dtEntrada = rsHist.Fields("hmvDataMovimentacao").Value
							''Mov. Rais
							If Not IsDBNull(rsHist.Fields("hmvCodMovimRAIS").Value) Then
								vrCodRAIS = fGetCodRAIS("MOVRAIS", rsHist.Fields("hmvCodMovimRAIS").Value)
								If Trim(vrCodRAIS) = "" Then
									oRais.TpAdm = "00"
								Else
									oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
								End If
							Else
								oRais.TpAdm = "00"
							End If
							If Format6(rsHist.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
								primMes = VB.Month(CDate(rsHist.Fields("hmvDataMovimentacao").Value))
							Else
								primMes = 1
							End If
							oRais.CodEmpresaAnt = sCodEmp
							oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
							Exit Do
						End If
						'*****************************
						'Atribui a Dt de entrada  a ultima data de entrada antes do movimento 40062011
						oRais.dtAdm = Format6(VB.Day(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & Format6(VB.Month(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & Format6(VB.Year(CDate(rsHist.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
						dtEntrada = rsHist.Fields("hmvDataMovimentacao").Value
						''Mov. Rais
						If Not IsDBNull(rsHist.Fields("hmvCodMovimRAIS").Value) Then
							vrCodRAIS = fGetCodRAIS("MOVRAIS", rsHist.Fields("hmvCodMovimRAIS").Value)
							If Trim(vrCodRAIS) = "" Then
								oRais.TpAdm = "00"
							Else
								oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
							End If
						Else
							oRais.TpAdm = "00"
						End If
						If Format6(rsHist.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
							primMes = VB.Month(CDate(rsHist.Fields("hmvDataMovimentacao").Value))
						Else
							primMes = 1
						End If
						oRais.CodEmpresaAnt = sCodEmp
						oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
						Exit Do
					End If
				End If
				' Entries at other branches in the period do not end the loop, so the scan moves
				' on to the next row.
				rsHist.MoveNext()
				DoEvents6()
			Loop 
		End If
		' Reaching here means success. The cleanup below runs on both this path and the abort
		' path.
		fGetDtEntr = False
finaliza:
		' Each recordset is closed only if it was created and is still open, because some paths
		' never open rsHistEmp or rsMovEmp.
		If Not rsHist Is Nothing AndAlso rsHist.State = ADODB.ObjectStateEnum.adStateOpen Then rsHist.Close()
		If Not rsHistEmp Is Nothing AndAlso rsHistEmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsHistEmp.Close()
		If Not rsMovEmp Is Nothing AndAlso rsMovEmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsMovEmp.Close()
		rsHist = Nothing
		rsHistEmp = Nothing
		rsMovEmp = Nothing
		Exit Function

trata_erro: 
		' CR_TrataErros gets the error plus the person code and external registration number for
		' its message. Its return value chooses the recovery.
		Select Case CR77Lib.oErr.CR_TrataErros(VB.Err.Number, VB.ErrorToString, 0, "Geração RAIS: Entrada  Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
			' 4 retries the statement that failed, and 5 continues with the statement after it.
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		' Any other answer returns True and leaves through finaliza so the recordsets are still
		' released.
		fGetDtEntr = True
		Resume finaliza
		Resume
	End Function
End Class
