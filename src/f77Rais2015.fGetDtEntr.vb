' Works out the admission date and admission type for the person in the current dsetrat row, for
' the period from dtInicio to DtFinal, and stores them in oRais, dtEntrada and primMes. It starts
' from the contract start date and the admission type held in dsetrat. It then walks that person's
' entry movements in HIST_MOVIMENTACAO in date order, and a movement may overwrite those values
' with its own date and code. Entries into the current branch before dtInicio replace the values
' as they come, so the latest one wins. The first entry on or after dtInicio decides, through
' paired exit lookups, whether the current values stand or are replaced. It returns 0 on success
' or -1 when the error handler gives up, and it closes its recordsets either way.
Imports VBLibrary.VB6Methods

Partial Friend Class f77Rais2015
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Relies on dsetrat being positioned on the person's row and on oRais, sCodEmp, dtInicio and
    ''' DtFinal being set before the call. The Short result is only a status; the date and type are
    ''' left in oRais and the form fields.
    ''' </summary>
    Private Function fGetDtEntr() As Short
        ' Any runtime error jumps to TrataErro, which may retry the statement, skip it or abandon
        ' the method.
        On Error GoTo TrataErro

        Dim rsAdm As ADODB.Recordset
        Dim rsTrans As ADODB.Recordset
        Dim rsTrans2 As ADODB.Recordset
        ' Set once the first movement on or after dtInicio has been checked for a transfer from
        ' another branch, so that check runs for that record only.
        Dim bGravou As Boolean


        bGravou = False

        ' Default values come from the contract start in dsetrat; dtAdm is built as DDMMYYYY, so a
        ' start on 10 March 2015 gives "10032015".
        With oRais

            '--- data de entrada da pessoa ---

            .dtAdm = Format6(Day(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "00") & Format6(Month(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "00") & Format6(Year(CDate(dsetrat.Fields("pfuDtInicioContrato").Value)), "0000")
            ' dtEntrada keeps the raw date while dtAdm holds the formatted string; every later
            ' overwrite sets both together.
            Me.dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value


            '--- tipo de admissão --- 

            If Not IsDBNull(dsetrat.Fields("pffRAISTpAdmissao").Value) Then

                ' fGetCodRAIS maps the stored admission type through the TPADRAIS table; an empty
                ' result falls back to "00".
                Me.vrCodRAIS = fGetCodRAIS("TPADRAIS", dsetrat.Fields("pffRAISTpAdmissao").Value)
                If Trim(Me.vrCodRAIS) = "" Then
                    .TpAdm = "00"
                Else
                    ' Pads to two digits and keeps the last two: "2" becomes "002" and then "02",
                    ' "10" stays "10", and "105" keeps "05".
                    .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(Me.vrCodRAIS), 2)
                End If
            Else
                'Codigo RAIS movimentação 
                .TpAdm = "00"
            End If

            ' The previous company and branch are recorded as the current ones; each overwrite
            ' below resets them the same way.
            .CodEmpresaAnt = sCodEmp
            .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value

            ' Dates are compared as zero-padded, year-first strings, which sort like dates. A
            ' start of 2015/03/10 against a dtInicio of 2015/01/01 gives primMes 3, while a start
            ' in 2014 gives 1.
            If Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd") >= Format6(Me.dtInicio, "yyyy/mm/dd") Then
                Me.primMes = Month(CDate(dsetrat.Fields("pfuDtInicioContrato").Value))
            Else
                Me.primMes = 1
            End If


            '--- verificação da última movimentação --- 

            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
            ' Quotes in the company code are doubled so the value can sit inside the SQL literal.
            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(Me.sCodEmp, "'", "''") & "'"
            ' Only movements up to DtFinal count; CR_FormatData formats that date for the
            ' connected database class.
            Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(Me.DtFinal), CR77LibLogin.HSIS.BDClasse)
            ' These four types are the entry movements; the queries below use the matching types
            ' ending in S as exits.
            Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
            Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
            ' Ascending order matters: later pre-period entries overwrite earlier ones, and the
            ' first in-period entry is the one checked for a transfer.
            Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"

            rsAdm = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

            ' With no entry movements, the contract-start defaults stand.
            If Not rsAdm.EOF Then

                Do While Not rsAdm.EOF

                    ' A movement before dtInicio counts only if it was into the current branch,
                    ' and the last such one wins. With entries on 2013/05/02 and 2014/08/01 into
                    ' the branch, dtAdm ends as "01082014" and primMes as 1.
                    If Format6(rsAdm.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") < Format6(Me.dtInicio, "yyyy/mm/dd") Then
                        If rsAdm.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                            .dtAdm = Format6(Day(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "00") & Format6(Month(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "00") & Format6(Year(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "0000")
                            Me.dtEntrada = rsAdm.Fields("hmvDataMovimentacao").Value

                            If Not IsDBNull(rsAdm.Fields("hmvCodMovimRAIS").Value) Then

                                Me.vrCodRAIS = fGetCodRAIS("MOVRAIS", rsAdm.Fields("hmvCodMovimRAIS").Value)
                                If Trim(Me.vrCodRAIS) = "" Then
                                    .TpAdm = "00"
                                Else
                                    .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(Me.vrCodRAIS), 2)
                                End If
                            Else
                                .TpAdm = "00"
                            End If

                            ' In this branch the movement date is already before dtInicio, so this
                            ' sets primMes to 1.
                            If Format6(rsAdm.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") >= Format6(Me.dtInicio, "yyyy/mm/dd") Then
                                Me.primMes = Month(CDate(rsAdm.Fields("hmvDataMovimentacao").Value))
                            Else
                                Me.primMes = 1
                            End If

                            .CodEmpresaAnt = sCodEmp
                            .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                        End If
                    Else
                        ' Only the first movement on or after dtInicio reaches this check.
                        If Not bGravou Then
                            bGravou = True
                            ' For an entry into another branch, this looks up the latest exit up
                            ' to that date. If that exit was from the current branch, the values
                            ' already set are kept.
                            If rsAdm.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then
                                Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                                Sql = Sql & " AND hmvCodEmpresa ='" & Replace(Me.sCodEmp, "'", "''") & "'"
                                Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(rsAdm.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
                                Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                                Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                                ' Descending order puts the most recent exit first, and only that
                                ' row is read.
                                Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"

                                rsTrans = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

                                If Not rsTrans.EOF Then
                                    If rsTrans.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then

                                        'Se entrou na empresa cedente, sai do loop
                                        Exit Do

                                    End If
                                End If

                            End If

                        End If

                        ' An in-period entry into the current branch ends the walk on every path
                        ' below; an entry into another branch just moves on to the next record.
                        If rsAdm.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then

                            ' Finds the latest exit from the current branch up to this entry's
                            ' date.
                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(Me.sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                            Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(rsAdm.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
                            Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                            Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                            Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"

                            ' Any rsTrans opened by the transfer check above is closed before the
                            ' variable is reused.
                            CR_sFechaRecordset(rsTrans)
                            rsTrans = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

                            If Not rsTrans.EOF Then

                                ' When such an exit exists, this looks for the earliest entry into
                                ' the branch between dtInicio and that exit, and that entry is
                                ' used instead of the current movement.
                                Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                                Sql = Sql & " AND hmvCodEmpresa ='" & Replace(Me.sCodEmp, "'", "''") & "'"
                                Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                                Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(rsTrans.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
                                Sql = Sql & " AND hmvDataMovimentacao >= " & CR77Lib.oLib.CR_FormatData(CStr(Me.dtInicio), CR77LibLogin.HSIS.BDClasse)
                                Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
                                Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
                                Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"

                                rsTrans2 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

                                If Not rsTrans2.EOF Then

                                    .dtAdm = Format6(Day(CDate(rsTrans2.Fields("hmvDataMovimentacao").Value)), "00") & Format6(Month(CDate(rsTrans2.Fields("hmvDataMovimentacao").Value)), "00") & Format6(Year(CDate(rsTrans2.Fields("hmvDataMovimentacao").Value)), "0000")
                                    Me.dtEntrada = rsTrans2.Fields("hmvDataMovimentacao").Value

                                    If Not IsDBNull(rsTrans2.Fields("hmvCodMovimRAIS").Value) Then

                                        Me.vrCodRAIS = fGetCodRAIS("MOVRAIS", rsTrans2.Fields("hmvCodMovimRAIS").Value)
                                        If Trim(Me.vrCodRAIS) = "" Then
                                            .TpAdm = "00"
                                        Else
                                            .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(Me.vrCodRAIS), 2)
                                        End If
                                    Else
                                        .TpAdm = "00"
                                    End If

                                    ' The query limits this entry to dtInicio or later, so primMes
                                    ' normally takes its month, for example 4 for an entry on
                                    ' 2015/04/20.
                                    If Format6(rsTrans2.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") >= Format6(Me.dtInicio, "yyyy/mm/dd") Then
                                        Me.primMes = Month(CDate(rsTrans2.Fields("hmvDataMovimentacao").Value))
                                    Else
                                        Me.primMes = 1
                                    End If

                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    Exit Do

                                Else
                                    ' No entry falls in that window, so the current movement
                                    ' supplies the values.
                                    .dtAdm = Format6(Day(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "00") & Format6(Month(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "00") & Format6(Year(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "0000")
                                    Me.dtEntrada = rsAdm.Fields("hmvDataMovimentacao").Value

                                    If Not IsDBNull(rsAdm.Fields("hmvCodMovimRAIS").Value) Then

                                        Me.vrCodRAIS = fGetCodRAIS("MOVRAIS", rsAdm.Fields("hmvCodMovimRAIS").Value)
                                        If Trim(Me.vrCodRAIS) = "" Then
                                            .TpAdm = "00"
                                        Else
                                            .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(Me.vrCodRAIS), 2)
                                        End If
                                    Else
                                        .TpAdm = "00"
                                    End If

                                    If Format6(rsAdm.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") >= Format6(Me.dtInicio, "yyyy/mm/dd") Then
                                        Me.primMes = Month(CDate(rsAdm.Fields("hmvDataMovimentacao").Value))
                                    Else
                                        Me.primMes = 1
                                    End If

                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    Exit Do

                                End If

                            Else
                                ' There is no earlier exit from the branch, so this first
                                ' in-period entry into it is used.
                                .dtAdm = Format6(Day(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "00") & Format6(Month(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "00") & Format6(Year(CDate(rsAdm.Fields("hmvDataMovimentacao").Value)), "0000")
                                Me.dtEntrada = rsAdm.Fields("hmvDataMovimentacao").Value

                                If Not IsDBNull(rsAdm.Fields("hmvCodMovimRAIS").Value) Then

                                    Me.vrCodRAIS = fGetCodRAIS("MOVRAIS", rsAdm.Fields("hmvCodMovimRAIS").Value)
                                    If Trim(Me.vrCodRAIS) = "" Then
                                        .TpAdm = "00"
                                    Else
                                        .TpAdm = Microsoft.VisualBasic.Right("00" & Trim(Me.vrCodRAIS), 2)
                                    End If
                                Else
                                    .TpAdm = "00"
                                End If

                                If Format6(rsAdm.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") >= Format6(Me.dtInicio, "yyyy/mm/dd") Then
                                    Me.primMes = Month(CDate(rsAdm.Fields("hmvDataMovimentacao").Value))
                                Else
                                    Me.primMes = 1
                                End If

                                .CodEmpresaAnt = sCodEmp
                                .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                Exit Do

                            End If

                        End If

                    End If

                    rsAdm.MoveNext()

                    DoEvents6()

                Loop

            End If

        End With

        ' Reached when the loop runs out of records or is left by Exit Do.
        fGetDtEntr = 0

Saida:
        ' Cleanup runs on success and after the error handler, and CR_sFechaRecordset is called
        ' even for recordsets that were never opened.
        CR_sFechaRecordset(rsAdm)
        CR_sFechaRecordset(rsTrans)
        CR_sFechaRecordset(rsTrans2)
        rsAdm = Nothing
        rsTrans = Nothing
        rsTrans2 = Nothing

        Exit Function

TrataErro:

        ' CR_TrataErros decides the outcome: 4 retries the failing statement, 5 skips it, and any
        ' other value returns -1 through the cleanup. The message carries the person code and the
        ' external registration number.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Entrada  Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGetDtEntr = -1
        Resume Saida

    End Function

End Class
