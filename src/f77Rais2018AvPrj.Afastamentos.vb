' Builds parts of the RAIS output: nine-digit value strings, the type 9 trailer record, RAIS code
' lookups, a worker's leave periods and day totals, and the worker's exit date and cause. The
' methods share form-level state rather than returning data. fGeraReg9 reads and then zeroes the
' sequence and type 1/type 2 counters. fGetAfast fills vt_RaisAfast and iTotDiasAfast. fGetDtDeslg
' reads the current dsetrat row, dtInicio and DtFinal, and sets oRais.CausaDeslig, oRais.DtDeslig,
' ultMes and dtSaida, using fGetCodRAIS to translate codes.
Imports CR77Lib.oLib
Imports CR77Lib.oErr
Imports CR77LibLogin
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VB6ArrayMethods

Partial Friend Class f77Rais2018AvPrj
    Inherits VBLibrary.VB6Form

    'Function para formatar o Valor para 7x2 (****,****.**) para o Layout da RAIS
    Private Function fFmtVlr7x2(ByVal pValor As Object) As String
        ' Any error, such as a value CR_fFormataValor cannot convert, falls to Trata_Erro and
        ' yields nine zeros, as zero itself does.
        On Error GoTo Trata_Erro

        Dim vValor As Double

        vValor = oLib.CR_fFormataValor(pValor)

        If vValor = 0 Then
            fFmtVlr7x2 = "000000000"
        Else
            ' Drops the decimal separator by joining the first seven and last two characters, so
            ' 1234.5 becomes "0001234.50" and then "000123450". A value of 10000000 or more gives
            ' a longer string, and Left keeps only its leading seven digits.
            fFmtVlr7x2 = Strings.Left(Format6((vValor), "0000000.00", 0, 0), 7) & Strings.Right(Format6((vValor), "0000000.00", 0, 0), 2)
        End If

        Exit Function
