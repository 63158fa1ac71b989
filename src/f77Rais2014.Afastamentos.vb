' Helpers of the RAIS generation form that work mostly through shared form state rather than
' return values. fGetDtDeslg reads the current row of dsetrat and fills oRais.CausaDeslig,
' oRais.DtDeslig, ultMes and dtSaida, mapping internal cause codes to RAIS codes through
' fGetCodRAIS and its lookup tables. fGetAfast rebuilds vt_RaisAfast and iTotDiasAfast for one
' person and period. fGeraReg9 writes the closing type-9 record from the running counters and then
' resets them, so it only reports what was counted before it runs. fFmtVlr7x2 turns an amount into
' a nine-digit field with no decimal separator.
Imports VBLibrary
Imports CR77Lib
Imports CR77LibLogin

Partial Friend Class f77Rais2014
	Inherits VBLibrary.VB6Form
	
    '*
    '*------------------------------------------------------------------------------------------
    '* Funçao: fFmtVlr7x2
    '*         Formata um valor numerico com 9 dígitos (sendo duas casas decimais)
    '*------------------------------------------------------------------------------------------
    '*
    Private Function fFmtVlr7x2(ByVal pValor As Object) As String
        ' Any error yields the all-zero field, the same result as a zero amount.
        On Error GoTo Erro_Funcao
        Dim vRet As Double
        vRet = oLib.CR_fFormataValor(pValor)
        If vRet = 0 Then
            fFmtVlr7x2 = "000000000"
        Else
            ' Both halves come from the same ten-character mask, the left seven being the integer
            ' digits and the right two the cents, so the separator is dropped: 1234.5 gives
            ' 0001234.50 and then 000123450.
            fFmtVlr7x2 = Strings.Left(VB6Methods.Format6(vRet, "0000000.00", 0, 0), 7) & Strings.Right(VB6Methods.Format6(vRet, "0000000.00", 0, 0), 2)
        End If
        Exit Function
Erro_Funcao:
        fFmtVlr7x2 = "000000000"
    End Function
    '*
    '*------------------------------------------------------------------------------------------
    '* Funçao: fGeraReg9
    '*         Gera Registro Tipo 9 (Disquete)
    '*------------------------------------------------------------------------------------------
    '*
    Private Function fGeraReg9() As Short
        On Error GoTo Erro_Funcao

        ' The trailer counts as a record itself, so the disk record counter and the sequence
        ' number both advance before it is numbered.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1
        Reg9.Rais09NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000", 0, 0)
        Reg9.Rais09Cgc.Value = InscrFilial
        Reg9.Rais09Prefixo.Value = VB6Methods.Format6(iNroPrefixo, "00", 0, 0)
        Reg9.Rais09Tipo.Value = "9"
        Reg9.Rais09TotRegTp1.Value = VB6Methods.Format6(vr_Tp1_Tot, "000000", 0, 0)
        Reg9.Rais09TotRegTp2.Value = VB6Methods.Format6(vr_Tp2_Tot, "000000", 0, 0)

        ' The concatenation below follows the record's field order; widths come from the format
        ' masks and the fixed 515-space filler.
        Reg9.Rais09Fill01.Value = Space(515)
        Reg9.Rais09UltPos.Value = "1" ' Identifica última posição do disquete no mainframe

        Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09UltPos.Value
        '
        ' Grava Reg-9
        RsFun = fGravaRAIS(9)
        ' On a write failure the function returns before the reset, so the counters keep their
        ' values, including the increments made above.
        If RsFun = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If
        ' Counters are reset only after a successful write, so the next block of records starts
        ' its sequence and totals from zero.
        UltTipo = 9
        vrNrSeq = 0
        vr_Tp1_Tot = 0
        vr_Tp2_Tot = 0
        vrRegDisq = 0
        fGeraReg9 = 0
        Exit Function
