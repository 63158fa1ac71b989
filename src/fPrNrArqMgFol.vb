Imports VBLibrary

Friend Class fPrNrArqMgFol
    Dim oCmDialog As New VBLibrary.VB6CommonDialog
    ''' <summary>
    ''' Holds the selected payroll type codes at indices 1 to CTpFol. sCarregaTpFol grows it to one
    ''' slot per loaded type, and cmdGeraAMFol_Click fills it.
    ''' </summary>
    Dim vtTpFol() As Object
    Dim Sql As String = ""
    Dim Sqln As String = ""
    Dim dset As ADODB.Recordset
    Dim dsethd As ADODB.Recordset
    ''' <summary>
    ''' vrNrSeqH and vrNrSeqD count every header and detail record written in one run. vrRegDisqH
    ''' and vrRegDisqD count only the records in the current output file and are reset each time a
    ''' new file is opened.
    ''' </summary>
    Dim vrNrSeqH As Integer
    Dim vrNrSeqD As Integer
    Dim vrRegDisqH As Integer
    Dim vrRegDisqD As Integer
    ''' <summary>
    ''' File numbers from FreeFile6 for the open header and detail output files. They are reassigned
    ''' each time a file rolls over.
    ''' </summary>
    Dim ArqMagtoH As Short
    Dim ArqMagtoD As Short
    ''' <summary>
    ''' Record buffers whose fields are set one by one and then concatenated into RegPRFlHedx and
    ''' RegPRFlDetx before writing.
    ''' </summary>
    Dim RegPRFlHed As TD_PrNorFlHed = New TD_PrNorFlHed(True)
    Dim RegPRFlHedx As String = ""
    Dim RegPRFlDet As TD_PrNorFlDet = New TD_PrNorFlDet(True)
    Dim RegPRFlDetx As String = ""
    '
    Private Sub chkInclAux_Click() Handles chkInclAux.Click
        If chkInclAux.Value = 1 Then
            txProv.Text = ""
            txDesc.Text = ""
            frRub650.Enabled = False
        Else
            If chkProcRub650.Value = 0 Then
                txProv.Text = ""
                txDesc.Text = ""
                frRub650.Enabled = False
            Else
                frRub650.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors chkInclAux_Click, so the frame state is the same whichever checkbox changes last.
    ''' </summary>
    Private Sub chkProcRub650_Click() Handles chkProcRub650.Click
        If chkProcRub650.Value = 0 Then
            txProv.Text = ""
            txDesc.Text = ""
            frRub650.Enabled = False
        Else
            If chkInclAux.Value = 1 Then
                txProv.Text = ""
                txDesc.Text = ""
                frRub650.Enabled = False
            Else
                frRub650.Enabled = True
            End If
        End If
    End Sub

    Private Sub cmdDesmTodos_Click() Handles cmdDesmTodos.Click
        Dim i As Short

        For i = 0 To lstTpFol.ListCount - 1
            lstTpFol.Selected(i) = False
        Next i
    End Sub


    ''' <summary>
    ''' Builds two fixed-width text files, one header line per payroll header and its detail lines
    ''' per rubric. It first validates the period, the payroll types and the substitute codes, asks
    ''' for both file names and clears the old counters in INSTRNRFOL. It then loads the IRRF and
    ''' INSS incidence tables and queries the headers. For each header it writes the detail lines
    ''' while summing the bases, then writes the header line. Files roll over at fixed record
    ''' counts, and the totals go back to INSTRNRFOL.
    ''' </summary>
    Private Sub cmdGeraAMFol_Click() Handles cmdGeraAMFol.Click
        '
        Dim ArrayOPSColIncidPS() As Short
        Dim ArrayOPSColIncidCC() As Short
        Dim vrArqGrav As Short
        Dim vrCod_Empregado As Double
        ' Emulates a subroutine call made with GoTo. Before jumping to a rollover label, 1
        ' (detail) or 2 (header) is pushed, and Retorna_Cria_Arq pops it to choose the label to
        ' resume at.
        Dim Marcador As New Stack(Of Integer)
        Dim RetMens As Short
        Dim i_tp, CTpFol As Short
        Dim TpFTmp As String = ""
        Dim RetObjt As Short
        Dim sNomArq As String = ""
        Dim sNomArqD As String = ""
        Dim MGeraA, MGeraD As Short
        Dim vrQtdReg As Integer
        Dim vrFator As Single
        Dim vrInterrompe As Short
        Dim nNroSeqH, nNroSeqD As Short
        Dim I As Integer
        ' Sized to 76 and 44, the same record lengths given to FileOpen6 for the header and detail
        ' files. Each record is assigned here before it is printed.
        Dim PrNorFlHedx As New VBLibrary.VB6FixedString(76)
        Dim PrNorFlDetx As New VBLibrary.VB6FixedString(44)
        Dim Letra As String
        Dim vrTpFolhaAnt As String = ""
        Dim vrDataCompet, vrDataCompetAux As Short
        Dim vrBase_IRRF_Det_C425, vrBase_IRRF_Det As Double
        Dim vr650Prov As Boolean
        Dim VMes, vrMes As Short
        Dim vrMes_Pagto_Ant, vrMes_Pagto_Corr, vrAnoMes As Integer
        Dim vrNroEmpregado As String = ""
        Dim vrBase_IRRF_R, vrBase_INSS_R As Double
        Dim LInM As Integer
        '
        On Error GoTo Sai
        '
        If Not VB6Methods.IsDate6(txeDataInicio.Text) Then
            RetMens = oErr.CR_Msg(22, vbInformation, "Crítica")
            txeDataInicio.SetFocus()
            Exit Sub
        End If
        If Not VB6Methods.IsDate6(txeDataFinal.Text) Then
            RetMens = oErr.CR_Msg(22, vbInformation, "Crítica")
            txeDataFinal.SetFocus()
            Exit Sub
        End If
        ' A negative day difference means the final date is before the start date.
        If VB6VariantMethods.DateDiff6("d", txeDataInicio.Text, txeDataFinal.Text, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
            RetMens = oErr.CR_Msg(238, vbCritical, "Crítica")
            txeDataInicio.SetFocus()
            Exit Sub
        End If
        '
        CTpFol = 0
        ' Each selected item is reduced to four characters: the first two characters plus
        ' characters 4 and 5. For example, "01.02 - X" becomes "0102", which matches how
        ' fihTipoFolhaSecund is compared later.
        For i_tp = 0 To lstTpFol.ListCount - 1
            If lstTpFol.Selected(i_tp) Then
                TpFTmp = lstTpFol.List(i_tp)
                TpFTmp = Microsoft.VisualBasic.Left(TpFTmp, 2) + Microsoft.VisualBasic.Mid(TpFTmp, 4, 2)
                CTpFol = CTpFol + 1
                vtTpFol(CTpFol) = TpFTmp
            End If
        Next i_tp
        If CTpFol = 0 Then
            RetMens = oErr.CR_Msg(267, vbCritical, "Crítica")
            Exit Sub
        Else
            ' When every type is selected, RetObjt = 0 and no type filter is added to the header
            ' query. A partial selection (-1) adds an OR list of the chosen codes.
            If CTpFol = lstTpFol.ListCount Then
                RetObjt = 0
            Else
                RetObjt = -1
            End If
        End If
        '
        If chkInclAux.Value = 0 Then
            If chkProcRub650.Value = 1 Then
                If Trim(txProv.Text) = "" Then
                    RetMens = oErr.CR_Msg(48, vbCritical, "Crítica")
                    cmdPlst(0).SetFocus()
                    Exit Sub
                End If
                '
                If Trim(txDesc.Text) = "" Then
                    RetMens = oErr.CR_Msg(48, vbCritical, "Crítica")
                    cmdPlst(1).SetFocus()
                    Exit Sub
                End If
            End If
        End If
        '
        'Criar arquivo de saída do lote...
        MGeraA = False
        '
        'ARQUIVO DE HEADER
        With oCmDialog
            .DialogTitle = "Salva arquivo Mestre de Folha Pagamento como"
            .Filter = "FOLPGHED"
            .FileName = "FOLPGHED"
            .InitDir = ""
            .CancelError = True
            .Action = 2
            VB6Methods.DoEvents6()
            Me.Refresh()
            sNomArq = .FileName
            ' If opMgDest(0) or opMgDest(1) is chosen, a path whose first character is "A" or "B"
            ' is rejected.
            Letra = Microsoft.VisualBasic.Left(sNomArq, 1)
            If (opMgDest(0).Value Or opMgDest(1).Value) Then
                If Letra = "A" Or Letra = "B" Then
                    RetMens = oErr.CR_Msg(279, vbInformation, "Crítica")
                    Exit Sub
                End If
            End If
            If sNomArq = "" Then
                Exit Sub
            End If
            ' With opMgDest(1), ".001" is appended. A rollover later replaces these last three
            ' characters with the next sequence number.
            If opMgDest(1).Value Then
                sNomArq = sNomArq & ".001"
            End If
            nNroSeqH = 1
            ' The header file is opened for output with record length 76, and nNroSeqH counts
            ' header files from 1.
            ArqMagtoH = VB6FileMethods.FreeFile6(0)
            VB6FileMethods.FileOpen6(ArqMagtoH, sNomArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 76)
        End With
        MGeraA = True
        '
        'ARQUIVO DE DETALHE
        MGeraD = False
        '
        With CMDialog1_old
            .DialogTitle = "Salva arquivo Ítens de Folha Pagamento como"
            .Filter = "FOLPGDET"
            .FileName = "FOLPGDET"
            .InitDir = ""
            .CancelError = True
            .Action = 2
            VB6Methods.DoEvents6()
            Me.Refresh()
            sNomArqD = .FileName
            Letra = Microsoft.VisualBasic.Left(sNomArqD, 1)
            If (opMgDest(0).Value Or opMgDest(1).Value) Then
                If Letra = "A" Or Letra = "B" Then
                    RetMens = oErr.CR_Msg(279, vbInformation, "Crítica")
                    If MGeraA = True Then
                        VB6FileMethods.FileClose6(ArqMagtoH)
                    End If
                    Exit Sub
                End If
            End If
            If sNomArqD = "" Then
                Exit Sub
            End If
            If opMgDest(1).Value Then
                sNomArqD = sNomArqD & ".001"
            End If
            nNroSeqD = 1
            ArqMagtoD = VB6FileMethods.FreeFile6(0)
            ' The detail file uses record length 44, and nNroSeqD counts detail files from 1.
            VB6FileMethods.FileOpen6(ArqMagtoD, sNomArqD, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 44)
        End With
        MGeraD = True
        '
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        ' Removes the previous run's counters for this company (types D, H, E and G). They are
        ' inserted again at the end of a successful run.
        Sql = "DELETE FROM INSTRNRFOL" & _
              " WHERE infCodEmpresa = '" & HSIS.CodEmpresa & "'"
        Sql = Sql & " AND (infTipo='D' OR infTipo='H' OR infTipo='E' OR infTipo='G')"
        HSIS.BDConexao.Execute(Sql)

        'RUBRICA INCLUIDA PARA TER A BASE DE CALCULO DO IRRF E INSS.
        Sql = "SELECT * FROM GRUPAMENTO_RUBRICA"
        Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "'"
        Sql = Sql & " AND grrCodGrupo = 5 AND grrCodSubGrupo = 1"
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        i_tp = 0
        ReDim ArrayOPSColIncidPS(0)
        While dset.EOF = False
            i_tp = i_tp + 1
            ReDim Preserve ArrayOPSColIncidPS(0 To i_tp)
            ArrayOPSColIncidPS(i_tp) = dset.Fields("grrCodigoRubrica").Value
            dset.MoveNext()
        End While
        Sql = "SELECT * FROM BASE"
        Sql = Sql & " WHERE basCodEmpresa='" & P_EmpRubrica & "'"
        ' Builds one OR chain. For base codes 10 and 20 it adds " AND (basCodigoRubricaBase = 10
        ' OR basCodigoRubricaBase = 20)". With no base codes, " AND 1 = 0" returns no rows, so
        ' every rubric later gets flag "N".
        For i_tp = 1 To VB6ArrayMethods.UBound6(ArrayOPSColIncidPS, 1)
            If i_tp = 1 Then
                Sql = Sql & " AND (basCodigoRubricaBase = " & ArrayOPSColIncidPS(i_tp)
            Else
                Sql = Sql & " OR basCodigoRubricaBase = " & ArrayOPSColIncidPS(i_tp)
            End If
        Next i_tp
        If VB6ArrayMethods.UBound6(ArrayOPSColIncidPS, 1) > 0 Then
            Sql = Sql & ")"
        Else
            Sql = Sql & " AND 1 = 0"
        End If
        '
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        ' A lookup indexed directly by rubric code (0 to 5000). An empty entry means no IRRF
        ' incidence, and a code above 5000 raises a subscript error that goes to Sai.
        Dim ArrayOPSColIncidPSSN(5000) As String
        While dset.EOF = False
            If dset.Fields("basOperacao").Value = 0 Then
                ArrayOPSColIncidPSSN(dset.Fields("basCodigoRubricaIncid").Value) = "S"
            Else
                ArrayOPSColIncidPSSN(dset.Fields("basCodigoRubricaIncid").Value) = "D"
            End If
            dset.MoveNext()
        End While
        '
        Sql = "SELECT * FROM GRUPAMENTO_RUBRICA"
        Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "'"
        Sql = Sql & " AND grrCodGrupo = 5 AND grrCodSubGrupo = 2"
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        i_tp = 0
        ReDim ArrayOPSColIncidCC(0)
        While dset.EOF = False
            i_tp = i_tp + 1
            ReDim Preserve ArrayOPSColIncidCC(0 To i_tp)
            ArrayOPSColIncidCC(i_tp) = dset.Fields("grrCodigoRubrica").Value
            dset.MoveNext()
        End While
        Sql = "SELECT * FROM BASE"
        Sql = Sql & " WHERE basCodEmpresa='" & P_EmpRubrica & "'"
        For i_tp = 1 To VB6ArrayMethods.UBound6(ArrayOPSColIncidCC, 1)
            If i_tp = 1 Then
                Sql = Sql & " AND (basCodigoRubricaBase = " & ArrayOPSColIncidCC(i_tp)
            Else
                Sql = Sql & " OR basCodigoRubricaBase = " & ArrayOPSColIncidCC(i_tp)
            End If
        Next i_tp
        If VB6ArrayMethods.UBound6(ArrayOPSColIncidCC, 1) > 0 Then
            Sql = Sql & ")"
        Else
            Sql = Sql & " AND 1 = 0"
        End If
        '
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        Dim ArrayOPSColIncidCCSN(5000) As String
        While dset.EOF = False
            i_tp = i_tp + 1
            If dset.Fields("basOperacao").Value = 0 Then
                ArrayOPSColIncidCCSN(dset.Fields("basCodigoRubricaIncid").Value) = "S"
            Else
                ArrayOPSColIncidCCSN(dset.Fields("basCodigoRubricaIncid").Value) = "D"
            End If
            dset.MoveNext()
        End While
        '
        VMes = Year(CDate(txeDataInicio.Text))
        vrMes = Month(CDate(txeDataInicio.Text))
        If opCrIdent(1).Value Then
            vrMes = vrMes - 1
            If vrMes = 0 Then
                vrMes = 12
                VMes = VMes - 1
            End If
            vrMes = vrMes - 1
            If vrMes = 0 Then
                vrMes = 12
                VMes = VMes - 1
            End If
        End If
        ' Joins the year with the two-digit month, so year Y and month 3 give the integer Y*100+3.
        ' This keeps month order the same as numeric order.
        vrMes_Pagto_Ant = CInt(VMes & VB6Methods.Format6(vrMes, "0#", 0, 0))
        VMes = Year(CDate(txeDataFinal.Text))
        vrMes = Month(CDate(txeDataFinal.Text))
        ' The end month moves forward two months in payment-date mode. For example, month 11
        ' becomes month 01 of the next year.
        If opCrIdent(1).Value Then
            vrMes = vrMes + 1
            If vrMes = 13 Then
                vrMes = 1
                VMes = VMes + 1
            End If
            vrMes = vrMes + 1
            If vrMes = 13 Then
                vrMes = 1
                VMes = VMes + 1
            End If
        End If
        vrMes_Pagto_Corr = CInt(VMes & VB6Methods.Format6(vrMes, "0#", 0, 0))
        '
        Sqln = " FROM FICHAFINANC_HEADER"
        Sqln = Sqln & " WHERE fihCodEmpresa = '" & HSIS.CodEmpresa & "'"
        VMes = Year(CDate(txeDataInicio.Text))
        vrMes = Month(CDate(txeDataInicio.Text))
        If opCrIdent(1).Value Then
            vrMes = vrMes - 1
            If vrMes = 0 Then
                vrMes = 12
                VMes = VMes - 1
            End If
            vrMes = vrMes - 1
            If vrMes = 0 Then
                vrMes = 12
                VMes = VMes - 1
            End If
        End If
        vrAnoMes = vrMes_Pagto_Ant
        ' Adds one fihDataCompet term per month from start to end inclusive. When month 13 wraps
        ' to 1 of the next year, yyyy12 is followed by (yyyy+1)01 and the <= test still ends the
        ' loop.
        While vrAnoMes <= vrMes_Pagto_Corr
            If vrAnoMes = vrMes_Pagto_Ant Then
                Sqln = Sqln & " AND (fihDataCompet = " & vrAnoMes
            Else
                Sqln = Sqln & " OR  fihDataCompet = " & vrAnoMes
            End If
            vrMes = vrMes + 1
            If vrMes = 13 Then
                vrMes = 1
                VMes = VMes + 1
            End If
            vrAnoMes = CInt(VMes & VB6Methods.Format6(vrMes, "0#", 0, 0))
        End While
        Sqln = Sqln & ")"
        If RetObjt = -1 Then
            For i_tp = 1 To CTpFol
                If i_tp = 1 Then
                    Sqln = Sqln & " AND (fihTipoFolhaSecund = '" & vtTpFol(i_tp) & "'"
                Else
                    Sqln = Sqln & " OR fihTipoFolhaSecund = '" & vtTpFol(i_tp) & "'"
                End If
            Next i_tp
            If CTpFol > 0 Then
                Sqln = Sqln & ")"
            End If
        End If

        ' opAbrang(1) limits the query to the branch chosen in cbFilial, and its text is inserted
        ' as a number.
        If opAbrang(1).Value Then
            Sqln = Sqln & " AND fihNroFilial = " & cbFilial.Text
        End If

        '************************************************************************
        '*** DEFINIR ENQUADRAMENTO DATA DE VIGÊNCIA (FINAL DE VIGÊNCIA)
        '*** OU DEFINIR ENQUADRAMENTO DATA DE COMPETÊNCIA
        '************************************************************************
        If opCrIdent(0).Value Then
            If opEnqFol(0).Value Then
                Sqln = Sqln & " AND  fihDtInicVigencia BETWEEN " & _
                        oLib.CR_FormatData(txeDataInicio.Text, HSIS.BDClasse)
                Sqln = Sqln & " AND " & _
                       oLib.CR_FormatData(txeDataFinal.Text, HSIS.BDClasse)
            End If
        Else
            Sqln = Sqln & " AND  fihDataPagto BETWEEN " & _
                    oLib.CR_FormatData(txeDataInicio.Text, HSIS.BDClasse)
            Sqln = Sqln & " AND " & _
                   oLib.CR_FormatData(txeDataFinal.Text, HSIS.BDClasse)
        End If

        'obter total de registros a processar
        Sql = "SELECT Count(*) AS C" & Sqln
        dsethd = HSIS.BDConexao.Execute(Sql, , 0)
        vrQtdReg = 0
        If dsethd.EOF = False Then
            ' Prefixing "0" turns a Null count into 0 and leaves a number unchanged, for example
            ' "0" & 5 gives 5.
            vrQtdReg = 0 & dsethd.Fields("c").Value
        End If
        ' With no headers, the method skips to Fim, which closes both files that were opened.
        If vrQtdReg = 0 Then
            RetMens = oErr.CR_Msg(289, vbCritical, "Crítica")
            GoTo Fim
        End If
        ' The percentage per header used by the progress bar. With 400 headers, vrFator = 0.25,
        ' and I*vrFator reaches 100 at the last header.
        vrFator = 100 / vrQtdReg
        I = 0
        '**************************************************************************
        Sql = "SELECT  FICHAFINANC_HEADER.* "
        Sql = Sql & Sqln
        ' Ordering by person and then payment date keeps each person's headers together, which the
        ' person and month resets in the detail loop rely on.
        Sql = Sql & " ORDER BY fihCodPessoa ASC, fihDataPagto ASC"
        dsethd = HSIS.BDConexao.Execute(Sql, , 0)
        RetMens = CR_fSetProgresso("Portaria INSS/DIREP 42/2003...", 2, "Inicializando... ", "", 0)
        vrNrSeqH = 0
        vrNrSeqD = 0
        vrRegDisqH = 0
        vrRegDisqD = 0
        vrInterrompe = 0
        vrDataCompet = Month(CDate(dsethd.Fields("fihDataPagto").Value))
        vrBase_IRRF_Det_C425 = 0
        vrBase_IRRF_Det = 0
        vrBase_IRRF_R = 0
        vrBase_INSS_R = 0
        While dsethd.EOF = False
            ' For each header, the detail rows are fetched through a join on the six key fields,
            ' pinned to the current header's values and joined with RUBRICA for rubTipo.
            Sqln = " FROM FICHAFINANC_HEADER, FICHAFINANC_DETALHE, RUBRICA"
            Sqln = Sqln & " WHERE "
            Sqln = Sqln & " fihCodPessoa = finCodPessoa"
            Sqln = Sqln & " AND fihDataCompet = finDataCompet"
            Sqln = Sqln & " AND fihTipoFolha = finTipoFolha"
            Sqln = Sqln & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
            Sqln = Sqln & " AND fihDtInicVigencia = finDtInicVigencia"
            Sqln = Sqln & " AND fihCaracFolha = finCaracFolha"
            '
            Sqln = Sqln & " AND fihCodPessoa = " & dsethd.Fields("fihCodPessoa").Value
            Sqln = Sqln & " AND fihDataCompet = " & dsethd.Fields("fihDataCompet").Value
            Sqln = Sqln & " AND fihTipoFolha = '" & dsethd.Fields("fihTipoFolha").Value & "'"
            Sqln = Sqln & " AND fihTipoFolhaSecund = '" & dsethd.Fields("fihTipoFolhaSecund").Value & "'"
            Sqln = Sqln & " AND fihDtInicVigencia = " & _
                   oLib.CR_FormatData(dsethd.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sqln = Sqln & " AND fihCaracFolha = " & dsethd.Fields("fihCaracFolha").Value
            Sqln = Sqln & " AND finCodigoRubrica = rubCodigoRubrica"
            ' Rubric filter. With auxiliary rubrics excluded, only types P and D are taken, plus
            ' 650 when it is processed. With auxiliary rubrics included, A is also taken, and 650
            ' is either added or explicitly excluded.
            If chkInclAux.Value = 0 Then
                If chkProcRub650.Value = 1 Then
                    Sqln = Sqln & " AND (rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
                Else
                    Sqln = Sqln & " AND (rubTipo = 'P' OR rubTipo = 'D')"
                End If
            Else
                If chkProcRub650.Value = 1 Then
                    Sqln = Sqln & " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
                Else
                    Sqln = Sqln & " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D')"
                    Sqln = Sqln & " AND rubCodigoRubrica <> 650"
                End If
            End If
            Sql = "SELECT  FICHAFINANC_HEADER.*, FICHAFINANC_DETALHE.*, RUBRICA.rubTipo"
            Sql = Sql & Sqln
            ' Ascending rubric order reads 425 before 650, so the 425 value is already known when
            ' the 650 base is computed.
            Sql = Sql & " ORDER BY finCodigoRubrica ASC"
            dset = HSIS.BDConexao.Execute(Sql, , 0)
            If dset.EOF = False Then
                ' A new person resets vrDataCompet, so the first detail row forces the 425/650
                ' accumulators to reset.
                If dset.Fields("fihCodPessoa").Value <> vrCod_Empregado Then
                    vrDataCompet = 0
                    vrCod_Empregado = dset.Fields("fihCodPessoa").Value
                End If
            End If
            While dset.EOF = False 'Loop dos Detalhes...
                vrDataCompetAux = Month(CDate(dset.Fields("fihDataPagto").Value))
                ' The 425 and 650 values carry over only within the same payment month and are
                ' cleared when the month changes.
                If vrDataCompetAux <> vrDataCompet Then
                    vrBase_IRRF_Det_C425 = 0
                    vrBase_IRRF_Det = 0
                    vrDataCompet = Month(CDate(dset.Fields("fihDataPagto").Value))
                End If
                If dset.Fields("finCodigoRubrica").Value = 425 Then
                    vrBase_IRRF_Det_C425 = oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
                End If
                ' The 650 value becomes the 650 amount minus the 425 amount, floored at zero. For
                ' example, 1500.00 - 300.00 = 1200.00, while 1500.00 - 2000.00 gives 0. A zero
                ' result skips the row entirely.
                If dset.Fields("finCodigoRubrica").Value = 650 Then
                    ' False makes the first pass of a 650 row write a "D" line with the txDesc
                    ' code. After that line is written, the code at EscrevAqD sets it to True and
                    ' jumps back to Escreve_Det to write the "P" line with txProv.
                    vr650Prov = False
                    vrBase_IRRF_Det = oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
                    If vrBase_IRRF_Det_C425 <> 0 Then
                        vrBase_IRRF_Det = VB6Methods.Format6(vrBase_IRRF_Det - vrBase_IRRF_Det_C425, "#,##0.00", 0, 0)
                    End If
                    If vrBase_IRRF_Det < 0 Then
                        vrBase_IRRF_Det = 0
                    End If
                    If vrBase_IRRF_Det = 0 Then
                        GoTo Leu_Ficha_Novamente
                    End If
                End If
                '
Escreve_Det:
                ' CR_fGetTipoFolha is called only when the secondary type changes. vrTpFolhaAnt is
                ' cleared after each header so the next header looks it up again.
                If dset.Fields("fihTipoFolhaSecund").Value <> vrTpFolhaAnt Then
                    vrArqGrav = oModObj.CR_fGetTipoFolha(P_EmpTpFolha, dset.Fields("fihTipoFolhaSecund").Value)
                    vrTpFolhaAnt = dset.Fields("fihTipoFolhaSecund").Value
                End If
                ' Maps the result of CR_fGetTipoFolha to the output code: 1→"1", 2→"3", 5→"2",
                ' anything else→"4". The header uses the same mapping.
                If vrArqGrav = 1 Then
                    RegPRFlDet.PrNorFlTpFol.Value = "1"
                ElseIf vrArqGrav = 2 Then
                    RegPRFlDet.PrNorFlTpFol.Value = "3"
                ElseIf vrArqGrav = 5 Then
                    RegPRFlDet.PrNorFlTpFol.Value = "2"
                Else
                    RegPRFlDet.PrNorFlTpFol.Value = "4"
                End If
                ' opRegEmp(0) writes the internal person code; otherwise the external registration
                ' number is written.
                If opRegEmp(0).Value Then
                    RegPRFlDet.PrNorFlCodPessoa.Value = dset.Fields("fihCodPessoa").Value
                Else
                    RegPRFlDet.PrNorFlCodPessoa.Value = dset.Fields("fihNroMatrExterno").Value
                End If
                ' Writes the validity start date as ddmmyyyy, with day and month padded to two
                ' digits.
                RegPRFlDet.PrNorFlDtCompet.Value = VB6Methods.Format6(Day(CDate(dset.Fields("fihDtInicVigencia").Value)), "0#", 0, 0) _
                                        & VB6Methods.Format6(Month(CDate(dset.Fields("fihDtInicVigencia").Value)), "0#", 0, 0) _
                                        & VB6Methods.Format6(Year(CDate(dset.Fields("fihDtInicVigencia").Value)), "0#", 0, 0)
                If dset.Fields("finCodigoRubrica").Value = 650 Then
                    ' Formats the value with 15 integer digits and 2 decimals, then drops the
                    ' separator by joining the left 15 and right 2 characters. For example, 1200.5
                    ' gives "000000000001200" & "50".
                    RegPRFlDet.PrNorFlValor.Value = Microsoft.VisualBasic.Left(VB6Methods.Format6(vrBase_IRRF_Det, "000000000000000.00", 0, 0), 15) & Microsoft.VisualBasic.Right(VB6Methods.Format6(vrBase_IRRF_Det, "000000000000000.00", 0, 0), 2)
                    ' When auxiliary rubrics are included, rubric 650 keeps its own type and code
                    ' instead of the substitute codes.
                    If chkInclAux.Value = 0 Then
                        If vr650Prov Then
                            RegPRFlDet.PrNorFlTpRubr.Value = "P"
                            RegPRFlDet.PrNorFlCodRubr.Value = VB6Methods.Format6(txProv.Text, "000", 0, 0)
                        Else
                            RegPRFlDet.PrNorFlTpRubr.Value = "D"
                            RegPRFlDet.PrNorFlCodRubr.Value = VB6Methods.Format6(txDesc.Text, "000", 0, 0)
                        End If
                    Else
                        RegPRFlDet.PrNorFlTpRubr.Value = dset.Fields("rubTipo").Value
                        RegPRFlDet.PrNorFlCodRubr.Value = VB6Methods.Format6(dset.Fields("finCodigoRubrica").Value, "000", 0, 0)
                    End If
                Else
                    ' The "0" & prefix turns a Null amount into zero before the value is
                    ' formatted.
                    RegPRFlDet.PrNorFlValor.Value = Microsoft.VisualBasic.Left(VB6Methods.Format6(oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value), "000000000000000.00", 0, 0), 15) & Microsoft.VisualBasic.Right(VB6Methods.Format6(oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value), "000000000000000.00", 0, 0), 2)
                    RegPRFlDet.PrNorFlTpRubr.Value = dset.Fields("rubTipo").Value
                    RegPRFlDet.PrNorFlCodRubr.Value = VB6Methods.Format6(dset.Fields("finCodigoRubrica").Value, "000", 0, 0)
                End If
                ' Rubrics marked in the IRRF table get flag "S". Their amount is subtracted from
                ' the header's IRRF base when marked "D" and added when marked "S".
                If (ArrayOPSColIncidPSSN(dset.Fields("finCodigoRubrica").Value) = "S" Or _
                    ArrayOPSColIncidPSSN(dset.Fields("finCodigoRubrica").Value) = "D") Then
                    RegPRFlDet.PrNorFlIdIRRF.Value = "S"
                    If ArrayOPSColIncidPSSN(dset.Fields("finCodigoRubrica").Value) = "D" Then
                        vrBase_IRRF_R = vrBase_IRRF_R - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                    Else
                        vrBase_IRRF_R = vrBase_IRRF_R + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                    End If
                Else
                    RegPRFlDet.PrNorFlIdIRRF.Value = "N"
                End If
                ' Same rule for the INSS flag and the INSS base, using the subgroup 2 table.
                If (ArrayOPSColIncidCCSN(dset.Fields("finCodigoRubrica").Value) = "S" Or _
                    ArrayOPSColIncidCCSN(dset.Fields("finCodigoRubrica").Value) = "D") Then
                    RegPRFlDet.PrNorFlIdINSS.Value = "S"
                    If ArrayOPSColIncidCCSN(dset.Fields("finCodigoRubrica").Value) = "D" Then
                        vrBase_INSS_R = vrBase_INSS_R - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                    Else
                        vrBase_INSS_R = vrBase_INSS_R + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                    End If
                Else
                    RegPRFlDet.PrNorFlIdINSS.Value = "N"
                End If
                ' An auxiliary (type A) rubric with neither IRRF nor INSS incidence is skipped.
                If RegPRFlDet.PrNorFlTpRubr.Value = "A" Then
                    If RegPRFlDet.PrNorFlIdIRRF.Value = "N" And _
                       RegPRFlDet.PrNorFlIdINSS.Value = "N" Then
                        GoTo Leu_Ficha_Novamente
                    End If
                End If
                ' Detail layout in this order: payroll type, person, date, rubric code, value,
                ' rubric type, IRRF flag, INSS flag.
                RegPRFlDetx = RegPRFlDet.PrNorFlTpFol.Value _
                             & RegPRFlDet.PrNorFlCodPessoa.Value _
                             & RegPRFlDet.PrNorFlDtCompet.Value
                RegPRFlDetx = RegPRFlDetx & RegPRFlDet.PrNorFlCodRubr.Value
                RegPRFlDetx = RegPRFlDetx & RegPRFlDet.PrNorFlValor.Value
                RegPRFlDetx = RegPRFlDetx & RegPRFlDet.PrNorFlTpRubr.Value _
                             & RegPRFlDet.PrNorFlIdIRRF.Value _
                             & RegPRFlDet.PrNorFlIdINSS.Value
                '
                If opMgDest(0).Value = False Then
                    If vrRegDisqD = 30000 Then
                        Marcador.Push(1)
                        GoTo Cria_Grava_Arq_Det
                    End If
                End If
