' Works out, for the employee row in dsetrat, the admission date, admission type, first month and
' previous company and branch stored in oRais. These fields start from the contract start date and
' are then overwritten by entry records from HIST_MOVIMENTACAO for the same person and company,
' read oldest first up to DtFinal. Entries before dtInicio at the current branch keep overwriting,
' so the latest of them wins. The first entry on or after dtInicio can stop the scan early, and
' the first such entry at the current branch ends it. The result is 0 on success and -1 when the
' error handler gives up.
Option Strict Off
Option Explicit On
Imports VBLibrary

Partial Friend Class f76Rais2008
    Inherits VBLibrary.VB6Form


    ''' <summary>
    ''' The caller must have positioned dsetrat on the employee and set sCodEmp, dtInicio and
    ''' DtFinal, because every query and comparison reads them.
    ''' </summary>
    Private Function fGetDtEntr() As Short

        Dim dsetEntr As ADODB.Recordset
        Dim dsetEntrS As ADODB.Recordset
        Dim PrimRegist As Boolean
        On Error GoTo Trata
        ' PrimRegist makes the branch-transfer check below run only for the first entry dated on
        ' or after dtInicio.
        PrimRegist = False

        'DATA ADMISSÃO DIFERENTE DE ENTRADA
        oRais.dtAdm = VB6Methods.Format6(Day(dsetrat.Fields("pfuDtInicioContrato").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetrat.Fields("pfuDtInicioContrato").Value), "00", 0, 0) & VB6Methods.Format6(Year(dsetrat.Fields("pfuDtInicioContrato").Value), "0000", 0, 0)

        ' The admission date becomes day, month and year joined without separators, so 5 March
        ' 2008 gives "05032008".
        dtEntrada = dsetrat.Fields("pfuDtInicioContrato").Value

        If Not IsDBNull(dsetrat.Fields("pffRAISTpAdmissao").Value) Then
            ' A missing type code or one that maps to a blank RAIS code both give the default "0".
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
        oRais.NroFilialAnt = CShort(dsetrat.Fields("ratNroFilial").Value)

        ' Both dates are formatted as "yyyy/mm/dd" so that comparing the strings follows calendar
        ' order. A contract starting 2008/03/15 against a dtInicio of 2008/01/01 gives primMes 3,
        ' and any earlier start gives 1.
        If VB6Methods.Format6(dsetrat.Fields("pfuDtInicioContrato").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
            primMes = CShort(Month(dsetrat.Fields("pfuDtInicioContrato").Value))
        Else
            primMes = 1
        End If


        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        ' Single quotes in the company code are doubled so the value stays inside its SQL literal.
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
        ' Ascending order makes later qualifying entries overwrite earlier ones before dtInicio.
        Sql = Sql & " ORDER BY hmvDataMovimentacao ASC"
        dsetEntr = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        If Not dsetEntr.EOF Then

            While Not dsetEntr.EOF

                If VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                    ' Only entries at the employee's current branch count; entries at other
                    ' branches are skipped.
                    If dsetEntr.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                        'DATA ADMISSÃO DIFERENTE DE ENTRADA
                        oRais.dtAdm = VB6Methods.Format6(Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)

                        dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value

                        If Not IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value) Then
                            vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetEntr.Fields("hmvCodMovimRAIS").Value)

                            If Trim(vrCodRAIS) = "" Then
                                oRais.TpAdm = "0"
                            Else
                                ' Movement codes keep only their first character as the admission
                                ' type, unlike the contract type code above.
                                oRais.TpAdm = Strings.Left(vrCodRAIS, 1)
                            End If
                        Else
                            oRais.TpAdm = "0"
                        End If

                        If VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                            primMes = CShort(Month(dsetEntr.Fields("hmvDataMovimentacao").Value))
                        Else
                            primMes = 1
                        End If

                        oRais.CodEmpresaAnt = sCodEmp
                        oRais.NroFilialAnt = CShort(dsetrat.Fields("ratNroFilial").Value)
                    End If
                Else
                    'PEGA A DATA DA PRIMEIRA MOVIMENTAÇÃO, TIPO ENTRADA, ALÉM DA DATA EM PROCESSAMENTO
                    If Not PrimRegist Then
                        PrimRegist = True
                        ' When the first in-period entry is at another branch, the latest exit up
                        ' to that date decides what happens next. An exit from the current branch
                        ' means the employee left it, so the loop stops and keeps the values
                        ' already set.
                        If dsetEntr.Fields("hmvNroFilial").Value <> dsetrat.Fields("ratNroFilial").Value Then

                            Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
                            Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                            Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(dsetEntr.Fields("hmvDataMovimentacao").Value), CR77LibLogin.HSIS.BDClasse)
                            Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
                            Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
                            ' Descending order puts the most recent exit first, and only that
                            ' first row is checked.
                            Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
                            dsetEntrS = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

                            If Not dsetEntrS.EOF Then
                                If dsetEntrS.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then
                                    Exit While
                                End If
                            End If

                        End If
                    End If

                    ' The first in-period entry at the current branch replaces the admission data
                    ' and ends the scan, so later entries are ignored.
                    If dsetEntr.Fields("hmvNroFilial").Value = dsetrat.Fields("ratNroFilial").Value Then

                        'DATA ADMISSÃO DIFERENTE DE ENTRADA
                        oRais.dtAdm = VB6Methods.Format6(Day(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetEntr.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Year(dsetEntr.Fields("hmvDataMovimentacao").Value), "0000", 0, 0)

                        dtEntrada = dsetEntr.Fields("hmvDataMovimentacao").Value

                        If Not IsDBNull(dsetEntr.Fields("hmvCodMovimRAIS").Value) Then
                            vrCodRAIS = fGetCodRAIS("MOVRAIS", dsetEntr.Fields("hmvCodMovimRAIS").Value)

                            If Trim(vrCodRAIS) = "" Then
                                oRais.TpAdm = "0"
                            Else
                                oRais.TpAdm = Strings.Left(vrCodRAIS, 1)
                            End If
                        Else
                            oRais.TpAdm = "0"
                        End If

                        If VB6Methods.Format6(dsetEntr.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
                            primMes = CShort(Month(dsetEntr.Fields("hmvDataMovimentacao").Value))
                        Else
                            primMes = 1
                        End If

                        oRais.CodEmpresaAnt = sCodEmp
                        oRais.NroFilialAnt = CShort(dsetrat.Fields("ratNroFilial").Value)
                        Exit While

                    End If
                End If

                dsetEntr.MoveNext()
                ' Yields to the message loop so the form stays responsive while many rows are
                ' read.
                VB6Methods.DoEvents6()
            End While

        End If

        fGetDtEntr = 0

Sair:
        ' dsetEntrS is created only when the transfer check runs, so each recordset is tested
        ' before it is closed.
        If dsetEntr IsNot Nothing Then
            If dsetEntr.State = ADODB.ObjectStateEnum.adStateOpen Then dsetEntr.Close()
        End If
        If dsetEntrS IsNot Nothing Then
            If dsetEntrS.State = ADODB.ObjectStateEnum.adStateOpen Then dsetEntrS.Close()
        End If
        dsetEntr = Nothing
        dsetEntrS = Nothing
        Exit Function

Trata:
        ' The shared error routine's return value selects the action: 4 retries the failing
        ' statement and 5 continues after it. Any other value returns -1 after cleanup.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Entrada " & " Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetDtEntr = -1
        Resume Sair
        Resume

    End Function

End Class
