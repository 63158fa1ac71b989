' Works out the admission data to report for the employee row currently in dsetrat: the admission
' date, the RAIS admission type and the first month of the period in which the worker counts. It
' starts from the contract start date. It then walks the person's entry movements (CE, FE, IE, TE)
' in HIST_MOVIMENTACAO up to DtFinal, oldest first, and can replace that data with a movement
' date. Results go into fields of oRais and into the form-level dtEntrada and primMes. It reads
' dsetrat, sCodEmp, dtInicio and DtFinal, so these must be set before the call. It returns 0 when
' it completes normally.
Option Strict Off
Option Explicit On
Imports VBLibrary
Partial Friend Class f77Rais2012
	Inherits VBLibrary.VB6Form
	'=========================================================
	'GERACAO DA RAIS 2012
	'=========================================================

	Private Function fGetDtEntr() As Short
		On Error GoTo SysErr
		Dim dsetEntr, dsetEntrS, ds2 As ADODB.Recordset
		' Makes sure the branch-change check on the first in-period movement runs once only.
		Dim PrimRegist As Boolean
		Dim vResp As Short
		
		'INICIALIZA VARIAVEIS
		
		PrimRegist = False
		
		With oRais
			' dtAdm is built as DDMMYYYY. For example, a contract start of 5 March 2012 gives
			' "05032012".
			.dtAdm = VB6Methods.Format6(Day(dsetrat.Fields("pfuDtInicioContrato").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetrat.Fields("pfuDtInicioContrato").Value), "00", 0, 0) & VB6Methods.Format6(Year(dsetrat.Fields("pfuDtInicioContrato").Value), "0000", 0, 0)
			dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value
			' With no mapped code, TpAdm is "00". Otherwise the code is trimmed, left-padded and
			' cut to its last two characters, so "2" gives "02" and "123" gives "23".
			If Not (IsDBNull(dsetrat.Fields("pffRAISTpAdmissao").Value)) Then
				vrCodRAIS = fGetCodRAIS("TPADRAIS", dsetrat.Fields("pffRAISTpAdmissao").Value)
				If Trim(vrCodRAIS) = "" Then
					.TpAdm = "00"
				Else
					.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
				End If
			Else
				.TpAdm = "00"
			End If
			' CodEmpresaAnt and NroFilialAnt record the company and branch whose data the
			' admission values came from.
			.CodEmpresaAnt = sCodEmp
			.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
			' Dates are compared as yyyy/mm/dd strings so that text order matches calendar order.
			' A start of 2012/03/05 against a dtInicio of 2012/01/01 gives primMes 3. A start
			' before dtInicio gives 1.
			If VB6Methods.Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
				primMes = Month(dsetrat.Fields("pfuDtInicioContrato").Value)
			Else
				primMes = 1
			End If
			
			' Fetches every entry movement of this person in this company up to DtFinal, oldest
			' first, so that later rows override earlier ones.
			Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
			Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
			Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
			Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
			Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
			Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
			dsetEntr = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
			If Not dsetEntr.EOF Then
				Do While Not dsetEntr.EOF
					' For movements before the period start at the employee's own branch, each one
					' overwrites the admission data. The latest pre-period entry at this branch
					' therefore wins.
					If VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
						If dsetEntr.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
							.dtAdm = VB6Methods.Format6(Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)
							dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value
							If Not (IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value)) Then
								vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetEntr.Fields("hmvCodMovimRAIS").Value)
								If Trim(vrCodRAIS) = "" Then
									.TpAdm = "00"
								Else
									.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
								End If
							Else
								.TpAdm = "00"
							End If
							If VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
								primMes = Month(dsetEntr.Fields("hmvDataMovimentacao").Value)
							Else
								primMes = 1
							End If
							.CodEmpresaAnt = sCodEmp
							.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
						End If
					Else
						' On the first movement inside the period, if it is at another branch,
						' this looks up the latest exit (CS, FS, IS, TS) up to that date. If that
						' exit was from this employee's branch, the loop ends and the data
						' gathered so far is kept.
						If Not PrimRegist Then

							PrimRegist = True
							If dsetEntr.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then
								Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
								Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
								Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(dsetEntr.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
								Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
								Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
								Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
								dsetEntrS = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
								If Not dsetEntrS.EOF Then
									If dsetEntrS.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
										Exit Do
									End If
								End If
							End If
						End If
						' For an in-period entry at this branch, this first finds the latest exit
						' from this same branch up to the entry's date.
						If dsetEntr.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
							Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
							Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
							Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
							Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(dsetEntr.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
							Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
							Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
							Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
							ds2 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
							' When such an exit exists, it searches for the earliest entry at this
							' branch between dtInicio and that exit's date. That entry becomes the
							' admission.
							If Not ds2.EOF Then
								Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
								Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
								Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
								Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(ds2.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
								Sql = Sql & " AND hmvDataMovimentacao >= " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
								Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
								Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
								Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
								' The exit recordset is closed before ds2 is reused for the second
								' query.
								ds2.Close()
								ds2 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
								If Not ds2.EOF Then
									.dtAdm = VB6Methods.Format6(Day(ds2.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(ds2.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Year(ds2.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)
									dtEntrada = ds2.Fields("hmvDataMovimentacao").Value

									If Not (IsDBNull(ds2.Fields("hmvCodMovimRAIS").Value)) Then
										vrCodRAIS = fGetCodRAIS("MOVRAIS", ds2.Fields("hmvCodMovimRAIS").Value)
										If Trim(vrCodRAIS) = "" Then
											.TpAdm = "00"
										Else
											.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
										End If
									Else
										.TpAdm = "00"
									End If
									If VB6Methods.Format6(ds2.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
										primMes = Month(ds2.Fields("hmvDataMovimentacao").Value)
									Else
										primMes = 1
									End If
									.CodEmpresaAnt = sCodEmp
									.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
									' The loop stops here, so later movements cannot override this
									' admission.
									Exit Do
								Else

									' No entry falls between dtInicio and the exit date, so the
									' current movement from the outer loop is used as the
									' admission instead.
									.dtAdm = VB6Methods.Format6(Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)
									dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value
									If Not (IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value)) Then
										vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetEntr.Fields("hmvCodMovimRAIS").Value)
										If Trim(vrCodRAIS) = "" Then
											.TpAdm = "00"
										Else
											.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
										End If
									Else
										.TpAdm = "00"
									End If
									If VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
										primMes = Month(dsetEntr.Fields("hmvDataMovimentacao").Value)
									Else
										primMes = 1
									End If
									.CodEmpresaAnt = sCodEmp
									.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
									Exit Do
								End If
							Else

								' No earlier exit from this branch was found, so the current
								' in-period movement is taken as the admission and the loop stops.
								.dtAdm = VB6Methods.Format6(Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)
								dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value
								If Not (IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value)) Then
									vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetEntr.Fields("hmvCodMovimRAIS").Value)
									If Trim(vrCodRAIS) = "" Then
										.TpAdm = "00"
									Else
										.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
									End If
								Else
									.TpAdm = "00"
								End If
								If VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
									primMes = Month(dsetEntr.Fields("hmvDataMovimentacao").Value)
								Else
									primMes = 1
								End If
								.CodEmpresaAnt = sCodEmp
								.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
								Exit Do
							End If
						End If
					End If
					' In-period movements at other branches do not stop the loop and fall through
					' to the next row. DoEvents6 keeps the form responsive during long scans.
					dsetEntr.MoveNext()
					VB6Methods.DoEvents6()
				Loop
			End If
		End With
		fGetDtEntr = 0
' Cleanup is reached both on normal completion and through Resume SysExit after an error. It
' closes only the recordsets that exist and are still open.
SysExit:
		If Not dsetEntr Is Nothing AndAlso dsetEntr.State = ADODB.ObjectStateEnum.adStateOpen Then dsetEntr.Close()
		If Not ds2 Is Nothing AndAlso ds2.State = ADODB.ObjectStateEnum.adStateOpen Then ds2.Close()
		If Not dsetEntrS Is Nothing AndAlso dsetEntrS.State = ADODB.ObjectStateEnum.adStateOpen Then dsetEntrS.Close()
		dsetEntr = Nothing
		ds2 = Nothing
		dsetEntrS = Nothing
		Exit Function
		
SysErr:
		' The error is passed to CR_TrataErros along with the person code and external
		' registration. A response of 4 re-runs the failing statement and a response of 5
		' continues at the statement after it.
		vResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Entrada " & " Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
		Select Case vResp
			Case 4 'Reexecutar rotina
				Resume
			Case 5 'Sair da função
				Resume Next
		End Select
		' Any other response ends the function with True, which is -1 when converted to Short, and
		' then runs the cleanup.
		fGetDtEntr = True
		Resume SysExit
		Resume
	End Function
End Class
