' Builds pieces of a RAIS output file on this form: monetary values as fixed-width digit strings,
' the closing type-9 record, RAIS codes from lookup tables, leave periods clipped to a date
' window, and the termination cause and date. fGetDtDeslg reads the current record in dsetrat and
' calls fGetCodRAIS, filling oRais, dtSaida and ultMes. fGetAfast fills the shared array
' vt_RaisAfast from index 1 and sets iTotDiasAfast. fGeraReg9 writes totals from the shared
' counters, then zeroes them so the next block starts fresh.
Imports VBLibrary

Partial Friend Class f76Rais2009
	Inherits VBLibrary.VB6Form
	
	'-------------------------------------------------------------
	Private Function fFmtVlr7x2(ByVal pValor As Object) As String
		On Error GoTo TrataErro
		
		Dim iValor As Double
		
		' Converts the input to a Double through the library; any error here or below jumps to
		' TrataErro and yields nine zeros.
		iValor = oLib.CR_fFormataValor(pValor)
		
		If iValor = 0 Then
			fFmtVlr7x2 = "000000000"
			Exit Function
		End If
		
		' Drops the decimal point: 1234.5 formats as "0001234.50", whose first 7 and last 2
		' characters give "000123450".
		fFmtVlr7x2 = Strings.Left(VB6Methods.Format6(iValor, "0000000.00", 0, 0), 7) & Strings.Right(VB6Methods.Format6(iValor, "0000000.00", 0, 0), 2)
		
		Exit Function
TrataErro: 
		fFmtVlr7x2 = "000000000"
	End Function
	'--------------------------------------------------
	' Grava o Registro Tipo 9
	'--------------------------------------------------
	Private Function fGeraReg9() As Short
		On Error GoTo TrataErro
		
		' The type-9 record counts itself, so both counters go up before they are written.
		vrRegDisq = vrRegDisq + 1
		vrNrSeq = vrNrSeq + 1
		
		Reg9.Rais09NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
		Reg9.Rais09Cgc.Value = InscrFilial
		Reg9.Rais09Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
		Reg9.Rais09Tipo.Value = "9"
		Reg9.Rais09TotRegTp1.Value = VB6Methods.Format6(vr_Tp1_Tot, "000000", 0, 0)
		Reg9.Rais09TotRegTp2.Value = VB6Methods.Format6(vr_Tp2_Tot, "000000", 0, 0)
		' The blank filler pads the record to its fixed width.
		Reg9.Rais09Fill01.Value = Space(514)
		Reg9.Rais09UltPos.Value = "1"
		
		' Field order sets the layout: sequence, InscrFilial, two-digit prefix, type "9", two
		' six-digit totals, filler, then "1".
		Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
		Reg9Tx = Reg9Tx & Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
		Reg9Tx = Reg9Tx & Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
		Reg9Tx = Reg9Tx & Reg9.Rais09UltPos.Value
		
		RsFun = fGravaRAIS(9)
		' On a failed write the counters keep their values and the caller gets -1.
		If RsFun = - 1 Then
			fGeraReg9 = - 1
			Exit Function
		End If
		UltTipo = 9
		' Zeroing these means the next record written starts again at sequence 1.
		vrNrSeq = 0
		vr_Tp1_Tot = 0
		vr_Tp2_Tot = 0
		vrRegDisq = 0
		fGeraReg9 = 0
Exit Function
TrataErro: 
		' A result of 4 retries the failing statement and 5 skips it; any other result ends the
		' function with -1.
		Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Reg-9")
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGeraReg9 = - 1
	End Function
	'--------------------------------------------------
	' Pega na RACAURES o Cod Rais da C. de Rescisao
	'--------------------------------------------------
	Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String
		Dim drst As ADODB.Recordset
		Dim Sql As String = ""
		
		On Error GoTo TrataErro
		
		' The table name comes from the caller (RACAURES or MOVRAIS here); single quotes in the
		' code value are doubled to keep the literal intact.
		Sql = "SELECT * FROM " & pAssunto & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"
		drst = HSIS.BDConexao.Execute(Sql)
		' No matching row, or any error, gives an empty string, which the callers in fGetDtDeslg
		' turn into cause "00".
		If drst.EOF Then
			fGetCodRAIS = ""
		Else
			fGetCodRAIS = Trim(drst.Fields("cadCodRAIS").Value)
		End If
Fim: 
		' Runs on both the normal path and the error path.
		If Not drst Is Nothing Then drst.Close()
		drst = Nothing
		Sql = ""
