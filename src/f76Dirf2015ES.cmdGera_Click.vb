' Validates the DIRF form fields, asks for an output file and then runs up to six phases, ending
' with the file written and an occurrence report printed when lgOcorr is 1. Phases 1 to 4 read
' payroll headers and external-beneficiary headers and fill the matrix vtDirf with the summed
' rubric values of each header. They then pass it on through fGrvDirfCol or fGrvDirfExt, with a
' flag and a phase number. Phase 5 walks the company's DIRF records through oDrf and writes file
' records with the fGeraReg helpers, opening a new group whenever the branch or retention code
' changes. Phase 6 optionally adds health-plan records, collecting a holder and dependents in
' vtRegBenef before each write. Form-level fields such as vtDirf, the ...Ant values, vrRegDisq and
' vrNrSeq carry state between these steps, and label L26 serves as a subroutine that splits output
' into numbered parts.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f76Dirf2015ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Control moves through numbered labels rather than nested blocks. Most failure paths jump to
    ''' L21, which resets the progress display, closes the output file when errf is -1 and restores
    ''' the mouse pointer.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click
        ' GoTo cannot return by itself, so a return point is pushed here just before each jump to
        ' L26 and popped at L27. This lets one file-switching block serve the branch split and the
        ' size split.
        Dim pilhaRetorno As New Stack(Of Integer)
        Dim wArquivo As String = ""
        ' errf is -1 while an output file is open and 0 otherwise. Tam_Folha becomes -1 when the
        ' user cancels a diskette change, which makes the return points end the run.
        Dim errf, Tam_Folha, iNroArq, iCodRet, I As Short
        Dim X As Integer
        Dim vrincrem As Single
        Dim P, mes As Short
        Dim VlrDepenIRRf As Double
        Dim iGrupRub As Short
        Dim Unid_Disk As String = ""
        Dim VlrDed108 As Double
        Dim iMesAnt, iPrim As Short
        Dim vr_M As Integer
        Dim wCPF As String = ""
        Dim wSql As String = ""
        Dim vl_total As Double
        Dim cgc_DeclAnt As String = ""
        Dim cpf_DeclAnt As String = ""
        Dim vrDepTitPldAssisMed, iIdade As Short
        Dim wCPFDep As String = ""
        Dim wDataNasc As Object = Nothing
        Dim achou As Boolean
        Dim nNomeDependente As String = ""
        Dim wMsg As String = ""
        On Error GoTo L23
        ' w_cod_erro is raised step by step as the method advances, and the error handler passes
        ' it to CR_TrataErros as the "Ln.:" text, so a reported error shows which stage it
        ' happened in.
        Dim w_cod_erro As Short = 0

        ' Val returns 0 for non-numeric text, so letters fail the range check as well. Each
        ' validation failure below works the same way: show a message, switch SSTab1 to the tab
        ' that holds the field, focus it and leave before anything is opened or deleted.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            iCodRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' A named group is required only when opGrupo(1) is chosen. In that case vrCodGrupo is not
        ' changed here, so it keeps whatever value the form already holds.
        If opGrupo(1).Value = True Then
            If Trim(txDenomGrupo.Text) = "" Then
                iCodRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        If opGrupo(0).Value = True Then
            ' vrCodGrupo selects the rubric grouping (grrCodGrupo) used by every detail query and
            ' by both subgroup-name lookups further down.
            vrCodGrupo = 7
        End If

        If Trim(txNomeResp.Text) = "" Then
            iCodRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 3
            txNomeResp.SetFocus()
            Exit Sub
        End If

        ' A CPF of exactly 11 characters must also pass the check-digit test. Any other length
        ' goes straight to the confirmation with no digit test, for example a 10-digit value. Only
        ' a reply of 6 from the confirmation lets generation go on with the doubtful CPF.
        wCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        If VB6Methods.Len6(wCPF) = 11 Then
            If oLib.CR_fCalcDgCPF(wCPF) = False Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                    SSTab1.Tab = 3
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                SSTab1.Tab = 3
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        I = InStr(txTel.Text, "-")
        If I = 0 Then
            iCodRet = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        If Not VB6Methods.IsNumeric6(Mid(txTel.Text, 1, I - 1)) Then
            iCodRet = oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        ' Mid with the full text length as count simply takes everything after the hyphen, so
        ' extra length does no harm.
        If Not VB6Methods.IsNumeric6(Mid(txTel.Text, I + 1, VB6Methods.Len6(txTel.Text))) Then
            iCodRet = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        ' These are form-level fields, not locals, so other routines of the form can read the
        ' split phone values.
        dddTelefResp = Mid(txTel.Text, 1, I - 1)
        nroTelefResp = Mid(txTel.Text, I + 1, VB6Methods.Len6(txTel.Text))

        ' The extension is optional. When it is given, it must be numeric after trimming.
        If Trim(txRamalResp.Text) <> "" Then
            If Not VB6Methods.IsNumeric6(Trim(txRamalResp.Text)) Then
                iCodRet = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 3
                txRamalResp.SetFocus()
                Exit Sub
            End If
        End If

        ' The fax is optional and, when given, must have the same "DDD-number" shape as the phone.
        ' Only the part after the hyphen is kept in nrofaxResp. The DDD part is only validated.
        If Trim(txFax.Text) = "" Then
            nrofaxResp = ""
        Else
            I = InStr(txFax.Text, "-")
            If I = 0 Then
                iCodRet = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not VB6Methods.IsNumeric6(Mid(txFax.Text, 1, I - 1)) Then
                iCodRet = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not VB6Methods.IsNumeric6(Mid(txFax.Text, I + 1, VB6Methods.Len6(txFax.Text))) Then
                iCodRet = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If

            nrofaxResp = Mid(txFax.Text, I + 1, VB6Methods.Len6(txFax.Text))

        End If

        ' The event date is required only when opSitDecl(0) is not selected.
        If opSitDecl(0).Value = False Then
            If Not VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                iCodRet = oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The second CPF follows the same rule as the first: 11 characters with valid check
        ' digits, or an accepted confirmation. A failure leads back to tab 4.
        wCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If VB6Methods.Len6(wCPF) = 11 Then
            If oLib.CR_fCalcDgCPF(wCPF) = False Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                    SSTab1.Tab = 4
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                SSTab1.Tab = 4
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If

        End If

        ' This method only checks that txVal and txValAnualMinimo are numeric. It does not read
        ' their values.
        If Not VB6Methods.IsNumeric6(txVal.Text) Then
            iCodRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            iCodRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If

        ' A non-numeric record count is reset to 0, and 0 turns off every "Monitoramento" message
        ' box in phase 6. Those boxes fire only when the count is positive and vr_M has reached
        ' it. With 50, for example, every row from the fiftieth on shows a trace box.
        If Not VB6Methods.IsNumeric6(txNRegistros.Text) Then
            txNRegistros.Text = 0
        End If

        w_cod_erro = 1

        ' When abono handling is ticked, the user must confirm the rule it implies. Any reply
        ' other than Yes returns to tab 1 without generating anything.
        If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
            wMsg = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            wMsg = wMsg & " limites e exigências estabelecidos para declaração na DIRF."
            wMsg = wMsg & " Você confirma a escolha?"
            If VB6Methods.MsgBox6(wMsg, MsgBoxStyle.YesNo, "Abono Pecuniário") <> MsgBoxResult.Yes Then
                SSTab1.Tab = 1
                Exit Sub
            End If
        End If

        SSTab1.Tab = 0

        ' The name is used only to prove that subgroup 508 exists for the rubric company and
        ' group. Later code reaches its values through the general subgroup decoding, where 508
        ' lands in column 28.
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)

        ' Subgroup 508 must exist even without rubrics. Subgroup 108 is optional; an empty
        ' name switches off the fallback for VlrDed108.
        If Trim(sDenomOutrRend) = "" Then
            VB6Methods.MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", MsgBoxStyle.Critical, "Geração DIRF")
            Exit Sub
        End If

        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)

        ' In global mode sListaEmp receives a comma-separated list of company codes. The trailing
        ' comma ends the last code too, so the scan at L3 can always cut a code between two
        ' positions. For example, "001,002" becomes "001,002,".
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CType(1, CRSegMgr80.crEnumTipoRestricao))
            sListaEmp &= ","
        End If

        w_cod_erro = 2