Volta_Det:
                If vrInterrompe = -1 Then
                    GoTo Fim1
                End If
EscrevAqD:
                PrNorFlDetx.Value = RegPRFlDetx
                VB6FileMethods.FilePrintLine6(ArqMagtoD, PrNorFlDetx.Value)
                ' vrRegDisqD drives the per-file rollover, and vrNrSeqD is the run total stored at
                ' the end.
                vrRegDisqD = vrRegDisqD + 1
                vrNrSeqD = vrNrSeqD + 1
                '
                If chkInclAux.Value = 0 Then
                    If dset.Fields("finCodigoRubrica").Value = 650 And Not vr650Prov Then
                        vr650Prov = True
                        GoTo Escreve_Det
                    End If
                End If
Leu_Ficha_Novamente:
                dset.MoveNext()
            End While
            ' The header line is built after all of its detail lines, because its IRRF and INSS
            ' bases are the sums accumulated in the detail loop.
            vrNrSeqH = vrNrSeqH + 1
            vrArqGrav = oModObj.CR_fGetTipoFolha(P_EmpTpFolha, dsethd.Fields("fihTipoFolhaSecund").Value)
            vrTpFolhaAnt = ""
            If vrArqGrav = 1 Then
                RegPRFlHed.PrNorFlTpFol.Value = "1"
            ElseIf vrArqGrav = 2 Then
                RegPRFlHed.PrNorFlTpFol.Value = "3"
            ElseIf vrArqGrav = 5 Then
                RegPRFlHed.PrNorFlTpFol.Value = "2"
            Else
                RegPRFlHed.PrNorFlTpFol.Value = "4"
            End If
            If opRegEmp(0).Value Then
                RegPRFlHed.PrNorFlCodPessoa.Value = dsethd.Fields("fihCodPessoa").Value
            Else
                RegPRFlHed.PrNorFlCodPessoa.Value = dsethd.Fields("fihNroMatrExterno").Value
            End If
            ' A negative base is written as zero.
            If vrBase_IRRF_R < 0 Then
                vrBase_IRRF_R = 0
            End If
            If vrBase_INSS_R < 0 Then
                vrBase_INSS_R = 0
            End If
            RegPRFlHed.PrNorFlDtCompet.Value = VB6Methods.Format6(Day((dsethd.Fields("fihDtInicVigencia").Value)), "0#", 0, 0) _
                                    & VB6Methods.Format6(Month((dsethd.Fields("fihDtInicVigencia").Value)), "0#", 0, 0) _
                                    & VB6Methods.Format6(Year((dsethd.Fields("fihDtInicVigencia").Value)), "0#", 0, 0)
            RegPRFlHed.PrNorFlDtPagto.Value = VB6Methods.Format6(Day((dsethd.Fields("fihDataPagto").Value)), "0#", 0, 0) _
                                & VB6Methods.Format6(Month((dsethd.Fields("fihDataPagto").Value)), "0#", 0, 0) _
                                & VB6Methods.Format6(Year((dsethd.Fields("fihDataPagto").Value)), "0#", 0, 0)
            vrNroEmpregado = oModObj.CR_f76GetCodCBO(HSIS.CodEmpresa, dsethd.Fields("fihCodCargo").Value, 0)
            ' Left-pads the value from CR_f76GetCodCBO to seven characters, so "1234" becomes
            ' "0001234".
            RegPRFlHed.PrNorFlCBO.Value = Microsoft.VisualBasic.Right("0000000" & vrNroEmpregado, 7)
            RegPRFlHed.PrNorFlNroDepIR.Value = VB6Methods.Format6(dsethd.Fields("fihDepIRRF").Value, "000", 0, 0)
            RegPRFlHed.PrNorFlNroDepSF.Value = VB6Methods.Format6(dsethd.Fields("fihDepSalFamilia").Value, "000", 0, 0)

            RegPRFlHed.PrNorFlBaseIRRF.Value = Microsoft.VisualBasic.Left(VB6Methods.Format6(vrBase_IRRF_R, "000000000000000.00", 0, 0), 15) & Microsoft.VisualBasic.Right(VB6Methods.Format6(vrBase_IRRF_R, "000000000000000.00", 0, 0), 2)
            RegPRFlHed.PrNorFlBaseINSS.Value = Microsoft.VisualBasic.Left(VB6Methods.Format6(vrBase_INSS_R, "000000000000000.00", 0, 0), 15) & Microsoft.VisualBasic.Right(VB6Methods.Format6(vrBase_INSS_R, "000000000000000.00", 0, 0), 2)
            '
            vrBase_IRRF_R = 0
            vrBase_INSS_R = 0
            '
            RegPRFlHedx = RegPRFlHed.PrNorFlTpFol.Value _
                          & RegPRFlHed.PrNorFlCodPessoa.Value _
                          & RegPRFlHed.PrNorFlDtCompet.Value
            RegPRFlHedx = RegPRFlHedx & RegPRFlHed.PrNorFlDtPagto.Value _
                          & RegPRFlHed.PrNorFlCBO.Value
            RegPRFlHedx = RegPRFlHedx & RegPRFlHed.PrNorFlNroDepIR.Value _
                          & RegPRFlHed.PrNorFlNroDepSF.Value
            '
            RegPRFlHedx = RegPRFlHedx & RegPRFlHed.PrNorFlBaseIRRF.Value _
                          & RegPRFlHed.PrNorFlBaseINSS.Value
            ' A header file rolls over at 18000 records under the same destination rule, and
            ' marker 2 returns control to Volta_Hed.
            If opMgDest(0).Value = False Then
                If vrRegDisqH = 18000 Then
                    Marcador.Push(2)
                    GoTo Cria_Grava_Arq
                End If
            End If
