' Builds parts of a fixed-width RAIS file for one filial: money values become nine-digit fields,
' the closing type-9 record carries the record totals, RAIS codes are looked up in code tables,
' RAIS-relevant absences are gathered into vt_RaisAfast, and the leaving date and cause are set on
' oRais. The methods share form-level state: the counters vrNrSeq, vr_Tp1_Tot, vr_Tp2_Tot and
' vrRegDisq, the current row dsetrat, and dtSaida and ultMes. fGetDtDeslg relies on fGetCodRAIS
' for its codes. Errors go to oErr.CR_TrataErros, where reply 4 retries the failing line and reply
' 5 skips it.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports System.Math
Imports ADODB
Imports CR77Types.Rotinas
Partial Friend Class f77Rais2015AvPrj
    Inherits VB6Form

    ''' <summary>
    ''' Returns seven integer digits and two decimals with no separator, taken as the left 7 and
    ''' right 2 characters of the mask so the separator character never appears. For example, 1234.5
    ''' becomes "0001234.50", which gives "0001234" &amp; "50" = "000123450". Zero, or any error,
    ''' gives nine zeros.
    ''' </summary>
    Private Function fFmtVlr7x2(ByVal pValor As Object) As String
        On Error GoTo Trata_Erro
        Dim vTempNumeric As Double
        vTempNumeric = Val(oLib.CR_fFormataValor(pValor))
        If vTempNumeric = 0 Then
            fFmtVlr7x2 = "000000000"
        Else
            fFmtVlr7x2 = VB.Left(Format6(vTempNumeric, "0000000.00"), 7) & VB.Right(Format6(vTempNumeric, "0000000.00"), 2)
        End If
        Exit Function
Trata_Erro:
        fFmtVlr7x2 = "000000000"
    End Function

    ''' <summary>
    ''' Writes the closing type-9 record. The record counts itself, so vrNrSeq and vrRegDisq go up
    ''' before it is built. The fields are joined in this order: sequence, Cgc, prefix, type "9",
    ''' the type-1 and type-2 totals, 515 spaces of filler, and "1". The counters are reset only
    ''' after fGravaRAIS succeeds, so the next filial starts from zero. If the write fails, the
    ''' function returns -1 and leaves the counters as they were.
    ''' </summary>
    Private Function fGeraReg9() As Short
        On Error GoTo Trata_Erro
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1
        Reg9.Rais09NumSeq.Value = Format6(vrNrSeq, "000000")
        Reg9.Rais09Cgc.Value = InscrFilial
        Reg9.Rais09Prefixo.Value = Format6(iNroPrefixo, "00")
        Reg9.Rais09Tipo.Value = "9"
        Reg9.Rais09TotRegTp1.Value = Format6(vr_Tp1_Tot, "000000")
        Reg9.Rais09TotRegTp2.Value = Format6(vr_Tp2_Tot, "000000")
        Reg9.Rais09Fill01.Value = Space(515)
        Reg9.Rais09UltPos.Value = "1"
        Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09UltPos.Value
        RsFun = fGravaRAIS(9)
        If RsFun = -1 Then fGeraReg9 = -1 : Exit Function
        UltTipo = 9
        vrNrSeq = 0
        vr_Tp1_Tot = 0
        vr_Tp2_Tot = 0
        vrRegDisq = 0
        fGeraReg9 = 0
        Exit Function
Trata_Erro:
        Dim iResp As Short
        iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-9")
        Select Case iResp
            ' Any other reply falls through to return -1.
            Case 4 : Resume
            Case 5 : Resume Next
            Case Else
        End Select
        fGeraReg9 = -1
    End Function

    ''' <summary>
    ''' pAssunto names the code table and goes into the SQL unquoted. The code value has its
    ''' apostrophes doubled. The result is the trimmed cadCodRAIS of the first matching row, or ""
    ''' if there is no row or any error occurs. Both paths close the recordset at Retorno.
    ''' </summary>
    Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String
        Dim sSql As String = ""
        Dim sCod As String
        Dim recCod As ADODB.Recordset
        On Error GoTo Trata_Erro
        sSql = "SELECT * FROM " & pAssunto & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"
        recCod = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
        If recCod.EOF Then
            sCod = ""
        Else
            sCod = Trim(recCod.Fields("cadCodRAIS").Value)
        End If
Retorno:
        If Not recCod Is Nothing Then recCod.Close()
        recCod = Nothing
        sSql = ""
        fGetCodRAIS = sCod
        Exit Function