Erro_Funcao:
        ' Retry re-runs the failing statement and Ignore continues with the next one; any other
        ' answer makes the function report -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Reg-9")
            Case vbRetry : Resume
            Case vbIgnore : Resume Next
        End Select
        fGeraReg9 = -1
    End Function
    '*
    '*------------------------------------------------------------------------------------------
    '* Funçao: fGetCodRAIS
    '*         Retorna o Codigo Referente a tabela RAIS
    '*------------------------------------------------------------------------------------------
    '*
    Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String
        Dim rsRAIS As ADODB.Recordset
        Dim vSql As String = ""
        On Error GoTo Erro_Funcao

        ' The table name is used as given, while quotes in the code value are doubled for the SQL
        ' literal.
        vSql = "SELECT * FROM " & pAssunto & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"
        rsRAIS = HSIS.BDConexao.Execute(vSql)

        ' Only the first matching row is used; no match gives an empty string, which fGetDtDeslg
        ' turns into "00".
        If rsRAIS.EOF() Then
            fGetCodRAIS = ""

        Else
            fGetCodRAIS = Trim(rsRAIS.Fields("cadCodRAIS").Value)

        End If

Fim_Funcao:
        If Not rsRAIS Is Nothing Then rsRAIS.Close()
        rsRAIS = Nothing
        vSql = ""
        Exit Function