Volta_Hed:
            If vrInterrompe = -1 Then
                GoTo Fim1
            End If
EscrevAqH:
            PrNorFlHedx.Value = RegPRFlHedx
            VB6FileMethods.FilePrintLine6(ArqMagtoH, PrNorFlHedx.Value)
            vrRegDisqH = vrRegDisqH + 1
            I = I + 1
            RetMens = CR_fSetProgresso("Portaria INSS/DIREP 42/2003...", 1, "Processando...", "", CShort(I * vrFator))
            '
Leu_Ficha_Novade:
            dsethd.MoveNext()
        End While
        '
        Sql = "INSERT INTO INSTRNRFOL (infCodEmpresa,infTipo,infNroReg,infTexto) VALUES ("
        Sql = Sql & "'" & HSIS.CodEmpresa & "','H'," & vrNrSeqH & ",'" & nNroSeqH & "')"
        HSIS.BDConexao.Execute(Sql)
        For i_tp = 1 To nNroSeqH
            Sql = "INSERT INTO INSTRNRFOL (infCodEmpresa,infTipo,infNroReg,infTexto) VALUES ("
            Sql = Sql & "'" & HSIS.CodEmpresa & "','G'," & i_tp & ",'" & nNroSeqH & "')"
            HSIS.BDConexao.Execute(Sql)
        Next i_tp
        Sql = "INSERT INTO INSTRNRFOL (infCodEmpresa,infTipo,infNroReg,infTexto) VALUES ("
        Sql = Sql & "'" & HSIS.CodEmpresa & "','D'," & vrNrSeqD & ",'" & nNroSeqD & "')"
        HSIS.BDConexao.Execute(Sql)
        For i_tp = 1 To nNroSeqD
            Sql = "INSERT INTO INSTRNRFOL (infCodEmpresa,infTipo,infNroReg,infTexto) VALUES ("
            Sql = Sql & "'" & HSIS.CodEmpresa & "','E'," & i_tp & ",'" & nNroSeqD & "')"
            HSIS.BDConexao.Execute(Sql)
        Next i_tp