' The error handler resumes here after drive-not-ready or path-not-found on the first file. If
' that file was already opened, it is closed before the dialog is shown again.
L2:
        ' Both statements after Then belong to the single-line If, so the file is closed only when
        ' errf was -1.
        If errf = -1 Then errf = 0 : VB6FileMethods.FileClose6(ArqMagto)
        errf = 0 'var (errf <> 0 -> Saiu com erro)
        'Selecionar arquivo
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = ""
        ' With CancelError set, pressing Cancel raises an error instead of returning an empty
        ' name. The handler at L23 recognises that error and leaves quietly.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2

        VB6Methods.DoEvents6()
        Me.Refresh()

        wArquivo = oCmDialog.FileName

        ' Unid_Disk is the first character of the chosen path, the drive letter for a path such as
        ' "C:\DIRF.TXT". Destinations 0 and 1 reject drives A and B, and destination 2 accepts
        ' only those two drives.
        Unid_Disk = VB.Left(wArquivo, 1)

        If opMgDest(0).Value = True Or opMgDest(1).Value = True Then
            If Unid_Disk = "A" Or Unid_Disk = "B" Then
                iCodRet = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        If opMgDest(2).Value = True Then
            If Unid_Disk <> "A" And Unid_Disk <> "B" Then
                iCodRet = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        w_cod_erro = 3

        If wArquivo = "" Then Exit Sub
        ' Split output starts with a ".001" suffix. L26 can then always cut the last three
        ' characters and append the next part number.
        If opMgDest(1).Value = True Or opTpProc(1).Value = True Then
            wArquivo = wArquivo & ".001"
        End If

        ' iNroArq counts output files, starting at 1 for the first.
        iNroArq = 1

        ' FreeFile6 supplies an unused file number. From the moment the file is opened, errf = -1
        ' tells L2, L21 and L26 that there is something to close.
        ArqMagto = VB6FileMethods.FreeFile6(0)

        VB6FileMethods.FileOpen6(ArqMagto, wArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 1000)

        errf = -1
        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        w_cod_erro = 4
        ' Every helper in this method signals failure by returning -1. The caller then resets
        ' progress where needed and jumps to L21. No other return value is checked.
        P = fCargaDedDep()
        If P = -1 Then GoTo L21

        w_cod_erro = 5
        'Carrega Empresas a serem processadas contidas em um mesmo arquivo
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            ' With unified processing ticked, each query below filters by an OR list built from
            ' tbEmpUnif(1) to its upper bound, instead of the single sCodEmp.
            P = fMontaProcUnif()
            If P = -1 Then GoTo L21
        End If

        w_cod_erro = 6
        'Excluindo no BD o arquivo existente para também refazê-lo
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            ' In global mode all stored DIRF and occurrence records are cleared once, before the
            ' company loop. In single-company mode only sCodEmp's records are cleared, inside the
            ' loop.
            With oDrfOcor
                .ExcluiGeral()
            End With
            With oDrf
                .ExcluiGeral()
            End With
        End If

        ' These counters are reset once per run. In global mode vrRegDisq, Tam_Folha and vrNrSeq
        ' then carry across companies, because the per-company reset further down happens only
        ' when global mode is off.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        Tam_Folha = 0
        vrNrSeq = 0

        w_cod_erro = 7
