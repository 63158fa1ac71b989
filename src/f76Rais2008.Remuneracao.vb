' Builds a worker's yearly remuneration picture from payroll records and looks up their
' contractual salary and occupation code, filling form-level arrays and totals. fGetRemun reads
' payroll headers for the person on the current dsetrat row within dtInicio..DtFinal and sums each
' header's rubrics by subgroup into per-month cells. It then rolls those cells into yearly totals
' and assigns per-month employment-link numbers. fGetSalContr settles salContr from salary history
' or from fGetSalFichaFinanc, then resolves the job and its CBO into cboColab. Both return 0 on
' success and -1 on failure, and both rebuild the shared Sql string and clear it when done.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f76Rais2008
	Inherits VB6Form


    ''' <summary>
    ''' Returns 0 on success and -1 when the unifying-branch check fails or the error handler gives
    ''' up. An empty result also returns 0, with every total left at zero.
    ''' </summary>
    Private Function fGetRemun() As Short
        Dim i As Short
        Dim j As Short
        Dim iRet As Short
        Dim iErr As Short
        Dim iMes As Short
        Dim vlr, ref As Double
        Dim grpCodGRPS, grpCodGRPSAnt As Short
        Dim AchouDif As Boolean
        Dim d1stFichaFinanc, d2ndFichaFinanc As ADODB.Recordset

        On Error GoTo TrataErro

        ' Resets the 12-month accumulators so values from the previous worker cannot leak in.
        ' vtVincDifCod uses -1 to mark a free slot, which the link search further down relies on.
        For i = 1 To 12
            For j = 1 To 20
                vtRaisGlo(i, j) = 0
            Next j

            vtVinc(i) = 0
            vtVincDifCod(i) = -1
            vtVincDifInscr(i) = ""
            vtVincCodGRPS(i) = 0
            vtVincSind(i) = ""
            vtVincHor(i) = ""
            vtVincHorDia(i) = 0
            vtVincTpSal(i) = ""

        Next i

        ' Starts at -1, which no real code can match, so the first header always opens link number
        ' 1.
        grpCodGRPSAnt = -1

        iNroVincDif = 0

        totAdt13 = 0
        tot13Sal = 0
        vlrDiretor = 0
        mesAdt13 = 0
        mes13Sal = 0
        totComis = 0
        AvisoPrevio = 0
        totGerColab = 0

        Sql = "SELECT * "
        Sql = Sql & " FROM FICHAFINANC_HEADER, TIPOFOLHA, GPRS"
        Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value

        ' In unified processing, every company/branch pair whose unifying branch equals this row's
        ' branch is ORed into one parenthesised clause. For example, two matches give AND ((emp A
        ' and fil 1) OR (emp B and fil 2)).
        If chkProcUnif.Value <> VBRUN.CheckBoxConstants.vbUnchecked Then
            'busca consolidação....
            j = 0
            For i = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
                    j = j + 1
                    If j = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & tbEmp(i) & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & tbEmp(i) & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    End If
                End If
            Next i
            ' If no pair matched, the query would have no company filter at all, so the worker is
            ' rejected with -1.
            If j = 0 Then
                If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
                    VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, VB.MsgBoxStyle.Critical, "RAIS")
                Else
                    VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, VB.MsgBoxStyle.Critical, "RAIS")
                End If
                fGetRemun = -1
                GoTo GetRmsDone
            Else
                Sql = Sql & ")"
            End If
        Else
            Sql = Sql & " AND fihCodEmpresa = '" & sCodEmp & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        End If
        ' Only secondary sheet types defined under company '000' are joined, and only headers
        ' whose start date falls in the processing window.
        Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
        Sql = Sql & " AND tflCodEmpresa = '000'"

        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
        Sql = Sql & " AND fihCodGRPS = grpCodGRPS"

        Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
        Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"

        ' Headers come back ordered by start date and payment date. Later headers in the same
        ' month therefore overwrite that month's per-month attributes below.
        d1stFichaFinanc = HSIS.BDConexao.Execute(Sql, , 0)
        If d1stFichaFinanc.EOF Then
            fGetRemun = 0
            GoTo GetRmsDone
        End If

        Do While Not d1stFichaFinanc.EOF

            ' For each header, the detail rubrics in group vrCodGrupo are summed per subgroup
            ' after scaling each value by grrFatorMultipl/grrFatorDivisao. For example, 100 with
            ' factor 1/3 contributes 33.33…
            Sql = "SELECT grrCodSubGrupo,"
            ' Database class 4 needs both columns cast to double before the arithmetic. Other
            ' classes use the raw columns.
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                Sql = Sql & " sum(Cast(finValorReferencia as double) * grrFatorMultipl / grrFatorDivisao) AS REF"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql = Sql & " WHERE grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND finCodPessoa = " & d1stFichaFinanc.Fields("fihCodPessoa").Value
            Sql = Sql & " AND finDataCompet = " & d1stFichaFinanc.Fields("fihDataCompet").Value
            Sql = Sql & " AND finTipoFolha = '" & d1stFichaFinanc.Fields("fihTipoFolha").Value & "'"
            Sql = Sql & " AND finTipoFolhaSecund = '" & d1stFichaFinanc.Fields("fihTipoFolhaSecund").Value & "'"
            Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(d1stFichaFinanc.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sql = Sql & " AND finCaracFolha = " & d1stFichaFinanc.Fields("fihCaracFolha").Value
            Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY grrCodSubGrupo"
            Sql = Sql & " ORDER BY grrCodSubGrupo ASC"

            ' The detail recordset is reopened for every header, so the previous one is closed
            ' first.
            If Not d2ndFichaFinanc Is Nothing AndAlso d2ndFichaFinanc.State = ADODB.ObjectStateEnum.adStateOpen Then d2ndFichaFinanc.Close()
            d2ndFichaFinanc = HSIS.BDConexao.Execute(Sql, , 0)

            ' vtRais holds just this header's values. It is cleared so only the header's own month
            ' carries data when it is merged into vtRaisGlo.
            For i = 1 To 12
                For j = 1 To 20
                    vtRais(i, j) = 0
                Next j
            Next i

            iMes = Month(d1stFichaFinanc.Fields("fihDtInicVigencia").Value)

            Do While Not d2ndFichaFinanc.EOF
                If IsDBNull(d2ndFichaFinanc.Fields("VLR").Value) Then
                    vlr = 0
                Else
                    vlr = oLib.CR_fFormataValor(d2ndFichaFinanc.Fields("VLR").Value)
                End If
                If IsDBNull(d2ndFichaFinanc.Fields("REF").Value) Then
                    ref = 0
                Else
                    ref = oLib.CR_fFormataValor(d2ndFichaFinanc.Fields("REF").Value)
                End If

                i = Month(d1stFichaFinanc.Fields("fihDtInicVigencia").Value)

                ' Subgroup 16 stores the reference quantity and every other subgroup below 17
                ' stores the monetary value. Subgroups 17 and above are ignored.
                j = CShort(d2ndFichaFinanc.Fields("grrCodSubGrupo").Value)
                If j < 17 Then
                    If (j <> 16) And (j <> 19) Then
                        vtRais(i, j) = vlr
                    Else
                        vtRais(i, j) = ref
                    End If
                End If

                d2ndFichaFinanc.MoveNext()
            Loop

            ' Sheet type 4 moves subgroup 1 into subgroup 3, the column later totalled as
            ' tot13Sal.
            If d1stFichaFinanc.Fields("tflTipoFolha").Value = 4 Then
                For i = 1 To 12
                    vtRais(i, 3) = vtRais(i, 3) + vtRais(i, 1)
                    vtRais(i, 1) = 0
                Next i
            End If
            ' Sheet type 5, or secondary sheet "0701", moves subgroup 1 into subgroup 2, the
            ' column later totalled as totAdt13.
            If d1stFichaFinanc.Fields("tflTipoFolha").Value = 5 Or d1stFichaFinanc.Fields("fihTipoFolhaSecund").Value = "0701" Then
                For i = 1 To 12
                    vtRais(i, 2) = vtRais(i, 2) + vtRais(i, 1)
                    vtRais(i, 1) = 0
                Next i
            End If

            ' Negative sums are clamped to zero per header before accumulating, so a negative
            ' header cannot reduce the yearly totals.
            For i = 1 To 12
                For j = 1 To 20
                    If vtRais(i, j) < 0 Then
                        vtRais(i, j) = 0
                    End If
                    vtRaisGlo(i, j) = vtRaisGlo(i, j) + vtRais(i, j)
                Next j
            Next i

            ' grpCodGRPS is 0 (the company's own inscription) unless grouping option 0 is off, the
            ' collection type is 2 and the CEI differs from filCGCCompleto. Only in that case does
            ' the header's own GRPS code become a separate link.
            If opAgrupColab(0).Value Then
                'se gera CEI inscr. cad. na GRPs
                grpCodGRPS = 0
            ElseIf d1stFichaFinanc.Fields("grpTipoRecolhimento").Value <> 2 Then
                'se não gera CEI abaixo do GRPs
                grpCodGRPS = 0
            Else
                'se for da mesma empresa considera o CEI da Empresa
                If dsetrat.Fields("filCGCCompleto").Value = d1stFichaFinanc.Fields("grpCodCeiRecolhCei").Value Then
                    grpCodGRPS = 0
                Else
                    'se for de outra empresa (coligada - considera o CEI inferior
                    grpCodGRPS = d1stFichaFinanc.Fields("fihCodGrps").Value
                End If
            End If


            ' A new link number is issued at every change between consecutive headers, not per
            ' distinct code. GRPS sequence 0,7,0 yields links 1,2,3.
            If grpCodGRPS <> grpCodGRPSAnt Then
                grpCodGRPSAnt = grpCodGRPS
                iNroVincDif = iNroVincDif + 1

            End If

            vtVinc(iMes) = iNroVincDif

            ' The search stops at a matching link number or at the first free (-1) slot, leaving j
            ' at the slot to use.
            AchouDif = False
            For j = 1 To VB6ArrayMethods.UBound6(vtVincDifCod, 1)
                If vtVincDifCod(j) = iNroVincDif Then
                    AchouDif = True
                    Exit For
                ElseIf vtVincDifCod(j) = -1 Then
                    Exit For
                End If
            Next j
            ' A new link records its inscription once: 14 zeros for the company's own, or the CEI
            ' formatted to 12 digits.
            If Not AchouDif Then
                vtVincDifCod(j) = iNroVincDif
                If grpCodGRPS = 0 Then
                    vtVincDifInscr(j) = VB6Methods.String6(14, "0")
                Else
                    vtVincDifInscr(j) = VB6Methods.Format6(d1stFichaFinanc.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
                End If
            End If
            ' Runs whether or not the link was new, so the slot's GRPS code follows the latest
            ' header using it.
            vtVincCodGRPS(j) = grpCodGRPS

            vtVincSind(iMes) = d1stFichaFinanc.Fields("fihCodSindicato").Value
            vtVincHor(iMes) = d1stFichaFinanc.Fields("fihCodHorario").Value
            vtVincHorDia(iMes) = oLib.CR_fFormataValor(d1stFichaFinanc.Fields("fihHorasDia").Value)
            vtVincTpSal(iMes) = d1stFichaFinanc.Fields("fihTipoSalario").Value

            d1stFichaFinanc.MoveNext()
        Loop

        ' mesAdt13 and mes13Sal end up as the last month with a non-zero value, while their totals
        ' sum all months.
        For i = 1 To 12
            If vtRaisGlo(i, 2) <> 0 Then
                mesAdt13 = i
                totAdt13 = totAdt13 + vtRaisGlo(i, 2)
            End If
            If vtRaisGlo(i, 3) <> 0 Then
                mes13Sal = i
                tot13Sal = tot13Sal + vtRaisGlo(i, 3)
            End If
            totComis = totComis + vtRaisGlo(i, 4)
            ' The director value is not summed; the last month with a non-zero amount wins.
            If vtRaisGlo(i, 5) <> 0 Then
                vlrDiretor = vtRaisGlo(i, 5)
            End If

            AvisoPrevio = AvisoPrevio + vtRaisGlo(i, 6)
            ' The overall total covers subgroups 1 through 16, the same range the detail loop
            ' fills.
            For j = 1 To 16
                totGerColab = totGerColab + vtRaisGlo(i, j)
            Next j
        Next i

        ' The divisor is pffRAISNroMeses when present and non-zero, otherwise the span ultMes -
        ' primMes + 1.
        If Not IsDBNull(dsetrat.Fields("pffRAISNroMeses").Value) Then
            If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
                iRet = CShort(dsetrat.Fields("pffRAISNroMeses").Value)
            Else
                iRet = ultMes - primMes + 1
            End If
        Else
            iRet = ultMes - primMes + 1
        End If

        ' A zero span is forced to 1 to avoid dividing by zero.
        If iRet = 0 Then
            iRet = 1
        End If
        ' Commission becomes a monthly average truncated to 2 decimals. For example, 1000 over 3
        ' months gives 333.333… and then 333.33.
        totComis = totComis / iRet
        totComis = oLib.CR_fTrunca(totComis, 2)

        fGetRemun = 0

' The shared exit point: the success, early-return and error paths all close both recordsets here.
GetRmsDone:

        If Not d1stFichaFinanc Is Nothing AndAlso d1stFichaFinanc.State = ADODB.ObjectStateEnum.adStateOpen Then d1stFichaFinanc.Close()
        d1stFichaFinanc = Nothing
        If Not d2ndFichaFinanc Is Nothing AndAlso d2ndFichaFinanc.State = ADODB.ObjectStateEnum.adStateOpen Then d2ndFichaFinanc.Close()
        d2ndFichaFinanc = Nothing

        Sql = ""

        Exit Function

TrataErro:

        iErr = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Remuneração Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        ' An error-handler result of 4 retries the failing statement and 5 skips it. Any other
        ' result returns -1 through the cleanup.
        Select Case iErr
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetRemun = -1

        Resume GetRmsDone
        Resume


    End Function

    ''' <summary>
    ''' salContr takes the most recent salary-history value on or before pdtFimPesq. If that row is
    ''' missing, null or zero, it falls back to fGetSalFichaFinanc's salContrFF, and a -1 from that
    ''' call aborts with -1.
    ''' </summary>
    Private Function fGetSalContr(ByRef pdtFimPesq As Object) As Short

        Dim iRet As Short
        Dim iErr As Short
        Dim pffCodCargo As String = "", CodCargoEmp As String = ""

        Dim d1stCESHisSal As ADODB.Recordset

        On Error GoTo TrataErro

        salContr = 0
        Sql = "SELECT * FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND DataAlteracao <= " & oLib.CR_FormatData(pdtFimPesq, HSIS.BDClasse)
        Sql = Sql & " ORDER BY DataAlteracao DESC"
        d1stCESHisSal = HSIS.BDConexao.Execute(Sql, , 0)

        ' Ordering by DataAlteracao DESC makes the first row the latest change within the cut-off.
        If Not d1stCESHisSal.EOF Then
            If Not IsDBNull(d1stCESHisSal.Fields("ValorSalario").Value) Then
                salContr = oLib.CR_fFormataValor(d1stCESHisSal.Fields("ValorSalario").Value)
                If salContr = 0 Then
                    iRet = fGetSalFichaFinanc(pdtFimPesq)
                    If iRet = -1 Then
                        fGetSalContr = -1
                        GoTo GetSalDone
                    Else
                        salContr = salContrFF
                    End If
                End If
            Else
                iRet = fGetSalFichaFinanc(pdtFimPesq)
                If iRet = -1 Then
                    fGetSalContr = -1
                    GoTo GetSalDone
                Else
                    salContr = salContrFF
                End If
            End If
        Else
            iRet = fGetSalFichaFinanc(pdtFimPesq)
            If iRet = -1 Then
                fGetSalContr = -1
                GoTo GetSalDone
            Else
                salContr = salContrFF
                ' Only when there is no history row at all, and salContrFF is also zero, is the
                ' registered pffValorSalario used. The leading 0 & turns an empty value into "0".
                If salContr = 0 Then
                    salContr = oLib.CR_fFormataValor(0 & dsetrat.Fields("pffValorSalario").Value)
                End If
            End If
        End If

        ' The job comes from the history row. A null or zero job falls back to cargoFF when
        ' non-empty, then to pffCodCargo, then to "0".
        If Not d1stCESHisSal.EOF Then
            pffCodCargo = If(IsDBNull(d1stCESHisSal.Fields("CodCargo").Value), 0, d1stCESHisSal.Fields("CodCargo").Value)
            If pffCodCargo = 0 Then
                If cargoFF <> "" Then
                    pffCodCargo = cargoFF
                Else
                    pffCodCargo = If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), "0", dsetrat.Fields("pffCodCargo").Value)
                End If
            End If
        Else
            If cargoFF <> "" Then
                pffCodCargo = cargoFF
            Else
                pffCodCargo = If(IsDBNull(dsetrat.Fields("pffCodCargo").Value), "0", dsetrat.Fields("pffCodCargo").Value)
            End If
        End If

        ' P_EmpCargo "000" means jobs are looked up under company "000". Otherwise the history
        ' row's company is used, or sCodEmp when that row or its company is missing.
        If P_EmpCargo = "000" Then
            CodCargoEmp = "000"
        ElseIf Not d1stCESHisSal.EOF Then
            If Not IsDBNull(d1stCESHisSal.Fields("CodEmpresa").Value) Then
                CodCargoEmp = "" & d1stCESHisSal.Fields("CodEmpresa").Value
            Else
                CodCargoEmp = sCodEmp
            End If
        Else
            CodCargoEmp = sCodEmp
        End If

        Sql = "SELECT * FROM CES_CARGO WHERE CodCargo = '" & pffCodCargo & "'"
        Sql = Sql & " AND CodEmpresa = '" & CodCargoEmp & "'"

        ' The same recordset variable is reused, so the history result is closed before it.
        d1stCESHisSal.Close()
        d1stCESHisSal = Nothing
        d1stCESHisSal = HSIS.BDConexao.Execute(Sql, , 0)

        ' cboColab is "0" when the job is not found or has no CBO code.
        If Not d1stCESHisSal.EOF Then
            cboColab = If(IsDBNull(d1stCESHisSal.Fields("CodCBO").Value), "0", d1stCESHisSal.Fields("CodCBO").Value)
        Else
            cboColab = "0"
        End If

        fGetSalContr = 0

GetSalDone:

        If Not d1stCESHisSal Is Nothing Then d1stCESHisSal.Close()
        d1stCESHisSal = Nothing
        Sql = ""
        Exit Function

TrataErro:

        ' Handled like fGetRemun's errors: 4 retries, 5 continues with the next statement, and
        ' anything else returns -1 after cleanup.
        iErr = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case iErr
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetSalContr = -1

        Resume GetSalDone

    End Function
End Class