' Fim closes whichever files are open. Fim1 skips the closing and only resets the progress bar and
' the pointer.
Fim:
        If MGeraD = True Then
            VB6FileMethods.FileClose6(ArqMagtoD)
        End If
        If MGeraA = True Then
            VB6FileMethods.FileClose6(ArqMagtoH)
        End If
Fim1:
        CR_sResetProgresso()
        Me.Refresh()
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        Exit Sub
Sai:
        ' 32755 is raised by a cancelled common dialog. Only the header file can be open at that
        ' point, so only it is closed.
        If Err.Number = 32755 Then
            If MGeraA = True Then
                VB6FileMethods.FileClose6(ArqMagtoH)
            End If
            Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If
        RetMens = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Portaria INSS/DIREP 42/2003")
        ' The CR_TrataErros answer decides what happens next: 4 retries the failing line, 5
        ' continues after it, and anything else goes to Fim.
        Select Case RetMens
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume Fim
        Resume
' Closes the full detail file and opens the next one. With opMgDest(1), the three-digit extension
' is replaced, so "X.001" becomes "X.002".
Cria_Grava_Arq_Det:
        If MGeraD = True Then
            VB6FileMethods.FileClose6(ArqMagtoD)
        End If
        vrInterrompe = 0
        nNroSeqD = nNroSeqD + 1
        MGeraD = False
        If opMgDest(1).Value Then
            sNomArqD = Microsoft.VisualBasic.Mid(sNomArqD, 1, VB6Methods.Len6(sNomArqD) - 3)
            sNomArqD = sNomArqD & VB6Methods.Format6(nNroSeqD, "000", 0, 0)
        End If
        '
        ArqMagtoD = VB6FileMethods.FreeFile6(0)
        VB6FileMethods.FileOpen6(ArqMagtoD, sNomArqD, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 44)
        MGeraD = True
        vrRegDisqD = 0
        GoTo Retorna_Cria_Arq
