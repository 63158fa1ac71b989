' Rebuilds this workstation's rows in the ESO_TEMP_RETORNO_5000 table for one calling/return event
' pair from a grid, then prints a report over those rows. First it deletes the rows for this
' workstation and event pair. It then inserts either the selected grid row or, with no selection,
' every data row, keeping only receipts that fBuscaRetorno5000 accepts. Each SQL text passes
' through oSQL.CR_Traduz before execution, and any translation failure shows an error and ends the
' sub. The report template is picked by the return event.
Imports System
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CRAudit80
Imports CRCalUnv80
Imports CRCfgMgr80
Imports CRChkVer80
Imports CRCnxMgr80
Imports CRCustom80
Imports CRErro80
Imports CREmpMgr80
Imports CRLgnMgr80
Imports CRLib80
Imports CRLibFad80
Imports CRLicMgr80
Imports CRPLst80
Imports CRProg80
Imports CRRegMgr80
Imports CRRelMgr80
Imports CRResMgr80
Imports CRSegMgr80
Imports CRSql80
Imports CR_URLCheck
Imports CRToolBar80
Imports System.Reflection
Imports System.Runtime.InteropServices
Partial Module CR77Lib
	
	''' <summary>
	''' The grid is late-bound, so it is used only through Row, Col, Text, TextMatrix, Rows and
	''' RowSel. Each pNrCol argument is the column index of one value copied into the temporary
	''' table.
	''' </summary>
	Public Sub pCarregaTempRetornoS10(ByVal pEventoChamada As String, _
									ByVal pEventoRetorno As String, _
									ByRef pNomeGrid As Object, _
									ByVal pNrColReciboGrid As Integer, _
									ByVal pNrColEmpresaGrid As Integer, _
									ByVal pNrColCompetenciaGrid As Integer, _
									ByVal pNrColFilialGrid As Integer, _
									ByVal pNrColCPFGrid As Integer, _
									ByRef pNrColNomeTrabGrid As Integer, _
									ByRef pNrColIndApuracaoGrid As Integer, _
									ByVal pNrColPerApurGrid As Integer, _
									ByVal pNrColTpInscricaoGrid As Integer, _
									ByVal pNrColNrInscricaoGrid As Integer)
		
		Dim oRelat As CRRelMgr80.CRGerenciadorRelatorios
		Dim iLinha As Integer
		Dim sSQL As String = System.String.Empty
		Dim bTemDados As Boolean = False
		Dim sSelecao As String = System.String.Empty
		Dim sNomeRelatorio As String = System.String.Empty
		
		' Clearing first means the report never shows rows left from an earlier run. The station
		' number in the key leaves other workstations' rows untouched.
		sSQL = sSQL & " DELETE FROM ESO_TEMP_RETORNO_5000"
		sSQL = sSQL & " WHERE NroEstacao = %" & HSIS.NroEstacao
		sSQL = sSQL & " AND EventoChamada = $[" & pEventoChamada & "]"
		sSQL = sSQL & " AND EventoRetorno = $[" & pEventoRetorno & "]"
		
		' EXECUTA O SCRIPT SQL.
		If oSQL.CR_Traduz(sSQL, False) Then
			' The SQL is only executed after CR_Traduz succeeds, and the translated text is read
			' from CR_SQLGerado.
			HSIS.BDConexao.Execute(oSQL.CR_SQLGerado)
		Else
			' Exiting here skips the insert and report steps, and also the RowSel reset at the end
			' of the sub.
			oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
			Exit Sub
		End If
		
		' A selection greater than zero copies only that row, and row 0 is never treated as data.
		If pNomeGrid.RowSel > 0 Then
			' Setting Row and Col points Text at the receipt cell of the selected row.
			pNomeGrid.Row = pNomeGrid.RowSel
			pNomeGrid.Col = pNrColReciboGrid
			If pNomeGrid.Text <> "" Then
				' A row is inserted only when fBuscaRetorno5000 returns true for the return event
				' and this receipt. An empty receipt skips the lookup entirely.
				If fBuscaRetorno5000(pEventoRetorno, pNomeGrid.Text) Then
					' Calling events other than S-1299 store worker CPF, name and indApuracao. The
					' S-1299 branch writes a shorter column list without them.
					If pEventoChamada <> "S-1299" Then
						sSQL = System.String.Empty
						sSQL = sSQL & " INSERT INTO ESO_TEMP_RETORNO_5000 (NroEstacao, "
						sSQL = sSQL & " EventoChamada, EventoRetorno, nrReciboRetorno, "
						sSQL = sSQL & " CodEmpresa, Competencia, NroFilial, cpfTrab, "
						sSQL = sSQL & " nomeTrab, indApuracao, perApur, tpInscricao, "
						sSQL = sSQL & " nrInscricao) Values ("
						sSQL = sSQL & "%" & HSIS.NroEstacao & ", "
						sSQL = sSQL & "$[" & pEventoChamada & "], "
						sSQL = sSQL & "$[" & pEventoRetorno & "], "
						sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColReciboGrid) & "],"
						sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColEmpresaGrid) & "], "
						sSQL = sSQL & "%" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColCompetenciaGrid) & ", "
						sSQL = sSQL & "%" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColFilialGrid) & ", "
						sSQL = sSQL & "%" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColCPFGrid) & ","
						sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColNomeTrabGrid) & "], "
						' Only the first character of the cell is stored, so a cell reading "2 -
						' X" is saved as 2.
						sSQL = sSQL & "%" & Left(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColIndApuracaoGrid), 1) & ", "
						sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColPerApurGrid) & "], "
						sSQL = sSQL & "%" & Left(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColTpInscricaoGrid), 1) & ", "
						sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColNrInscricaoGrid) & "])"
						
						' EXECUTA O SCRIPT SQL.
						If oSQL.CR_Traduz(sSQL, False) Then
							HSIS.BDConexao.Execute(oSQL.CR_SQLGerado)
						Else
							oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
							Exit Sub
						End If
					Else
						sSQL = System.String.Empty
						sSQL = sSQL & " INSERT INTO ESO_TEMP_RETORNO_5000 (NroEstacao, "
						sSQL = sSQL & " EventoChamada, EventoRetorno, nrReciboRetorno, "
						sSQL = sSQL & " CodEmpresa, Competencia, NroFilial, tpInscricao, "
						sSQL = sSQL & " perApur, nrInscricao) Values ("
						sSQL = sSQL & "%" & HSIS.NroEstacao & ", "
						sSQL = sSQL & "$[" & pEventoChamada & "], "
						sSQL = sSQL & "$[" & pEventoRetorno & "], "
						sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColReciboGrid) & "],"
						sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColEmpresaGrid) & "], "
						' Slashes are stripped from the competence, so "12/34" is stored as 1234.
						sSQL = sSQL & "%" & Replace(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColCompetenciaGrid), "/", "") & ", "
						sSQL = sSQL & "%" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColFilialGrid) & ", "
						sSQL = sSQL & "%" & Left(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColTpInscricaoGrid), 1) & ", "
						' Slashes in the period become hyphens, so "ab/cd" is stored as "ab-cd".
						sSQL = sSQL & "$[" & Replace(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColPerApurGrid), "/", "-") & "], "
						sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColNrInscricaoGrid) & "])"
						
						' EXECUTA O SCRIPT SQL.
						If oSQL.CR_Traduz(sSQL, False) Then
							HSIS.BDConexao.Execute(oSQL.CR_SQLGerado)
						Else
							oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
							Exit Sub
						End If
					End If
					' The flag is set only after the insert ran, so the report opens only when at
					' least one row was written.
					bTemDados = True
					
				End If
			End If
		Else
			' With no selection and calling event S-1299, nothing is inserted, and the user gets
			' the no-data message.
			If pEventoChamada <> "S-1299" Then
				' The scan runs from row 1 to Rows - 1, so the header row is skipped.
				For iLinha = 1 To pNomeGrid.Rows - 1
					pNomeGrid.Row = iLinha
					pNomeGrid.Col = pNrColReciboGrid
					
					If pNomeGrid.Text <> "" Then
						If fBuscaRetorno5000(pEventoRetorno, pNomeGrid.Text) Then
							sSQL = System.String.Empty
							sSQL = sSQL & " INSERT INTO ESO_TEMP_RETORNO_5000 (NroEstacao, "
							sSQL = sSQL & " EventoChamada, EventoRetorno, nrReciboRetorno, "
							sSQL = sSQL & " CodEmpresa, Competencia, NroFilial, cpfTrab, "
							sSQL = sSQL & " nomeTrab, indApuracao, perApur, tpInscricao, "
							sSQL = sSQL & " nrInscricao) Values ("
							sSQL = sSQL & "%" & HSIS.NroEstacao & ", "
							sSQL = sSQL & "$[" & pEventoChamada & "], "
							sSQL = sSQL & "$[" & pEventoRetorno & "], "
							sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(iLinha, pNrColReciboGrid) & "],"
							sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(iLinha, pNrColEmpresaGrid) & "], "
							sSQL = sSQL & "%" & pNomeGrid.TextMatrix(iLinha, pNrColCompetenciaGrid) & ", "
							sSQL = sSQL & "%" & pNomeGrid.TextMatrix(iLinha, pNrColFilialGrid) & ", "
							sSQL = sSQL & "%" & pNomeGrid.TextMatrix(iLinha, pNrColCPFGrid) & ","
							sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(iLinha, pNrColNomeTrabGrid) & "], "
							sSQL = sSQL & "%" & Left(pNomeGrid.TextMatrix(iLinha, pNrColIndApuracaoGrid), 1) & ", "
							sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(iLinha, pNrColPerApurGrid) & "], "
							sSQL = sSQL & "%" & Left(pNomeGrid.TextMatrix(iLinha, pNrColTpInscricaoGrid), 1) & ", "
							sSQL = sSQL & "$[" & pNomeGrid.TextMatrix(iLinha, pNrColNrInscricaoGrid) & "])"
							
							' EXECUTA O SCRIPT SQL.
							If oSQL.CR_Traduz(sSQL, False) Then
								HSIS.BDConexao.Execute(oSQL.CR_SQLGerado)
							Else
								oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
								Exit Sub
							End If
							' A single accepted row is enough to enable the report. A failed
							' insert leaves the sub before this point.
							bTemDados = True
						End If
					End If
					
				Next 
			End If
		End If
		' Report preview is set up only when this run inserted data.
		If bTemDados Then
			
			' CRIA A VARIÁVEL OREL E CARREGA O RELATÓRIO.
			oRelat = New CRRelMgr80.CRGerenciadorRelatorios
			CR_s77SetRPreviewDim(oRelat, "Eventos Retorno 5000")
			
			' ESTABELECE UMA CONEXÃO COM O SERVIDOR SQL SERVER
			oRelat.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
			
			' CARREGA AS FÓRMULAS QUE SERÃO UTILIZADAS NA SELEÇÃO
			sSelecao = ""
			' The selection repeats the three delete keys, so the report reads exactly the rows
			' written in this run.
			sSelecao = sSelecao & "{ESO_TEMP_RETORNO_5000.NroEstacao} = " & HSIS.NroEstacao & " "
			sSelecao = sSelecao & "and {ESO_TEMP_RETORNO_5000.EventoChamada} = '" & pEventoChamada & "' "
			sSelecao = sSelecao & "and {ESO_TEMP_RETORNO_5000.EventoRetorno} = '" & pEventoRetorno & "' "
			
			' The return event picks the report template, and only six return events are mapped to
			' a template name.
			If pEventoRetorno = "S-5012" Then
				sNomeRelatorio = "eso_5012_v221"
			ElseIf pEventoRetorno = "S-5011" Then 
				sNomeRelatorio = "eso_5011_v300"
			ElseIf pEventoRetorno = "S-5002" Then 
				sNomeRelatorio = "eso_5002_v300"
			ElseIf pEventoRetorno = "S-5001" Then 
				sNomeRelatorio = "eso_5001_v300"
			ElseIf pEventoRetorno = "S-5003" Then 
				sNomeRelatorio = "eso_5003_v300"
			ElseIf pEventoRetorno = "S-5013" Then 
				sNomeRelatorio = "eso_5013_v300"
			End If
			
			oRelat.SelectionFormula = sSelecao
			' Single quotes in the company name are doubled to keep the formula literal valid, so
			' A'B becomes A''B.
			oRelat.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)
			oRelat.ReportFileName = CR_f76MontaNomeExterno(sNomeRelatorio, False, 0)
			
			' When Action(1) fails, the report manager's own error code and message are shown
			' instead of the SQL error.
			If Not oRelat.Action(1) Then
				oErr.CR_ExibeErros(oRelat.CodErro, oRelat.MsgErro, 16, "Impressão", 0)
			End If
		Else
			' Reached when no row was inserted, whether because of S-1299, empty receipts, or
			' receipts the lookup rejected.
			VBLibrary.VB6Methods.MsgBox6("Não existe evento de retorno para a geração selecionada!", MsgBoxStyle.Information, Nothing)
		End If
		' Clearing RowSel makes the next call process every row unless the user selects a row
		' again. This line is not reached after an SQL error.
		pNomeGrid.RowSel = 0
	End Sub
End Module
