' Builds pieces of the RAIS output from the form's shared state. The helpers do four jobs: format
' amounts into fixed-width fields, write the type-9 trailer record that carries the type-1 and
' type-2 counts, look up RAIS codes in subject tables, and work out leave periods and the
' separation date and cause for one person. fGeraReg9 resets the sequence and the totals after
' writing, so it closes a block of records. fGetAfast fills vt_RaisAfast and iTotDiasAfast for
' later use. fGetDtDeslg reads the current row of dsetrat and sets oRais, dtSaida and ultMes, so
' that cursor must already be on the person being processed.
Imports VBLibrary
Imports CR77Lib
Imports CR77LibLogin

Partial Friend Class f77Rais2011
	Inherits VB6Form
	'Reposit?rio de variaveis e constantes do formul?rio

	Private Function fFmtVlr7x2(ByRef pValor As Object) As String

		'**********************************************************************************
		'* OBJETIVO: Retorna o Valor formatado 7x2
		'* ENTRADA : pValor[Valor Numerico a Formatar]
		'*
		'* RETORNO :
		'* DATA    : 31/08/2000
		'**********************************************************************************

		On Error GoTo TrataErro

		Dim VrAux As Double

		' The value is first normalised by oLib.CR_fFormataValor. The result keeps seven integer
		' digits and two decimals with the separator dropped: 1234.5 gives "0001234.50", then
		' "0001234" & "50" = "000123450".
		VrAux = oLib.CR_fFormataValor(pValor)

		If VrAux = 0 Then
			fFmtVlr7x2 = "000000000"
		Else
			fFmtVlr7x2 = Strings.Left(VB6Methods.Format6(VrAux, "0000000.00", 0, 0), 7) & Strings.Right(VB6Methods.Format6(VrAux, "0000000.00", 0, 0), 2)
		End If

		Exit Function
TrataErro: 
		' Any error gives nine zeros, the same as a zero value.
		fFmtVlr7x2 = "000000000"
	End Function

	Private Function fGeraReg9() As Short

		'**********************************************************************************
		'* OBJETIVO: Verifica se gera Registro 9
		'*
		'*
		'* ENTRADA   :
		'* RETORNO   : -1 em caso de erro
		'*
		'**********************************************************************************

		On Error GoTo TrataErro

		vrRegDisq = vrRegDisq + 1

		'   Monta Registro 9 da Rais no Arquivo
		vrNrSeq = vrNrSeq + 1
		' The sequence number is incremented before formatting, so the trailer takes the next
		' number after the last record of the block.
		Reg9.Rais09NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
		Reg9.Rais09Cgc.Value = InscrFilial
		Reg9.Rais09Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
		Reg9.Rais09Tipo.Value = "9"
		' The type-1 and type-2 totals are accumulated elsewhere and only formatted here as six
		' digits.
		Reg9.Rais09TotRegTp1.Value = VB6Methods.Format6(vr_Tp1_Tot, "000000", 0, 0)
		Reg9.Rais09TotRegTp2.Value = VB6Methods.Format6(vr_Tp2_Tot, "000000", 0, 0)
		Reg9.Rais09Fill01.Value = Space(515)
		Reg9.Rais09UltPos.Value = "1"

		' The order of concatenation fixes each field's position in the record, and the 515-space
		' filler pads it out to the layout. Reordering these lines changes the file format.
		Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
		Reg9Tx = Reg9Tx & Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
		Reg9Tx = Reg9Tx & Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
		Reg9Tx = Reg9Tx & Reg9.Rais09UltPos.Value
		' If the write fails, -1 is returned and the counters are not reset, so the block state is
		' left as it was.
		RsFun = fGravaRAIS(9)
		If RsFun = -1 Then
			fGeraReg9 = -1
			Exit Function
		End If
		UltTipo = 9

		' The reset makes the next block start numbering from 1 with zero totals.
		vrNrSeq = 0
		vr_Tp1_Tot = 0
		vr_Tp2_Tot = 0
		vrRegDisq = 0

		Exit Function