' Same rollover for the header file, then the per-file counter restarts.
Cria_Grava_Arq:
        If MGeraA = True Then
            VB6FileMethods.FileClose6(ArqMagtoH)
        End If
        vrInterrompe = 0
        nNroSeqH = nNroSeqH + 1
        MGeraA = False
        If opMgDest(1).Value Then
            sNomArq = Microsoft.VisualBasic.Mid(sNomArq, 1, VB6Methods.Len6(sNomArq) - 3)
            sNomArq = sNomArq & VB6Methods.Format6(nNroSeqH, "000", 0, 0)
        End If
        '
        ArqMagtoH = VB6FileMethods.FreeFile6(0)
        VB6FileMethods.FileOpen6(ArqMagtoH, sNomArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 76)
        MGeraA = True
        vrRegDisqH = 0
Retorna_Cria_Arq:
        ' An empty stack means the label was reached without a pushed marker, so error 3 is raised
        ' and sent to Sai.
        If Marcador.Count = 0 Then
            Err.Raise(3)
        End If
        LInM = Marcador.Pop()
        Select Case LInM
            Case 1
                GoTo Volta_Det
            Case 2
                GoTo Volta_Hed
        End Select
    End Sub

    ''' <summary>
    ''' Sets up picklist PL1 over this company's enabled rubrics (rubHabilitada 0 or Null), sortable
    ''' by code or name. Index 0 fills txProv and index 1 fills txDesc through PL1_Change, which
    ''' also restores the pointer.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)
        Dim Sql As String = ""
        '
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        PL1.DBClasse = HSIS.BDClasse
        PL1.DBConexao = HSIS.BDConexao
        PL1.Tipo = CRPLst80.crEnumTipoPickList.crptlTBELA
        PL1.Indice = Index
        Select Case Index
            Case 0, 1
                PL1.Titulo = "Rubricas"
                PL1.Campo1 = "rubCodigoRubrica"
                PL1.Campo2 = "rubDenominacao"
                Sql = "RUBRICA WHERE rubCodEmpresa='" & P_EmpRubrica & "'"
                Sql = Sql & " AND (rubHabilitada=0 or rubHabilitada is Null)"
                PL1.Sql = Sql
                PL1.SqlOrdCod = "ORDER BY rubCodigoRubrica ASC"
                PL1.SqlOrdAlfa = "ORDER BY rubDenominacao ASC"
        End Select
        PL1.Ativa()
    End Sub

    Private Sub cmdSelTodos_Click() Handles cmdSelTodos.Click
        Dim i As Short
        '
        For i = 0 To (lstTpFol.ListCount - 1)
            lstTpFol.Selected(i) = True
        Next i
    End Sub

    ''' <summary>
    ''' Only the "SAI" button key is acted on, and it unloads the form.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        Dim i As Short
        'Get the Key of the clicked button
        On Error GoTo Trata_Erro

        Select Case button.Key
            Case "SAI"
                VB6Methods.Unload6(Me)
        End Select

        Exit Sub

