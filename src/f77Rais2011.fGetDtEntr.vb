' Works out when and how a worker entered the current branch for the RAIS record, writing into
' oRais the admission date as DDMMYYYY, the two-character admission type and the previous company
' and branch, and also setting dtEntrada and primMes. It starts from the contract start date on
' the current dsetrat row, then walks the worker's entry movements up to DtFinal, oldest first.
' Pre-period entries into the same branch override that start. Entries dated on or after dtInicio
' are checked against exit movements to decide whether to stop with the values already set, reuse
' the branch's oldest entry, or take that entry. It relies on dsetrat being positioned on the
' worker and on dtInicio, DtFinal and sCodEmp being set before the call, and returns 0 on success
' or -1 when the error routine neither retries nor resumes.
Partial Friend Class f77Rais2011
	Inherits VBLibrary.VB6Form
	
	Private Function fGetDtEntr() As Short
		On Error GoTo Trata
		
		Dim PrimRegist As Boolean
		Dim dsetEntr As ADODB.Recordset
		Dim dsetEntrS As ADODB.Recordset
		Dim dsetPrim As ADODB.Recordset

		PrimRegist = False

		' The default admission date is the contract start, built as day, month and four-digit
		' year with no separators, so 5 March 2010 gives "05032010".
		oRais.dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetrat.Fields("pfuDtInicioContrato").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(dsetrat.Fields("pfuDtInicioContrato").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(dsetrat.Fields("pfuDtInicioContrato").Value), "0000", 0, 0)
		' ****************************************
		'primeira Admissao na empresa
		' ****************************************
		dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value
		' A null admission type gives "00"; otherwise the code looked up in the TPADRAIS table is
		' used, and a blank lookup result also gives "00".
		If Not IsDBNull(dsetrat.Fields("pffRAISTpAdmissao").Value) Then
			vrCodRAIS = fGetCodRAIS("TPADRAIS", dsetrat.Fields("pffRAISTpAdmissao").Value)
			If Trim(vrCodRAIS) = "" Then
				oRais.TpAdm = "00"
			Else
				' Right("00" & x, 2) left-pads to two characters, so "2" becomes "02", while a
				' longer code such as "123" keeps only "23".
				oRais.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
			End If
		Else 
			oRais.TpAdm = "00"
		End If
		' Previous company and branch start out as the current ones; every path below that
		' replaces the admission date resets them the same way.
		oRais.CodEmpresaAnt = sCodEmp
		oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
		' Dates are compared as "yyyy/mm/dd" strings, whose text order matches date order. An
		' admission inside the period gives its own month; anything earlier counts from month 1,
		' e.g. a start of 2010-03-05 with dtInicio 2011-01-01 gives 1.
		If VBLibrary.VB6Methods.Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
			primMes = Microsoft.VisualBasic.Month(dsetrat.Fields("pfuDtInicioContrato").Value)
		Else
			primMes = 1
		End If

		' ********************************************
		'Pesquisa todas as movimentacões com enrtrada
		' ********************************************
		Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
		' The query picks entry movements (type codes ending in E) for this person and company up
		' to the period end, oldest first, so the loop meets pre-period entries before in-period
		' ones.
		Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
		Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)

		Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
		Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"

		Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"

		dsetEntr = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

		If dsetEntr.EOF = False Then
			Do While dsetEntr.EOF = False
				' Entries before the period start only matter if they are into the worker's
				' current branch; because rows come oldest first, the last such entry is the one
				' left in oRais.
				If VBLibrary.VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
					If dsetEntr.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
						oRais.dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)

						dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value
						If Not IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value) Then
							' Movement rows take their type from the MOVRAIS table, not the
							' TPADRAIS table used for the contract default.
							vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetEntr.Fields("hmvCodMovimRAIS").Value)
							If Trim(vrCodRAIS) = "" Then
								oRais.TpAdm = "00"
							Else
								oRais.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
							End If
						Else
							oRais.TpAdm = "00" ' "10"
						End If
						If VBLibrary.VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
							primMes = Microsoft.VisualBasic.Month(dsetEntr.Fields("hmvDataMovimentacao").Value)
						Else
							primMes = 1
						End If
						oRais.CodEmpresaAnt = sCodEmp
						oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
					End If
				Else
					' Only the first entry dated inside the report period gets this check. After
					' it PrimRegist stays True, so later in-period entries skip straight to the branch test
					' below.
					If PrimRegist = False Then
						PrimRegist = True
						' When this entry is into another branch, the latest exit (type codes
						' ending in S) on or before it, in any branch, is fetched; if that exit
						' left the worker's current branch, the loop stops and the values already
						' set are kept.
						If dsetEntr.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then
							Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
							Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
							Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(dsetEntr.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)

							Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
							Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"

							Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"

							dsetEntrS = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
							If dsetEntrS.EOF = False Then
								If dsetEntrS.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
									Exit Do
								End If
							End If
						End If
					End If


					'UPGRADE_WARNING: Couldn't resolve default property of object dsetEntr.Field(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					If dsetEntr.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then

						' For an entry into the current branch, the latest exit from that same
						' branch on or before the entry date is fetched, newest first.
						Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
						Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
						Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
						Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(dsetEntr.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)

						Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
						Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"

						Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"

						' dsetEntrS may still hold the recordset opened by the other-branch check,
						' so it is closed before being replaced.
						CR_sFechaRecordset(dsetEntrS)
						dsetEntrS = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

						If dsetEntrS.EOF = False Then
							' An earlier exit from this branch means the worker came back; the
							' admission then comes from the oldest entry into this branch dated up
							' to that exit, since this query is sorted ascending.
							Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
							Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
							Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value

							Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(dsetEntrS.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)

							Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
							Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"

							Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"

							dsetPrim = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
							If dsetPrim.EOF = False Then
								oRais.dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetPrim.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(dsetPrim.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(dsetPrim.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)

								dtEntrada = dsetPrim.Fields("hmvDataMovimentacao").Value
								If Not IsDBNull(dsetPrim.Fields("hmvCodMovimRAIS").Value) Then
									vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetPrim.Fields("hmvCodMovimRAIS").Value)
									If Trim(vrCodRAIS) = "" Then
										oRais.TpAdm = "00"
									Else
										oRais.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
									End If
								Else
									oRais.TpAdm = "00" ' "10"
								End If
								If VBLibrary.VB6Methods.Format6(dsetPrim.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
									primMes = Microsoft.VisualBasic.Month(dsetPrim.Fields("hmvDataMovimentacao").Value)
								Else
									primMes = 1
								End If
								oRais.CodEmpresaAnt = sCodEmp
								oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
								Exit Do
							Else
								' Either way the search ends here; with no such entry, the values
								' set before the loop or by earlier iterations remain.
								Exit Do
							End If
						End If

						' No exit from this branch precedes the entry, so this entry itself
						' becomes the admission and the loop ends.
						oRais.dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)

						dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value
						If Not IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value) Then
							vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetEntr.Fields("hmvCodMovimRAIS").Value)
							If Trim(vrCodRAIS) = "" Then
								oRais.TpAdm = "00"
							Else
								oRais.TpAdm = Strings.Right("00" & Trim(vrCodRAIS), 2)
							End If
						Else
							oRais.TpAdm = "00" ' "10"
						End If
						If VBLibrary.VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
							primMes = Microsoft.VisualBasic.Month(dsetEntr.Fields("hmvDataMovimentacao").Value)
						Else
							primMes = 1
						End If
						oRais.CodEmpresaAnt = sCodEmp
						oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
						Exit Do
					End If
				End If
				' Only pre-period entries and in-period entries into other branches without a
				' stopping exit reach this point; DoEvents6 lets the form process pending events
				' during long histories.
				dsetEntr.MoveNext()
				VBLibrary.VB6Methods.DoEvents6()
			Loop 
		End If
		' Success falls through into Saida, so the recordsets are closed on both the normal and
		' the error path.
		fGetDtEntr = 0
Saida: 
		'UPGRADE_NOTE: Object dsetEntr may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		CR_sFechaRecordset(dsetEntr)
		dsetEntr = Nothing
		'UPGRADE_NOTE: Object dsetEntrS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		CR_sFechaRecordset(dsetEntrS)
		dsetEntrS = Nothing
		'UPGRADE_NOTE: Object dsetPrim may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		CR_sFechaRecordset(dsetPrim)
		dsetPrim = Nothing

		Exit Function

Trata: 
		' The shared error routine decides the outcome: 4 retries the failing statement, 5 skips
		' it, and any other result returns -1 after cleanup in Saida.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Entrada " & " Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
			Case 4
				Resume
			Case 5
				Resume Next
		End Select

		fGetDtEntr = -1
		Resume Saida
		Resume
	End Function
End Class
