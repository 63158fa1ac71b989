' Validates the parameters on the form's three tabs, asks for an output file, then builds MANAD
' payroll records for the chosen period, branches and payroll types. Two rubric-group lookups map
' each incident rubric code to an income-tax subgroup (11, 12, 19) and a social-security subgroup
' (21 to 29), each with an add or subtract flag. These arrays later choose the base indicators of
' every K300 line and feed the running bases. A count query sizes the progress bar, and the main
' header query drives the loop: per branch, per person and per payroll header it calls the record
' generators, then writes K300 lines for the header's detail rubrics and a K250 summary, saving
' each through oMan with a shared sequence number. After the loop the closing and totals
' generators run in a fixed order, and every later failure passes through Rel_Fim, which closes
' the file only if it was opened.
Imports VBLibrary

Partial Class fManadArqMg
    Inherits VBLibrary.VB6Form

    Private Sub cmdGeraArquivo_Click() Handles cmdGeraArquivo.Click

        ' vrRubrGrupo/vrCodSubGrupo and vrRubrAux/vrCodSubAux are parallel 1-based lists of (base
        ' rubric, subgroup) pairs read from the grouping table; slot 0 stays unused.
        Dim vrRubrGrupo() As Short, vrCodSubGrupo() As Short, vrRubrAux() As Short, vrCodSubAux() As Short
        Dim iCodPessoa As Integer
        Dim iRet As Short, iRetorno As Short, i As Short, iAchei As Short
        Dim sTpFol As String, iTodas As Short, sArqTexto As String, iArqAberto As Short
        Dim nRegs As Integer, vrPercRegsOk As Single, iConta As Integer
        Dim vrRubrGrupoOpera() As String, vrCodSubGrupoIncid() As Short
        Dim vrRubrAuxOpera() As String, vrCodSubGrupoAux() As Short
        Dim vrTpFolha As String, mesProc As Short, mesPagto As Short
        Dim vrValor425 As Double, vrValor2 As Double
        Dim iAno As Short, iMes As Short
        Dim iMesCompetIni As Integer, iMesCompetFim As Integer, iCompet As Integer
        Dim sCodCBO As String, vlBaseIR_DF As Double, vlBasePS_DF As Double
        Dim pfiCPFNumero As String

        ' Any run-time error, including the one raised when the save dialog is cancelled, jumps to
        ' Trata_Erro at the end of the method.
        On Error GoTo Trata_Erro

        Dim nFilial As Short, vrCodPessoa As Integer, vrValor As Double

        ' Validation stops at the first bad field: each check shows a message, switches SSTab1 to
        ' the page that holds the field so SetFocus can reach it, and exits before any file is
        ' opened.
        If Not VB6Methods.IsDate6(txeDataInicio.Text) Then
            iRet = oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 0
            txeDataInicio.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsDate6(txeDataFinal.Text) Then
            iRet = oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 0
            txeDataFinal.SetFocus()
            Exit Sub
        End If

        ' A negative day difference means the final date comes before the start date; equal dates
        ' pass.
        If VB6VariantMethods.DateDiff6("d", txeDataInicio.Text, txeDataFinal.Text, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
            iRet = oErr.CR_Msg(238, 16, "Crítica")
            SSTab1.Tab = 0
            txeDataInicio.SetFocus()
            Exit Sub
        End If

        'Carrega Tipos de Folhas selecionadas no Listbox
        iAchei = 0
        ' Selected payroll types are stored from index 1 of vtTpFol, so iAchei ends as their
        ' count.
        For i = 0 To lstTpFol.ListCount - 1
            If lstTpFol.Selected(i) = True Then
                sTpFol = lstTpFol.List(i)
                ' Joins characters 1 to 2 and 4 to 5 of the list text, dropping the third, to form
                ' the four-character code later matched against fihTipoFolhaSecund.
                sTpFol = Strings.Left(sTpFol, 2) & Mid$(sTpFol, 4, 2)
                iAchei = iAchei + 1
                vtTpFol(iAchei) = sTpFol
            End If
        Next

        If iAchei = 0 Then
            SSTab1.Tab = 0
            iRet = oErr.CR_Msg(267, 16, "Crítica")
            Exit Sub
        End If

        ' iTodas = 0 when every entry is selected, which leaves the payroll-type filter out of the
        ' query entirely; -1 adds an OR list of the chosen codes.
        If iAchei = lstTpFol.ListCount Then
            iTodas = 0
        Else
            iTodas = -1
        End If

        ' Both replacement codes are required only in principal mode with rubric 650 enabled,
        ' because only then is a 650 row written under the txDesc and txProv codes instead of its
        ' own code.
        If chkInclAux.Value = 0 Then
            'INCLUSÃO do RUB 650 (Provisão de Férias)
            If chkProcRub650.Value = 1 Then
                'If Provisão = spaces then msg crítica e focus
                'Else Desconto = spaces then msg crítica e focus
                If Trim(txProv.Text) = "" Then
                    iRet = oErr.CR_Msg(48, 16, "Crítica")
                    SSTab1.Tab = 1
                    cmdPLst(0).SetFocus()
                    Exit Sub
                ElseIf Trim(txDesc.Text) = "" Then
                    iRet = oErr.CR_Msg(48, 16, "Crítica")
                    SSTab1.Tab = 1
                    cmdPLst(1).SetFocus()
                    Exit Sub
                End If
            End If
        End If

        If Trim(txDenomGrupo.Text) = "" Then
            iRet = oErr.CR_Msg(24, 16, "Crítica")
            SSTab1.Tab = 1
            cmdPLst(1).SetFocus()
            Exit Sub
        End If

        If Trim(txNomeResp.Text) = "" Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txNomeResp.SetFocus()
            Exit Sub
        End If

        If Trim(txCargo.Text) = "" Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txCargo.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsDate6(txeDtIniServ.Text) Then
            iRet = oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 2
            txeDtIniServ.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsDate6(txeDtFimServ.Text) Then
            iRet = oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 2
            txeDtFimServ.SetFocus()
            Exit Sub
        End If

        If VB6VariantMethods.DateDiff6("d", txeDtIniServ.Text, txeDtFimServ.Text, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
            iRet = oErr.CR_Msg(238, 16, "Crítica")
            SSTab1.Tab = 2
            txeDtIniServ.SetFocus()
            Exit Sub
        End If

        ' The CPF is optional. A value that is not 11 characters long, or that fails
        ' CR_fCalcDgCPF, blocks generation only when the user declines the confirmation; 6 is the
        ' Yes result of a VB message box.
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF) <> "" Then
            pfiCPFNumero = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
            If VB6Methods.Len6(pfiCPFNumero) = 11 Then
                If Not oLib.CR_fCalcDgCPF(pfiCPFNumero) Then
                    If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                        SSTab1.Tab = 1
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                    SSTab1.Tab = 1
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        End If

        iArqAberto = 0
        'Get file to write to
        oCmDialog.DialogTitle = "Salva arquivo MANAD"
        oCmDialog.Filter = "MANAD"
        oCmDialog.FileName = "MANAD"
        oCmDialog.InitDir = ""
        ' With CancelError set, pressing Cancel raises error 32755, which Trata_Erro turns into a
        ' quiet exit; Action = 2 opens the Save As dialog.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2
        ' DoEvents and Refresh let the form repaint after the dialog closes, before the long work
        ' starts.
        VB6Methods.DoEvents6()
        Refresh()

        sArqTexto = oCmDialog.FileName
        ' An empty file name ends the method while nothing is open yet.
        If sArqTexto = "" Then Exit Sub

        ArqMagto = VB6FileMethods.FreeFile6(0)

        VB6FileMethods.FileOpen6(ArqMagto, sArqTexto, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 250)

        ' iArqAberto becomes -1 only after FileOpen succeeds, so Rel_Fim closes ArqMagto only when
        ' it is really open.
        iArqAberto = -1

        ' 11 shows the hourglass until Rel_Fim sets the pointer back to 0.
        MousePointer = 11

        ' CodEmpresa must be set before Exclui. This call runs once, before any record of this run
        ' is saved through Salva.
        With oMan
            .CodEmpresa = HSIS.CodEmpresa
            .Exclui()
        End With

        '****************************************************
        'Monta vetor dos cod. de rubr. que representam o grupo
        'selecionado e seus respectivos cod.categ. (1a. parte)
        '****************************************************
        Sql = "SELECT * FROM GRUPAMENTO_RUBRICA"
        ' Company codes are embedded as SQL literals with single quotes doubled, so a quote inside
        ' the value cannot end the string.
        Sql = Sql & " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
        Sql = Sql & " AND grrCodGrupo = " & vrCodGrupo
        ' Only the income-tax subgroups 11, 12 and 19 are read here. Descending order puts 19
        ' first, which decides the result when one base rubric appears in several subgroups,
        ' because the lookup below stops at the first match.
        Sql = Sql & " AND (grrCodSubGrupo = 11 OR grrCodSubGrupo = 12"
        Sql = Sql & " OR grrCodSubGrupo = 19)"
        Sql = Sql & " ORDER BY grrCodSubGrupo DESC, grrCodigoRubrica ASC"
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        ' An empty group aborts the run. It also guarantees at least one entry, so the OR clause
        ' built next always opens and closes its parenthesis.
        If dset.EOF Then
            VB6Methods.MsgBox6("O grupo de rubricas para o MANAD não está montado corretamente!", MsgBoxStyle.Critical, "Crítica")
            GoTo Rel_Fim
        End If
        i = 0
        Do While Not dset.EOF
            i = i + 1
            ' ReDim Preserve grows both arrays by one element per row while keeping earlier
            ' entries.
            ReDim Preserve vrRubrGrupo(i)
            ReDim Preserve vrCodSubGrupo(i)
            vrRubrGrupo(i) = dset.Fields("grrCodigoRubrica").Value
            vrCodSubGrupo(i) = dset.Fields("grrCodSubGrupo").Value
            dset.MoveNext()
        Loop

        'Monta vetor das insidências das rubricas
        'referentes ao cod. de rubr. que representam o grupo selecionado
        Sql = "SELECT * FROM BASE"
        Sql = Sql & " WHERE basCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
        ' Builds "AND (basCodigoRubricaBase = a OR basCodigoRubricaBase = b ...)" from every base
        ' rubric in the group.
        For i = 1 To VB6ArrayMethods.UBound6(vrRubrGrupo, 1)
            If i = 1 Then
                Sql = Sql & " AND (basCodigoRubricaBase = " & vrRubrGrupo(i)
            Else
                Sql = Sql & " OR basCodigoRubricaBase = " & vrRubrGrupo(i)
            End If
        Next
        Sql = Sql & ")"
        Sql = Sql & " ORDER BY basCodigoRubricaBase ASC"
        Sql = Sql & ", basCodigoRubricaIncid ASC"
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        ' Fresh 0..5000 arrays indexed directly by incident rubric code. A rubric with no BASE row
        ' keeps an empty flag and subgroup 0, and any code read later must lie within 0..5000.
        ReDim vrRubrGrupoOpera(5000)
        ReDim vrCodSubGrupoIncid(5000)
        Do While Not dset.EOF
            ' Maps the incident rubric to the subgroup of the first group entry whose rubric is
            ' its base; a later row for the same incident rubric overwrites the earlier result.
            For i = 1 To VB6ArrayMethods.UBound6(vrRubrGrupo, 1)
                If dset.Fields("basCodigoRubricaBase").Value = vrRubrGrupo(i) Then
                    vrCodSubGrupoIncid(dset.Fields("basCodigoRubricaIncid").Value) = vrCodSubGrupo(i)
                    Exit For
                End If
            Next
            ' The flag is D when the multiplier is negative or basOperacao is nonzero, otherwise
            ' S. Later, D subtracts the amount from the running base and S adds it.
            If dset.Fields("basFatorMultipl").Value < 0 Then
                vrRubrGrupoOpera(dset.Fields("basCodigoRubricaIncid").Value) = "D"
            Else
                If dset.Fields("basOperacao").Value = 0 Then
                    vrRubrGrupoOpera(dset.Fields("basCodigoRubricaIncid").Value) = "S"
                Else
                    vrRubrGrupoOpera(dset.Fields("basCodigoRubricaIncid").Value) = "D"
                End If
            End If
            dset.MoveNext()
        Loop

        '****************************************************
        'Monta vetor dos cod. de rubr. que representam o grupo
        'selecionado e seus respectivos cod.categ. (2a. parte)
        '****************************************************
        Sql = "SELECT * FROM GRUPAMENTO_RUBRICA"
        Sql = Sql & " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
        Sql = Sql & " AND grrCodGrupo = " & vrCodGrupo
        ' This second pass reads the social-security subgroups 21 to 29 into separate arrays of
        ' the same shape, so one rubric can carry both an income-tax and a social-security
        ' subgroup.
        Sql = Sql & " AND (grrCodSubGrupo >= 21 AND grrCodSubGrupo <= 29)"
        Sql = Sql & " ORDER BY grrCodSubGrupo DESC, grrCodigoRubrica ASC"
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        If dset.EOF Then
            VB6Methods.MsgBox6("O grupo de rubricas para o MANAD não está montado corretamente!", MsgBoxStyle.Critical, "Crítica")
            GoTo Rel_Fim
        End If
        i = 0
        Do While Not dset.EOF
            i = i + 1
            ReDim Preserve vrRubrAux(i)
            ReDim Preserve vrCodSubAux(i)
            vrRubrAux(i) = dset.Fields("grrCodigoRubrica").Value
            vrCodSubAux(i) = dset.Fields("grrCodSubGrupo").Value
            dset.MoveNext()
        Loop

        'Monta vetor das insidências das rubricas
        'referentes ao cod. de rubr. que representam o grupo selecionado
        Sql = "SELECT * FROM BASE"
        Sql = Sql & " WHERE basCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
        For i = 1 To VB6ArrayMethods.UBound6(vrRubrAux, 1)
            If i = 1 Then
                Sql = Sql & " AND (basCodigoRubricaBase = " & vrRubrAux(i)
            Else
                Sql = Sql & " OR basCodigoRubricaBase = " & vrRubrAux(i)
            End If
        Next
        Sql = Sql & ")"
        Sql = Sql & " ORDER BY basCodigoRubricaBase ASC"
        Sql = Sql & ", basCodigoRubricaIncid ASC"
        dset = HSIS.BDConexao.Execute(Sql, , 0)
        ' Same 0..5000 layout as the income-tax arrays, indexed by incident rubric code and filled
        ' by the identical rule below.
        ReDim vrRubrAuxOpera(5000)
        ReDim vrCodSubGrupoAux(5000)
        Do While Not dset.EOF
            For i = 1 To VB6ArrayMethods.UBound6(vrRubrAux, 1)
                If dset.Fields("basCodigoRubricaBase").Value = vrRubrAux(i) Then
                    vrCodSubGrupoAux(dset.Fields("basCodigoRubricaIncid").Value) = vrCodSubAux(i)
                    Exit For
                End If
            Next
            If dset.Fields("basFatorMultipl").Value < 0 Then
                vrRubrAuxOpera(dset.Fields("basCodigoRubricaIncid").Value) = "D"
            Else
                If dset.Fields("basOperacao").Value = 0 Then
                    vrRubrAuxOpera(dset.Fields("basCodigoRubricaIncid").Value) = "S"
                Else
                    vrRubrAuxOpera(dset.Fields("basCodigoRubricaIncid").Value) = "D"
                End If
            End If
            dset.MoveNext()
        Loop

        ' Builds the first competence as a YYYYMM integer. With opCrIdent(1) it steps two months
        ' back, rolling the year when needed: a start date in February 2006 goes 200602, then
        ' 200601, then 200512.
        iAno = Year(txeDataInicio.Text)
        iMes = Month(txeDataInicio.Text)
        If opCrIdent(1).Value = True Then
            iMes = iMes - 1
            If iMes = 0 Then
                iMes = 12
                iAno = iAno - 1
            End If
            iMes = iMes - 1
            If iMes = 0 Then
                iMes = 12
                iAno = iAno - 1
            End If
        End If
        ' Concatenating the year and the zero-padded month gives a string such as "200512", which
        ' converts to the Integer 200512.
        iMesCompetIni = iAno & VB6Methods.Format6(iMes, "0#", 0, 0)

        ' The final competence steps two months forward under opCrIdent(1); a final date in
        ' November 2006 gives 200701.
        iAno = Year(txeDataFinal.Text)
        iMes = Month(txeDataFinal.Text)
        If opCrIdent(1).Value = True Then
            iMes = iMes + 1
            If iMes = 13 Then
                iMes = 1
                iAno = iAno + 1
            End If
            iMes = iMes + 1
            If iMes = 13 Then
                iMes = 1
                iAno = iAno + 1
            End If
        End If
        iMesCompetFim = iAno & VB6Methods.Format6(iMes, "0#", 0, 0)

        '*************************************************
        'CONSULTA SQL INICIAL para contar o n.reg. a fazer
        '*************************************************
        Sqln = " FROM FICHAFINANC_HEADER, "
        ' The same FROM/WHERE text serves the count query and the main query, so nRegs equals the
        ' rows the main loop visits and the progress percentage ends at 100.
        Sqln = Sqln & " FILIAL, PESSOA_PESS, PESSOA_FISICA, PESSOA_FUNC, PESSOA_FIS_FUNC, LOTACAO"
        Sqln = Sqln & " WHERE fihCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
        Sqln = Sqln & " AND fihCodEmpresa = filCodEmpresa"
        Sqln = Sqln & " AND fihNroFilial = filNroFilial"
        Sqln = Sqln & " AND fihCodPessoa = pfiCodPessoa"
        Sqln = Sqln & " AND fihCodPessoa = pfuCodPessoa"
        Sqln = Sqln & " AND fihCodPessoa = pffCodPessoa"
        Sqln = Sqln & " AND fihCodPessoa = pesCodPessoa"
        Sqln = Sqln & " AND fihCodLotacao = lotCodLotacao"
        Sqln = Sqln & " AND lotCodEmpresa = '" & Replace(P_EmpLotac, "'", "''") & "'"

        ' iAno/iMes are recomputed from the start date because the competence loop below steps
        ' them month by month; adding 1 to the YYYYMM integer itself would produce values such as
        ' 200513.
        iAno = Year(txeDataInicio.Text)
        iMes = Month(txeDataInicio.Text)
        If opCrIdent(1).Value = True Then
            iMes = iMes - 1
            If iMes = 0 Then
                iMes = 12
                iAno = iAno - 1
            End If
            iMes = iMes - 1
            If iMes = 0 Then
                iMes = 12
                iAno = iAno - 1
            End If
        End If

        iCompet = iMesCompetIni
        ' Emits one equality per month from iMesCompetIni to iMesCompetFim. For example, 200512 to
        ' 200602 produces 200512, 200601 and 200602.
        Do While iCompet <= iMesCompetFim
            If iCompet = iMesCompetIni Then
                Sqln = Sqln & " AND (fihDataCompet = " & iCompet
            Else
                Sqln = Sqln & " OR  fihDataCompet = " & iCompet
            End If
            iMes = iMes + 1
            If iMes = 13 Then
                iMes = 1
                iAno = iAno + 1
            End If
            iCompet = iAno & VB6Methods.Format6(iMes, "0#", 0, 0)
        Loop
        Sqln = Sqln & ")"

        If iTodas = -1 Then
            For i = 1 To iAchei
                If i = 1 Then
                    Sqln = Sqln & " AND (fihTipoFolhaSecund = '" & Replace(vtTpFol(i), "'", "''") & "'"
                Else
                    Sqln = Sqln & " OR fihTipoFolhaSecund = '" & Replace(vtTpFol(i), "'", "''") & "'"
                End If
            Next
            If iAchei > 0 Then Sqln = Sqln & ")"
        End If

        If opAbrang(1).Value = True Then
            ' Val reads the leading number of the branch combo text, so an entry that starts with
            ' "3" filters on branch 3.
            Sqln = Sqln & " AND fihNroFilial = " & Val(cbFilial.Text)
        End If

        'TRECHO ALTERADO EM 31/10/2006
        'conf. oficio 370 - srfp
        If opCrIdent(0).Value = True Then   'Cred ident=fato gerador
            ' With opCrIdent(0), opEnqFol(0) limits rows to a start of vigência between the two
            ' dates, and any other opEnqFol choice adds no date filter beyond the competence list.
            ' opCrIdent(1) filters by payment date instead, with the competence list widened by
            ' two months on each side.
            If opEnqFol(0).Value = True Then
                Sqln = Sqln & " AND  fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(txeDataInicio.Text, HSIS.BDClasse)
                Sqln = Sqln & " AND " & oLib.CR_FormatData(txeDataFinal.Text, HSIS.BDClasse)
            End If
        Else
            Sqln = Sqln & " AND  fihDataPagto BETWEEN " & oLib.CR_FormatData(txeDataInicio.Text, HSIS.BDClasse)
            Sqln = Sqln & " AND " & oLib.CR_FormatData(txeDataFinal.Text, HSIS.BDClasse)
        End If
        Sql = "SELECT Count(*) AS C" & Sqln
        dsethd = HSIS.BDConexao.Execute(Sql, , 0)
        nRegs = 0
        ' Prefixing 0 turns a Null count into "0" and a count of 12 into "012", and both convert
        ' cleanly to Integer.
        If Not dsethd.EOF Then nRegs = 0 & dsethd.Fields("c").Value
        If nRegs = 0 Then
            iRet = oErr.CR_Msg(289, 16, "Crítica")
            GoTo Rel_Fim
        End If
        ' This is the percentage per header row. With 400 rows each step is 0.25, so the bar reads
        ' 50 after row 200.
        vrPercRegsOk = 100 / nRegs
        iConta = 0

        '*************************************************************
        'CONSULTA SQL PRINCIPAL para DETALHES das Fichas Financeiras
        '*************************************************************
        Sql = "SELECT  FICHAFINANC_HEADER.*, FILIAL.*,"
        Sql = Sql & " PESSOA_PESS.pesNomeExtenso, PESSOA_FISICA.pfiDataNascim, PESSOA_FISICA.pfiCPFNumeroDigito,"
        Sql = Sql & " PESSOA_FISICA.pfiPISNumeroDigito, PESSOA_FUNC.pfuCategTrab,"
        Sql = Sql & " PESSOA_FUNC.pfuDtInicioContrato, PESSOA_FIS_FUNC.pffDtRescisao, LOTACAO.lotDenominacao"
        Sql = Sql & Sqln
        ' Ordering by person and then payment date keeps each worker's rows together, which the
        ' person-change test in the loop relies on.
        Sql = Sql & " ORDER BY fihCodPessoa ASC, fihDataPagto ASC"
        dsethd = HSIS.BDConexao.Execute(Sql, , 0)

        iRet = CR_fSetProgresso("Portaria MPS/SRP 58/2005...", 2, "Inicializando  Fase 1/2... ", "", 0)
        vrNrSeq = 0
        vrTpFolha = ""
        ' Reading the first row before the loop works because the count above proved that the
        ' result is not empty.
        mesProc = Month(dsethd.Fields("fihDataPagto").Value)
        vrValor425 = 0
        vrValor2 = 0
        vlBaseIR_DF = 0
        vlBasePS_DF = 0

        ' Record counters start at zero for this run. This method increments the K300 and K250
        ' counters, and TtRegBlK for every block K line it saves.
        TtReg0000 = 0
        TtReg0001 = 0
        TtReg0100 = 0
        TtReg0990 = 0
        TtRegK001 = 0
        TtRegK050 = 0
        TtRegK100 = 0
        TtRegK150 = 0
        TtRegK200 = 0
        TtRegK250 = 0
        TtRegK300 = 0
        TtRegK990 = 0
        TtReg9000 = 0
        TtReg9900 = 0
        TtReg9990 = 0
        TtReg9999 = 0
        TtRegBl0 = 0
        TtRegBlK = 0
        TtRegBl9 = 0

        ' Holds one flag slot per rubric code from 0 to 5000, set below for each rubric written to
        ' a K300.
        ReDim vtRubGer(5000) 'Guarda cod. rubricas +utilizadas para consistir o Reg.k100
        NroCnpj = 0
        nFilial = 0

        ' These records are generated once, before any header row; a -1 result from any generator
        ' aborts through Rel_Fim.
        iRetorno = fGeraReg0001()
        If iRetorno = -1 Then GoTo Rel_Fim

        iRetorno = fGeraReg0100()
        If iRetorno = -1 Then GoTo Rel_Fim

        iRetorno = fGeraRegK001()
        If iRetorno = -1 Then GoTo Rel_Fim

        vrCodPessoa = 0
        Do While Not dsethd.EOF 'Enquanto não for fim do arquivo
            ' nFilial starts at 0, so the first row always produces a 0000 record; after that, one
            ' is produced whenever the branch differs from the previous row's branch.
            If nFilial <> dsethd.Fields("fihNroFilial").Value Then
                iRetorno = fGeraReg0000()
                If iRetorno = -1 Then GoTo Rel_Fim
                nFilial = dsethd.Fields("fihNroFilial").Value
            End If

            ' On a new person the rescission date and category become the baseline and one K050 is
            ' written. Control then jumps to Le_Rubrica, skipping the change detection used for
            ' later rows of the same person.
            If dsethd.Fields("fihCodPessoa").Value <> vrCodPessoa Then
                ' A rescission is ignored when it is Null or later than the header's end of
                ' vigência. Dates are compared as yyyy/mm/dd strings, whose text order matches
                ' date order.
                If IsDBNull(dsethd.Fields("pffDtRescisao").Value) Then
                    dataRescAnt = ""
                ElseIf VB6Methods.Format6(dsethd.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(dsethd.Fields("fihDtFimVigencia").Value, "yyyy/mm/dd", 0, 0) Then
                    dataRescAnt = ""
                Else
                    dataRescAnt = dsethd.Fields("pffDtRescisao").Value
                End If
                dataResc = dataRescAnt
                iRet = oModObj.CR_fGetCodOcorrGFIP(dsethd.Fields("fihCodPessoa").Value, dsethd.Fields("fihDtInicVigencia").Value, dsethd.Fields("fihDtFimVigencia").Value, categ, 1)
                ' When categ is blank after the lookup, the worker's registered category is used
                ' instead, or an empty string when that is Null.
                If Trim(categ) = "" Then categ = If(IsDBNull(dsethd.Fields("pfuCategTrab").Value), "", dsethd.Fields("pfuCategTrab").Value)
                categAnt = categ

                vrCodPessoa = dsethd.Fields("fihCodPessoa").Value
                iRetorno = fGeraRegK050()
                If iRetorno = -1 Then GoTo Rel_Fim
                GoTo Le_Rubrica
            End If

            ' For later rows of the same person, another K050 is written only when the effective
            ' rescission date or the category differs from the last one written.
            atualiz = 0
            If IsDBNull(dsethd.Fields("pffDtRescisao").Value) Then
                dataResc = ""
            ElseIf VB6Methods.Format6(dsethd.Fields("pffDtRescisao").Value, "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(dsethd.Fields("fihDtFimVigencia").Value, "yyyy/mm/dd", 0, 0) Then
                dataResc = ""
            Else
                dataResc = dsethd.Fields("pffDtRescisao").Value
            End If
            If dataResc <> dataRescAnt Then
                atualiz = 1
                dataRescAnt = dataResc
            End If
            'Capturar o CodOcorrGFIP
            iRet = oModObj.CR_fGetCodOcorrGFIP(dsethd.Fields("fihCodPessoa").Value, dsethd.Fields("fihDtInicVigencia").Value, dsethd.Fields("fihDtFimVigencia").Value, categ, 1)
            If Trim(categ) = "" Then categ = If(IsDBNull(dsethd.Fields("pfuCategTrab").Value), "", dsethd.Fields("pfuCategTrab").Value)
            If categ <> categAnt Then
                atualiz = 1
                categAnt = categ
            End If

            If atualiz = 1 Then
                iRetorno = fGeraRegK050()
                If iRetorno = -1 Then GoTo Rel_Fim
            End If

Le_Rubrica:
            ' Writes one K100 per header row, before that row's details.
            iRetorno = fGeraRegK100()
            If iRetorno = -1 Then GoTo Rel_Fim

            '**********************************************
            'Cria consulta SQL de Detalhes de Ficha Financeira
            '**********************************************
            Sqln = " FROM FICHAFINANC_HEADER, FICHAFINANC_DETALHE, RUBRICA "
            ' Selects the detail lines of this exact header row by joining on the six key columns
            ' and fixing each to the header's values.
            Sqln = Sqln & " WHERE "
            Sqln = Sqln & " fihCodPessoa = finCodPessoa"
            Sqln = Sqln & " AND fihDataCompet = finDataCompet"
            Sqln = Sqln & " AND fihTipoFolha = finTipoFolha"
            Sqln = Sqln & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
            Sqln = Sqln & " AND fihDtInicVigencia = finDtInicVigencia"
            Sqln = Sqln & " AND fihCaracFolha = finCaracFolha" '04/08/06
            ' Header key values are embedded directly from dsethd; the start-of-vigência date goes
            ' through CR_FormatData for the database class in use.
            Sqln = Sqln & " AND fihCodPessoa = " & dsethd.Fields("fihCodPessoa").Value
            Sqln = Sqln & " AND fihDataCompet = " & dsethd.Fields("fihDataCompet").Value
            Sqln = Sqln & " AND fihTipoFolha = '" & dsethd.Fields("fihTipoFolha").Value & "'"
            Sqln = Sqln & " AND fihTipoFolhaSecund = '" & dsethd.Fields("fihTipoFolhaSecund").Value & "'"
            Sqln = Sqln & " AND fihDtInicVigencia = " & oLib.CR_FormatData(dsethd.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
            Sqln = Sqln & " AND fihCaracFolha = " & dsethd.Fields("fihCaracFolha").Value
            Sqln = Sqln & " AND finCodigoRubrica = rubCodigoRubrica"
            ' Principal mode takes only P and D rubrics, adding 650 when chkProcRub650 is ticked.
            ' Auxiliary mode also takes A rubrics and, when the box is clear, excludes 650
            ' explicitly.
            If chkInclAux.Value = 0 Then ' Considera rubricas principais e
                'desc./prov.ferias solic. pelo user.
                If chkProcRub650.Value = 1 Then
                    Sqln = Sqln & " AND (rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
                Else
                    Sqln = Sqln & " AND (rubTipo = 'P' OR rubTipo = 'D')"
                End If
            Else 'TRECHO ALTERADO EM 09/05/2006
                'AND IF = Provisão/Desc.Férias
                If chkProcRub650.Value = 1 Then
                    Sqln = Sqln & " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D' OR rubCodigoRubrica = 650)"
                Else
                    Sqln = Sqln & " AND (rubTipo = 'A' OR rubTipo = 'P' OR rubTipo = 'D')"
                    Sqln = Sqln & " AND rubCodigoRubrica <> 650"
                End If
            End If
            ' Zero and negative amounts are filtered out here; the loop also skips values that
            ' CR_fFormataValor turns into zero.
            Sqln = Sqln & " AND finValorMonetario > 0"

            Sql = "SELECT  FICHAFINANC_HEADER.*, FICHAFINANC_DETALHE.*, RUBRICA.rubTipo"
            Sql = Sql & Sqln
            ' Ascending rubric order puts 425 before 650 within a header, so vrValor425 is already
            ' known when 650 is reduced below.
            Sql = Sql & " ORDER BY finCodigoRubrica ASC"
            dset = HSIS.BDConexao.Execute(Sql, , 0)

            If Not dset.EOF Then
                ' Resetting mesProc to 0 on a new person forces the first detail row to clear the
                ' 425 and 650 amounts left over from the previous person.
                If dset.Fields("fihCodPessoa").Value <> iCodPessoa Then
                    mesProc = 0
                    iCodPessoa = dset.Fields("fihCodPessoa").Value
                End If

                Do While Not dset.EOF 'Enquanto não for fim do arquivo
                    vrValor = oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
                    If vrValor = 0 Then GoTo Proximo_Reg

                    mesPagto = Month(dset.Fields("fihDataPagto").Value)
                    ' The 425 and 650 amounts belong to one payment month, so a change of month
                    ' clears them.
                    If mesPagto <> mesProc Then
                        vrValor425 = 0
                        vrValor2 = 0
                        mesProc = Month(dset.Fields("fihDataPagto").Value)
                    End If

                    If dset.Fields("finCodigoRubrica").Value = 425 Then
                        vrValor425 = oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
                    End If

                    ' Rubric 650 is written net of rubric 425 and floored at zero. For example,
                    ' 650 = 1000.00 and 425 = 300.00 gives 700.00, while 425 = 1200.00 gives 0,
                    ' and the row is then skipped without a K300.
                    If dset.Fields("finCodigoRubrica").Value = 650 Then
                        vrValor2 = oLib.CR_fFormataValor(dset.Fields("finValorMonetario").Value)
                        'TRECHO INCLUÍDO em 09/05/2006
                        If vrValor425 <> 0 Then
                            vrValor2 = VB6Methods.Format6(vrValor2 - vrValor425, "#,##0.00", 0, 0)
                        End If
                        If vrValor2 < 0 Then vrValor2 = 0 'If Prov.Fér.<0 then Prov.Fér.=0
                        If vrValor2 = 0 Then GoTo Proximo_Reg
                    End If

Gera_Arq:
                    '---------------------
                    '>>>> REGISTRO K300 <<<<
                    '---------------------
                    If dset.Fields("fihTipoFolhaSecund").Value <> vrTpFolha Then
                        ' vrTpFolha caches the last secondary payroll type across header rows, so
                        ' CR_fGetTipoFolha runs only when the type changes; otherwise iTpFolha
                        ' keeps its previous value.
                        iTpFolha = oModObj.CR_fGetTipoFolha(P_EmpTpFolha, dset.Fields("fihTipoFolhaSecund").Value)
                        vrTpFolha = dset.Fields("fihTipoFolhaSecund").Value
                    End If
                    '****************************************
                    'Prepara variáveis para montar o Reg.K300
                    '****************************************
                    Call sInicializaK300()
Gera_Prov:

                    'Identificação do registro
                    RegK300.REG.Value = "K300"

                    ' The branch CNPJ is padded to 14 digits; when it is Null the field keeps
                    ' whatever sInicializaK300 set.
                    If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then
                        RegK300.CNPJ.Value = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                    End If

                    'Indicador do Tipo de Folha de Pagamento
                    If iTpFolha = 1 Then 'Folha mensal
                        ' Type 1 gives indicator 1, or 4 when fihCaracFolha is nonzero. Type 2
                        ' gives 3. Type 5 gives 2, or 5 when fihCaracFolha is nonzero. Every other
                        ' type gives 6. K250 repeats the same table below.
                        If dsethd.Fields("fihCaracFolha").Value = 0 Then
                            RegK300.IND_FL.Value = "1"
                        Else
                            RegK300.IND_FL.Value = "4"
                        End If
                    ElseIf iTpFolha = 2 Then '13o.Salário do Trabalhador
                        RegK300.IND_FL.Value = "3"
                    ElseIf iTpFolha = 5 Then 'Antecipação de 13o.Salário
                        If dsethd.Fields("fihCaracFolha").Value = 0 Then
                            RegK300.IND_FL.Value = "2"
                        Else
                            RegK300.IND_FL.Value = "5"
                        End If
                    Else
                        RegK300.IND_FL.Value = "6"
                    End If

                    'Código do Registro do Trabalhador
                    If opRegEmp(0).Value Then
                        ' With opRegEmp(0) the worker is identified by the internal person code;
                        ' otherwise the external registration number is used.
                        RegK300.COD_REG_TRAB = dset.Fields("fihCodPessoa").Value
                    Else
                        RegK300.COD_REG_TRAB = dset.Fields("fihNroMatrExterno").Value
                    End If

                    'Data da Competência a que se refere o pagamento
                    RegK300.DT_COMP.Value = VB6Methods.Format6(Month(dset.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dset.Fields("fihDtInicVigencia").Value), "000#", 0, 0)

                    'Código de Rubrica utilizado na Ficha Financeira
                    If dset.Fields("finCodigoRubrica").Value = 650 Then
                        ' The amount is formatted to 18 characters with two decimals, then rebuilt
                        ' with a comma: 1234.5 becomes "000000000001234,50", whatever decimal
                        ' separator Format produced.
                        RegK300.VL_PROV_DESC = Strings.Left(VB6Methods.Format6(vrValor2, "000000000000000.00", 0, 0), 15) & "," & Strings.Right(VB6Methods.Format6(vrValor2, "000000000000000.00", 0, 0), 2)
                        ' With chkInclAux = 0, one 650 row can yield two K300 records, one under
                        ' the txDesc code and one under the txProv code. Which branch runs depends
                        ' on COD_RUBRICA: empty on the first pass, the txDesc code on the second.
                        If chkInclAux.Value = 0 Then ' Rubr. principal
                            'Identificador de provisão ou desconto
                            If Trim(RegK300.COD_RUBRICA) = Trim(txDesc.Text) Then
                                RegK300.IND_PROV_DESC.Value = "P" 'Rubrica de Provisão
                                RegK300.COD_RUBRICA = txProv.Text
                            Else
                                RegK300.IND_PROV_DESC.Value = "D" 'Rubrica de Desconto
                                RegK300.COD_RUBRICA = txDesc.Text
                            End If
                        Else
                            ' In auxiliary mode 650 is written like any other rubric, with its own
                            ' code and type.
                            RegK300.IND_PROV_DESC.Value = dset.Fields("rubTipo").Value
                            RegK300.COD_RUBRICA = dset.Fields("finCodigoRubrica").Value
                        End If
                    Else
                        ' The 0 prefix turns a Null amount into 0 before CR_fFormataValor.
                        RegK300.VL_PROV_DESC = Strings.Left(VB6Methods.Format6(oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value), "000000000000000.00", 0, 0), 15) & "," & Strings.Right(VB6Methods.Format6(oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value), "000000000000000.00", 0, 0), 2)

                        'Identificador de provisão ou desconto
                        RegK300.IND_PROV_DESC.Value = dset.Fields("rubTipo").Value

                        'Código de Rubrica utilizado na Ficha Financeira
                        RegK300.COD_RUBRICA = dset.Fields("finCodigoRubrica").Value
                    End If

                    ' The income-tax indicator comes from the subgroup: 11, 12 and 19 give 1, 2
                    ' and 9, and the amount is added to or subtracted from the header's IR base by
                    ' the S/D flag. Other rubrics get 3 and leave the base unchanged.
                    If vrCodSubGrupoIncid(dset.Fields("finCodigoRubrica").Value) = 11 Or _
                        vrCodSubGrupoIncid(dset.Fields("finCodigoRubrica").Value) = 12 Or _
                        vrCodSubGrupoIncid(dset.Fields("finCodigoRubrica").Value) = 19 Then
                        RegK300.IND_BASE_IRRF.Value = Int(vrCodSubGrupoIncid(dset.Fields("finCodigoRubrica").Value) - 10)
                        If vrRubrGrupoOpera(dset.Fields("finCodigoRubrica").Value) = "D" Then
                            vlBaseIR_DF = vlBaseIR_DF - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                        Else
                            vlBaseIR_DF = vlBaseIR_DF + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                        End If
                    Else
                        RegK300.IND_BASE_IRRF.Value = "3"
                    End If

                    'Base Previd. Soc. dos Empreg.(21)
                    If vrCodSubGrupoAux(dset.Fields("finCodigoRubrica").Value) = 21 Then
                        ' Social-security indicator: 21, 22 and 29 give 1, 2 and 9, or 7 when the
                        ' flag is D, and only these three change the PS base. 23 to 26 give 3 to 6
                        ' and leave the base unchanged; 27, 28 and rubrics outside the group give
                        ' 8.
                        If vrRubrAuxOpera(dset.Fields("finCodigoRubrica").Value) = "D" Then
                            RegK300.IND_BASE_PS.Value = "7"
                            vlBasePS_DF = vlBasePS_DF - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                        Else
                            RegK300.IND_BASE_PS.Value = "1"
                            vlBasePS_DF = vlBasePS_DF + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                        End If
                        'Base Previd. Soc. dos Diretores Empreg.(22)
                    ElseIf vrCodSubGrupoAux(dset.Fields("finCodigoRubrica").Value) = 22 Then
                        If vrRubrAuxOpera(dset.Fields("finCodigoRubrica").Value) = "D" Then
                            RegK300.IND_BASE_PS.Value = "7"
                            vlBasePS_DF = vlBasePS_DF - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                        Else
                            RegK300.IND_BASE_PS.Value = "2"
                            vlBasePS_DF = vlBasePS_DF + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                        End If
                        'Base Complem.da Previd.Social Debit.Tomador(23)
                    ElseIf vrCodSubGrupoAux(dset.Fields("finCodigoRubrica").Value) = 23 Then
                        RegK300.IND_BASE_PS.Value = "3"
                        'Base Contrib.para Previd.Social(24)
                    ElseIf vrCodSubGrupoAux(dset.Fields("finCodigoRubrica").Value) = 24 Then
                        RegK300.IND_BASE_PS.Value = "4"
                        'Base Retenção para Arrec. de Previd.Social(25)
                    ElseIf vrCodSubGrupoAux(dset.Fields("finCodigoRubrica").Value) = 25 Then
                        RegK300.IND_BASE_PS.Value = "5"
                        'Base Previd.Social Rec.Ter.Contrib.Sobre Empreg.(26)
                    ElseIf vrCodSubGrupoAux(dset.Fields("finCodigoRubrica").Value) = 26 Then
                        RegK300.IND_BASE_PS.Value = "6"
                        'Base Previd.Social Rec.Ter.Cont.Sobre Autônomos(29)
                    ElseIf vrCodSubGrupoAux(dset.Fields("finCodigoRubrica").Value) = 29 Then
                        If vrRubrAuxOpera(dset.Fields("finCodigoRubrica").Value) = "D" Then
                            RegK300.IND_BASE_PS.Value = "7"
                            vlBasePS_DF = vlBasePS_DF - oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                        Else
                            RegK300.IND_BASE_PS.Value = "9"
                            vlBasePS_DF = vlBasePS_DF + oLib.CR_fFormataValor(0 & dset.Fields("finValorMonetario").Value)
                        End If
                        'Base Demais Situações(8)
                    Else ' podem ser outras rubricas que sao incidentes de outras rubricas...
                        RegK300.IND_BASE_PS.Value = "8"
                    End If

                    'TRECHO INCLUÍDO EM 09/05/2006
                    If RegK300.IND_PROV_DESC.Value = "A" Then
                        ' An auxiliary rubric outside both base groups is dropped. It gets no K300
                        ' and no vtRubGer flag, and the bases were never changed for it.
                        If RegK300.IND_BASE_IRRF.Value = "3" And RegK300.IND_BASE_PS.Value = "8" Then
                            GoTo Proximo_Reg
                        End If
                    End If

                    ' Val(COD_RUBRICA) is the code actually written, so for 650 in principal mode
                    ' the txDesc and txProv codes are flagged rather than 650.
                    vtRubGer(Val(RegK300.COD_RUBRICA)) = 1 'Guarda o cod.rubrica +utilizado
                    '                                        'para consistir o Reg.k100
                    RegK300.VL_PROV_DESC = fAjustaValor(RegK300.VL_PROV_DESC)

                    ' Fields are joined with Chr(124), the pipe character, in record-layout order.
                    RegK300x = RegK300.REG.Value & Chr(124) & _
                    RegK300.CNPJ.Value & Chr(124) & _
                    RegK300.IND_FL.Value & Chr(124) & _
                    RegK300.COD_REG_TRAB & Chr(124) & _
                    RegK300.DT_COMP.Value

                    RegK300x = RegK300x & Chr(124) & _
                                RegK300.COD_RUBRICA & Chr(124) & _
                                RegK300.VL_PROV_DESC & Chr(124) & _
                                RegK300.IND_PROV_DESC.Value & Chr(124) & _
                                RegK300.IND_BASE_IRRF.Value & Chr(124) & _
                                RegK300.IND_BASE_PS.Value

                    ' vrNrSeq increases by one for each K300 or K250 saved and continues across
                    ' header rows; the auxiliary keys are fixed for each record type.
                    vrNrSeq = vrNrSeq + 1
                    With oMan
                        .CodEmpresa = HSIS.CodEmpresa
                        .ChavePrincipal = "K300"
                        .NroSequencia = vrNrSeq
                        .ChaveAux1 = "1"
                        .ChaveAux2 = "1"
                        .ChaveAux3 = "1"
                        .ChaveAux4 = "3"
                        .RegParte1 = RegK300x
                        .Salva(1)
                        ' A nonzero Retorno from Salva aborts the whole run.
                        If .Retorno <> 0 Then
                            GoTo Rel_Fim
                        End If
                    End With
                    TtRegK300 = TtRegK300 + 1
                    TtRegBlK = TtRegBlK + 1

                    If chkInclAux.Value = 0 Then
                        ' This jumps back to Gera_Prov, past sInicializaK300, for the same 650 row
                        ' without calling MoveNext. The row is then written again under the other of
                        ' the two user-chosen codes.
                        If dset.Fields("finCodigoRubrica").Value = 650 And Trim(RegK300.COD_RUBRICA) = Trim(txDesc.Text) And RegK300.IND_PROV_DESC.Value = "D" Then
                            GoTo Gera_Prov
                        End If
                    End If
Proximo_Reg:
                    dset.MoveNext()
                Loop

                '----------------------------
                '>>>> GRAVA REGISTROS K250 <<<<
                '----------------------------
                '****************************************
                'Prepara variáveis para montar o Reg.K250
                '****************************************
                Call sInicializaK250()

                'Identificação do registro
                RegK250.REG.Value = "K250"

                ' K250 summarises the header row from dsethd fields and the bases built up by its
                ' K300 lines. It is written only when the detail query returned rows.
                If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then
                    RegK250.CNPJ.Value = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
                End If

                'Indicador do Tipo de Folha de Pagamento
                If iTpFolha = 1 Then 'Folha mensal
                    If dsethd.Fields("fihCaracFolha").Value = 0 Then
                        RegK250.IND_FL.Value = "1"
                    Else
                        RegK250.IND_FL.Value = "4"
                    End If
                ElseIf iTpFolha = 2 Then '13o.Salário
                    RegK250.IND_FL.Value = "3" '13o.Salário
                ElseIf iTpFolha = 5 Then
                    If dsethd.Fields("fihCaracFolha").Value = 0 Then
                        RegK250.IND_FL.Value = "2" '13o.Adiantamento
                    Else
                        RegK250.IND_FL.Value = "5"
                    End If
                Else
                    RegK250.IND_FL.Value = "6"
                End If

                'COD_LTC (L)
                If Not IsDBNull(dsethd.Fields("fihCodLotacao").Value) Then
                    RegK250.COD_LTC = dsethd.Fields("fihCodLotacao").Value
                End If

                'Código Registro Trab.
                If opRegEmp(0).Value Then
                    RegK250.COD_REG_TRAB = dsethd.Fields("fihCodPessoa").Value
                Else
                    RegK250.COD_REG_TRAB = dsethd.Fields("fihNroMatrExterno").Value
                End If

                'Data da Competência
                RegK250.DT_COMP.Value = VB6Methods.Format6(Month(dsethd.Fields("fihDtInicVigencia").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("fihDtInicVigencia").Value), "000#", 0, 0)

                'Data Pagto.
                RegK250.DT_PGTO.Value = VB6Methods.Format6(Day(dsethd.Fields("fihDataPagto").Value), "0#", 0, 0) & VB6Methods.Format6(Month(dsethd.Fields("fihDataPagto").Value), "0#", 0, 0) & VB6Methods.Format6(Year(dsethd.Fields("fihDataPagto").Value), "0#", 0, 0)

                'Código de Ocup.Cargo Trab.
                If Not IsDBNull(dsethd.Fields("fihCodCargo").Value) Then
                    ' The CBO code is left-padded to seven digits, so "12345" becomes "0012345".
                    ' The CBO and the cargo name keep their initial values when fihCodCargo is
                    ' Null.
                    sCodCBO = oModObj.CR_f76GetCodCBO(HSIS.CodEmpresa, dsethd.Fields("fihCodCargo").Value, 0)
                    RegK250.COD_CBO.Value = Strings.Right("0000000" & sCodCBO, 7)

                    RegK250.DESC_CARGO = oModObj.CR_f76GetNomeCargo(P_EmpCargo, dsethd.Fields("fihCodCargo").Value)
                End If

                RegK250.QTD_DEP_IR = dsethd.Fields("fihDepIRRF").Value

                'Quantidade de Dependentes p/Fim Salário Fam.
                RegK250.QTD_DEP_SF = dsethd.Fields("fihDepSalFamilia").Value

                'Valor da Base de Cálculo do IRRF
                If vlBaseIR_DF < 0 Then vlBaseIR_DF = 0
                ' Negative bases are reported as zero. Both accumulators are then reset, so the
                ' next header row starts from zero.
                If vlBasePS_DF < 0 Then vlBasePS_DF = 0

                RegK250.VL_BASE_IRRF = Strings.Left(VB6Methods.Format6(vlBaseIR_DF, "000000000000000.00", 0, 0), 15) & "," & Strings.Right(VB6Methods.Format6(vlBaseIR_DF, "000000000000000.00", 0, 0), 2)

                'Valor da Base de Cálculo da Contrib. Prev. Social
                RegK250.VL_BASE_PS = Strings.Left(VB6Methods.Format6(vlBasePS_DF, "000000000000000.00", 0, 0), 15) & "," & Strings.Right(VB6Methods.Format6(vlBasePS_DF, "000000000000000.00", 0, 0), 2)

                'Zera Bases p/p/o Reg.seguinte
                vlBaseIR_DF = 0
                vlBasePS_DF = 0

                RegK250.VL_BASE_IRRF = fAjustaValor(RegK250.VL_BASE_IRRF)
                RegK250.VL_BASE_PS = fAjustaValor(RegK250.VL_BASE_PS)

                RegK250x = RegK250.REG.Value & Chr(124) & _
                RegK250.CNPJ.Value & Chr(124) & _
                RegK250.IND_FL.Value & Chr(124) & _
                RegK250.COD_LTC & Chr(124) & _
                RegK250.COD_REG_TRAB

                RegK250x = RegK250x & Chr(124) & _
                RegK250.DT_COMP.Value & Chr(124) & _
                RegK250.DT_PGTO.Value & Chr(124) & _
                RegK250.COD_CBO.Value & Chr(124) & _
                RegK250.DESC_CARGO & Chr(124) & _
                RegK250.QTD_DEP_IR

                RegK250x = RegK250x & Chr(124) & _
                            RegK250.QTD_DEP_SF & Chr(124) & _
                            RegK250.VL_BASE_IRRF & Chr(124) & _
                            RegK250.VL_BASE_PS

                vrNrSeq = vrNrSeq + 1
                With oMan
                    .CodEmpresa = HSIS.CodEmpresa
                    .ChavePrincipal = "K250"
                    .NroSequencia = vrNrSeq
                    .ChaveAux1 = "1"
                    .ChaveAux2 = "1"
                    .ChaveAux3 = "1"
                    .ChaveAux4 = "3"
                    .RegParte1 = RegK250x
                    .Salva(1)
                    If .Retorno <> 0 Then
                        GoTo Rel_Fim
                    End If
                End With
                TtRegK250 = TtRegK250 + 1
                TtRegBlK = TtRegBlK + 1
            End If

            ' iConta counts header rows, matching nRegs from the count query.
            iConta = iConta + 1

            iRet = CR_fSetProgresso("Portaria MPS/SRP 58/2005...", 1, "Processando Fase 1/2...", "", iConta * vrPercRegsOk)

            dsethd.MoveNext()
        Loop

        ' Closing records follow in a fixed order: 0990 after every 0000 record, then the
        ' accumulated K150 and K200, then K990 and the 9000 to 9999 records. Any -1 aborts.
        iRetorno = fGeraReg0990()
        If iRetorno = -1 Then GoTo Rel_Fim

        'acumula o reg. k150...
        iRetorno = fGeraRegK150()
        If iRetorno = -1 Then GoTo Rel_Fim

        'acumula o reg. k200...
        iRetorno = fGeraRegK200()
        If iRetorno = -1 Then GoTo Rel_Fim

        iRetorno = fGeraRegK990()
        If iRetorno = -1 Then GoTo Rel_Fim

        iRetorno = fGeraReg9000()
        If iRetorno = -1 Then GoTo Rel_Fim

        iRetorno = fGeraReg9900()
        If iRetorno = -1 Then GoTo Rel_Fim

        iRetorno = fGeraReg9990()
        If iRetorno = -1 Then GoTo Rel_Fim

        iRetorno = fGeraReg9999()
        If iRetorno = -1 Then GoTo Rel_Fim

        ' This is the last step; Rel_Fim follows whatever it returns.
        iRetorno = fGravaTxMANAD()

Rel_Fim:
        ' Rel_Fim is the single exit after the file dialog. It closes the file only if it was
        ' opened, resets the progress display and restores the mouse pointer.
        If iArqAberto = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If
        CR_sResetProgresso()
        Refresh()
        MousePointer = 0

        Exit Sub

Trata_Erro:
        Select Case Err.Number
            ' Only a cancelled save dialog arrives here as 32755. The file is not open yet, so
            ' resetting the pointer is enough and the method ends.
            Case 32755 'Botão Cancelar
                MousePointer = 0
            Case Else
                ' CR_TrataErros decides the recovery: 4 re-runs the failing statement, 5 continues
                ' with the next one, and any other result leaves through Rel_Fim.
                iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Portaria MPS/SRP 58/2005")
                Select Case iRet
                    Case 4 : Resume
                    Case 5 : Resume Next
                End Select
                Resume Rel_Fim
                Resume
        End Select

    End Sub

End Class
