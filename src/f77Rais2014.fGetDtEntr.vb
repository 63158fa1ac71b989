' Works out, for the employee row currently under dsetrat, the admission date, the two-digit
' admission type and the first month to report, and writes them to oRais and to the form fields
' dtEntrada and primMes. The contract start date gives the defaults. The entry movements (CE, FE,
' IE, TE) in HIST_MOVIMENTACAO are then walked in date order and may replace those defaults.
' Entries before dtInicio in the same branch keep overwriting them. The first entry on or after
' dtInicio settles the result, using extra queries for exit movements (CS, FS, IS, TS) and for
' later entries. The caller must already have set dsetrat, sCodEmp, dtInicio and DtFinal.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class f77Rais2014
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when the values were set and -1 when the error handler gives up; the results
    ''' themselves are read from oRais, dtEntrada and primMes, not from the return value.
    ''' </summary>
    Private Function fGetDtEntr() As Short
        On Error GoTo L1

        ' These hold the entry movements being walked, the exit movements looked up for a
        ' transfer, and the later entry chosen after an exit; all three are closed at L0.
        Dim dsetEntr As ADODB.Recordset
        Dim dsetEntrS As ADODB.Recordset
        Dim dsetPrim As ADODB.Recordset
        Dim FndTransf As Boolean

        ' Becomes True at the first entry dated on or after dtInicio, so the branch-transfer exit
        ' check runs at most once per call.
        FndTransf = False
        With oRais
            ' Default admission date from the contract start, built as ddmmyyyy; a start on 5
            ' March 2014 gives "05" & "03" & "2014" = "05032014".
            .dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetrat.Fields("pfuDtInicioContrato").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Month(dsetrat.Fields("pfuDtInicioContrato").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Year(dsetrat.Fields("pfuDtInicioContrato").Value), "0000", 0, 0)
            dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value
            ' A null admission type and a lookup that returns only blanks both end as "00".
            If Not IsDBNull(dsetrat.Fields("pffRAISTpAdmissao").Value) Then
                vrCodRAIS = fGetCodRAIS("TPADRAIS", CStr(dsetrat.Fields("pffRAISTpAdmissao").Value))
                If Trim(vrCodRAIS) = "" Then
                    .TpAdm = "00"
                Else
                    ' Left-pads the looked-up code to two characters: "2" becomes "002" and then
                    ' "02", "15" stays "15", and a longer code keeps only its last two characters.
                    .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(vrCodRAIS), 2)
                End If
            Else
                .TpAdm = "00"
            End If
            .CodEmpresaAnt = sCodEmp
            .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
        End With
        ' Dates are compared as zero-padded yyyy/mm/dd strings, so text order matches date order;
        ' a contract started 2014/03/05 with dtInicio 2014/01/01 gives primMes 3, while one
        ' started before dtInicio counts from month 1.
        If VBLibrary.VB6Methods.Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
            primMes = Microsoft.VisualBasic.Month(dsetrat.Fields("pfuDtInicioContrato").Value)
        Else
            primMes = 1
        End If

        'movimentações de entrada
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        ' Doubling apostrophes keeps a company code that contains a quote inside the SQL literal.
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
        ' CR_FormatData renders the date for the database type named by BDClasse, so every entry
        ' up to the end of the period is returned.
        Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
        ' Ascending order matters: the loop lets later pre-period entries overwrite earlier ones,
        ' and it decides at the first entry inside the period.
        Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
        dsetEntr = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        If Not dsetEntr.EOF Then
            While Not dsetEntr.EOF
                ' Entry dated before the period start: only entries into dsetrat's branch count,
                ' and because the loop keeps going, the last of them is the one left in oRais.
                If VBLibrary.VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    If dsetEntr.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                        With oRais
                            .dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)
                            dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value
                            If Not IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value) Then
                                vrCodRAIS = fGetCodRAIS("MOVRAIS", CStr(dsetEntr.Fields("hmvCodMovimRAIS").Value))
                                If Trim(vrCodRAIS) = "" Then
                                    .TpAdm = "00"
                                Else
                                    .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(vrCodRAIS), 2)
                                End If
                            Else
                                .TpAdm = "00"

                            End If
                            ' This entry is dated before dtInicio, so the Else path runs and
                            ' primMes becomes 1.
                            If VBLibrary.VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                primMes = Microsoft.VisualBasic.Month(dsetEntr.Fields("hmvDataMovimentacao").Value)
                            Else
                                primMes = 1
                            End If
                            .CodEmpresaAnt = sCodEmp
                            .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                        End With
                    End If
                Else
                    ' Runs only for the first entry on or after dtInicio; later entries skip the
                    ' transfer check.
                    If Not FndTransf Then
                        FndTransf = True
                        ' Entry into a different branch: find the most recent exit on or before
                        ' that entry's date.
                        If dsetEntr.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then
                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(dsetEntr.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
                            Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                            Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                            Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
                            dsetEntrS = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                            ' If that latest exit was from dsetrat's branch, the employee moved
                            ' out of it, so the walk stops and keeps the values already set from
                            ' the contract start or a pre-period entry.
                            If Not dsetEntrS.EOF Then
                                'procura o primeiro saída na filial atual
                                If dsetEntrS.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                                    Exit While
                                End If
                            End If
                        End If
                    End If

                    ' Entry into dsetrat's branch on or after dtInicio; an entry into another
                    ' branch that did not end the loop falls through to the next row.
                    If dsetEntr.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                        ' Here exits are limited to dsetrat's branch, to see whether the employee
                        ' had left this branch on or before this entry.
                        Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                        Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(dsetEntr.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
                        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
                        ' Closes the recordset from the transfer check before the variable is
                        ' reused.
                        CR_sFechaRecordset(dsetEntrS)
                        dsetEntrS = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                        ' An earlier exit from this branch exists, so the code looks for the first
                        ' entry into the branch dated between dtInicio and that exit's date.
                        If Not dsetEntrS.EOF Then
                            'procura a primeira entrada posterior a transferencia
                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                            ' The window runs from dtInicio up to the most recent exit; for
                            ' example, with an exit on 2014/06/30 and dtInicio 2014/01/01, only
                            ' entries in that half year qualify.
                            Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(dsetEntrS.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
                            Sql = Sql & " AND hmvDataMovimentacao >= " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
                            Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
                            Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
                            Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
                            dsetPrim = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
                            ' When such an entry exists it becomes the admission; primMes then
                            ' takes its month, because the query already requires a date on or
                            ' after dtInicio.
                            If Not dsetPrim.EOF Then
                                With oRais
                                    .dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetPrim.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Month(dsetPrim.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Year(dsetPrim.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)
                                    dtEntrada = dsetPrim.Fields("hmvDataMovimentacao").Value
                                    If Not IsDBNull(dsetPrim.Fields("hmvCodMovimRAIS").Value) Then
                                        vrCodRAIS = fGetCodRAIS("MOVRAIS", CStr(dsetPrim.Fields("hmvCodMovimRAIS").Value))
                                        If Trim(vrCodRAIS) = "" Then
                                            .TpAdm = "00"
                                        Else
                                            .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(vrCodRAIS), 2)
                                        End If
                                    Else
                                        .TpAdm = "00"
                                    End If
                                    If VBLibrary.VB6Methods.Format6(dsetPrim.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                        primMes = Microsoft.VisualBasic.Month(dsetPrim.Fields("hmvDataMovimentacao").Value)
                                    Else
                                        primMes = 1
                                    End If
                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                End With
                            Else
                                ' No entry in that window, so the entry currently being walked is
                                ' used instead.
                                With oRais
                                    .dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)
                                    dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value
                                    If Not IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value) Then
                                        vrCodRAIS = fGetCodRAIS("MOVRAIS", CStr(dsetEntr.Fields("hmvCodMovimRAIS").Value))
                                        If Trim(vrCodRAIS) = "" Then
                                            .TpAdm = "00"
                                        Else
                                            .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(vrCodRAIS), 2)
                                        End If
                                    Else
                                        .TpAdm = "00"

                                    End If
                                    If VBLibrary.VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                        primMes = Microsoft.VisualBasic.Month(dsetEntr.Fields("hmvDataMovimentacao").Value)
                                    Else
                                        primMes = 1
                                    End If
                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                End With
                            End If
                            ' Either way the result is settled, so the walk ends here.
                            Exit While

                        Else
                            ' No earlier exit from this branch, so the current entry is the
                            ' admission and the walk ends.
                            With oRais
                                .dtAdm = VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Microsoft.VisualBasic.Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)
                                dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value
                                If Not IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value) Then
                                    vrCodRAIS = fGetCodRAIS("MOVRAIS", CStr(dsetEntr.Fields("hmvCodMovimRAIS").Value))
                                    If Trim(vrCodRAIS) = "" Then
                                        .TpAdm = "00"
                                    Else
                                        .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(vrCodRAIS), 2)
                                    End If
                                Else
                                    .TpAdm = "00"
                                End If
                                If VBLibrary.VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                                    primMes = Microsoft.VisualBasic.Month(dsetEntr.Fields("hmvDataMovimentacao").Value)
                                Else
                                    primMes = 1
                                End If
                                .CodEmpresaAnt = sCodEmp
                                .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                            End With
                            Exit While
                        End If
                    End If
                End If
                ' Rows that were only checked, such as entries into another branch, pass on to the
                ' next entry.
                dsetEntr.MoveNext()
                ' Lets pending window messages be handled while many movements are walked.
                VBLibrary.VB6Methods.DoEvents6()
            End While

        End If


        ' The success path drops into L0, so the recordsets are released on both success and
        ' error.
        fGetDtEntr = 0
L0:
        CR_sFechaRecordset(dsetEntr)
        CR_sFechaRecordset(dsetEntrS)
        CR_sFechaRecordset(dsetPrim)
        dsetEntr = Nothing
        dsetEntrS = Nothing
        dsetPrim = Nothing
        Exit Function
L1:
        ' CR_TrataErros reports the error with the person code and the external registration of
        ' the current dsetrat row, and its return value picks how to continue.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Entrada  Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            ' 4 retries the statement that failed.
            Case 4 : Resume
            ' 5 skips the failed statement and carries on with the next one.
            Case 5 : Resume Next
        End Select
        ' Any other answer marks failure with -1 and jumps to the cleanup at L0.
        fGetDtEntr = -1 : Resume L0
    End Function
End Class