Trata_Erro:
        i = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub

    ''' <summary>
    ''' Fills the payroll type list, which also sizes vtTpFol, and the branch combo. The
    ''' I_ProcGeracaoAtivo counter is incremented here and decremented in Form_Unload.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load
        Call setaHelpContextID((Me))

        Me.Icon = fMDI.Icon
        '
        Me.Top = 45
        Me.Left = 45
        'Mostra o Título do FORMs com 3D (True) ou Flat (False)
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")
        '
        Call sCarregaTpFol(lstTpFol)
        oModObj.CR_sCarregaFiliais(cbFilial, 0)
        I_ProcGeracaoAtivo += 1
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        '
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ' Errors are ignored so that closing a recordset that was never opened does not stop the
        ' unload.
        On Error Resume Next
        '
        ChDrive(HSIS.Drive)
        dset.Close()
        dset = Nothing
        Sql = ""
        '
        VB6Methods.DoEvents6()
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        ' Clears the default form reference and decrements the same counter incremented in
        ' Form_Load.
        My.Forms.fPrNrArqMgFol = Nothing
        I_ProcGeracaoAtivo -= 1
    End Sub

    ''' <summary>
    ''' Lists each type as its code formatted "00\.00" plus its name; for example, code 102 shows as
    ''' "01.02". vrTpFol is grown to index i for each row, so a full selection fits at indices 1 to
    ''' ListCount.
    ''' </summary>
    Private Sub sCarregaTpFol(ByRef pLstTpFol As VBLibrary.VB6ListBox)
        Dim Sql As String = "", i As Short
        Dim RetMens As Short
        Dim dset As ADODB.Recordset
        '
        On Error GoTo Erro_Carga_TpFol
        Sql = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa = '" & P_EmpTpFolha & "'"
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        i = 0
        While Not dset.EOF
            pLstTpFol.AddItem(VB6Methods.Format6(dset.Fields("tflCodFolha").Value, "00\.00", 0, 0) & " - " & dset.Fields("tflDenominRotina").Value, -1)
            i = i + 1
            ReDim Preserve vtTpFol(0 To i)
            dset.MoveNext()
        End While

