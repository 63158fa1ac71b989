' These routines build pieces of a fixed-width report file for one employee row. They format
' amounts into nine-digit fields, write the type 9 trailer record, look up report codes in lookup
' tables, collect the employee's absence periods inside a date range, and work out the leaving
' date and cause. They share form-level state rather than parameters: the sequence and total
' counters, the vt_RaisAfast array with iTotDiasAfast, the oRais fields, the current dsetrat row,
' and the DtFinal/dtInicio range. The counters must be filled by earlier records before fGeraReg9
' runs, and they are reset there.
Imports VBLibrary

Partial Friend Class f77Rais2017AvPrj
    Inherits VB6Form

    '** Variaveis Privadas da tela

    ' Para outras informacoes de Afastamento (Aviso Previo, Doenca, etc)

    '** Rotina para Formatação dos campos de valores.
    '** Tamanho:9 posições.
    '
    Private Function fFmtVlr7x2(ByVal pValor) As String
        ' Any error, including a value that CDbl cannot convert, makes the field nine zeros.
        On Error GoTo Erro_fFmtVlr9

        Dim vValorTr As Double

        vValorTr = CDbl(CR77Lib.oLib.CR_fFormataValor(pValor))

        ' Zero skips formatting and gives the all-zero field directly.
        If vValorTr = 0 Then
            fFmtVlr7x2 = "000000000"
        Else
            ' The decimal point is dropped by joining the seven integer digits to the two
            ' decimals, e.g. 1234.5 gives "0001234.50", which becomes "0001234" + "50" =
            ' "000123450".
            fFmtVlr7x2 = Strings.Left(VB6Methods.Format6(vValorTr, "0000000.00", 0, 0), 7) + Strings.Right(VB6Methods.Format6(vValorTr, "0000000.00", 0, 0), 2)
        End If

        Exit Function

Erro_fFmtVlr9:
        fFmtVlr7x2 = "000000000"
        Exit Function
    End Function

    Private Function fGeraReg9() As Short
        On Error GoTo Erro_fGeraReg9
        Dim Ret As Short

        ' Both counters are incremented before the record is built, so the trailer's sequence
        ' number counts the trailer itself.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1

        With Reg9
            .Rais09NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
            .Rais09Cgc.Value = InscrFilial
            .Rais09Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
            .Rais09Tipo.Value = "9"
            .Rais09TotRegTp1.Value = VB6Methods.Format6(vr_Tp1_Tot, "000000", 0, 0)
            .Rais09TotRegTp2.Value = VB6Methods.Format6(vr_Tp2_Tot, "000000", 0, 0)
            ' The 515-space filler pads the record to its fixed width between the totals and the
            ' final "1" position.
            .Rais09Fill01.Value = Space(515)
            .Rais09UltPos.Value = "1"
        End With

        ' Fields are joined in record order into Reg9Tx, the text prepared before fGravaRAIS(9) is
        ' called.
        Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09UltPos.Value

        ' When fGravaRAIS returns -1, the function returns True (-1 as Short) and skips the
        ' resets, so the counters keep their values.
        RsFun = fGravaRAIS(9)
        If RsFun = -1 Then       'Retorno da função
            fGeraReg9 = True
            Exit Function
        End If

        ' After a good write, the sequence and totals go back to zero, so numbering for a later
        ' block starts again at 1. The function then returns 0.
        UltTipo = 9
        vrNrSeq = 0
        vr_Tp1_Tot = 0
        vr_Tp2_Tot = 0
        vrRegDisq = 0


        Exit Function