TrataErro: 
		Dim vbMsg3 As Short
		' CR_TrataErros returns the user's choice: 4 retries the failing line, 5 continues at the
		' next line, and anything else returns -1.
		vbMsg3 = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-9")
		Select Case vbMsg3
			Case 4 'Retry
				Resume 
			Case 5 'Ignore
				Resume Next
		End Select
		fGeraReg9 = -1
	End Function

	Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String

		'**********************************************************************************
		'* OBJETIVO: Busca Descric?o da tabela de Assuntos
		'*
		'* ENTRADA : pAssunto[Tabela de Assunto], pCodAssunto[Codigo do Assunto]
		'* RETORNO :
		'* DATA    : 19/07/2001
		'**********************************************************************************

		Dim RsAssunto As ADODB.Recordset
		Dim vSql As String

		vSql = ""

		On Error GoTo erro

		' Single quotes in the code are doubled. The table name is inserted as given, so it must
		' be a real table that has cadCodDetAssunto and cadCodRAIS columns.
		vSql = "SELECT * FROM " & pAssunto & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"
		RsAssunto = HSIS.BDConexao.Execute(vSql)
		' No match returns an empty string, which the callers turn into cause "00".
		If RsAssunto.EOF Then
			fGetCodRAIS = ""
		Else
			fGetCodRAIS = Trim(RsAssunto.Fields("cadCodRAIS").Value)
		End If

OUT: 
		' Both the success path and the error path (through Resume OUT) close the recordset here.
		If Not (RsAssunto Is Nothing) Then
			RsAssunto.Close()
		End If
		RsAssunto = Nothing
		vSql = ""
		Exit Function


