' Builds parts of a fixed-width RAIS export for the form: 9-digit money fields, the type-9 closing
' record, RAIS code lookups, a person's leave periods within a date window, and the departure date
' and cause. The methods share form-level state rather than passing results back. fGeraReg9 reads
' and then resets the counters vrNrSeq, vrRegDisq, vr_Tp1_Tot and vr_Tp2_Tot. fGetAfast fills
' vt_RaisAfast and iTotDiasAfast. fGetDtDeslg reads the current dsetrat row, uses fGetCodRAIS to
' translate cause codes, and sets oRais.CausaDeslig, oRais.DtDeslig, ultMes and dtSaida.
Option Strict Off
Option Explicit On

Imports System.Data.ODBC
Imports ADODB
Imports VBLibrary.VB6Methods

Partial Friend Class f77Rais2015
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 7 integer digits followed by 2 decimal digits with no separator; for example 1234.5
    ''' formats as "0001234.50", and Left 7 "0001234" plus Right 2 "50" gives "000123450". Zero, or
    ''' any error, gives nine zeros.
    ''' </summary>
    Private Function fFmtVlr7x2(ByVal pValor As Object) As String
        On Error GoTo Erro

        Dim dVlr As Double
        dVlr = oLib.CR_fFormataValor(pValor)
        If dVlr = 0 Then
            fFmtVlr7x2 = "000000000"
            Exit Function
        End If

        fFmtVlr7x2 = Strings.Left(Format6(dVlr, "0000000.00", 0, 0), 7) & Strings.Right(Format6(dVlr, "0000000.00", 0, 0), 2)
        Exit Function
Erro:
        fFmtVlr7x2 = "000000000"

    End Function

    ''' <summary>
    ''' Writes the closing type-9 record of a block. Returns 0 on success, and -1 when the write
    ''' fails or an error is not retried or skipped.
    ''' </summary>
    Private Function fGeraReg9() As Short
        On Error GoTo Erro

        Dim vResp As Short
        ' The trailer counts as a record itself, so it takes the next sequence number.
        vrRegDisq = vrRegDisq + 1
        vrNrSeq = vrNrSeq + 1
        Reg9.Rais09NumSeq.Value = Format6(vrNrSeq, "000000", 0, 0)
        Reg9.Rais09Cgc.Value = InscrFilial
        Reg9.Rais09Prefixo.Value = Format6(iNroPrefixo, "00", 0, 0)
        Reg9.Rais09Tipo.Value = "9"
        Reg9.Rais09TotRegTp1.Value = Format6(vr_Tp1_Tot, "000000", 0, 0)
        Reg9.Rais09TotRegTp2.Value = Format6(vr_Tp2_Tot, "000000", 0, 0)
        Reg9.Rais09Fill01.Value = Space(515)
        Reg9.Rais09UltPos.Value = "1"


        ' The concatenation order defines the record layout, so fields must stay in this order.
        Reg9Tx = Reg9.Rais09NumSeq.Value & Reg9.Rais09Cgc.Value & Reg9.Rais09Prefixo.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09Tipo.Value & Reg9.Rais09TotRegTp1.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09TotRegTp2.Value & Reg9.Rais09Fill01.Value
        Reg9Tx = Reg9Tx & Reg9.Rais09UltPos.Value

        RsFun = fGravaRAIS(9)

        ' On a failed write the counters are left unreset, because the function exits before the
        ' reset below.
        If RsFun = -1 Then
            fGeraReg9 = -1
            Exit Function
        End If

        UltTipo = 9
        ' Resetting the counters after a successful write makes the next block start its sequence
        ' from 1 with zero totals.
        vrNrSeq = 0
        vr_Tp1_Tot = 0
        vr_Tp2_Tot = 0
        vrRegDisq = 0
        fGeraReg9 = 0
        Exit Function

Erro:
        ' A CR_TrataErros result of 4 retries the failing line and 5 skips it; any other value
        ' falls through to return -1.
        vResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-9")
        Select Case vResp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraReg9 = -1
    End Function

    ''' <summary>
    ''' pAssunto is inserted into the SQL as a table name, while single quotes in the code value are
    ''' doubled. Returns the trimmed cadCodRAIS of the first matching row, or "" when no row matches
    ''' or an error occurs.
    ''' </summary>
    Private Function fGetCodRAIS(ByRef pAssunto As String, ByVal pCodAssunto As String) As String

        Dim rsCodRAIS As ADODB.Recordset
        Dim Sql As String = ""
        Dim sCodRAIS As String

        On Error GoTo Erro

        Sql = "SELECT * FROM " & pAssunto & " WHERE cadCodDetAssunto='" & Replace(pCodAssunto, "'", "''") & "'"
        rsCodRAIS = HSIS.BDConexao.Execute(Sql)
        If rsCodRAIS.EOF Then
            sCodRAIS = ""
        Else
            sCodRAIS = Trim(rsCodRAIS.Fields("cadCodRAIS").Value)
        End If

