' Counts and dates acquisition-period months for a person from the leave history in
' HIST_AFASTAMENTO, read through HSIS.BDConexao. The first two functions take only leaves whose
' type has tafIndEstabilidade = 9 and that overlap pDataI..pDataF. Both split the period into
' month windows anchored on a start day, and a window counts when at least 15 of its days qualify.
' The third function only tests whether a leave of a given type covers one date. The three
' functions share no state, and each reports errors through oErr.CR_TrataErros and closes its
' recordset at Trata_Fim.
Imports VBLibrary

Partial Friend Class o77CRLib

    '-------------------------------------------------------------------------------------------------
    ' FUNÇÃO.....: CR_f77NroAvosPerdSuspContr
    ' DESCRIÇÃO..: Verifica número de avos perdidos em função de suspensão de contrato de trabalho
    ' PARÂMETROS.: pCodPessoa - Código da pessoa
    '              pDataI - Data inicial do período
    '              pDataF - Data final do período
    ' RETORNO....: Número de avos
    '-------------------------------------------------------------------------------------------------
    Public Function CR_f77NroAvosPerdSuspContr(ByVal pCodPessoa As Integer, _
                                               ByVal pDataI As String, _
                                               ByVal pDataF As String) As Short

        Dim SSQL As String = ""
        Dim rs As ADODB.Recordset
        Dim i As Short
        Dim vAvos As Short
        Dim DataAux As Object = Nothing
        Dim DF As Object = Nothing
        Dim DA As Object = Nothing
        Dim DI As Object = Nothing
        Dim DR As Object = Nothing

        On Error GoTo Trata_Erro

        ' Selects leaves that start on or before pDataF and return on or after pDataI, so any
        ' overlap with the period matches, with dates rendered by oLib.CR_FormatData for
        ' HSIS.BDClasse.
        SSQL = "SELECT * FROM HIST_AFASTAMENTO, TIPO_AFASTAMENTO WHERE"
        SSQL = SSQL & " hafCodPessoa=" & pCodPessoa
        SSQL = SSQL & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDataF, HSIS.BDClasse)
        SSQL = SSQL & " AND hafDataRetorno >=" & oLib.CR_FormatData(pDataI, HSIS.BDClasse)
        SSQL = SSQL & " AND hafTipoAfastamento = tafTipoAfastamento"
        SSQL = SSQL & " AND tafIndEstabilidade = 9"
        rs = HSIS.BDConexao.Execute(SSQL)
        ' When no leave matches, the function returns its default 0 because vAvos is assigned to
        ' the result only inside this branch.
        If Not rs.EOF Then

            vAvos = 0
            Do While Not rs.EOF
                ' DI becomes the later of pDataI and the leave start, so days before the period
                ' are never counted.
                If VB6VariantMethods.DateDiff6("d", pDataI, rs.Fields("hafDataInicioAfast").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                    DI = pDataI
                Else
                    DI = rs.Fields("hafDataInicioAfast").Value
                End If
                ' The return date is capped at pDataF, so months of the leave beyond the
                ' period are not counted.
                DR = rs.Fields("hafDataRetorno").Value
                If DateDiff("d", pDataF, DR) > 0 Then DR = pDataF
                DataAux = DI
                ' DF is the start of the month window that holds DI, with windows anchored on
                ' pDataI's day. For example, with pDataI 10/01/2023 and DI 05/03/2023, day 10 > 5,
                ' and one month before DI is 05/02, one calendar month after January, so DF =
                ' 10/02/2023.
                If Day(CDate(pDataI)) <= Day(DI) Then
                    DF = CDate(Day(CDate(pDataI)) & "/" & VB6Methods.Format6(Month(DI), "0#", 0, 0) & "/" & Year(DI)).ToString("dd/MM/yyyy")
                Else
                    DF = DateAdd("m", DateDiff("m", CDate(pDataI), DateAdd("m", -1, DI)), CDate(pDataI)).ToString("dd/MM/yyyy")
                End If
                i = 0
                ' Walks window by window until DataAux passes DR. With pDataI 10/01/2023 and a
                ' leave from 20/03 to 30/05, the windows 20/03–09/04 (21 days), 10/04–09/05 (30)
                ' and 10/05–30/05 (21) each give one avo, for 3.
                Do While Not (DateDiff("d", DataAux, DR) < 0)
                    i = i + 1
                    DA = DateAdd("d", -1, DateAdd("m", 1, DF))
                    If DateDiff("d", DA, DR) < 0 Then DA = DR
                    If i = 1 Then
                        ' In the first window a lost month counts only if the leave starts within
                        ' its first 14 days and then covers at least 15 days up to the window end
                        ' or DR.
                        If CShort(DateDiff("d", DF, DataAux)) < 15 Then
                            If CShort(DateDiff("d", DataAux, DA) + 1) >= 15 Then
                                vAvos = vAvos + 1
                            End If
                        End If
                    Else
                        If CShort(DateDiff("d", DataAux, DA) + 1) >= 15 Then
                            vAvos = vAvos + 1
                        End If
                    End If
                    ' The next window start is computed as pDataI plus whole months instead of DF
                    ' plus one month, so a short month's clamped day (31/01 + 1 month = 28/02)
                    ' does not carry into later windows.
                    DF = DateAdd("m", DateDiff("m", CDate(pDataI), DF) + 1, CDate(pDataI)).ToString("dd/MM/yyyy")
                    DataAux = DF
                Loop
                rs.MoveNext()
            Loop

            CR_f77NroAvosPerdSuspContr = vAvos
        End If

Trata_Fim:
        If Not rs Is Nothing Then rs.Close()
        rs = Nothing
        SSQL = ""
        Exit Function

Trata_Erro:
        ' After reporting, the function returns -1, which callers can tell apart from a zero
        ' count.
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Perda de Avos em Função de Suspensão de Contrato")
        CR_f77NroAvosPerdSuspContr = -1

        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Finds the date on which 12 qualifying months are complete, counted from pDataI, and writes
    ''' it to pDataFimPA. Days of matching leaves don't count toward a month, and the month windows
    ''' restart on the day after a leave ends.
    ''' </summary>
    Public Function CR_f77DeterFimPerAqs(ByVal pCodPessoa As Integer, _
                                         ByVal pDataI As String, _
                                         ByVal pDataF As String, _
                                         ByRef pDataFimPA As String) As Short
        Dim SSQL As String = ""
        Dim rs As ADODB.Recordset
        Dim Ind1 As Short
        Dim Ind2 As Short
        Dim Ind3 As Short
        Dim nInd1 As Integer
        Dim DI As Object = Nothing
        Dim DF As Object = Nothing
        Dim XDATA As Object = Nothing
        Dim DA As Object = Nothing
        Dim NrDeb As Short
        Dim NrMeses As Short
        Dim Fechou As Boolean
        Dim VetorFerias() As TD_AjustPA

        On Error GoTo Trata_Erro

        ' Pre-sizes the day buffer to 21 * 13 * 32 = 8736 slots plus slot 0, all with NrGeral 0,
        ' which marks an empty slot and ends every scan below.
        ReDim VetorFerias(0)
        nInd1 = 0
        For Ind1 = 0 To (20)
            For Ind2 = 0 To 12
                For Ind3 = 0 To 31
                    nInd1 = nInd1 + 1
                    ReDim Preserve VetorFerias(nInd1)
                    VetorFerias(nInd1).NrGeral = 0
                    VetorFerias(nInd1).Ano = 0
                    VetorFerias(nInd1).Mes = 0
                    VetorFerias(nInd1).Dia = 0
                    VetorFerias(nInd1).Data = ""
                    VetorFerias(nInd1).status = 0
                Next Ind3
            Next Ind2
        Next Ind1

        DI = pDataI
        DF = pDataF
        XDATA = DI
        nInd1 = 0
        ' Fills one slot per day from pDataI to pDataF with status 1, in date order, stopping when
        ' the text of XDATA equals the text of DF.
        Do While 1 = 1
            nInd1 = nInd1 + 1
            VetorFerias(nInd1).NrGeral = nInd1
            VetorFerias(nInd1).Ano = Year(XDATA)
            VetorFerias(nInd1).Mes = Month(XDATA)
            VetorFerias(nInd1).Dia = Day(XDATA)
            VetorFerias(nInd1).Data = VB6Methods.Format6(VB6Methods.Format6(Day(XDATA), "0#", 0, 0) & "/" & VB6Methods.Format6(Month(XDATA), "0#", 0, 0) & "/" & Year(XDATA), "dd/mm/yyyy", 0, 0)
            VetorFerias(nInd1).status = 1 'Falta
            If CStr(XDATA) = CStr(DF) Then Exit Do
            XDATA = VB6VariantMethods.DateAdd6("d", 1, XDATA)
        Loop

        '******** Trata as datas de afastamentos com estabilidade  ***********
        SSQL = "SELECT * FROM HIST_AFASTAMENTO, TIPO_AFASTAMENTO WHERE"
        SSQL = SSQL & " hafCodPessoa=" & pCodPessoa
        SSQL = SSQL & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pDataF, HSIS.BDClasse)
        SSQL = SSQL & " AND hafDataRetorno >=" & oLib.CR_FormatData(pDataI, HSIS.BDClasse)
        SSQL = SSQL & " AND hafTipoAfastamento = tafTipoAfastamento"
        SSQL = SSQL & " AND tafIndEstabilidade = 9"
        SSQL = SSQL & " ORDER BY hafDataInicioAfast ASC"
        rs = HSIS.BDConexao.Execute(SSQL)
        ' Every leave is marked, earliest first. Its days past pDataF are appended after the last
        ' filled slot.
        Do While Not rs.EOF
            If VB6VariantMethods.DateDiff6("d", pDataI, rs.Fields("hafDataInicioAfast").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                DI = pDataI
            Else
                DI = rs.Fields("hafDataInicioAfast").Value
            End If
            ' Unlike the avos count, the return date is not capped at pDataF here.
            DF = rs.Fields("hafDataRetorno").Value
            XDATA = DI
            Do While 1 = 1
                nInd1 = 0
                ' Searches linearly from slot 1 for this day's slot, so each leave day costs a
                ' scan over the filled slots.
                Do While 1 = 1
                    nInd1 = nInd1 + 1
                    If VetorFerias(nInd1).NrGeral = 0 Then
                        VetorFerias(nInd1).NrGeral = nInd1
                        VetorFerias(nInd1).Ano = Year(XDATA)
                        VetorFerias(nInd1).Mes = Month(XDATA)
                        VetorFerias(nInd1).Dia = Day(XDATA)
                        VetorFerias(nInd1).Data = VB6Methods.Format6(VB6Methods.Format6(Day(XDATA), "0#", 0, 0) & "/" & VB6Methods.Format6(Month(XDATA), "0#", 0, 0) & "/" & Year(XDATA), "dd/mm/yyyy", 0, 0)
                        VetorFerias(nInd1).status = 2
                        Exit Do
                    Else
                        If CStr(XDATA) = VetorFerias(nInd1).Data Then
                            VetorFerias(nInd1).status = 2
                            Exit Do
                        End If
                    End If
                Loop
                If CStr(XDATA) = CStr(DF) Then Exit Do
                XDATA = VB6VariantMethods.DateAdd6("d", 1, XDATA)
            Loop
            rs.MoveNext()
        Loop

        ' The first window runs from pDataI to one day before the same day next month, e.g.
        ' 10/01/2023 to 09/02/2023.
        DI = pDataI
        DA = VB6VariantMethods.DateAdd6("m", 1, DI)
        DA = VB6VariantMethods.DateAdd6("d", -1, DA)

        nInd1 = 0
        NrDeb = 0
        NrMeses = 0
        Fechou = False
        ' NrDeb counts status 1 days in the current window, and status 2 days add nothing to it.
        Do While 1 = 1
            If VetorFerias(nInd1 + 1).NrGeral = 0 Then Exit Do
            Do While 1 = 1
                nInd1 = nInd1 + 1
                If VetorFerias(nInd1).NrGeral = 0 Then Exit Do
                If VetorFerias(nInd1).status = 1 Then
                    ' Index 0 is never filled, so the first day compares against an empty slot. A
                    ' status 1 day right after a status 2 day means a stability leave has ended.
                    ' When another leave follows, the month windows start again on that day (the
                    ' window cut by the leave is lost). After the last leave the scan stops there,
                    ' and the remaining months are counted from that day below.
                    If VetorFerias(nInd1 - 1).status = 2 AndAlso Array.FindIndex(VetorFerias, nInd1, Function(v) v.status = 2) > 0 Then
                        NrDeb = 1
                        DA = VB6VariantMethods.DateAdd6("d", -1, VB6VariantMethods.DateAdd6("m", 1, VetorFerias(nInd1).Data))
                    ElseIf VetorFerias(nInd1 - 1).status = 2 Then
                        Fechou = True
                        Exit Do
                    Else
                        NrDeb = NrDeb + 1
                    End If
                End If
                ' A window closes at the slot whose date text equals DA, whatever that slot's
                ' status is.
                If VetorFerias(nInd1).Data = CStr(DA) Then Exit Do
            Loop

            If Fechou Then Exit Do
            ' With no leaves, pDataI 01/01/2023 and pDataF 31/12/2023, every window has 28 to 31
            ' days, so the twelfth window closes on 31/12/2023, which becomes pDataFimPA.
            If NrDeb >= 15 Then NrMeses = NrMeses + 1
            NrDeb = 0
            If NrMeses = 12 Then
                pDataFimPA = DA
                Exit Do
            End If
            DI = VB6VariantMethods.DateAdd6("d", 1, DA)
            DA = VB6VariantMethods.DateAdd6("m", 1, DI)
            DA = VB6VariantMethods.DateAdd6("d", -1, DA)
        Loop

        ' Months still missing are counted forward from where the scan stopped, past pDataF if
        ' needed.
        If NrMeses < 12 Then
            If Fechou Then
                ' With Fechou, nInd1 is the first status 1 day after the last leave, so counting
                ' restarts on the return day.
                DI = VetorFerias(nInd1).Data
            Else
                ' Otherwise counting resumes the day after slot nInd1 - 1, which is the last
                ' filled slot when the scan ran into an empty slot.
                DI = VetorFerias(nInd1 - 1).Data
                DI = VB6VariantMethods.DateAdd6("d", 1, DI)
            End If
            DA = VB6VariantMethods.DateAdd6("m", 1, DI)
            DA = VB6VariantMethods.DateAdd6("d", -1, DA)
            XDATA = DI
            NrDeb = 0
            ' Here every day counts, so each window of 28 or more days qualifies. With NrMeses 4
            ' and DI 15/06/2023, eight windows end on 14/02/2024.
            For nInd2 As Integer = 1 To 12 - NrMeses
                Do While 1 = 1
                    NrDeb = NrDeb + 1
                    If XDATA = CStr(DA) Then Exit Do
                    XDATA = VB6VariantMethods.DateAdd6("d", 1, XDATA)
                Loop
                If NrDeb >= 15 Then NrMeses = NrMeses + 1
                NrDeb = 0
                If NrMeses = 12 Then Exit For
                DI = VB6VariantMethods.DateAdd6("d", 1, DA)
                DA = VB6VariantMethods.DateAdd6("m", 1, DI)
                DA = VB6VariantMethods.DateAdd6("d", -1, DA)
                XDATA = DI
            Next nInd2
            pDataFimPA = DA
        End If

Trata_Fim:
        If Not rs Is Nothing Then rs.Close()
        rs = Nothing
        SSQL = ""
        Exit Function

Trata_Erro:
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Determina Fim de Período Aquisitivo")
        ' On success the result is never assigned and stays 0, so only -1 signals failure, and the
        ' date itself comes back through pDataFimPA.
        CR_f77DeterFimPerAqs = -1

        Resume Trata_Fim
        Resume

    End Function

    '-------------------------------------------------------------------------------------------------
    ' FUNÇÃO.....: CR_fSePessTemAfastEstabInf
    ' DESCRIÇÃO..: Verifica se pessoa está afastada ou está em período de estabilidade de trabalho
    ' PARÂMETROS.: pCodPessoa - Código da pessoa
    '              pData - Data a ser pesquisada
    '              pTipoAfastamento - Código do Tipo de afastamento a ser pesquisado
    ' RETORNO....: VERDADEIRO SE ESTABILIDADE/FALSO SE NÂO ESTABILIDADE OU AFASTAMENTO
    '-------------------------------------------------------------------------------------------------
    Public Function CR_fSePessTemAfastEstabInf(ByVal pCodPessoa As Integer, _
                                               ByVal pTipoAfastamento As String, _
                                               ByVal pData As String) As Boolean
        Dim SSQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo Trata_Erro

        ' The result stays False unless a matching row is found.
        CR_fSePessTemAfastEstabInf = False
        SSQL = "SELECT * FROM HIST_AFASTAMENTO WHERE"
        SSQL = SSQL & " hafCodPessoa=" & pCodPessoa
        SSQL = SSQL & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pData, HSIS.BDClasse)
        ' Apostrophes in the type code are doubled so that the value stays inside its SQL string
        ' literal.
        SSQL = SSQL & " AND hafTipoAfastamento = '" & Replace(pTipoAfastamento, "'", "''") & "'"
        ' A leave with no return date is treated as still open, so it covers any pData on or after
        ' its start.
        SSQL = SSQL & " AND (hafDataRetorno >=" & oLib.CR_FormatData(pData, HSIS.BDClasse)
        SSQL = SSQL & " OR hafDataRetorno is Null)"
        SSQL = SSQL & " ORDER BY hafDataInicioAfast DESC"
        rs = HSIS.BDConexao.Execute(SSQL)
        ' Any matching row is enough, so the sort order does not affect the result.
        If Not rs.EOF Then
            CR_fSePessTemAfastEstabInf = True
        End If

Trata_Fim:
        If Not rs Is Nothing Then rs.Close()
        rs = Nothing
        SSQL = ""
        Exit Function

Trata_Erro:
        Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Afastamento/Estabilidade")

        ' Errors are reported and then answered as False, the same answer as when no leave covers
        ' the date.
        CR_fSePessTemAfastEstabInf = False

        Resume Trata_Fim

    End Function

End Class