' This is the company loop head. With sListaEmp "001,002,": iIndEmp goes 0→1, InStr finds 4,
' sCodEmp = Mid(s,1,3) = "001" and iIndEmp = 4. Next, 5 leads to 8 and "002", with iIndEmp = 8.
' Then 9 finds no comma and jumps to L18. Without global mode the body runs once, for
' HSIS.CodEmpresa.
L3:
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            iIndEmp = iIndEmp + 1

            I = InStr(iIndEmp, sListaEmp, ",")
            If I = 0 Then GoTo L18

            sCodEmp = Mid(sListaEmp, iIndEmp, I - iIndEmp)

            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = I
        Else
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = HSIS.CodEmpresa
        End If

        w_cod_erro = 8
        iCodRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        P = fPesqPrDirfEmp()
        ' On failure of a per-company lookup, the progress window is reset before jumping to L21.
        If P = -1 Then
            CR_sResetProgresso()
            GoTo L21
        End If

        w_cod_erro = 9
        P = fPesqPrDirfFil()
        If P = -1 Then
            CR_sResetProgresso()
            GoTo L21
        End If

        w_cod_erro = 10
        ' Only in single-company mode are this company's records deleted here. lgOcorr is set back
        ' to 0, so the report at L19 reflects this run only.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then

            'Excluindo no BD o arquivo existente para também refazê-lo
            With oDrfOcor
                .CodEmpresa = sCodEmp
                .Exclui()
            End With

            With oDrf
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
            lgOcorr = 0

        End If

        w_cod_erro = 11
        ' Phase 1 selects payroll headers of person type 1 that carry a retention code, joined to
        ' PESSOA_FISICA for the CPF. Each header must have a contract started by DtFinal and a
        ' payment date between dtInicio and DtFinal.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"

        ' With tbEmpUnif = {"001","003"}, this builds " WHERE (fihCodEmpresa = '001' OR
        ' fihCodEmpresa = '003')", so the AND conditions that follow apply to the whole group.
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For I = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If I = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(I) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(I) & "'"
                End If
            Next I
            Sql = Sql & ")"
        End If

        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
        ' Payroll types are matched in the table of company P_EmpTpFolha, not in the table of the
        ' company being processed.
        Sql = Sql & " AND tflCodEmpresa = '" & P_EmpTpFolha & "'"

        Sql = Sql & " AND tppCodRetencao is Not Null"

        Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfiCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData((DtFinal), HSIS.BDClasse)

        Sql = Sql & " AND tppTipoFisJur = 1"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData((dtInicio), HSIS.BDClasse) & " AND " & oLib.CR_FormatData((DtFinal), HSIS.BDClasse)

        ' For this one CustomID, the listed secondary payroll types are left out. Phases 2 and 6
        ' repeat the same filter.
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        X = 0

        ' The rows are counted first so that vrincrem = 100 / X brings the progress to 100 on the
        ' last row. With X = 400, vrincrem is 0.25, and after 200 rows the bar shows 50.
        wSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(wSql, , 0)

        w_cod_erro = 12
        If Not dsethea.EOF Then
            ' Prefixing "0" turns a Null count into "0", and a value such as 37 becomes "037".
            ' Both convert cleanly to the Integer X.
            X = 0 & dsethea.Fields("c").Value
        End If

        ' With no rows, the whole phase is skipped, including its closing fGrvDirfCol(1, 1) call.
        If X <> 0 Then
            w_cod_erro = 13
            vrincrem = 100 / X

            vr_M = 0

            wSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
            wSql = wSql & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
            wSql = wSql & " PESSOA_FISICA.pfiCPFNumeroDigito"
            wSql = wSql & Sql

            ' The sort keeps all rows of one person together, grouped by retention code and CPF
            ' and ordered by payment date within the person.
            wSql = wSql & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
            wSql = wSql & " fihCodPessoa, fihDataPagto ASC"

            dsethea = HSIS.BDConexao.Execute(wSql, , 0)

            w_cod_erro = 14
            iCodRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            w_cod_erro = 15
            ' With opRegRec(0) the row's own branch number is used. Otherwise vtRegRec maps the
            ' branch number to the branch that should receive it.
            If opRegRec(0).Value = True Then
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If

            w_cod_erro = 16
            filialAnt = filialAtu
            ' The first row seeds codRetAnt, codPesAnt, nomeAnt, matrExtAnt and the identifier.
            ' This method does not update them later in the phase.
            codRetAnt = dsethea.Fields("tppCodRetencao").Value
            codPesAnt = dsethea.Fields("fihCodPessoa").Value
            nomeAnt = dsethea.Fields("mteNomeExtenso").Value
            matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
            End If

            identifAtu = identifAnt

            ' vtDirfGlo is cleared once per phase, while vtDirf is cleared for every header row.
            ' In vtDirf, rows 1 to 12 are payment months and row 13 collects group-3 subgroups and
            ' the type-4 payroll transfer.
            For I = 1 To 14
                For mes = 1 To 40
                    vtDirfGlo(I, mes) = 0
                Next mes
            Next I

            ' vtDedINSS is cleared only at the start of phase 1. No other phase in this method
            ' resets it.
            For I = 1 To 12
                vtDedINSS(1, I) = 0
                vtDedINSS(2, I) = 0
            Next I
            DedTotINSS = 0
            DedParcINSS = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0

            ' The previous-month markers are cleared at the start of each of phases 1 to 4. This
            ' method does not touch them anywhere else.
            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

            w_cod_erro = 17
            While Not dsethea.EOF
                'Consistindo CPF / Matrícula Externa do fichamento lido
                If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                    'Gera Log para arquivo de Crítica
                    P = fGravaOccor(1)
                    ' A row without a CPF is logged with fGravaOccor(1) and skipped through L4, so
                    ' it still advances the progress count. A logging failure ends the run.
                    If P = -1 Then
                        CR_sResetProgresso()
                        GoTo L21
                    Else
                        GoTo L4
                    End If
                End If

                w_cod_erro = 18
                'Não sendo para considerar Inativos:
                'se servidor inativo nessa filial, desconsidera dsethea
                If opSitEst(3).Value = True Then
                    If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                        GoTo L4
                    End If
                End If

                w_cod_erro = 19
                ' Per subgroup, the query sums the values of this one payroll of this person, each
                ' scaled by grrFatorMultipl / grrFatorDivisao. A value of 100 with factors 1 and 1
                ' adds 100, and with -1 and 1 it adds -100. GROUP BY returns at most one row per
                ' subgroup.
                Sql = "SELECT grrCodSubGrupo,"
                If HSIS.BDClasse = 4 Then 'Oracle
                    Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
                Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
                Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
                Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
                Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
                Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value

                Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"

                Sql = Sql & " GROUP BY grrCodSubGrupo"

                Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
                dsetdet = HSIS.BDConexao.Execute(Sql, , 0)

                ' Clearing vtDirf for each header makes each fGrvDirfCol(0, 1) call see only the
                ' current payroll's values.
                For I = 1 To 13
                    For mes = 1 To 40
                        vtDirf(I, mes) = 0
                    Next mes
                Next I

                ' The per-row scalars start at zero. A subgroup missing from the detail leaves its
                ' scalar at 0, and that zero triggers the fallbacks further down.
                VlrDepenIRRf = 0
                VlrDed108 = 0
                DedTotINSS = 0
                DedParcINSS = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0

                w_cod_erro = 20
                While Not dsetdet.EOF

                    ' The "0" prefix turns a Null sum into "0" before it is formatted.
                    vl_total = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    ' Subgroups 101 to 106 and 108 go into scalars rather than the matrix. Salary,
                    ' vacation and 106 values below zero are clamped to 0. From reference year
                    ' 2013 on, 106 is always 0.
                    If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                        'Vr a Deduzir
                        VlrDepenIRRf = vl_total

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                        'Ded INSS
                        DedTotINSS = vl_total

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                        'Ded Parc INSS
                        DedParcINSS = vl_total

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                        'Rend Sal
                        RendSal = If(vl_total > 0, vl_total, 0)

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                        'Rend Fer
                        RendFer = If(vl_total > 0, vl_total, 0)

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                        'Rend PL
                        If Val(txeAnoRef.Text) < 2013 Then
                            RendPL = If(vl_total > 0, vl_total, 0)
                        Else
                            RendPL = 0
                        End If

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                        VlrDed108 = vl_total

                    Else

                        ' The matrix row is the calendar month of the payment date, from 1 to 12.
                        I = Month(dsethea.Fields("fihDataPagto").Value)

                        ' The three-digit subgroup splits into a group digit and a two-digit
                        ' column. For 203, the group is 2 and the column is 3, giving
                        ' vtDirf(month, 3). 305 goes to vtDirf(13, 5), 502 to column 22 and 401 to
                        ' column 31. Subgroups of group 1 that are not named above, such as 107,
                        ' match no branch and are dropped.
                        mes = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                        iGrupRub = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))

                        If iGrupRub = 2 Then
                            ' Plain assignment is enough, because GROUP BY gives each subgroup one
                            ' row per header.
                            vtDirf(I, mes) = vl_total
                        ElseIf iGrupRub = 3 Then
                            vtDirf(13, mes) = vl_total
                        ElseIf iGrupRub = 4 Then
                            vtDirf(I, mes + 30) = vl_total
                        ElseIf iGrupRub = 5 Then
                            vtDirf(I, mes + 20) = vl_total
                        End If

                    End If

                    w_cod_erro = 21
                    dsetdet.MoveNext() 'próxima Rubrica de Ordenado
                End While

                w_cod_erro = 22
                I = Month(dsethea.Fields("fihDataPagto").Value)

                w_cod_erro = 23
                ' For payroll type 4, columns 1, 2, 3, 5, 6 and 7 of the payment month move into
                ' row 13 and are zeroed in the month row. For a December payment with vtDirf(12,
                ' 1) = 3000, row 13 gains 3000 and vtDirf(12, 1) becomes 0, so only row 13 gets
                ' the deduction below.
                If dsethea.Fields("tflTipoFolha").Value = 4 Then
                    vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(I, 1)
                    vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(I, 2)
                    vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(I, 3)
                    vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(I, 5)
                    vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(I, 6)
                    vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(I, 7)
                    vtDirf(I, 1) = 0
                    vtDirf(I, 2) = 0
                    vtDirf(I, 3) = 0
                    vtDirf(I, 5) = 0
                    vtDirf(I, 6) = 0
                    vtDirf(I, 7) = 0

                    ' Income scalars are zeroed for type 4, so the transferred amounts are not
                    ' also counted through them.
                    RendSal = 0
                    RendFer = 0
                    RendPL = 0

                End If

                w_cod_erro = 24
                ' When subgroup 101 gave nothing, the deduction is the header's dependent count
                ' times vtDedDep for the payment month. With 2 dependents and 150 in that month's
                ' entry, it is 300.
                If VlrDepenIRRf = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                    VlrDepenIRRf = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
                End If

                ' The same fallback fills VlrDed108 only when subgroup 108 exists, that is,
                ' when sExSG108 is not empty.
                If VlrDed108 = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                    VlrDed108 = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
                End If

                w_cod_erro = 25
                ' Column 4 receives the deduction only where column 1 is positive. The month row
                ' and row 13 are checked independently.
                If vtDirf(I, 1) > 0 Then
                    vtDirf(I, 4) = VlrDepenIRRf
                End If

                If vtDirf(13, 1) > 0 Then
                    vtDirf(13, 4) = VlrDepenIRRf
                End If

                'Para gerar Rend Aposentado
                If vtDirf(I, 31) > 0 Then
                    vtDirf(I, 34) = VlrDed108
                End If

                w_cod_erro = 26
                ' During the loop fGrvDirfCol gets 0 as its first argument after each stored
                ' header. After the loop it gets 1, once. The second argument is 1 in this phase
                ' and 2 in phase 2.
                P = fGrvDirfCol(0, 1)
                If P = -1 Then
                    CR_sResetProgresso()
                    GoTo L21
                End If

                'Calculando % de ocorrência e incremento
