' Works out when the employee in the current dsetrat row entered the branch being reported. It
' fills oRais.dtAdm, oRais.TpAdm, the previous company and branch fields, and the form-level
' dtEntrada and primMes. It starts from the contract start date and its admission type. It then
' reads the employee's entry movements up to DtFinal, oldest first, and entries before dtInicio at
' the same branch overwrite those values. The first entry on or after dtInicio settles the result,
' either by stopping the scan or by switching to an earlier entry at the branch. Returns 0 on
' success and -1 when the shared error handler gives up, closing every recordset on both paths.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VB6Methods
Imports CR77Lib.oLib
Imports CR77Lib.oErr
Imports CR77LibLogin

Partial Friend Class f76Rais2009
	Inherits VBLibrary.VB6Form

	Private Function fGetDtEntr() As Short

        On Error GoTo L1
        Dim dscod As ADODB.Recordset
        Dim ds As ADODB.Recordset
        Dim dscod1 As ADODB.Recordset
        ' Makes sure the branch-change check below runs only for the first movement dated on or
        ' after dtInicio.
        Dim PegouContrato As Boolean
        PegouContrato = False

        ' dtAdm is day, month and year with no separators; for example, a contract starting 5
        ' March 2009 gives "05032009".
        oRais.dtAdm = Format6(DateAndTime.Day(dsetrat.Fields("pfuDtInicioContrato").Value), "00") + Format6(DateAndTime.Month(dsetrat.Fields("pfuDtInicioContrato").Value), "00") + Format6(DateAndTime.Year(dsetrat.Fields("pfuDtInicioContrato").Value), "0000")

        dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value
        If Not IsDBNull(dsetrat.Fields("pffRAISTpAdmissao").Value) Then
            ' The contract's admission code is used whole, while movement codes below keep only
            ' their first character; an empty or null code falls back to "0".
            vrCodRAIS = fGetCodRAIS("TPADRAIS", dsetrat.Fields("pffRAISTpAdmissao").Value)
            If Trim(vrCodRAIS) = "" Then
                oRais.TpAdm = "0"
            Else
                oRais.TpAdm = vrCodRAIS
            End If
        Else
            oRais.TpAdm = "0"
        End If

        oRais.CodEmpresaAnt = sCodEmp
        oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value

        ' Comparing year-first formatted strings orders the dates correctly. A contract starting
        ' inside the period gives its own month, so a start on 2009-03-05 with dtInicio 2009-01-01
        ' gives 3; an earlier start gives 1.
        If Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd") >= Format6(dtInicio, "yyyy/mm/dd") Then
            primMes = Month(dsetrat.Fields("pfuDtInicioContrato").Value)
        Else
            primMes = 1
        End If

        ' Reads only entry movements (the CE, FE, IE and TE types) up to DtFinal, in ascending
        ' date order, so a later pre-period entry replaces an earlier one.
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql + " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql + " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql + " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        Sql = Sql + " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
        Sql = Sql + " ORDER BY hmvDataMovimentacao ASC"
        ds = HSIS.BDConexao.Execute(Sql)
        If Not ds.EOF Then
            Do While Not ds.EOF
                ' Entries dated before the period count only at the employee's own branch, and the
                ' last such entry wins.
                If Format6(ds.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
                    If ds.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                        oRais.dtAdm = Format6(DateAndTime.Day(ds.Fields("hmvDataMovimentacao").Value), "00") + Format6(DateAndTime.Month(ds.Fields("hmvDataMovimentacao").Value), "00") + Format6(DateAndTime.Year(ds.Fields("hmvDataMovimentacao").Value), "0000")
                        dtEntrada = ds.Fields("hmvDataMovimentacao").Value
                        If Not IsDBNull(ds.Fields("hmvCodMovimRAIS").Value) Then
                            vrCodRAIS = fGetCodRAIS("MOVRAIS", ds.Fields("hmvCodMovimRAIS").Value)
                            If Trim(vrCodRAIS) = "" Then
                                oRais.TpAdm = "0"
                            Else
                                ' Only the first character of the movement's RAIS code becomes the
                                ' admission type.
                                oRais.TpAdm = VB.Left(vrCodRAIS, 1)
                            End If
                        Else
                            oRais.TpAdm = "0"
                        End If
                        If Format6(ds.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") >= Format6(dtInicio, "yyyy/mm/dd") Then
                            primMes = Month(ds.Fields("hmvDataMovimentacao").Value)
                        Else
                            primMes = 1
                        End If
                        oRais.CodEmpresaAnt = sCodEmp
                        oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                    End If
                Else
                    If Not PegouContrato Then
                        PegouContrato = True
                        ' If the first in-period entry is at another branch, the latest exit
                        ' movement on or before that date is fetched. If that exit left the
                        ' employee's branch, the scan stops and keeps the values already set from
                        ' the contract or earlier entries.
                        If ds.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then
                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql + " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql + " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(ds.Fields("hmvDataMovimentacao").Value, HSIS.BDClasse)
                            Sql = Sql + " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                            Sql = Sql + " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                            Sql = Sql + " ORDER BY hmvDataMovimentacao DESC"
                            dscod1 = HSIS.BDConexao.Execute(Sql)
                            If Not dscod1.EOF Then
                                If dscod1.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                    ' The first in-period entry at the employee's branch always ends the loop,
                    ' through one of the two Exit Do below.
                    If ds.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then

                        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                        Sql = Sql + " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                        Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                        Sql = Sql + " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(ds.Fields("hmvDataMovimentacao").Value, HSIS.BDClasse)
                        Sql = Sql + " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                        Sql = Sql + " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                        Sql = Sql + " ORDER BY hmvDataMovimentacao DESC"
                        ' Closes any recordset opened by the branch-change check before the
                        ' variable is reused.
                        If Not dscod1 Is Nothing AndAlso dscod1.State <> ADODB.ObjectStateEnum.adStateClosed Then dscod1.Close()
                        dscod1 = HSIS.BDConexao.Execute(Sql)
                        ' An exit from this branch on or before this entry means an earlier stay.
                        ' The earliest entry at the branch up to that exit becomes the admission;
                        ' if no such entry exists, the current values are kept.
                        If Not dscod1.EOF Then
                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql + " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvNroFilial =" & dsetrat.Fields("ratNroFilial").Value
                            Sql = Sql + " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(dscod1.Fields("hmvDataMovimentacao").Value, HSIS.BDClasse)
                            Sql = Sql + " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
                            Sql = Sql + " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
                            Sql = Sql + " ORDER BY hmvDataMovimentacao ASC"
                            dscod = HSIS.BDConexao.Execute(Sql)
                            If Not dscod.EOF Then
                                oRais.dtAdm = Format6(DateAndTime.Day(dscod.Fields("hmvDataMovimentacao").Value), "00") + Format6(DateAndTime.Month(dscod.Fields("hmvDataMovimentacao").Value), "00") + Format6(DateAndTime.Year(dscod.Fields("hmvDataMovimentacao").Value), "0000")
                                dtEntrada = dscod.Fields("hmvDataMovimentacao").Value
                                If Not IsDBNull(dscod.Fields("hmvCodMovimRAIS").Value) Then
                                    vrCodRAIS = fGetCodRAIS("MOVRAIS", dscod.Fields("hmvCodMovimRAIS").Value)
                                    If Trim(vrCodRAIS) = "" Then
                                        oRais.TpAdm = "0"
                                    Else
                                        oRais.TpAdm = VB.Left(vrCodRAIS, 1)
                                    End If
                                Else
                                    oRais.TpAdm = "0"
                                End If
                                If Format6(dscod.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") >= Format6(dtInicio, "yyyy/mm/dd") Then
                                    primMes = Month(dscod.Fields("hmvDataMovimentacao").Value)
                                Else
                                    primMes = 1
                                End If
                                oRais.CodEmpresaAnt = sCodEmp
                                oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                            End If
                            Exit Do
                        End If
                        ' With no earlier exit from the branch, this in-period entry is itself the
                        ' admission.
                        oRais.dtAdm = Format6(DateAndTime.Day(ds.Fields("hmvDataMovimentacao").Value), "00") + Format6(DateAndTime.Month(ds.Fields("hmvDataMovimentacao").Value), "00") + Format6(DateAndTime.Year(ds.Fields("hmvDataMovimentacao").Value), "0000")
                        dtEntrada = ds.Fields("hmvDataMovimentacao").Value
                        If Not IsDBNull(ds.Fields("hmvCodMovimRAIS").Value) Then
                            vrCodRAIS = fGetCodRAIS("MOVRAIS", ds.Fields("hmvCodMovimRAIS").Value)
                            If Trim(vrCodRAIS) = "" Then
                                oRais.TpAdm = "0"
                            Else
                                oRais.TpAdm = VB.Left(vrCodRAIS, 1)
                            End If
                        Else
                            oRais.TpAdm = "0"
                        End If
                        If Format6(ds.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") >= Format6(dtInicio, "yyyy/mm/dd") Then
                            primMes = Month(ds.Fields("hmvDataMovimentacao").Value)
                        Else
                            primMes = 1
                        End If
                        oRais.CodEmpresaAnt = sCodEmp
                        oRais.NroFilialAnt = dsetrat.Fields("ratNroFilial").Value

                        Exit Do

                    End If
                End If

                ds.MoveNext()
                DoEvents6()
            Loop
        End If

        ' Assigning False to the Short result yields 0, the success value.
        fGetDtEntr = False
' Both the normal path and the error path reach this cleanup, so every recordset that is still
' open gets closed.
L0:     If Not dscod Is Nothing AndAlso dscod.State <> ADODB.ObjectStateEnum.adStateClosed Then dscod.Close()
        If Not dscod1 Is Nothing AndAlso dscod1.State <> ADODB.ObjectStateEnum.adStateClosed Then dscod1.Close()
        If Not ds Is Nothing AndAlso ds.State <> ADODB.ObjectStateEnum.adStateClosed Then ds.Close()
        dscod = Nothing
        dscod1 = Nothing
        ds = Nothing


        Exit Function
' A handler result of 4 retries the failing statement and 5 skips to the next one. Any other
' result sets -1 and jumps to cleanup. The message identifies the employee by code and external
' registration number.
L1:     Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Entrada  Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetDtEntr = -1
        Resume L0
        Resume

    End Function

End Class
