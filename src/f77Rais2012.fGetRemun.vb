' Gathers one person's monthly remuneration for RAIS, using the current row of dsetrat. It reads
' the person's payroll headers in the period. For each header it sums the detail rubrics by
' subgroup into vtRais, then folds that month into the yearly grid vtRaisGlo. Along the way it
' records distinct vinculos (links) in the vtVinc* arrays. After the loop it derives the shared
' totals for 13th salary, commission, director, aviso prévio and gross pay. It returns 0 on
' success or when no headers exist and -1 on failure, and it always closes its recordsets at L3.
Imports ADODB
Imports VBLibrary

Partial Class f77Rais2012
    Inherits VB6Form

    'Matriz com informações para utilizar em Detalhe2 e Detalhe3

    Private Function fGetRemun() As Short
        ' Errors jump to L4, where CR_TrataErros decides between retrying, skipping or failing
        ' with -1.
        On Error GoTo L4
        Dim vlrRef As Double
        Dim sGrpCodGrps As Short
        Dim vlrRais As Double 'Valor da rubrica no mes
        Dim x As Short 'Rotina de preenchimento do array por rubrica
        Dim wCodSubGrupo As Short 'Subgrupo a totalizar
        Dim mIndice As Short 'Indice do mes trabalhado
        Dim wvezEmp As Short 'Controla visita a pessoa por empresa
        Dim iMesAc, sVincEmp As Short 'Controle de vínculos por pessoa
        Dim sVincDif As Boolean
        Dim siCount As Short
        Dim vDtAviso As Object = Nothing
        Dim iDia, iMes, iAno As Short
        Dim dsetFic, dsetRais As Recordset

        'Inicializar estoque global de remuneracao por sub-grupo e vinculos
        For mIndice = 1 To 12
            ' Rows are months 1 to 12 and columns are subgroups 1 to 20, so the arrays must hold
            ' at least 12 by 20.
            For x = 1 To 20
                vtRaisGlo(mIndice, x) = 0
            Next
            vtVinc(mIndice) = 0
            ' A value of -1 marks a free slot, and the vinculo search further down stops at the
            ' first free slot.
            vtVincDifCod(mIndice) = -1
            vtVincDifInscr(mIndice) = ""
            vtVincCodGRPS(mIndice) = 0
            vtVincSind(mIndice) = ""
            vtVincHor(mIndice) = ""
            vtVincHorDia(mIndice) = 0
            vtVincTpSal(mIndice) = ""
        Next

        'Desconsiderar as multiplas alocações por natureza
        sVincEmp = -1

        'Zerar numero de vinculos diferentes
        iNroVincDif = 0

        ' These totals accumulate below, so they are reset on every call.
        totAdt13 = 0
        tot13Sal = 0
        vlrDiretor = 0
        mesAdt13 = 0
        mes13Sal = 0
        totComis = 0 : AvisoPrevio = 0

        totGerColab = 0

        'Iniciar instrucao SQL
        Sql = "SELECT * "
        'Acessar informacoes de remuneração (Detalhe)
        Sql = Sql & " FROM FICHAFINANC_HEADER, TIPOFOLHA, GPRS"
        ' The person code is concatenated without quotes, so it must be numeric.
        Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value

        ' Under unification, each tbEmp entry whose tbFilUni matches the person's branch adds one
        ' (company AND branch) pair, and the pairs are OR-ed together. For example, two matches
        ' give "AND ((A AND 1) OR (B AND 2))". The ")" appended later closes the outer group.
        If chkProcUnif.Value <> VBRUN.CheckBoxConstants.vbUnchecked Then 'Unificação de empresas
            wvezEmp = 0
            For mIndice = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(mIndice) = dsetrat.Fields("ratNroFilial").Value Then
                    wvezEmp = wvezEmp + 1
                    If wvezEmp = 1 Then 'Primeira vez 
                        Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(mIndice), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(mIndice) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(mIndice), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(mIndice) & ")"
                    End If
                End If
            Next
            ' When no unified branch matches, the message differs for history-origin rows ("H"),
            ' and the function returns -1 without querying.
            If wvezEmp = 0 Then
                If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
                    VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                Else
                    VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                End If
                fGetRemun = -1
                GoTo L3
            Else
                Sql = Sql & ")"
            End If
        Else
            ' Without unification, only the single company sCodEmp and the person's own branch are
            ' read.
            Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        End If

        ' The payroll type comes from the shared '000' type table, and the GPRS join supplies the
        ' recolhimento type and CEI used for vinculos.
        Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
        Sql = Sql & " AND tflCodEmpresa = '000'"

        ' Only headers whose validity start lies between dtInicio and DtFinal are read.
        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) _
        & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
        Sql = Sql & " AND fihCodGRPS = grpCodGRPS"

        ' Ordering by validity date makes vinculo changes get counted in chronological order.
        Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
        Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"
        dsetFic = HSIS.BDConexao.Execute(Sql, , 0)
        ' Having no headers is not an error; the totals stay at zero and the function returns 0.
        If dsetFic.EOF Then
            fGetRemun = 0
            GoTo L3
        End If

        Do Until dsetFic.EOF
            'Inicializar estoque de remuneracao para Rais
            Sql = "SELECT grrCodSubGrupo,"
            ' On BDClasse 4 the values are cast to double first. Each rubric is scaled by
            ' grrFatorMultipl / grrFatorDivisao; for example, 100 with factors 1 and 2 contributes
            ' 50.
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                Sql = Sql & " sum(Cast(finValorReferencia as double) * grrFatorMultipl / grrFatorDivisao) AS REF"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
                Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
            End If
            Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            ' The detail rows must match every key of the current header, so only that sheet's
            ' rubrics are summed per subgroup.
            Sql = Sql & " WHERE grrCodGrupo=" & vrCodGrupo
            Sql = Sql & " AND finCodPessoa = " & dsetFic.Fields("fihCodPessoa").Value
            Sql = Sql & " AND finDataCompet = " & dsetFic.Fields("fihDataCompet").Value
            Sql = Sql & " AND finTipoFolha = '" & Replace("" & dsetFic.Fields("fihTipoFolha").Value, "'", "''") & "'"
            Sql = Sql & " AND finTipoFolhaSecund = '" & Replace("" & dsetFic.Fields("fihTipoFolhaSecund").Value, "'", "''") & "'"
            Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsetFic.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sql = Sql & " AND finCaracFolha = " & dsetFic.Fields("fihCaracFolha").Value
            Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & " GROUP BY grrCodSubGrupo"
            Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
            dsetRais = HSIS.BDConexao.Execute(Sql, , 0)
            ' vtRais is cleared for each header so that it holds only this sheet's values before
            ' being added to vtRaisGlo.
            For mIndice = 1 To 12
                For x = 1 To 20
                    vtRais(mIndice, x) = 0
                Next
            Next
            'Selecionar mes para inserir valor no array anual para fazer a 
            'media anual, porque pode fazer media anual e por filial ao 
            'mesmo tempo na Rais 2013 e 2014
            iMesAc = Month(dsetFic.Fields("fihDtInicVigencia").Value)

            Do Until dsetRais.EOF
                ' A null sum counts as 0.
                If IsDBNull(dsetRais.Fields("VLR").Value) Then
                    vlrRais = 0
                Else
                    vlrRais = oLib.CR_fFormataValor(dsetRais.Fields("VLR").Value)
                End If
                If IsDBNull(dsetRais.Fields("REF").Value) Then
                    vlrRef = 0
                Else
                    vlrRef = oLib.CR_fFormataValor(dsetRais.Fields("REF").Value)
                End If
                ' The month always comes from the header's validity start, the same as iMesAc.
                mIndice = Month(dsetFic.Fields("fihDtInicVigencia").Value)
                wCodSubGrupo = dsetRais.Fields("grrCodSubGrupo").Value

                ' For CST0027, subgroup 16 uses the last day of the termination month. For
                ' example, a termination on 10/03 becomes 31/03, and a header starting 01/04 gives
                ' DateDiff 1, so its values are zeroed.
                If HSIS.CustomID = "CST0027" And wCodSubGrupo = 16 Then ' Rescisão de contrato de trabalho
                    vDtAviso = "" & dsetrat.Fields("pffDtRescisao").Value

                    If VB6Methods.IsDate6(vDtAviso) Then
                        iDia = Day(dsetrat.Fields("pffDtRescisao").Value)
                        iMes = Month(dsetrat.Fields("pffDtRescisao").Value)
                        iAno = Year(dsetrat.Fields("pffDtRescisao").Value)

                        iDia = oLib.CR_fUltimoDiaMes(iMes, iAno)
                        vDtAviso = VB6Methods.Format6(iDia & "/" & VB6Methods.Format6(iMes, "0#") & "/" & iAno, "dd/mm/yyyy")

                        'Se a data de rescisão for menor que a data da Vigência, zera o valor
                        If VB6VariantMethods.DateDiff6("d", vDtAviso, dsetFic.Fields("fihDtInicVigencia").Value) > 0 Then
                            vlrRais = 0
                            vlrRef = 0
                        End If
                    End If
                End If


                ' Subgroups 17 and above are not stored. Subgroup 16 keeps the reference value,
                ' and the other subgroups keep the monetary value.
                If wCodSubGrupo < 17 Then
                    If wCodSubGrupo <> 16 And wCodSubGrupo <> 19 Then 'VLR (tratamento da Rescis/Homolog)
                        vtRais(mIndice, wCodSubGrupo) = vlrRais
                    Else
                        'REF (tratamento da Rescis/Homolog)
                        vtRais(mIndice, wCodSubGrupo) = vlrRef
                    End If
                End If
                dsetRais.MoveNext()
            Loop
            dsetRais.Close()

            'Jogar a Rescisão junto com dissídio caso for tipo folha 4 - Dissídio
            If dsetFic.Fields("tflTipoFolha").Value = 4 Then
                For mIndice = 1 To 12
                    vtRais(mIndice, 3) = vtRais(mIndice, 3) + vtRais(mIndice, 1)
                    vtRais(mIndice, 1) = 0
                Next
            End If

            'Jogar a Rescisão junto com 13 caso for tipo folha 5 ou 7
            If dsetFic.Fields("tflTipoFolha").Value = 5 Or dsetFic.Fields("fihTipoFolhaSecund").Value = "0701" Then
                For mIndice = 1 To 12
                    vtRais(mIndice, 2) = vtRais(mIndice, 2) + vtRais(mIndice, 1)
                    vtRais(mIndice, 1) = 0
                Next
            End If

            'Totaliza remuneracao acumulada
            For mIndice = 1 To 12
                For x = 1 To 20
                    ' Negative monthly values are clipped to zero before they are accumulated.
                    If vtRais(mIndice, x) < 0 Then vtRais(mIndice, x) = 0
                    vtRaisGlo(mIndice, x) = vtRaisGlo(mIndice, x) + vtRais(mIndice, x)
                Next
            Next

            'Verificar se houve alteração de Filial e/ou GRPS para 
            'registro da mudança e totalização por GRPS
            If opAgrupColab(0).Value = True Then
                sGrpCodGrps = 0
            Else
                If dsetFic.Fields("grpTipoRecolhimento").Value <> 2 Then
                    sGrpCodGrps = 0
                ElseIf dsetrat.Fields("filCGCCompleto").Value = dsetFic.Fields("grpCodCeiRecolhCei").Value Then
                    sGrpCodGrps = 0
                Else
                    sGrpCodGrps = dsetFic.Fields("fihCodGrps").Value
                End If
            End If

            ' The counter grows whenever the code differs from the previous header's code, so
            ' returning to an earlier code counts as a new vinculo. For example, the codes 0, 5, 0
            ' give 3.
            If sGrpCodGrps <> sVincEmp Then
                sVincEmp = sGrpCodGrps
                iNroVincDif = iNroVincDif + 1
            End If

            ' When a month has several headers, the last vinculo seen in that month wins.
            vtVinc(iMesAc) = iNroVincDif

            'Inserir vinculo no array de controle para Rais_Principal_Detalhe2
            sVincDif = False
            ' The scan leaves mIndice on either the slot that already holds this vinculo or the
            ' first free slot, and both following writes use that position.
            For mIndice = 1 To VB6ArrayMethods.UBound6(vtVincDifCod, 1)
                If vtVincDifCod(mIndice) = iNroVincDif Then 'Verifica se já gravou esta filial e vinculo
                    sVincDif = True
                    Exit For
                ElseIf vtVincDifCod(mIndice) = -1 Then
                    Exit For
                End If
            Next

            ' For a new vinculo, the inscription is 14 zeros when the code is 0; otherwise it is
            ' the CEI formatted to 12 digits.
            If sVincDif = False Then
                vtVincDifCod(mIndice) = iNroVincDif
                If sGrpCodGrps = 0 Then
                    vtVincDifInscr(mIndice) = VB6Methods.String6(14, "0")
                Else
                    vtVincDifInscr(mIndice) = VB6Methods.Format6(dsetFic.Fields("grpCodCeiRecolhCei").Value, "000000000000")
                End If
            End If
            'Guarda os dados de cada vinculo para impressão no Rais_Principal_Detalhe3
            vtVincCodGRPS(mIndice) = sGrpCodGrps
            ' These month-indexed details are overwritten by any later header in the same month.
            vtVincSind(iMesAc) = dsetFic.Fields("fihCodSindicato").Value
            vtVincHor(iMesAc) = dsetFic.Fields("fihCodHorario").Value
            vtVincHorDia(iMesAc) = oLib.CR_fFormataValor(dsetFic.Fields("fihHorasDia").Value)
            vtVincTpSal(iMesAc) = dsetFic.Fields("fihTipoSalario").Value
            dsetFic.MoveNext()
        Loop

        'Totaliza 13o Salario
        For mIndice = 1 To 12
            ' mesAdt13 and mes13Sal end up holding the last month with a non-zero value, while the
            ' totals sum every month.
            If vtRaisGlo(mIndice, 2) <> 0 Then
                mesAdt13 = mIndice
                totAdt13 = totAdt13 + vtRaisGlo(mIndice, 2)
            End If
            If vtRaisGlo(mIndice, 3) <> 0 Then
                mes13Sal = mIndice
                tot13Sal = tot13Sal + vtRaisGlo(mIndice, 3)
            End If
            totComis = totComis + vtRaisGlo(mIndice, 4) 'Calcula a comissao total
            'O Valor do Diretor
            If vtRaisGlo(mIndice, 5) <> 0 Then vlrDiretor = vtRaisGlo(mIndice, 5)
            AvisoPrevio = AvisoPrevio + vtRaisGlo(mIndice, 6)
            'Calcula total bruto de remuneracao
            For x = 1 To 16
                totGerColab = totGerColab + vtRaisGlo(mIndice, x)
            Next
        Next

        ' The divisor is pffRAISNroMeses when it is present and non-zero; otherwise it is ultMes -
        ' primMes + 1, so months 3 to 12 give 10. A zero divisor is forced to 1.
        If IsDBNull(dsetrat.Fields("pffRAISNroMeses").Value) = False Then
            If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
                siCount = dsetrat.Fields("pffRAISNroMeses").Value
            Else
                siCount = ((ultMes - primMes) + 1)
            End If
        Else
            siCount = ((ultMes - primMes) + 1)
        End If
        If siCount = 0 Then
            siCount = 1
        End If
        totComis = totComis / siCount
        ' The average commission is truncated to two decimals, not rounded.
        totComis = oLib.CR_fTrunca(totComis, 2)


        fGetRemun = 0

L3:
        ' This cleanup runs for success, the early exits and the error path alike.
        If Not dsetFic Is Nothing AndAlso dsetFic.State <> ObjectStateEnum.adStateClosed Then dsetFic.Close()
        If Not dsetRais Is Nothing AndAlso dsetRais.State <> ObjectStateEnum.adStateClosed Then dsetRais.Close()
        dsetFic = Nothing
        dsetRais = Nothing
        Sql = ""
        Exit Function

L4:
        ' A handler result of 4 retries the failing statement and 5 continues after it; any other
        ' result returns -1 through the cleanup.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Remuneração Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGetRemun = -1
        Resume L3
    End Function

End Class