L4:
                vr_M = vr_M + 1
                iCodRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/6", vr_M * vrincrem)

                w_cod_erro = 27
                dsethea.MoveNext() 'Próximo Fichamento
            End While

            ' The closing call runs even when every row was skipped, because it sits outside the
            ' loop but inside the non-empty check.
            P = fGrvDirfCol(1, 1)
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If
        End If

        '-CONSIDERA PESSOAS OBTIDAS PELA MATRICULA_EXTERNA-'
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For I = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If I = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(I) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(I) & "'"
                End If
            Next I
            Sql = Sql & ")"
        End If

        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"

        Sql = Sql & " AND tppCodRetencao is Not Null"

        Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pjuCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pesCodPessoa"

        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData((DtFinal), HSIS.BDClasse)

        Sql = Sql & " AND tppTipoFisJur = 2"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData((dtInicio), HSIS.BDClasse) & " AND " & oLib.CR_FormatData((DtFinal), HSIS.BDClasse)

        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        X = 0

        ' As in phase 1, the count sizes the progress increment and an empty result skips the
        ' whole phase.
        wSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(wSql, , 0)

        If Not dsethea.EOF Then
            X = 0 & dsethea.Fields("c").Value
        End If

        If X <> 0 Then
            vrincrem = 100 / X

            vr_M = 0
            wSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
            wSql = wSql & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
            wSql = wSql & " PESSOA_JURIDICA.pjuCGCCompleto"
            wSql = wSql & Sql

            wSql = wSql & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
            wSql = wSql & " fihCodPessoa, fihDataPagto ASC"

            dsethea = HSIS.BDConexao.Execute(wSql, , 0)

            iCodRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            If opRegRec(0).Value = True Then
                filialAtu = dsethea.Fields("fihNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
            End If

            filialAnt = filialAtu
            codRetAnt = dsethea.Fields("tppCodRetencao").Value
            codPesAnt = dsethea.Fields("fihCodPessoa").Value
            nomeAnt = dsethea.Fields("mteNomeExtenso").Value
            matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

            ' The CNPJ plays the role the CPF played in phase 1, both for the seeded identifier
            ' and for the missing-identifier check.
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("pjuCGCCompleto").Value
            End If

            identifAtu = identifAnt

            For I = 1 To 14
                For mes = 1 To 40
                    vtDirfGlo(I, mes) = 0
                Next mes
            Next I

            ' Phase 2 does not reset vtDedINSS or the income scalars. Its loop never assigns them
            ' either.
            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

            While Not dsethea.EOF

                'Consistindo CPF / Matrícula Externa do fichamento lido
                If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                    'Gera Log para arquivo de Crítica
                    P = fGravaOccor(1)
                    If P = -1 Then
                        CR_sResetProgresso()
                        GoTo L21
                    Else
                        GoTo L5
                    End If
                End If

                'Não sendo para considerar Inativos:
                'se servidor inativo nessa filial, desconsidera dsethea
                If opSitEst(3).Value = True Then
                    If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                        GoTo L5
                    End If
                End If
                Sql = "SELECT grrCodSubGrupo,"
                If HSIS.BDClasse = 4 Then 'Oracle
                    Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value
                Sql = Sql & " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value
                Sql = Sql & " AND finTipoFolha = '" & dsethea.Fields("fihTipoFolha").Value & "'"
                Sql = Sql & " AND finTipoFolhaSecund = '" & dsethea.Fields("fihTipoFolhaSecund").Value & "'"
                Sql = Sql & " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse)
                Sql = Sql & " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value

                Sql = Sql & " AND finCodigoRubrica = grrCodigoRubrica"

                Sql = Sql & " GROUP BY grrCodSubGrupo"

                Sql = Sql & " ORDER BY grrCodSubGrupo ASC"
                dsetdet = HSIS.BDConexao.Execute(Sql, , 0)

                ' Only the matrix is cleared per header here, because this phase reads no
                ' deduction or income scalars.
                For I = 1 To 13
                    For mes = 1 To 40
                        vtDirf(I, mes) = 0
                    Next mes
                Next I

                While Not dsetdet.EOF

                    vl_total = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    I = Month(dsethea.Fields("fihDataPagto").Value)
                    mes = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                    iGrupRub = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))

                    ' Only columns 1 and 3 of group 2 are kept, along with groups 4 and 5. For
                    ' example, 201 and 203 are stored, while 202, any group-3 subgroup and all of
                    ' group 1 are dropped.
                    If iGrupRub = 2 Then
                        If mes = 1 Then
                            vtDirf(I, mes) = vl_total
                        ElseIf mes = 3 Then
                            'gera só TOTAL de INSS, Deduções não solicitadas...
                            vtDirf(I, mes) = vl_total
                        End If
                    ElseIf iGrupRub = 4 Then
                        vtDirf(I, mes + 30) = vl_total
                    ElseIf iGrupRub = 5 Then
                        vtDirf(I, mes + 20) = vl_total
                    End If

                    dsetdet.MoveNext()  'próxima Rubrica de Ordenado
                End While

                ' The per-row call and the closing call after the loop use phase number 2.
                P = fGrvDirfCol(0, 2)
                If P = -1 Then
                    CR_sResetProgresso()
                    GoTo L21
                End If

                'Calculando % de ocorrência e incremento
