' Works out the admission date and RAIS admission type reported for the employee in the current
' dsetrat row. It starts from the contract start date, then refines the result from the entry and
' exit rows of HIST_MOVIMENTACAO. fGetDtEntr relies on form-level state being set beforehand:
' dsetrat positioned on the employee, sCodEmp, dtInicio, DtFinal and oRais. It writes oRais.dtAdm,
' oRais.TpAdm, oRais.CodEmpresaAnt, oRais.NroFilialAnt, dtEntrada and primMes, and each later step
' overwrites what an earlier one set. Codes are mapped through fGetCodRAIS, and the three
' recordsets are closed at Sair on both the normal and the default error path.
Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic

Partial Friend Class f77Rais2018AvPrj
	Inherits VBLibrary.VB6Form
	
    ''' <summary>
    ''' Returns 0 when the search finishes. Returns -1 when an error occurs and the error handler
    ''' chooses neither to retry nor to resume after the failing line.
    ''' </summary>
    Private Function fGetDtEntr() As Short
        On Error GoTo Trata_Erro

        Dim dsetmov As ADODB.Recordset
        Dim dsetAux As ADODB.Recordset
        Dim dsetAux2 As ADODB.Recordset
        ' Set by the first movement dated on or after dtInicio, so the branch-change check below
        ' runs for that movement only.
        Dim btemmov As Boolean

        btemmov = False

        ' The default admission date is the contract start as ddmmyyyy, each part zero padded; 5
        ' March 2018 gives "05032018".
        oRais.dtAdm = VB6Methods.Format6(Day(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "0000", 0, 0)
        dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value

        If Not IsDBNull(dsetrat.Fields("pffRAISTpAdmissao").Value) Then

            ' fGetCodRAIS maps the stored admission type through the TPADRAIS table. A blank
            ' result falls back to "00".
            vrCodRAIS = fGetCodRAIS("TPADRAIS", dsetrat.Fields("pffRAISTpAdmissao").Value)
            If Trim(vrCodRAIS) = "" Then
                oRais.TpAdm = "00"
            Else
                ' Left-pads or truncates to two characters: "2" becomes "002" and then "02", "10"
                ' stays "10", and "123" becomes "23".
                oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
            End If

        Else
            oRais.TpAdm = "00"
        End If

        ' The previous company and branch default to the current ones. Every later overwrite of
        ' dtAdm sets them again to the same values.
        oRais.CodEmpresaAnt = sCodEmp
        oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value

        'Caso seja a primeira contratação do funcionário elemina os ultimos demitidos
        'Como não tem histórico de movimentações pega registros de tpAdmissão do filtro e 
        'data de admição será a data da primeira admissão do funcionário
        If VB6Methods.Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
            ' Dates are compared as yyyy/mm/dd strings, which sort like the dates because every
            ' part is zero padded. A start of 2018/03/05 against a dtInicio of 2018/01/01 gives
            ' primMes 3, while a start in 2015 gives 1.
            primMes = Month(dsetrat.Fields("pfuDtInicioContrato").Value)
        Else
            primMes = 1
        End If
        ' Fetches this person's entry movements (CE, FE, IE, TE) in sCodEmp up to DtFinal, oldest
        ' first, so the loop sees them in date order.
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        ' Single quotes in the company code are doubled so that the SQL literal stays closed.
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
        Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
        dsetmov = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        If Not dsetmov.EOF Then
            Do While (Not dsetmov.EOF)
                ' Entries dated before the period only overwrite the defaults when they are at the
                ' current branch, and the loop then continues. Because rows come oldest first, the
                ' latest one wins. With entries at branch 1 on 2016/02/10 and 2017/06/01 and a
                ' dtInicio of 2018/01/01, dtAdm ends as "01062017".
                If VB6Methods.Format6(dsetmov.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    If dsetmov.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then

                        'Gera a data de admissão como a primeira admissão no ano e novo tipo de admissão
                        oRais.dtAdm = VB6Methods.Format6(Day(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
                        dtEntrada = dsetmov.Fields("hmvDataMovimentacao").Value

                        If Not IsDBNull(dsetmov.Fields("hmvCodMovimRAIS").Value) Then
                            ' Movement codes are mapped through the MOVRAIS table, not TPADRAIS as
                            ' for the contract default.
                            vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetmov.Fields("hmvCodMovimRAIS").Value)
                            If Trim(vrCodRAIS) = "" Then
                                oRais.TpAdm = "00"
                            Else
                                oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
                            End If
                        Else
                            oRais.TpAdm = "00"
                        End If
                        If VB6Methods.Format6(dsetmov.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                            primMes = Month(dsetmov.Fields("hmvDataMovimentacao").Value)
                        Else
                            primMes = 1
                        End If
                        oRais.CodEmpresaAnt = sCodEmp
                        oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                    End If
                Else
                    ' Only the first movement in the period reaches this check.
                    If btemmov = False Then
                        btemmov = True

                        'Verificar se em alguma remuneração houve alteração de filial independende de estar no período
                        If dsetmov.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then

                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(dsetmov.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
                            Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                            Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                            Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
                            dsetAux = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                            If Not dsetAux.EOF Then
                                If dsetAux.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                                    Exit Do
                                End If
                            End If
                        End If
                    End If

                    ' An entry in the period at the current branch ends the search in every path
                    ' below. An entry at another branch falls through to the next row.
                    If dsetmov.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then

                        'Se assim for coloca o tipo de entrada baseado na movimentação anterior
                        'Gera a data de admissão como a primeira admissão no ano e novo tipo de admissão
                        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                        Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                        Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(dsetmov.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
                        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
                        ' dsetAux can still be open from the branch-change query, so it is closed
                        ' before the variable is reused.
                        If Not dsetAux Is Nothing AndAlso dsetAux.State = ObjectStateEnum.adStateOpen Then dsetAux.Close()
                        dsetAux = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                        ' When such an exit exists, the earliest entry at this branch between
                        ' dtInicio and that exit's date is taken as the admission.
                        If Not dsetAux.EOF Then

                            'Caso seja a primeira contratação do funcionário elemina os ultimos demitidos
                            'Como não tem histórico de movimentações pega registros de tpAdmissão do filtro e 
                            'data de admição será a data da primeira admissão do funcionário
                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                            Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(dsetAux.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
                            Sql = Sql & " AND hmvDataMovimentacao >= " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
                            Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
                            Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
                            Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
                            dsetAux2 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                            ' Rows come oldest first, so the first row is the earliest entry in
                            ' that window.
                            If Not dsetAux2.EOF Then
                                oRais.dtAdm = VB6Methods.Format6(Day(CDate(dsetAux2.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dsetAux2.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(dsetAux2.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
                                dtEntrada = dsetAux2.Fields("hmvDataMovimentacao").Value
                                If Not IsDBNull(dsetAux2.Fields("hmvCodMovimRAIS").Value) Then
                                    vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetAux2.Fields("hmvCodMovimRAIS").Value)
                                    If Trim(vrCodRAIS) = "" Then
                                        oRais.TpAdm = "00"
                                    Else
                                        oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
                                    End If
                                Else
                                    oRais.TpAdm = "00"
                                End If

                                'Pegar o tpadmissão caso não tenha.
                                If VB6Methods.Format6(dsetAux2.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                    primMes = Month(dsetAux2.Fields("hmvDataMovimentacao").Value)
                                Else
                                    primMes = 1
                                End If
                                oRais.CodEmpresaAnt = sCodEmp
                                oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                ' Stops at the first decisive movement, so no later row in dsetmov
                                ' can change the result.
                                Exit Do
                            Else
                                ' No entry in that window, so the current movement itself is used
                                ' as the admission.
                                oRais.dtAdm = VB6Methods.Format6(Day(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
                                dtEntrada = dsetmov.Fields("hmvDataMovimentacao").Value
                                If Not IsDBNull(dsetmov.Fields("hmvCodMovimRAIS").Value) Then
                                    vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetmov.Fields("hmvCodMovimRAIS").Value)
                                    If Trim(vrCodRAIS) = "" Then
                                        oRais.TpAdm = "00"
                                    Else
                                        oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
                                    End If
                                Else
                                    oRais.TpAdm = "00"
                                End If

                                'Pegar o tpadmissão caso não tenha.
                                If VB6Methods.Format6(dsetmov.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                    primMes = Month(dsetmov.Fields("hmvDataMovimentacao").Value)
                                Else
                                    primMes = 1
                                End If
                                oRais.CodEmpresaAnt = sCodEmp
                                oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                Exit Do
                            End If
                        Else
                            ' No earlier exit from the current branch, so the current entry is
                            ' taken as the admission.
                            oRais.dtAdm = VB6Methods.Format6(Day(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(dsetmov.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
                            dtEntrada = dsetmov.Fields("hmvDataMovimentacao").Value
                            If Not IsDBNull(dsetmov.Fields("hmvCodMovimRAIS").Value) Then
                                vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetmov.Fields("hmvCodMovimRAIS").Value)
                                If Trim(vrCodRAIS) = "" Then
                                    oRais.TpAdm = "00"
                                Else
                                    oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
                                End If
                            Else
                                oRais.TpAdm = "00"
                            End If

                            'Pegar o tpadmissão caso não tenha.
                            If VB6Methods.Format6(dsetmov.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                primMes = Month(dsetmov.Fields("hmvDataMovimentacao").Value)
                            Else
                                primMes = 1
                            End If
                            oRais.CodEmpresaAnt = sCodEmp
                            oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                            Exit Do
                        End If
                    End If
                End If
                ' Moves to the next entry after any row that did not end the search, whether it
                ' was before the period or at another branch.
                dsetmov.MoveNext()
                VB6Methods.DoEvents6()
            Loop
        End If

        ' Reached either by Exit Do or after the last row. An empty dsetmov leaves the
        ' contract-based defaults in place.
        fGetDtEntr = 0

Sair:
        ' Each recordset is closed only if it was created and is still open. dsetAux and dsetAux2
        ' stay Nothing when their queries never ran.
        If Not dsetmov Is Nothing AndAlso dsetmov.State = ObjectStateEnum.adStateOpen Then dsetmov.Close()
        If Not dsetAux Is Nothing AndAlso dsetAux.State = ObjectStateEnum.adStateOpen Then dsetAux.Close()
        If Not dsetAux2 Is Nothing AndAlso dsetAux2.State = ObjectStateEnum.adStateOpen Then dsetAux2.Close()
        dsetmov = Nothing
        dsetAux = Nothing
        dsetAux2 = Nothing
        Exit Function

Trata_Erro:
        ' The error text quotes the person code and external registration number from dsetrat. A
        ' return of 4 retries the failing statement and 5 continues after it. Any other value
        ' makes the function return -1 and go through Sair for cleanup.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Entrada  Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetDtEntr = -1
        Resume Sair

    End Function

End Class
