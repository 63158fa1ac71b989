' Gathers one employee's remuneration for the RAIS year into the form's per-month arrays and
' totals. It first clears the accumulators. When the rescission's indemnified notice runs past
' dtInicio, it widens the date window back to the first day of the rescission month. It then reads
' each payroll header in the window and sums that header's rubrics by subgroup through the rubric
' grouping. Each header's month cells go into vtRais and are added to vtRaisGlo, and each header
' also sets the link number and the union, schedule, hours and salary type for its month. It
' depends on dsetrat sitting on the employee's row and on dtInicio, DtFinal, vrCodGrupo, primMes,
' ultMes and the form options being set beforehand.
Imports VBLibrary
Imports CRLib80

Partial Friend Class f77Rais2015AvPrj
   Inherits VBLibrary.VB6Form

   ''' <summary>
   ''' Returns 0 after a full pass, and also when no header matches. Returns -1 when the
   ''' unified-branch check finds no branch, or when the error handler gives up. After the loop,
   ''' mesAdt13 and mes13Sal keep the last month with a nonzero column 2 or 3. vlrDiretor keeps the
   ''' last nonzero column 5 value. totGerColab adds columns 1 to 16 of every month, so columns 17
   ''' to 20 never count.
   ''' </summary>
   Private Function fGetRemun() As Short
      '' Objetivo: Apurar remunerações do colaborador
      '' Retorno: -1 ERRO NA EXECUCAO, 0 - OK
      '' Parametros: Nenhum

10000:      On Error GoTo L7

      ' Month index in the 1 to 12 loops, but also the scan index over tbEmp and vtVincDifCod.
      ' After the vtVincDifCod scan it is the slot used for vtVincCodGRPS.
      Dim i As Short
      ' Counts matching unified branches while the filter is built, so the first one opens the
      ' parenthesised group and later ones are joined with OR. Elsewhere it is the column index 1
      ' to 20.
      Dim j As Short
      ' Comes from the GROUP BY result. Only codes below 17 are stored. Code 16 stores the
      ' reference sum instead of the monetary sum. Codes 3 and 6 to 11 go to dMesInicial's row,
      ' and the rest go to the header's own month.
      Dim iCodSubGrupo As Short
      ' Holds the rescission date text only when notice was indemnified. Later, IsDate6 on it
      ' decides whether type 2 headers are filtered by dtInicio.
      Dim vlrData As Object
      ' End of the notice period, computed as the rescission date plus the notice days minus 1, so
      ' 30 days from 20/12 ends on 18/01. The custom branch reuses it for the last day of the
      ' rescission month.
      Dim vlrVigFinal As Object
      ' Month of the header's start of validity. It always receives the link number and the header
      ' attributes.
      Dim dMesFinal As Short
      ' Row for subgroups 3 and 6 to 11. For type 2 headers with indemnified notice it becomes the
      ' month the notice ends, or 0 when that end is after DtFinal, and then those amounts are
      ' dropped. After the loop it is reused as the commission divisor: pffRAISNroMeses when that
      ' is not null and not 0, otherwise ultMes - primMes + 1, with 1 if the result is 0. For
      ' example, 3000 over 6 months gives 500, truncated to 2 decimals.
      Dim dMesInicial As Short
      ' Opened only when pffDtRescisao is not null. Every later read sits under that same test, so
      ' it is never touched unopened.
      Dim rdoRescisao As ADODB.Recordset
      ' Payroll headers joined to the payroll type and GRPS, ordered by company, branch, person,
      ' start of validity and payment date. That order drives iVinc changes and the per-month
      ' attribute overwrites.
      Dim rdoProLab1 As ADODB.Recordset
      ' Per-subgroup sums for the current header. The per-header vtRais is rebuilt from it. For
      ' header type 4, column 1 is moved into column 3. For type 5 or secondary type "0701",
      ' column 1 is moved into column 2.
      Dim rdoProLab2 As ADODB.Recordset

      ' VLR sum, or 0 when NULL. A negative cell is clipped to 0 before it is added into
      ' vtRaisGlo.
      Dim vlrComp As Double
      ' REF sum, or 0 when NULL. It is stored only for subgroup 16.
      Dim vlrRef As Double

      ' Set to 0 when opAgrupColab(0) is selected, when grpTipoRecolhimento is not 2, or when the
      ' branch's filCGCCompleto equals grpCodCeiRecolhCei. Otherwise it takes fihCodGrps.
      Dim iVinc As Short
      ' Starts at -1 so the first header always raises iNroVincDif to 1. Each later change of
      ' iVinc between consecutive headers adds one more link, even when the value returns to an
      ' earlier one.
      Dim iVincAnt As Short
      ' Set when vtVincDifCod already holds the current link number. The scan stops at the first
      ' -1 slot. When the number is absent, it is stored there together with its inscription: 14
      ' zeros for iVinc 0, otherwise grpCodCeiRecolhCei formatted to 12 digits.
      Dim bExis As Boolean
      ' Stays "" unless the notice ends after dtInicio. In that case it holds the first day of the
      ' rescission month, and the header query also accepts type 2 headers from that day through
      ' dtInicio. For example, rescission 20/12 with 30 days gives 01/12.
      Dim vlrAux As Object
      ' All three are Short. The day is replaced by the last day of the rescission month before
      ' the date is rebuilt as dd/mm/yyyy.
      Dim iDiaRescisao, iMesRescisao, iAnoRescisao As Short
      ' Result of CR_TrataErros. 4 retries the failing statement, 5 continues after it, and any
      ' other value returns -1.
      Dim iResp As Short

10100:      For i = 1 To 12
10105:         For j = 1 To 20
10110:            vtRaisGlo(i, j) = 0
10115:         Next j

10120:         vtVinc(i) = False
10125:         vtVincDifCod(i) = -1
10130:         vtVincDifInscr(i) = ""
10135:         vtVincCodGRPS(i) = 0
10140:         vtVincSind(i) = ""
10145:         vtVincHor(i) = ""
10150:         vtVincHorDia(i) = 0
10155:         vtVincTpSal(i) = ""
10160:      Next i

10165:      iVincAnt = -1

10170:      iNroVincDif = 0
10175:      totAdt13 = 0
10180:      tot13Sal = 0
10185:      vlrDiretor = 0
10190:      mesAdt13 = 0
10195:      mes13Sal = 0
10200:      totComis = 0
10205:      AvisoPrevio = 0

10210:      totGerColab = 0

            ' The rescission lookup runs only when pffDtRescisao is set. The window is widened
            ' only for year 2015 with opProjAvP(0) selected, or for any later year.
            If Not IsDBNull(dsetrat.Fields("pffDtRescisao").Value) Then
10215:         Sql = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
10220:         rdoRescisao = HSIS.BDConexao.Execute(Sql)

10225:         vlrAux = ""

10230:         If CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 And opProjAvP(0).Value = True _
                  Or CRBiblioteca.GetTextBoxValue(txeAnoRef) > 2015 Then
10235:            If Not rdoRescisao.EOF Then
10240:               If Not IsDBNull(rdoRescisao.Fields("rscDataRescisao").Value) Then
10245:                  If rdoRescisao.Fields("rscAvisoIndenizado").Value = 1 Then
10250:                     vlrData = "" & rdoRescisao.Fields("rscDataRescisao").Value
10255:                     If VB6VariantMethods.DateDiff6("d", vlrData, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
10260:                        vlrVigFinal = VB6VariantMethods.DateAdd6("d", rdoRescisao.Fields("rscNroDiasAviso").Value - 1, vlrData)
10265:                        If VB6VariantMethods.DateDiff6("d", vlrVigFinal, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
10270:                           vlrAux = VB6Methods.Format6("01/" & VB6Methods.Format6(Month(vlrData), "0#", 0, 0) & "/" & Year(vlrData), "dd/mm/yyyy", 0, 0)
10275:                        End If
10280:                     End If
10285:                  End If
10290:               End If
10295:            End If
10300:         End If
            End If

10305:      Sql = "SELECT * "
10310:      Sql = Sql & " FROM FICHAFINANC_HEADER, TIPOFOLHA, GPRS"
10315:      Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value
10320:      If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
10325:         Sql = Sql & " AND fihCodEmpresa = '" & sCodEmp & "'"
10330:         Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
10335:      Else
10340:         j = 0

10345:         For i = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
10350:            If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
10355:               j = j + 1
10360:               If j = 1 Then
10365:                  Sql = Sql & " AND ((fihCodEmpresa='" & tbEmp(i) & "'"
10370:                  Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
10375:               Else
10380:                  Sql = Sql & " OR (fihCodEmpresa='" & tbEmp(i) & "'"
10385:                  Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
10390:               End If
10395:            End If
10400:         Next i

10405:         If j = 0 Then
10410:            If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
10415:               VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação!" & _
                         " Filial: " & dsetrat.Fields("ratNroFilial").Value &
                         " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
10420:            Else
10425:               VB6Methods.MsgBox6("Filial não consta como unificadora!" &
                         " Filial: " & dsetrat.Fields("ratNroFilial").Value &
                         " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
10430:            End If
10435:            fGetRemun = -1
10440:            GoTo L5
10445:         End If
10450:         Sql = Sql & ")"
10455:      End If
10460:      Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
10465:      Sql = Sql & " AND tflCodEmpresa = '000'"
10470:      Sql = Sql & " AND ((fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
10475:      Sql = Sql & " AND " & CR77Lib.oLib.CR_FormatData(DtFinal, HSIS.BDClasse) & ")"

10480:      If VB6Methods.IsDate6(vlrAux) Then
10485:         Sql = Sql & " OR (fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(vlrAux, HSIS.BDClasse)
10490:         Sql = Sql & " AND " & CR77Lib.oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
10495:         Sql = Sql & " AND tflTipoFolha = 2))"
10500:      Else
10505:         Sql = Sql & ")"
10510:      End If
10515:      Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
10520:      Sql = Sql & " AND fihCodGRPS = grpCodGRPS"


10525:      Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
10530:      Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"

10535:      rdoProLab1 = HSIS.BDConexao.Execute(Sql)
10540:      If rdoProLab1.EOF Then
10545:         fGetRemun = 0
10550:         GoTo L5
10555:      End If
10560:      Do While Not rdoProLab1.EOF
10565:         Sql = "SELECT grrCodSubGrupo,"
               ' Each rubric value is scaled by grrFatorMultipl / grrFatorDivisao before summing,
               ' so 1000 with factors 1 and 2 adds 500. When BDClasse is 4, both columns are cast
               ' to double first.
               If HSIS.BDClasse = 4 Then
                  Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                  Sql = Sql & " sum(Cast(finValorReferencia as double) * grrFatorMultipl / grrFatorDivisao) AS REF"
               Else
                  Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                  Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
               End If

10580:         Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
10585:         Sql = Sql & " WHERE grrCodGrupo=" & vrCodGrupo
10590:         Sql = Sql & " AND finCodPessoa = " & rdoProLab1.Fields("fihCodPessoa").Value
10595:         Sql = Sql & " AND finDataCompet = " & rdoProLab1.Fields("fihDataCompet").Value
10600:         Sql = Sql & " AND finTipoFolha = '" & rdoProLab1.Fields("fihTipoFolha").Value & "'"
10605:         Sql = Sql & " AND finTipoFolhaSecund = '" & rdoProLab1.Fields("fihTipoFolhaSecund").Value & "'"
10610:         Sql = Sql & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(rdoProLab1.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
10615:         Sql = Sql & " AND finCaracFolha = " & rdoProLab1.Fields("fihCaracFolha").Value
10620:         Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
10625:         Sql = Sql & " GROUP BY grrCodSubGrupo"
10630:         Sql = Sql & " ORDER BY grrCodSubGrupo ASC"

10635:         rdoProLab2 = HSIS.BDConexao.Execute(Sql)

10640:         For i = 1 To 12
10645:            For j = 1 To 20
10650:               vtRais(i, j) = 0
10655:            Next j
10660:         Next i

10665:         dMesInicial = Month(rdoProLab1.Fields("fihDtInicVigencia").Value)
10670:         If rdoProLab1.Fields("tflTipoFolha").Value = 2 Then
                  ' The notice end here is computed from pffDtRescisao. For example, 10/11 with 30
                  ' days ends 09/12, so dMesInicial becomes 12 when that date is not after
                  ' DtFinal.
                  If Not IsDBNull(dsetrat.Fields("pffDtRescisao").Value) Then
10675:               If Not rdoRescisao.EOF Then
10680:                  If rdoRescisao.Fields("rscAvisoIndenizado").Value = 1 Then
10685:                     vlrData = "" & dsetrat.Fields("pffDtRescisao").Value
10690:                     vlrVigFinal = VB6VariantMethods.DateAdd6("d", rdoRescisao.Fields("rscNroDiasAviso").Value - 1, vlrData)
10695:                     If VB6VariantMethods.DateDiff6("d", vlrVigFinal, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
10700:                        dMesInicial = 0
10705:                     Else
10710:                        dMesInicial = Month(vlrVigFinal)
10715:                     End If
10720:                  End If
10725:               End If
                  End If
10730:         End If

10735:         dMesFinal = Month(rdoProLab1.Fields("fihDtInicVigencia").Value)

10740:         Do While Not rdoProLab2.EOF

10745:            If IsDBNull(rdoProLab2.Fields("VLR").Value) Then
10750:               vlrComp = 0
10755:            Else
10760:               vlrComp = CR77Lib.oLib.CR_fFormataValor(rdoProLab2.Fields("VLR").Value)
10765:            End If
10770:            If IsDBNull(rdoProLab2.Fields("REF").Value) Then
10775:               vlrRef = 0
10780:            Else
10785:               vlrRef = CR77Lib.oLib.CR_fFormataValor(rdoProLab2.Fields("REF").Value)
10790:            End If

10795:            i = Month(rdoProLab1.Fields("fihDtInicVigencia").Value)
10800:            iCodSubGrupo = rdoProLab2.Fields("grrCodSubGrupo").Value

                  'PlugIn/Mudanca
10805:            If HSIS.CustomID = "CST0027" And iCodSubGrupo = 16 Then

10810:               vlrVigFinal = "" & dsetrat.Fields("pffDtRescisao").Value
10815:               If VB6Methods.IsDate6(vlrVigFinal) Then
10820:                  iDiaRescisao = Day(dsetrat.Fields("pffDtRescisao").Value)
10825:                  iMesRescisao = Month(dsetrat.Fields("pffDtRescisao").Value)
10830:                  iAnoRescisao = Year(dsetrat.Fields("pffDtRescisao").Value)
10835:                  iDiaRescisao = CR77Lib.oLib.CR_fUltimoDiaMes(iMesRescisao, iAnoRescisao)
10840:                  vlrVigFinal = VB6Methods.Format6(iDiaRescisao & "/" & VB6Methods.Format6(iMesRescisao, "0#", 0, 0) & "/" & iAnoRescisao, "dd/mm/yyyy", 0, 0)
10845:                  If VB6VariantMethods.DateDiff6("d", vlrVigFinal, rdoProLab1.Fields("fihDtInicVigencia").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
10850:                     vlrComp = 0
10855:                     vlrRef = 0
10860:                  End If

10865:               End If
10870:            End If

10875:            If iCodSubGrupo < 17 Then

10880:               If iCodSubGrupo <> 16 And iCodSubGrupo <> 19 Then
10885:                  If iCodSubGrupo = 3 Or iCodSubGrupo = 6 Or iCodSubGrupo = 7 Or iCodSubGrupo = 8 Or iCodSubGrupo = 9 Or iCodSubGrupo = 10 Or iCodSubGrupo = 11 Then
10890:                     If dMesInicial <> 0 Then
10895:                        vtRais(dMesInicial, iCodSubGrupo) = vlrComp
10900:                     Else
10905:                     End If
10910:                  Else
10915:                     If rdoProLab1.Fields("tflTipoFolha").Value = 2 Then
10920:                        If VB6Methods.IsDate6(vlrData) Then
10925:                           If VB6VariantMethods.DateDiff6("d", vlrData, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) <= 0 Then
10930:                              vtRais(i, iCodSubGrupo) = vlrComp
10935:                           End If
10940:                        Else
10945:                           vtRais(i, iCodSubGrupo) = vlrComp
10950:                        End If
10955:                     Else
10960:                        vtRais(i, iCodSubGrupo) = vlrComp
10965:                     End If
10970:                  End If
10975:               Else
10980:                  vtRais(i, iCodSubGrupo) = vlrRef
10985:               End If
10990:            End If

10995:            rdoProLab2.MoveNext()
11000:         Loop

11005:         If rdoProLab1.Fields("tflTipoFolha").Value = 4 Then
                  ' txa aviso previo
11010:            For i = 1 To 12
11015:               vtRais(i, 3) = vtRais(i, 3) + vtRais(i, 1)
11020:               vtRais(i, 1) = 0
11025:            Next i
11030:         End If

11035:         If rdoProLab1.Fields("tflTipoFolha").Value = 5 Or rdoProLab1.Fields("fihTipoFolhaSecund").Value = "0701" Then
11040:            For i = 1 To 12
11045:               vtRais(i, 2) = vtRais(i, 2) + vtRais(i, 1)
11050:               vtRais(i, 1) = 0
11055:            Next i
11060:         End If

11065:         For i = 1 To 12
11070:            For j = 1 To 20
11075:               If vtRais(i, j) < 0 Then
11080:                  vtRais(i, j) = 0
11085:               End If
11090:               vtRaisGlo(i, j) = vtRaisGlo(i, j) + vtRais(i, j)
11095:            Next j
11100:         Next i

11105:         If opAgrupColab(0).Value = True Then
11110:            iVinc = 0
11115:         ElseIf rdoProLab1.Fields("grpTipoRecolhimento").Value <> 2 Then
11120:            iVinc = 0 '' Para autonomos
11125:         ElseIf dsetrat.Fields("filCGCCompleto").Value = rdoProLab1.Fields("grpCodCeiRecolhCei").Value Then
11130:            iVinc = 0 '' Se igual matant
11135:         Else
11140:            iVinc = rdoProLab1.Fields("fihCodGrps").Value '' Trata-se de uma empresa diferente
11145:         End If

11150:         If iVinc <> iVincAnt Then
11155:            iVincAnt = iVinc
11160:            iNroVincDif = iNroVincDif + 1
11165:         End If
11170:         vtVinc(dMesFinal) = iNroVincDif
11175:         If dMesInicial <> 0 Then
11180:            vtVinc(dMesInicial) = iNroVincDif
11185:         End If

11190:         bExis = False
11195:         For i = 1 To VB6ArrayMethods.UBound6(vtVincDifCod, 1)
11200:            If vtVincDifCod(i) = iNroVincDif Then
11205:               bExis = True
11210:               Exit For
11215:            Else
11220:               If vtVincDifCod(i) = -1 Then
11225:                  Exit For
11230:               End If
11235:            End If
11240:         Next i
11245:         If Not bExis Then
11250:            vtVincDifCod(i) = iNroVincDif
11255:            If iVinc = 0 Then
11260:               vtVincDifInscr(i) = VB6Methods.String6(14, "0")
11265:            Else
11270:               vtVincDifInscr(i) = VB6Methods.Format6(rdoProLab1.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
11275:            End If
11280:         End If
11285:         vtVincCodGRPS(i) = iVinc

11290:         vtVincSind(dMesFinal) = rdoProLab1.Fields("fihCodSindicato").Value
11295:         vtVincHor(dMesFinal) = rdoProLab1.Fields("fihCodHorario").Value
11300:         vtVincHorDia(dMesFinal) = CR77Lib.oLib.CR_fFormataValor(rdoProLab1.Fields("fihHorasDia").Value)
11305:         vtVincTpSal(dMesFinal) = rdoProLab1.Fields("fihTipoSalario").Value


11310:         If dMesInicial <> 0 Then
11315:            vtVincSind(dMesInicial) = rdoProLab1.Fields("fihCodSindicato").Value
11320:            vtVincHor(dMesInicial) = rdoProLab1.Fields("fihCodHorario").Value
11325:            vtVincHorDia(dMesInicial) = CR77Lib.oLib.CR_fFormataValor(rdoProLab1.Fields("fihHorasDia").Value)
11330:            vtVincTpSal(dMesInicial) = rdoProLab1.Fields("fihTipoSalario").Value
11335:         End If

11340:         rdoProLab1.MoveNext()
11345:      Loop

11350:      For i = 1 To 12
11355:         If vtRaisGlo(i, 2) <> 0 Then
11360:            mesAdt13 = i
11365:            totAdt13 = totAdt13 + vtRaisGlo(i, 2)
11370:         End If
11375:         If vtRaisGlo(i, 3) <> 0 Then
11380:            mes13Sal = i
11385:            tot13Sal = tot13Sal + vtRaisGlo(i, 3)
11390:         End If

11395:         totComis = totComis + vtRaisGlo(i, 4)

11400:         If vtRaisGlo(i, 5) <> 0 Then
11405:            vlrDiretor = vtRaisGlo(i, 5)
11410:         End If

11415:         AvisoPrevio = AvisoPrevio + vtRaisGlo(i, 6)

11420:         For j = 1 To 16
11425:            totGerColab = totGerColab + vtRaisGlo(i, j)
11430:         Next j
11435:      Next i

11440:      If Not IsDBNull(dsetrat.Fields("pffRAISNroMeses").Value) Then
11445:         If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
11450:            dMesInicial = dsetrat.Fields("pffRAISNroMeses").Value
11455:         Else
11460:            dMesInicial = (ultMes - primMes) + 1
11465:         End If
11470:      Else
11475:         dMesInicial = (ultMes - primMes) + 1
11480:      End If
11485:      If dMesInicial = 0 Then
11490:         dMesInicial = 1
11495:      End If

11500:      totComis = totComis / dMesInicial
11505:      totComis = CR77Lib.oLib.CR_fTrunca(totComis, 2)

11510:      fGetRemun = 0
11515:
' Common exit for success, for no headers, and for the unified-branch failure, with the return
' value already set before the jump. It releases both header and detail recordsets and clears Sql.
L5:
11520:      rdoProLab1 = Nothing
11525:      rdoProLab2 = Nothing
11530:      Sql = ""
11535:      Exit Function
11540:
' Passes the error number and text to CR_TrataErros, along with the person code, the external
' registration and the Erl label of the failing statement.
L7:
11545:      iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Remuneração " &
                             "Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " &
                             dsetrat.Fields("pesMatrExterna").Value & " Lin.: " & Erl())
11550:      Select Case iResp
               ' Runs the failing statement again.
               Case 4
                  Resume
               ' Skips the failing statement and continues with the next one.
               Case 5
                  Resume Next
11555:      End Select
11560:      fGetRemun = -1
11565:      Resume L5
11570:      Resume
   End Function
End Class
