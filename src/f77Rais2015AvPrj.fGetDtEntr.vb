' Works out when an employee entered their current branch for a yearly RAIS-style report and how
' that entry is coded. It fills oRais.dtAdm, oRais.TpAdm, oRais.CodEmpresaAnt and
' oRais.NroFilialAnt, plus the form-level dtEntrada and primMes. It starts from the contract start
' date on the current dsetrat row and then refines it by walking the employee's HIST_MOVIMENTACAO
' entry and exit records. dsetrat must already be on the employee's row, and dtInicio, DtFinal and
' sCodEmp must be set before the call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary
Imports CR77Lib
Imports CR77LibLogin
Partial Friend Class f77Rais2015AvPrj
	Inherits VBLibrary.VB6Form

#Region "Código das Planilhas"
#Region "Parte A - SRE"
    ''' <summary>
    ''' Returns 0 on success. Returns -1 when the error handler neither retries nor resumes. The
    ''' results go only into shared state, so callers must read oRais, dtEntrada and primMes
    ''' afterwards.
    ''' </summary>
    Private Function fGetDtEntr() As Short
        On Error GoTo Erros
        ' In VB.NET all three variables are Recordsets. dsetrm0 holds the entry movements, dsetrm
        ' holds exit lookups and dsetsr holds the re-entry lookup.
        Dim dsetsr, dsetrm, dsetrm0 As ADODB.Recordset
        ' Makes sure the block that checks for a branch change runs only for the first movement
        ' dated on or after dtInicio.
        Dim flgTratar As Boolean = False

        'funcionario entrou na empesa
        oRais.dtAdm = VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Month(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Year(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "0000", 0, 0)
        ' oRais.dtAdm above is built as DDMMYYYY, so a start of 7 March 2015 becomes "07032015".
        ' dtEntrada keeps the raw field value.
        dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value
        ' A null admission type falls back to "00", and so does a blank code returned by
        ' fGetCodRAIS.
        If Not IsDbNull(dsetrat.Fields("pffRAISTpAdmissao").Value) Then
            vrCodRAIS = fGetCodRAIS("TPADRAIS", dsetrat.Fields("pffRAISTpAdmissao").Value)
            If Trim(vrCodRAIS) = "" Then
                oRais.TpAdm = "00"
            Else
                ' Left-pads to two characters and keeps only the last two. A code "2" becomes "02"
                ' and "123" becomes "23".
                oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
            End If
        Else
            oRais.TpAdm = "00"
        End If

        ' These defaults name the current company and branch. Any later branch that wins
        ' overwrites them with the same values.
        oRais.CodEmpresaAnt = sCodEmp
        oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value

        'se a data de inicio do contrato maior q a data de entrada do periodo, o periodo é o mes de entrada do funcionario na empesa
        If VB6Methods.Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
            ' Both dates are formatted as zero-padded "yyyy/mm/dd", so comparing the strings
            ' matches comparing the dates: "2015/03/07" >= "2015/01/01" gives primMes = 3.
            primMes = Month(CDate(dsetrat.Fields("pfuDtInicioContrato").Value))

            'o período é o mes 1 (inicio do ano)
        Else
            ' A contract that started before the period counts from the first month.
            primMes = 1
        End If

        ' Entry movements for this person and company up to the period end. sCodEmp has its quotes
        ' doubled so it cannot break the string literal.
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)

        ' The four entry types. Their exit counterparts ending in S are queried further down.
        Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
        ' Ascending order matters. Among the movements before dtInicio, the last one at the
        ' current branch is the one that sticks.
        Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
        dsetrm0 = HSIS.BDConexao.Execute(Sql, , 0)

        ' With no movements at all, the contract-based values set above stand.
        If Not dsetrm0.EOF Then
            'Listando todos as movimentações para ver se há mudanças de filial
            Do Until dsetrm0.EOF
                ' This is a movement from before the period.
                If VB6Methods.Format6(dsetrm0.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    ' A movement at another branch before the period changes nothing.
                    If dsetrm0.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then 'se o fucionário não mudou de filial
                        oRais.dtAdm = VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Month(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Year(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
                        dtEntrada = dsetrm0.Fields("hmvDataMovimentacao").Value
                        If Not IsDbNull(dsetrm0.Fields("hmvCodMovimRAIS").Value) Then
                            vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetrm0.Fields("hmvCodMovimRAIS").Value)
                            If Trim(vrCodRAIS) = "" Then
                                oRais.TpAdm = "00"
                            Else
                                oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
                            End If
                        Else
                            oRais.TpAdm = "00"
                        End If
                        'se a data de inicio do contrato maior q a data de entrada do periodo, o periodo é o mes de entrada do funcionario na empesa
                        If VB6Methods.Format6(dsetrm0.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                            ' For movements before dtInicio this always lands on 1. The comparison
                            ' is kept for symmetry with the other paths.
                            primMes = Month(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value))
                        Else
                            primMes = 1
                        End If
                        oRais.CodEmpresaAnt = sCodEmp
                        oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                    End If

                Else
                    '************************************************* 01
                    If Not flgTratar Then
                        ' From here on every movement is inside the period.
                        flgTratar = True
                        ' The first in-period entry is at a different branch. Check whether the
                        ' latest exit up to that date was from the current branch.
                        If dsetrm0.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then
                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(CStr(dsetrm0.Fields("hmvDataMovimentacao").Value), HSIS.BDClasse)

                            Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                            Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                            ' Descending order puts the most recent exit first.
                            Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
                            dsetrm = HSIS.BDConexao.Execute(Sql, , 0)
                            If Not dsetrm.EOF Then
                                ' If the latest exit was from the current branch, the loop stops
                                ' and the values gathered from earlier movements are kept.
                                If dsetrm.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                                    Exit Do
                                Else
                                    'não é com esta filial e não é saida a ultima movi, tem que achar a entradadessa filial
                                End If
                            End If
                        End If
                    End If
                    '*********************************************** 01

                    If dsetrm0.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then

                        ' Looks for the most recent exit from the current branch on or before this
                        ' entry's date. That would mean the employee left and came back.
                        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                        Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                        Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(CStr(dsetrm0.Fields("hmvDataMovimentacao").Value), HSIS.BDClasse)

                        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
                        ' dsetrm may still be open from the branch-change check, so it is closed
                        ' before being reassigned.
                        If Not dsetrm Is Nothing AndAlso dsetrm.State = ADODB.ObjectStateEnum.adStateOpen Then dsetrm.Close()
                        dsetrm = HSIS.BDConexao.Execute(Sql, , 0)

                        ' An exit exists. Look for the earliest entry at this branch between
                        ' dtInicio and that exit.
                        If Not dsetrm.EOF Then
                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                            Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(CStr(dsetrm.Fields("hmvDataMovimentacao").Value), HSIS.BDClasse)
                            ' Example: with dtInicio 2015/01/01 and an exit on 2015/05/10, entries
                            ' from 2015/01/01 to 2015/05/10 at this branch qualify. The ascending
                            ' order picks the earliest one.
                            Sql = Sql & " AND hmvDataMovimentacao >= " & oLib.CR_FormatData(CStr(dtInicio), HSIS.BDClasse)
                            Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
                            Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
                            Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
                            dsetsr = HSIS.BDConexao.Execute(Sql, , 0)
                            ' The earliest in-window entry becomes the admission date, and its
                            ' movement code becomes TpAdm.
                            If Not dsetsr.EOF Then
                                oRais.dtAdm = VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(CDate(dsetsr.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Month(CDate(dsetsr.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Year(CDate(dsetsr.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
                                dtEntrada = dsetsr.Fields("hmvDataMovimentacao").Value
                                If Not IsDbNull(dsetsr.Fields("hmvCodMovimRAIS").Value) Then
                                    vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetsr.Fields("hmvCodMovimRAIS").Value)
                                    If Trim(vrCodRAIS) = "" Then
                                        oRais.TpAdm = "00"
                                    Else
                                        oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
                                    End If
                                Else
                                    oRais.TpAdm = "00"
                                End If

                                'se a data de inicio do contrato maior q a data de entrada do periodo, o periodo é o mes de entrada do funcionario na empesa
                                If VB6Methods.Format6(dsetsr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                    primMes = Month(CDate(dsetsr.Fields("hmvDataMovimentacao").Value))

                                Else
                                    primMes = 1
                                End If
                                oRais.CodEmpresaAnt = sCodEmp
                                oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                ' A same-branch in-period movement always ends the search,
                                ' whichever sub-path set the values.
                                Exit Do
                            Else
                                ' No entry falls inside the window, so the current in-period
                                ' movement itself is used.
                                oRais.dtAdm = VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Month(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Year(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
                                dtEntrada = dsetrm0.Fields("hmvDataMovimentacao").Value
                                If Not IsDbNull(dsetrm0.Fields("hmvCodMovimRAIS").Value) Then
                                    vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetrm0.Fields("hmvCodMovimRAIS").Value)
                                    If Trim(vrCodRAIS) = "" Then
                                        oRais.TpAdm = "00"
                                    Else
                                        oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
                                    End If
                                Else
                                    oRais.TpAdm = "00"
                                End If

                                'se a data de inicio do contrato maior q a data de entrada do periodo, o periodo é o mes de entrada do funcionario na empesa
                                If VB6Methods.Format6(dsetrm0.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                    primMes = Month(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value))

                                Else
                                    primMes = 1
                                End If
                                oRais.CodEmpresaAnt = sCodEmp
                                oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                Exit Do
                            End If
                        Else
                            ' The branch has no earlier exit, so this first in-period entry at the
                            ' current branch is the admission.
                            oRais.dtAdm = VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Day(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Month(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.DateAndTime.Year(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value)), "0000", 0, 0)
                            dtEntrada = dsetrm0.Fields("hmvDataMovimentacao").Value
                            If Not IsDbNull(dsetrm0.Fields("hmvCodMovimRAIS").Value) Then
                                vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetrm0.Fields("hmvCodMovimRAIS").Value)
                                If Trim(vrCodRAIS) = "" Then
                                    oRais.TpAdm = "00"
                                Else
                                    oRais.TpAdm = VB.Right("00" & Trim(vrCodRAIS), 2)
                                End If
                            Else
                                oRais.TpAdm = "00"
                            End If

                            'se a data de inicio do contrato maior q a data de entrada do periodo, o periodo é o mes de entrada do funcionario na empesa
                            If VB6Methods.Format6(dsetrm0.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                primMes = Month(CDate(dsetrm0.Fields("hmvDataMovimentacao").Value))

                            Else
                                primMes = 1
                            End If
                            oRais.CodEmpresaAnt = sCodEmp
                            oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                            Exit Do
                        End If
                    End If
                End If
                ' Only rows that are before the period at another branch, or in the period at
                ' another branch, reach this point and move on.
                dsetrm0.MoveNext()
                VB6Methods.DoEvents6()
            Loop
        End If
        ' Reached after the loop ends or after Exit Do. Execution then falls through into the
        ' cleanup below.
        fGetDtEntr = 0
' Both success and unhandled errors pass through here, so all three recordsets are closed and
' released on either path.
CloseRecordset:

        ' The state is checked before Close, so recordsets that were never opened, or were already
        ' closed, are skipped.
        If Not dsetrm0 Is Nothing AndAlso dsetrm0.State = ADODB.ObjectStateEnum.adStateOpen Then dsetrm0.Close()
        If Not dsetrm Is Nothing AndAlso dsetrm.State = ADODB.ObjectStateEnum.adStateOpen Then dsetrm.Close()
        If Not dsetsr Is Nothing AndAlso dsetsr.State = ADODB.ObjectStateEnum.adStateOpen Then dsetsr.Close()
        dsetrm0 = Nothing
        dsetrm = Nothing
        dsetsr = Nothing

        Exit Function
Erros:
        Dim iResp As Short
        ' The error report includes the person code and external registration from dsetrat. The
        ' handler's return value decides what happens next.
        iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Entrada  Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case iResp
            ' 4 re-executes the statement that failed.
            Case 4 ' Handle
                Resume
            Case 5 ' Resume
                ' 5 continues with the statement after the one that failed.
                Resume Next
        End Select
        ' Any other answer marks failure and still closes the recordsets.
        fGetDtEntr = -1
        Resume CloseRecordset
        Resume
    End Function

#End Region

#End Region

End Class
