' Builds the yearly remuneration picture for the person on the current dsetrat row. It reads every
' pay sheet header that starts between dtInicio and DtFinal. For an indemnified notice that began
' before dtInicio but runs past it, it also reads type 2 sheets from the first day of the
' termination month. For each sheet it sums the amounts per rubric subgroup and places them in a
' month. It clips negatives and adds the results to vtRaisGlo. It also numbers the employment
' links by collection guide and records union, schedule and salary type per month. The form must
' have dsetrat positioned, dtInicio, DtFinal and vrCodGrupo set before the call. Every form-level
' array and total is reset at the start.
Imports VBLibrary

Partial Friend Class f77Rais2018AvPrj
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 when it finishes or when no sheet is found, and -1 when a unifying branch is
    ''' missing or an error is not retried. After the loop it scans months 1 to 12. mesAdt13 and
    ''' mes13Sal end up as the last month with a nonzero subgroup 2 or 3, and totAdt13 and tot13Sal
    ''' sum those subgroups. vlrDiretor keeps only the last nonzero subgroup 5 value, not a sum.
    ''' AvisoPrevio sums subgroup 6, and totGerColab sums subgroups 1 to 16.
    ''' </summary>
    Private Function fGetRemun() As Short

10000:  On Error GoTo lbErro

        ' Queried from SELECAO_RESCISAO only when pffDtRescisao is not null. It is read again
        ' later only under that same test, and it is closed at lbFim.
        Dim r77Rescisao As ADODB.Recordset
        ' In VB.NET every name in this list is Short. iSubGrupo is the column in vtRais. Subgroups
        ' from 17 upward are ignored. Subgroup 16 stores the summed reference value, and the other
        ' subgroups below 17 store the monetary value. Within one sheet, GROUP BY yields each
        ' subgroup once, so plain assignment never overwrites another row of that sheet. wErro is
        ' the code returned by CR_TrataErros.
        Dim iSubGrupo, wErro, wMes, i, j As Short
        ' Both sums become 0 when the database returns NULL. After the subgroup loop, a type 4
        ' sheet moves subgroup 1 into subgroup 3. A type 5 sheet, or one with secondary type 0701,
        ' moves subgroup 1 into subgroup 2. Negative cells are then set to 0 before being added to
        ' vtRaisGlo.
        Dim vrValMon1, vrValRef1 As Double
        ' Subgroup 3 goes to iMesRef, except for CustomID CST0188. Subgroups 6 to 11 always go to
        ' iMesRef, and are dropped when it is 0. Other subgroups go to the sheet's own month. On a
        ' type 2 sheet they count only when wDtAvisoPrevio is not a date or dtInicio is on or
        ' before it. iMesAdt13 is always the sheet's start month, and it indexes the link, union,
        ' schedule and salary type arrays.
        Dim iMesRef, iMesAdt13 As Short
        ' First filled from rscDataRescisao, then overwritten with pffDtRescisao on each type 2
        ' sheet. DateDiff6 with "d" returns the second date minus the first. So a positive
        ' DateDiff6(wDtAvisoPrevio, dtInicio) means the termination date falls before the period
        ' start.
        Dim wDtAvisoPrevio As Object = Nothing 'aviso previo
        ' The last notice day is the start plus rscNroDiasAviso minus 1. For example, 30 days from
        ' 10 December ends on 8 January. Because that end falls after a 1 January dtInicio,
        ' outroVinc becomes the first day of December.
        Dim dataFimAviso As Object = Nothing 'data do fim do aviso prev.
        ' Set to 0 in three cases: when grouping by CEI, when grpTipoRecolhimento is not 2, or
        ' when the branch CGC equals the guide's CEI. Otherwise it is the sheet's fihCodGrps. A
        ' change in this value between consecutive sheets starts a new link number.
        Dim wGuia As Short
        ' The scan over vtVincDifCod stops at the slot holding the current link number, or at the
        ' first slot still at -1. When the number is not found, it is written into that empty
        ' slot. The inscription is then fourteen zeros for guide 0, or grpCodCeiRecolhCei
        ' formatted to twelve digits. vtVincCodGRPS at the same index is updated on every sheet.
        Dim bAchou As Boolean
        ' Starts at -1, which the zero branches of wGuia never produce, so the first sheet opens
        ' link number 1.
        Dim wVinc As Short
        ' wTMP counts branches in tbFilUni that match the row's branch while the unified filter is
        ' built. Two matches yield AND ((empresa A AND filial 1) OR (empresa B AND filial 2)).
        ' With no match, a message is shown and the function returns -1 before any sheet is read.
        ' dtRescisao is used only for CustomID CST0027 and subgroup 16.
        Dim wTMP As Short, dtRescisao As Object = Nothing
        ' The day read from pffDtRescisao is replaced by the month's last day from
        ' CR_fUltimoDiaMes. A termination on 15 May therefore gives 31 May. A sheet starting on 1
        ' June then has its subgroup 16 values zeroed.
        Dim wUltDiaRatMes, wUltMesRatMes, wUltAnoRatMes As Short
        ' r77fihFin holds the sheet headers joined to TIPOFOLHA and GPRS. They are ordered by
        ' company, branch, person, start and pay date, so link changes follow that order.
        ' r77fihRat is reopened for each sheet with the subgroup sums.
        Dim r77fihFin, r77fihRat As ADODB.Recordset
        ' Either an empty string or a date string for the first day of the termination month.
        ' IsDate6 on this value decides whether the period filter gains an OR window from
        ' outroVinc to dtInicio. That window is restricted to tflTipoFolha 2.
        Dim outroVinc As Object = Nothing
        ' Divisor for the commission average. It uses pffRAISNroMeses when that field is neither
        ' NULL nor 0. Otherwise it counts the months marked in meses, and it is raised to 1 when
        ' still 0. The result is truncated to two decimals with CR_fTrunca.
        Dim iSind2 As Short

        'inicializa o vetor de rubricas

10100:  For j = 1 To 12
10105:      For i = 1 To 20
10110:          vtRaisGlo(j, i) = 0
10115:      Next
10120:      vtVinc(j) = 0
10125:      vtVincDifCod(j) = -1 'CDIF
10130:      vtVincDifInscr(j) = "" 'NDIF
10135:      vtVincCodGRPS(j) = 0
10140:      vtVincSind(j) = ""
10145:      vtVincHor(j) = ""
10150:      vtVincHorDia(j) = 0
10155:      vtVincTpSal(j) = ""
10160:  Next
10165:  wVinc = -1
10170:  iNroVincDif = 0
10175:  totAdt13 = 0
10180:  tot13Sal = 0
10185:  vlrDiretor = 0
10190:  mesAdt13 = 0
10195:  mes13Sal = 0
10200:  totComis = 0
10205:  AvisoPrevio = 0
10210:  totGerColab = 0
        ' Indexed by month 1 to 12, and index 0 is never used. Each sheet read sets its start
        ' month to 1. Sheets from the outroVinc window also mark their month, for example
        ' December.
        Dim meses(12) As Short

        'testa rescisão do ano

        If Not IsDBNull(dsetrat.Fields("pffDtRescisao").Value) Then

            'para 2015 as rescisões do ano anterior - aviso prévio indenizado
            'passam a ser informadas com data de rescisão do ano seguinte
            '    e as verbas de aviso prévio, 13o indenizado e  represenatação
            'são informadas no final do ano que foi efetuada a rescisão

            'lê pessoa

10215:      Sql = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
10220:      r77Rescisao = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

10225:      outroVinc = ""

10230:      If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 And opProjAvP(0).Value Or CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) > 2015 Then

                'tem rescisão no ano
10235:          If Not r77Rescisao.EOF Then

                    'verifica o tipo de caso de avaliação de rescisão
10240:              If Not IsDBNull(r77Rescisao.Fields("rscDataRescisao").Value) Then

10245:                  If r77Rescisao.Fields("rscAvisoIndenizado").Value = 1 Then

                            'é aviso prévio indenizado
10250:                      wDtAvisoPrevio = "" & r77Rescisao.Fields("rscDataRescisao").Value
10255:                      If VB6VariantMethods.DateDiff6("d", wDtAvisoPrevio, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                                'a rescisão gera verbas no ano - move com o aviso prévio
10260:                          dataFimAviso = VB6VariantMethods.DateAdd6("d", r77Rescisao.Fields("rscNroDiasAviso").Value - 1, wDtAvisoPrevio)
10265:                          If VB6VariantMethods.DateDiff6("d", dataFimAviso, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
10270:                              outroVinc = VB6Methods.Format6("01/" & VB6Methods.Format6(Month(wDtAvisoPrevio), "0#", 0, 0) & "/" & Year(wDtAvisoPrevio), "dd/mm/yyyy", 0, 0)
10275:                          End If
10280:                      End If
10285:                  End If
10290:              End If
10295:          End If
10300:      End If
        End If

        'lê folha e fichas do ano

10305:  Sql = "SELECT * "
10310:  Sql = Sql & " FROM FICHAFINANC_HEADER, TIPOFOLHA, GPRS"
10315:  Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value
10320:  If chkProcUnif.Value = 0 Then
10325:      Sql = Sql & " AND fihCodEmpresa = '" & sCodEmp & "'"
10330:      Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
10335:  Else

10340:      wTMP = 0

10345:      For i = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
10350:          If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
10355:              wTMP += 1
10360:              If wTMP = 1 Then
10365:                  Sql = Sql & " AND ((fihCodEmpresa='" & tbEmp(i) & "'"
10370:                  Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
10375:              Else
10380:                  Sql = Sql & " OR (fihCodEmpresa='" & tbEmp(i) & "'"
10385:                  Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
10390:              End If
10395:          End If
10400:      Next

10405:      If wTMP = 0 Then

                'eventual inconsistencia
10410:          If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
10415:              VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
10420:          Else
10425:              VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
10430:          End If

10435:          fGetRemun = -1
10440:          GoTo lbFim
10445:      End If
10450:      Sql = Sql & ")"
10455:  End If

10460:  Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
10465:  Sql = Sql & " AND tflCodEmpresa = '000'"
10470:  Sql = Sql & " AND ((fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
10475:  Sql = Sql & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse) & ")"

10480:  If VB6Methods.IsDate6(outroVinc) Then
10485:      Sql = Sql & " OR (fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(outroVinc, CR77LibLogin.HSIS.BDClasse)
10490:      Sql = Sql & " AND " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
10495:      Sql = Sql & " AND tflTipoFolha = 2))"
10500:  Else
10505:      Sql = Sql & ")"
10510:  End If

10515:  Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
10520:  Sql = Sql & " AND fihCodGRPS = grpCodGRPS"

10525:  Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
10530:  Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"

10535:  r77fihFin = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

10540:  If r77fihFin.EOF Then
10545:      fGetRemun = 0
10550:      GoTo lbFim
10555:  End If

10560:  While Not r77fihFin.EOF

            'se houver alguma ficha, significa que teve salario, entao marca o mes

            meses(Month(CDate(r77fihFin.Fields("fihDtInicVigencia").Value))) = 1

            'busca verbas no grupamento no grupo

10565:      Sql = "SELECT grrCodSubGrupo,"
            ' Both branches produce VLR and REF per subgroup, as the sum of value times
            ' grrFatorMultipl divided by grrFatorDivisao. A value of 900 with factors 1 and 3
            ' contributes 300. Database class 4 casts the columns to double first.
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                Sql = Sql & " sum(Cast(finValorReferencia as double) * grrFatorMultipl / grrFatorDivisao) AS REF"
            Else
                ' Other database classes multiply the stored columns directly.
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
            End If

10580:      Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
10585:      Sql = Sql & " WHERE grrCodGrupo=" & vrCodGrupo
10590:      Sql = Sql & " AND finCodPessoa = " & r77fihFin.Fields("fihCodPessoa").Value
10595:      Sql = Sql & " AND finDataCompet = " & r77fihFin.Fields("fihDataCompet").Value
10600:      Sql = Sql & " AND finTipoFolha = '" & r77fihFin.Fields("fihTipoFolha").Value & "'"
10605:      Sql = Sql & " AND finTipoFolhaSecund = '" & r77fihFin.Fields("fihTipoFolhaSecund").Value & "'"
10610:      Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(r77fihFin.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
10615:      Sql = Sql & " AND finCaracFolha = " & r77fihFin.Fields("fihCaracFolha").Value

10620:      Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
10625:      Sql = Sql & " GROUP BY grrCodSubGrupo"
10630:      Sql = Sql & " ORDER BY grrCodSubGrupo ASC"

            ' Closes the previous sheet's subgroup sums before the same variable receives the new
            ' recordset. The last one stays open until lbFim.
            If r77fihRat IsNot Nothing AndAlso r77fihRat.State = ADODB.ObjectStateEnum.adStateOpen Then
                r77fihRat.Close()
            End If
10635:      r77fihRat = CR77LibLogin.HSIS.BDConexao.Execute(Sql)


            'lança o vetor de rubricas

10640:      For i = 1 To 12
10645:          For j = 1 To 20
10650:              vtRais(i, j) = 0
10655:          Next
10660:      Next

            'cada ficha é lançada no mês de seu inicio de vigenccia

10665:      iMesRef = Month(r77fihFin.Fields("fihDtInicVigencia").Value)

10670:      If r77fihFin.Fields("tflTipoFolha").Value = 2 Then
                ' Termination sheets with indemnified notice move iMesRef to the month the notice
                ' ends. The end is pffDtRescisao plus rscNroDiasAviso minus 1, so 30 days from the
                ' 10th of March end on the 8th of April. If the end falls after DtFinal, iMesRef
                ' becomes 0 and that sheet's subgroups 3 and 6 to 11 are dropped. r77Rescisao is only
                ' read under the same pffDtRescisao test that opened it.
                If Not IsDBNull(dsetrat.Fields("pffDtRescisao").Value) Then
                    'verifica se a rescisão está no ano de refrencia
10675:              If Not r77Rescisao.EOF Then
10680:                  If r77Rescisao.Fields("rscAvisoIndenizado").Value = 1 Then
10685:                      wDtAvisoPrevio = "" & dsetrat.Fields("pffDtRescisao").Value

10690:                      dataFimAviso = VB6VariantMethods.DateAdd6("d", r77Rescisao.Fields("rscNroDiasAviso").Value - 1, wDtAvisoPrevio)

10695:                      If VB6VariantMethods.DateDiff6("d", dataFimAviso, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
10700:                          iMesRef = 0
10705:                      Else
10710:                          iMesRef = Month(dataFimAviso)
10715:                      End If
10720:                  End If
10725:              End If
                End If
10730:      End If

10735:      iMesAdt13 = Month(r77fihFin.Fields("fihDtInicVigencia").Value)

            'lê do alote todas as verbas naquela ficha

10740:      While Not r77fihRat.EOF

10745:          If IsDBNull(r77fihRat.Fields("VLR").Value) Then
10750:              vrValMon1 = 0
10755:          Else
10760:              vrValMon1 = CR77Lib.oLib.CR_fFormataValor(r77fihRat.Fields("VLR").Value)
10765:          End If

10770:          If IsDBNull(r77fihRat.Fields("REF").Value) Then
10775:              vrValRef1 = 0
10780:          Else
10785:              vrValRef1 = CR77Lib.oLib.CR_fFormataValor(r77fihRat.Fields("REF").Value)
10790:          End If

10795:          wMes = Month(r77fihFin.Fields("fihDtInicVigencia").Value)

10800:          iSubGrupo = r77fihRat.Fields("grrCodSubGrupo").Value

10805:          If CR77LibLogin.HSIS.CustomID = "CST0027" And iSubGrupo = 16 Then

10810:              dtRescisao = "" & dsetrat.Fields("pffDtRescisao").Value

10815:              If VB6Methods.IsDate6(dtRescisao) Then

10820:                  wUltDiaRatMes = Day(dsetrat.Fields("pffDtRescisao").Value)
10825:                  wUltMesRatMes = Month(dsetrat.Fields("pffDtRescisao").Value)
10830:                  wUltAnoRatMes = Year(dsetrat.Fields("pffDtRescisao").Value)

10835:                  wUltDiaRatMes = CR77Lib.oLib.CR_fUltimoDiaMes(wUltMesRatMes, wUltAnoRatMes)

10840:                  dtRescisao = VB6Methods.Format6(wUltDiaRatMes & "/" & VB6Methods.Format6(wUltMesRatMes, "0#", 0, 0) & "/" & wUltAnoRatMes, "dd/mm/yyyy", 0, 0)

10845:                  If VB6VariantMethods.DateDiff6("d", dtRescisao, r77fihFin.Fields("fihDtInicVigencia").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
10850:                      vrValMon1 = 0
10855:                      vrValRef1 = 0
10860:                  End If
10865:              End If
10870:          End If

                'transfere para o vetor de rubricas

10875:          If iSubGrupo < 17 Then
10880:              If Not (iSubGrupo = 16) And Not (iSubGrupo = 19) Then
10885:                  If iSubGrupo = 3 And CR77LibLogin.HSIS.CustomID <> "CST0188" Or iSubGrupo = 6 Or iSubGrupo = 7 Or iSubGrupo = 8 Or iSubGrupo = 9 Or iSubGrupo = 10 Or iSubGrupo = 11 Then  '13o salario
10890:                      If iMesRef <> 0 Then
10895:                          vtRais(iMesRef, iSubGrupo) = vrValMon1
10900:                      Else
10905:                      End If
10910:                  Else
10915:                      If r77fihFin.Fields("tflTipoFolha").Value = 2 Then
10920:                          If VB6Methods.IsDate6(wDtAvisoPrevio) Then
10925:                              If VB6VariantMethods.DateDiff6("d", wDtAvisoPrevio, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) <= 0 Then
10930:                                  vtRais(wMes, iSubGrupo) = vrValMon1
10935:                              End If
10940:                          Else
10945:                              vtRais(wMes, iSubGrupo) = vrValMon1
10950:                          End If
10955:                      Else
10960:                          vtRais(wMes, iSubGrupo) = vrValMon1
10965:                      End If
10970:                  End If
10975:              Else 'férias e adiantamento de férias
10980:                  vtRais(wMes, iSubGrupo) = vrValRef1
10985:              End If
10990:          End If
10995:          r77fihRat.MoveNext()
11000:      End While

11005:      If r77fihFin.Fields("tflTipoFolha").Value = 4 Then 'rescisão : manda tudo de 1 pra 3
11010:          For i = 1 To 12
11015:              vtRais(i, 3) = vtRais(i, 3) + vtRais(i, 1)
11020:              vtRais(i, 1) = 0
11025:          Next
11030:      End If

11035:      If r77fihFin.Fields("tflTipoFolha").Value = 5 Or (r77fihFin.Fields("fihTipoFolhaSecund").Value = "0701") Then 'PLR: manda tudo de 1 pra 2
11040:          For i = 1 To 12
11045:              vtRais(i, 2) = vtRais(i, 2) + vtRais(i, 1)
11050:              vtRais(i, 1) = 0
11055:          Next
11060:      End If

11065:      For i = 1 To 12

11070:          For j = 1 To 20

                    'na rescisão pode sair com o aviso prévio em dezembro e provocar uma negativo...ajusta

11075:              If vtRais(i, j) < 0 Then
11080:                  vtRais(i, j) = 0
11085:              End If

                    'acumula no vetor de rubricas de várias fichas e vínculos

11090:              vtRaisGlo(i, j) = vtRaisGlo(i, j) + vtRais(i, j)

11095:          Next

11100:      Next

            'grava dados sobre vinculo

            '--------------------------------
            'critérios de quebra de vínculos
            '--------------------------------

            'o código de calculo de agrupamento
            'esta na rotina de cálculo de rateios - quebra do sub-grupo

11105:      If opAgrupColab(0).Value Then ' por CEI
11110:          wGuia = 0
11115:      ElseIf r77fihFin.Fields("grpTipoRecolhimento").Value <> 2 Then
11120:          wGuia = 0
11125:      ElseIf dsetrat.Fields("filCGCCompleto").Value = r77fihFin.Fields("grpCodCeiRecolhCei").Value Then
11130:          wGuia = 0
11135:      Else
11140:          wGuia = r77fihFin.Fields("fihCodGrps").Value
11145:      End If

11150:      If wGuia <> wVinc Then
11155:          wVinc = wGuia
11160:          iNroVincDif += 1
11165:      End If

11170:      vtVinc(iMesAdt13) = iNroVincDif

11175:      If iMesRef <> 0 Then
11180:          vtVinc(iMesRef) = iNroVincDif
11185:      End If

            'guarda o código de numeração definitiva
            '---------------------------------------

11190:      bAchou = False

11195:      For i = 1 To VB6ArrayMethods.UBound6(vtVincDifCod, 1)
11200:          If vtVincDifCod(i) = iNroVincDif Then
                    'número repetido...sai p/ deixar o índice certo
11205:              bAchou = True
11210:              Exit For
11215:          Else
11220:              If vtVincDifCod(i) = -1 Then
11225:                  Exit For
11230:              End If
11235:          End If
11240:      Next

11245:      If bAchou = False Then 'grava o novo
11250:          vtVincDifCod(i) = iNroVincDif
11255:          If wGuia = 0 Then
11260:              vtVincDifInscr(i) = VB6Methods.String6(14, "0")
11265:          Else
11270:              vtVincDifInscr(i) = VB6Methods.Format6(r77fihFin.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
11275:          End If
11280:      End If

            'guarda o código de recolhimento

11285:      vtVincCodGRPS(i) = wGuia

            'guarda o sindicato

11290:      vtVincSind(iMesAdt13) = r77fihFin.Fields("fihCodSindicato").Value

            'guarda o horário

11295:      vtVincHor(iMesAdt13) = r77fihFin.Fields("fihCodHorario").Value
11300:      vtVincHorDia(iMesAdt13) = CR77Lib.oLib.CR_fFormataValor(r77fihFin.Fields("fihHorasDia").Value)

            'guarda o tipo de salário

11305:      vtVincTpSal(iMesAdt13) = r77fihFin.Fields("fihTipoSalario").Value

11310:      If iMesRef <> 0 Then
11315:          vtVincSind(iMesRef) = r77fihFin.Fields("fihCodSindicato").Value
11320:          vtVincHor(iMesRef) = r77fihFin.Fields("fihCodHorario").Value
11325:          vtVincHorDia(iMesRef) = CR77Lib.oLib.CR_fFormataValor(r77fihFin.Fields("fihHorasDia").Value)
                'guarda o tipo de salário
11330:          vtVincTpSal(iMesRef) = r77fihFin.Fields("fihTipoSalario").Value
11335:      End If

            'próxima ficha

11340:      r77fihFin.MoveNext()
11345:  End While
        'rotina especial

11350:  For i = 1 To 12
11355:      If vtRaisGlo(i, 2) <> 0 Then
11360:          mesAdt13 = i
11365:          totAdt13 += vtRaisGlo(i, 2)
11370:      End If
11375:      If vtRaisGlo(i, 3) <> 0 Then
11380:          mes13Sal = i
11385:          tot13Sal += vtRaisGlo(i, 3)
11390:      End If
            'comissões
11395:      totComis += vtRaisGlo(i, 4)
            'diretores
11400:      If vtRaisGlo(i, 5) <> 0 Then
11405:          vlrDiretor = vtRaisGlo(i, 5)
11410:      End If

            'aviso previo
11415:      AvisoPrevio += vtRaisGlo(i, 6)

            'gerais

11420:      For j = 1 To 16
11425:          totGerColab += vtRaisGlo(i, j)
11430:      Next

11435:  Next

        'somente as remunerações na média.....
11440:  If Not IsDBNull(dsetrat.Fields("pffRAISNroMeses").Value) Then
11445:      If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
11450:          iSind2 = dsetrat.Fields("pffRAISNroMeses").Value
11455:      Else
11460:          iSind2 = 0
                ' The stored month count is 0 here, so the months that had at least one sheet are
                ' counted instead.
                For i = 1 To 12
                    If meses(i) = 1 Then
                        iSind2 = iSind2 + 1
                    End If
                Next
11465:      End If
11470:  Else
11475:      iSind2 = 0
            ' The stored month count is NULL, so the same count of months with sheets is used.
            For i = 1 To 12
                If meses(i) = 1 Then
                    iSind2 = iSind2 + 1
                End If
            Next
11480:  End If

11485:  If iSind2 = 0 Then
11490:      iSind2 = 1
11495:  End If

11500:  totComis = totComis / iSind2

11505:  totComis = CR77Lib.oLib.CR_fTrunca(totComis, 2)

11510:  fGetRemun = 0

' Reached after normal completion, after an empty header query, after a missing unifying branch,
' and through Resume lbFim from the handler. The result already set is kept.
lbFim:
        ' The rescission recordset exists only when pffDtRescisao was not null, hence the Nothing
        ' check before closing.
        If r77Rescisao IsNot Nothing AndAlso r77Rescisao.State = ADODB.ObjectStateEnum.adStateOpen Then
            r77Rescisao.Close()
        End If
        r77Rescisao = Nothing
        ' The subgroup recordset is Nothing when no sheet was read.
        If r77fihRat IsNot Nothing AndAlso r77fihRat.State = ADODB.ObjectStateEnum.adStateOpen Then
            r77fihRat.Close()
        End If
11520:  r77fihFin = Nothing
11525:  r77fihRat = Nothing
11530:  Sql = ""

11535:  Exit Function

' CR_TrataErros receives the error number, its text, the person, the external registration and
' Erl. Erl is the numeric label of the failing statement. The code it returns picks the recovery
' path.
lbErro:

11545:  wErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Remuneração Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value & " Lin.: " & Erl())
11550:  If wErro = 4 Then
            ' Code 4 runs the failing statement again.
            Resume
        ElseIf wErro = 5 Then
            ' Code 5 skips the failing statement and continues. Any other code sets -1 and goes to
            ' the cleanup at lbFim.
            Resume Next
11555:  End If

11560:  fGetRemun = -1

11565:  Resume lbFim

11570:  Resume

    End Function
End Class