Fim_Carga_TpFol:
        If Not dset Is Nothing Then
            dset.Close()
        End If
        dset = Nothing
        Sql = ""
        Exit Sub
Erro_Carga_TpFol:
        ' The error handler uses the same 4 (retry) and 5 (continue) convention as generation, and
        ' otherwise falls through to close the recordset.
        RetMens = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Carga Cód. Folhas")
        Select Case RetMens
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume Fim_Carga_TpFol
    End Sub

    ''' <summary>
    ''' Date-range options are available only in competence mode (index 0), where option 0 becomes
    ''' the default. In payment-date mode both options are cleared and disabled, because generation
    ''' reads opEnqFol only in competence mode.
    ''' </summary>
    Private Sub opCrIdent_Click(ByRef Index As Short)
        If Index = 0 Then
            frEnqFol.Enabled = True
            opEnqFol(0).Enabled = True
            opEnqFol(1).Enabled = True
            opEnqFol(0).Value = True
            '
        Else
            opEnqFol(0).Value = False
            opEnqFol(1).Value = False
            opEnqFol(0).Enabled = False
            opEnqFol(1).Enabled = False
            frEnqFol.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A confirmed pick copies Retorno1 into the field matching the index set in cmdPLst_Click.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        If Status Then
            Select Case Indice
                Case 0
                    txProv.Text = PL1.Retorno1
                Case 1
                    txDesc.Text = PL1.Retorno1
            End Select
        End If
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
    End Sub

    ''' <summary>
    ''' The date mask is applied on focus, and the generation step validates the text with IsDate6.
    ''' </summary>
    Private Sub txeDataFinal_GotFocus() Handles txeDataFinal.GotFocus
        txeDataFinal.Mask = "##/##/####"
    End Sub

    Private Sub txeDataInicio_GotFocus() Handles txeDataInicio.GotFocus
        txeDataInicio.Mask = "##/##/####"
    End Sub
End Class