Exit Function
TrataErro: 
		fGetCodRAIS = ""
		Resume Fim
	End Function
	'---------------------------------------------------------------------------
	' Pega afastamentos no periodo usando as datas referencia do mes de maior
	' remuneracao. Retorna TRUE se teve afast no mes.
	' Popula o array vt_RaisAfast()
	'---------------------------------------------------------------------------
	Private Function fGetAfast(ByVal PCodPessoa As Integer, ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean
		Dim drst As ADODB.Recordset
		Dim Sql As String = ""
		Dim K1 As Short
		Dim dData1 As Object
		
		On Error GoTo TrataErro
		
		fGetAfast = False
		' The day total is rebuilt from scratch on each call.
		iTotDiasAfast = 0
		
		'Monta SQL
		Sql = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
		Sql = Sql & " WHERE hafTipoAfastamento=tafTipoAfastamento"
		Sql = Sql & " AND tafAfetaRais=1"
		Sql = Sql & " AND hafCodPessoa=" & PCodPessoa
		Sql = Sql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDtFimAfa, HSIS.BDClasse)
		' Selects every leave that overlaps the window: it starts on or before the window end and
		' is open-ended or returns on or after the window start.
		Sql = Sql & " AND (hafDataRetorno is Null or hafDataRetorno >=" & oLib.CR_FormatData(pDtIniAfa, HSIS.BDClasse) & ")"
		' Ascending start dates are needed for the merge step below.
		Sql = Sql & " ORDER BY hafDataInicioAfast ASC"
		
		'Executa
		drst = HSIS.BDConexao.Execute(Sql)
		If drst.EOF Then
			fGetAfast = False
		Else
			K1 = 0
			Do While Not drst.EOF
				' A row that starts the day after the previous entry ends, with the same RAIS
				' reason, extends that entry instead of adding one: an entry ending 10 Mar plus a
				' row from 11 Mar become one period.
				If K1 > 0 Then
					dData1 = VB6VariantMethods.DateAdd6("d", 1, vt_RaisAfast(K1).DtFimAfa)
					If VB6Methods.Format6(drst.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) = VB6Methods.Format6(dData1, "yyyy/mm/dd", 0, 0) And Trim(drst.Fields("hafCodAfastRais").Value) = Trim(vt_RaisAfast(K1).MotvoAfa) Then
						If IsDbNull(drst.Fields("hafDataRetorno").Value) Then
							vt_RaisAfast(K1).DtFimAfa = pDtFimAfa
						Else
							If VB6Methods.Format6(drst.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
								vt_RaisAfast(K1).DtFimAfa = pDtFimAfa
							Else
								vt_RaisAfast(K1).DtFimAfa = drst.Fields("hafDataRetorno").Value
							End If
						End If
						GoTo proximo_afast
					End If
				End If
				
				' Entries start at index 1; slot 0 stays unused, and the array is resized to the
				' rows kept so far.
				K1 = K1 + 1
				ReDim Preserve vt_RaisAfast(K1)
				' Dates are compared as yyyy/mm/dd strings, which sort in date order; starts
				' before the window are clipped to its start.
				If VB6Methods.Format6(drst.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(pDtIniAfa, "yyyy/mm/dd", 0, 0) Then
					vt_RaisAfast(K1).DtIniAfa = pDtIniAfa
				Else
					vt_RaisAfast(K1).DtIniAfa = drst.Fields("hafDataInicioAfast").Value
				End If
				' Open-ended leaves, and returns after the window end, are clipped to the window
				' end.
				If IsDbNull(drst.Fields("hafDataRetorno").Value) Then
					vt_RaisAfast(K1).DtFimAfa = pDtFimAfa
				Else
					If VB6Methods.Format6(drst.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
						vt_RaisAfast(K1).DtFimAfa = pDtFimAfa
					Else
						vt_RaisAfast(K1).DtFimAfa = drst.Fields("hafDataRetorno").Value
					End If
				End If
				vt_RaisAfast(K1).MotvoAfa = drst.Fields("hafCodAfastRais").Value
				vt_RaisAfast(K1).QtDiaAfa = 0
proximo_afast: 
				drst.MoveNext()
			Loop
			
			For K1 = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
				' Counts both ends: 1 Mar to 10 Mar gives DateDiff 9, plus 1 is 10 days.
				vt_RaisAfast(K1).QtDiaAfa = VB6VariantMethods.DateDiff6("d", vt_RaisAfast(K1).DtIniAfa, vt_RaisAfast(K1).DtFimAfa, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
				iTotDiasAfast = iTotDiasAfast + vt_RaisAfast(K1).QtDiaAfa
				
				vt_RaisAfast(K1).SituaAfa = "" 'CHUMBADO VAI SER EVENTO MANDATORIO
			Next K1
			
			fGetAfast = True
		End If
Fim: 
		If Not drst Is Nothing Then drst.Close()
		drst = Nothing
		Sql = ""
		Exit Function
TrataErro: 
		' An error reports no leave, though entries added before the error stay in the array.
		fGetAfast = False
		Resume Fim
	End Function
	
	'########################################################################################
	'### C : V E R I F I C A   D E S L I G A M E N T O  (SE HOUVER) PESSOAS DADOS POR FIM ###
	'########################################################################################
	Private Function fGetDtDeslg() As Short
		Dim drst As ADODB.Recordset
		
		On Error GoTo TrataErro
		
		' A rescission date on or before DtFinal takes precedence over movements, unless ratOrigem
		' is "H".
		If Not IsDbNull(dsetrat.Fields("pffDtRescisao").Value) Then
			'Levando em consideracao DT Rescisão (pessoa dados por fim)
			If VB6Methods.Format6(dsetrat.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) <= VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
				If dsetrat.Fields("ratOrigem").Value <> "H" Then
					ultMes = Month(dsetrat.Fields("pffDtRescisao").Value)
					
					If Not IsDbNull(dsetrat.Fields("pffRAISCausaResc").Value) Then
						vrCodRAIS = fGetCodRAIS("RACAURES", dsetrat.Fields("pffRAISCausaResc").Value)
						If Trim(vrCodRAIS) = "" Then  ''0
							oRais.CausaDeslig = "00"
						Else
							' Pads a one-digit code, so "1" becomes "01".
							oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0) ''01
						End If
					Else
						oRais.CausaDeslig = "00"
					End If
					
					' DtDeslig holds day then month: 5 Aug gives "0508".
					oRais.DtDeslig = VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0)
					
					dtSaida = dsetrat.Fields("pffDtRescisao").Value
					
					fGetDtDeslg = 0
					GoTo L_fim
				End If
			End If
		End If
		
		'--Levando em consideracao MOVIMENTACAO
		Sql = "SELECT * FROM HIST_MOVIMENTACAO" & " WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
		
		'corrige dtSaida / bug 1772
		Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value
		
		' Looks for exit movements (CS, FS, IS, TS) inside dtInicio..DtFinal for the same company
		' and branch.
		Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
		Sql = Sql & " AND hmvDataMovimentacao >=" & oLib.CR_FormatData(CStr(dtInicio), HSIS.BDClasse)
		Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
		Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
		' Descending order makes the first row the latest exit.
		Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
		drst = HSIS.BDConexao.Execute(Sql)
		
		' Records with ratOrigem "C" ignore movements and are treated as not terminated.
		If Not drst.EOF And dsetrat.Fields("ratOrigem").Value <> "C" Then
			If Not IsDbNull(drst.Fields("hmvCodMovimRAIS").Value) Then
				
				vrCodRAIS = fGetCodRAIS("MOVRAIS", drst.Fields("hmvCodMovimRAIS").Value)
				
				If Trim(vrCodRAIS) = "" Then  ''0
					oRais.CausaDeslig = "00"
				Else
					oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0) ''01
				End If
				
			Else
				oRais.CausaDeslig = "00"
			End If
			
			oRais.DtDeslig = VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(drst.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(drst.Fields("hmvDataMovimentacao").Value), "00", 0, 0)
			
			ultMes = Month(drst.Fields("hmvDataMovimentacao").Value)
			
			'corregir dtSaida/ bug 1772
			
			dtSaida = drst.Fields("hmvDataMovimentacao").Value
		Else
			' With no termination found: cause "00", date "0000", last month 12, and the exit date
			' is the period end.
			oRais.CausaDeslig = "00"
			oRais.DtDeslig = "0000"
			ultMes = 12
			dtSaida = DtFinal
		End If
		
		fGetDtDeslg = 0
		
L_fim: 
		' drst is still Nothing when the rescission path jumps here, hence the check.
		If Not drst Is Nothing Then drst.Close()
		drst = Nothing
		Sql = ""
Exit Function
TrataErro: 
		' Same retry/skip handling as in fGeraReg9; the message names the person and external
		' registration, and other results return -1 after cleanup.
		Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fGetDtDeslg = - 1
		Resume L_fim
	End Function
	
	
End Class