Trata_Erro:
        sCod = ""
        Resume Retorno
    End Function

    ''' <summary>
    ''' Selects the person's absences whose type has tafAfetaRais=1 and that overlap the window,
    ''' meaning they start on or before its end and have no return date or return on or after its
    ''' start. Rows come oldest first. Entries are stored from index 1, and each period is clipped
    ''' to the window. When no row matches, vt_RaisAfast is left untouched and the function returns
    ''' False. iTotDiasAfast holds the summed days.
    ''' </summary>
    Private Function fGetAfast(ByVal PCodPessoa As Integer, ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean
        Dim sSql As String = ""
        Dim recAfast As ADODB.Recordset
        Dim iFl As Short
        Dim dtAux As Object = Nothing
        On Error GoTo Trata_Erro
        fGetAfast = False
        iTotDiasAfast = 0
        sSql = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
        sSql = sSql & " WHERE hafTipoAfastamento=tafTipoAfastamento"
        sSql = sSql & " AND tafAfetaRais=1"
        sSql = sSql & " AND hafCodPessoa=" & PCodPessoa
        sSql = sSql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDtFimAfa, CR77LibLogin.HSIS.BDClasse)
        sSql = sSql & " AND (hafDataRetorno is Null or hafDataRetorno >=" & oLib.CR_FormatData(pDtIniAfa, CR77LibLogin.HSIS.BDClasse) & ")"
        sSql = sSql & " ORDER BY hafDataInicioAfast ASC"
        recAfast = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
        If recAfast.EOF Then
            fGetAfast = False
        Else
            iFl = 0
            While Not recAfast.EOF
                ' A row that starts the day after the previous stored end and has the same RAIS
                ' reason extends that entry instead of adding a new one. For example, 1–10 Mar
                ' with reason "10" followed by 11–20 Mar with reason "10" gives a single entry for
                ' 1–20 Mar. The comparison uses the stored end, which may already be clipped.
                If iFl > 0 Then
                    dtAux = DateAdd6("d", 1, vt_RaisAfast(iFl).DtFimAfa)
                    ' Dates are compared as "yyyy/mm/dd" text, so text order matches date order.
                    If Format6(recAfast.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd") = Format6(dtAux, "yyyy/mm/dd") And Trim(recAfast.Fields("hafCodAfastRais").Value) = Trim(vt_RaisAfast(iFl).MotvoAfa) Then
                        If IsDBNull(recAfast.Fields("hafDataRetorno").Value) Then
                            vt_RaisAfast(iFl).DtFimAfa = pDtFimAfa
                        Else
                            If Format6(recAfast.Fields("hafDataRetorno").Value, "yyyy/mm/dd") >= Format6(pDtFimAfa, "yyyy/mm/dd") Then
                                vt_RaisAfast(iFl).DtFimAfa = pDtFimAfa
                            Else
                                vt_RaisAfast(iFl).DtFimAfa = recAfast.Fields("hafDataRetorno").Value
                            End If
                        End If
                        GoTo Prox
                    End If
                End If
                iFl = iFl + 1
                ' ReDim Preserve grows the array one entry per new period. Starting again from
                ' index 1 also cuts off entries left from an earlier person.
                ReDim Preserve vt_RaisAfast(iFl)
                If Format6(recAfast.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd") < Format6(pDtIniAfa, "yyyy/mm/dd") Then
                    vt_RaisAfast(iFl).DtIniAfa = pDtIniAfa
                Else
                    vt_RaisAfast(iFl).DtIniAfa = recAfast.Fields("hafDataInicioAfast").Value
                End If
                If IsDBNull(recAfast.Fields("hafDataRetorno").Value) Then
                    vt_RaisAfast(iFl).DtFimAfa = pDtFimAfa
                Else
                    If Format6(recAfast.Fields("hafDataRetorno").Value, "yyyy/mm/dd") >= Format6(pDtFimAfa, "yyyy/mm/dd") Then
                        vt_RaisAfast(iFl).DtFimAfa = pDtFimAfa
                    Else
                        vt_RaisAfast(iFl).DtFimAfa = recAfast.Fields("hafDataRetorno").Value
                    End If
                End If
                vt_RaisAfast(iFl).MotvoAfa = recAfast.Fields("hafCodAfastRais").Value
                vt_RaisAfast(iFl).QtDiaAfa = 0
Prox:
                recAfast.MoveNext()
            End While

            For iFl = 1 To UBound6(vt_RaisAfast, 1)
                ' Counts both ends of the period: 1 Mar to 20 Mar gives a difference of 19, plus
                ' 1, for 20 days.
                vt_RaisAfast(iFl).QtDiaAfa = CShort(DateDiff6("d", vt_RaisAfast(iFl).DtIniAfa, vt_RaisAfast(iFl).DtFimAfa) + 1)
                iTotDiasAfast = iTotDiasAfast + vt_RaisAfast(iFl).QtDiaAfa
                vt_RaisAfast(iFl).SituaAfa = ""
            Next iFl
            fGetAfast = True
        End If
Retorno:
        If Not recAfast Is Nothing Then recAfast.Close()
        recAfast = Nothing
        sSql = ""
        Exit Function
Trata_Erro:
        fGetAfast = False
        Resume Retorno
    End Function

    ''' <summary>
    ''' Finds the leaving date and cause for the current dsetrat row, filling oRais.CausaDeslig,
    ''' oRais.DtDeslig (ddmm), ultMes and dtSaida. It returns 0 on success and -1 on an unhandled
    ''' error.
    ''' </summary>
    Private Function fGetDtDeslg() As Short
        Dim recDes As ADODB.Recordset
        Dim iFl As Short
        Dim dtAux As Object = Nothing
        On Error GoTo Trata_Erro
        dtAux = "" & dsetrat.Fields("pffDtRescisao").Value
        Sql = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        recDes = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
        If Not recDes.EOF Then
            ' With indemnified notice, the date moves forward by the notice days minus one. For
            ' example, a rescission on 10 Nov with 30 days becomes 9 Dec. If the result falls
            ' after DtFinal, the date is dropped and the movement search below is used.
            If recDes.Fields("rscAvisoIndenizado").Value = 1 And IsDate6(dtAux) Then
                dtAux = DateAdd6("d", recDes.Fields("rscNroDiasAviso").Value - 1, dtAux)
                If DateDiff6("d", dtAux, DtFinal) < 0 Then dtAux = ""
            End If
        End If
        If Not IsDate6(dtAux) Then GoTo Prox1
        If Format6(dtAux, "yyyy/mm/dd") > Format6(DtFinal, "yyyy/mm/dd") Then GoTo Prox1
        ' Rows with origin "H" never use the rescission date.
        If dsetrat.Fields("ratOrigem").Value = "H" Then GoTo Prox1
        ultMes = Month(dtAux)
        If Not IsDBNull(dsetrat.Fields("pffRAISCausaResc").Value) Then
            vrCodRAIS = fGetCodRAIS("RACAURES", dsetrat.Fields("pffRAISCausaResc").Value)
            If Trim(vrCodRAIS) = "" Then
                oRais.CausaDeslig = "00"
            Else
                oRais.CausaDeslig = Format6(vrCodRAIS, "00")
            End If
        Else
            oRais.CausaDeslig = "00"
        End If
        ' For example, 9 Dec becomes "0912".
        oRais.DtDeslig = Format6(Day(dtAux), "00") & Format6(Month(dtAux), "00")
        dtSaida = dtAux
        fGetDtDeslg = 0
        GoTo CheckError
