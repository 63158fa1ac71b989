' Builds pieces of the RAIS export for the current employee and branch: a nine-digit money field,
' the type-9 branch-totals record, RAIS code lookups, the employee's absences clipped to a period,
' and the dismissal date and cause. The methods work through form-level state rather than
' parameters: the counters vrNrSeq, vrRegDisq, vr_Tp1_Tot and vr_Tp2_Tot, the current row dsetrat,
' oRais, ultMes, dtSaida, vt_RaisAfast and iTotDiasAfast. fGeraReg9 zeroes the counters after a
' successful write, so it belongs after a branch's type 1 and 2 records have been counted.
' fGetDtDeslg uses fGetCodRAIS to turn stored codes into RAIS cause codes.
Imports VBLibrary

Partial Friend Class f76Rais2008
    Inherits VBLibrary.VB6Form

#Region "Variáveis do bloco de Declarações"
#End Region

#Region "Formata Valor - Campo numérico"
    ''' <summary>
    ''' Normalises the input through oLib.CR_fFormataValor and returns nine digits with no
    ''' separator: seven integer digits, then two decimal digits.
    ''' </summary>
    Private Function fFmtVlr7x2(ByVal pValor As String) As String
        On Error GoTo Erro_Formatacao
        Dim vValor As Double

        vValor = oLib.CR_fFormataValor(pValor)

        ' Zero skips formatting and returns the nine-zero field directly.
        If vValor = 0 Then
            Return "000000000"
        Else
            ' Keeping the left 7 and right 2 characters drops the decimal separator. For example,
            ' 1234.5 formats as "0001234.50", which becomes "0001234" & "50" = "000123450".
            Return Strings.Left(VB6Methods.Format6(vValor, "0000000.00", 0, 0), 7) & Strings.Right(VB6Methods.Format6(vValor, "0000000.00", 0, 0), 2)
        End If

Erro_Formatacao:
        Resume Next
        Return "000000000"

    End Function
#End Region

#Region " Função que gera o registro 9 (totais da filial) "
    ''' <summary>
    ''' Writes one type-9 totals record through fGravaRAIS(9). It returns 0 on success and -1 if the
    ''' write fails or the error handler gives up.
    ''' </summary>
    Private Function fGeraReg9() As Short
        Dim viRetorno As Short
        On Error GoTo Erro_Reg9

        ' Both counters are raised before formatting, so the totals record takes the next sequence
        ' number and counts itself.
        vrRegDisq += 1
        vrNrSeq += 1

        Reg9.Rais09NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
        Reg9.Rais09Cgc.Value = InscrFilial
        Reg9.Rais09Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
        Reg9.Rais09Tipo.Value = "9"
        Reg9.Rais09TotRegTp1.Value = VB6Methods.Format6(vr_Tp1_Tot, "000000", 0, 0)
        Reg9.Rais09TotRegTp2.Value = VB6Methods.Format6(vr_Tp2_Tot, "000000", 0, 0)
        ' The 514-space filler pads the record to its fixed width. The concatenation below must
        ' keep this exact field order.
        Reg9.Rais09Fill01.Value = Space(514)
        Reg9.Rais09UltPos.Value = "1"

        Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09UltPos.Value

        RsFun = fGravaRAIS(9)
        ' On a failed write, the counters are left untouched and the caller gets -1.
        If RsFun = -1 Then
            Return -1
        End If

        'Zerando os totalizadores
        UltTipo = 9
        ' Zeroing here makes the next branch's records start again from sequence 1 with empty type
        ' 1 and 2 totals.
        vrNrSeq = 0
        vr_Tp1_Tot = 0
        vr_Tp2_Tot = 0
        vrRegDisq = 0

        Return 0

Erro_Reg9:
        'TRATAMENTO DE ERROS
        viRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Reg-9")
        ' A handler result of 5 skips the failing statement and 4 retries it. Any other result
        ' returns -1.
        Select Case viRetorno
            Case 5
                Resume Next

            Case 4
                Resume
        End Select
        fGeraReg9 = -1
    End Function
#End Region

#Region " GetCODRAIS: Busca Código RAIS da tabela "
    ''' <summary>
    ''' Returns the trimmed cadCodRAIS of the first row in table pAssunto whose cadCodDetAssunto
    ''' matches. It returns "" when no row matches or any error occurs. Only pCodAssunto has its
    ''' quotes doubled; the table name goes into the SQL as passed, and the callers here pass fixed
    ''' names.
    ''' </summary>
    Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String
        Dim sinst As String = ""
        On Error GoTo Erro_Busca
        Dim RsAux As ADODB.Recordset

        'Busca a Descrição do Código RAIS
        sinst = "SELECT * FROM " & pAssunto & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"

        RsAux = CR77LibLogin.HSIS.BDConexao.Execute(sinst)
        If RsAux.EOF Then
            fGetCodRAIS = ""
        Else
            fGetCodRAIS = Trim(RsAux.Fields("cadCodRAIS").Value)
        End If