L5:
                vr_M = vr_M + 1
                iCodRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/6", vr_M * vrincrem)

                dsethea.MoveNext() 'Próximo Fichamento
            End While

            P = fGrvDirfCol(1, 2)
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If

        End If

        '-----Benef_EXT_HEADER---------------------------------------------------------

        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For I = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If I = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(I) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(I) & "'"
                End If
            Next I
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 1"

        X = 0
        wSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(wSql, , 0)

        If Not dsethea.EOF Then
            X = 0 & dsethea.Fields("c").Value
        End If

        If X <> 0 Then
            vrincrem = 100 / X
            vr_M = 0

            wSql = "SELECT * "
            wSql = wSql & Sql

            ' The sort runs by branch, retention code and CPF, and the beneficiary code stands in
            ' for the person code.
            wSql = wSql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
            wSql = wSql & " behCodBenefExt ASC"
            dsethea = HSIS.BDConexao.Execute(wSql, , 0)

            iCodRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            If opRegRec(0).Value = True Then
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If

            filialAnt = filialAtu
            codRetAnt = dsethea.Fields("behCodRetencao").Value

            codPesAnt = dsethea.Fields("behCodBenefExt").Value
            nomeAnt = dsethea.Fields("behNomeBenef").Value
            ' There is no external registration number here, so the beneficiary code fills
            ' matrExtAnt as well.
            matrExtAnt = codPesAnt

            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If

            identifAtu = identifAnt

            For I = 1 To 14
                For mes = 1 To 40
                    vtDirfGlo(I, mes) = 0
                Next mes
            Next I

            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

            'Vr a Deduzir-101
            'Ded INSS-102
            'Ded Parc INSS-103
            'Rend Sal-104
            'Rend Fer-105
            'Rend PL-106
            RendSal = 0
            RendFer = 0
            RendPL = 0

            While Not dsethea.EOF

                'Consistindo CPF / Matrícula Externa do fichamento lido

                If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                    'Gera Log para arquivo de Crítica
                    P = fGravaOccor(2)
                    If P = -1 Then
                        CR_sResetProgresso()
                        GoTo L21
                    Else
                        GoTo L6
                    End If
                End If

                'Não sendo para considerar Inativos:
                'se servidor inativo nessa filial, desconsidera dsethea
                If opSitEst(3).Value = True Then
                    If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                        GoTo L6
                    End If
                End If

                ' The detail is grouped by reference month as well as subgroup, so one header can
                ' yield values for several months. The matrix row comes from bedMesRef, not from a
                ' payment date.
                Sql = "SELECT bedMesRef, grrCodSubGrupo,"
                If HSIS.BDClasse = 4 Then 'Oracle
                    Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
                Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
                Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
                Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
                Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value

                Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"

                Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"

                Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
                dsetdet = HSIS.BDConexao.Execute(Sql, , 0)

                For I = 1 To 13
                    For mes = 1 To 40
                        vtDirf(I, mes) = 0
                    Next mes
                Next I

                VlrDepenIRRf = 0
                VlrDed108 = 0
                iMesAnt = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0

                ' iMesBE starts at the first detail month. A header with no detail rows leaves it
                ' at 0, yet the call after the loop still runs.
                If Not dsetdet.EOF Then
                    iMesBE = dsetdet.Fields("bedMesRef").Value
                Else
                    iMesBE = 0
                End If

                While Not dsetdet.EOF

                    ' When the month changes, fGrvDirfExt(0, 1) is called for the month just
                    ' finished before the new month's rows are processed.
                    If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                        P = fGrvDirfExt(0, 1)
                        If P = -1 Then
                            CR_sResetProgresso()
                            GoTo L21
                        End If
                        iMesBE = dsetdet.Fields("bedMesRef").Value
                    End If

                    ' VlrDepenIRRf belongs to one month, so it is cleared when a new month starts.
                    ' VlrDed108 is not cleared here.
                    If dsetdet.Fields("bedMesRef").Value <> iMesAnt Then
                        VlrDepenIRRf = 0
                    End If

                    ' iMesAnt takes the current month at once, so the deduction fill below always
                    ' targets the month of the row just read.
                    I = dsetdet.Fields("bedMesRef").Value
                    iMesAnt = I

                    vl_total = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    ' Phase 3 recognises 101, 104, 105, 106 and 108. 102 and 103 fall through to
                    ' the general decoding, where group 1 matches nothing.
                    If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                        'Vr a Deduzir
                        VlrDepenIRRf = vl_total

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                        'Rend Sal
                        RendSal = If(vl_total > 0, vl_total, 0)

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                        'Rend Fer
                        RendFer = If(vl_total > 0, vl_total, 0)

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                        'Rend PL
                        If Val(txeAnoRef.Text) < 2013 Then
                            RendPL = If(vl_total > 0, vl_total, 0)
                        Else
                            RendPL = 0
                        End If

                    ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                        VlrDed108 = vl_total

                    Else

                        mes = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                        iGrupRub = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))

                        If iGrupRub = 2 Then
                            vtDirf(I, mes) = vl_total
                        ElseIf iGrupRub = 3 Then
                            vtDirf(13, mes) = vl_total
                        ElseIf iGrupRub = 4 Then
                            vtDirf(I, mes + 30) = vl_total
                        ElseIf iGrupRub = 5 Then
                            vtDirf(I, mes + 20) = vl_total
                        End If

                    End If

                    ' The fill runs after every detail row, so the order within a month does not
                    ' matter. Suppose month 3 has 101 = 200 and then 201 = 5000. After 101, column
                    ' 1 is still 0 and nothing is written. After 201, vtDirf(3, 4) becomes 200.
                    ' The guard matters only for a month stored as 0.
                    If iMesAnt <> 0 Then

                        I = iMesAnt

                        If vtDirf(I, 1) > 0 Then
                            vtDirf(I, 4) = VlrDepenIRRf
                        End If

                        If vtDirf(13, 1) > 0 Then
                            vtDirf(13, 4) = VlrDepenIRRf
                        End If

                        'Para gerar Rend Aposentado
                        If vtDirf(I, 31) > 0 Then
                            vtDirf(I, 34) = VlrDed108
                        End If

                    End If

                    dsetdet.MoveNext() 'próxima Rubrica de Ordenado

                End While

                ' This call covers the last month of the header, which the month-change test
                ' inside the loop never reaches.
                P = fGrvDirfExt(0, 1)
                If P = -1 Then
                    CR_sResetProgresso()
                    GoTo L21
                End If

                'Calculando % de ocorrência e incremento
L6:
                vr_M = vr_M + 1
                iCodRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/6", vr_M * vrincrem)

                dsethea.MoveNext() 'Próximo Fichamento

                ' DoEvents6 keeps the window responsive during long runs, which also means other
                ' form events can run while generation is in progress.
                VB6Methods.DoEvents6()
            End While

            ' The closing call uses first argument 1, as in the payroll phases.
            P = fGrvDirfExt(1, 1)
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If
        End If

        '--------------------------------------------------------------------------

        'Benef Ext. (Res. SRF 925/08 e 013/08)
        'Res SRF Nº 005, de 09 de Janeiro de 2014

        Sql = " FROM BENEF_EXT_HEADER"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For I = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If I = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(I) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(I) & "'"
                End If
            Next I
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 2"

        X = 0
        wSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(wSql, , 0)

        If Not dsethea.EOF Then
            X = 0 & dsethea.Fields("c").Value
        End If

        If X <> 0 Then
            vrincrem = 100 / X
            vr_M = 0

            wSql = "SELECT * "
            wSql = wSql & Sql

            wSql = wSql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
            wSql = wSql & " behCodBenefExt ASC"

            dsethea = HSIS.BDConexao.Execute(wSql, , 0)

            iCodRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

            If opRegRec(0).Value = True Then
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If

            filialAnt = filialAtu
            codRetAnt = dsethea.Fields("behCodRetencao").Value

            codPesAnt = dsethea.Fields("behCodBenefExt").Value
            nomeAnt = dsethea.Fields("behNomeBenef").Value
            matrExtAnt = codPesAnt

            ' A missing CNPJ is logged with code 2 and the row skipped through L7, as in phase 3.
            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If

            identifAtu = identifAnt

            For I = 1 To 14
                For mes = 1 To 40
                    vtDirfGlo(I, mes) = 0
                Next mes
            Next I

            mesAntSal = 0
            mesAntFer = 0
            mesAntPL = 0
            mesAntSalDD = 0
            mesAntFerDD = 0
            mesAntPLDD = 0
            mes13SalDD = 0

            While Not dsethea.EOF

                'Consistindo CPF / Matrícula Externa do fichamento lido

                If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                    'Gera Log para arquivo de Crítica
                    P = fGravaOccor(2)
                    If P = -1 Then
                        CR_sResetProgresso()
                        GoTo L21
                    Else
                        GoTo L7
                    End If
                End If

                'Não sendo para considerar Inativos:
                'se servidor inativo nessa filial, desconsidera dsethea
                If opSitEst(3).Value = True Then
                    If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                        GoTo L7
                    End If
                End If

                Sql = "SELECT bedMesRef, grrCodSubGrupo,"
                If HSIS.BDClasse = 4 Then 'Oracle
                    Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
                Sql = Sql & " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql = Sql & " AND bedCodEmpresa = '" & dsethea.Fields("behCodEmpresa").Value & "'"
                Sql = Sql & " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value
                Sql = Sql & " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value
                Sql = Sql & " AND bedCodRetencao = '" & dsethea.Fields("behCodRetencao").Value & "'"
                Sql = Sql & " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value

                Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica"

                Sql = Sql & " GROUP BY bedMesRef, grrCodSubGrupo"

                Sql = Sql & " ORDER BY bedMesRef, grrCodSubGrupo ASC"
                dsetdet = HSIS.BDConexao.Execute(Sql, , 0)

                For I = 1 To 13
                    For mes = 1 To 40
                        vtDirf(I, mes) = 0
                    Next mes
                Next I

                ' No month-change flush is made here. Every month of a header lands in its own
                ' matrix row, and a single fGrvDirfExt(0, 2) call follows the loop.
                While Not dsetdet.EOF

                    vl_total = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                    I = dsetdet.Fields("bedMesRef").Value
                    mes = CShort(VB.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                    iGrupRub = CShort(VB.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))

                    ' The same column filter as phase 2 applies: group 2 columns 1 and 3, plus
                    ' groups 4 and 5.
                    If iGrupRub = 2 Then
                        If mes = 1 Then
                            vtDirf(I, mes) = vl_total
                        ElseIf mes = 3 Then
                            'gera só TOTAL de INSS, Deduções não solicitadas...
                            vtDirf(I, mes) = vl_total
                        End If
                    ElseIf iGrupRub = 4 Then
                        vtDirf(I, mes + 30) = vl_total
                    ElseIf iGrupRub = 5 Then
                        vtDirf(I, mes + 20) = vl_total
                    End If

                    dsetdet.MoveNext() 'próxima Rubrica de Ordenado
                    VB6Methods.DoEvents6()
                End While

                P = fGrvDirfExt(0, 2)
                If P = -1 Then
                    CR_sResetProgresso()
                    GoTo L21
                End If

                'Calculando % de ocorrência e incremento