Trata_Erro:
        fFmtVlr7x2 = "000000000"
    End Function

    ''' <summary>
    ''' Returns 0 when the trailer is written and -1 on failure or an unhandled error.
    ''' </summary>
    Private Function fGeraReg9() As Short

        On Error GoTo TrataErro

        ' Both counters are incremented first so the trailer itself is counted and carries the
        ' next sequence number.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1

        Reg9.Rais09NumSeq.Value = Format6(vrNrSeq, "000000", 0, 0)
        Reg9.Rais09Cgc.Value = InscrFilial
        Reg9.Rais09Prefixo.Value = Format6(iNroPrefixo, "00", 0, 0)
        Reg9.Rais09Tipo.Value = "9"

        Reg9.Rais09TotRegTp1.Value = Format6(vr_Tp1_Tot, "000000", 0, 0)
        Reg9.Rais09TotRegTp2.Value = Format6(vr_Tp2_Tot, "000000", 0, 0)
        Reg9.Rais09Fill01.Value = Space(548)
        Reg9.Rais09UltPos.Value = "1"

        ' Fields are concatenated in fixed order: sequence (6), inscription, prefix (2), type "9",
        ' two totals (6 each), 548 spaces and the final "1".
        Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09UltPos.Value

        RsFun = fGravaRAIS(9)
        ' On failure the counters are left untouched, so a later call still has the block's
        ' totals.
        If RsFun = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If

        ' Zeroing the counters only after a successful write makes the next block start again at
        ' sequence 1.
        UltTipo = 9
        vrNrSeq = 0
        vr_Tp1_Tot = 0
        vr_Tp2_Tot = 0
        vrRegDisq = 0

        fGeraReg9 = 0

        Exit Function

TrataErro:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Reg-9")
            Case 4  'Tenta Novamente
                Resume
            Case 5  'Continua
                Resume Next
        End Select

        ' Reached when the error handler returns a choice other than retry or continue.
        fGeraReg9 = -1
    End Function

    ''' <summary>
    ''' pAssunto is used as the table name. Returns the trimmed cadCodRAIS of the first matching
    ''' row, or "" when there is no row or any error occurs.
    ''' </summary>
    Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String
        On Error GoTo ErrorHandler

        Dim rstsql As ADODB.Recordset
        Dim vsql As String

        vsql = ""
        ' Single quotes in the code are doubled so the value stays inside the SQL literal.
        vsql = "SELECT * FROM " & pAssunto & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"

        rstsql = HSIS.BDConexao.Execute(vsql)

        If rstsql.EOF Then
            fGetCodRAIS = ""
        Else
            fGetCodRAIS = Trim(rstsql.Fields("cadCodRAIS").Value)
        End If

osair:
        If Not rstsql Is Nothing Then rstsql.Close()
        rstsql = Nothing

        vsql = ""
        Exit Function

ErrorHandler:
        fGetCodRAIS = ""
        ' Resuming at osair closes the recordset on the error path as well.
        Resume osair
    End Function

    ''' <summary>
    ''' Collects the person's RAIS-affecting leaves that overlap the window pDtIniAfa..pDtFimAfa
    ''' into vt_RaisAfast, 1-based with index 0 unused. Returns True only if at least one leave was
    ''' found.
    ''' </summary>
    Private Function fGetAfast(ByVal PCodPessoa As Integer, ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean
        On Error GoTo ErrorHandler

        Dim rstsql As ADODB.Recordset
        Dim vsql As String
        Dim i As Short
        Dim dtMaxFimAfa As Object

        dtMaxFimAfa = Nothing
        fGetAfast = False

        iTotDiasAfast = 0

        vsql = ""
        vsql = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
        vsql = vsql & " WHERE hafTipoAfastamento=tafTipoAfastamento"
        vsql = vsql & " AND tafAfetaRais=1"
        vsql = vsql & " AND hafCodPessoa=" & PCodPessoa
        vsql = vsql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDtFimAfa, HSIS.BDClasse)
        ' Overlap test: the leave starts on or before the window end, and its return is open or
        ' falls on or after the window start.
        vsql = vsql & " AND (hafDataRetorno is Null or hafDataRetorno >=" & oLib.CR_FormatData(pDtIniAfa, HSIS.BDClasse) & ")"
        vsql = vsql & " ORDER BY hafDataInicioAfast ASC"

        rstsql = HSIS.BDConexao.Execute(vsql)

        If rstsql.EOF Then
            fGetAfast = False
        Else
            ' i counts stored entries. The first new entry resizes the array to index 1, which
            ' discards entries left from an earlier call.
            i = 0
            While Not rstsql.EOF
                'Verifica se tem período sem retorno
                If i > 0 Then
                    dtMaxFimAfa = DateAdd6("d", 1, vt_RaisAfast(i).DtFimAfa)
                    ' Dates are compared as "yyyy/mm/dd" strings so text order matches date order.
                    ' A row starting the day after the previous entry ends, with the same trimmed
                    ' RAIS reason, only extends that entry. For example, an entry ending 10/03
                    ' absorbs a row starting 11/03.
                    If Format6(rstsql.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) = Format6(dtMaxFimAfa, "yyyy/mm/dd", 0, 0) And Trim(rstsql.Fields("hafCodAfastRais").Value) = Trim(vt_RaisAfast(i).MotvoAfa) Then
                        If IsDBNull(rstsql.Fields("hafDataRetorno").Value) Then
                            vt_RaisAfast(i).DtFimAfa = pDtFimAfa
                        Else
                            If Format6(rstsql.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                                vt_RaisAfast(i).DtFimAfa = pDtFimAfa
                            Else
                                vt_RaisAfast(i).DtFimAfa = rstsql.Fields("hafDataRetorno").Value
                            End If
                        End If
                        GoTo Proximo
                    End If
                End If

                i = i + 1
                ReDim Preserve vt_RaisAfast(i)
                ' Starts before the window are clipped to pDtIniAfa. Open or later returns are
                ' clipped to pDtFimAfa.
                If Format6(rstsql.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) < Format6(pDtIniAfa, "yyyy/mm/dd", 0, 0) Then
                    vt_RaisAfast(i).DtIniAfa = pDtIniAfa
                Else
                    vt_RaisAfast(i).DtIniAfa = rstsql.Fields("hafDataInicioAfast").Value
                End If
                If IsDBNull(rstsql.Fields("hafDataRetorno").Value) Then
                    vt_RaisAfast(i).DtFimAfa = pDtFimAfa
                Else
                    If Format6(rstsql.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                        vt_RaisAfast(i).DtFimAfa = pDtFimAfa
                    Else
                        vt_RaisAfast(i).DtFimAfa = rstsql.Fields("hafDataRetorno").Value
                    End If
                End If
                vt_RaisAfast(i).MotvoAfa = rstsql.Fields("hafCodAfastRais").Value
                vt_RaisAfast(i).QtDiaAfa = 0

Proximo:
                rstsql.MoveNext()
            End While

            'Calcula os dias de afastamento.
            For i = 1 To UBound6(vt_RaisAfast, 1)
                ' Days are counted inclusively: 01/03 to 10/03 is a difference of 9, plus 1,
                ' giving 10.
                vt_RaisAfast(i).QtDiaAfa = DateDiff6("d", vt_RaisAfast(i).DtIniAfa, vt_RaisAfast(i).DtFimAfa, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                iTotDiasAfast = iTotDiasAfast + vt_RaisAfast(i).QtDiaAfa
                vt_RaisAfast(i).SituaAfa = ""
            Next i

            fGetAfast = True
        End If

osair:
        If Not rstsql Is Nothing Then rstsql.Close()
        rstsql = Nothing

        vsql = ""
        Exit Function

ErrorHandler:
        ' On error, vt_RaisAfast and iTotDiasAfast may hold partial results.
        fGetAfast = False
        Resume osair
    End Function

    ''' <summary>
    ''' Returns 0 when exit data was set and -1 after an unhandled error.
    ''' </summary>
    Private Function fGetDtDeslg() As Short
        Dim rstRescisao As ADODB.Recordset
        Dim rstsql2 As ADODB.Recordset
        Dim dtAviso As Object

        On Error GoTo ErrorHandler

        dtAviso = Nothing

        ' Concatenating with "" turns a null rescission date into an empty string, which IsDate6
        ' later rejects.
        dtAviso = "" & dsetrat.Fields("pffDtRescisao").Value

        Sql = "SELECT * " & "FROM SELECAO_RESCISAO " & "WHERE rscCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value

        rstRescisao = HSIS.BDConexao.Execute(Sql)

        If Not rstRescisao.EOF Then
            If rstRescisao.Fields("rscAvisoIndenizado").Value = 1 And IsDate6(dtAviso) Then
                ' With indemnified notice, the date moves forward by the notice days minus one, so
                ' 30 days from 05/11 ends on 04/12. If that passes DtFinal, the date is blanked.
                dtAviso = DateAdd6("d", rstRescisao.Fields("rscNroDiasAviso").Value - 1, dtAviso)
                If DateDiff6("d", dtAviso, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                    dtAviso = ""
                End If
            End If
        End If

        ' The rescission date is discarded, and the movement history is used instead, when it is
        ' not a date, when it falls after DtFinal, or when ratOrigem is "H".
        If Not IsDate6(dtAviso) Then
            GoTo ErrorHandlerErro
        End If

        If Format6(dtAviso, "yyyy/mm/dd", 0, 0) > Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
            GoTo ErrorHandlerErro
        End If
        If dsetrat.Fields("ratOrigem").Value = "H" Then
            GoTo ErrorHandlerErro
        End If

        ultMes = Month(dtAviso)

        If Not IsDBNull(dsetrat.Fields("pffRAISCausaResc").Value) Then
            vrCodRAIS = fGetCodRAIS("RACAURES", dsetrat.Fields("pffRAISCausaResc").Value)

            If Trim(vrCodRAIS) = "" Then
                oRais.CausaDeslig = "00"
            Else
                oRais.CausaDeslig = Format6(vrCodRAIS, "00", 0, 0)
            End If
        Else
            oRais.CausaDeslig = "00"
        End If

        ' The exit date is stored as day then month, "ddmm".
        oRais.DtDeslig = Format6(Day(dtAviso), "00", 0, 0) & Format6(Month(dtAviso), "00", 0, 0)
        dtSaida = dtAviso

        fGetDtDeslg = 0
        GoTo osair

' This label is reached only by GoTo, not by errors. It takes the latest movement of the four
' listed types for the same company and branch within dtInicio..DtFinal.
ErrorHandlerErro:

        'Partindo do princípio que existe saida
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"

        rstsql2 = HSIS.BDConexao.Execute(Sql)

        ' Movements are ignored for origin "C", which then falls to the no-exit defaults.
        If Not rstsql2.EOF And dsetrat.Fields("ratOrigem").Value <> "C" Then
            If Not IsDBNull(rstsql2.Fields("hmvCodMovimRAIS").Value) Then
                vrCodRAIS = fGetCodRAIS("MOVRAIS", rstsql2.Fields("hmvCodMovimRAIS").Value)
                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = Format6(vrCodRAIS, "00", 0, 0)
                End If
            Else
                oRais.CausaDeslig = "00"
            End If
            oRais.DtDeslig = Format6(Day(rstsql2.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & Format6(Month(rstsql2.Fields("hmvDataMovimentacao").Value), "00", 0, 0)

            ultMes = Month(rstsql2.Fields("hmvDataMovimentacao").Value)
            dtSaida = rstsql2.Fields("hmvDataMovimentacao").Value

        Else
            ' No exit is found, so the whole period counts as worked: cause "00", date "0000",
            ' last month 12 and exit date DtFinal.
            oRais.CausaDeslig = "00"
            oRais.DtDeslig = "0000"
            ultMes = 12
            dtSaida = DtFinal
        End If

        fGetDtDeslg = 0

osair:
        If Not rstsql2 Is Nothing Then rstsql2.Close()
        rstsql2 = Nothing
        If Not rstRescisao Is Nothing Then rstRescisao.Close()
        rstRescisao = Nothing

        Sql = ""
        Exit Function

ErrorHandler:

        ' 4 retries the failing line and 5 continues after it. Any other answer returns -1 after
        ' closing the recordsets.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case 4  'Tenta Novamente
                Resume
            Case 5  'Continua
                Resume Next
        End Select

        fGetDtDeslg = -1
        Resume osair
        Resume

    End Function

End Class
