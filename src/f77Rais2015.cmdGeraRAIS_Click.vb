' Generates the RAIS text file from this form. It first checks the inputs on three tabs and asks
' for an output path. It then processes either the logged-in company or, when chkGlobal is
' checked, each company in the security restriction list. For each company, phases 1 and 2 fill
' RAIS_TRAB through oRaisTrab with people taken from external registrations and from movement
' history. Phase 3 turns each RAIS_TRAB person into one oRais row per distinct link, plus negative
' rows for branches with nobody, and phase 4 reads RAIS back and calls fGeraReg0, fGeraReg1 and
' fGeraReg2 at header points, at branch or link breaks and per row, with fGeraReg9 at the end.
' Control moves between labels by GoTo, shared state such as vtVinc, vtRaisGlo, vtVincRais,
' vrRegDisq and the handle ArqMagto links it to the helpers it calls, and any helper returning -1
' ends the run at Fim.
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VBRUN.CheckBoxConstants
Imports VBLibrary.VBRUN.MousePointerConstants
Imports CRLib80.CRBiblioteca

Partial Friend Class f77Rais2015
    Inherits VBLibrary.VB6Form
    ''' <summary>
    ''' Each failed check returns early after switching SSTab1 to the tab that holds the field and
    ''' usually focusing it. Nothing is opened or deleted until every check has passed, because the
    ''' Exclui deletions come only after the save dialog and the file open succeed.
    ''' </summary>
    Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click

        Dim sngFator As Single
        Dim lContReg As Integer
        ' Holds return codes for the NovoDisco1 block, which is reached by GoTo and behaves like a
        ' subroutine. Code 1 means that control continues at NovoReg9 after the next volume is
        ' open. Popping an empty stack is guarded by raising error 3, the runtime's "Return
        ' without GoSub" code.
        Dim stkRetorno As Stack(Of Integer) = New Stack(Of Integer)
        Dim iRet As Short
        Dim z As Short
        Dim w As Short
        Dim I1 As Short
        Dim iQtdTpPess As Short
        Dim sAux As String = ""
        Dim sNomeArq As String = ""
        Dim iPrimReg As Short
        Dim vrSalario As Double
        Dim sNroDoc As String = ""
        Dim SQL As String = ""
        Dim iArqAberto As Short
        Dim iCancelado As Short
        Dim iNroDisq As Short
        Dim lTotReg As Integer
        Dim sFrom As String = ""
        Dim bAchou As Boolean
        Dim sCPF As String = ""
        Dim sParGlobal As String = ""
        Dim iVinc As Short
        Dim iMesVinc As Short
        Dim vDtRef As Object = Nothing
        Dim bRet As Boolean
        Dim sLotacao As String = ""
        Dim sLotacao2 As String = ""
        Dim vDtLotacao As Object = Nothing
        Dim sParFil As String = ""
        Dim iMesIni As Short
        Dim iMesFim As Short
        Dim Aux As Object = Nothing
        Dim dblValor As Double
        Dim sSind1 As String = ""
        Dim vlrContribAssoc As Double
        Dim sSind2 As String = ""
        ' Holds the person's name at a width of 52 before accents are removed. Nome later keeps at
        ' most the first 52 characters of the trimmed result.
        Dim fsNome As New VBLibrary.VB6FixedString(52)
        Dim sNomeSemAcento As String = ""
        Dim cont As Short
        Dim Codfil As Short
        Dim CodigoEmpr As String
        Dim iRetorno As Integer

        ' Every runtime error in the routine goes to TrataErro. That includes the dialog cancel
        ' and failures to open the output file, which TrataErro handles differently from other
        ' errors.
        On Error GoTo TrataErro

        ' The lowest accepted reference year depends on HSIS.CustomID: 2011 for "CST0090" and 2012
        ' for every other value, with 9999 as the upper bound in both cases. Val gives 0 for
        ' non-numeric text, so such text fails the lower bound.
        If CR77LibLogin.HSIS.CustomID = "CST0090" Then
            If Val(txeAnoRef.Text) < 2011 Or
                Val(txeAnoRef.Text) > 9999 Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 0
                txeAnoRef.SetFocus()
                Exit Sub
            End If
        Else
            If Val(txeAnoRef.Text) < 2012 Or
                Val(txeAnoRef.Text) > 9999 Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 0
                txeAnoRef.SetFocus()
                Exit Sub
            End If
        End If

        ' A valid rectification date is required only when option index 1 of opRaisRetif is
        ' chosen.
        If opRaisRetif(1).Value = True Then
            If IsDate6(txeDtRetif.Text) = False Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 0
                txeDtRetif.SetFocus()
                Exit Sub
            End If
        End If

        ' One of the two PAT options must be chosen. Index 0 later counts every link in the
        ' five-minimum-wage tallies, and index 1 counts only people whose user field, named by
        ' global parameter 8, holds "S".
        If opPartPAT(0).Value = False And opPartPAT(1).Value = False Then
            MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", vbInformation, "Crítica")
            SSTab1.Tab = 0
            Exit Sub
        End If

        ' The base value must be numeric and nonzero, because Lim5SM is derived from it and later
        ' compared with each salary.
        If IsNumeric6(txVal.Text) = False Or Val(txVal.Text) = 0 Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If

        ' Five times the base value, for example 1000 gives 5000. A link salary strictly above
        ' this counts under VincAc5SM, and a salary equal to it counts under Vinc5SM.
        Lim5SM = CDbl(txVal.Text) * 5

        ' With opGrupo(1) a group name is required, and focus goes to the picker button cmdPLst(4)
        ' instead of the text box. With opGrupo(0), vrCodGrupo is set to 8 just below.
        If opGrupo(1).Value = True Then
            If Trim(txDenomGrupo.Text) = "" Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 0
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        If opGrupo(0).Value = True Then
            vrCodGrupo = 8
        End If

        ' Collects the codes of the selected person types, which are the text before the first "-"
        ' of each list entry. For example, "F-Funcionário" gives "F". Every entry must contain a
        ' "-". vtTpPess is filled from index 1, and iQtdTpPess is its count.
        iQtdTpPess = 0
        For w = 0 To lstTpPes.ListCount - 1
            If lstTpPes.Selected(w) = True Then
                sAux = lstTpPes.List(w)
                z = InStr(sAux, "-")
                sAux = Strings.Left(sAux, z - 1)
                iQtdTpPess = iQtdTpPess + 1
                vtTpPess(iQtdTpPess) = sAux
            End If
        Next
        ' iQtdTpPess is at least 1 from here on, which keeps the "(" opened by the person-type filters in
        ' both phase queries balanced.
        If iQtdTpPess = 0 Then
            iRet = oErr.CR_Msg(264, 64, "Crítica")
            SSTab1.Tab = 1
            Exit Sub
        End If

        ' The generation date is checked on tab 1 after trimming, before any of the
        ' responsible-person fields on tab 2.
        If IsDate6(Trim(txeDtGeracao.Text)) = False Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 1
            txeDtGeracao.SetFocus()
            Exit Sub
        End If

        ' The responsible party's registration type decides which field must be filled: index 0
        ' needs txeCGC, index 1 needs txeCEI and index 2 needs txeCPF.
        If opTpPess(0).Value = False And opTpPess(1).Value = False And opTpPess(2).Value = False Then
            MsgBox6("Selecione o tipo de inscrição do responsável!", vbInformation, "Crítica")
            SSTab1.Tab = 2
            Exit Sub
        End If

        If opTpPess(0).Value = True Then
            If GetTextBoxValue(txeCGC) = "" Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txeCGC.SetFocus()
                Exit Sub
            End If
        ElseIf opTpPess(1).Value = True Then
            If GetTextBoxValue(txeCEI) = "" Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txeCEI.SetFocus()
                Exit Sub
            End If
        Else
            If GetTextBoxValue(txeCPF) = "" Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txeCPF.SetFocus()
                Exit Sub
            End If
            ' An 11-character CPF is checked with CR_fCalcDgCPF. Any other length skips that check
            ' and asks at once. In both cases the user may confirm and go on, and only a "yes"
            ' answer continues past a doubtful CPF.
            sCPF = GetTextBoxValue(txeCPF)
            If Len6(sCPF) = 11 Then
                If oLib.CR_fCalcDgCPF(sCPF) = False Then
                    iRet = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
                    If iRet <> vbYes Then
                        SSTab1.Tab = 2
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                iRet = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
                If iRet <> vbYes Then
                    SSTab1.Tab = 2
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        End If

        ' The responsible person's name and street are both required, and blank-only text counts
        ' as empty because of Trim.
        If Trim(txNomeResp.Text) = "" Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txNomeResp.SetFocus()
            Exit Sub
        End If

        If Trim(txEndRua.Text) = "" Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txEndRua.SetFocus()
            Exit Sub
        End If

        ' The state is optional. When it is typed, the box itself is converted to upper case, so
        ' the upper-case text is what is written, and it must have a description in the "ESTADO"
        ' table.
        If Trim(txEndEstado.Text) <> "" Then
            txEndEstado.Text = UCase(txEndEstado.Text)
            If oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
                iRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txEndEstado.SetFocus()
                Exit Sub
            End If
        End If


        ' The phone must be written as area code, dash, number. For example, "11-5555" gives
        ' DDDTelefone "11" and NroTelefone "5555". Both parts must be numeric, and Mid with the
        ' whole length as count takes everything after the dash.
        w = InStr(txTelefone.Text, "-")
        If w = 0 Then
            iRet = oErr.CR_Msg(374, 64, "Crítica")
            SSTab1.Tab = 2
            txTelefone.SetFocus()
            Exit Sub
        Else
            If Not IsNumeric6(Mid(txTelefone.Text, 1, w - 1)) Then
                iRet = oErr.CR_Msg(374, 64, "Crítica")
                SSTab1.Tab = 2
                txTelefone.SetFocus()
                Exit Sub
            End If
            If Not IsNumeric6(Mid(txTelefone.Text, w + 1, Len6(txTelefone.Text))) Then
                iRet = oErr.CR_Msg(374, 64, "Crítica")
                SSTab1.Tab = 2
                txTelefone.SetFocus()
                Exit Sub
            End If
            DDDTelefone = Mid(txTelefone.Text, 1, w - 1)
            NroTelefone = Mid(txTelefone.Text, w + 1, Len6(txTelefone.Text))
        End If

        ' The CPF of the person responsible for delivery is required and goes through the same
        ' digit check and confirmation as the responsible party's CPF.
        If GetTextBoxValue(txeCpfRespEntrega) = "" Then
            iRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txeCpfRespEntrega.SetFocus()
            Exit Sub
        End If

        ' The same rule as above: 11 characters are digit-checked, other lengths ask at once, and
        ' anything but "yes" returns to the field.
        sCPF = GetTextBoxValue(txeCpfRespEntrega)
        If Len6(sCPF) = 11 Then
            If oLib.CR_fCalcDgCPF(sCPF) = False Then
                iRet = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
                If iRet <> vbYes Then
                    SSTab1.Tab = 2
                    txeCpfRespEntrega.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            iRet = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
            If iRet <> vbYes Then
                SSTab1.Tab = 2
                txeCpfRespEntrega.SetFocus()
                Exit Sub
            End If
        End If

        ' Uses FormattedText, so the masked date as displayed is what IsDate6 checks.
        If IsDate6(txeDtNascResp.FormattedText) = False Then
            iRet = oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 2
            txeDtNascResp.SetFocus()
            Exit Sub
        End If

        ' The trailing comma lets the NovaEmp parser find a comma after every code, the last one
        ' included. For example, "001,002" becomes "001,002,".
        If Me.chkGlobal.Value = vbChecked Then
            ' Seleciona Empresa por  Segurança
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crSegIdEmpresa)
            sListaEmp = sListaEmp & ","
        End If
' Error handling resumes here when the first open fails with error 71 or 76, so the save dialog is
' shown again. iArqAberto is cleared so that Fim will not close a file that was never opened.
Inicio:
        iArqAberto = 0
        ' The filter and the suggested name are both "RAIS" plus the reference year and ".txt".
        ' InitDir is cleared so the dialog opens in its default folder.
        oCmDialog.DialogTitle = "Salva arquivo RAIS como"
        oCmDialog.Filter = "RAIS" & GetTextBoxValue(txeAnoRef) & ".txt"
        oCmDialog.FileName = "RAIS" & GetTextBoxValue(txeAnoRef) & ".txt"
        oCmDialog.InitDir = ""
        ' With CancelError set, cancelling raises error 32755, which TrataErro turns into a quiet
        ' exit.
        oCmDialog.CancelError = True
        ' Action 2 shows the Save As dialog of the common dialog control and blocks until it
        ' closes.
        oCmDialog.Action = 2
        DoEvents6()
        Refresh()
        sNomeArq = oCmDialog.FileName
        ' The first character of the chosen path must fit the destination. Options 0 and 1 of
        ' opMgDest reject paths starting with "A" or "B", and option 2 requires one of them. An
        ' empty name under option 2 fails here with the message before the empty-name check below.
        sAux = Strings.Left(sNomeArq, 1)
        If opMgDest(0).Value = True Or opMgDest(1).Value = True Then
            If sAux = "A" Or sAux = "B" Then
                iRet = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If
        If opMgDest(2).Value = True Then
            If sAux <> "A" And sAux <> "B" Then
                iRet = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If
        ' Without a name, the routine ends before anything is opened or deleted.
        If sNomeArq = "" Then
            Exit Sub
        End If
        ' With opMgDest(1), volumes are numbered by suffix. The first is "<name>.001", and
        ' NovoDisco1 replaces the last three characters with the volume count, so the second
        ' becomes "<name>.002".
        If opMgDest(1).Value = True Then
            sNomeArq = sNomeArq & ".001"
        End If

        ' iNroDisq counts volumes. TrataErro retries the dialog only while it is still 1.
        iNroDisq = 1
        ' Opened for sequential output with record length 551, as each later volume is. Errors 71
        ' and 76 here bring the dialog back through TrataErro, because iNroDisq is still 1.
        ArqMagto = FreeFile6(0)
        FileOpen6(ArqMagto, sNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
        ' iArqAberto = -1 marks an open file, and Fim and NovoDisco1 close only when it is set.
        iArqAberto = -1
        ' The hourglass is restored only at Fim or in TrataErro.
        MousePointer = vbHourglass

        ' Leaves a single element at index 0. The PAT searches in phase 3 start at index 0 and add
        ' new branch/link entries with ReDim Preserve, so counts build up over the whole run and
        ' are not reset per company.
        ReDim vtVincRais(0)

        If chkProcUnif.Value = vbChecked Then
            ' A result of -1 ends the run at Fim before anything is deleted. In unified mode the
            ' tables tbEmpUnif, tbEmp, tbFil and tbFilUni are read in the phases below.
            z = fMontaProcUnif()
            Select Case z
                Case -1
                    GoTo Fim
            End Select
        End If


        ' In global mode both work tables are cleared once with argument 1, before the company
        ' loop, so rows from every company stay side by side. In single mode each company is
        ' cleared with Exclui(0) after CodEmpresa is set.
        If Me.chkGlobal.Value = vbChecked Then
            oRaisTrab.Exclui(1)
            oRais.Exclui(1)
        End If
        ' Run-wide counters. IdReg0 makes sure that fGeraReg0 is called only once per run in
        ' global mode, while totals and sequence counters are reset again per company only in
        ' single mode.
        iIndEmp = 0
        iNrEmpProc = 0
        vr_Tp1_Tot = 0
        vr_Tp2_Tot = 0
        vrNrSeq = 0
        vrRegDisq = 0
        iCancelado = 0
        IdReg0 = 0
        IdReg9 = 0

NovaEmp:
        If Me.chkGlobal.Value = vbChecked Then
            ' Seleciona Empresa por Segurança
            iIndEmp = iIndEmp + 1
            ' iIndEmp points at the comma before the next code. With "001,002,": the first pass
            ' searches from 1, finds the comma at 4 and takes "001"; the second searches from 5,
            ' finds 8 and takes "002"; the third searches from 9, finds nothing and jumps to Fim2.
            z = InStr(iIndEmp, sListaEmp, ",")
            If z = 0 Then
                GoTo Fim2
            End If
            sCodEmp = Mid(sListaEmp, iIndEmp, z - iIndEmp)
            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = z
        Else
            ' In single mode the logged-in company is used, and NovaEmp is reached only once,
            ' because Fim1 loops back only when chkGlobal is checked.
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        End If
        cont = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        ' Apaga a movimentação do Usuário e do Sistema para a Empresa
        If Me.chkGlobal.Value = vbUnchecked Then
            ' In single mode only this company's rows in RAIS_TRAB and RAIS are deleted, with
            ' Exclui(0), before they are rebuilt.
            With oRaisTrab
                'Seleciona Empresa
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
        End If

        If Me.chkGlobal.Value = vbUnchecked Then
            With oRais
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
        End If

        ' A result of -1 ends the run. The branch lists vtFil, NroFil and vtPrFil are read after
        ' this call in all phases.
        z = fPesqPrRaisFil()
        Select Case z
            Case -1
                GoTo Fim
        End Select

        ' Phase 1 selects people from external registrations who take part in RAIS, whose contract
        ' starts by DtFinal and who have no termination or a termination on or after dtInicio,
        ' limited to the chosen person types. The same sFrom feeds both the count and the row
        ' query, so progress matches the rows read.
        sFrom = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC, PESSOA_PESS"
        If chkProcUnif.Value = vbUnchecked Then
            sFrom = sFrom & " WHERE mteCodEmpresa = '" & sCodEmp & "'"
        Else

            ' In unified mode the company filter becomes a parenthesised OR list over tbEmpUnif,
            ' for example "(mteCodEmpresa = 'a' OR mteCodEmpresa = 'b')".
            For z = 1 To UBound6(tbEmpUnif)
                If z = 1 Then
                    sFrom = sFrom & " WHERE (mteCodEmpresa = '" & tbEmpUnif(z) & "'"
                Else
                    sFrom = sFrom & " OR mteCodEmpresa = '" & tbEmpUnif(z) & "'"
                End If
            Next
            sFrom = sFrom & ")"

        End If
        sFrom = sFrom & " AND mteCodPessoa = pesCodPessoa"

        sFrom = sFrom & " AND pesCodPessoa = pfuCodPessoa"
        sFrom = sFrom & " AND pfuCodPessoa = pffCodPessoa"
        sFrom = sFrom & " AND pffRAISPartcipa = 1"
        ' CR_FormatData renders the period limits in the literal format of the database class in
        ' HSIS.BDClasse, so the same text works on each supported database.
        sFrom = sFrom & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " OR  pffDtRescisao is Null)"
        ' Opens the person-type group with "(" on the first code and ORs the rest, for example
        ' "(pesTipoPessoa = 'F' OR pesTipoPessoa = 'E')", and the ")" after the loop closes it.
        For z = 1 To iQtdTpPess
            If z = 1 Then
                sFrom = sFrom & " AND (pesTipoPessoa = '" & vtTpPess(z) & "'"
            Else
                sFrom = sFrom & " OR pesTipoPessoa = '" & vtTpPess(z) & "'"
            End If
        Next
        sFrom = sFrom & ")"
        lTotReg = 0
        ' The count is read by the alias "c". Field lookup by name on the recordset does not
        ' depend on case, so it matches the "C" in the query.
        SQL = "SELECT Count(*) AS C" & sFrom
        dset = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
        lTotReg = dset.Fields("c").Value
        ' sngFator is the percentage per row; for example, 200 rows give 0.5. With no rows the loop
        ' below does not run.
        If lTotReg > 0 Then
            sngFator = 100 / lTotReg
            lContReg = 0
        End If

        ' Rows come ordered by branch, then by person.
        SQL = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno" & sFrom
        SQL = SQL & " ORDER BY mteNroFilial, mteCodPessoa ASC"
        dset = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        cont = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        Do While dset.EOF = False

            ' With opSitEst(1), each person's branch must be in the branch list, otherwise the
            ' whole run stops with a message. A branch whose column 9 in vtPrFil is "N" is skipped
            ' without being recorded.
            If opSitEst(1).Value = True Then
                ' Somente a Matriz e as Filiais SEL

                If chkProcUnif.Value = vbUnchecked Then
                    For z = 1 To NroFil
                        If vtFil(z) = dset.Fields("mteNroFilial").Value Then
                            Exit For
                        End If
                    Next
                    ' When the search finds no match, the For loop leaves z at NroFil + 1, and
                    ' that value marks an unknown branch.
                    If z > NroFil Then
                        MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", vbCritical, "RAIS")
                        GoTo Fim
                    End If
                    If vtPrFil(z, 9) = "N" Then GoTo ProxMeses
                Else
                    ' In unified mode the branch is matched on the company and branch pair in
                    ' tbEmp and tbFil, and the index found also selects the row of vtPrFil.
                    For z = 1 To UBound6(tbEmp)
                        If (dset.Fields("MteCodEmpresa").Value = tbEmp(z)) And
                            (dset.Fields("mteNroFilial").Value = tbFil(z)) Then
                            Exit For
                        End If
                    Next
                    If z > UBound6(tbEmp) Then
                        MsgBox6("Filial Inexistente! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", vbCritical, "RAIS")
                        GoTo Fim

                    End If
                    If vtPrFil(z, 9) = "N" Then GoTo ProxMeses
                End If
            End If

            ' Looks for entry-type movements (CE, FE, IE, TE) of this person dated after DtFinal
            ' in the same company and branch. If any exists, the person is not recorded from this
            ' source. Only EOF is tested, so the DESC order plays no part in the result.
            SQL = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value
            If chkProcUnif.Value = vbUnchecked Then
                SQL = SQL & " AND hmvCodEmpresa ='" & sCodEmp & "' and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
            Else

                ' In unified mode history is searched under sCodEmpUnif, with the branch mapped
                ' through tbFilUni. A company/branch pair with no mapping stops the run.
                SQL = SQL & " AND hmvCodEmpresa = '" & sCodEmpUnif & "'"
                bAchou = False
                For z = 1 To UBound6(tbEmp)
                    If (dset.Fields("MteCodEmpresa").Value = tbEmp(z)) And
                        (dset.Fields("mteNroFilial").Value = tbFil(z)) Then
                        SQL = SQL & " AND hmvNroFilial = " & CStr(tbFilUni(z))
                        bAchou = True
                    End If
                Next
                If bAchou = False Then
                    MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, vbCritical, "RAIS")
                    GoTo Fim
                End If
            End If
            ' Entry movements strictly after the period end are the ones that cause the skip
            ' below.
            SQL = SQL & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
            SQL = SQL & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
            SQL = SQL & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
            SQL = SQL & " ORDER BY hmvDataMovimentacao DESC"
            dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
            If dsetvt.EOF = False Then
                GoTo ProxMeses
            End If


            'Adicionado em 19/11/07 para tratar a exclusao de vinculos do historico
            With oRaisTrab

                'Seleciona Empresa e filial ativa
                .CodEmpresa = sCodEmp
                ' In unified mode the RAIS_TRAB branch is the unified branch from tbFilUni, not
                ' the source branch, so phase 3 groups people by unified branch.
                If chkProcUnif.Value = vbUnchecked Then
                    .NroFilial = dset.Fields("mteNroFilial").Value
                Else
                    bAchou = False
                    For z = 1 To UBound6(tbEmp)
                        If (dset.Fields("MteCodEmpresa").Value = tbEmp(z)) And
                            (dset.Fields("mteNroFilial").Value = tbFil(z)) Then
                            .NroFilial = tbFilUni(z)
                            bAchou = True
                        End If
                    Next
                    If bAchou = False Then
                        MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, vbCritical, "RAIS")
                        GoTo Fim
                    End If
                End If
                ' Stored with Origem "C". Retorno true after Salva ends the run at Fim.
                .CodPessoa = dset.Fields("mteCodPessoa").Value
                .Origem = "C"
                .Salva()
                If .Retorno Then GoTo Fim
            End With

ProxMeses:
            lContReg = lContReg + 1
            ' Progress is the row count times sngFator. For example, the 50th of 200 rows shows
            ' 25.
            cont = CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/4", lContReg * sngFator)
            dset.MoveNext()
            DoEvents6()
        Loop

        ' Phase 2 draws people from movement history: entry movements up to DtFinal, or exit
        ' movements (CS, FS, IS, TS) from dtInicio on, with the same participation, contract and
        ' person-type filters as phase 1. One person can come back once per qualifying movement,
        ' and RegJaExiste below keeps RAIS_TRAB to one row.
        sFrom = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
        sFrom = sFrom & " PESSOA_PESS"
        If chkProcUnif.Value = vbUnchecked Then
            sFrom = sFrom & " WHERE hmvCodEmpresa = '" & sCodEmp & "'"
        Else
            sFrom = sFrom & " WHERE hmvCodEmpresa = '" & sCodEmpUnif & "'"
        End If
        sFrom = sFrom & " AND hmvCodPessoa = pesCodPessoa"

        sFrom = sFrom & " AND pesCodPessoa = pfuCodPessoa"
        sFrom = sFrom & " AND pfuCodPessoa = pffCodPessoa"
        sFrom = sFrom & " AND pffRAISPartcipa = 1"
        sFrom = sFrom & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " OR  pffDtRescisao is Null)"

        ' The outer parentheses pair an entry test and an exit test with OR, so either kind of
        ' movement qualifies the row.
        sFrom = sFrom & " AND ((hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        sFrom = sFrom & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"

        sFrom = sFrom & " OR (hmvDataMovimentacao >=" & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        sFrom = sFrom & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"

        For z = 1 To iQtdTpPess
            If z = 1 Then
                sFrom = sFrom & " AND (pesTipoPessoa = '" & vtTpPess(z) & "'"
            Else
                sFrom = sFrom & " OR pesTipoPessoa = '" & vtTpPess(z) & "'"
            End If
        Next
        sFrom = sFrom & ")"
        lTotReg = 0

        ' A new count is needed because phase 2 has its own row set. sngFator is recomputed only
        ' when the count is positive.
        SQL = "SELECT Count(*) AS C" & sFrom
        dset = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
        lTotReg = dset.Fields("c").Value
        If lTotReg > 0 Then
            sngFator = 100 / lTotReg
            lContReg = 0
        End If

        ' Ordered by branch and person. pesMatrExterna is read only for the error message.
        SQL = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna" & sFrom
        SQL = SQL & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"
        dset = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        cont = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        Do While dset.EOF = False

            ' The branch check uses vtFil in both single and unified modes, against the branch
            ' stored in history.
            If opSitEst(1).Value = True Then
                ' Somente a Matriz e as Filiais SEL

                For z = 1 To NroFil
                    If vtFil(z) = dset.Fields("hmvNroFilial").Value Then
                        Exit For
                    End If
                Next
                If z > NroFil Then
                    MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields("hmvNroFilial").Value & " (Matr." & dset.Fields("pesMatrExterna").Value & ")", vbCritical, "RAIS")
                    GoTo Fim
                End If
                If vtPrFil(z, 9) = "N" Then GoTo ProxMeses1

            End If
            ' Compares dates as "yyyy/mm/dd" text, so text order matches date order. For example,
            ' "2014/12/31" sorts before "2015/01/01". Only movements dated before the period start
            ' are tested further.
            If Format6(dset.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
                SQL = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value
                If chkProcUnif.Value = vbUnchecked Then
                    SQL = SQL & " AND hmvCodEmpresa ='" & sCodEmp & "'"
                Else
                    SQL = SQL & " AND hmvCodEmpresa = '" & sCodEmpUnif & "'"
                End If
                ' For an old movement, a later entry movement of the person anywhere in the
                ' company, with no branch filter, excludes the row.
                SQL = SQL & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(dset.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
                SQL = SQL & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
                SQL = SQL & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
                SQL = SQL & " ORDER BY hmvDataMovimentacao DESC"
                dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
                If dsetvt.EOF = False Then
                    GoTo ProxMeses1
                End If
            End If

            'Adicionado em 19/11/07 para tratar a exclusao de vinculos do historico
            With oRaisTrab

                'Seleciona Empresa e filial ativa
                .CodEmpresa = sCodEmp

                ' The branch is taken straight from history, and the company is sCodEmp even when
                ' history was read under sCodEmpUnif.
                .NroFilial = dset.Fields("hmvNroFilial").Value

                .CodPessoa = dset.Fields("hmvCodPessoa").Value
                ' People already recorded in phase 1 (Origem "C") or earlier in this phase are not
                ' saved again. New rows get Origem "H".
                If .RegJaExiste() = False Then
                    .Origem = "H"
                    .Salva()
                    If .Retorno Then GoTo Fim
                End If
            End With

ProxMeses1:
            lContReg = lContReg + 1
            cont = CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/4", lContReg * sngFator)
            dset.MoveNext()
        Loop

        ' Phase 3 joins each RAIS_TRAB person to their personal data, company, branch and
        ' working-hours schedule. The schedule must exist under company "000" and in a group, so a
        ' person without such a schedule row drops out of this join.
        sFrom = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
        sFrom = sFrom & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
        sFrom = sFrom & " WHERE  ratCodEmpresa = '" & sCodEmp & "'"
        sFrom = sFrom & " AND ratCodPessoa = pesCodPessoa"
        sFrom = sFrom & " AND pesCodPessoa = pfuCodPessoa"
        sFrom = sFrom & " AND pfuCodPessoa = pffCodPessoa"
        sFrom = sFrom & " AND pffCodPessoa = pfiCodPessoa"
        sFrom = sFrom & " AND pffCodHorario = H.CodHorario"
        sFrom = sFrom & " AND H.CodEmpresa = '000'"
        sFrom = sFrom & " AND H.CodEmpresa = GH.CodEmpresa"
        sFrom = sFrom & " AND H.CodGrupo = GH.CodGrupo"
        sFrom = sFrom & " AND ratCodEmpresa = empCodEmpresa"
        sFrom = sFrom & " AND ratCodEmpresa = filCodEmpresa"
        sFrom = sFrom & " AND ratNroFilial = filNroFilial"
        lTotReg = 0
        SQL = "SELECT Count(*) AS C" & sFrom
        dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
        lTotReg = dsetrat.Fields("c").Value
        If lTotReg > 0 Then
            sngFator = 100 / lTotReg
            lContReg = 0
        End If


        ' Besides the RAIS_TRAB columns, every EMPRESA and FILIAL column is selected, which later
        ' supplies empTipoEmpresa, filCGCCompleto and filCEINumero.
        SQL = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
        SQL = SQL & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
        SQL = SQL & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
        SQL = SQL & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
        SQL = SQL & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
        SQL = SQL & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
        SQL = SQL & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
        SQL = SQL & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
        SQL = SQL & " pffRacaCor,"
        SQL = SQL & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
        SQL = SQL & sFrom
        SQL = SQL & " ORDER BY ratNroFilial, ratCodPessoa ASC"
        ' Rows come ordered by branch and person.
        dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        ' Zera o vetor de Filiais Existentes para gravar o negativo da Empresa
        For z = 1 To 9999
            vtFilEx(z) = 0
        Next

        cont = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        Do While dsetrat.EOF = False

            'Pesquisa os parametros de RAIS da Filial do Funcionario
            z = fGetRemun()
            If z = -1 Then GoTo Fim
            ' The branch number, not the list position, is the index here.
            vtFilEx(dsetrat.Fields("ratNroFilial").Value) = 1
            ' One RAIS row is built for each distinct link iVinc in 1..iNroVincDif. A month z belongs
            ' to link iVinc when vtVinc(z) equals vtVincDifCod(iVinc).
            For iVinc = 1 To iNroVincDif
                With oRais

                    'Seleciona Empresa e filial ativa
                    .CodEmpresa = sCodEmp
                    ' Each link row is filled on the shared oRais object and stored by BuscaChave
                    ' and Salva(1) at the end of this block. Every link of a person therefore
                    ' carries the same branch and person and differs by CodVinc, InscrVinc and the
                    ' per-month values.
                    .NroFilial = dsetrat.Fields("ratNroFilial").Value
                    .CodPessoa = dsetrat.Fields("ratCodPessoa").Value
                    .Negativa = 0
                    ' A null PIS becomes eleven zeros. Otherwise the value is zero-padded to
                    ' eleven digits.
                    .PisPasep = If(IsDBNull(dsetrat.Fields("pfiPISNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiPISNumeroDigito").Value, "00000000000"))

                    fsNome.Value = Trim(dsetrat.Fields("pesNomeExtenso").Value)

                    ' Accents are removed before the name is cut to 52 characters, so the cut
                    ' applies to the text that is written.
                    sNomeSemAcento = oLib.CR_fEliminaAcentos(fsNome.Value, False) '-- Tratamento Conforme NT 18

                    .Nome = Mid(Trim(sNomeSemAcento), 1, 52)
                    ' Builds ddmmyyyy. For example, a birth date of 05/03 gives "0503" followed by
                    ' the four-digit year.
                    .DtNasc = Format6(Microsoft.VisualBasic.Day(CDate(dsetrat.Fields("pfiDataNascim").Value)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(dsetrat.Fields("pfiDataNascim").Value)), "00") & Format6(Microsoft.VisualBasic.Year(CDate(dsetrat.Fields("pfiDataNascim").Value)), "0000")
                    ' A null nationality becomes "00". The arrival year is filled only when the
                    ' nationality is not "10" and an arrival date exists, and it is "0000" in
                    ' every other case.
                    .Nacion = If(IsDBNull(dsetrat.Fields("pfiNacionalidade").Value), "00", dsetrat.Fields("pfiNacionalidade").Value)
                    If IsDBNull(dsetrat.Fields("pfiNacionalidade").Value) OrElse Trim(dsetrat.Fields("pfiNacionalidade").Value) <> "10" Then
                        If IsDBNull(dsetrat.Fields("pfiDtChegada").Value) = False Then
                            .AnoCheg = Format6(Microsoft.VisualBasic.Year(CDate(dsetrat.Fields("pfiDtChegada").Value)), "0000")
                        Else
                            .AnoCheg = "0000"
                        End If
                    Else
                        .AnoCheg = "0000"
                    End If
                    ' Education is translated through the "GRAUINST" table of fGetCodRAIS. A null
                    ' source or a blank translation gives "0".
                    If IsDBNull(dsetrat.Fields("pfiGrauInstrucao").Value) = False Then
                        vrCodRAIS = fGetCodRAIS("GRAUINST", dsetrat.Fields("pfiGrauInstrucao").Value)
                        If Trim(vrCodRAIS) = "" Then
                            .GrauInstr = "0"
                        Else
                            .GrauInstr = vrCodRAIS
                        End If
                    Else
                        .GrauInstr = "0"
                    End If
                    ' A null CPF becomes eleven zeros. Otherwise it is zero-padded to eleven
                    ' digits.
                    .CPF = If(IsDBNull(dsetrat.Fields("pfiCPFNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiCPFNumeroDigito").Value, "00000000000"))
                    ' Val keeps only the leading numeric part and drops leading zeros, and the
                    ' result is padded back to eight. For example, "00123" gives "00000123".
                    ' Longer numbers keep their first eight digits, so "123456789" gives
                    ' "12345678".
                    If IsDBNull(dsetrat.Fields("pfiCTPSNumero").Value) = False Then
                        sNroDoc = Val(dsetrat.Fields("pfiCTPSNumero").Value)
                        z = Len6(sNroDoc)
                        If z > 8 Then
                            .NumCart = Strings.Left(sNroDoc, 8)
                        Else
                            .NumCart = Strings.Right("00000000" & sNroDoc, 8)
                        End If
                    Else
                        .NumCart = "00000000"
                    End If

                    ' The same rule as the CTPS number, with a width of five. For example, "12"
                    ' gives "00012".
                    If IsDBNull(dsetrat.Fields("pfiCTPSSerie").Value) = False Then
                        sNroDoc = Val(dsetrat.Fields("pfiCTPSSerie").Value)
                        z = Len6(sNroDoc)
                        If z > 5 Then
                            .SerieCart = Strings.Left(sNroDoc, 5)
                        Else
                            .SerieCart = Strings.Right("00000" & sNroDoc, 5)
                        End If
                    Else
                        .SerieCart = "00000"
                    End If
                    'verificar se o empregado está entrando pela primeira vez na empresa

                    If vtVincDifInscr(iVinc) = String6(14, "0") Then
                        'retornar a data da primeira admissão
                        z = fGetDtEntr()

                    Else
                        ' When the link has an inscription, the first link takes its admission
                        ' from fGetDtEntr, like an unlinked person. Each later link is treated as
                        ' a transfer that starts in the first month belonging to it.
                        If iVinc = 1 Then
                            z = fGetDtEntr()
                        Else
                            ' Stops at the first month whose code is this link's, so iMesVinc is
                            ' the link's first month. If no month matches, it stays 0 and
                            ' fGetDtEntr is used.
                            iMesVinc = 0
                            For z = 1 To 12
                                If vtVinc(z) = vtVincDifCod(iVinc) Then
                                    iMesVinc = z
                                    Exit For
                                End If
                            Next
                            If iMesVinc <> 0 Then
                                ' The reference date is the day from CR_fUltimoDiaMes for that
                                ' month, so the lotação lookup sees the person's position at the
                                ' end of the link's first month.
                                vDtRef = Format6(CStr(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, txeAnoRef.Text)) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                bRet = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vDtRef, sLotacao, sLotacao2, vDtLotacao)
                                ' A lotação date on or after day 01 of that month becomes the
                                ' admission date. An earlier date, or no date, gives day 01 of the
                                ' month. On every path of this branch TpAdm is "04", and the
                                ' previous company and branch are the current ones.
                                If bRet = True And vDtLotacao <> "" Then
                                    vDtRef = Format6("01/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                    ' primeiro dia do mes do inicio do 2 vinculo
                                    If Format6(vDtLotacao, "yyyy/mm/dd") >= Format6(vDtRef, "yyyy/mm/dd") Then
                                        ' Builds ddmmyyyy from the lotação date. For example,
                                        ' 15/07 gives "1507" plus the year.
                                        .dtAdm = Format6(Microsoft.VisualBasic.Day(CDate(vDtLotacao)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vDtLotacao)), "00") & Format6(Microsoft.VisualBasic.Year(CDate(vDtLotacao)), "0000")
                                        .TpAdm = "04" 'Admissão por Transferência
                                        .CodEmpresaAnt = sCodEmp
                                        .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    Else
                                        ' vDtRef was reset to day 01 of the month above, so this
                                        ' gives "01", the month and the year. For example, month 7
                                        ' gives "0107" plus the year.
                                        .dtAdm = "01" & Format6(Microsoft.VisualBasic.Month(CDate(vDtRef)), "00") & Format6(Microsoft.VisualBasic.Year(CDate(vDtRef)), "0000")
                                        .TpAdm = "04" 'Admissão por Transferência
                                        .CodEmpresaAnt = sCodEmp
                                        .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                    End If
                                Else
                                    ' Here vDtRef still holds the month-end reference date. Only
                                    ' its month and year are used, with day "01" in front.
                                    .dtAdm = "01" & Format6(Microsoft.VisualBasic.Month(CDate(vDtRef)), "00") & Format6(Microsoft.VisualBasic.Year(CDate(vDtRef)), "0000")
                                    .TpAdm = "04" 'Admissão por Transferência
                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = dsetrat.Fields("ratNroFilial").Value
                                End If
                            Else

                                z = fGetDtEntr()
                            End If
                        End If
                    End If

                    ' In the transfer branch z still holds the month index from the search loop,
                    ' never -1, so only results from fGetDtEntr can stop the run here.
                    If z = -1 Then GoTo Fim

                    'Pesquisa os parametros de RAIS do Tipo de Salario
                    If IsDBNull(dsetrat.Fields("pffRAISTpSalario").Value) = False Then
                        ' The salary type is translated through the "TPSLRAIS" table. Null or
                        ' blank gives "0".
                        vrCodRAIS = fGetCodRAIS("TPSLRAIS", dsetrat.Fields("pffRAISTpSalario").Value)
                        If Trim(vrCodRAIS) = "" Then
                            .TipoSal = "0"
                        Else
                            .TipoSal = vrCodRAIS
                        End If
                    Else
                        .TipoSal = "0"
                    End If
                    ' TratarHoraSemanal
                    If IsDBNull(dsetrat.Fields("CHSemanal").Value) Then
                        ' The weekly hours come from the schedule group's CHSemanal and are
                        ' formatted to two digits. Null gives "00".
                        .Horas = "00"
                    Else
                        .Horas = Format6(oLib.CR_fFormataValor(dsetrat.Fields("CHSemanal").Value), "00")
                    End If
                    'Pesquisa os parametros de RAIS do Tipo de Vinculo
                    If IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) = False Then
                        ' The link type is translated through the "VINCRAIS" table and formatted
                        ' to two digits. Null or blank gives "00".
                        vrCodRAIS = fGetCodRAIS("VINCRAIS", dsetrat.Fields("pffRAISTpVinculo").Value)
                        If Trim(vrCodRAIS) = "" Then
                            .VincEmpr = "00"
                        Else
                            .VincEmpr = Format6(vrCodRAIS, "00")
                        End If
                    Else
                        .VincEmpr = "00"
                    End If

                    ' An FGTS option date gives Opcao "1" with its month and year. Without one,
                    ' Opcao is "2" and the month and year are zeros.
                    If IsDBNull(dsetrat.Fields("pffFGTSDtOpcao").Value) = False Then
                        .Opcao = "1"
                        .MesOpcao = Format6(Microsoft.VisualBasic.Month(CDate(dsetrat.Fields("pffFGTSDtOpcao").Value)), "00")
                        .AnoOpcao = Format6(Microsoft.VisualBasic.Year(CDate(dsetrat.Fields("pffFGTSDtOpcao").Value)), "0000")
                    Else
                        .Opcao = "2"
                        .MesOpcao = "00"
                        .AnoOpcao = "0000"
                    End If


                    ' Retornar a ultima data de Demissao do histórico, caso haja mudança de vínculo
                    If vtVincDifInscr(iVinc) = String6(14, "0") Then
                        z = fGetDtDeslg()
                    Else
                        ' The termination of an unlinked person, or of the last link, comes from
                        ' fGetDtDeslg. Each earlier link is closed at the end of its last month
                        ' with cause "31".
                        If iVinc = iNroVincDif Then
                            z = fGetDtDeslg()
                        Else
                            ' There is no Exit For, so iMesVinc ends at the last month belonging
                            ' to the link, unlike the admission search, which stops at the first.
                            iMesVinc = 0
                            For z = 1 To 12
                                If vtVinc(z) = vtVincDifCod(iVinc) Then
                                    iMesVinc = z

                                End If
                            Next
                            If iMesVinc <> 0 Then

                                ' The lookup uses the day after the month-end date, and
                                ' vDtRef is then reset to day 01 of the month. A later
                                ' history date makes the termination the day before it. For
                                ' example, a history date of 20/06/2015 in month 6 gives DtDeslig
                                ' "1906". Otherwise the CR_fUltimoDiaMes day with month 06 is
                                ' used.
                                vDtRef = Format6(CStr(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, txeAnoRef.Text)) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                vDtRef = DateAdd6("d", 1, vDtRef)


                                bRet = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vDtRef, sLotacao, sLotacao2, vDtLotacao)

                                If bRet = True And vDtLotacao <> "" Then
                                    vDtRef = Format6("01/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                    ' primeiro dia do mes do inicio do 2 vinculo
                                    If Format6(vDtLotacao, "yyyy/mm/dd") > Format6(vDtRef, "yyyy/mm/dd") Then
                                        vDtLotacao = DateAdd6("d", -1, vDtLotacao)

                                        .DtDeslig = Format6(Microsoft.VisualBasic.Day(CDate(vDtLotacao)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vDtLotacao)), "00")
                                        .CausaDeslig = "31"
                                    Else
                                        ' The lotação date is not after day 01 of the month, so
                                        ' the day from CR_fUltimoDiaMes is paired with the month
                                        ' taken from vDtRef.
                                        .DtDeslig = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, txeAnoRef.Text), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vDtRef)), "00")
                                        .CausaDeslig = "31"
                                    End If

                                Else
                                    ' No lotação date was found. For example, month 2 with
                                    ' CR_fUltimoDiaMes returning 28 gives "2802". DtDeslig holds
                                    ' only day and month.
                                    .DtDeslig = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, txeAnoRef.Text), "00") & Format6(iMesVinc, "00")
                                    .CausaDeslig = "31"


                                End If


                            Else
                                ' The link has no month in vtVinc, so the termination falls back
                                ' to fGetDtDeslg.
                                z = fGetDtDeslg()

                            End If
                        End If
                    End If
                    ' Only a -1 from fGetDtDeslg can stop the run here. The loop paths leave z at
                    ' 13.
                    If z = -1 Then GoTo Fim
                    ' The contract salary is read at dtSaida for an unlinked person or the last
                    ' link. An earlier link reads it at the end of its own last month.
                    If vtVincDifInscr(iVinc) = String6(14, "0") Then
                        z = fGetSalContr(dtSaida)
                    Else
                        If iVinc = iNroVincDif Then
                            z = fGetSalContr(dtSaida)
                        Else
                            ' As in the termination search, the last matching month is kept.
                            iMesVinc = 0
                            For z = 1 To 12
                                If vtVinc(z) = vtVincDifCod(iVinc) Then
                                    iMesVinc = z

                                End If
                            Next
                            If iMesVinc <> 0 Then
                                vDtRef = Format6(CStr(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, txeAnoRef.Text)) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                ' Passes the link's month-end date as text in dd/mm/yyyy form.
                                z = fGetSalContr(vDtRef)
                            Else
                                z = fGetSalContr(dtSaida)
                            End If

                        End If
                    End If
                    If z = -1 Then GoTo Fim

                    ' The absence window for an unlinked person starts at the later of dtEntrada
                    ' and dtInicio and ends at dtSaida.
                    If vtVincDifInscr(iVinc) = String6(14, "0") Then
                        'verificar afastamentos
                        If Format6(dtEntrada, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
                            bRet = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, dtSaida)
                        Else
                            bRet = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtEntrada, dtSaida)
                        End If
                    Else
                        ' For a link, the window runs from day 01 of its first month to the
                        ' month-end day of its last month. For example, link months 3 to 5 give
                        ' 01/03 to the day CR_fUltimoDiaMes returns for May. A link with no month
                        ' uses the whole period from dtInicio to DtFinal.
                        iMesIni = 0
                        iMesFim = 0
                        For z = 1 To 12
                            If vtVinc(z) = vtVincDifCod(iVinc) Then
                                If iMesIni = 0 Then
                                    iMesIni = z
                                End If
                                iMesFim = z
                            End If
                        Next
                        If iMesIni <> 0 And iMesFim <> 0 Then
                            Aux = Format6("01/" & Format6(iMesIni, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                            vDtRef = Format6(CStr(CR77Lib.oLib.CR_fUltimoDiaMes(iMesFim, txeAnoRef.Text)) & "/" & Format6(iMesFim, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                            bRet = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, Aux, vDtRef)
                        Else
                            bRet = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, DtFinal)
                        End If
                    End If

                    ' All three absence slots start empty on each link row, so a link without
                    ' absences (bRet false) writes zeros.
                    .MotAf1 = "00"
                    .DtIniAf1 = "0000"
                    .DtFimAf1 = "0000"
                    .MotAf2 = "00"
                    .DtIniAf2 = "0000"
                    .DtFimAf2 = "0000"
                    .MotAf3 = "00"
                    .DtIniAf3 = "0000"
                    .DtFimAf3 = "0000"
                    .QtdeDiasAf = 0

                    If bRet = True Then
                        ' With up to three entries, they are copied in array order into slots 1 to
                        ' 3. Start and end are written as ddmm, for example 03/02 gives "0302".
                        If UBound6(vt_RaisAfast) < 4 Then
                            For z = 1 To UBound6(vt_RaisAfast)
                                If z = 1 Then
                                    .MotAf1 = vt_RaisAfast(z).MotvoAfa
                                    .DtIniAf1 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(z).DtIniAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(z).DtIniAfa)), "00")
                                    .DtFimAf1 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(z).DtFimAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(z).DtFimAfa)), "00")
                                ElseIf z = 2 Then
                                    .MotAf2 = vt_RaisAfast(z).MotvoAfa
                                    .DtIniAf2 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(z).DtIniAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(z).DtIniAfa)), "00")
                                    .DtFimAf2 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(z).DtFimAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(z).DtFimAfa)), "00")
                                ElseIf z = 3 Then
                                    .MotAf3 = vt_RaisAfast(z).MotvoAfa
                                    .DtIniAf3 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(z).DtIniAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(z).DtIniAfa)), "00")
                                    .DtFimAf3 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(z).DtFimAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(z).DtFimAfa)), "00")
                                End If
                            Next
                        Else
                            ' Seleciona os tres maiores afastamentos
                            For z = 1 To 3
                                ' Each of the three passes picks, among entries whose SituaAfa is
                                ' still empty, the one with the most days and marks it "1". The
                                ' choice relies on SituaAfa being empty for entries not yet
                                ' picked.
                                Aux = 0

                                iMesIni = 0
                                For I1 = 1 To UBound6(vt_RaisAfast)
                                    If vt_RaisAfast(I1).SituaAfa = "" Then
                                        ' The strict comparison keeps the first of equal lengths.
                                        ' Aux starts at 0 in each pass, so only entries with more
                                        ' than zero days can be picked.
                                        If vt_RaisAfast(I1).QtDiaAfa > Aux Then
                                            Aux = vt_RaisAfast(I1).QtDiaAfa
                                            iMesIni = I1
                                        End If
                                    End If
                                Next
                                vt_RaisAfast(iMesIni).SituaAfa = "1"
                            Next
                            ' The picked entries are written in array order, not by length. For
                            ' example, lengths 10, 40, 5 and 30 pick 40, 30 and 10, which are
                            ' written as 10, 40, 30.
                            z = 0
                            For I1 = 1 To UBound6(vt_RaisAfast)
                                If vt_RaisAfast(I1).SituaAfa = "1" Then
                                    z = z + 1
                                    If z = 1 Then
                                        .MotAf1 = vt_RaisAfast(I1).MotvoAfa
                                        .DtIniAf1 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(I1).DtIniAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(I1).DtIniAfa)), "00")
                                        .DtFimAf1 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(I1).DtFimAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(I1).DtFimAfa)), "00")
                                    ElseIf z = 2 Then
                                        .MotAf2 = vt_RaisAfast(I1).MotvoAfa
                                        .DtIniAf2 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(I1).DtIniAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(I1).DtIniAfa)), "00")
                                        .DtFimAf2 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(I1).DtFimAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(I1).DtFimAfa)), "00")
                                    ElseIf z = 3 Then
                                        .MotAf3 = vt_RaisAfast(I1).MotvoAfa
                                        .DtIniAf3 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(I1).DtIniAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(I1).DtIniAfa)), "00")
                                        .DtFimAf3 = Format6(Microsoft.VisualBasic.Day(CDate(vt_RaisAfast(I1).DtFimAfa)), "00") & Format6(Microsoft.VisualBasic.Month(CDate(vt_RaisAfast(I1).DtFimAfa)), "00")
                                    End If
                                End If
                            Next

                        End If
                        ' The total absence days are taken from iTotDiasAfast only when fGetAfast
                        ' reported absences. Otherwise they stay 0.
                        .QtdeDiasAf = iTotDiasAfast

                    End If

                    ' A null CBO gives six zeros. Otherwise the six rightmost characters of the
                    ' zero-padded value are kept.
                    .CBO = If(IsDBNull(cboColab), "000000", Strings.Right(Format6(cboColab, "000000"), 6))

                    vrSalario = 0

                    ' The reported salary starts from salContr and may grow by vlrDiretor and
                    ' totComis below.
                    vrSalario = salContr

                    If IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) = False Then
                        ' vlrDiretor is added only when the person's link type code is "80".
                        If dsetrat.Fields("pffRAISTpVinculo").Value = "80" Then
                            vrSalario = vrSalario + vlrDiretor
                        End If
                    End If

                    ' Commission is added when pffRAISComissao is 1 or 2. For example, salContr
                    ' 3000 with totComis 500 gives 3500, and this total is also the value compared
                    ' with Lim5SM.
                    If dsetrat.Fields("pffRAISComissao").Value = 1 Or dsetrat.Fields("pffRAISComissao").Value = 2 Then
                        vrSalario = vrSalario + totComis
                    End If
                    .salContr = vrSalario

                    ' Column 1 of vtRaisGlo holds the month's pay. A month goes to this row only
                    ' when vtVinc marks it with this link's code, and every other month is written
                    ' as 0.
                    If vtVinc(1) = vtVincDifCod(iVinc) Then
                        .RemJan = vtRaisGlo(1, 1)
                    Else
                        .RemJan = 0
                    End If
                    If vtVinc(2) = vtVincDifCod(iVinc) Then
                        .RemFev = vtRaisGlo(2, 1)
                    Else
                        .RemFev = 0
                    End If
                    If vtVinc(3) = vtVincDifCod(iVinc) Then
                        .RemMar = vtRaisGlo(3, 1)
                    Else
                        .RemMar = 0
                    End If
                    If vtVinc(4) = vtVincDifCod(iVinc) Then
                        .RemAbr = vtRaisGlo(4, 1)
                    Else
                        .RemAbr = 0
                    End If
                    If vtVinc(5) = vtVincDifCod(iVinc) Then
                        .RemMai = vtRaisGlo(5, 1)
                    Else
                        .RemMai = 0
                    End If
                    If vtVinc(6) = vtVincDifCod(iVinc) Then
                        .RemJun = vtRaisGlo(6, 1)
                    Else
                        .RemJun = 0
                    End If
                    If vtVinc(7) = vtVincDifCod(iVinc) Then
                        .RemJul = vtRaisGlo(7, 1)
                    Else
                        .RemJul = 0
                    End If
                    If vtVinc(8) = vtVincDifCod(iVinc) Then
                        .RemAgo = vtRaisGlo(8, 1)
                    Else
                        .RemAgo = 0
                    End If
                    If vtVinc(9) = vtVincDifCod(iVinc) Then
                        .RemSet = vtRaisGlo(9, 1)
                    Else
                        .RemSet = 0
                    End If
                    If vtVinc(10) = vtVincDifCod(iVinc) Then
                        .RemOut = vtRaisGlo(10, 1)
                    Else
                        .RemOut = 0
                    End If
                    If vtVinc(11) = vtVincDifCod(iVinc) Then
                        .RemNov = vtRaisGlo(11, 1)
                    Else
                        .RemNov = 0
                    End If
                    If vtVinc(12) = vtVincDifCod(iVinc) Then
                        .RemDez = vtRaisGlo(12, 1)
                    Else
                        .RemDez = 0
                    End If

                    ' Column 2 is summed into the advance of the 13th and column 3 into the 13th
                    ' salary, over this link's months only.
                    totAdt13 = 0
                    tot13Sal = 0
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            totAdt13 = totAdt13 + vtRaisGlo(z, 2)
                            tot13Sal = tot13Sal + vtRaisGlo(z, 3)
                        End If
                    Next
                    .RemAd13 = totAdt13
                    .Rem13Sal = tot13Sal
                    ' An advance month is reported only when an advance exists. The person's own
                    ' month wins when it is set and nonzero, otherwise mesAdt13 is used. Without
                    ' an advance the month is "00".
                    If totAdt13 <> 0 Then
                        If IsDBNull(dsetrat.Fields("pffRAISMesAdt13Sal").Value) = False Then
                            If dsetrat.Fields("pffRAISMesAdt13Sal").Value <> 0 Then
                                .MesAd13 = Format6(Trim(dsetrat.Fields("pffRAISMesAdt13Sal").Value), "00")
                            Else
                                .MesAd13 = Format6(mesAdt13, "00")
                            End If
                        Else
                            .MesAd13 = Format6(mesAdt13, "00")
                        End If
                    Else
                        .MesAd13 = String6(2, "0")
                    End If

                    ' Parameter 24 is read from the branch for an unlinked person. For a link it
                    ' is read from its GRPS group, falling back to the branch when the group has
                    ' none.
                    If vtVincDifInscr(iVinc) = String6(14, "0") Then
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                        sParFil = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
                    Else
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                        sParFil = CR77Lib.oModObj.CR_fPesqPrGrp(vtVincCodGRPS(iVinc), 24)
                        If Trim(sParFil) = "" Then
                            ' Sem parametro no CODGRPS, usa o parametro da filial
                            sParFil = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields("ratNroFilial").Value, 24)
                        End If

                    End If

                    ' The 13th-salary month is reported only when a 13th salary exists. The
                    ' person's own nonzero month wins. Otherwise a parameter of "S", in any case,
                    ' gives "99" and anything else gives mes13Sal.
                    If tot13Sal <> 0 Then
                        If IsDBNull(dsetrat.Fields("pffRAISMes13Sal").Value) = False Then
                            If dsetrat.Fields("pffRAISMes13Sal").Value <> 0 Then
                                .mes13Sal = Format6(Trim(dsetrat.Fields("pffRAISMes13Sal").Value), "00")
                            Else
                                If UCase(sParFil) = "S" Then
                                    .mes13Sal = "99"
                                Else
                                    .mes13Sal = Format6(mes13Sal, "00")
                                    ' For "CST0027", when the 13th month equals the advance month
                                    ' and that month is not "00", the advance month moves back by
                                    ' one. For example, "12" and "12" give an advance month of 11.
                                    If CR77LibLogin.HSIS.CustomID = "CST0027" Then
                                        If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
                                            .MesAd13 = Val(.MesAd13) - 1
                                            If .MesAd13 < 0 Then .MesAd13 = 0
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            If UCase(sParFil) = "S" Then
                                .mes13Sal = "99"
                            Else
                                .mes13Sal = Format6(mes13Sal, "00")
                                If CR77LibLogin.HSIS.CustomID = "CST0027" Then
                                    If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
                                        .MesAd13 = Val(.MesAd13) - 1
                                        If .MesAd13 < 0 Then .MesAd13 = 0
                                    End If
                                End If
                            End If
                        End If
                    Else
                        .mes13Sal = String6(2, "0")
                    End If
                    ' TratarRacaCor
                    If IsDBNull(dsetrat.Fields("pffRacaCor").Value) = False Then
                        ' A stored race/colour "0" is written as "1". Other values keep their last
                        ' character, for example "08" gives "8". A null value uses the last
                        ' character of txRacaCor, or a space if the box is empty.
                        If Trim(dsetrat.Fields("pffRacaCor").Value) = "0" Then
                            .RacaCor = "1"
                        Else
                            .RacaCor = Strings.Right(Trim(dsetrat.Fields("pffRacaCor").Value), 1)
                        End If
                    Else
                        If txRacaCor.Text <> "" Then
                            .RacaCor = Strings.Right(Trim(txRacaCor.Text), 1)
                        Else
                            .RacaCor = Space(1)
                        End If
                    End If


                    If IsDBNull(dsetrat.Fields("pfiDeficFisico").Value) = False Then
                        ' Disability codes 2 and 5 are written as 6, and 0, 3 and 4 as 0. Any
                        ' other code is translated from the disability type through the "TPDEFIC"
                        ' table, and a missing type or blank translation gives a space. A null
                        ' code gives "0".
                        Select Case dsetrat.Fields("pfiDeficFisico").Value
                            Case 2, 5
                                .DeficFisico = 6
                            Case 0, 3, 4
                                .DeficFisico = 0
                            Case Else
                                If IsDBNull(dsetrat.Fields("pfiTipoDeficiencia").Value) = False Then
                                    vrTipoDefic = fGetCodRAIS("TPDEFIC", dsetrat.Fields("pfiTipoDeficiencia").Value)
                                    If Trim(vrTipoDefic) = "" Then
                                        .DeficFisico = Space(1)
                                    Else

                                        .DeficFisico = vrTipoDefic
                                    End If
                                Else
                                    .DeficFisico = Space(1)
                                End If
                        End Select
                    Else
                        .DeficFisico = "0"
                    End If

                    'IndAlvara
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(9)
                    ' Global parameter 9 names a user field. A non-numeric parameter, or a person
                    ' without a value, gives "2". A value of "S", in any case, gives "1".
                    If IsNumeric6(Trim(sParGlobal)) = False Then
                        .IndAlvara = "2"
                    Else
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            If UCase(oEstCUs.VcuString) = "S" Then
                                .IndAlvara = "1"
                            Else
                                .IndAlvara = "2"
                            End If
                        Else
                            .IndAlvara = "2"
                        End If
                    End If

                    ' Zero is written as "2" and every other value as "1".
                    If dsetrat.Fields("pfiSexo").Value = 0 Then
                        .Sexo = "2"
                    Else
                        .Sexo = "1"
                    End If
                    ' The notice-pay value is column 6 of vtRaisGlo, summed over this link's
                    ' months.
                    AvisoPrevio = 0
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            AvisoPrevio = AvisoPrevio + vtRaisGlo(z, 6)
                        End If
                    Next
                    .AvPrevioInd = AvisoPrevio
                    ' The leave summary starts as the sum of column 7 over the link's months. When
                    ' parameter 20 names a user field and the person has a value there, that value
                    ' replaces the sum. Parameters 21, 23, 25 and 27 do the same below for columns
                    ' 8, 9, 10 and 11.
                    dblValor = 0
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            dblValor = dblValor + vtRaisGlo(z, 7)
                        End If
                    Next
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(20)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            dblValor = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResFerias = dblValor

                    dblValor = 0
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            dblValor = dblValor + vtRaisGlo(z, 8)
                        End If
                    Next
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(21)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            dblValor = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResHorExtras = dblValor

                    dblValor = 0
                    ' Parameters 22, 24 and 26 have no sum from vtRaisGlo. They default to 0 and
                    ' read the integer value of the user field instead of the decimal one.
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(22)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            dblValor = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResHorExtrasM = dblValor

                    dblValor = 0
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            dblValor = dblValor + vtRaisGlo(z, 9)
                        End If
                    Next
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(23)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            dblValor = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResAcrSalar = dblValor

                    dblValor = 0
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(24)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            dblValor = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResAcrSalarM = dblValor

                    dblValor = 0
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            dblValor = dblValor + vtRaisGlo(z, 10)
                        End If
                    Next
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(25)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            dblValor = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResOutrAcrSalar = dblValor

                    dblValor = 0
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(26)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            dblValor = oEstCUs.VcuValorInt
                        End If
                    End If
                    .ResOutrAcrSalarM = dblValor

                    dblValor = 0
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            dblValor = dblValor + vtRaisGlo(z, 11)
                        End If
                    Next
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(27)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            dblValor = oEstCUs.VcuValorDbl
                        End If
                    End If
                    .ResMultaFGTS = dblValor

                    'ValorContrAssociativa1, CNPJContrAssociativa1
                    'ValorContrAssociativa2, CNPJContrAssociativa2
                    dblValor = 0
                    ' Months with a nonzero column 12 are split by union. Every month of the first
                    ' union seen goes to value 1, and months of any other union go to value 2,
                    ' with the CNPJ of the second union seen. For example, Jan A 10, Feb B 5, Mar
                    ' C 3, Apr A 10 give value 1 = 20 for A and value 2 = 8 for B.
                    vlrContribAssoc = 0
                    sSind1 = ""
                    sSind2 = ""
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            If vtRaisGlo(z, 12) <> 0 Then
                                If sSind1 = "" Then
                                    sSind1 = vtVincSind(z)
                                    dblValor = dblValor + vtRaisGlo(z, 12)
                                Else
                                    If sSind1 = vtVincSind(z) Then
                                        dblValor = dblValor + vtRaisGlo(z, 12)
                                    Else
                                        If sSind2 = "" Then
                                            sSind2 = vtVincSind(z)
                                            vlrContribAssoc = vlrContribAssoc + vtRaisGlo(z, 12)
                                        Else
                                            vlrContribAssoc = vlrContribAssoc + vtRaisGlo(z, 12)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Each CNPJ is looked up by union code through CR_fGetCNPJSind, and fourteen
                    ' zeros stand in when no union contributed.
                    .ValorContrAssociativa1 = dblValor
                    If sSind1 <> "" Then
                        .CNPJContrAssociativa1 = CR77Lib.oModObj.CR_fGetCNPJSind(sSind1)
                    Else
                        .CNPJContrAssociativa1 = String6(14, "0")
                    End If
                    .ValorContrAssociativa2 = vlrContribAssoc
                    If sSind2 <> "" Then
                        .CNPJContrAssociativa2 = CR77Lib.oModObj.CR_fGetCNPJSind(sSind2)
                    Else
                        .CNPJContrAssociativa2 = String6(14, "0")
                    End If

                    ' The union contribution sums column 13 over every month of the link
                    ' regardless of union. Its CNPJ is the union of the first month with a nonzero
                    ' value. The assistance and confederative contributions below follow the same
                    ' rule with columns 14 and 15.
                    dblValor = 0
                    sSind1 = ""
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            dblValor = dblValor + vtRaisGlo(z, 13)
                            If vtRaisGlo(z, 13) <> 0 Then
                                If sSind1 = "" Then
                                    sSind1 = vtVincSind(z)
                                End If
                            End If
                        End If
                    Next
                    .ValorContrSindical = dblValor
                    If sSind1 <> "" Then
                        .CNPJContrSindical = CR77Lib.oModObj.CR_fGetCNPJSind(sSind1)
                    Else
                        .CNPJContrSindical = String6(14, "0")
                    End If

                    dblValor = 0
                    sSind1 = ""
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            dblValor = dblValor + vtRaisGlo(z, 14)
                            If vtRaisGlo(z, 14) <> 0 Then
                                If sSind1 = "" Then
                                    sSind1 = vtVincSind(z)
                                End If
                            End If
                        End If
                    Next
                    .ValorContrAssistencial = dblValor
                    If sSind1 <> "" Then
                        .CNPJContrAssistencial = CR77Lib.oModObj.CR_fGetCNPJSind(sSind1)
                    Else
                        .CNPJContrAssistencial = String6(14, "0")
                    End If

                    dblValor = 0
                    sSind1 = ""
                    For z = 1 To 12
                        If vtVinc(z) = vtVincDifCod(iVinc) Then
                            dblValor = dblValor + vtRaisGlo(z, 15)
                            If vtRaisGlo(z, 15) <> 0 Then
                                If sSind1 = "" Then
                                    sSind1 = vtVincSind(z)
                                End If
                            End If
                        End If
                    Next
                    .ValorContrConfederativa = dblValor
                    If sSind1 <> "" Then
                        .CNPJContrConfederativa = CR77Lib.oModObj.CR_fGetCNPJSind(sSind1)
                    Else
                        .CNPJContrConfederativa = String6(14, "0")
                    End If

                    ' The work municipality is seven zeros unless parameter 28 names a user field
                    ' with a non-empty text value for the person.
                    .CodMunicipioTrabalho = String6(7, "0")
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(28)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            If oEstCUs.VcuString <> "" Then
                                .CodMunicipioTrabalho = oEstCUs.VcuString
                            End If
                        End If
                    End If

                    'HorasTrabJan..
                    If vtVinc(1) = vtVincDifCod(iVinc) Then
                        ' Hours round up only when the fraction, formatted to two decimals,
                        ' exceeds 0.5. For example, 160.6 gives 161 and 160.5 gives 160. Months
                        ' outside the link are 0. The same rule repeats for every month below.
                        If Format6(vtRaisGlo(1, 16) - Int(vtRaisGlo(1, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabJan = Int(vtRaisGlo(1, 16)) + 1
                        Else
                            .HorasTrabJan = Int(vtRaisGlo(1, 16))
                        End If
                    Else
                        .HorasTrabJan = 0
                    End If
                    If vtVinc(2) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(2, 16) - Int(vtRaisGlo(2, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabFev = Int(vtRaisGlo(2, 16)) + 1
                        Else
                            .HorasTrabFev = Int(vtRaisGlo(2, 16))
                        End If
                    Else
                        .HorasTrabFev = 0
                    End If
                    If vtVinc(3) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(3, 16) - Int(vtRaisGlo(3, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabMar = Int(vtRaisGlo(3, 16)) + 1
                        Else
                            .HorasTrabMar = Int(vtRaisGlo(3, 16))
                        End If
                    Else
                        .HorasTrabMar = 0
                    End If
                    If vtVinc(4) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(4, 16) - Int(vtRaisGlo(4, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabAbr = Int(vtRaisGlo(4, 16)) + 1
                        Else
                            .HorasTrabAbr = Int(vtRaisGlo(4, 16))
                        End If
                    Else
                        .HorasTrabAbr = 0
                    End If
                    If vtVinc(5) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(5, 16) - Int(vtRaisGlo(5, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabMai = Int(vtRaisGlo(5, 16)) + 1
                        Else
                            .HorasTrabMai = Int(vtRaisGlo(5, 16))
                        End If
                    Else
                        .HorasTrabMai = 0
                    End If
                    If vtVinc(6) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(6, 16) - Int(vtRaisGlo(6, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabJun = Int(vtRaisGlo(6, 16)) + 1
                        Else
                            .HorasTrabJun = Int(vtRaisGlo(6, 16))
                        End If
                    Else
                        .HorasTrabJun = 0
                    End If
                    If vtVinc(7) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(7, 16) - Int(vtRaisGlo(7, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabJul = Int(vtRaisGlo(7, 16)) + 1
                        Else
                            .HorasTrabJul = Int(vtRaisGlo(7, 16))
                        End If
                    Else
                        .HorasTrabJul = 0
                    End If
                    If vtVinc(8) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(8, 16) - Int(vtRaisGlo(8, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabAgo = Int(vtRaisGlo(8, 16)) + 1
                        Else
                            .HorasTrabAgo = Int(vtRaisGlo(8, 16))
                        End If
                    Else
                        .HorasTrabAgo = 0
                    End If
                    If vtVinc(9) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(9, 16) - Int(vtRaisGlo(9, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabSet = Int(vtRaisGlo(9, 16)) + 1
                        Else
                            .HorasTrabSet = Int(vtRaisGlo(9, 16))
                        End If
                    Else
                        .HorasTrabSet = 0
                    End If
                    If vtVinc(10) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(10, 16) - Int(vtRaisGlo(10, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabOut = Int(vtRaisGlo(10, 16)) + 1
                        Else
                            .HorasTrabOut = Int(vtRaisGlo(10, 16))
                        End If
                    Else
                        .HorasTrabOut = 0
                    End If
                    If vtVinc(11) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(11, 16) - Int(vtRaisGlo(11, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabNov = Int(vtRaisGlo(11, 16)) + 1
                        Else
                            .HorasTrabNov = Int(vtRaisGlo(11, 16))
                        End If
                    Else
                        .HorasTrabNov = 0
                    End If
                    If vtVinc(12) = vtVincDifCod(iVinc) Then
                        If Format6(vtRaisGlo(12, 16) - Int(vtRaisGlo(12, 16)), "#,##0.00") > (1 / 2) Then
                            .HorasTrabDez = Int(vtRaisGlo(12, 16)) + 1
                        Else
                            .HorasTrabDez = Int(vtRaisGlo(12, 16))
                        End If

                    Else
                        .HorasTrabDez = 0
                    End If

                    'IndSindicalizado
                    If opSindical(0).Value = True Then
                        .IndSindicalizado = "1"
                    Else
                        .IndSindicalizado = "2"
                    End If
                    ' The option on the form sets the default, and parameter 47 can override it
                    ' per person: "S", in any case, gives "1", and any other stored value gives
                    ' "2". A person with no value keeps the form's choice.
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(47)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                            If UCase(oEstCUs.VcuString) = "S" Then
                                .IndSindicalizado = "1"
                            Else
                                .IndSindicalizado = "2"
                            End If
                        End If
                    End If


                    .MATRIC = dsetrat.Fields("pesMatrExterna").Value
                    ' CodVinc ties the row to the link. Together with InscrVinc and CodGRPS below,
                    ' it tells the rows of one person apart.
                    .CodVinc = vtVincDifCod(iVinc)

                    ' A company of type "1" uses the branch CGC as its main inscription. Every
                    ' other type uses the branch CEI, both zero-padded to fourteen digits.
                    If dsetrat.Fields("empTipoEmpresa").Value = "1" Then
                        .InscrPrinc = Format6(dsetrat.Fields("filCGCCompleto").Value, "00000000000000")
                    Else
                        .InscrPrinc = Format6(dsetrat.Fields("filCEINumero").Value, "00000000000000")
                    End If
                    .InscrVinc = vtVincDifInscr(iVinc)
                    .CodGRPS = vtVincCodGRPS(iVinc)

                    ' With opPartPAT(0), every link is counted in vtVincRais under its branch and
                    ' link inscription, and the row's two flags say on which side of Lim5SM its
                    ' salary falls.
                    If opPartPAT(0).Value = True Then
                        bRet = False
                        ' The search runs from index 0. When nothing matches, z ends one past the
                        ' last index, and ReDim Preserve grows the array to that size. For
                        ' example, entries 0 to 2 with no match give z = 3 and a new entry 3.
                        For z = 0 To UBound6(vtVincRais)
                            If vtVincRais(z).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And
                                vtVincRais(z).InscrVinc = vtVincDifInscr(iVinc) Then
                                bRet = True
                                Exit For
                            End If
                        Next
                        If bRet = False Then
                            ReDim Preserve vtVincRais(z)
                            vtVincRais(z).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
                            vtVincRais(z).InscrVinc = vtVincDifInscr(iVinc)
                        End If
                        ' The comparison is strict: a salary exactly at Lim5SM counts in Vinc5SM.
                        If vrSalario > Lim5SM Then
                            vtVincRais(z).VincAc5SM = vtVincRais(z).VincAc5SM + 1
                            .IdVincAc5SM = 1
                            .IdVinc5SM = 0
                        Else
                            vtVincRais(z).Vinc5SM = vtVincRais(z).Vinc5SM + 1
                            .IdVincAc5SM = 0
                            .IdVinc5SM = 1
                        End If

                    Else
                        ' With opPartPAT(1), only people whose user field named by parameter 8
                        ' holds "S" are counted, using the same branch/inscription search and
                        ' salary split.
                        sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(8)
                        If IsNumeric6(Trim(sParGlobal)) Then
                            If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) = True Then
                                If UCase(oEstCUs.VcuString) = "S" Then
                                    bRet = False
                                    For z = 0 To UBound6(vtVincRais)
                                        If vtVincRais(z).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And
                                            vtVincRais(z).InscrVinc = vtVincDifInscr(iVinc) Then
                                            bRet = True
                                            Exit For
                                        End If
                                    Next
                                    If bRet = False Then
                                        ReDim Preserve vtVincRais(z)
                                        vtVincRais(z).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
                                        vtVincRais(z).InscrVinc = vtVincDifInscr(iVinc)
                                    End If
                                    If vrSalario > Lim5SM Then

                                        vtVincRais(z).VincAc5SM = vtVincRais(z).VincAc5SM + 1
                                        .IdVincAc5SM = 1
                                        .IdVinc5SM = 0
                                    Else
                                        vtVincRais(z).Vinc5SM = vtVincRais(z).Vinc5SM + 1
                                        .IdVincAc5SM = 0
                                        .IdVinc5SM = 1
                                    End If
                                End If
                            End If
                        End If

                    End If

                    iRet = .BuscaChave()

                    ' BuscaChave runs before Salva(1) on the same object. Retorno true after
                    ' saving ends the whole run at Fim.
                    .Salva(1)
                    If .Retorno Then
                        GoTo Fim

                    End If

                End With
                DoEvents6()
            Next
BuscaProx:
            lContReg = lContReg + 1
            cont = CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/4", lContReg * sngFator)
            dsetrat.MoveNext()
        Loop

        If chkProcUnif.Value = vbUnchecked Then
            For z = 1 To NroFil
                ' Each branch in the list with no person saved in this phase gets a negative row,
                ' but only when its column 9 in vtPrFil is "S". vtFilEx is indexed by branch
                ' number and vtPrFil by list position.
                If vtFilEx(vtFil(z)) = 0 Then
                    For I1 = 1 To NroFil
                        If vtFil(I1) = z Then
                            Exit For
                        End If
                    Next
                    If vtPrFil(z, 9) = "S" Then
                        With oRais
                            'Seleciona Empresa e filial ativa
                            .CodEmpresa = sCodEmp
                            .NroFilial = vtFil(z)
                            ' A negative row has person 0, Negativa 1, link 1, a zero link
                            ' inscription and cleared PAT flags. Phase 4 writes its branch header
                            ' but no fGeraReg2 detail.
                            .CodPessoa = 0
                            .Negativa = 1
                            .CodEmpresaAnt = sCodEmp
                            .NroFilialAnt = vtFil(z)
                            .CodVinc = 1
                            ' The main inscription of a negative row is the branch number as text,
                            ' for example "3" for branch 3.
                            .InscrPrinc = CStr(vtFil(z))

                            .InscrVinc = String6(14, "0")
                            .CodGRPS = 0
                            .IdVinc5SM = 0
                            .IdVincAc5SM = 0
                            .BuscaChave()
                            .Salva(1)
                            If .Retorno Then
                                GoTo Fim
                            End If

                        End With
                    End If
                End If
                DoEvents6()
            Next
        Else
            For z = 1 To UBound6(tbEmp)
                ' In unified mode the test uses the unified branch from tbFilUni.
                If vtFilEx(tbFilUni(z)) = 0 Then
                    For I1 = 1 To UBound6(tbEmp)
                        If vtFil(I1) = z Then
                            Exit For
                        End If
                    Next
                    If vtPrFil(z, 9) = "S" Then
                        With oRais
                            'Seleciona Empresa e filial ativa
                            .CodEmpresa = sCodEmp
                            .NroFilial = tbFilUni(z)
                            .CodPessoa = 0
                            .Negativa = 1
                            .CodEmpresaAnt = sCodEmp
                            .NroFilialAnt = tbFilUni(z)
                            .CodVinc = 1
                            .InscrPrinc = CStr(vtFil(z))

                            .InscrVinc = String6(14, "0")
                            .CodGRPS = 0
                            .IdVinc5SM = 0
                            .IdVincAc5SM = 0
                            .BuscaChave()
                            .Salva(1)
                            If .Retorno Then
                                GoTo Fim
                            End If
                        End With
                        ' Marking the unified branch after writing keeps several tbEmp entries
                        ' that share one unified branch to a single negative row.
                        vtFilEx(tbFilUni(z)) = 1
                    End If
                End If
                DoEvents6()
            Next
        End If

        'Pesquisa a Movimentacao do Empregado

        If Me.chkGlobal.Value = vbUnchecked Then
            ' Totals and counters restart per company only in single mode. In global mode they
            ' carry on across companies, so numbering continues through the one output file.
            vr_Tp1_Tot = 0
            vr_Tp2_Tot = 0
            vrNrSeq = 0
            vrRegDisq = 0
            iCancelado = 0
        End If

        ' Phase 4 reads back every RAIS row of this company, joined to its company and branch.
        sFrom = " FROM EMPRESA, FILIAL, RAIS"
        sFrom = sFrom & " WHERE empCodEmpresa = '" & sCodEmp & "' AND"

        sFrom = sFrom & " empCodEmpresa = filCodEmpresa"
        sFrom = sFrom & " AND filCodEmpresa = raiCodEmpresa"
        sFrom = sFrom & " AND filNroFilial = raiNroFilial"

        lTotReg = 0
        SQL = "SELECT Count(raiCodPessoa) AS C" & sFrom
        dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
        lTotReg = dsetrai.Fields("c").Value

        ' A company without RAIS rows shows a message and goes to Fim1. The run then moves to the
        ' next company in global mode, or on to fGeraReg9 in single mode.
        If lTotReg = 0 Then
            iRet = oErr.CR_Msg(289, 64, "Crítica")
            GoTo Fim1
        End If

        If lTotReg > 0 Then
            sngFator = 100 / lTotReg
            lContReg = 0
        End If

        ' The break logic below relies on this order: rows of one branch are adjacent, and within
        ' a branch rows of one link inscription are adjacent.
        SQL = "SELECT * " & sFrom
        SQL = SQL & " ORDER BY raiCodEmpresa, raiNroFilial, "
        SQL = SQL & " raiInscrVinc, raiPisPasep ASC"
        dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(SQL)


        cont = CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "", 0)
        ' iPrimReg 0 makes the first row write the headers. iNroPrefixo -1, filial_ant and
        ' sVincAnt start the break detection for this company.
        iPrimReg = 0
        iNroPrefixo = -1
        sVincAnt = ""
        filial_ant = 0

        ' The first row is tested at LoopGeracao before NovoTipo is reached.
        GoTo LoopGeracao

NovoTipo:
        ' Only when UltTipo is 2 and the destination is not opMgDest(0) can the file be split into
        ' volumes. In every other case control falls through to GeraFilial.
        If UltTipo = 2 Then
            If opMgDest(0).Value = False Then
                ' More than 4500 records on the current volume closes it with fGeraReg9, pushes
                ' code 1 and opens the next volume through NovoDisco1. For example, 4501 splits
                ' and 4500 does not.
                If vrRegDisq > 4500 Then
                    z = fGeraReg9()
                    Select Case z
                        Case -1
                            GoTo Fim
                        Case Else
                            stkRetorno.Push(1)
                            GoTo NovoDisco1
                    End Select
                Else
                    GoTo ContinRodegData
                End If
            Else
                GoTo ContinRodegData1
            End If
        Else
            GoTo GeraFilial
        End If
NovoReg9:

        ' A cancelled disk change ends the run here, before headers are written to a file that was
        ' never opened.
        If iCancelado = -1 Then
            GoTo Fim
        End If

        ' A new volume starts with fresh header and branch records before the pending row's detail
        ' is written at GeraFilial.
        z = fGeraReg0()
        Select Case z
            Case -1
                GoTo Fim
        End Select
        z = fGeraReg1()
        Select Case z
            Case -1
                GoTo Fim
        End Select
' These three labels mark the same point, so every path through NovoTipo ends up writing the
' current row.
ContinRodegData:
ContinRodegData1:
GeraFilial:

        ' Only rows that are not negative get a detail record.
        If dsetrai.Fields("raiNegativa").Value = 0 Then
            z = fGeraReg2()
            Select Case z
                Case -1
                    GoTo Fim
            End Select
        End If

ProxRegRais:

        lContReg = lContReg + 1
        ' The progress caption uses the row's own company code, which matches sCodEmp because the
        ' query filters on it.
        cont = CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "Fase 4/4", lContReg * sngFator)
        dsetrai.MoveNext()
        DoEvents6()
LoopGeracao:


        ' When rows remain, the first row writes the headers. Later rows write a branch record
        ' when the branch changes, or when the link inscription changes within the same branch.
        If dsetrai.EOF = False Then
            If iPrimReg = 0 Then
                iPrimReg = 1
                ' In global mode fGeraReg0 is called only for the first company that has rows,
                ' guarded by IdReg0. In single mode it is called for the company's first row.
                If Me.chkGlobal.Value = vbChecked Then
                    If IdReg0 = 0 Then
                        z = fGeraReg0()
                        Select Case z
                            Case -1
                                GoTo Fim
                        End Select
                        IdReg0 = 1
                    End If
                Else
                    z = fGeraReg0()
                    Select Case z
                        Case -1
                            GoTo Fim
                    End Select
                End If

                z = fGeraReg1()
                Select Case z
                    Case -1
                        GoTo Fim
                End Select

                filial_ant = dsetrai.Fields("raiNroFilial").Value
                CodigoEmpr = dsetrai.Fields("raiCodEmpresaAnt").Value
                Codfil = dsetrai.Fields("raiNroFilialAnt").Value
                sVincAnt = dsetrai.Fields("raiInscrVinc").Value
            Else
                ' A new branch resets iNroPrefixo to -1 before fGeraReg1. For example, rows
                ' (branch 1, X), (1, X), (1, Y), (2, Y) call fGeraReg1 at the first, third and
                ' fourth rows.
                If dsetrai.Fields("raiNroFilial").Value <> filial_ant Then
                    iNroPrefixo = -1
                    z = fGeraReg1()
                    Select Case z
                        Case -1
                            GoTo Fim
                    End Select

                    filial_ant = dsetrai.Fields("raiNroFilial").Value
                    CodigoEmpr = dsetrai.Fields("raiCodEmpresaAnt").Value
                    Codfil = dsetrai.Fields("raiNroFilialAnt").Value
                    sVincAnt = dsetrai.Fields("raiInscrVinc").Value
                Else
                    ' A change of link inscription inside the same branch calls fGeraReg1 without
                    ' resetting iNroPrefixo.
                    If dsetrai.Fields("raiInscrVinc").Value <> sVincAnt Then
                        z = fGeraReg1()
                        Select Case z
                            Case -1
                                GoTo Fim
                        End Select

                        CodigoEmpr = dsetrai.Fields("raiCodEmpresaAnt").Value
                        Codfil = dsetrai.Fields("raiNroFilialAnt").Value
                        sVincAnt = dsetrai.Fields("raiInscrVinc").Value
                    End If

                End If
            End If

            ' Each remaining row passes through NovoTipo, so the volume check runs once per row
            ' before its detail is written.
            GoTo NovoTipo
        End If
Fim1:
        ' In global mode the next company is taken from sListaEmp. Otherwise the run goes on to
        ' the closing record.
        If Me.chkGlobal.Value = vbChecked Then
            GoTo NovaEmp
        End If

Fim2:
        ' The closing record is written once per run, after the last company. Its result leads
        ' nowhere else, and control falls into Fim either way.
        z = fGeraReg9()

        If z = -1 Then
        End If
Fim:
        ' The common exit for success, abort and error. The file is closed only while iArqAberto
        ' says one is open.
        CR77Lib.CR_sResetProgresso()
        Refresh()
        If iArqAberto = -1 Then
            FileClose6(ArqMagto)
        End If
        MousePointer = vbDefault
        Exit Sub
TrataErro:
        ' 32755 comes from cancelling the save dialog. It occurs before the file is opened, so
        ' only the pointer is restored.
        If Err.Number = 32755 Then
            MousePointer = vbDefault
            Exit Sub
        End If
        ' On a later volume, errors 71 and 76 abort at Fim. iArqAberto was cleared before that
        ' open, so nothing is closed twice.
        If iNroDisq > 1 Then
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", vbCritical, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
                GoTo Fim
            End If
            If Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", vbCritical, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
                GoTo Fim
            End If
        Else
            ' On the first volume, errors 71 and 76 show the save dialog again through Resume
            ' Inicio.
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", vbCritical, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
                Resume Inicio
            End If
            If Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", vbCritical, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
                Resume Inicio
            End If
        End If
        ' Any other error is passed to CR_TrataErros. Retry runs the failing statement again,
        ' Ignore goes on with the next one, and any other answer resets progress and ends at Fim.
        iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
        Select Case iRet
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        CR77Lib.CR_sResetProgresso()
        Resume Fim
        Resume
' Only reached by GoTo with a code already pushed on stkRetorno. It closes the current volume before
' opening the next one. For diskettes, the user either confirms a disk change or cancels.
' Cancelling sets iCancelado to -1 so NovoReg9 goes to Fim instead of writing headers.
NovoDisco1:
        If iArqAberto = -1 Then
            FileClose6(ArqMagto)
        End If
        iArqAberto = 0
        ' Only the diskette destination asks for a disk change. Every other destination opens the
        ' next volume directly.
        If opMgDest(2).Value = True Then
            iRet = MsgBox6("Coloque outro disquete na unidade!", vbOKCancel, "Troca de Disquete")

            If iRet = vbCancel Then
                iCancelado = -1
                GoTo RetornoDisco
            Else
                iCancelado = 0
            End If
        Else
            iCancelado = 0
        End If
        ' The volume count rises before the name is rebuilt, so the second volume gets "002".
        iNroDisq = iNroDisq + 1
        If opMgDest(1).Value = True Then
            ' Drops the three-digit suffix and appends the new count. For example, "RAIS.txt.001"
            ' becomes "RAIS.txt.002".
            sNomeArq = Mid(sNomeArq, 1, Len6(sNomeArq) - 3)
            sNomeArq = sNomeArq & Format6(iNroDisq, "000")
        End If

        ' Each volume is opened with the same mode and record length as the first.
        ArqMagto = FreeFile6(0)
        FileOpen6(ArqMagto, sNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
        iArqAberto = -1
        ' Resetting the record count makes the 4500 limit apply to each volume separately.
        vrRegDisq = 0
' The cancel path skips the open and arrives here with iArqAberto = 0, so Fim does not close a file
' twice.
RetornoDisco:
        ' An empty stack means the block was entered without a pushed code, and raising error 3
        ' sends that case to TrataErro.
        If stkRetorno.Count = 0 Then Err.Raise(3)
        iRetorno = stkRetorno.Pop()
        ' Code 1 resumes at NovoReg9, which writes new headers or, after a cancel, ends the run.
        If iRetorno = 1 Then GoTo NovoReg9
    End Sub
End Class