L7:
                vr_M = vr_M + 1
                iCodRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/6", vr_M * vrincrem)

                dsethea.MoveNext() 'Próximo Fichamento

            End While

            P = fGrvDirfExt(1, 2)
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If
        End If

        '---------------------------------------------------------------------------------------

        'Liberando Memória - reutilizando objetos
        If Not dsethea Is Nothing Then
            dsethea = Nothing
        End If

        If Not dsetdet Is Nothing Then
            dsetdet = Nothing
        End If

        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp) 'não empresa pública

        ' "-1" is the failure marker of fPesqCgcCompl. It is trimmed before comparing, and it ends
        ' the run.
        cgcResp = fPesqCgcCompl(filial_resp)

        If Trim(cgcResp) = "-1" Then GoTo L21

        ' In single-company mode, record counters and the sequence restart for each company. In
        ' global mode they keep running across companies.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            vrRegDisq = 0
            Tam_Folha = 0

            vrNrSeq = 0 'numero sequencial do arquivo, desprezado se Global

        End If

        ' vtDirf is cleared before the output pass, and the running total vr_Tp2_Tot restarts at
        ' 0.
        For I = 1 To 13
            For mes = 1 To 40
                vtDirf(I, mes) = 0
            Next mes
        Next I

        vr_Tp2_Tot = 0

        X = 0

        ' Each pass, in global mode too, reads only the DIRF records of the company being
        ' processed.
        oDrf.CodEmpresa = sCodEmp

        ' The output pass uses oDrf in three steps. CalcNroRegs, with TotalSet on, gives the
        ' record count. MontaSet opens the set, and each LeProximo advances it. Retorno = 0 means
        ' a current record exists.
        oDrf.TotalSet = True

        X = oDrf.CalcNroRegs()

        ' With no DIRF records for this company, a message is shown and both output and the
        ' health-plan phase are skipped. Global mode goes on to the next company, and
        ' single-company mode goes to L18.
        If X = 0 Then

            iCodRet = oErr.CR_Msg(289, 16, "Crítica")

            GoTo L17

        End If

        vrincrem = 100 / X

        vr_M = 0

        oDrf.MontaSet()

        iCodRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        ' iPrim marks the first record of this company's pass. The jump to L16 tests Retorno
        ' before touching any record.
        iPrim = 0
        GoTo L16