Sair:
        ' Cleanup runs on both the normal path and the error path.
        If Not RsAux Is Nothing Then RsAux.Close()
        RsAux = Nothing
        sinst = ""
        Exit Function

Erro_Busca:
        fGetCodRAIS = ""
        Resume Sair

    End Function
#End Region

#Region " GetAfast: Busca afastamentos do empregado durante o período "
    ''' <summary>
    ''' Loads absences whose type has tafAfetaRais=1 and that overlap the period: start on or before
    ''' pDtFimAfa, and return null or on or after pDtIniAfa. Each absence is clipped to the period
    ''' and stored in vt_RaisAfast from index 1, with index 0 unused. It returns True only when at
    ''' least one row was found.
    ''' </summary>
    Private Function fGetAfast(ByVal PCodPessoa As Integer, ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean
        Dim sinst As String = ""
        Dim RsAux As ADODB.Recordset
        Dim ii As Short
        Dim vDtIniCompara As Object = Nothing

        On Error GoTo Erro_Ordem
        fGetAfast = False
        ' Resetting here keeps earlier employees' days out of the total, including when no rows
        ' are found.
        iTotDiasAfast = 0

        'Buscando os afastamentos
        sinst = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
        sinst = sinst & " WHERE hafTipoAfastamento=tafTipoAfastamento"
        sinst = sinst & " AND tafAfetaRais=1"
        sinst = sinst & " AND hafCodPessoa=" & PCodPessoa
        sinst = sinst & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDtFimAfa, CR77LibLogin.HSIS.BDClasse)
        sinst = sinst & " AND (hafDataRetorno is Null or hafDataRetorno >=" & oLib.CR_FormatData(pDtIniAfa, CR77LibLogin.HSIS.BDClasse) & ")"
        sinst = sinst & " ORDER BY hafDataInicioAfast ASC"
        RsAux = CR77LibLogin.HSIS.BDConexao.Execute(sinst)

        ' With no rows, vt_RaisAfast keeps whatever an earlier call left in it, so callers rely on
        ' the False result.
        If RsAux.EOF Then
            fGetAfast = False
        Else
            ii = 0
            'Percorrendo todos os afastamentos do período
            Do While Not RsAux.EOF
                'Alimentando o vetor de afastamentos
                If ii > 0 Then
                    ' Merge test: a row that starts the day after the previous entry ends, with
                    ' the same hafCodAfastRais, extends that entry instead of adding one. For
                    ' example, an entry ending on 10 March absorbs a row starting on 11 March.
                    vDtIniCompara = VB6VariantMethods.DateAdd6("d", 1, vt_RaisAfast(ii).DtFimAfa)
                    ' Dates are compared as yyyy/mm/dd strings, whose text order matches date
                    ' order.
                    If VB6Methods.Format6(RsAux.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) = VB6Methods.Format6(vDtIniCompara, "yyyy/mm/dd", 0, 0) And Trim(RsAux.Fields("hafCodAfastRais").Value) = Trim(vt_RaisAfast(ii).MotvoAfa) Then
                        If IsDBNull(RsAux.Fields("hafDataRetorno").Value) Then
                            vt_RaisAfast(ii).DtFimAfa = pDtFimAfa
                            GoTo Continua
                        ElseIf VB6Methods.Format6(RsAux.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                            vt_RaisAfast(ii).DtFimAfa = pDtFimAfa
                            GoTo Continua
                        Else
                            vt_RaisAfast(ii).DtFimAfa = RsAux.Fields("hafDataRetorno").Value
                            GoTo Continua
                        End If
                    End If
                End If

                ii += 1

                ' Because ii restarts at 0, the first ReDim Preserve also shrinks any larger array
                ' left by an earlier call. UBound therefore equals the number of entries kept.
                ReDim Preserve vt_RaisAfast(ii)

                ' Absences that began before the period are clipped to its first day.
                If VB6Methods.Format6(RsAux.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(pDtIniAfa, "yyyy/mm/dd", 0, 0) Then
                    vt_RaisAfast(ii).DtIniAfa = pDtIniAfa
                Else
                    vt_RaisAfast(ii).DtIniAfa = RsAux.Fields("hafDataInicioAfast").Value
                End If
                ' A null return date means the absence is still open, so it runs to the period
                ' end. A later return date is clipped the same way.
                If IsDBNull(RsAux.Fields("hafDataRetorno").Value) Then
                    vt_RaisAfast(ii).DtFimAfa = pDtFimAfa
                Else
                    If VB6Methods.Format6(RsAux.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                        vt_RaisAfast(ii).DtFimAfa = pDtFimAfa
                    Else
                        vt_RaisAfast(ii).DtFimAfa = RsAux.Fields("hafDataRetorno").Value
                    End If
                End If
                vt_RaisAfast(ii).MotvoAfa = RsAux.Fields("hafCodAfastRais").Value
                vt_RaisAfast(ii).QtDiaAfa = 0
Continua:
                RsAux.MoveNext()
            Loop   'While Not RsAux.EOF

            'Calculando a quantidade de dias de cada afastamento
            For ii = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                ' The count is inclusive of both ends: 1 March to 10 March gives DateDiff 9, plus
                ' 1, for 10 days.
                vt_RaisAfast(ii).QtDiaAfa = VB6VariantMethods.DateDiff6("d", vt_RaisAfast(ii).DtIniAfa, vt_RaisAfast(ii).DtFimAfa, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                'Acumulando os Dias que afastou para descobrir o mês que ficou afastado
                iTotDiasAfast += vt_RaisAfast(ii).QtDiaAfa
                vt_RaisAfast(ii).SituaAfa = ""
            Next

            fGetAfast = True
        End If

Sair:
        If Not RsAux Is Nothing Then RsAux.Close()
        RsAux = Nothing
        sinst = ""
        Exit Function

Erro_Ordem:
        fGetAfast = False
        Resume Sair
    End Function
#End Region

#Region "Data da Saída"
    ''' <summary>
    ''' Sets oRais.CausaDeslig, oRais.DtDeslig (ddmm), ultMes and dtSaida for the current dsetrat
    ''' row, returning 0, or -1 on an unrecovered error. A rescission date on or before DtFinal,
    ''' with ratOrigem not "H", takes priority. Otherwise, the latest CS/FS/IS/TS movement in the
    ''' period is used. Failing both, the employee is treated as staying to DtFinal.
    ''' </summary>
    Private Function fGetDtDeslg() As Short
        Dim viRetorno As Short
        Dim RsFun As ADODB.Recordset
        Dim sCampo As String = ""
        On Error GoTo Erro_Data_Desligamento

        'O campo Pessoal_Profissional no arquivo de transferencia tem
        If IsDBNull(dsetrat.Fields("pffDtRescisao").Value) Then
            'Não fazendo nada, pois não saiu durante o peíodo
        ElseIf VB6Methods.Format6(dsetrat.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
            'Não fazendo nada, pois não saiu durante o peíodo
        ElseIf dsetrat.Fields("ratOrigem").Value = "H" Then
            'Não fazendo nada, pois não saiu durante o peíodo
        Else
            ' For the rescission path, the cause is looked up in RACAURES. A null or unmatched
            ' cause becomes "00".
            ultMes = Month(dsetrat.Fields("pffDtRescisao").Value)
            'Carrega a causa de desligamento
            If Not IsDBNull(dsetrat.Fields("pffRAISCausaResc").Value) Then
                sCampo = "RACAURES"
                vrCodRAIS = fGetCodRAIS(sCampo, dsetrat.Fields("pffRAISCausaResc").Value)
                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
                End If
            Else
                oRais.CausaDeslig = "00"
            End If
            'dia e mês do desligamento
            oRais.DtDeslig = VB6Methods.Format6(Day(dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0)

            'Data de Saida  
            dtSaida = dsetrat.Fields("pffDtRescisao").Value

            fGetDtDeslg = 0
            ' Jumping to Sair skips the movement query. RsFun is still Nothing at that point, so
            ' nothing is closed.
            GoTo Sair
        End If

        'Lendo o histórico de movimentação do Funcionario
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
        ' DESC order makes the first row the most recent qualifying movement within
        ' dtInicio..DtFinal for this company and branch.
        RsFun = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        'Verificando se consta movimentação FS,TS,CS ou IS
        If RsFun.EOF = False And dsetrat.Fields("ratOrigem").Value <> "C" Then
            'Carrega a causa de desligamento
            If Not IsDBNull(RsFun.Fields("hmvCodMovimRAIS").Value) Then
                sCampo = "MOVRAIS"
                vrCodRAIS = fGetCodRAIS(sCampo, RsFun.Fields("hmvCodMovimRAIS").Value)
                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
                End If
            Else
                oRais.CausaDeslig = "00"
            End If
            'dia e mês do desligamento
            oRais.DtDeslig = VB6Methods.Format6(Day(RsFun.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(RsFun.Fields("hmvDataMovimentacao").Value), "00", 0, 0)

            ultMes = Month(RsFun.Fields("hmvDataMovimentacao").Value)
            'Data de Saida  
            dtSaida = RsFun.Fields("hmvDataMovimentacao").Value
        Else
            ' With no departure found, the record gets cause "00", date "0000", last month 12 and
            ' dtSaida = DtFinal.
            oRais.CausaDeslig = "00"
            oRais.DtDeslig = "0000"
            ultMes = 12
            dtSaida = DtFinal
        End If   'IF RSFUN.EOF = FALSE

        fGetDtDeslg = 0

Sair:
        If Not RsFun Is Nothing Then RsFun.Close()
        RsFun = Nothing
        Sql = ""
        Exit Function

Erro_Data_Desligamento:
        'TRATAMENTO DE ERROS
        viRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        ' As in fGeraReg9, result 5 skips the failing statement and 4 retries it. Any other result
        ' returns -1 through the cleanup at Sair.
        Select Case viRetorno
            Case 5
                Resume Next

            Case 4
                Resume
        End Select
        fGetDtDeslg = -1
        Resume Sair
    End Function
#End Region

End Class
