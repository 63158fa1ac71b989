' Fills a scratch table, scoped to this workstation, with one row per grid line whose receipt has
' a return, then prints a report over those rows. The routine first deletes any rows left from an
' earlier run for the same workstation and calling/return event pair. It then inserts either the
' selected grid row or every data row, and only for receipts that fBuscaRetorno5000 accepts. Each
' statement is written with % and $[ ] markers, passed through oSQL.CR_Traduz, and run on
' HSIS.BDConexao. If any row was inserted, a report filtered to the same scope is opened;
' otherwise a message is shown.
Imports ADODB
Partial Module CR77Lib
    ''' <summary>
    ''' Each integer parameter is a column index into the grid. pNomeGrid must expose RowSel, Row,
    ''' Col, Text, Rows and TextMatrix, because it is accessed late-bound as Object.
    ''' </summary>
    Public Sub pCarregaTempRetorno(pEventoChamada$, pEventoRetorno$, ByRef pNomeGrid As Object, pNrColReciboGrid As Integer, pNrColEmpresaGrid As Integer, pNrColCompetenciaGrid As Integer, pNrColFilialGrid As Integer, pNrColCPFGrid As Integer, ByRef pNrColNomeTrabGrid As Integer, ByRef pNrColIndApuracaoGrid As Integer, pNrColPerApurGrid As Integer, pNrColTpInscricaoGrid As Integer, pNrColNrInscricaoGrid As Integer)
        Dim lSQL$, lLinha%
        Dim lTemLinha As Boolean = False
        Dim lNomePaginaWeb As String = "", lFormulaRelatorio As String = ""
        Dim lRelatorio As CRRelMgr80.CRGerenciadorRelatorios

        '  Deleta Dados Anteriores
        lSQL = ""
        ' The delete uses the same three keys that the report filter uses later. Without it, the
        ' report would also list rows from an earlier run for this workstation and event pair.
        ' Rows of other workstations are left untouched.
        lSQL = lSQL & " DELETE FROM ESO_TEMP_RETORNO_5000"
        lSQL = lSQL & " WHERE NroEstacao = %" & HSIS.NroEstacao
        lSQL = lSQL & " AND EventoChamada = $[" & pEventoChamada & "]"
        lSQL = lSQL & " AND EventoRetorno = $[" & pEventoRetorno & "]"
        ' CR_Traduz returns False when it cannot build the final SQL. In that case error 1019 is
        ' shown with its message and the generated text, and the routine exits before the grid is
        ' read.
        If oSQL.CR_Traduz(lSQL, False) Then
            HSIS.BDConexao.Execute(oSQL.CR_SQLGerado, , ADODB.ExecuteOptionEnum.adOptionUnspecified)
        Else
            oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
            Exit Sub
        End If

        '  Popula a tabela
        If pNomeGrid.RowSel > 0 Then
            ' Row and Col are positioned so that Text returns the receipt cell of the selected
            ' row.
            pNomeGrid.Row = pNomeGrid.RowSel
            pNomeGrid.Col = pNrColReciboGrid
            If pNomeGrid.Text <> "" Then
                ' Rows whose receipt fails this lookup are skipped silently, and lTemLinha stays
                ' False for them.
                If fBuscaRetorno5000(pEventoRetorno, pNomeGrid.Text) Then
                    ' This branch fills cpfTrab, nomeTrab and indApuracao. The S-1299 branch below
                    ' leaves those columns out of the insert.
                    If pEventoChamada <> "S-1299" Then
                        lSQL = ""
                        lSQL = lSQL & " INSERT INTO ESO_TEMP_RETORNO_5000 (NroEstacao, "
                        lSQL = lSQL & " EventoChamada, EventoRetorno, nrReciboRetorno, "
                        lSQL = lSQL & " CodEmpresa, Competencia, NroFilial, cpfTrab, "
                        lSQL = lSQL & " nomeTrab, indApuracao, perApur, tpInscricao, "
                        lSQL = lSQL & " nrInscricao) Values ("
                        lSQL = lSQL & "%" & HSIS.NroEstacao & ", "
                        lSQL = lSQL & "$[" & pEventoChamada & "], "
                        lSQL = lSQL & "$[" & pEventoRetorno & "], "
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColReciboGrid) & "],"
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColEmpresaGrid) & "], "
                        lSQL = lSQL & "%" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColCompetenciaGrid) & ", "
                        lSQL = lSQL & "%" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColFilialGrid) & ", "
                        lSQL = lSQL & "%" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColCPFGrid) & ","
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColNomeTrabGrid) & "], "
                        ' Only the first character of the cell is stored. For example, a cell
                        ' reading "1 - abc" contributes just "1". The same applies to tpInscricao.
                        lSQL = lSQL & "%" & Left(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColIndApuracaoGrid), 1) & ", "
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColPerApurGrid) & "], "
                        lSQL = lSQL & "%" & Left(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColTpInscricaoGrid), 1) & ", "
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColNrInscricaoGrid) & "])"
                        If oSQL.CR_Traduz(lSQL, False) Then
                            HSIS.BDConexao.Execute(oSQL.CR_SQLGerado, , ADODB.ExecuteOptionEnum.adOptionUnspecified)
                        Else
                            oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
                            Exit Sub
                        End If
                    Else
                        lSQL = ""
                        lSQL = lSQL & " INSERT INTO ESO_TEMP_RETORNO_5000 (NroEstacao, "
                        lSQL = lSQL & " EventoChamada, EventoRetorno, nrReciboRetorno, "
                        lSQL = lSQL & " CodEmpresa, Competencia, NroFilial, tpInscricao, "
                        lSQL = lSQL & " perApur, nrInscricao) Values ("
                        lSQL = lSQL & "%" & HSIS.NroEstacao & ", "
                        lSQL = lSQL & "$[" & pEventoChamada & "], "
                        lSQL = lSQL & "$[" & pEventoRetorno & "], "
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColReciboGrid) & "],"
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColEmpresaGrid) & "], "
                        ' For S-1299, the competence cell has its slashes stripped before use. For
                        ' example, "ab/cd" is inserted as "abcd".
                        lSQL = lSQL & "%" & Replace(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColCompetenciaGrid), "/", "") & ", "
                        lSQL = lSQL & "%" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColFilialGrid) & ", "
                        lSQL = lSQL & "%" & Left(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColTpInscricaoGrid), 1) & ", "
                        ' Slashes in the period cell become hyphens, so "ab/cd" is stored as
                        ' "ab-cd". The other branches insert the period text unchanged.
                        lSQL = lSQL & "$[" & Replace(pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColPerApurGrid), "/", "-") & "], "
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(pNomeGrid.RowSel, pNrColNrInscricaoGrid) & "])"
                        If oSQL.CR_Traduz(lSQL, False) Then
                            HSIS.BDConexao.Execute(oSQL.CR_SQLGerado, , ADODB.ExecuteOptionEnum.adOptionUnspecified)
                        Else
                            oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
                            Exit Sub
                        End If
                    End If
                    ' The flag is raised once an insert succeeds. A failed translation has already
                    ' left the routine by this point.
                    lTemLinha = True
                End If
            End If
        ElseIf pEventoChamada <> "S-1299" Then
            ' The loop starts at row 1, so row 0 is never read as data. It runs up to Rows - 1
            ' inclusive.
            For lLinha = 1 To pNomeGrid.Rows - 1
                pNomeGrid.Row = lLinha
                pNomeGrid.Col = pNrColReciboGrid
                If pNomeGrid.Text <> "" Then
                    If fBuscaRetorno5000(pEventoRetorno, pNomeGrid.Text) Then
                        lSQL = ""
                        lSQL = lSQL & " INSERT INTO ESO_TEMP_RETORNO_5000 (NroEstacao, "
                        lSQL = lSQL & " EventoChamada, EventoRetorno, nrReciboRetorno, "
                        lSQL = lSQL & " CodEmpresa, Competencia, NroFilial, cpfTrab, "
                        lSQL = lSQL & " nomeTrab, indApuracao, perApur, tpInscricao, "
                        lSQL = lSQL & " nrInscricao) Values ("
                        lSQL = lSQL & "%" & HSIS.NroEstacao & ", "
                        lSQL = lSQL & "$[" & pEventoChamada & "], "
                        lSQL = lSQL & "$[" & pEventoRetorno & "], "
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(lLinha, pNrColReciboGrid) & "],"
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(lLinha, pNrColEmpresaGrid) & "], "
                        lSQL = lSQL & "%" & pNomeGrid.TextMatrix(lLinha, pNrColCompetenciaGrid) & ", "
                        lSQL = lSQL & "%" & pNomeGrid.TextMatrix(lLinha, pNrColFilialGrid) & ", "
                        lSQL = lSQL & "%" & pNomeGrid.TextMatrix(lLinha, pNrColCPFGrid) & ","
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(lLinha, pNrColNomeTrabGrid) & "], "
                        lSQL = lSQL & "%" & Left(pNomeGrid.TextMatrix(lLinha, pNrColIndApuracaoGrid), 1) & ", "
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(lLinha, pNrColPerApurGrid) & "], "
                        lSQL = lSQL & "%" & Left(pNomeGrid.TextMatrix(lLinha, pNrColTpInscricaoGrid), 1) & ", "
                        lSQL = lSQL & "$[" & pNomeGrid.TextMatrix(lLinha, pNrColNrInscricaoGrid) & "])"
                        If oSQL.CR_Traduz(lSQL, False) Then
                            HSIS.BDConexao.Execute(oSQL.CR_SQLGerado, , ADODB.ExecuteOptionEnum.adOptionUnspecified)
                        Else
                            oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
                            Exit Sub
                        End If
                        ' Any single inserted row is enough for the report to be produced.
                        lTemLinha = True
                    End If
                End If
            Next
        End If
        ' The report is opened only if at least one row was written to the scratch table during
        ' this run.
        If lTemLinha Then
            'Emissao dos Relatórios
            lRelatorio = New CRRelMgr80.CRGerenciadorRelatorios
            ' A report manager is created and set up for preview under the given title before the
            ' database logon below.
            CR_s77SetRPreviewDim(lRelatorio, "Eventos Retorno 5000")

            'Login no banco de dados
            lRelatorio.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)

            lFormulaRelatorio = ""
            ' This formula matches the delete's scope: workstation plus calling and return event.
            ' The report therefore sees only the rows inserted just above.
            lFormulaRelatorio = lFormulaRelatorio & "{ESO_TEMP_RETORNO_5000.NroEstacao} = " & HSIS.NroEstacao & " "
            lFormulaRelatorio = lFormulaRelatorio & "and {ESO_TEMP_RETORNO_5000.EventoChamada} = '" & pEventoChamada & "' "
            lFormulaRelatorio = lFormulaRelatorio & "and {ESO_TEMP_RETORNO_5000.EventoRetorno} = '" & pEventoRetorno & "' "

            ' The return event code selects the report file name. A code not listed here leaves
            ' lNomePaginaWeb empty, and that empty name is still passed to CR_f76MontaNomeExterno.
            If pEventoRetorno = "S-5012" Then
                lNomePaginaWeb = "eso_5012_v221"
            ElseIf pEventoRetorno = "S-5011" Then
                lNomePaginaWeb = "eso_5011_v221"
            ElseIf pEventoRetorno = "S-5002" Then
                lNomePaginaWeb = "eso_5002_v221"
            ElseIf pEventoRetorno = "S-5001" Then
                lNomePaginaWeb = "eso_5001_v221"
            ElseIf pEventoRetorno = "S-5003" Then
                lNomePaginaWeb = "eso_5003"
            ElseIf pEventoRetorno = "S-5013" Then
                lNomePaginaWeb = "eso_5013"
            End If

            lRelatorio.SelectionFormula = lFormulaRelatorio
            ' Single quotes in the company name are doubled so the name stays inside the quoted
            ' formula literal. For example, O'Neil becomes O''Neil.
            lRelatorio.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)

            lRelatorio.ReportFileName = CR_f76MontaNomeExterno(lNomePaginaWeb, False, 0)

            ' When Action(1) returns False, the report manager's own error code and message are
            ' shown.
            If Not lRelatorio.Action(1) Then oErr.CR_ExibeErros(lRelatorio.CodErro, lRelatorio.MsgErro, 16, "Impressão", 0)
        Else
            VBLibrary.VB6Methods.MsgBox6("Não existe evento de retorno para a geração selecionada!", MsgBoxStyle.Information, Nothing)
        End If

        ' The selection is cleared whether or not the report ran. Only the early exits after a
        ' failed CR_Traduz skip this reset.
        pNomeGrid.RowSel = 0
    End Sub

End Module