terminar:
        ' The error path also reaches this point through Resume terminar, so the recordset may be
        ' Nothing here.
        If Not rsCodRAIS Is Nothing Then
            rsCodRAIS.Close()
        End If
        rsCodRAIS = Nothing
        Sql = ""
        fGetCodRAIS = sCodRAIS
        Exit Function

Erro:
        sCodRAIS = ""
        Resume terminar

    End Function

    ''' <summary>
    ''' Collects the leave periods whose type has tafAfetaRais=1 and that overlap
    ''' pDtIniAfa..pDtFimAfa, clipped to that window, into vt_RaisAfast starting at index 1. Returns
    ''' True when at least one row was found.
    ''' </summary>
    Private Function fGetAfast(ByVal PCodPessoa As Integer, ByVal pDtIniAfa As Object, ByVal pDtFimAfa As Object) As Boolean
        '---------------------------------------------------------------------------
        Dim Sql As String
        Dim vrRsLoc As ADODB.Recordset
        Dim vContador As Short
        Dim vDtIniPadrao As Object
        '---------------------------------------------------------------------------

        On Error GoTo Erro

        fGetAfast = False
        ' The total is cleared on every call, even when no rows are found.
        iTotDiasAfast = 0

        Sql = "SELECT * FROM HIST_AFASTAMENTO,TIPO_AFASTAMENTO"
        Sql = Sql & " WHERE hafTipoAfastamento=tafTipoAfastamento"
        Sql = Sql & " AND tafAfetaRais=1"
        Sql = Sql & " AND hafCodPessoa=" & PCodPessoa & ""

        ' Overlap test: the leave starts on or before the window end, and either has no return
        ' date or returns on or after the window start.
        Sql = Sql & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDtFimAfa, HSIS.BDClasse)
        Sql = Sql & " AND (hafDataRetorno is Null or hafDataRetorno >=" & oLib.CR_FormatData(pDtIniAfa, HSIS.BDClasse) & ")"

        Sql = Sql & " ORDER BY hafDataInicioAfast ASC"

        vrRsLoc = HSIS.BDConexao.Execute(Sql)


        If vrRsLoc.EOF Then
            fGetAfast = False
        Else
            vContador = 0
            While Not vrRsLoc.EOF

                ' A row that starts exactly one day after the previous kept period ends, and has
                ' the same RAIS reason, extends that period instead of adding a new one. For
                ' example, a period ending 2015-03-10 is extended by a row starting 2015-03-11.
                If vContador > 0 Then

                    vDtIniPadrao = DateAdd("d", 1, vt_RaisAfast(vContador).DtFimAfa)

                    ' Dates are compared as yyyy/mm/dd strings, which sort in date order.
                    If Format6(vrRsLoc.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) = Format6(vDtIniPadrao, "yyyy/mm/dd", 0, 0) And Trim(vrRsLoc.Fields("hafCodAfastRais").Value) = Trim(vt_RaisAfast(vContador).MotvoAfa) Then
                        If IsDBNull(vrRsLoc.Fields("hafDataRetorno").Value) Then
                            vt_RaisAfast(vContador).DtFimAfa = pDtFimAfa
                            GoTo Prox
                        End If

                        If Format6(vrRsLoc.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                            vt_RaisAfast(vContador).DtFimAfa = pDtFimAfa
                            GoTo Prox
                        Else
                            vt_RaisAfast(vContador).DtFimAfa = vrRsLoc.Fields("hafDataRetorno").Value
                            GoTo Prox
                        End If
                    End If

                End If

                vContador = vContador + 1
                ' The array grows by one slot for each new period, and Preserve keeps the earlier
                ' entries.
                ReDim Preserve vt_RaisAfast(vContador)

                ' A leave that began before the window is clipped to start at pDtIniAfa, and an
                ' open or later return date is clipped to pDtFimAfa.
                If Format6(vrRsLoc.Fields("hafDataInicioAfast").Value, "yyyy/mm/dd", 0, 0) < Format6(pDtIniAfa, "yyyy/mm/dd", 0, 0) Then
                    vt_RaisAfast(vContador).DtIniAfa = pDtIniAfa
                Else
                    vt_RaisAfast(vContador).DtIniAfa = vrRsLoc.Fields("hafDataInicioAfast").Value
                End If

                If IsDBNull(vrRsLoc.Fields("hafDataRetorno").Value) Then
                    vt_RaisAfast(vContador).DtFimAfa = pDtFimAfa
                Else
                    If Format6(vrRsLoc.Fields("hafDataRetorno").Value, "yyyy/mm/dd", 0, 0) >= Format6(pDtFimAfa, "yyyy/mm/dd", 0, 0) Then
                        vt_RaisAfast(vContador).DtFimAfa = pDtFimAfa
                    Else
                        vt_RaisAfast(vContador).DtFimAfa = vrRsLoc.Fields("hafDataRetorno").Value
                    End If
                End If

                vt_RaisAfast(vContador).MotvoAfa = vrRsLoc.Fields("hafCodAfastRais").Value
                vt_RaisAfast(vContador).QtDiaAfa = 0

Prox:
                vrRsLoc.MoveNext()

            End While

            For vContador = 1 To UBound(vt_RaisAfast)
                ' The day count is inclusive: 2015-03-01 to 2015-03-10 gives a DateDiff of 9, plus
                ' 1, which is 10 days.
                vt_RaisAfast(vContador).QtDiaAfa = DateDiff("d", vt_RaisAfast(vContador).DtIniAfa, vt_RaisAfast(vContador).DtFimAfa) + 1
                iTotDiasAfast = iTotDiasAfast + vt_RaisAfast(vContador).QtDiaAfa
                vt_RaisAfast(vContador).SituaAfa = ""
            Next

            fGetAfast = True
        End If
terminar:
        If Not vrRsLoc Is Nothing Then
            vrRsLoc.Close()
        End If
        vrRsLoc = Nothing
        Sql = ""

        Exit Function
Erro:
        fGetAfast = False
        Resume terminar

    End Function

    ''' <summary>
    ''' Sets the departure cause and date for the current dsetrat row. Returns 0 on success and -1
    ''' on an unrecovered error.
    ''' </summary>
    Private Function fGetDtDeslg() As Short

        Dim rsMov As ADODB.Recordset
        Dim sTabela As String
        Dim vResp As Short
        On Error GoTo Erro


        ' The rescission date is used only when it is set, falls on or before DtFinal, and
        ' ratOrigem is not "H"; otherwise the movement history is searched.
        If IsDBNull(dsetrat.Fields("pffDtRescisao").Value) Then
            GoTo Sit_Norm
        End If

        If Format6(dsetrat.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
            GoTo Sit_Norm
        End If

        If dsetrat.Fields("ratOrigem").Value = "H" Then
            GoTo Sit_Norm
        End If

        ultMes = DatePart("m", dsetrat.Fields("pffDtRescisao").Value)
        If Not IsDBNull(dsetrat.Fields("pffRAISCausaResc").Value) Then
            sTabela = "RACAURES"
            vrCodRAIS = fGetCodRAIS(sTabela, dsetrat.Fields("pffRAISCausaResc").Value)

            If Trim(vrCodRAIS) = "" Then
                oRais.CausaDeslig = "00"
            Else
                oRais.CausaDeslig = Format6(vrCodRAIS, "00", 0, 0)
            End If
        Else
            oRais.CausaDeslig = "00"
        End If

        ' DtDeslig is day then month, so 2015-07-05 becomes "0507".
        oRais.DtDeslig = Format6(DatePart("d", dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0) & Format6(DatePart("m", dsetrat.Fields("pffDtRescisao").Value), "00", 0, 0)

        dtSaida = dsetrat.Fields("pffDtRescisao").Value
        fGetDtDeslg = 0
        GoTo terminar

' The fallback looks for CS, FS, IS or TS movements within dtInicio..DtFinal for this person,
' company and filial. It sorts newest first, so the first row is the latest movement.
Sit_Norm:

        Sql = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dsetrat.Fields("ratCodPessoa").Value
        Sql = Sql & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Sql = Sql & " AND hmvDataMovimentacao <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND hmvDataMovimentacao >=" & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql = Sql & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        Sql = Sql & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')"
        Sql = Sql & " ORDER BY hmvDataMovimentacao DESC"
        rsMov = HSIS.BDConexao.Execute(Sql)

        ' When no movement is found, or ratOrigem is "C", the row is treated as having no
        ' departure: cause "00", date "0000", ultMes 12 and dtSaida DtFinal.
        If Not rsMov.EOF And dsetrat.Fields("ratOrigem").Value <> "C" Then

            If Not IsDBNull(rsMov.Fields("hmvCodMovimRAIS").Value) Then
                sTabela = "MOVRAIS"
                vrCodRAIS = fGetCodRAIS(sTabela, rsMov.Fields("hmvCodMovimRAIS").Value)

                If Trim(vrCodRAIS) = "" Then
                    oRais.CausaDeslig = "00"
                Else
                    oRais.CausaDeslig = Format6(vrCodRAIS, "00", 0, 0)
                End If
            Else
                oRais.CausaDeslig = "00"
            End If

            oRais.DtDeslig = Format6(DatePart("d", rsMov.Fields("hmvDataMovimentacao").Value), "00", 0, 0) & Format6(DatePart("m", rsMov.Fields("hmvDataMovimentacao").Value), "00", 0, 0)
            ultMes = DatePart("m", rsMov.Fields("hmvDataMovimentacao").Value)
            dtSaida = rsMov.Fields("hmvDataMovimentacao").Value
        Else
            oRais.CausaDeslig = "00"
            oRais.DtDeslig = "0000"
            ultMes = 12
            dtSaida = DtFinal
        End If

        fGetDtDeslg = 0

terminar:
        If Not rsMov Is Nothing Then
            rsMov.Close()
        End If

        rsMov = Nothing
        Sql = ""

        Exit Function

Erro:
        ' Uses the same retry (4) and skip (5) protocol as fGeraReg9; any other result returns -1
        ' and closes the recordset through terminar.
        vResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Saída Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case vResp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetDtDeslg = -1
        Resume terminar

    End Function

End Class