L8:
        ' For the first record, the declarant CNPJ and branch data are loaded, then header record
        ' 1 and the first retention-code record are written, and the flow goes straight to the
        ' detail record at L12.
        If iPrim = 0 Then
            iPrim = 1
            filial_ant = oDrf.NroFilial
            cdret_ant = oDrf.CodRetencao
            cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
            If Trim(cgcDecl) = "-1" Then
                CR_sResetProgresso()
                GoTo L21
            End If
            filialCGCCompleto = cgcDecl
            P = fPesqFil(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If
            P = fGeraReg1()
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If
            P = fGeraRegCodReceita(oDrf.CodRetencao)
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If
            GoTo L12
        End If

        ' On a branch change the open group is closed with fGeraReg3 first. Then either a new file
        ' part is started or a new header is written in the same file.
        If oDrf.NroFilial <> filial_ant Then
            P = fGeraReg3()
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If
            ' With opTpProc(1) each branch goes to its own part. An end record is written, the
            ' sequence restarts, L26 opens the next part and control returns to L9, which writes
            ' the new branch's header at L10.
            If opTpProc(1).Value = True Then
                P = fGeraRegFimDirf()
                If P = -1 Then
                    CR_sResetProgresso()
                    GoTo L21
                End If
                vrNrSeq = 0
                pilhaRetorno.Push(1)
                GoTo L26
            Else
                GoTo L10
            End If
        Else
            GoTo L11
        End If
L9:
        ' L9 is reached only on return from L26. A cancelled diskette change goes to L19, skipping
        ' the end record because one was already written before the switch.
        If Tam_Folha = -1 Then GoTo L19
L10:
        filial_ant = oDrf.NroFilial
        cdret_ant = oDrf.CodRetencao
        cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
        If Trim(cgcDecl) = "-1" Then
            CR_sResetProgresso()
            GoTo L21
        End If
        filialCGCCompleto = cgcDecl
        P = fPesqFil(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
        If P = -1 Then
            CR_sResetProgresso()
            GoTo L21
        End If
        P = fGeraReg1()
        If P = -1 Then
            CR_sResetProgresso()
            GoTo L21
        End If
        P = fGeraRegCodReceita(oDrf.CodRetencao)
        If P = -1 Then
            CR_sResetProgresso()
            GoTo L21
        End If
        GoTo L12
L11:
        ' A retention-code change within the same branch closes the group and opens a new code
        ' record without a new header. cdret_ant is updated last so the comparison holds for the
        ' next record.
        If oDrf.CodRetencao <> cdret_ant Then
            P = fGeraReg3()
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If

            P = fGeraRegCodReceita(oDrf.CodRetencao)
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If
            cdret_ant = oDrf.CodRetencao
        End If

L12:
        ' fGeraReg2 writes one detail record for every DIRF record read, whatever path led here.
        P = fGeraReg2()
        If P = -1 Then
            CR_sResetProgresso()
            GoTo L21
        End If

        If Not opMgDest(0).Value = True Then
            ' Outside destination 0, the part is closed once vrRegDisq passes 1900. An end record
            ' is written, return point 2 is pushed and L26 opens the next part, resetting
            ' vrRegDisq to 0, before control returns to L14.
            If vrRegDisq > 1900 Then
                P = fGeraRegFimDirf()
                If P = -1 Then
                    CR_sResetProgresso()
                    GoTo L21
                End If
                pilhaRetorno.Push(2)
                GoTo L26
            End If
        End If
        GoTo L15
L14:
        ' L14 is reached only on return from the size split. A cancelled diskette again ends the
        ' run at L19.
        If Tam_Folha = -1 Then GoTo L19
L15:
        vr_M = vr_M + 1

        iCodRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/6", vr_M * vrincrem)

        oDrf.LeProximo()
L16:
        If oDrf.Retorno = 0 Then GoTo L8

        ' After the last record the last open group still needs closing, so fGeraReg3 runs once
        ' more before any health-plan records.
        P = fGeraReg3()
        If P = -1 Then
            CR_sResetProgresso()
            GoTo L21
        End If

        ' Phase 6 runs when the box is anything but unchecked. It sums plan values per provider,
        ' holder CPF, beneficiary CPF, birth date, person and dependent number for people of
        ' retention code '0561', using the same payroll key join as phase 1.
        If chkIdPlanoPrivAssistSaude.Value <> VBRUN.CheckBoxConstants.vbUnchecked Then

            Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
            Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR"
            Sql = Sql & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
            If HSIS.CustomID = "CST0004" Then
                'caso especifico - Ajusta Cod Rubrica da Mens do Cod Rubrica entrada da Rotina Ficha Financ
                Sql = Sql & " RUBRICA,"
            End If

            ' With the general option unchecked, the DIRF table is joined in so only holders
            ' already declared under '0561' for sCodEmp are kept. With it checked, every matching
            ' holder is kept.
            If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
            Else
                Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
            End If

            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
            Else
                For I = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    If I = 1 Then
                        Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(I) & "'"
                    Else
                        Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(I) & "'"
                    End If
                Next I
                Sql = Sql & ")"
            End If

            Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"

            Sql = Sql & " AND tppCodRetencao ='0561'"

            Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
            Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData((DtFinal), HSIS.BDClasse)

            Sql = Sql & " AND fihCodPessoa = finCodPessoa"

            Sql = Sql & " AND fihDataCompet = finDataCompet"
            Sql = Sql & " AND fihTipoFolha = finTipoFolha"
            Sql = Sql & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
            Sql = Sql & " AND fihDtInicVigencia = finDtInicVigencia"
            Sql = Sql & " AND fihCaracFolha = finCaracFolha"
            Sql = Sql & " AND finDataPagto BETWEEN " & oLib.CR_FormatData((dtInicio), HSIS.BDClasse)
            Sql = Sql & " AND " & oLib.CR_FormatData((DtFinal), HSIS.BDClasse)

            Sql = Sql & " AND finCodFornecedor = prsCodPrestador"

            ' Providers are looked up under sCodEmp unless P_EmpPrest is "000". In that case "000"
            ' itself is used as the provider company.
            If P_EmpPrest <> "000" Then
                Sql = Sql & " AND prsCodEmpresa = '" & sCodEmp & "'"
            Else
                Sql = Sql & " AND prsCodEmpresa = '" & P_EmpPrest & "'"
            End If

            If chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then

                Sql = Sql & " AND drfCodEmpresa = '" & sCodEmp & "'"
                Sql = Sql & " AND finBenefCPFTitular = drfIdentificacao"
                Sql = Sql & " AND drfCodRetencao = '0561'"
            End If

            If HSIS.CustomID = "CST0071" Then
                Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
            End If

            ' For this one CustomID, RUBRICA is added to the FROM list above and only rubrics of
            ' type 'D' are summed.
            If HSIS.CustomID = "CST0004" Then
                Sql = Sql & " AND finCodigoRubrica = rubCodigoRubrica"
                Sql = Sql & " AND rubTipo = 'D'"
            End If

            Sql = Sql & " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
            Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"

            Sql = Sql & " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
            Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"

            dsethea = HSIS.BDConexao.Execute(Sql, , 0)

            ' No plan rows means no plan records. Flow goes to L17 like the other exits from this
            ' phase.
            If dsethea.EOF Then
                GoTo L17
            End If

            iCodRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

            X = 0

            ' The rows are counted by walking the recordset, so X is at least 1 here. The query is
            ' then run again, because the walk left the first recordset at EOF.
            While Not dsethea.EOF
                X = X + 1
                dsethea.MoveNext()
            End While

            vrincrem = 100 / X

            vr_M = 0

            dsethea = HSIS.BDConexao.Execute(Sql, , 0)

            ' The payment-indicator record and the first operator record are written before the
            ' loop, using the first row's provider.
            P = fGeraRegIndPagPlanoPrivAssMed()
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If

            P = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If

            ' cgc_DeclAnt and cpf_DeclAnt hold the provider and holder being collected. A row
            ' differing in either ends the current holder.
            cgc_DeclAnt = dsethea.Fields("prsCGCCompleto").Value
            cpf_DeclAnt = dsethea.Fields("finBenefCPFTitular").Value

            ' vtRegBenef is left with elements 0 and 1, both cleared. Element 1 is the holder and
            ' elements 2 onward are dependents.
            ReDim vtRegBenef(0)
            ReDim vtRegBenef(1)

            ' This is the index of the dependent slot last used. 0 means no dependent slot exists
            ' yet for this holder.
            vrDepTitPldAssisMed = 0

            While Not dsethea.EOF

                If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                    VB6Methods.MsgBox6("Display 1 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                End If

                ' A row matching both the current holder and provider is collected. Any other row
                ' takes the Else branch, which writes the finished holder first.
                If dsethea.Fields("finBenefCPFTitular").Value = cpf_DeclAnt And
                        cgc_DeclAnt = dsethea.Fields("prsCGCCompleto").Value Then

                    ' The holder's own row adds its value to slot 1.
                    If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then

                        If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                            VB6Methods.MsgBox6("Display 2 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                        End If

                        ' Consolidando valor de titular usando Grupo Geral.
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(1).RelDepend = ""
                        vtRegBenef(1).Proc = 0

                    ElseIf Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then

                        If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                            VB6Methods.MsgBox6("Display 3 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                        End If

                        ' DateDiff6 with "yyyy" counts calendar-year boundaries. The next step
                        ' subtracts one when the birthday in DtFinal's year is still ahead,
                        ' comparing "yyyy/mm/dd" strings, which sort like dates. A birthday in
                        ' October and a DtFinal in December of the fourteenth year later give 14.
                        ' If DtFinal fell in June of that year, the result is 13.
                        iIdade = VB6VariantMethods.DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                        If VB6Methods.Format6(VB6VariantMethods.DateAdd6("yyyy", iIdade, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
                            iIdade = iIdade - 1
                        End If

                        ' A birth date after DtFinal gives a negative age, which is raised to 0 so
                        ' the dependent counts as under 16.
                        If iIdade < 0 Then iIdade = 0

                        ' Dependents under 16 get their own slot even without a CPF. Older
                        ' dependents get a slot only with a CPF, and otherwise their value goes to
                        ' the holder.
                        If iIdade < 16 Then

                            ' The first dependent takes slot 2. After that, slots 2 and up are
                            ' searched by CPF, birth date and dependent name: a match reuses the
                            ' slot, otherwise one is appended. With slots 2 = A and 3 = B, another
                            ' row for A adds to slot 2.
                            If vrDepTitPldAssisMed < 2 Then

                                vrDepTitPldAssisMed = 2
                                ReDim Preserve vtRegBenef(vrDepTitPldAssisMed)

                            Else 'vrDepTitPldAssisMed >= 2 Then

                                achou = False
                                For I = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)

                                    wCPFDep = "" & dsethea.Fields("finBenefCPF").Value
                                    wDataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                    nNomeDependente = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                    If wCPFDep = vtRegBenef(I).CPF And
                                       wDataNasc = vtRegBenef(I).DataNasc And
                                       nNomeDependente = vtRegBenef(I).Nome Then
                                        vrDepTitPldAssisMed = I
                                        achou = True
                                        Exit For
                                    End If

                                Next I

                                If Not achou Then
                                    vrDepTitPldAssisMed = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                    ReDim Preserve vtRegBenef(vrDepTitPldAssisMed)
                                End If

                            End If

                            ' Every field is overwritten on each visit except Valor, which
                            ' accumulates across the holder's rows. Proc starts at 0.
                            vtRegBenef(vrDepTitPldAssisMed).CPF = "" & dsethea.Fields("finBenefCPF").Value
                            vtRegBenef(vrDepTitPldAssisMed).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(vrDepTitPldAssisMed).Valor = vtRegBenef(vrDepTitPldAssisMed).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(vrDepTitPldAssisMed).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            vtRegBenef(vrDepTitPldAssisMed).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(vrDepTitPldAssisMed).Proc = 0

                            ' Consolidando valor de titular usando Grupo Geral.
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                        ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then

                            If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                                VB6Methods.MsgBox6("Display 4 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                            End If

                            If vrDepTitPldAssisMed < 2 Then

                                vrDepTitPldAssisMed = 2
                                ReDim Preserve vtRegBenef(vrDepTitPldAssisMed)

                            Else 'vrDepTitPldAssisMed >= 2 Then

                                achou = False
                                For I = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)

                                    wCPFDep = "" & dsethea.Fields("finBenefCPF").Value
                                    wDataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                    nNomeDependente = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)

                                    If wCPFDep = vtRegBenef(I).CPF And
                                       wDataNasc = vtRegBenef(I).DataNasc And
                                       nNomeDependente = vtRegBenef(I).Nome Then
                                        vrDepTitPldAssisMed = I
                                        achou = True
                                        Exit For
                                    End If

                                Next I

                                If Not achou Then
                                    vrDepTitPldAssisMed = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                    ReDim Preserve vtRegBenef(vrDepTitPldAssisMed)
                                End If

                            End If

                            vtRegBenef(vrDepTitPldAssisMed).CPF = "" & dsethea.Fields("finBenefCPF").Value
                            vtRegBenef(vrDepTitPldAssisMed).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(vrDepTitPldAssisMed).Valor = vtRegBenef(vrDepTitPldAssisMed).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(vrDepTitPldAssisMed).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            vtRegBenef(vrDepTitPldAssisMed).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            ' Proc is reset to 0 for the slot on every visit.
                            vtRegBenef(vrDepTitPldAssisMed).Proc = 0

                            ' Consolidando valor de titular usando Grupo Geral.
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                        Else

                            If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                                VB6Methods.MsgBox6("Display 5 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                            End If
                            ' Consolidando valor de titular usando Grupo Geral.
                            vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value ' Estando IsNull e vbNullString o dsethea.Fields("finBenefCPF").Value, siginifica que finBenefCPF=finBenefCPFTitular
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                        End If

                    ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then

                        If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                            VB6Methods.MsgBox6("Display 6 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                        End If

                        If vrDepTitPldAssisMed < 2 Then

                            vrDepTitPldAssisMed = 2
                            ReDim Preserve vtRegBenef(vrDepTitPldAssisMed)

                        Else 'vrDepTitPldAssisMed >= 2 Then

                            achou = False
                            For I = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                wCPFDep = "" & dsethea.Fields("finBenefCPF").Value
                                wDataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                nNomeDependente = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                If wCPFDep = vtRegBenef(I).CPF And
                                   wDataNasc = vtRegBenef(I).DataNasc And
                                   nNomeDependente = vtRegBenef(I).Nome Then
                                    vrDepTitPldAssisMed = I
                                    achou = True
                                    Exit For
                                End If
                            Next I
                            If Not achou Then
                                vrDepTitPldAssisMed = VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(vrDepTitPldAssisMed)
                            End If
                        End If

                        vtRegBenef(vrDepTitPldAssisMed).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(vrDepTitPldAssisMed).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(vrDepTitPldAssisMed).Valor = vtRegBenef(vrDepTitPldAssisMed).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(vrDepTitPldAssisMed).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(vrDepTitPldAssisMed).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(vrDepTitPldAssisMed).Proc = 0

                        ' Consolidando valor de titular usando Grupo Geral.
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                    Else

                        If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                            VB6Methods.MsgBox6("Display 7 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                        End If
                        ' Consolidando valor de titular usando Grupo Geral.
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)

                    End If

                Else

                    If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                        VB6Methods.MsgBox6("Display 8 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    'Chama o Beneficiário Quebrado
                    P = fGeraRegBenefAssMed()
                    If P = -1 Then
                        CR_sResetProgresso()
                        GoTo L21
                    End If

                    cpf_DeclAnt = dsethea.Fields("finBenefCPFTitular").Value

                    If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                        VB6Methods.MsgBox6("Display 9 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                    End If

                    ' A new provider also needs a new operator record before its holders.
                    ' cgc_DeclAnt is updated only after that record is written.
                    If dsethea.Fields("prsCGCCompleto").Value <> cgc_DeclAnt Then

                        If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                            VB6Methods.MsgBox6("Display 10 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                        End If

                        If (CDbl(txNRegistros.Text) > 0 And vr_M >= CDbl(txNRegistros.Text)) Then
                            VB6Methods.MsgBox6("Display 11 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & cpf_DeclAnt & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & cgc_DeclAnt, MsgBoxStyle.Critical, "Monitoramento")
                        End If

                        P = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                        If P = -1 Then
                            CR_sResetProgresso()
                            GoTo L21
                        End If

                        cgc_DeclAnt = dsethea.Fields("prsCGCCompleto").Value

                    End If

                    ReDim vtRegBenef(0)
                    ReDim vtRegBenef(1)

                    vrDepTitPldAssisMed = 0

                    ' The row is not advanced here. The next pass reads the same row again, now
                    ' under the new holder, and collects it. vr_M is also not advanced for the
                    ' break pass.
                    Continue While

                End If

                vr_M = vr_M + 1

                iCodRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 6/6 Reg.: " & vr_M, vr_M * vrincrem)

                dsethea.MoveNext() 'próximo

            End While

            'Gerando Rodapé do Ultimo Segurado da Empresa
            P = fGeraRegBenefAssMed()
            If P = -1 Then
                CR_sResetProgresso()
                GoTo L21
            End If

        End If
L17:
        ' Global mode returns to L3 for the next code in sListaEmp. Single-company mode falls
        ' through to the end record.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            GoTo L3
        End If
L18:
        ' L18 is reached when the company list runs out or after the single company. One end
        ' record closes the current part.
        P = fGeraRegFimDirf()
        If P = -1 Then
            CR_sResetProgresso()
            GoTo L21
        End If
' L19 is also where a cancelled diskette change lands. It skips the end record but still prints
' the report.
L19:
        CR_sResetProgresso()
        Me.Refresh()
        CR_s77SetRPreviewDim(Report1, "DIRF")

        'Verifica se existem ocorrências p/ imprimir
        If lgOcorr = 1 Then

            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)

            If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                ' In global mode the report is unfiltered. Otherwise it is limited to this
                ' company's occurrences.
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If

            ' Single quotes in the company name are doubled so the formula string stays valid,
            ' turning "A'B" into "A''B".
            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)

            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)

            ' A false result from Action(1) means printing failed, and the report's error code and
            ' message are shown.
            If Not Report1.Action(1) Then
                iCodRet = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If
L21:
        ' L21 is the common exit, also reached by falling through from L19. A file still marked
        ' open is closed here.
        CR_sResetProgresso()
        Me.Refresh()
        If errf = -1 Then VB6FileMethods.FileClose6(ArqMagto)
        MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub
L23:
        ' Error 32755 is the one the dialog raises on Cancel, since CancelError is set. The run
        ' ends at once, without the L21 cleanup.
        If Err.Number = 32755 Then
            MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        ' Once later parts exist, drive or path errors end the run. On the first file the handler
        ' resumes at L2 instead, so another path can be chosen.
        If iNroArq > 1 Then
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo L21
            ElseIf Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo L21
            End If
        Else
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                Resume L2
            ElseIf Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                Resume L2
            End If
        End If

        ' Any other error goes to CR_TrataErros with the stage marker. A result of 4 retries the
        ' failing statement, 5 continues after it, and anything else ends at L21.
        iCodRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF Ln.: " & w_cod_erro)

        Select Case iCodRet
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        Resume L21

        Resume

L26:
        ' L26 is entered only by GoTo, after a return point has been pushed. The finished part is
        ' closed and errf cleared, so a cancel below leaves nothing for L21 to close.
        If errf = -1 Then VB6FileMethods.FileClose6(ArqMagto)
        errf = 0

        ' For diskette output the user must insert a new disk. On Cancel, Tam_Folha becomes -1 and
        ' no file is opened, and L27 returns to the caller, which sees -1 and ends the run.
        If opMgDest(2).Value = True Then
            iCodRet = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
            If iCodRet = MsgBoxResult.Cancel Then
                Tam_Folha = -1 'Indica que foi cancelada
                GoTo L27
            End If
            Tam_Folha = 0
        Else
            Tam_Folha = 0
        End If

        ' iNroArq also tells the error handler whether later parts already exist.
        iNroArq = iNroArq + 1
        If opMgDest(1).Value = True Or opTpProc(1).Value = True Then
            ' Parts end in a three-digit number: DIRF.TXT.001 becomes DIRF.TXT.002 when iNroArq is
            ' 2. On diskette the name is kept, and the same path is opened on the new disk.
            wArquivo = Mid(wArquivo, 1, VB6Methods.Len6(wArquivo) - 3)
            wArquivo = wArquivo & VB6Methods.Format6(iNroArq, "000", 0, 0)
        End If
        ' Later parts are opened with record length 730, whereas the first part used 1000.
        ' vrRegDisq starts again at 0 so the next split counts from the beginning.
        ArqMagto = VB6FileMethods.FreeFile6(0)
        VB6FileMethods.FileOpen6(ArqMagto, wArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)

        errf = -1
        vrRegDisq = 0
L27:
        ' pilhaRetorno holds where to go back to: 1 goes to L9, 2 goes to L14. An empty stack means L26
        ' was reached without a return point, and that is raised as an error.
        If pilhaRetorno.Count = 0 Then Err.Raise(3)
        ' Popping sends control back to the label that matches the pushed value.
        Select Case pilhaRetorno.Pop()
            Case 1 : GoTo L9
            Case 2 : GoTo L14
        End Select
    End Sub

End Class
