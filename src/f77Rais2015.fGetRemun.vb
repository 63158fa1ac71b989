' Collects one employee's yearly payroll remuneration for the RAIS report and fills the form's
' shared month-by-group arrays and totals. fGetRemun takes the person and branch from the current
' dsetrat row and reads every payroll header dated from dtInicio to DtFinal. For each header it
' sums the detail rubrics by subgroup of vrCodGrupo into vtRais for that header's month, moves
' amounts between groups by payroll type, and adds them into vtRaisGlo. The vtVinc arrays record
' which distinct employment link, union and schedule apply to each month. The caller must position
' dsetrat and set the date range, group code and primMes/ultMes before calling, then read the
' totals afterwards.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Friend Class f77Rais2015
	Inherits VB6Form
	
    ''' <summary>
    ''' Returns 0 on success, including when no header row exists (the arrays then stay reset).
    ''' Returns -1 when unified processing finds no matching branch or when an error is neither
    ''' retried nor ignored.
    ''' </summary>
    Private Function fGetRemun() As Short
        On Error GoTo iResp
        Dim vlr, ref As Double
        Dim iResp As Short
        Dim i, k, cont, j, z As Short
        Dim ok As Boolean
        Dim vMatr As Short
        Dim DIADESC, MESDESC, ANODESC As Short
        Dim DATADESC As Object
        Dim I2 As Object
        Dim dset, dset3 As ADODB.Recordset
        'INICIALIZA OS VALORES
        For i = 1 To 12 'cont = QTDE DE MESES TRABALHADOS
            For k = 1 To 20 'QTDE DE GRUPOS
                vtRaisGlo(i, k) = 0
            Next
            vtVinc(i) = 0
            ' -1 marks a free slot; the link search further down stops at the first such slot.
            vtVincDifCod(i) = -1
            vtVincDifInscr(i) = ""
            vtVincCodGRPS(i) = 0
            vtVincSind(i) = ""
            vtVincHor(i) = ""
            vtVincHorDia(i) = 0
            vtVincTpSal(i) = ""
        Next
        ' Starting at -1 means a first header whose z is 0 or a positive GRPS code always opens
        ' link number 1.
        vMatr = -1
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
        ' When unified processing is off, only the current company and branch are read. Otherwise
        ' every company/branch pair whose unifying branch equals this branch is read.
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Else
            ' k counts the matches. The first match opens the clause with AND and the later ones
            ' join with OR, so two matches give AND ((emp=A AND fil=1) OR (emp=B AND fil=2)),
            ' closed after the loop.
            k = 0
            For i = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
                    k = k + 1
                    If k = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    End If
                End If
            Next
            ' No unifying pair means the query would be malformed, so the user is told, with
            ' wording that depends on whether the origin is H, and -1 is returned.
            If k = 0 Then
                If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
                    VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                Else
                    VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                End If
                fGetRemun = -1
                GoTo Sair_Renamed
            End If
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
        Sql = Sql & " AND tflCodEmpresa = '000'"
        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
        Sql = Sql & " AND fihCodGRPS = grpCodGRPS"
        ' Because of this ordering, headers of the same company and branch arrive together, and
        ' the z comparison below only ever looks at the previous header.
        Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
        Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"

        I2 = System.Reflection.Missing.Value
        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, I2, 0)
        If dset.EOF = True Then
            fGetRemun = 0
            GoTo Sair_Renamed
        End If
        Do Until dset.EOF

            ' Each rubric's monetary and reference values are scaled by
            ' grrFatorMultipl/grrFatorDivisao and summed per subgroup, limited to the detail rows
            ' keyed to this header.
            Sql = "SELECT grrCodSubGrupo,"
            ' For database class 4, the values are cast to double before the arithmetic.
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                Sql = Sql & " sum(Cast(finValorReferencia as double) * grrFatorMultipl / grrFatorDivisao) AS REF"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql = Sql & " WHERE grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND finCodPessoa = " & dset.Fields("fihCodPessoa").Value
            Sql = Sql & " AND finDataCompet = " & dset.Fields("fihDataCompet").Value
            Sql = Sql & " AND finTipoFolha = '" & Replace("" & dset.Fields("fihTipoFolha").Value, "'", "''") & "'"
            Sql = Sql & " AND finTipoFolhaSecund = '" & Replace("" & dset.Fields("fihTipoFolhaSecund").Value, "'", "''") & "'"
            Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(CStr(dset.Fields("fihDtInicVigencia").Value), CR77LibLogin.HSIS.BDClasse)
            Sql = Sql & " AND finCaracFolha = " & dset.Fields("fihCaracFolha").Value
            Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY grrCodSubGrupo"
            Sql = Sql & " ORDER BY grrCodSubGrupo ASC"

            I2 = System.Reflection.Missing.Value
            dset3 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, I2, 0)

            ' The whole of vtRais is cleared for each header, so it holds only the current
            ' header's sums before they are added into vtRaisGlo.
            For i = 1 To 12 'CONTA QTDE DE MESES TRABALHADOS
                For k = 1 To 20 'CONTA QTDE DE GRUPOS DE RUBRICAS
                    vtRais(i, k) = 0
                Next
            Next

            j = Month(dset.Fields("fihDtInicVigencia").Value)
            Do Until dset3.EOF
                If dset3.Fields("VLR").Value Is System.DBNull.Value Then
                    vlr = 0
                Else
                    vlr = CR77Lib.oLib.CR_fFormataValor(dset3.Fields("VLR").Value)
                End If
                If dset3.Fields("REF").Value Is System.DBNull.Value Then
                    ref = 0
                Else
                    ref = CR77Lib.oLib.CR_fFormataValor(dset3.Fields("REF").Value)
                End If
                i = Month(dset.Fields("fihDtInicVigencia").Value)
                'VERIFICAÇÃO EXCLUSIVA PARA CLIENTE ESPECÍFICO - REMUNERAÇÃO 90 A/S = ULT. DIA DO MÊS DA RESCISÃO, CASO, DT INICIO VIGÊNCIA <= MÊS RESC.
                'VERIFICAÇÃO DE DESLIG. A/S - ID 90
                k = CShort(dset3.Fields("grrCodSubGrupo").Value)
                ' For this custom ID, subgroup 16 is cut off after the last day of the rescission
                ' month. For example, rescission on 10/03 gives 31/03; a header starting 01/04
                ' yields a positive difference and is zeroed, while one starting 01/03 is kept.
                If CR77LibLogin.HSIS.CustomID = "CST0027" And k = 16 Then
                    DATADESC = "" & dsetrat.Fields("pffDtRescisao").Value
                    If VB6Methods.IsDate6(DATADESC) Then
                        DIADESC = Day(dsetrat.Fields("pffDtRescisao").Value)
                        MESDESC = Month(dsetrat.Fields("pffDtRescisao").Value)
                        ANODESC = Year(dsetrat.Fields("pffDtRescisao").Value)
                        DIADESC = CR77Lib.oLib.CR_fUltimoDiaMes(MESDESC, ANODESC)
                        DATADESC = VB6Methods.Format6(CStr(DIADESC) & "/" & VB6Methods.Format6(MESDESC, "0#", 0, 0) & "/" & CStr(ANODESC), "dd/mm/yyyy", 0, 0)
                        'SE O DIA DO AFASTAMENTO FOR ANTERIOR AO MES ATUAL
                        If VB6VariantMethods.DateDiff6("d", DATADESC, dset.Fields("fihDtInicVigencia").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                            vlr = 0
                            ref = 0
                        End If
                    End If
                End If
                ' Only subgroups 1 to 16 are stored, and subgroup 16 keeps the reference sum
                ' instead of the monetary one.
                If k < 17 Then
                    If k <> 16 And k <> 19 Then
                        vtRais(i, k) = vlr
                    Else
                        vtRais(i, k) = ref
                    End If
                End If
                dset3.MoveNext()
            Loop
            dset3.Close()

            ' On payroll type 4, group 1 amounts are moved into group 3, which later feeds
            ' tot13Sal.
            If dset.Fields("tflTipoFolha").Value = 4 Then
                For i = 1 To 12
                    vtRais(i, 3) = vtRais(i, 3) + vtRais(i, 1)
                    vtRais(i, 1) = 0
                Next i
            End If
            ' On type 5 or secondary sheet 0701, group 1 goes into group 2, which later feeds
            ' totAdt13.
            If dset.Fields("tflTipoFolha").Value = 5 Or dset.Fields("fihTipoFolhaSecund").Value = "0701" Then
                For i = 1 To 12
                    vtRais(i, 2) = vtRais(i, 2) + vtRais(i, 1)
                    vtRais(i, 1) = 0
                Next i
            End If
            ' Negative subgroup sums are floored at 0 before they are accumulated.
            For i = 1 To 12
                For k = 1 To 20
                    If vtRais(i, k) < 0 Then vtRais(i, k) = 0
                    vtRaisGlo(i, k) = vtRaisGlo(i, k) + vtRais(i, k)
                Next
            Next
            ' z is 0 (a single link) when grouping option 0 is chosen, when the collection type
            ' isn't 2, or when the branch CNPJ equals the CEI. Otherwise the link is keyed by the
            ' header's GRPS code.
            If opAgrupColab(0).Value Then
                z = 0
            Else
                If dset.Fields("grpTipoRecolhimento").Value <> 2 Then
                    z = 0
                ElseIf dsetrat.Fields("filCGCCompleto").Value = dset.Fields("grpCodCeiRecolhCei").Value Then
                    z = 0
                Else
                    z = CShort(dset.Fields("fihCodGrps").Value)
                End If
            End If
            ' Only consecutive headers are compared, so if an earlier z comes back after a
            ' different one, it gets a new link number.
            If z <> vMatr Then
                vMatr = z
                iNroVincDif = iNroVincDif + 1
            End If
            vtVinc(j) = iNroVincDif
            ok = False
            ' Looks for the current link number among the stored codes. If it isn't found, i is
            ' left on the first free (-1) slot.
            For i = 1 To VB6ArrayMethods.UBound6(vtVincDifCod, 1)
                If vtVincDifCod(i) = iNroVincDif Then
                    ok = True
                    Exit For
                End If
                If vtVincDifCod(i) = -1 Then Exit For
            Next
            If ok = False Then
                vtVincDifCod(i) = iNroVincDif
                If z = 0 Then
                    ' A link with z = 0 is registered with an inscription of 14 zeros; otherwise
                    ' the CEI is formatted with a 12-digit mask.
                    vtVincDifInscr(i) = VB6Methods.String6(14, "0")
                Else
                    vtVincDifInscr(i) = VB6Methods.Format6(dset.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
                End If
            End If
            ' vtVincCodGRPS is indexed by link slot, while the fields below are indexed by month
            ' j, so a later header in the same month overwrites them.
            vtVincCodGRPS(i) = z
            vtVincSind(j) = dset.Fields("fihCodSindicato").Value
            vtVincHor(j) = dset.Fields("fihCodHorario").Value
            vtVincHorDia(j) = CR77Lib.oLib.CR_fFormataValor(dset.Fields("fihHorasDia").Value)
            vtVincTpSal(j) = dset.Fields("fihTipoSalario").Value
            dset.MoveNext()
        Loop

        ' mesAdt13 and mes13Sal end up as the last month with a nonzero amount, since any nonzero
        ' value counts as true.
        For i = 1 To 12
            If vtRaisGlo(i, 2) Then
                mesAdt13 = i
                totAdt13 = totAdt13 + vtRaisGlo(i, 2)
            End If
            If vtRaisGlo(i, 3) Then
                mes13Sal = i
                tot13Sal = tot13Sal + vtRaisGlo(i, 3)
            End If
            totComis = totComis + vtRaisGlo(i, 4)
            ' vlrDiretor takes the last nonzero month's value rather than a sum.
            If vtRaisGlo(i, 5) Then vlrDiretor = vtRaisGlo(i, 5)
            AvisoPrevio = AvisoPrevio + vtRaisGlo(i, 6)
            ' totGerColab adds groups 1 to 16 of every month.
            For k = 1 To 16  'total Remun
                totGerColab = totGerColab + vtRaisGlo(i, k)
            Next
        Next

        ' The month count comes from pffRAISNroMeses when it is present and nonzero; otherwise it
        ' is the span ultMes - primMes + 1.
        If Not dsetrat.Fields("pffRAISNroMeses").Value Is System.DBNull.Value Then
            If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
                cont = dsetrat.Fields("pffRAISNroMeses").Value
            Else
                cont = ultMes - primMes + 1
            End If
        Else
            cont = ultMes - primMes + 1
        End If
        If cont = 0 Then cont = 1
        ' Commissions are averaged per month and truncated, so 1000 over 3 months gives 333.33.
        totComis = totComis / cont
        totComis = CR77Lib.oLib.CR_fTrunca(totComis, 2)

        fGetRemun = 0

' The normal path, the early exits and the error path all end here, where the recordset references
' and Sql are released.
Sair_Renamed:

        dset = Nothing
        dset3 = Nothing
        Sql = ""
        Exit Function
iResp:
        ' The shared handler returns the user's choice: Retry runs the failing statement again,
        ' Ignore goes on with the next statement, and anything else returns -1 through the
        ' cleanup.
        iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Remuneração Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case iResp
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Ignore
                Resume Next
        End Select
        fGetRemun = -1
        Resume Sair_Renamed
        Resume
    End Function
End Class