' Errors also return an empty string, and Resume Fim_Funcao still runs the recordset cleanup.
Erro_Funcao:
        fGetCodRAIS = ""
        Resume Fim_Funcao
    End Function
    '*
    '*------------------------------------------------------------------------------------------
    '* Funçao: fGetAfast
    '*         Carrega os Afastamentos do Empregado no Periodo
    '*------------------------------------------------------------------------------------------
    '*
    Private Function fGetAfast(ByVal PCodPessoa As Integer, ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean
        Dim rsAfast As ADODB.Recordset
        Dim vSql As String = ""
        Dim ix As Short
        Dim vDtInicio As Object = Nothing

        On Error GoTo Erro_Funcao
        fGetAfast = False
        ' The total is cleared before the query, so a person with no qualifying absence ends with
        ' zero days while vt_RaisAfast keeps whatever it held before; only the return value tells
        ' the two cases apart.
        iTotDiasAfast = 0

        ' Selects absences of types flagged as affecting RAIS that overlap the period: started on
        ' or before its end and either still open or returned on or after its start, oldest first
        ' so merging below only needs the previous entry.
        vSql = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
        vSql = vSql & " WHERE hafTipoAfastamento=tafTipoAfastamento"
        vSql = vSql & " AND tafAfetaRais=1"
        vSql = vSql & " AND hafCodPessoa=" & PCodPessoa
        vSql = vSql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDtFimAfa, HSIS.BDClasse)
        vSql = vSql & " AND (hafDataRetorno is Null or hafDataRetorno >=" & oLib.CR_FormatData(pDtIniAfa, HSIS.BDClasse) & ")"
        vSql = vSql & " ORDER BY hafDataInicioAfast ASC"

        rsAfast = HSIS.BDConexao.Execute(vSql)
        If rsAfast.EOF() Then
            '* Não ha registro de Afastamento
            fGetAfast = False
            GoTo Fim_Funcao
        End If

        ' Entries are stored from index 1; index 0 is never filled.
        ix = 0
        Do While Not rsAfast.EOF
            If ix > 0 Then
                '* Trata a Geração Dois ou mais registros
                vDtInicio = VB6VariantMethods.DateAdd6("d", 1, vt_RaisAfast(ix).DtFimAfa)
                If VB6Methods.Format6(rsAfast.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) = VB6Methods.Format6(vDtInicio, "yyyy/mm/dd", 0, 0) And Trim(rsAfast.Fields("hafCodAfastRais").Value) = Trim(vt_RaisAfast(ix).MotvoAfa) Then
                    If IsDBNull(rsAfast.Fields("hafDataRetorno").Value) Then
                        '* Ainda se encontra Afastado
                        vt_RaisAfast(ix).DtFimAfa = pDtFimAfa
                    Else
                        ' Dates are compared as yyyy/mm/dd strings, whose text order matches
                        ' calendar order; a return on or after the period end is clamped to the
                        ' period end.
                        If VB6Methods.Format6(rsAfast.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                            '* Não ha afastamento depois da primeira geração
                            vt_RaisAfast(ix).DtFimAfa = pDtFimAfa
                        Else
                            vt_RaisAfast(ix).DtFimAfa = rsAfast.Fields("hafDataRetorno").Value
                        End If
                    End If
                    GoTo Proximo
                End If
            End If

            ix = ix + 1
            ' ReDim Preserve also cuts off entries left from an earlier call beyond this index.
            ReDim Preserve vt_RaisAfast(ix)
            ' A start before the period is clamped to the period start, so only days inside the
            ' period are counted.
            If VB6Methods.Format6(rsAfast.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(pDtIniAfa, "yyyy/mm/dd", 0, 0) Then
                vt_RaisAfast(ix).DtIniAfa = pDtIniAfa
            Else
                vt_RaisAfast(ix).DtIniAfa = rsAfast.Fields("hafDataInicioAfast").Value
            End If
            If IsDBNull(rsAfast.Fields("hafDataRetorno").Value) Then
                '* Ainda se encontra Afastado
                vt_RaisAfast(ix).DtFimAfa = pDtFimAfa
            Else
                If VB6Methods.Format6(rsAfast.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= VB6Methods.Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                    '* Não ha afastamento depois da primeira geração
                    vt_RaisAfast(ix).DtFimAfa = pDtFimAfa
                Else
                    vt_RaisAfast(ix).DtFimAfa = rsAfast.Fields("hafDataRetorno").Value
                End If
            End If
            vt_RaisAfast(ix).MotvoAfa = rsAfast.Fields("hafCodAfastRais").Value
            vt_RaisAfast(ix).QtDiaAfa = 0
Proximo:
            rsAfast.MoveNext()
        Loop
        '* Troca dias de afastamento
        For ix = 1 To VB6ArrayMethods.UBound6(vt_RaisAfast, 1)
            ' Counts both ends inclusively: 10/03 to 19/03 gives DateDiff 9, plus 1, so 10 days.
            vt_RaisAfast(ix).QtDiaAfa = VB6VariantMethods.DateDiff6("d", vt_RaisAfast(ix).DtIniAfa, vt_RaisAfast(ix).DtFimAfa, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
            iTotDiasAfast = iTotDiasAfast + vt_RaisAfast(ix).QtDiaAfa
            vt_RaisAfast(ix).SituaAfa = ""
        Next
        fGetAfast = True
Fim_Funcao:
        If Not rsAfast Is Nothing Then rsAfast.Close()
        rsAfast = Nothing
        vSql = ""
        Exit Function
Erro_Funcao:
        fGetAfast = False
        Resume Fim_Funcao
    End Function
    '*
    '*------------------------------------------------------------------------------------------
    '* Funçao: fGetDtDeslg
    '*         Obtem a Data de Deslicamento do Empregado e o Motivo
    '*------------------------------------------------------------------------------------------
    '*
    Private Function fGetDtDeslg() As Short
        Dim rsSaida As ADODB.Recordset, rsMov As ADODB.Recordset
        Dim dtRescisao As Object

        'Rescisao Simulada
        On Error GoTo Erro_Funcao
        ' Concatenating with an empty string turns the field into text so IsDate6 can test it.
        dtRescisao = "" & dsetrat.Fields("pffDtRescisao").Value
        Sql = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        rsSaida = HSIS.BDConexao.Execute(Sql)
        If Not rsSaida.EOF() Then
            ' With indemnified notice the exit date is projected by the notice days, counting the
            ' rescission day itself: 10/11 with 30 days gives 09/12. A projected date past DtFinal
            ' is blanked, so the movement history is used instead.
            If rsSaida.Fields("rscAvisoIndenizado").Value = 1 And VB6Methods.IsDate6(dtRescisao) Then
                dtRescisao = VB6VariantMethods.DateAdd6("d", rsSaida.Fields("rscNroDiasAviso").Value - 1, dtRescisao)
                If VB6VariantMethods.DateDiff6("d", dtRescisao, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                    dtRescisao = ""
                End If
            End If
        End If
        ' Falls back to the movement history when there is no valid simulated date, when it lies
        ' after DtFinal, or when the origin is H.
        If Not VB6Methods.IsDate6(dtRescisao) Then
            GoTo BuscaFicha
        End If
        If VB6Methods.Format6(dtRescisao, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
            '* A Data de Desligameno Maior que data final
            GoTo BuscaFicha
        End If
        If dsetrat.Fields("ratOrigem").Value = "H" Then
            GoTo BuscaFicha
        End If
        ' This path and BuscaFicha both set ultMes, dtSaida and both oRais fields, so every
        ' successful run leaves all four filled.
        ultMes = Month(dtRescisao)
        If Not IsDBNull(dsetrat.Fields("pffRAISCausaResc").Value) Then
            vrCodRAIS = fGetCodRAIS("RACAURES", CStr(dsetrat.Fields("pffRAISCausaResc").Value))
            ' An unmapped cause becomes "00", the same value used when the field is null.
            If Trim(vrCodRAIS) = "" Then
                oRais.CausaDeslig = "00"
            Else
                oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
            End If
        Else
            oRais.CausaDeslig = "00"
        End If
        ' DtDeslig holds day and month only, as ddmm: 05/09 becomes 0509.
        oRais.DtDeslig = VB6Methods.Format6(Day(dtRescisao), "00", 0, 0) & VB6Methods.Format6(Month(dtRescisao), "00", 0, 0)

        dtSaida = dtRescisao
        fGetDtDeslg = 0
        GoTo Fim_Funcao
BuscaFicha:
        ' Looks for exit-type movements (CS, FS, IS, TS) of this person, company and branch inside
        ' the period, latest first, so only the most recent one is used.
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
        rsMov = HSIS.BDConexao.Execute(Sql)
        ' Origin C ignores any movement found and is reported as not terminated.
        If Not rsMov.EOF() And dsetrat.Fields("ratOrigem").Value <> "C" Then
            If Not IsDBNull(rsMov.Fields("hmvCodMovimRAIS").Value) Then
                vrCodRAIS = fGetCodRAIS("MOVRAIS", CStr(rsMov.Fields("hmvCodMovimRAIS").Value))
                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = VB6Methods.Format6(vrCodRAIS, "00", 0, 0)
                End If
            Else
                oRais.CausaDeslig = "00"
            End If

            oRais.DtDeslig = VB6Methods.Format6(Day(CDate(rsMov.Fields("hmvDataMovimentacao").Value)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(rsMov.Fields("hmvDataMovimentacao").Value)), "00", 0, 0)
            ultMes = Month(CDate(rsMov.Fields("hmvDataMovimentacao").Value))
            dtSaida = rsMov.Fields("hmvDataMovimentacao").Value
        Else
            ' No termination: cause 00, date 0000, and the employee counts as active up to DtFinal
            ' with December as the last month.
            oRais.CausaDeslig = "00"
            oRais.DtDeslig = "0000"
            ultMes = 12
            dtSaida = DtFinal
        End If

        fGetDtDeslg = 0

Fim_Funcao:
        ' Either recordset may be Nothing depending on the path taken, hence the checks before
        ' closing.
        If Not rsMov Is Nothing Then rsMov.Close()
        rsMov = Nothing
        If Not rsSaida Is Nothing Then rsSaida.Close()
        rsSaida = Nothing
        Sql = ""
        Exit Function
Erro_Funcao:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
            Case vbRetry : Resume
            Case vbIgnore : Resume Next
        End Select

        ' Any answer other than Retry or Ignore reports -1 and still closes the recordsets.
        fGetDtDeslg = -1
        Resume Fim_Funcao
        Resume
    End Function
End Class