Erro_fGeraReg9:
        ' A handler result of 4 retries the failing statement and 5 continues after it. Any other
        ' result returns True (-1).
        Ret = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, vbEmpty, "Geração RAIS: Reg-9")
        Select Case Ret
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg9 = True
        Exit Function

    End Function

    ' Retorna o codigo PROCEDAM ou RAIS de um Assunto/Detalhe passado
    ' como parametro.
    Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String

        Dim wSql As String = ""

        On Error GoTo PROC_ERR

        ' pAssunto is placed into the SQL as the table name as it stands. Only the code value has
        ' its single quotes doubled.
        wSql = _
        "SELECT * FROM " & pAssunto _
        & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"

        Dim rsCodRais As ADODB.Recordset
        rsCodRais = CR77LibLogin.HSIS.BDConexao.Execute(wSql)

        ' No matching row gives an empty string. When several rows match, only the first one's
        ' cadCodRAIS is used.
        If rsCodRais.EOF Then
            fGetCodRAIS = ""
        Else
            fGetCodRAIS = Trim(rsCodRais.Fields("cadCodRAIS").Value)
        End If

PROC_CLOSEFILE:
        If Not rsCodRais Is Nothing Then
            rsCodRais.Close()
        End If
        rsCodRais = Nothing

        wSql = ""
        Exit Function

