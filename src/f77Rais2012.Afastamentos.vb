' Builds parts of a fixed-width RAIS export for the form: money formatting, the type-9 record with
' record totals, RAIS code lookups, merging of absence periods, and the branch exit date and cause
' for one employee. The functions share state on the form. Counters vrNrSeq, vrRegDisq, vr_Tp1_Tot
' and vr_Tp2_Tot build up until fGeraReg9 writes its record and zeroes them. fGetAfast fills
' vt_RaisAfast and iTotDiasAfast. fGetDtDeslg reads the current dsetrat row and sets oRais fields,
' ultMes and dtSaida. Failures come back as -1, False or an empty string and are not raised.
Imports VBLibrary

Partial Friend Class f77Rais2012
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Gives nine digits with no separator: seven integer digits, then two decimals. For 1234.5 the
    ''' format gives "0001234.50"; Left 7 gives "0001234" and Right 2 gives "50", so the result is
    ''' "000123450".
    ''' </summary>
    Private Function fFmtVlr7x2(ByVal pValor As Object) As String
        On Error GoTo TrataErro
        Dim crValor As Double
        crValor = CR77Lib.oLib.CR_fFormataValor(pValor)
        ' Zero and any error (see TrataErro) both give nine zeros, so the field is never blank.
        If crValor = 0 Then
            fFmtVlr7x2 = "000000000"
        Else
            fFmtVlr7x2 = Strings.Left(VB6Methods.Format6(crValor, "0000000.00", 0, 0), 7) & Strings.Right(VB6Methods.Format6(crValor, "0000000.00", 0, 0), 2)
        End If
        Exit Function
TrataErro:
        fFmtVlr7x2 = "000000000"
    End Function

    'Gera Reg-09
    '-----------------------------------------------------------------------------------
    Private Function fGeraReg9() As Short
        Dim Resp As Short
        On Error GoTo TrataErro

        ' The counters go up before the record is built, so this record counts itself and takes
        ' the next sequence number.
        vrRegDisq += 1 : vrNrSeq += 1
        Reg9.Rais09NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
        Reg9.Rais09Cgc.Value = InscrFilial
        Reg9.Rais09Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
        Reg9.Rais09Tipo.Value = "9"
        Reg9.Rais09TotRegTp1.Value = VB6Methods.Format6(vr_Tp1_Tot, "000000", 0, 0)
        Reg9.Rais09TotRegTp2.Value = VB6Methods.Format6(vr_Tp2_Tot, "000000", 0, 0)
        ' The layout is sequence(6), Cgc, prefix(2), type(1), two totals(6 each), 515 spaces of
        ' filler, then a final "1".
        Reg9.Rais09Fill01.Value = Space(515)
        Reg9.Rais09UltPos.Value = "1"

        Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
        Reg9Tx += Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
        Reg9Tx += Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
        Reg9Tx += Reg9.Rais09UltPos.Value


        ' fGravaRAIS(9) is given the record type. A return of -1 counts as failure and leaves
        ' every counter as it was.
        RsFun = fGravaRAIS(9)
        If RsFun = -1 Then
            fGeraReg9 = -1
            Exit Function
        Else
            UltTipo = 9
            ' The sequence and totals are zeroed only after a successful write, so the next block
            ' of records starts again from zero.
            vrNrSeq = 0 : vr_Tp1_Tot = 0 : vr_Tp2_Tot = 0 : vrRegDisq = 0
            fGeraReg9 = 0
        End If
        Exit Function

TrataErro:
        ' If CR_TrataErros returns 4, the failing line runs again. If it returns 5, that line is
        ' skipped. Any other answer makes the function return -1.
        Resp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-9")
        Select Case Resp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg9 = -1
        Exit Function
    End Function

    Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String
        Dim SqlLoc As String
        Dim RdoLoc As ADODB.Recordset

        SqlLoc = ""
        On Error GoTo TrataErro
        ' pAssunto is a table name put straight into the SQL. Only the code value has its quotes
        ' doubled.
        SqlLoc = "SELECT * FROM " & pAssunto & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"
        RdoLoc = CR77LibLogin.HSIS.BDConexao.Execute(SqlLoc, , 0)
        ' Returns the trimmed cadCodRAIS of the first matching row. It returns "" when no row
        ' matches or on error, and callers turn "" into "00".
        If RdoLoc.EOF Then
            fGetCodRAIS = ""
        Else
            fGetCodRAIS = Trim(RdoLoc.Fields("cadCodRAIS").Value)
        End If
SaiFuncao:
        ' The success path and the error path (through Resume SaiFuncao) both close the recordset
        ' here.
        If Not RdoLoc Is Nothing Then RdoLoc.Close()
        RdoLoc = Nothing
        SqlLoc = ""
        Exit Function
TrataErro:
        fGetCodRAIS = ""
        Resume SaiFuncao
    End Function


    'Retorna o Número de Dias de Afastamento que o Funcionário Teve Nesta Filial
    '---------------------------------------------------------------------------
    Private Function fGetAfast(ByVal PCodPessoa As Integer, ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean
        ' Despite its heading, returns True or False. The day count goes into iTotDiasAfast, and
        ' the clipped, merged periods go into vt_RaisAfast starting at index 1.
        Dim SqlLoc As String
        Dim RdoAfast As ADODB.Recordset
        Dim iAux As Short
        Dim dtProxDiaAfa As Object

        dtProxDiaAfa = Nothing

        SqlLoc = ""
        On Error GoTo TrataErro

        fGetAfast = False
        ' The total is reset even when no absence is found.
        iTotDiasAfast = 0

        SqlLoc = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
        SqlLoc = SqlLoc & " WHERE hafTipoAfastamento=tafTipoAfastamento"
        SqlLoc = SqlLoc & " AND tafAfetaRais=1"
        SqlLoc = SqlLoc & " AND hafCodPessoa=" & PCodPessoa
        ' These two conditions pick out the absences that overlap the window. An absence must
        ' start on or before its end, and have no return date or return on or after its start.
        SqlLoc = SqlLoc & " AND hafDataInicioAfast <= " & CR77Lib.oLib.CR_FormatData(pDtFimAfa, CR77LibLogin.HSIS.BDClasse)
        SqlLoc = SqlLoc & " AND (hafDataRetorno is Null or hafDataRetorno >=" & CR77Lib.oLib.CR_FormatData(pDtIniAfa, CR77LibLogin.HSIS.BDClasse) & ")"

        SqlLoc = SqlLoc & " ORDER BY hafDataInicioAfast ASC"

        RdoAfast = CR77LibLogin.HSIS.BDConexao.Execute(SqlLoc, , 0)
        If RdoAfast.EOF Then
            fGetAfast = False
        Else
            iAux = 0
            Do While Not RdoAfast.EOF
                If iAux > 0 Then
                    ' A row is merged into the previous entry only if it starts the day after that
                    ' entry ends and has the same RAIS code. For example, an entry ending 10/03
                    ' absorbs a row starting 11/03.
                    dtProxDiaAfa = VB6VariantMethods.DateAdd6("d", 1, vt_RaisAfast(iAux).DtFimAfa)
                    ' Dates are compared as "yyyy/mm/dd" strings, so text order matches date
                    ' order.
                    If VB6Methods.Format6(RdoAfast.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) = VB6Methods.Format6(dtProxDiaAfa, "yyyy/mm/dd", 0, 0) And Trim(RdoAfast.Fields("hafCodAfastRais").Value) = Trim(vt_RaisAfast(iAux).MotvoAfa) Then
                        If IsDBNull(RdoAfast.Fields("hafDataRetorno").Value) Then
                            vt_RaisAfast(iAux).DtFimAfa = pDtFimAfa
                        Else
                            If VB6Methods.Format6(RdoAfast.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                                vt_RaisAfast(iAux).DtFimAfa = pDtFimAfa
                            Else
                                vt_RaisAfast(iAux).DtFimAfa = RdoAfast.Fields("hafDataRetorno").Value
                            End If
                        End If
                        ' A merged row only stretches the existing end date, and no new entry is
                        ' added.
                        GoTo ProxReg
                    End If
                End If
                iAux = iAux + 1
                ' The array grows by one entry for each absence that is not merged. Index 0 is
                ' never filled.
                ReDim Preserve vt_RaisAfast(iAux)
                ' A start before the window is clipped to pDtIniAfa.
                If VB6Methods.Format6(RdoAfast.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(pDtIniAfa, "yyyy/mm/dd", 0, 0) Then
                    vt_RaisAfast(iAux).DtIniAfa = pDtIniAfa
                Else
                    vt_RaisAfast(iAux).DtIniAfa = RdoAfast.Fields("hafDataInicioAfast").Value
                End If
                ' An absence with no return date, or one returning after the window, is cut off at
                ' pDtFimAfa.
                If IsDBNull(RdoAfast.Fields("hafDataRetorno").Value) Then
                    vt_RaisAfast(iAux).DtFimAfa = pDtFimAfa
                Else
                    If VB6Methods.Format6(RdoAfast.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                        vt_RaisAfast(iAux).DtFimAfa = pDtFimAfa
                    Else
                        vt_RaisAfast(iAux).DtFimAfa = RdoAfast.Fields("hafDataRetorno").Value
                    End If
                End If
                vt_RaisAfast(iAux).MotvoAfa = RdoAfast.Fields("hafCodAfastRais").Value
                vt_RaisAfast(iAux).QtDiaAfa = 0
ProxReg:
                RdoAfast.MoveNext()
            Loop

            For iAux = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
                ' The count includes both ends. 01/03 to 10/03 gives a DateDiff of 9, plus 1, so
                ' 10 days.
                vt_RaisAfast(iAux).QtDiaAfa = VB6VariantMethods.DateDiff6("d", vt_RaisAfast(iAux).DtIniAfa, vt_RaisAfast(iAux).DtFimAfa, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                iTotDiasAfast += vt_RaisAfast(iAux).QtDiaAfa
                vt_RaisAfast(iAux).SituaAfa = ""
            Next
            fGetAfast = True
        End If

SaiFuncao:
        If Not RdoAfast Is Nothing Then RdoAfast.Close()
        RdoAfast = Nothing
        SqlLoc = ""
        Exit Function
TrataErro:
        fGetAfast = False
        Resume SaiFuncao
    End Function

    'Retornar as Datas Final e Inicial para o Calculo da Rais
    '--------------------------------------------------------
    Private Function fGetDtDeslg() As Short
        ' Looks at the termination date first. If there is none, if it falls after DtFinal, or if
        ' ratOrigem is "H", it looks for the latest CS/FS/IS/TS movement at this company and
        ' branch instead. If nothing applies, it records no exit.
        Dim Resp As Short
        Dim RsMov As ADODB.Recordset = Nothing

        On Error GoTo TrataErro

        If IsDBNull(dsetrat.Fields("pffDtRescisao").Value) Then
            'A inf data do recordset, mas está em branco
        ElseIf VB6Methods.Format6(dsetrat.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) <= VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then  'Desligou no período
            If dsetrat.Fields("ratOrigem").Value = "H" Then
                'Saiu por tranferencia
            Else
                ultMes = Month(dsetrat.Fields("pffDtRescisao").Value)
                If Not IsDBNull(dsetrat.Fields("pffRAISCausaResc").Value) Then
                    ' The termination cause is looked up in RACAURES. A missing or unknown code
                    ' becomes "00".
                    vrCodRAIS = fGetCodRAIS("RACAURES", dsetrat.Fields("pffRAISCausaResc").Value)
                    If Trim(vrCodRAIS) = "" Then
                        oRais.CausaDeslig = "00"
                    Else
                        oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
                    End If
                Else
                    oRais.CausaDeslig = "00"
                End If
                ' DtDeslig is day and month (DDMM). For example, 05/11 gives "0511".
                oRais.DtDeslig = VB6Methods.Format6(Day(dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0) & VB6Methods.Format6(Month(dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0)
                dtSaida = dsetrat.Fields("pffDtRescisao").Value
                fGetDtDeslg = 0
                ' Leaves early, so the movement query below does not run for a real termination.
                GoTo SaiFuncao
            End If
        End If

        'Onde ele está e está vai continuar
        '-------------------------------------
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Sql = Sql & " AND hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND hmvDataMovimentacao >=" & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
        ' Sorted newest first, so the first row is the latest movement in the period.
        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"

        RsMov = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        ' Movements are ignored when ratOrigem is "C", which leads to the no-exit values.
        If Not RsMov.EOF And dsetrat.Fields("ratOrigem").Value <> "C" Then

            If Not IsDBNull(RsMov.Fields("hmvCodMovimRAIS").Value) Then
                ' Movement codes come from MOVRAIS, and an unknown code again becomes "00".
                vrCodRAIS = fGetCodRAIS("MOVRAIS", RsMov.Fields("hmvCodMovimRAIS").Value)
                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
                End If
            Else
                oRais.CausaDeslig = "00"
            End If
            oRais.DtDeslig = VB6Methods.Format6(Day(RsMov.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & VB6Methods.Format6(Month(RsMov.Fields("hmvDataMovimentacao").Value), "00", 0, 0)
            ultMes = Month(RsMov.Fields("hmvDataMovimentacao").Value)
            dtSaida = RsMov.Fields("hmvDataMovimentacao").Value
        Else
            ' No exit found: the employee stays through December, and dtSaida is the period end.
            oRais.CausaDeslig = "00"
            oRais.DtDeslig = "0000"
            ultMes = 12
            dtSaida = DtFinal
        End If
        fGetDtDeslg = 0

SaiFuncao:
        If Not RsMov Is Nothing Then RsMov.Close()
        RsMov = Nothing
        Sql = ""
        Exit Function

TrataErro:
        ' The error text includes the person code and external registration, so the failing
        ' employee can be found.
        Resp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case Resp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetDtDeslg = -1
        ' Unlike fGeraReg9, the failure path goes through SaiFuncao, so the recordset is still
        ' closed.
        Resume SaiFuncao
    End Function
End Class
