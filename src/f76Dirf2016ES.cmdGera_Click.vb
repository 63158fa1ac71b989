Imports ADODB
Imports VBLibrary

Partial Friend Class f76Dirf2016ES
    Inherits VB6Form

    ''' <summary>
    ''' Click handler that validates the form, asks for an output file, and then for each company
    ''' runs six phases. Individuals, legal entities, self-employed and foreign beneficiaries are
    ''' aggregated into work records through fGrvDirfCol and fGrvDirfExt. The oDrf records are then
    ''' written as declaration records, and health-plan records are written last. Control flows by
    ''' labels and GoTo, and pilhaRetorno stands in for GoSub/Return around Define_Disquete. Every
    ''' exit passes through Erro_Geracao, which closes the output file and restores the pointer.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click

        ' Return-point stack for the Define_Disquete block: code 1 resumes at
        ' Retorno_Fecha_Declaracao (after a per-branch file switch) and code 2 at
        ' Repete_Define_Disquete (after a size-triggered switch); a push must always precede the
        ' jump.
        Dim pilhaRetorno As New Stack(Of Integer)()
        Dim sNome As String = ""
        ' ArqAberto is -1 while ArqMagto is open and 0 otherwise; iCancela becomes -1 when the
        ' user cancels a disk change; iNroArq counts opened files and lets Tratar_Erro choose
        ' between retrying the file dialog and aborting.
        Dim ArqAberto, iCancela, iNroArq, Erro, i As Short
        Dim iNroRegs As Integer
        Dim CPerc As Single
        Dim m As Short
        Dim vrDepIRRF As Double
        Dim iGrupRub As Short
        Dim sUnid As String = ""
        Dim vrDepIRRFFer As Double
        Dim iMesRef, VarCont As Short
        Dim iCont As Integer
        Dim sCPF As String = ""
        Dim vTxt As String = ""
        Dim vValor As Double
        Dim sCNPJOper As String = ""
        Dim sCPFTit As String = ""
        Dim iNrBens As Short
        Dim iMesIncide, iTrab As Short
        Dim li As Integer
        Dim wDataNasc As Object = Nothing
        Dim bAchou As Boolean
        Dim sNomeDep As String = ""
        Dim sMenAviso As String = ""
        ' Checkpoint number raised as the run advances; Tratar_Erro appends it to the error text
        ' as "Ln.:", so it tells which stage failed, not a source line.
        Dim iContLin As Short

        ' Any runtime error from here on lands in Tratar_Erro, which may resume, retry the file
        ' dialog, or go to the cleanup at Erro_Geracao.
        On Error GoTo Tratar_Erro

        iContLin = 0
        ' Val of empty or non-numeric text is 0, so a blank year fails this test just like 2009;
        ' 2016 passes. Or evaluates both sides, which is harmless here.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' When option 1 of opGrupo is chosen, a group name is mandatory; focus goes to the
        ' pick-list button on tab 2 rather than to the text box.
        If opGrupo(1).Value Then
            If Trim(txDenomGrupo.Text) = "" Then
                Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        ' Option 0 forces group code 7; otherwise vrCodGrupo keeps its current form-level value.
        ' Every GRUPAMENTO_RUBRICA query and subgroup-name lookup below filters by it.
        If opGrupo(0).Value Then
            vrCodGrupo = 7
        End If

        If Trim(txNomeResp.Text) = "" Then
            Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 3
            txNomeResp.SetFocus()
            Exit Sub
        End If

        ' Responsible person's CPF: a wrong length, or a failed check on an 11-character value,
        ' only asks for confirmation; answering Yes continues with the value as typed.
        sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        If VB6Methods.Len6(sCPF) = 11 Then
            If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
                If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 3
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                SSTab1.Tab = 3
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        ' Phone must be "area-number" with a hyphen, e.g. "11-5555" gives i = 3, area "11" and
        ' number "5555"; no hyphen is rejected.
        i = InStr(txTel.Text, "-")
        If i = 0 Then
            Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsNumeric6(Mid(txTel.Text, 1, i - 1)) Then
            Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        ' Mid with the whole text length as count simply takes everything after the hyphen.
        If Not VB6Methods.IsNumeric6(Mid(txTel.Text, i + 1, VB6Methods.Len6(txTel.Text))) Then
            Erro = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        ' Stored in form-level fields rather than locals; nothing later in this handler reads them
        ' again.
        dddTelefResp = Mid(txTel.Text, 1, i - 1)
        nroTelefResp = Mid(txTel.Text, i + 1, VB6Methods.Len6(txTel.Text))

        ' Extension is optional but must be numeric when filled.
        If Trim(txRamalResp.Text) <> "" Then
            If Not VB6Methods.IsNumeric6(Trim(txRamalResp.Text)) Then
                Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 3
                txRamalResp.SetFocus()
                Exit Sub
            End If
        End If

        ' Fax is optional; when present it follows the phone's "area-number" format, the area part
        ' is validated, and only the part after the hyphen is kept.
        If Trim(txFax.Text) = "" Then
            nrofaxResp = ""
        Else
            i = InStr(txFax.Text, "-")
            If i = 0 Then
                Erro = CR77Lib.oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If

            If Not VB6Methods.IsNumeric6(Mid(txFax.Text, 1, i - 1)) Then
                Erro = CR77Lib.oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If

            If Not VB6Methods.IsNumeric6(Mid(txFax.Text, i + 1, VB6Methods.Len6(txFax.Text))) Then
                Erro = CR77Lib.oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            nrofaxResp = Mid(txFax.Text, i + 1, VB6Methods.Len6(txFax.Text))
        End If

        ' Unless situation option 0 is selected, an event date is required and must parse as a
        ' date.
        If Not opSitDecl(0).Value Then
            If Not VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                Erro = CR77Lib.oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' Same length-and-check-digit confirmation as above, for the CPF on tab 4; sCPF is reused
        ' later as scratch in the health-plan phase.
        sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If VB6Methods.Len6(sCPF) = 11 Then
            If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
                If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 4
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                SSTab1.Tab = 4
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

        ' txVal and txValAnualMinimo are only validated here; this handler does not read them
        ' afterwards.
        If Not VB6Methods.IsNumeric6(txVal.Text) Then
            Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            Erro = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If

        ' Non-numeric text becomes 0. A positive value N turns on the "Monitoramento" message
        ' boxes in the health-plan phase for every row from the N-th counted row on.
        If Not VB6Methods.IsNumeric6(txNRegistros.Text) Then
            txNRegistros.Text = 0
        End If

        iContLin = 1
        ' Extra confirmation for the abono option; answering No leaves the user on tab 1 without
        ' generating anything.
        If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
            sMenAviso = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            sMenAviso &= " limites e exigências estabelecidos para declaração na DIRF."
            sMenAviso &= " Você confirma a escolha?"
            If VB6Methods.MsgBox6(sMenAviso, MsgBoxStyle.YesNo, "Abono Pecuniário") <> MsgBoxResult.Yes Then
                SSTab1.Tab = 1
                Exit Sub
            End If
        End If

        SSTab1.Tab = 0

        ' Subgroup 508 must exist for the chosen group even with no rubrics attached; an empty
        ' name stops before any file is opened.
        sDenomOutrRend = CR77Lib.oModObj.CR_fGetNomeSubGrupo(CR77Lib.P_EmpRubrica, vrCodGrupo, 508)

        If Trim(sDenomOutrRend) = "" Then
            VB6Methods.MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", MsgBoxStyle.Critical, "Geração DIRF")
            Exit Sub
        End If

        ' sExSG108 is only tested for blank: when subgroup 108 has no name, the dependents
        ' fallback for vacations further down is skipped.
        sExSG108 = CR77Lib.oModObj.CR_fGetNomeSubGrupo(CR77Lib.P_EmpRubrica, vrCodGrupo, 108)

        ' Global mode processes every company in the user's access list. The trailing comma lets
        ' the parser at GoTo_Carga_GLOBAL find a terminator after the last code, so "001,002"
        ' becomes "001,002,".
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.CR_ACC_EMPRESAS)
            sListaEmp &= ","
        End If

        iContLin = 2

' Re-entry point: Tratar_Erro resumes here on errors 71 and 76 while still on the first file, so
' the user can pick another destination.
Gera_Novo_Disquete:

        ' On a single-line If, every statement after the colon belongs to the If, so the file is
        ' closed only when it was open.
        If ArqAberto = -1 Then ArqAberto = 0 : VB6FileMethods.FileClose6(ArqMagto)
        ArqAberto = 0

        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = ""
        oCmDialog.CancelError = True
        oCmDialog.Action = 2             'ABRE
        VB6Methods.DoEvents6()

        Me.Refresh()
        sNome = oCmDialog.FileName
        ' The first character of the chosen path is taken as the drive letter: A and B are
        ' accepted only for destination option 2 and refused for options 0 and 1.
        sUnid = Strings.Left(sNome, 1)

        If opMgDest(0).Value Or opMgDest(1).Value Then
            If sUnid = "A" Or sUnid = "B" Then
                Erro = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        If opMgDest(2).Value Then
            If sUnid <> "A" And sUnid <> "B" Then
                Erro = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        iContLin = 3

        ' An empty file name ends the handler before any file is opened or any record is deleted.
        If sNome = "" Then Exit Sub

        ' In these modes the name gets a 3-digit sequence suffix, which Define_Disquete later
        ' replaces, so "DIRF.TXT" is written as "DIRF.TXT.001".
        If opMgDest(1).Value Or opTpProc(1).Value Then sNome = sNome & ".001"

        ' iNroArq = 1 tells Tratar_Erro that a path error came from the first file, which can
        ' still be retried through the dialog.
        iNroArq = 1
        ArqMagto = VB6FileMethods.FreeFile6()
        ' OpenMode.Output creates or truncates the file; ArqAberto is set only after the open
        ' succeeds, so the cleanup never closes a handle that was not opened.
        VB6FileMethods.FileOpen6(ArqMagto, sNome, OpenMode.Output, , , 1000)
        ArqAberto = -1

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        iContLin = 4

        ' Each helper returns -1 on failure, and that value sends control to Erro_Geracao for
        ' cleanup; this one runs once per run, before the company loop.
        Erro = fCargaDedDep() : If Erro = -1 Then GoTo Erro_Geracao

        iContLin = 5

        ' In unified mode, every query below filters on the company codes in tbEmpUnif(1) to
        ' tbEmpUnif(UBound) instead of sCodEmp.
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            Erro = fMontaProcUnif() : If Erro = -1 Then GoTo Erro_Geracao
        End If

        iContLin = 6
        '********************* EXCLUSAO *****************

        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            ' In global mode all previous work records are deleted once, before any company is
            ' processed; in single-company mode the deletion happens per company at checkpoint 10.
            With oDrfOcor
                .ExcluiGeral()
            End With

            With oDrf
                .ExcluiGeral()
            End With

            With oDrfDet
                .ExcluiGeral()
            End With
        End If

        ' Reset once per run. In global mode the file counters vrRegDisq, iCancela and vrNrSeq
        ' then carry across companies, because the reset at Busca_Dados_Complementares only runs
        ' in single-company mode.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        iCancela = 0
        vrNrSeq = 0

        iContLin = 7

' Top of the per-company loop: Fim_Geracao jumps back here while global mode is on.
GoTo_Carga_GLOBAL:

        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then

            ' iIndEmp walks the comma list. For "001,002,": start 1 finds the comma at 4, Mid(1,
            ' 3) = "001" and iIndEmp = 4; the next pass starts at 5 and finds 8, giving "002";
            ' then it starts at 9, past the end, so InStr returns 0 and the run finishes at
            ' Fim_Geracao0.
            iIndEmp = iIndEmp + 1
            i = InStr(CInt(iIndEmp), sListaEmp, ",")
            If i = 0 Then GoTo Fim_Geracao0

            sCodEmp = Mid(sListaEmp, CInt(iIndEmp), i - iIndEmp)

            iNrEmpProc = iNrEmpProc + 1

            iIndEmp = i
        Else
            ' Single-company mode uses the logged-in company and passes through here once, since
            ' Fim_Geracao only loops back in global mode.
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        End If

        iContLin = 8
        Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        ' The progress window is reset before the jump, because Erro_Geracao would otherwise leave
        ' it showing the last phase.
        Erro = fPesqPrDirfEmp() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
        iContLin = 9
        Erro = fPesqPrDirfFil() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        iContLin = 10

        ' Single-company mode deletes only this company's work records; lgOcorr is cleared so that
        ' the report at the end reflects only occurrences of this run.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            With oDrfOcor
                .CodEmpresa = sCodEmp
                .Exclui()
            End With

            With oDrf
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With

            With oDrfDet
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
            lgOcorr = 0
        End If

        iContLin = 11

        '**************  PESSOA FISICA ****************

        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql &= " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"

        ' The FROM/WHERE tail is built once and shared by the count query and the detail query, so
        ' both see the same rows. In unified mode, codes "001" and "005" give " WHERE
        ' (fihCodEmpresa = '001' OR fihCodEmpresa = '005')".
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If

        ' Individuals only (tppTipoFisJur = 1) with a retention code, a contract started by
        ' DtFinal, and a payment date between the form-level dtInicio and DtFinal.
        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND fihTipoFolhaSecund = tflCodFolha"
        Sql &= " AND tflCodEmpresa = '" & CR77Lib.P_EmpTpFolha & "'"
        Sql &= " AND tppCodRetencao is Not Null"
        Sql &= " AND fihCodPessoa = mteCodPessoa"
        Sql &= " AND fihCodPessoa = pfiCodPessoa"
        Sql &= " AND fihCodPessoa = pesCodPessoa"
        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData((DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql &= " AND tppTipoFisJur = 1"

        Sql &= " AND fihDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData((dtInicio), CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData((DtFinal), CR77LibLogin.HSIS.BDClasse)

        ' For this custom installation, the listed secondary payroll types are excluded; the same
        ' filter is repeated in the legal-entity and health-plan queries.
        If CR77LibLogin.HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        iNroRegs = 0

        ' The row count only drives the progress bar. Prefixing "0" keeps the conversion numeric:
        ' a count of 25 becomes "025", which is 25.
        vTxt = "SELECT Count(*) AS C" & Sql

        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(vTxt, , 0)
        iContLin = 12
        If Not dsethea.EOF Then
            iNroRegs = 0 & dsethea.Fields("c").Value
        End If

        ' With no individual rows, the whole phase is skipped, including the closing
        ' fGrvDirfCol(1, 1) call after the loop.
        If iNroRegs = 0 Then GoTo GoTo_pRest_Juridica

        iContLin = 13

        ' Share of the bar per row: 400 rows give 0.25, so iCont * CPerc reaches 100 on the last
        ' row.
        CPerc = 100 / iNroRegs
        iCont = 0

        ' The ordering keeps all rows of one retention code and CPF together, sorted by payment
        ' date; the "previous" fields seeded below come from the first row of this order.
        vTxt = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        vTxt &= " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        vTxt &= " PESSOA_FISICA.pfiCPFNumeroDigito"
        vTxt &= Sql
        vTxt &= " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        vTxt &= " fihCodPessoa, fihDataPagto ASC"

        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(vTxt, , 0)

        iContLin = 14
        Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        iContLin = 15

        ' opRegRec(0) reports each branch under its own number; otherwise vtRegRec, indexed by
        ' branch number, gives the branch to report under.
        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If

        iContLin = 16

        ' Form-level "previous/current" state, seeded from the first row before the loop starts.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        ' Null and blank identifiers are both normalized to "".
        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then
            identifAnt = ""
        Else
            If Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If
        End If
        identifAtu = identifAnt

        ' vtDirfGlo (rows 1 to 14, columns 1 to 260) is cleared at the start of each phase; vtDirf
        ' below has rows 1 to 12 for months plus 13.
        For i = 1 To 14
            For m = 1 To 260
                vtDirfGlo(i, m) = 0
            Next
        Next

        ' vtDedINSS is cleared only at the start of this phase, not in the later ones.
        For i = 1 To 12
            vtDedINSS(1, i) = 0
            vtDedINSS(2, i) = 0
        Next

        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0

        ' These form-level month markers are reset at the start of every phase; this handler does
        ' not set them otherwise.
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0

        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        iContLin = 17

        Do While Not dsethea.EOF

            ' Rows without a CPF get an occurrence (type 1) and are skipped, but they still count
            ' for progress because Proximo_Dset1 increments iCont.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) Then
                Erro = fGravaOccor(1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                GoTo Proximo_Dset1
            Else
                If Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    Erro = fGravaOccor(1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                    GoTo Proximo_Dset1
                End If
            End If

            iContLin = 18

            ' With situation option 3, branches flagged "N" in vtSitEst are skipped.
            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then GoTo Proximo_Dset1
            End If

            iContLin = 19

            ' For one payroll header, the detail values are summed per subgroup, each multiplied
            ' by grrFatorMultipl and divided by grrFatorDivisao. The six conditions match the
            ' header's composite key, and the cast is used only when BDClasse is 4.
            Sql = "SELECT grrCodSubGrupo,"
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql &= " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql &= " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql &= " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql &= " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql &= " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
            Sql &= " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
            Sql &= " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
            Sql &= " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
            Sql &= " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
            Sql &= " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
            Sql &= " AND finCodigoRubrica = grrCodigoRubrica"

            Sql &= " GROUP BY grrCodSubGrupo"
            Sql &= " ORDER BY grrCodSubGrupo ASC"

            dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            ' vtDirf holds one payroll only, so it is cleared for every header row.
            For i = 1 To 13
                For m = 1 To 260
                    vtDirf(i, m) = 0
                Next
            Next

            ' Per-payroll scalars are reset for the same reason, so values from the previous
            ' header cannot leak into this one.
            vrDepIRRF = 0
            vrDepIRRFFer = 0

            DedTotINSS = 0
            DedParcINSS = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0
            iContLin = 20

            Do While Not dsetdet.EOF

                ' The "0" prefix turns a Null sum into "0" before it is formatted.
                vValor = CR77Lib.oLib.CR_fFormataValor("0" & dsetdet.Fields("VLR").Value)

                ' Subgroups 101 to 108 are kept in scalars: 104, 105 and 106 are clamped at zero
                ' (-50 becomes 0), and 106 counts only for years before 2013. A code in the 100s
                ' not listed here, such as 107, falls to the Else branch, where group 1 matches no
                ' case and is dropped.
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    vrDepIRRF = vValor
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                    DedTotINSS = vValor
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                    DedParcINSS = vValor
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = IIf(vValor > 0, vValor, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = IIf(vValor > 0, vValor, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    If Val(txeAnoRef.Text) < 2013 Then
                        RendPL = IIf(vValor > 0, vValor, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                    vrDepIRRFFer = vValor
                Else
                    ' Other codes split by their 3-digit form: 215 is group 2 with iTrab 15 and
                    ' goes to the payment month's column 15; group 3 goes to row 13; group 5 goes
                    ' to column iTrab + 20, so 501 goes to column 21.
                    iMesIncide = Month(dsethea.Fields("fihDataPagto").Value)

                    iTrab = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                    iGrupRub = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)

                    If iGrupRub = 2 Then
                        vtDirf(iMesIncide, iTrab) = vValor
                    ElseIf iGrupRub = 3 Then
                        vtDirf(13, iTrab) = vValor
                    ElseIf iGrupRub = 4 Then
                        ' Group 4 codes 451 to 480 are folded into columns from 131 up. 451 goes
                        ' to the month row at 51 - 50 + 130 = 131, and the listed code 452 goes to
                        ' row 13 at 52 - 1 - 50 + 130 = 131, so each listed code lands one column
                        ' left of its own. Other group-4 codes use iTrab + 30, so 405 goes to
                        ' column 35.
                        If dsetdet.Fields("grrCodSubGrupo").Value >= 451 And dsetdet.Fields("grrCodSubGrupo").Value <= 480 Then
                            Select Case dsetdet.Fields("grrCodSubGrupo").Value
                                Case 452, 455, 458, 461, 464, 467, 470, 473, 476, 479
                                    vtDirf(13, iTrab - 1 - 50 + 130) = vValor
                                Case Else
                                    vtDirf(iMesIncide, iTrab - 50 + 130) = vValor
                            End Select
                        Else
                            vtDirf(iMesIncide, iTrab + 30) = vValor
                        End If
                    ElseIf iGrupRub = 5 Then
                        vtDirf(iMesIncide, iTrab + 20) = vValor
                    End If
                End If

                iContLin = 21

                dsetdet.MoveNext()

            Loop

            iContLin = 22

            iMesIncide = Month(dsethea.Fields("fihDataPagto").Value)

            iContLin = 23

            ' For payroll type 4, columns 1, 2, 3, 5, 6 and 7 of the payment month are added into
            ' row 13 and cleared, e.g. month 12 column 1 of 3000 moves to row 13. Column 4 is left
            ' alone, and the income scalars are zeroed.
            If dsethea.Fields("tflTipoFolha").Value = 4 Then
                vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(iMesIncide, 1)
                vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(iMesIncide, 2)
                vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(iMesIncide, 3)
                vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(iMesIncide, 5)
                vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(iMesIncide, 6)
                vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(iMesIncide, 7)

                vtDirf(iMesIncide, 1) = 0
                vtDirf(iMesIncide, 2) = 0
                vtDirf(iMesIncide, 3) = 0
                vtDirf(iMesIncide, 5) = 0
                vtDirf(iMesIncide, 6) = 0
                vtDirf(iMesIncide, 7) = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
            End If

            iContLin = 24

            'Dep. IRRF
            If vrDepIRRF = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                ' Fallback when no subgroup 101 value was found: number of dependents times
                ' vtDedDep for the payment month, e.g. 2 dependents at 100 give 200.
                vrDepIRRF = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            ' Same fallback for the vacation deduction, used only when subgroup 108 has a name.
            If vrDepIRRFFer = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                vrDepIRRFFer = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            iContLin = 25

            ' The dependents deduction goes into column 4 only where column 1 is positive, both
            ' for the month and for row 13; the vacation deduction goes into column 34 only where
            ' column 31 is positive.
            If vtDirf(iMesIncide, 1) > 0 Then vtDirf(iMesIncide, 4) = vrDepIRRF
            If vtDirf(13, 1) > 0 Then vtDirf(13, 4) = vrDepIRRF
            If vtDirf(iMesIncide, 31) > 0 Then vtDirf(iMesIncide, 34) = vrDepIRRFFer

            iContLin = 26
            ' Called with first argument 0 for each payroll header; the loop ends with the same
            ' helper called with 1. The second argument is 1 in the individuals phase and 2 in the
            ' legal-entity phase.
            Erro = fGrvDirfCol(0, 1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

' Skipped rows join here, so the progress bar still advances for them.
Proximo_Dset1:

            iCont = iCont + 1
            Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/6", iCont * CPerc)

            iContLin = 27

            dsethea.MoveNext()

        Loop

        'GRAVA DADO DA EMPRESA
        Erro = fGrvDirfCol(1, 1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        '********************* JURIDICA *****************
GoTo_pRest_Juridica:

        ' The legal-entity phase mirrors the individuals phase with tppTipoFisJur = 2, the CNPJ
        ' column as identifier, and no TIPOFOLHA join, so there is no payroll-type-4 handling.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql &= " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If

        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND tppCodRetencao is Not Null"
        Sql &= " AND fihCodPessoa = mteCodPessoa"

        Sql &= " AND fihCodPessoa = pjuCodPessoa"
        Sql &= " AND fihCodPessoa = pesCodPessoa"

        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData((DtFinal), CR77LibLogin.HSIS.BDClasse)
        Sql &= " AND tppTipoFisJur = 2"

        Sql &= " AND fihDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData((dtInicio), CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData((DtFinal), CR77LibLogin.HSIS.BDClasse)

        If CR77LibLogin.HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        iNroRegs = 0

        vTxt = "SELECT Count(*) AS C" & Sql
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(vTxt, , 0)
        If Not dsethea.EOF Then
            iNroRegs = 0 & dsethea.Fields("c").Value
        End If

        ' With no rows, this phase jumps to the self-employed phase, skipping the closing
        ' fGrvDirfCol(1, 2) call.
        If iNroRegs = 0 Then GoTo Proximo_Dset2

        CPerc = 100 / iNroRegs
        iCont = 0

        vTxt = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        vTxt &= " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        vTxt &= " PESSOA_JURIDICA.pjuCGCCompleto"
        vTxt &= Sql
        vTxt &= " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        vTxt &= " fihCodPessoa, fihDataPagto ASC"

        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(vTxt, , 0)

        Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If

        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) Then
            identifAnt = ""
        Else
            If Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pjuCGCCompleto").Value
            End If
        End If
        identifAtu = identifAnt

        ' Unlike the first phase, vtDedINSS and the income scalars are not reset here.
        For i = 1 To 14
            For m = 1 To 260
                vtDirfGlo(i, m) = 0
            Next
        Next

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0

        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0


        Do While Not dsethea.EOF     ' Enquanto nao e fim do arquivo

            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) Then
                Erro = fGravaOccor(1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                GoTo Proximo_Dset
            Else
                If Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                    Erro = fGravaOccor(1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                    GoTo Proximo_Dset
                End If
            End If

            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then GoTo Proximo_Dset
            End If

            Sql = "SELECT grrCodSubGrupo,"
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql &= " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql &= " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql &= " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
            Sql &= " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql &= " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
            Sql &= " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
            Sql &= " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
            Sql &= " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
            Sql &= " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, CR77LibLogin.HSIS.BDClasse)
            Sql &= " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value
            Sql &= " AND finCodigoRubrica = grrCodigoRubrica"

            Sql &= " GROUP BY grrCodSubGrupo"
            Sql &= " ORDER BY grrCodSubGrupo ASC"

            dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            For i = 1 To 13
                For m = 1 To 260
                    vtDirf(i, m) = 0
                Next
            Next

            ' For legal entities, codes 101 to 108 get no special handling. In group 2 only
            ' columns 1 and 3 are kept, so 202 is dropped; group 3 is ignored; group 4 always uses
            ' iTrab + 30, with no 451 to 480 mapping; group 5 uses iTrab + 20.
            Do While Not dsetdet.EOF

                vValor = CR77Lib.oLib.CR_fFormataValor("0" & dsetdet.Fields("VLR").Value)

                iMesIncide = Month(dsethea.Fields("fihDataPagto").Value)

                iTrab = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                iGrupRub = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)

                If iGrupRub = 2 Then
                    If iTrab = 1 Then
                        vtDirf(iMesIncide, iTrab) = vValor
                    ElseIf iTrab = 3 Then
                        vtDirf(iMesIncide, iTrab) = vValor
                    End If
                ElseIf iGrupRub = 4 Then
                    vtDirf(iMesIncide, iTrab + 30) = vValor
                ElseIf iGrupRub = 5 Then
                    vtDirf(iMesIncide, iTrab + 20) = vValor
                End If

                dsetdet.MoveNext()

            Loop

            ' No dependents deduction is applied for legal entities.
            Erro = fGrvDirfCol(0, 2) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

Proximo_Dset:

            iCont = iCont + 1
            Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/6", iCont * CPerc)

            dsethea.MoveNext()

        Loop

        Erro = fGrvDirfCol(1, 2) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        '********************* AUTONOMO *****************
Proximo_Dset2:

        ' The self-employed phase reads beneficiary headers of type 1 for the entered year; unlike
        ' the payroll phases, there is no payment-date range.
        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql &= " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If

        Sql &= " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql &= " AND behTipoPessoa = 1"

        iNroRegs = 0

        vTxt = "SELECT Count(*) AS C" & Sql
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(vTxt, , 0)
        If Not dsethea.EOF Then
            iNroRegs = 0 & dsethea.Fields("c").Value
        End If

        If iNroRegs = 0 Then GoTo GoTo_pRest_Exterior

        CPerc = 100 / iNroRegs
        iCont = 0

        vTxt = "SELECT * "
        vTxt &= Sql
        ' Ordered by company, branch, retention code and CPF, so each branch and retention block
        ' is contiguous.
        vTxt &= " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        vTxt &= " behCodBenefExt ASC"

        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(vTxt, , 0)

        Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If

        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        ' These headers have no external registration, so the beneficiary code fills that role.
        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCPF").Value) Then
            identifAnt = ""
        Else
            If Trim(dsethea.Fields("behCPF").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For m = 1 To 260
                vtDirfGlo(i, m) = 0
            Next
        Next

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0

        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        RendSal = 0
        RendFer = 0
        RendPL = 0

        Do While Not dsethea.EOF

            If IsDBNull(dsethea.Fields("behCPF").Value) Then
                Erro = fGravaOccor(2) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                GoTo Proximo_Dset10
            Else
                If Trim(dsethea.Fields("behCPF").Value) = "" Then
                    Erro = fGravaOccor(2) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                    GoTo Proximo_Dset10
                End If
            End If

            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then GoTo Proximo_Dset10
            End If

            ' The detail is grouped and ordered by month first, so each month's subgroups arrive
            ' as one contiguous block.
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql &= " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql &= " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql &= " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql &= " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql &= " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
            Sql &= " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
            Sql &= " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
            Sql &= " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
            Sql &= " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
            Sql &= " AND bedCodigoRubrica = grrCodigoRubrica"

            Sql &= " GROUP BY bedMesRef, grrCodSubGrupo"
            Sql &= " ORDER BY bedMesRef, grrCodSubGrupo ASC"

            dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            For i = 1 To 13
                For m = 1 To 260
                    vtDirf(i, m) = 0
                Next
            Next

            vrDepIRRF = 0
            vrDepIRRFFer = 0

            iMesRef = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0

            ' iMesBE holds the month being accumulated. When the month changes, fGrvDirfExt(0, 1)
            ' is called before the new month's values are stored, and once more after the loop.
            ' For months 3, 3, 4 that is one call on the first month-4 row and one at the end.
            ' vtDirf is not cleared between months.
            If Not dsetdet.EOF Then iMesBE = dsetdet.Fields("bedMesRef").Value Else iMesBE = 0

            Do While Not dsetdet.EOF

                If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                    Erro = fGrvDirfExt(0, 1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                    iMesBE = dsetdet.Fields("bedMesRef").Value
                End If


                ' A new month drops the previous month's dependents deduction; the vacation
                ' deduction is not reset per month.
                If dsetdet.Fields("bedMesRef").Value <> iMesRef Then vrDepIRRF = 0

                ' Here i is the month row and m the column, unlike the payroll phases; group 4
                ' uses m + 30, with no 451 to 480 mapping.
                i = dsetdet.Fields("bedMesRef").Value
                iMesRef = i

                vValor = CR77Lib.oLib.CR_fFormataValor("0" & dsetdet.Fields("VLR").Value)

                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    vrDepIRRF = vValor
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = IIf(vValor > 0, vValor, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = IIf(vValor > 0, vValor, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    If Val(txeAnoRef.Text) < 2013 Then
                        RendPL = IIf(vValor > 0, vValor, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                    vrDepIRRFFer = vValor
                Else
                    m = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                    iGrupRub = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)

                    If iGrupRub = 2 Then
                        vtDirf(i, m) = vValor
                    ElseIf iGrupRub = 3 Then
                        vtDirf(13, m) = vValor
                    ElseIf iGrupRub = 4 Then
                        vtDirf(i, m + 30) = vValor
                    ElseIf iGrupRub = 5 Then
                        vtDirf(i, m + 20) = vValor
                    End If

                End If

                ' Re-applied after every row: 101 sorts before 201, so the deduction is known
                ' before column 1 fills, and column 4 gets it as soon as column 1 turns positive.
                ' A month of 0 skips this step.
                If iMesRef <> 0 Then
                    i = iMesRef
                    If vtDirf(i, 1) > 0 Then vtDirf(i, 4) = vrDepIRRF
                    If vtDirf(13, 1) > 0 Then vtDirf(13, 4) = vrDepIRRF
                    If vtDirf(i, 31) > 0 Then vtDirf(i, 34) = vrDepIRRFFer
                End If

                dsetdet.MoveNext()

            Loop

            ' Flushes the last month; it also runs when the beneficiary has no detail rows, with
            ' iMesBE = 0.
            Erro = fGrvDirfExt(0, 1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

Proximo_Dset10:

            iCont = iCont + 1
            Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/6", iCont * CPerc)

            dsethea.MoveNext()

            ' Lets the form repaint and process input between beneficiaries.
            VB6Methods.DoEvents6()

        Loop

        Erro = fGrvDirfExt(1, 1) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        '********************* EXTERIOR *****************
GoTo_pRest_Exterior:

        ' The foreign-beneficiary phase uses the same header table with type 2 and the CNPJ column
        ' as identifier.
        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql &= " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If

        Sql &= " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql &= " AND behTipoPessoa = 2"

        iNroRegs = 0

        vTxt = "SELECT Count(*) AS C" & Sql
        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(vTxt, , 0)
        If Not dsethea.EOF Then
            iNroRegs = 0 & dsethea.Fields("c").Value
        End If

        ' With no rows, this phase jumps to the declaration-writing stage.
        If iNroRegs = 0 Then GoTo Busca_Dados_Complementares

        CPerc = 100 / iNroRegs
        iCont = 0

        vTxt = "SELECT * "
        vTxt &= Sql
        vTxt &= " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        vTxt &= " behCodBenefExt ASC"

        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(vTxt, , 0)

        Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If

        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCGC").Value) Then
            identifAnt = ""
        Else
            If Trim(dsethea.Fields("behCGC").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For m = 1 To 260
                vtDirfGlo(i, m) = 0
            Next
        Next

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0

        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While Not dsethea.EOF

            If IsDBNull(dsethea.Fields("behCGC").Value) Then
                Erro = fGravaOccor(2) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                GoTo Proximo_Dset20
            Else
                If Trim(dsethea.Fields("behCGC").Value) = "" Then
                    Erro = fGravaOccor(2) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                    GoTo Proximo_Dset20
                End If
            End If

            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then GoTo Proximo_Dset20
            End If

            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If CR77LibLogin.HSIS.BDClasse = 4 Then
                Sql &= " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql &= " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql &= " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql &= " WHERE grrCodEmpresa='" & CR77Lib.P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql &= " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
            Sql &= " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
            Sql &= " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
            Sql &= " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
            Sql &= " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value
            Sql &= " AND bedCodigoRubrica = grrCodigoRubrica"

            Sql &= " GROUP BY bedMesRef, grrCodSubGrupo"
            Sql &= " ORDER BY bedMesRef, grrCodSubGrupo ASC"

            dsetdet = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            For i = 1 To 13
                For m = 1 To 260
                    vtDirf(i, m) = 0
                Next
            Next

            ' Unlike the self-employed phase, months are not flushed one by one: all months
            ' accumulate in vtDirf and fGrvDirfExt(0, 2) runs once per beneficiary.
            Do While Not dsetdet.EOF

                vValor = CR77Lib.oLib.CR_fFormataValor("0" & dsetdet.Fields("VLR").Value)

                i = dsetdet.Fields("bedMesRef").Value

                m = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                iGrupRub = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)

                ' Group 2 keeps only columns 1 and 3; group 4 uses m + 30 and group 5 uses m + 20;
                ' other groups are dropped.
                If iGrupRub = 2 Then
                    If m = 1 Then
                        vtDirf(i, m) = vValor
                    ElseIf m = 3 Then
                        vtDirf(i, m) = vValor
                    End If
                ElseIf iGrupRub = 4 Then
                    vtDirf(i, m + 30) = vValor
                ElseIf iGrupRub = 5 Then
                    vtDirf(i, m + 20) = vValor
                End If

                dsetdet.MoveNext()

                VB6Methods.DoEvents6()

            Loop

            Erro = fGrvDirfExt(0, 2) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

Proximo_Dset20:

            iCont = iCont + 1
            Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/6", iCont * CPerc)

            dsethea.MoveNext()

        Loop

        Erro = fGrvDirfExt(1, 2) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        '********************* BUSCA DADOS COMPLEMENTARES *****************
Busca_Dados_Complementares:

        ' Both recordsets are released before oDrf is read.
        If dsethea IsNot Nothing Then dsethea = Nothing
        If dsetdet IsNot Nothing Then dsetdet = Nothing

        '********************* PESQUISA ENDERECO DA EMPRESA *****************

        sTpEmpresa = CR77Lib.oModObj.CR_fGetTipoEmpresa(sCodEmp)

        ' fPesqCgcCompl signals failure with the string "-1" rather than an error code.
        cgcResp = fPesqCgcCompl(filial_resp)

        If Trim(cgcResp) = "-1" Then GoTo Erro_Geracao

        ' In single-company mode each company starts with fresh file counters; in global mode they
        ' keep running across companies.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            vrRegDisq = 0
            iCancela = 0
            vrNrSeq = 0
        End If

        For i = 1 To 13
            For m = 1 To 260
                vtDirf(i, m) = 0
            Next
        Next

        vr_Tp2_Tot = 0

        iNroRegs = 0
        ' Call order matters: set CodEmpresa and TotalSet, then CalcNroRegs for the count, then
        ' MontaSet to open the set; LeProximo advances it and Retorno = 0 means a record is
        ' current.
        oDrf.CodEmpresa = sCodEmp

        oDrf.TotalSet = True

        iNroRegs = oDrf.CalcNroRegs()

        ' A company with nothing to declare shows a message and goes to Fim_Geracao, which in
        ' global mode moves on to the next company.
        If iNroRegs = 0 Then
            Erro = CR77Lib.oErr.CR_Msg(289, 16, "Crítica")
            GoTo Fim_Geracao
        End If

        CPerc = 100 / iNroRegs
        iCont = 0
        oDrf.MontaSet()
        Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)
        ' VarCont = 0 marks that the first record still needs the opening records.
        VarCont = 0

        ' The test runs before the first write, so an empty set goes straight to the closing
        ' record.
        GoTo Testa_Proximo_Registro

Grava_Proximo_Registro:

        ' First record: remember branch and retention code, fetch the branch CNPJ, then write the
        ' header (fGeraReg1) and the retention-code record before the detail record.
        If VarCont = 0 Then

            VarCont = 1

            filial_ant = oDrf.NroFilial
            cdret_ant = oDrf.CodRetencao

            cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
            If Trim(cgcDecl) = "-1" Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
            filialCGCCompleto = cgcDecl

            Erro = fPesqFil(oDrf.NroFilial) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
            '************************* INSERE REGISTROS NO ARQUIVO ***************

            Erro = fGeraReg1() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
            Erro = fGeraRegCodReceita(oDrf.CodRetencao) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
            GoTo Grava_Reg_Proxima_Dset

        End If

        ' On a branch change the current declaration is closed with fGeraReg3. With opTpProc(1),
        ' the file is also ended, vrNrSeq restarts, and a new file is opened by Define_Disquete
        ' with return code 1. Otherwise the new declaration continues in the same file.
        If oDrf.NroFilial <> filial_ant Then

            '************************* FECHA ARQUIVO DA DECLARACAO ***************

            Erro = fGeraReg3() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

            If opTpProc(1).Value Then    'CLOSE
                Erro = fGeraRegFimDirf() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                vrNrSeq = 0
                pilhaRetorno.Push(1)
                GoTo Abre_Novo_Disquete
            Else
                GoTo Monta_Nova_Declaracao
            End If

        Else
            GoTo Verifica_Retencao
        End If

' Return point for code 1: a cancelled disk change skips to the report; otherwise control falls
' into Monta_Nova_Declaracao.
Retorno_Fecha_Declaracao:

        If iCancela = -1 Then GoTo Fim_Geracao2

' Same opening sequence as the first record, repeated for each new branch.
Monta_Nova_Declaracao:

        '********************** MONTA NOVO ARQUIVO PARA A DECLARACAO ****************

        filial_ant = oDrf.NroFilial
        cdret_ant = oDrf.CodRetencao
        cgcDecl = fPesqCgcCompl(oDrf.NroFilial)
        If Trim(cgcDecl) = "-1" Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
        filialCGCCompleto = cgcDecl

        Erro = fPesqFil(oDrf.NroFilial) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        Erro = fGeraReg1() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
        Erro = fGeraRegCodReceita(oDrf.CodRetencao) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
        GoTo Grava_Reg_Proxima_Dset

' For branch 1 with retention codes A, A, B followed by branch 2, the output is Reg1, RecA, Reg2,
' Reg2, Reg3, RecB, Reg2, Reg3, Reg1, and so on.
Verifica_Retencao:

        'PELO MENOS UMA VEZ POR FILIAL E TIPO DE RETENCAO - ACOMPANHANTE

        If oDrf.CodRetencao <> cdret_ant Then

            Erro = fGeraReg3() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

            Erro = fGeraRegCodReceita(oDrf.CodRetencao) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
            cdret_ant = oDrf.CodRetencao
        End If

Grava_Reg_Proxima_Dset:

        ' One detail record per oDrf row. Except for destination option 0, once vrRegDisq passes
        ' 1900 the file is ended and a new one is opened with return code 2. vrRegDisq is not
        ' incremented in this handler.
        Erro = fGeraReg2() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        If Not opMgDest(0).Value Then        'Nao e arquivo magnetico
            If vrRegDisq > 1900 Then
                Erro = fGeraRegFimDirf() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao
                pilhaRetorno.Push(2)
            Else
                GoTo Proximo_Reg
            End If
        Else
            GoTo Proximo_Reg
        End If

' Entered only after a return code has been pushed.
Abre_Novo_Disquete:

        GoTo Define_Disquete

' Return point for code 2: a cancelled disk change skips to the report; otherwise processing
' continues with the next record.
Repete_Define_Disquete:

        If iCancela = -1 Then GoTo Fim_Geracao2

' Advance oDrf; the loop test follows.
Proximo_Reg:

        iCont = iCont + 1
        Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/6", iCont * CPerc)

        oDrf.LeProximo()

Testa_Proximo_Registro:

        ' Retorno other than 0 ends the set, and the last open declaration is closed after this
        ' line.
        If oDrf.Retorno = 0 Then GoTo Grava_Proximo_Registro

        '************************* FECHA ARQUIVO DA DECLARACAO ***************

        Erro = fGeraReg3() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        '****************************************************************************
        If chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbUnchecked Then GoTo Fim_Geracao

        ' Health-plan payments for retention code '0561', summing value plus co-payment per
        ' operator CNPJ, supplier, holder CPF, beneficiary, birth date, person and dependent. The
        ' ordering keeps each holder's rows together under one operator, which the grouping loop
        ' below relies on.
        Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR,"
        Sql &= " sum(finVlrCoparticipacao) AS VLRCO"

        Sql &= " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
        ' This custom installation joins RUBRICA and keeps only rubrics of type 'D'.
        If CR77LibLogin.HSIS.CustomID = "CST0004" Then
            Sql &= " RUBRICA,"
        End If
        ' Unless the general option is checked, the DIRF join limits holders to those already
        ' declared under '0561' for this company.
        If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
        Else
            Sql &= " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
        End If

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next
            Sql &= ")"
        End If

        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND tppCodRetencao ='0561'"

        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData((DtFinal), CR77LibLogin.HSIS.BDClasse)

        Sql &= " AND fihCodPessoa = finCodPessoa"
        Sql &= " AND fihDataCompet = finDataCompet"
        Sql &= " AND fihTipoFolha = finTipoFolha"
        Sql &= " AND fihTipoFolhaSecund = finTipoFolhaSecund"
        Sql &= " AND fihDtInicVigencia = finDtInicVigencia"
        Sql &= " AND fihCaracFolha = finCaracFolha"
        Sql &= " AND finDataPagto BETWEEN " & CR77Lib.oLib.CR_FormatData((dtInicio), CR77LibLogin.HSIS.BDClasse)
        Sql &= " AND " & CR77Lib.oLib.CR_FormatData((DtFinal), CR77LibLogin.HSIS.BDClasse)

        Sql &= " AND finCodFornecedor = prsCodPrestador"
        ' A provider company other than "000" filters providers by the current company; "000"
        ' reads providers registered under "000".
        If CR77Lib.P_EmpPrest <> "000" Then
            Sql &= " AND prsCodEmpresa = '" & sCodEmp & "'"
        Else
            Sql &= " AND prsCodEmpresa = '" & CR77Lib.P_EmpPrest & "'"
        End If


        If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql &= " AND drfCodEmpresa = '" & sCodEmp & "'"
            Sql &= " AND finBenefCPFTitular = drfIdentificacao"
            Sql &= " AND drfCodRetencao = '0561'"
        End If

        If CR77LibLogin.HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        If CR77LibLogin.HSIS.CustomID = "CST0004" Then
            Sql &= " AND finCodigoRubrica = rubCodigoRubrica"
            Sql &= " AND rubTipo = 'D'"
        End If

        Sql &= " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente"

        Sql &= " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente"

        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        ' No health-plan rows means nothing more to write for this company.
        If dsethea.EOF Then GoTo Fim_Geracao

        Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)


        ' The recordset is counted by walking it, then the query is executed again, because the
        ' recordset returned by Connection.Execute is forward-only and cannot be rewound.
        iNroRegs = 0
        Do While Not dsethea.EOF
            iNroRegs = iNroRegs + 1
            dsethea.MoveNext()
        Loop

        CPerc = 100 / iNroRegs
        iCont = 0

        dsethea = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        'GRAVA REGISTRO 8
        Erro = fGeraRegIndPagPlanoPrivAssMed() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        ' The operator record for the first row is written before any beneficiary; sCNPJOper and
        ' sCPFTit then track the operator and holder of the block being built.
        Erro = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        sCNPJOper = dsethea.Fields("prsCGCCompleto").Value
        sCPFTit = dsethea.Fields("finBenefCPFTitular").Value

        'GRAVA REGISTRO 9 / 10 / 11

        ReDim vtRegBenef(0)
        ' ReDim without Preserve clears the array. Slot 1 is the holder and slots from 2 up are
        ' dependents; iNrBens = 0 means no dependent slot exists yet.
        ReDim vtRegBenef(1)
        iNrBens = 0

        Do While Not dsethea.EOF

            ' Diagnostic boxes appear only when txNRegistros is positive and iCont has reached it;
            ' the number in each text shows which branch of the logic the row took.
            If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 1 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")

            ' Rows of the same holder and operator accumulate into vtRegBenef; any change sends
            ' the row to the Else branch, which writes the block first.
            If dsethea.Fields("finBenefCPFTitular").Value = sCPFTit And sCNPJOper = dsethea.Fields("prsCGCCompleto").Value Then
                ' The holder's own row: its amounts accumulate in slot 1, and the "0" prefix turns
                ' Null amounts into 0.
                If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then
                    If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 2 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")
                    vtRegBenef(1).CPF = dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                    vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(1).RelDepend = ""
                    vtRegBenef(1).Proc = 0
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                ElseIf Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then
                    If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 3 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")

                    ' Age at DtFinal is the calendar-year difference, minus one when this year's
                    ' birthday falls after DtFinal (16 becomes 15), never below 0. The yyyy/mm/dd
                    ' strings compare correctly as text.
                    i = VB6VariantMethods.DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal)
                    If VB6Methods.Format6(VB6VariantMethods.DateAdd6("yyyy", i, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd") > VB6Methods.Format6(DtFinal, "yyyy/mm/dd") Then
                        i = i - 1
                    End If
                    If i < 0 Then i = 0

                    ' Under 18, a row is kept as a dependent even without a CPF; at 18 or over,
                    ' only rows with a CPF are kept, and the rest are added to the holder.
                    If i < 18 Then

                        ' The first dependent takes slot 2. Later rows search slots 2 and up for
                        ' the same CPF, birth-date text and dependent name, reusing a match or
                        ' appending a slot, so dependents X, Y, X use slots 2, 3, 2.
                        If iNrBens < 2 Then
                            iNrBens = 2
                            ReDim Preserve vtRegBenef(iNrBens)
                        Else
                            bAchou = False

                            For li = 2 To VB6ArrayMethods.UBound6(vtRegBenef)

                                sCPF = "" & dsethea.Fields("finBenefCPF").Value
                                wDataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                sNomeDep = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                If sCPF = vtRegBenef(li).CPF And wDataNasc = vtRegBenef(li).DataNasc And sNomeDep = vtRegBenef(li).Nome Then
                                    iNrBens = li
                                    bAchou = True
                                    Exit For
                                End If

                            Next

                            If Not bAchou Then

                                iNrBens = VB6ArrayMethods.UBound6(vtRegBenef) + 1
                                ReDim Preserve vtRegBenef(iNrBens)

                            End If

                        End If

                        ' Values accumulate across rows of the same dependent. Slot 1 gets the
                        ' holder's CPF and name, so the block has a holder even when the holder's
                        ' own row never appears.
                        vtRegBenef(iNrBens).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(iNrBens).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                        vtRegBenef(iNrBens).Valor = vtRegBenef(iNrBens).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                        vtRegBenef(iNrBens).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(iNrBens).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(iNrBens).Proc = 0
                        vtRegBenef(iNrBens).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(iNrBens).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                        If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 4 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")

                        If iNrBens < 2 Then
                            iNrBens = 2
                            ReDim Preserve vtRegBenef(iNrBens)
                        Else
                            bAchou = False

                            For li = 2 To VB6ArrayMethods.UBound6(vtRegBenef)

                                sCPF = "" & dsethea.Fields("finBenefCPF").Value
                                wDataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                sNomeDep = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                If sCPF = vtRegBenef(li).CPF And wDataNasc = vtRegBenef(li).DataNasc And sNomeDep = vtRegBenef(li).Nome Then
                                    iNrBens = li
                                    bAchou = True
                                    Exit For
                                End If

                            Next

                            If Not bAchou Then

                                iNrBens = VB6ArrayMethods.UBound6(vtRegBenef) + 1
                                ReDim Preserve vtRegBenef(iNrBens)

                            End If

                        End If

                        vtRegBenef(iNrBens).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(iNrBens).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                        vtRegBenef(iNrBens).Valor = vtRegBenef(iNrBens).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                        vtRegBenef(iNrBens).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(iNrBens).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(iNrBens).Proc = 0
                        vtRegBenef(iNrBens).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(iNrBens).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    Else
                        If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 5 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                        vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                        vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    End If

                ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                    ' No birth date but a CPF: the row is kept as a dependent with no age test,
                    ' using the same slot search.
                    If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 6 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")
                    If iNrBens < 2 Then
                        iNrBens = 2
                        ReDim Preserve vtRegBenef(iNrBens)
                    Else
                        bAchou = False

                        For li = 2 To VB6ArrayMethods.UBound6(vtRegBenef)

                            sCPF = "" & dsethea.Fields("finBenefCPF").Value
                            wDataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            sNomeDep = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                            If sCPF = vtRegBenef(li).CPF And wDataNasc = vtRegBenef(li).DataNasc And sNomeDep = vtRegBenef(li).Nome Then
                                iNrBens = li
                                bAchou = True
                                Exit For
                            End If

                        Next

                        If Not bAchou Then

                            iNrBens = VB6ArrayMethods.UBound6(vtRegBenef) + 1
                            ReDim Preserve vtRegBenef(iNrBens)

                        End If

                    End If

                    vtRegBenef(iNrBens).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(iNrBens).Nome = CR77Lib.oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                    vtRegBenef(iNrBens).Valor = vtRegBenef(iNrBens).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                    vtRegBenef(iNrBens).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(iNrBens).RelDepend = CR77Lib.oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(iNrBens).Proc = 0
                    vtRegBenef(iNrBens).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(iNrBens).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                Else
                    ' Neither a birth date nor a CPF: the amount is counted for the holder.
                    If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 7 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + CR77Lib.oLib.CR_fFormataValor(CDbl(0 & dsethea.Fields("VLR").Value) + CDbl(0 & dsethea.Fields("VLRCO").Value))
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea.Fields("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = CR77Lib.oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                End If

            Else
                ' Holder or operator changed: the finished block is written, and a new operator
                ' record is written when the CNPJ differs. Continue Do skips MoveNext and the
                ' iCont increment, so this same row is processed again as the first row of the
                ' fresh block.
                If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 8 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")

                'GRAVA REGISTRO TIPO 11
                Erro = fGeraRegBenefAssMed() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

                sCPFTit = dsethea.Fields("finBenefCPFTitular").Value

                If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 9 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")

                If dsethea.Fields("prsCGCCompleto").Value <> sCNPJOper Then
                    If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 10 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")
                    If CDbl(txNRegistros.Text) > 0 And iCont >= CDbl(txNRegistros.Text) Then VB6Methods.MsgBox6("Display 11 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFTit & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCNPJOper, MsgBoxStyle.Critical, "Monitoramento")

                    Erro = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value) : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

                    sCNPJOper = "" & dsethea.Fields("prsCGCCompleto").Value
                End If

                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)
                iNrBens = 0
                Continue Do

            End If
            ' The progress caption shows the running row count for this phase.
            iCont = iCont + 1
            Erro = CR77LibView.CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 7/7 Reg.: " & iCont, iCont * CPerc)
            dsethea.MoveNext()

        Loop

        'GRAVA REGISTRO TIPO 11
        Erro = fGeraRegBenefAssMed() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

' In global mode the next company starts at GoTo_Carga_GLOBAL; otherwise control falls through to
' the final end record.
Fim_Geracao:

        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then GoTo GoTo_Carga_GLOBAL

' Reached once per run, either after the single company or when the global list is exhausted, so
' only the last file gets this end record here.
Fim_Geracao0:

        Erro = fGeraRegFimDirf() : If Erro = -1 Then CR77Lib.CR_sResetProgresso() : GoTo Erro_Geracao

        '********************* MONTA RELATORIO DE GERACAO DE DISQUETES *****************

Fim_Geracao2:

        ' Fim_Geracao2 is also the target of a cancelled disk change, which skips the end record
        ' above.
        CR77Lib.CR_sResetProgresso()
        Me.Refresh()
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        ' The occurrence report prints only when lgOcorr is 1. In global mode it covers every
        ' company; otherwise it is limited to sCodEmp. An apostrophe in the company name is
        ' doubled to fit inside the quoted formula.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)
            If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If
            Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrocdf", False, 0)
            If Report1.Action(1) = False Then
                Erro = CR77Lib.oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If

' Common exit for both success (by fall-through) and failure: reset the progress window, close the
' file if it is open, and restore the mouse pointer.
Erro_Geracao:

        CR77Lib.CR_sResetProgresso()
        Me.Refresh()

        If ArqAberto = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

        Exit Sub

' Error 32755 only restores the pointer and leaves without the cleanup at Erro_Geracao.
Tratar_Erro:

        'Programas rodando via URL/Cognos emite este erro ao final do programa
        If Err.Number = 32755 Then
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If


        ' Errors 71 and 76 on the first file show a message and reopen the file dialog; on later
        ' files the same messages end the run through Erro_Geracao.
        If iNroArq > 1 Then
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo Erro_Geracao
            ElseIf Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo Erro_Geracao
            End If
        Else
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                Resume Gera_Novo_Disquete
            End If
            If Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                Resume Gera_Novo_Disquete
            End If
        End If

        ' Other errors go to the shared handler with the checkpoint number: a reply of 4 retries
        ' the failing statement, 5 skips it, and anything else ends the run through Erro_Geracao.
        Erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 1, "Geração DIRF Ln.: " & iContLin)

        Select Case Erro   'Para erros diferentes resume ou resume next
            Case 4 : Resume

            Case 5 : Resume Next

        End Select

        Resume Erro_Geracao
        Resume

' Reached only by GoTo after a return code is pushed. It closes the current file and, for
' destination option 2, asks for another disk; Cancel sets iCancela and skips opening a new file.
Define_Disquete:

        If ArqAberto = -1 Then VB6FileMethods.FileClose6(ArqMagto)

        ArqAberto = 0


        If opMgDest(2).Value Then

            Erro = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")

            If Erro = vbCancel Then
                iCancela = -1        'cancelado
                GoTo Termino_Troca_Disquete
            Else
                iCancela = 0
            End If
        Else
            iCancela = 0
        End If

        ' With a suffix, the last three characters are replaced by the next number, so
        ' "DIRF.TXT.001" becomes "DIRF.TXT.002". Among options 0 to 2, this block is reached
        ' without a suffix only for destination 2 with opTpProc(0), where the same name is written
        ' on the new disk.
        iNroArq = iNroArq + 1

        If opMgDest(1).Value Or opTpProc(1).Value Then
            sNome = Mid(sNome, 1, VB6Methods.Len6(sNome) - 3)
            sNome = sNome & VB6Methods.Format6(iNroArq, "000")
        End If

        ArqMagto = VB6FileMethods.FreeFile6()
        VB6FileMethods.FileOpen6(ArqMagto, sNome, OpenMode.Output, , , 730)

        ArqAberto = -1

        ' Restarts the 1900-record threshold for the new file.
        vrRegDisq = 0

Termino_Troca_Disquete:

        ' An empty stack raises error 3, the runtime's number for Return without GoSub; otherwise
        ' the popped code picks the return label.
        If pilhaRetorno.Count = 0 Then Err.Raise(3)
        Select Case pilhaRetorno.Pop()
            Case 1 : GoTo Retorno_Fecha_Declaracao
            Case 2 : GoTo Repete_Define_Disquete
        End Select

    End Sub


End Class