erro: 
		fGetCodRAIS = ""
		Resume OUT
	End Function

	Private Function fGetAfast(ByVal PCodPessoa As Integer, ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean

		'**********************************************************************************
		'* OBJETIVO: Busca afastamentos que interferem na rais
		'*
		'* ENTRADA : pCodIdeAfa [CodPesssoa], pdata1=Data Inicial, Pdtata2,Data Final
		'* RETORNO : True=Se achou afast no periodo; False=se nao achou afast no periodo;
		'* DATA    : 02/01/2006
		'**********************************************************************************

		Dim rsAfa As ADODB.Recordset
		Dim vSql As String
		Dim vI As Short
		Dim vDtAux As Object

		On Error GoTo erro

		fGetAfast = False
		' Only the day total is reset here. vt_RaisAfast is resized by ReDim Preserve as entries
		' are added, starting at index 1 with index 0 unused. If no rows match, the array keeps
		' its previous contents.
		iTotDiasAfast = 0
		vSql = ""
		rsAfa = Nothing

		' Only leave types flagged tafAfetaRais=1 are read, and only those overlapping the period:
		' start on or before the period end, and return open or on or after the period start.
		' Sorting by start date is what lets consecutive leaves be merged below.
		vSql = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
		vSql = vSql & " WHERE hafTipoAfastamento=tafTipoAfastamento"
		vSql = vSql & " AND tafAfetaRais=1"
		vSql = vSql & " AND hafCodPessoa=" & PCodPessoa
		vSql = vSql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDtFimAfa, HSIS.BDClasse)
		vSql = vSql & " AND (hafDataRetorno is Null or hafDataRetorno >=" & oLib.CR_FormatData(pDtIniAfa, HSIS.BDClasse) & ")"
		vSql = vSql & " ORDER BY hafDataInicioAfast ASC"

		rsAfa = HSIS.BDConexao.Execute(vSql)
		If rsAfa.EOF Then
			fGetAfast = False
		Else
			vI = 0
			While Not (rsAfa.EOF)

				If vI > 0 Then
					vDtAux = VB6VariantMethods.DateAdd6("d", 1, vt_RaisAfast(vI).DtFimAfa)
					' A leave that starts the day after the current entry ends, with the same RAIS
					' code, extends that entry instead of adding a new one. For example, an entry
					' ending 10/03 and a leave starting 11/03 with the same code become one span.
					' Dates are compared as yyyy/mm/dd strings, so text order matches date order.
					If VB6Methods.Format6(rsAfa.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) = VB6Methods.Format6(vDtAux, "yyyy/mm/dd", 0, 0) And Trim(rsAfa.Fields("hafCodAfastRais").Value) = Trim(vt_RaisAfast(vI).MotvoAfa) Then
						If IsDBNull(rsAfa.Fields("hafDataRetorno").Value) Then
							vt_RaisAfast(vI).DtFimAfa = pDtFimAfa
						Else
							If VB6Methods.Format6(rsAfa.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
								vt_RaisAfast(vI).DtFimAfa = pDtFimAfa
							Else
								vt_RaisAfast(vI).DtFimAfa = rsAfa.Fields("hafDataRetorno").Value
							End If
						End If
						GoTo Proximo_Afast
					End If
				End If

				vI = vI + 1
				ReDim Preserve vt_RaisAfast(vI)

				' Each new entry is clipped to the requested period. A start before pDtIniAfa
				' becomes pDtIniAfa, and an open return or one past pDtFimAfa becomes pDtFimAfa.
				If VB6Methods.Format6(rsAfa.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(pDtIniAfa, "yyyy/mm/dd", 0, 0) Then
					vt_RaisAfast(vI).DtIniAfa = pDtIniAfa
				Else
					vt_RaisAfast(vI).DtIniAfa = rsAfa.Fields("hafDataInicioAfast").Value
				End If

				If IsDBNull(rsAfa.Fields("hafDataRetorno").Value) Then
					vt_RaisAfast(vI).DtFimAfa = pDtFimAfa
				Else
					If VB6Methods.Format6(rsAfa.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
						vt_RaisAfast(vI).DtFimAfa = pDtFimAfa
					Else
						vt_RaisAfast(vI).DtFimAfa = rsAfa.Fields("hafDataRetorno").Value
					End If
				End If

				vt_RaisAfast(vI).MotvoAfa = rsAfa.Fields("hafCodAfastRais").Value
				vt_RaisAfast(vI).QtDiaAfa = 0

Proximo_Afast: 
				rsAfa.MoveNext()

			End While
			For vI = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
				' Days are counted inclusively: 01/03 to 10/03 gives DateDiff 9, plus 1 = 10. Each
				' span is added to iTotDiasAfast.
				vt_RaisAfast(vI).QtDiaAfa = VB6VariantMethods.DateDiff6("d", vt_RaisAfast(vI).DtIniAfa, vt_RaisAfast(vI).DtFimAfa, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
				iTotDiasAfast = iTotDiasAfast + vt_RaisAfast(vI).QtDiaAfa
				vt_RaisAfast(vI).SituaAfa = ""
			Next 
			fGetAfast = True
		End If

OUT: 
		If Not (rsAfa Is Nothing) Then
			rsAfa.Close()
		End If
		rsAfa = Nothing
		vSql = ""
		Exit Function


erro: 
		' Any error returns False, and the recordset is still closed at OUT.
		fGetAfast = False
		Resume OUT
	End Function

	Private Function fGetDtDeslg() As Short
		Dim dsetrat1 As ADODB.Recordset


		' SE DATA DA RESCISAO MAIOR QUE DATA FINAL ENT?O DESPREZA RESCIS?O.
		'**********************************************************************************
		'* OBJETIVO: Setar Saida com site rescisao ou site ultima movimentacao:
		'*
		'* ENTRADA   :
		'* RETORNO   : -1 em caso de erro
		'*
		'**********************************************************************************

		On Error GoTo TrataErro
		' A null rescission date, a rescission after DtFinal, or ratOrigem "H" all skip the
		' rescission and fall through to the movement lookup at ProximoReg.
		If IsDBNull(dsetrat.Fields("pffDtRescisao").Value) Then
			'| Se a data de rescis?o do colaborador est? nula, sai fora porquanto o
			'| colaborador n?o foi demitido.
		Else
			' SE DATA DA RESCISAO MAIOR QUE DATA FINAL ENT?O DESPREZA RESCIS?O.
			If VB6Methods.Format6(dsetrat.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
				GoTo ProximoReg
			End If
			If dsetrat.Fields("ratOrigem").Value = "H" Then
				GoTo ProximoReg
			End If
			' Define Ultimo Mes
			ultMes = Month(dsetrat.Fields("pffDtRescisao").Value)
			' The cause comes from the RACAURES table. A missing or unmapped cause becomes "00",
			' otherwise it is formatted to two digits.
			If Not IsDBNull(dsetrat.Fields("pffRAISCausaResc").Value) Then

				vrCodRAIS = fGetCodRAIS("RACAURES", dsetrat.Fields("pffRAISCausaResc").Value)
				If Trim(vrCodRAIS) = "" Then
					oRais.CausaDeslig = "00"
				Else
					oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
				End If
			Else
				oRais.CausaDeslig = "00"
			End If
			'AQUI SERA O SETE DE SAIDA DA FILIAL RESCISAO
			oRais.DtDeslig = VB6Methods.Format6(Day(dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0)
			' DtDeslig holds day and month, two digits each, so 5 September gives "0509". dtSaida
			' keeps the full date, and this path jumps to SaiObj with dsetrat1 never opened.
			dtSaida = dsetrat.Fields("pffDtRescisao").Value
			fGetDtDeslg = 0
			GoTo SaiObj
		End If
ProximoReg: 
		' Looks for CS, FS, IS or TS movements of this person in this company and branch between
		' dtInicio and DtFinal. They are sorted newest first, so the first row is the last exit
		' movement.
		Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
		Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value
		Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		Sql = Sql & " AND hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
		Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
		Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
		Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
		dsetrat1 = HSIS.BDConexao.Execute(Sql)

		' A movement counts only when one exists and ratOrigem is not "C". Otherwise the person is
		' treated as not separated: cause "00", date "0000", last month 12, exit at DtFinal.
		If Not (dsetrat1.EOF) And dsetrat.Fields("ratOrigem").Value <> "C" Then
			If Not IsDBNull(dsetrat1.Fields("hmvCodMovimRAIS").Value) Then
				vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetrat1.Fields("hmvCodMovimRAIS").Value)
				If Trim(vrCodRAIS) = "" Then
					oRais.CausaDeslig = "00"
				Else
					oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
				End If
			Else
				oRais.CausaDeslig = "00"
			End If

			oRais.DtDeslig = VB6Methods.Format6(Day(dsetrat1.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetrat1.Fields("hmvDataMovimentacao").Value), "00", 0, 0)
			ultMes = Month(dsetrat1.Fields("hmvDataMovimentacao").Value)
			dtSaida = dsetrat1.Fields("hmvDataMovimentacao").Value
		Else
			oRais.CausaDeslig = "00"
			oRais.DtDeslig = "0000"
			ultMes = 12
			dtSaida = DtFinal
		End If

		fGetDtDeslg = 0


SaiObj: 
		If Not (dsetrat1 Is Nothing) Then
			dsetrat1.Close()
		End If
		dsetrat1 = Nothing
		Sql = ""
		Exit Function
TrataErro: 
		Dim vbMsg1 As Short
		' Uses the same retry and ignore handling as the trailer. Any other choice returns -1 and
		' goes through SaiObj so the recordset is closed.
		vbMsg1 = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
		Select Case vbMsg1
			Case 4 'Retry
				Resume 
			Case 5 'Ignore
				Resume Next
		End Select
		fGetDtDeslg = -1
		Resume SaiObj
	End Function
End Class