' Fallback: the newest CS, FS, IS or TS movement for this company and filial between dtInicio and
' DtFinal. Rows with origin "C" skip this search.
Prox1:
        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
        ' Closes the rescission recordset before the variable is reused.
        If Not recDes Is Nothing Then recDes.Close()
        recDes = Nothing
        recDes = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
        If Not recDes.EOF And dsetrat.Fields("ratOrigem").Value <> "C" Then
            If Not IsDBNull(recDes.Fields("hmvCodMovimRAIS").Value) Then
                vrCodRAIS = fGetCodRAIS("MOVRAIS", recDes.Fields("hmvCodMovimRAIS").Value)
                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = Format6(vrCodRAIS, "00")
                End If
            Else
                oRais.CausaDeslig = "00"
            End If
            oRais.DtDeslig = Format6(Day(recDes.Fields("hmvDataMovimentacao").Value), "00") & Format6(Month(recDes.Fields("hmvDataMovimentacao").Value), "00")
            ultMes = Month(recDes.Fields("hmvDataMovimentacao").Value)
            dtSaida = recDes.Fields("hmvDataMovimentacao").Value
        Else
            ' With no qualifying movement, the cause is "00", the date is "0000", and the person
            ' counts as present until DtFinal, with ultMes 12.
            oRais.CausaDeslig = "00"
            oRais.DtDeslig = "0000"
            ultMes = 12
            dtSaida = DtFinal
        End If
        fGetDtDeslg = 0
        GoTo CheckError
Trata_Erro:
        Dim iResp As Short
        iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case iResp
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        ' For any reply other than 4 or 5, the function returns -1 and runs the shared cleanup.
        fGetDtDeslg = -1
        Resume Retorno
        Resume
' The success paths and the error path end here, so the recordset is always closed and Sql is
' cleared.
CheckError:
Retorno:
        If Not recDes Is Nothing Then recDes.Close()
        recDes = Nothing
        Sql = ""
    End Function

End Class
