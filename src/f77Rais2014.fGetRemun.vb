Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Friend Class f77Rais2014
  Inherits VBLibrary.VB6Form

#Region "Movimentações"

#End Region


  ''' <summary>
  ''' Returns nonzero on error. Under Option Strict Off, True is stored as -1 and False as 0. A
  ''' person with no payroll sheets in the period returns 0 and leaves every vector zeroed.
  ''' </summary>
  Private Function fGetRemun() As Short
    '----------------------------------------------------------------------
    'Função: fGetRemun()
    'Objetivo: Obter a remuneração
    '----------------------------------------------------------------------
    '  Entrada:
    '  Saída:
    '  Retorno: (True: Ocorreu erro. False: Nao ocorreu erro)
    '----------------------------------------------------------------------

    On Error GoTo L4

    Dim iCol, iLnh, iLinha As Short

    Dim dblVlr, dblRef As Double

    Dim w_chk_erro As Short

    Dim grpCodGRPSAnt As Short

    Dim iAux, w_flag As Short
    Dim iCodGrps As Short
    Dim sDtAux As Object
    Dim iNroMesesTrab As Short

    Dim dtRescisao As Object

    Dim lDia, lMes, lAno As Short
    Dim sDtTime As Object

    Dim dsetAux, dsetAux2, dSetAux_Detalhe As ADODB.Recordset

    '----------------------------------------------------------------------
    'Inicializar variáveis de trabalho
    '----------------------------------------------------------------------
    For iLnh = 1 To 12
      ' Every vector is indexed 1..12 by month, and vtRais/vtRaisGlo by 1..20 subgroup column.
      For iCol = 1 To 20
        vtRaisGlo(iLnh, iCol) = 0
      Next
      vtVinc(iLnh) = 0
      ' -1 marks the first unused slot. The search before vtVincDifCod stops there, so used slots
      ' must stay contiguous from index 1.
      vtVincDifCod(iLnh) = -1
      vtVincDifInscr(iLnh) = ""
      vtVincCodGRPS(iLnh) = 0
      vtVincSind(iLnh) = ""
      vtVincHor(iLnh) = ""
      vtVincHorDia(iLnh) = 0
      vtVincTpSal(iLnh) = ""
    Next
    ' -1 guarantees the first sheet counts as a break, so iNroVincDif starts at 1. Group codes are
    ' 0 or fihCodGrps.
    grpCodGRPSAnt = -1 'iniciar como ponto que nenhum grps possa ter
    iNroVincDif = 0

    totAdt13 = 0
    tot13Sal = 0
    vlrDiretor = 0
    mesAdt13 = 0
    mes13Sal = 0
    totComis = 0
    AvisoPrevio = 0

    totGerColab = 0

    'verificar se houve rescisão
    Sql = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
    ' Only the first row of this result is read, and only for termination sheets (tflTipoFolha =
    ' 2).
    dsetAux2 = HSIS.BDConexao.Execute(Sql, , 0)


    'obter os dados financeiros do SubGrupo Rubrica
    '(para todos os tipos de rescisão)
    Sql = "SELECT * "
    Sql = Sql & " FROM FICHAFINANC_HEADER, TIPOFOLHA, GPRS"
    Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value

    If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
      Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
      Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
    Else
      ' Adds an OR'd company/branch pair for every table row whose unifying branch is this branch.
      ' The first pair opens a double parenthesis, which the ")" added after the loop closes.
      w_flag = 0
      For iLnh = 1 To VB6ArrayMethods.UBound6(tbEmp, 1)
        If tbFilUni(iLnh) = dsetrat.Fields("ratNroFilial").Value Then
          w_flag = w_flag + 1
          If w_flag = 1 Then
            Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(iLnh), "'", "''") & "'"
            Sql = Sql & " AND fihNroFilial=" & CStr(tbFil(iLnh)) & ")"
          Else
            Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(iLnh), "'", "''") & "'"
            Sql = Sql & " AND fihNroFilial=" & CStr(tbFil(iLnh)) & ")"
          End If
        End If
      Next

      ' No unifying pair means the query would have no branch filter. The person is reported and
      ' the function returns an error instead.
      If w_flag = 0 Then
        If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
          VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
        Else
          VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
        End If
        fGetRemun = True
        GoTo L3
      End If

      Sql = Sql & ")"
    End If

    Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
    ' Sheet types are read only from the company '000' rows of TIPOFOLHA.
    Sql = Sql & " AND tflCodEmpresa = '000'"
    Sql = Sql & " AND fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(CStr(dtInicio), HSIS.BDClasse) & " AND " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
    Sql = Sql & " AND fihCodEmpresa = grpCodEmpresa"
    Sql = Sql & " AND fihCodGRPS = grpCodGRPS"
    Sql = Sql & " ORDER BY fihCodEmpresa, fihNroFilial,"
    Sql = Sql & " fihCodPessoa, fihDtInicVigencia, fihDataPagto ASC"

    dsetAux = HSIS.BDConexao.Execute(Sql, , 0)

    If dsetAux.EOF Then
      fGetRemun = False
      GoTo L3
    End If

    Do While Not dsetAux.EOF 'Sub-grupo de Rúbrica

      'obter os dados financeiros a partir do SubGrupo Rubrica
      'Para: folha analitica e folha pagto
      Sql = "SELECT grrCodSubGrupo,"
      If HSIS.BDClasse = 4 Then
        Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR,"
        Sql = Sql & " sum(Cast(finValorReferencia as double) * grrFatorMultipl / grrFatorDivisao) AS REF"
      Else
        Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR,"
        Sql = Sql & " sum(finValorReferencia * grrFatorMultipl / grrFatorDivisao) AS REF"
      End If
      Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
      Sql = Sql & " WHERE grrCodGrupo=" & vrCodGrupo
      Sql = Sql & " AND finCodPessoa = " & dsetAux.Fields("fihCodPessoa").Value
      Sql = Sql & " AND finDataCompet = " & dsetAux.Fields("fihDataCompet").Value
      Sql = Sql & " AND finTipoFolha = '" & Replace("" & dsetAux.Fields("fihTipoFolha").Value, "'", "''") & "'"
      Sql = Sql & " AND finTipoFolhaSecund = '" & Replace("" & dsetAux.Fields("fihTipoFolhaSecund").Value, "'", "''") & "'"
      Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsetAux.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
      Sql = Sql & " AND finCaracFolha = " & dsetAux.Fields("fihCaracFolha").Value
      Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"
      Sql = Sql & " GROUP BY grrCodSubGrupo"
      Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
      If Not dSetAux_Detalhe Is Nothing AndAlso dSetAux_Detalhe.State <> ADODB.ObjectStateEnum.adStateClosed Then dSetAux_Detalhe.Close()
      dSetAux_Detalhe = HSIS.BDConexao.Execute(Sql, , 0)

      'zerar vetor
      For iLnh = 1 To 12
        For iCol = 1 To 20
          vtRais(iLnh, iCol) = 0
        Next
      Next

      'preparar o mês pagto para ser usado como indice da tabela "vt"
      iAux = Month(dsetAux.Fields("fihDtInicVigencia").Value)

      'Tratamento de Aviso Indenizado

      If dsetAux.Fields("tflTipoFolha").Value = 2 Then

        If Not dsetAux2.EOF Then
          If dsetAux2.Fields("rscAvisoIndenizado").Value = 1 Then
            sDtAux = "" & dsetrat.Fields("pffDtRescisao").Value
            ' Notice end is the rescission date plus the notice days minus 1. Example: rescission
            ' 20/11 with 30 days gives 19/12, so those columns land in December.
            dtRescisao = VB6VariantMethods.DateAdd6("d", dsetAux2.Fields("rscNroDiasAviso").Value - 1, sDtAux)

            ' verificar se a Dt.Rescisao esta dentro do periodo em questao
            If VB6VariantMethods.DateDiff6("d", dtRescisao, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
              ' Notice ending after DtFinal sets iAux to 0, which drops columns 3 and 6-11 for
              ' this sheet. vtVinc and the link data are then written for the sheet month only.
              iAux = 0
            Else
              iAux = Month(dtRescisao)
            End If
          End If
        End If

      End If

      iLinha = Month(dsetAux.Fields("fihDtInicVigencia").Value)

      Do While Not dSetAux_Detalhe.EOF

        '-----------------------------------
        ' Controle para campos nulos.
        '-----------------------------------
        If IsDBNull(dSetAux_Detalhe.Fields("VLR").Value) Then
          dblVlr = 0
        Else
          dblVlr = oLib.CR_fFormataValor(dSetAux_Detalhe.Fields("VLR").Value)
        End If
        If IsDBNull(dSetAux_Detalhe.Fields("REF").Value) Then
          dblRef = 0
        Else
          dblRef = oLib.CR_fFormataValor(dSetAux_Detalhe.Fields("REF").Value)
        End If
        '-----------------------------------

        iLnh = Month(dsetAux.Fields("fihDtInicVigencia").Value)
        iCol = dSetAux_Detalhe.Fields("grrCodSubGrupo").Value

        'Tratamento para Aviso Prévio

        If (HSIS.CustomID = "CST0027") And iCol = 16 Then
          sDtAux = "" & dsetrat.Fields("pffDtRescisao").Value
          If (VB6Methods.IsDate6(sDtAux)) Then
            lDia = Day(dsetrat.Fields("pffDtRescisao").Value)
            lMes = Month(dsetrat.Fields("pffDtRescisao").Value)
            lAno = Year(dsetrat.Fields("pffDtRescisao").Value)
            lDia = oLib.CR_fUltimoDiaMes(lMes, lAno)
            sDtTime = VB6Methods.Format6((CStr(lDia) & "/" & VB6Methods.Format6(lMes, "0#", 0, 0) & "/" & CStr(lAno)), "dd/mm/yyyy", 0, 0)
            If (VB6VariantMethods.DateDiff6("d", sDtTime, dsetAux.Fields("fihDtInicVigencia").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0) Then
              dblVlr = 0
              dblRef = 0
            End If
          End If
        End If
        '---------------------------------------------------------------

        If iCol < 17 Then
          If ((iCol <> 16 And iCol <> 19)) Then
            If iCol = 3 Or iCol = 6 Or iCol = 7 Or iCol = 8 Or iCol = 9 Or iCol = 10 Or iCol = 11 Then
              If iAux <> 0 Then
                vtRais(iAux, iCol) = dblVlr
              End If
            Else
              vtRais(iLnh, iCol) = dblVlr
            End If
          Else
            vtRais(iLnh, iCol) = dblRef
          End If
        End If

        dSetAux_Detalhe.MoveNext()
      Loop

      '##################################################
      'Verificar se há Ferias/13o Salario em Adiant.Sal.
      '##################################################
      If dsetAux.Fields("tflTipoFolha").Value = 4 Then
        For iLnh = 1 To 12
          ' Coluna 03 do Vetor é o desconto de férias Adiant. Sal.
          vtRais(iLnh, 3) = vtRais(iLnh, 3) + vtRais(iLnh, 1)
          ' Coluna 01 recebe as férias Adiant. Sal.
          vtRais(iLnh, 1) = 0
        Next
      End If

      If dsetAux.Fields("tflTipoFolha").Value = 5 Or dsetAux.Fields("fihTipoFolhaSecund").Value = "0701" Then
        For iLnh = 1 To 12
          ' Coluna 02 do Vetor é o desconto de 13o Salario Adiant. Sal.
          vtRais(iLnh, 2) = vtRais(iLnh, 2) + vtRais(iLnh, 1)
          ' Coluna 01 recebe o 13o Salario Adiant. Sal.
          vtRais(iLnh, 1) = 0
        Next
      End If

      '-----------------------------------------------------------
      ' Soma valores Vencimentos com valores de Desconto
      '-----------------------------------------------------------

      For iLnh = 1 To 12
        For iCol = 1 To 20
          ' Negatives are cleared per sheet before accumulating. A negative sheet therefore never
          ' reduces another sheet's total in vtRaisGlo.
          If vtRais(iLnh, iCol) < 0 Then
            vtRais(iLnh, iCol) = 0
          End If
          vtRaisGlo(iLnh, iCol) = vtRaisGlo(iLnh, iCol) + vtRais(iLnh, iCol)
        Next
      Next

      '------------------------------------------------------------
      ' Agrupamentos por vinculo
      '------------------------------------------------------------
      If opAgrupColab(0).Value = True Then
        iCodGrps = 0
      Else
        'obs.: as diferenças estão no código de terceiros(banco=104),
        'pois para os outros tipos de recolhim, pode-se
        '(ou não) informar esse código, e caso seja informado ser
        'considerada essa informação, não sendo verificada,
        '(para ver se é uma informação diferente do contrato
        'da empresa, ferindo a legislação de terceiros
        '(rais/fgts/inss)

        'verificar se há codigo de terceiro, com tipo rerconhecim=2
        If dsetAux.Fields("grpTipoRecolhimento").Value <> 2 Then
          iCodGrps = 0
        Else
          'verificar se o cod.de terceiros é o cod de recolhimento
          'do estabelecimento, se for, omitir o cod de terceiros,
          'sendo idêntica a matriz
          If dsetrat.Fields("filCGCCompleto").Value = dsetAux.Fields("grpCodCeiRecolhCei").Value Then
            iCodGrps = 0
          Else
            'inserir o código de terceiros, Pois filial está em SP.
            iCodGrps = dsetAux.Fields("fihCodGrps").Value
          End If
        End If
      End If


      'verificar se há quebra por cod grps
      If iCodGrps <> grpCodGRPSAnt Then 'diferente então houve quebra
        grpCodGRPSAnt = iCodGrps
        iNroVincDif = iNroVincDif + 1 'quebra sequencia
      End If

      'atribuir valor da quebra ao respectivo mes
      vtVinc(iLinha) = iNroVincDif
      If iAux <> 0 Then
        'verificar se meses diferentes com respectivos
        'códigos diferentes
        vtVinc(iAux) = iNroVincDif
      End If

      w_flag = False
      For iLnh = 1 To VB6ArrayMethods.UBound6(vtVincDifCod, 1)
        If vtVincDifCod(iLnh) = iNroVincDif Then
          'já há codigo no vetor
          w_flag = True
          Exit For
        ElseIf vtVincDifCod(iLnh) = -1 Then
          'chegou ao fim dos codigos
          Exit For
        End If
      Next
      ' On no match, iLnh is the first -1 slot, where the new group is recorded.
      If w_flag = False Then
        vtVincDifCod(iLnh) = iNroVincDif

        If iCodGrps = 0 Then
          ' Code 0 gets 14 zeros, while real CEIs are formatted to 12 digits.
          vtVincDifInscr(iLnh) = VB6Methods.String6(14, "0")

        Else
          vtVincDifInscr(iLnh) = VB6Methods.Format6(dsetAux.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)

        End If

      End If

      ' iLnh is either the matching slot or the slot just filled, so the code always sits beside
      ' its group number.
      vtVincCodGRPS(iLnh) = iCodGrps
      '---------------------------------------------------------------

      'inserir Sindicato de quebra onde não houver quebra de grps
      vtVincSind(iLinha) = dsetAux.Fields("fihCodSindicato").Value
      'salvar Horario de trabalho
      vtVincHor(iLinha) = dsetAux.Fields("fihCodHorario").Value
      vtVincHorDia(iLinha) = oLib.CR_fFormataValor(dsetAux.Fields("fihHorasDia").Value)
      vtVincTpSal(iLinha) = dsetAux.Fields("fihTipoSalario").Value

      If iAux <> 0 Then
        'inserir Sindicato de quebra onde não houver quebra de grps
        vtVincSind(iAux) = dsetAux.Fields("fihCodSindicato").Value
        'salvar Horario de trabalho
        vtVincHor(iAux) = dsetAux.Fields("fihCodHorario").Value
        vtVincHorDia(iAux) = oLib.CR_fFormataValor(dsetAux.Fields("fihHorasDia").Value)
        vtVincTpSal(iAux) = dsetAux.Fields("fihTipoSalario").Value
      End If

      dsetAux.MoveNext()
    Loop 'Processar próxima FichaFinanceira

    '------------------------------------------------------------
    ' Acumuladores Adiant.13o Salario, 13o Salario, Comissao,
    ' Aviso Prévio e Valor Diretor
    '------------------------------------------------------------
    For iLnh = 1 To 12
      ' mesAdt13 and mes13Sal end as the last month with a nonzero value, while the totals add up
      ' every month.
      If vtRaisGlo(iLnh, 2) <> 0 Then
        mesAdt13 = iLnh
        totAdt13 = totAdt13 + vtRaisGlo(iLnh, 2)
      End If
      If vtRaisGlo(iLnh, 3) <> 0 Then
        mes13Sal = iLnh
        tot13Sal = tot13Sal + vtRaisGlo(iLnh, 3)
      End If
      totComis = totComis + vtRaisGlo(iLnh, 4)
      If vtRaisGlo(iLnh, 5) <> 0 Then
        ' Director pay keeps only the last nonzero month's value, not a sum.
        vlrDiretor = vtRaisGlo(iLnh, 5)
      End If
      AvisoPrevio = AvisoPrevio + vtRaisGlo(iLnh, 6)
      ' The overall total covers columns 1-16 only.
      For iCol = 1 To 16
        totGerColab = totGerColab + vtRaisGlo(iLnh, iCol)
      Next
    Next

    '-------------------------------------------------
    ' Média mensal de totComis
    '-------------------------------------------------
    ' verificar o ajuste de meses trabalhados
    If Not IsDBNull(dsetrat.Fields("pffRAISNroMeses").Value) Then
      If dsetrat.Fields("pffRAISNroMeses").Value <> 0 Then
        iNroMesesTrab = dsetrat.Fields("pffRAISNroMeses").Value
      Else
        iNroMesesTrab = ultMes - primMes + 1
      End If
    Else
      iNroMesesTrab = ultMes - primMes + 1
    End If
    ' Guards against division by zero.
    If iNroMesesTrab = 0 Then iNroMesesTrab = 1
    totComis = totComis / iNroMesesTrab


    totComis = oLib.CR_fTrunca(totComis, 2)

    fGetRemun = False

L3:   'Liberar memória
    If Not dsetAux2 Is Nothing AndAlso dsetAux2.State <> ADODB.ObjectStateEnum.adStateClosed Then dsetAux2.Close()
    If Not dsetAux Is Nothing AndAlso dsetAux.State <> ADODB.ObjectStateEnum.adStateClosed Then dsetAux.Close()
    If Not dSetAux_Detalhe Is Nothing AndAlso dSetAux_Detalhe.State <> ADODB.ObjectStateEnum.adStateClosed Then dSetAux_Detalhe.Close()
    dsetAux2 = Nothing
    dsetAux = Nothing
    dSetAux_Detalhe = Nothing
    Sql = ""

    Exit Function
L4:   'TRATAMENTO DE ERROS
    w_chk_erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Remuneração Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
    ' A result of 4 retries the failing line, 5 continues after it, and anything else returns an
    ' error.
    Select Case w_chk_erro
      Case 4 : Resume
      Case 5 : Resume Next
    End Select
    fGetRemun = True
    Resume L3
  End Function
End Class
