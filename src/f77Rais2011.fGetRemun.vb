' Builds the RAIS remuneration figures for the worker in the current dsetrat row, taking every
' payroll header whose vigência start falls between dtInicio and DtFinal. For each header it sums
' the grouped rubrics of vrCodGrupo by subgroup into vtRais for that month, then adds them into
' the running vtRaisGlo. It also records which vínculo each month belongs to in the vtVinc arrays.
' After the loop it derives the module-level totals: 13th advance, 13th salary, commissions,
' director value, aviso prévio and totGerColab. It returns 0 on success or when no header exists,
' and -1 when the branch is not unifying or an error is not retried.
Option Strict Off
Option Explicit On

Partial Friend Class f77Rais2011
	Inherits VBLibrary.VB6Form


    Private Function fGetRemun() As Short
        ' Any runtime error goes to L4, where CR_TrataErros decides between retrying, skipping or
        ' aborting.
        On Error GoTo L4

        ' In VB.NET one As clause types every name in the list, so all four are Short. sMes is
        ' also reused as the tbEmp index in the unified branch.
        Dim sMes, wIndSub, wFlag, iCodSubGru As Short
        Dim vlr, ref As Double
        Dim iMesAc As Short
        Dim iResp As Short
        Dim vDtAviso As Object
        'Inicializa o vetor de remuneracoes
        For sMes = 1 To 12
            For wIndSub = 1 To 20
                vtRaisGlo(sMes, wIndSub) = 0
            Next wIndSub
            'Inicializacao de vetores com o vinculo introduzidos para 13o na folha de fimde ano
            vtVinc(sMes) = 0
            ' -1 marks a free slot; the search after the vínculo numbering stops at the first -1.
            vtVincDifCod(sMes) = -1
            vtVincDifInscr(sMes) = ""
            vtVincCodGRPS(sMes) = 0
            vtVincSind(sMes) = ""
            vtVincHor(sMes) = ""
            vtVincHorDia(sMes) = 0
            vtVincTpSal(sMes) = ""

        Next sMes
        'Pesquisa Ficha Financeira
        Dim varCdGRPSanterior As Short
        ' Starts at -1 so the first header, whose stipovinc is 0 or a GRPS code, opens vínculo 1.
        varCdGRPSanterior = -1

        'Incializacoes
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
        ' With unified processing unchecked, only the worker's own company and branch are read.
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Else
            wFlag = 0
            ' Builds one OR group from every tbEmp entry whose tbFilUni matches the branch. For
            ' two matches it yields AND ((fihCodEmpresa='A' AND fihNroFilial=1) OR
            ' (fihCodEmpresa='B' AND fihNroFilial=2)), and the outer parenthesis is closed below.
            ' tbFilUni and tbFil are indexed up to UBound of tbEmp.
            For sMes = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(sMes) = dsetrat.Fields("ratNroFilial").Value Then
                    wFlag = wFlag + 1
                    If wFlag = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(sMes), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & CStr(tbFil(sMes)) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(sMes), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & CStr(tbFil(sMes)) & ")"
                    End If

                End If

            Next sMes

            ' No matching unifying entry means there is no valid filter, so the user is warned and
            ' the function returns -1 without querying.
            If wFlag = 0 Then
                If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                Else
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")

                End If
                fGetRemun = -1
                GoTo L3
            Else
                Sql = Sql & ")"
            End If

        End If
        Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
        Sql = Sql & " AND tflCodEmpresa = '000'"
        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
        Sql = Sql & " AND fihCodGRPS = grpCodGRPS"
        ' Chronological order within company and branch matters because a vínculo change is
        ' detected only against the previous header.
        Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
        Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"
        Dim rstfin As ADODB.Recordset
        Dim rst2 As ADODB.Recordset
        rstfin = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        ' With no headers the totals keep the zeros set above and the result is 0.
        If rstfin.EOF = True Then
            fGetRemun = 0
            GoTo L3
        End If

        Dim iNroMesesTrab As Short
        Dim mDemi, dDemi, aDemi As Short
        Dim stipovinc As Short
        Dim idec As Short

        Do While rstfin.EOF = False
            ' For one header this sums each rubric scaled by grrFatorMultipl/grrFatorDivisao,
            ' grouped by subgroup, giving a value total and a reference total.
            Sql = "SELECT grrCodSubGrupo,"
            Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
            Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql = Sql & " WHERE grrCodGrupo=" & CStr(vrCodGrupo)
            Sql = Sql & " AND finCodPessoa = " & rstfin.Fields("fihCodPessoa").Value
            Sql = Sql & " AND finDataCompet = " & rstfin.Fields("fihDataCompet").Value
            Sql = Sql & " AND finTipoFolha = '" & Replace("" & rstfin.Fields("fihTipoFolha").Value, "'", "''") & "'"
            Sql = Sql & " AND finTipoFolhaSecund = '" & Replace("" & rstfin.Fields("fihTipoFolhaSecund").Value, "'", "''") & "'"
            Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(CStr(rstfin.Fields("fihDtInicVigencia").Value), CR77LibLogin.HSIS.BDClasse)
            Sql = Sql & " AND finCaracFolha = " & rstfin.Fields("fihCaracFolha").Value
            Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY grrCodSubGrupo"
            Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
            rst2 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
            ' vtRais is cleared per header so each header is added into vtRaisGlo once. Only the
            ' row for the header's month is then filled.
            For sMes = 1 To 12
                For wIndSub = 1 To 20
                    vtRais(sMes, wIndSub) = 0
                Next wIndSub
            Next sMes
            iMesAc = Month(rstfin.Fields("fihDtInicVigencia").Value)
            Do While Not rst2.EOF
                If IsDBNull(rst2.Fields("VLR").Value) Then
                    vlr = 0
                Else
                    vlr = CR77Lib.oLib.CR_fFormataValor(rst2.Fields("VLR").Value)
                End If
                If IsDBNull(rst2.Fields("REF").Value) Then
                    ref = 0
                Else
                    ref = CR77Lib.oLib.CR_fFormataValor(rst2.Fields("REF").Value)
                End If
                sMes = Month(rstfin.Fields("fihDtInicVigencia").Value)

                iCodSubGru = rst2.Fields("grrCodSubGrupo").Value
                ' For CST0027, subgroup 16 is zeroed on headers starting after the last day of the
                ' termination month. For a rescisão on 10/03 the cutoff is 31/03: a header from
                ' 01/04 gives DateDiff 1 and is zeroed, while 15/03 gives a negative value and is
                ' kept.
                If CR77LibLogin.HSIS.CustomID = "CST0027" And iCodSubGru = 16 Then
                    vDtAviso = "" & dsetrat.Fields("pffDtRescisao").Value
                    If VBLibrary.VB6Methods.IsDate6(vDtAviso) = True Then
                        dDemi = Day(CDate(dsetrat.Fields("pffDtRescisao").Value))
                        mDemi = Month(CDate(dsetrat.Fields("pffDtRescisao").Value))
                        aDemi = Year(CDate(dsetrat.Fields("pffDtRescisao").Value))
                        dDemi = CR77Lib.oLib.CR_fUltimoDiaMes(mDemi, aDemi)
                        vDtAviso = VBLibrary.VB6Methods.Format6(CStr(dDemi) & "/" & VBLibrary.VB6Methods.Format6(mDemi, "0#", 0, 0) & "/" & CStr(aDemi), "dd/mm/yyyy", 0, 0)
                        If VBLibrary.VB6VariantMethods.DateDiff6("d", vDtAviso, rstfin.Fields("fihDtInicVigencia").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                            vlr = 0
                            ref = 0
                        End If
                    End If
                End If

                ' Subgroups 17 and above are dropped here. Subgroup 16 stores the reference total
                ' instead of the monetary value.
                If iCodSubGru < 17 Then
                    If iCodSubGru <> 16 And iCodSubGru <> 19 Then
                        vtRais(sMes, iCodSubGru) = vlr
                    Else
                        vtRais(sMes, iCodSubGru) = ref
                    End If
                End If
                rst2.MoveNext()
            Loop
            rst2.Close()
            ' On folha type 4, subgroup 1 is moved into subgroup 3.
            If rstfin.Fields("tflTipoFolha").Value = 4 Then 'adt.13
                For sMes = 1 To 12
                    vtRais(sMes, 3) = vtRais(sMes, 3) + vtRais(sMes, 1)
                    vtRais(sMes, 1) = 0
                Next sMes
            End If
            ' Type 5 or secondary folha 0701 moves subgroup 1 into subgroup 2. If type 4 already
            ' ran, subgroup 1 is zero and nothing more moves.
            If rstfin.Fields("tflTipoFolha").Value = 5 Or rstfin.Fields("fihTipoFolhaSecund").Value = "0701" Then 'Complementar Adt 13
                For sMes = 1 To 12
                    vtRais(sMes, 2) = vtRais(sMes, 2) + vtRais(sMes, 1)
                    vtRais(sMes, 1) = 0
                Next sMes
            End If
            For sMes = 1 To 12
                For wIndSub = 1 To 20
                    ' Negative subgroup totals are clipped to zero before accumulation, so a
                    ' header can never reduce vtRaisGlo.
                    If vtRais(sMes, wIndSub) < 0 Then
                        vtRais(sMes, wIndSub) = 0
                    End If
                    vtRaisGlo(sMes, wIndSub) = vtRaisGlo(sMes, wIndSub) + vtRais(sMes, wIndSub)
                Next wIndSub
            Next sMes
            ' stipovinc is 0 in three cases: when grouping by registration establishment, when
            ' recolhimento type is not 2, or when the CEI equals the branch CGC. Otherwise it is
            ' the header's GRPS code.
            If opAgrupColab(0).Value = True Then 'Agrupa por Establ Registro
                stipovinc = 0
            Else
                If rstfin.Fields("grpTipoRecolhimento").Value <> 2 Then
                    stipovinc = 0 'G.R.P.S
                Else
                    If dsetrat.Fields("filCGCCompleto").Value = rstfin.Fields("grpCodCeiRecolhCei").Value Then
                        stipovinc = 0 'G.R.P.S
                    Else
                        stipovinc = rstfin.Fields("fihCodGrps").Value
                    End If
                End If
            End If
            ' Only consecutive headers are compared, so the code sequence 0, 5, 0 produces
            ' vínculos 1, 2 and 3.
            If stipovinc <> varCdGRPSanterior Then 'Novo vinculo
                varCdGRPSanterior = stipovinc
                iNroVincDif = iNroVincDif + 1
            End If
            ' A later header in the same month overwrites the month's vínculo.
            vtVinc(iMesAc) = iNroVincDif
            Dim achou As Boolean
            achou = False
            ' Finds the slot already holding this vínculo number or the first free -1 slot; idec
            ' keeps that position after Exit For.
            For idec = 1 To VBLibrary.VB6ArrayMethods.UBound6(vtVincDifCod, 1)
                If vtVincDifCod(idec) = iNroVincDif Then
                    achou = True
                    Exit For
                Else
                    If vtVincDifCod(idec) = -1 Then
                        Exit For
                    End If
                End If
            Next idec
            If Not achou Then
                vtVincDifCod(idec) = iNroVincDif
                If stipovinc = 0 Then
                    ' stipovinc 0 gets an all-zero inscription; otherwise the CEI is formatted
                    ' with leading zeros.
                    vtVincDifInscr(idec) = VBLibrary.VB6Methods.String6(14, "0")
                Else
                    vtVincDifInscr(idec) = VBLibrary.VB6Methods.Format6(rstfin.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
                End If
            End If
            ' The GRPS code is indexed by vínculo slot, while sindicato, horário and salary type
            ' below are indexed by month.
            vtVincCodGRPS(idec) = stipovinc
            vtVincSind(iMesAc) = rstfin.Fields("fihCodSindicato").Value
            vtVincHor(iMesAc) = rstfin.Fields("fihCodHorario").Value
            vtVincHorDia(iMesAc) = CR77Lib.oLib.CR_fFormataValor(rstfin.Fields("fihHorasDia").Value)
            vtVincTpSal(iMesAc) = rstfin.Fields("fihTipoSalario").Value

            rstfin.MoveNext()
        Loop
        ' mesAdt13 and mes13Sal end as the last month with a nonzero value, and their totals sum
        ' every month.
        For sMes = 1 To 12
            If vtRaisGlo(sMes, 2) <> 0 Then
                mesAdt13 = sMes
                totAdt13 = totAdt13 + vtRaisGlo(sMes, 2)
            End If
            If vtRaisGlo(sMes, 3) <> 0 Then
                mes13Sal = sMes
                tot13Sal = tot13Sal + vtRaisGlo(sMes, 3)
            End If
            totComis = totComis + vtRaisGlo(sMes, 4)
            If vtRaisGlo(sMes, 5) <> 0 Then
                ' vlrDiretor is not summed: it keeps the last month with a nonzero subgroup 5.
                vlrDiretor = vtRaisGlo(sMes, 5)
            End If
            AvisoPrevio = AvisoPrevio + vtRaisGlo(sMes, 6)
            'Remuneraçao total antes das deduçoes
            For wIndSub = 1 To 16
                totGerColab = totGerColab + vtRaisGlo(sMes, wIndSub)
            Next wIndSub
        Next sMes
        ' The commission average uses pffRAISNroMeses when it is set and nonzero, else ultMes -
        ' primMes + 1. For primMes 3 and ultMes 8 that is 6 months, so 1200 in commissions becomes
        ' 200.
        If Not IsDBNull(dsetrat.Fields("pffRAISNroMeses").Value) Then
            If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
                iNroMesesTrab = CShort(dsetrat.Fields("pffRAISNroMeses").Value)
            Else
                iNroMesesTrab = ultMes - primMes + 1
            End If
        Else
            iNroMesesTrab = ultMes - primMes + 1
        End If
        ' A zero month count is raised to 1 so the division below cannot fail.
        If iNroMesesTrab = 0 Then
            iNroMesesTrab = 1
        End If
        totComis = totComis / iNroMesesTrab
        ' CR_fTrunca is called with 2 decimal places on the average.
        totComis = CR77Lib.oLib.CR_fTrunca(totComis, 2)

        fGetRemun = 0
' Shared exit for success, the early returns and the error path: it releases both recordsets and
' clears Sql.
L3:
        rstfin = Nothing
        rst2 = Nothing
        Sql = ""
        Exit Function
L4:
        iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Remuneração Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        ' Response 4 retries the failing statement and 5 continues after it; any other response
        ' returns -1 through L3.
        Select Case iResp
            Case Is = 4
                Resume
            Case Is = 5
                Resume Next
        End Select
        fGetRemun = -1
        Resume L3
        Resume
    End Function
End Class