' Any error returns an empty string and still goes through the close step.
PROC_ERR:
        fGetCodRAIS = ""
        Resume PROC_CLOSEFILE

    End Function

    ' Retorna se o Funcionario teve algum Afastamento que afete o RAIS
    ' na competencia a ser gerada
    Private Function fGetAfast(ByVal PCodPessoa As Integer, _
                     ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean

        Dim wSql As String = ""
        Dim i As Short
        Dim dtIni_Aux

        On Error GoTo PROC_ERR

        fGetAfast = False
        ' The day total is reset before the query, so a failed or empty lookup leaves zero unless
        ' an error happens partway through the sum.
        iTotDiasAfast = 0

        ' Selects absences whose type is flagged as affecting the report and that overlap the
        ' range. An absence overlaps when it starts on or before the range end and has not
        ' returned, or returned on or after the range start. Rows come oldest first.
        wSql = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
        wSql = wSql & " WHERE hafTipoAfastamento=tafTipoAfastamento"
        wSql = wSql & " AND tafAfetaRais=1"
        wSql = wSql & " AND hafCodPessoa=" & CStr(PCodPessoa)
        wSql = wSql & " AND hafDataInicioAfast <= "
        wSql = wSql & CR77Lib.oLib.CR_FormatData(CStr(pDtFimAfa), CR77LibLogin.HSIS.BDClasse)
        wSql = wSql & " AND (hafDataRetorno is Null or hafDataRetorno >="
        wSql = wSql & CR77Lib.oLib.CR_FormatData(CStr(pDtIniAfa), CR77LibLogin.HSIS.BDClasse) & ")"
        wSql = wSql & " ORDER BY hafDataInicioAfast ASC"

        Dim rsAfast As ADODB.Recordset
        rsAfast = CR77LibLogin.HSIS.BDConexao.Execute(wSql)

        If rsAfast.EOF Then
            fGetAfast = False
        Else
            ' Entries are stored from index 1. The first kept row redimensions the array to one
            ' element, which drops entries left by an earlier call.
            i = 0
            Do While Not rsAfast.EOF
                ' A row that starts the day after the last kept period ends, with the same reason
                ' code, extends that period instead of adding one. E.g. a period ending 10/03
                ' followed by a row starting 11/03 and returning 20/03 becomes one period ending
                ' 20/03.
                If i > 0 Then
                    dtIni_Aux = VB6VariantMethods.DateAdd6("d", 1, vt_RaisAfast(i).DtFimAfa)
                    ' Dates are compared as yyyy/mm/dd strings, whose text order matches calendar
                    ' order.
                    If VB6Methods.Format6(rsAfast.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) _
                       = VB6Methods.Format6(dtIni_Aux, "yyyy/mm/dd", 0, 0) And Trim(rsAfast.Fields("hafCodAfastRais").Value) _
                       = Trim(vt_RaisAfast(i).MotvoAfa) Then


                        ' An open absence, or a return on or after the range end, is cut at
                        ' pDtFimAfa.
                        If IsDBNull(rsAfast.Fields("hafDataRetorno").Value) Then
                            vt_RaisAfast(i).DtFimAfa = pDtFimAfa
                            GoTo NextReg
                        Else
                            If VB6Methods.Format6(rsAfast.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) _
                            >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                                vt_RaisAfast(i).DtFimAfa = pDtFimAfa
                                GoTo NextReg
                            Else
                                vt_RaisAfast(i).DtFimAfa = rsAfast.Fields("hafDataRetorno").Value
                                GoTo NextReg
                            End If
                        End If
                    End If
                End If

                i = i + 1
                ReDim Preserve vt_RaisAfast(i)

                ' A start before the range is moved to pDtIniAfa, so only days inside the range
                ' are counted.
                If VB6Methods.Format6(rsAfast.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(pDtIniAfa, "yyyy/mm/dd", 0, 0) Then
                    vt_RaisAfast(i).DtIniAfa = pDtIniAfa
                Else
                    vt_RaisAfast(i).DtIniAfa = rsAfast.Fields("hafDataInicioAfast").Value
                End If

                If IsDBNull(rsAfast.Fields("hafDataRetorno").Value) Then
                    vt_RaisAfast(i).DtFimAfa = pDtFimAfa
                Else
                    If VB6Methods.Format6(rsAfast.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) _
                       >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                        vt_RaisAfast(i).DtFimAfa = pDtFimAfa
                    Else
                        vt_RaisAfast(i).DtFimAfa = rsAfast.Fields("hafDataRetorno").Value
                    End If
                End If

                vt_RaisAfast(i).MotvoAfa = rsAfast.Fields("hafCodAfastRais").Value
                vt_RaisAfast(i).QtDiaAfa = 0

NextReg:
                rsAfast.MoveNext()
            Loop

            ' Calcula Qtde de Dias de Cada Afastamento e Total de Dias Afastados
            For i = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                ' The count includes both ends: a period from 01/03 to 10/03 gives a DateDiff of
                ' 9, plus 1, so 10 days.
                vt_RaisAfast(i).QtDiaAfa = _
                    VB6VariantMethods.DateDiff6("d", vt_RaisAfast(i).DtIniAfa, _
                    vt_RaisAfast(i).DtFimAfa, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                iTotDiasAfast = iTotDiasAfast + vt_RaisAfast(i).QtDiaAfa
                vt_RaisAfast(i).SituaAfa = ""

            Next
            ' True only when at least one matching absence was found.
            fGetAfast = True

        End If

PROC_CLOSEFILE:
        If Not rsAfast Is Nothing Then
            rsAfast.Close()
        End If
        rsAfast = Nothing

        wSql = ""
        Exit Function

PROC_ERR:
        fGetAfast = False
        Resume PROC_CLOSEFILE
    End Function

    '
    ' Retorna a Data de Deslig. (Rescisão Primeiro, e Transferência depois)
    '**
    Private Function fGetDtDeslg() As Short

        Dim rsTransf As ADODB.Recordset
        Dim rsRescisao As ADODB.Recordset
        Dim Ret As Short
        Dim dDtRescisao

        On Error GoTo PROC_ERR

        ' Concatenating with "" turns a Null rescission date into an empty string, which then
        ' fails the IsDate6 check.
        dDtRescisao = "" & dsetrat.Fields("pffDtRescisao").Value

        'Verifica se existe a Rescisão para o Funcionário, e se é Aviso 
        'Indenizado.
        Sql = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" _
            & dsetrat.Fields("ratCodPessoa").Value

        rsRescisao = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        If Not rsRescisao.EOF Then
            ' For an indemnified notice, the date is moved forward by the notice days minus one.
            ' E.g. 01/12 with 30 days becomes 30/12.
            If rsRescisao.Fields("rscAvisoIndenizado").Value = 1 And _
               VB6Methods.IsDate6(dDtRescisao) Then
                dDtRescisao = VB6VariantMethods.DateAdd6("d", rsRescisao.Fields("rscNroDiasAviso").Value - 1, dDtRescisao)
                ' Se o aviso cai dentro da competencia, então permanece a Data de Rescisão
                ' na Mesma competencia.
                If VB6VariantMethods.DateDiff6("d", dDtRescisao, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                    dDtRescisao = ""
                End If
            End If
        End If

        ' Verificação para determinar a [dDtRescisao]
        If Not VB6Methods.IsDate6(dDtRescisao) Then
            GoTo VERIF_TRANSFERENCIA
        Else
            If VB6Methods.Format6(dDtRescisao, "yyyy/mm/dd", 0, 0) > _
               VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
                GoTo VERIF_TRANSFERENCIA
            Else
                If dsetrat.Fields("ratOrigem").Value = "H" Then
                    GoTo VERIF_TRANSFERENCIA
                End If
            End If

            ultMes = Month(CDate(dDtRescisao))
            ' A missing cause, or one with no code in RACAURES, gives "00".
            If Not IsDBNull(dsetrat.Fields("pffRAISCausaResc").Value) Then
                vrCodRAIS = fGetCodRAIS("RACAURES", dsetrat.Fields("pffRAISCausaResc").Value)
                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
                End If
            Else
                oRais.CausaDeslig = "00"
            End If

            ' The leaving date is stored as day and month only, e.g. 30/12 gives "3012". dtSaida
            ' keeps the full date.
            oRais.DtDeslig = VB6Methods.Format6(Day(CDate(dDtRescisao)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(dDtRescisao)), "00", 0, 0)
            dtSaida = dDtRescisao
            fGetDtDeslg = 0
            GoTo PROC_CLOSEFILE
        End If

VERIF_TRANSFERENCIA:
        ' Verifica Transferência.
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa="
        Sql = Sql & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value

        Sql = Sql & " AND hmvDataMovimentacao <= "
        Sql = Sql & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND hmvDataMovimentacao >="
        Sql = Sql & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)

        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"

        rsTransf = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        ' Movement rows are ignored when ratOrigem is "C".
        If Not rsTransf.EOF And dsetrat.Fields("ratOrigem").Value <> "C" Then
            If Not IsDBNull(rsTransf.Fields("hmvCodMovimRAIS").Value) Then
                vrCodRAIS = fGetCodRAIS("MOVRAIS", rsTransf.Fields("hmvCodMovimRAIS").Value)
                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
                End If
            Else
                oRais.CausaDeslig = "00"
            End If
            oRais.DtDeslig = VB6Methods.Format6(Day(CDate(rsTransf.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(rsTransf.Fields("hmvDataMovimentacao").Value)), "00", 0, 0)

            ultMes = Month(CDate(rsTransf.Fields("hmvDataMovimentacao").Value))
            dtSaida = rsTransf.Fields("hmvDataMovimentacao").Value

        Else
            ' With no leaving found, the cause and date are zero-filled, ultMes becomes 12, and
            ' dtSaida is the range end.
            oRais.CausaDeslig = "00"
            oRais.DtDeslig = "0000"
            ultMes = 12
            dtSaida = DtFinal
        End If

        'Saí da função - Ret = 0
        fGetDtDeslg = 0

PROC_CLOSEFILE:
        ' Both recordsets are closed here whichever path was taken. rsTransf stays Nothing when
        ' the rescission branch returned.
        If Not rsTransf Is Nothing Then
            rsTransf.Close()
        End If
        rsTransf = Nothing
        If Not rsRescisao Is Nothing Then
            rsRescisao.Close()
        End If
        rsRescisao = Nothing
        Sql = ""
        Exit Function

PROC_ERR:
        ' The handler's result 4 retries the statement and 5 continues after it. Any other result
        ' returns -1 after closing the recordsets.
        Ret = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, vbEmpty, _
                "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value _
                & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case Ret
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetDtDeslg = -1
        Resume PROC_CLOSEFILE
        Resume
    End Function

End Class
