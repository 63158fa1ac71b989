' Validates the DIRF generation form, asks for an output path and writes the DIRF text file for
' one company or, in global mode, for each company in a comma-separated restriction list. For each
' company it calls the Exclui methods of oDrfOcor and oDrf, then runs four reading phases:
' individual payroll, legal-entity payroll, individual external beneficiaries and legal-entity
' external beneficiaries. Each phase sums grouped subgroup values into the month-by-column matrix
' vtDirf and passes them to fGrvDirfCol or fGrvDirfExt. The stored rows are then read back through
' oDrf to write header, retention-code, payee and closing records, and optionally health-plan
' records. Module fields such as vtDirf, vtDirfGlo, vrRegDisq and lgOcorr are shared with those
' helpers.
Imports VBLibrary
Imports VBLibrary.VBRUN

Partial Class f76Dirf2013ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Control moves by labels rather than nested blocks. Numeric labels mark stages for Erl, named
    ''' labels mark phases, and any helper returning -1 jumps to Rotina_Erro, so the progress bar,
    ''' mouse pointer and output file are restored in one place. The phases run in a fixed order per
    ''' company and jump ahead when a count query finds no rows. For example, a company with no
    ''' legal-entity payees goes from phase one straight to the external beneficiaries.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click
        'Gera arquivo da DIRF
        Dim vtRegContr As New Stack(Of Integer)
        Dim dirfTxt As String = ""
        ' Sucesso records whether the output file is open. It starts at zero, is set to True only
        ' after FileOpen6, and both Rotina_Erro and the error handler close the file only when it
        ' is True. auxNumDisq is passed to TrocaDisq, and -1 afterwards stops generation. iCont
        ' starts at 1 for the first file, and the error handler treats drive and path errors
        ' differently once it is above 1.
        Dim Sucesso As Short, auxNumDisq As Short, iCont As Short, nErr As Short, ind As Short
        Dim NumReg As Integer
        Dim pctReg As Single
        Dim Retorno As Short, coluna As Short
        Dim DepIR As Double
        Dim tp2 As Short
        Dim dirfTxtDesc As String = ""
        Dim DepINSS As Double
        Dim mes As Short, cont_reg As Short
        Dim Contador As Integer
        Dim cpftit As String = ""
        Dim linha As String = ""
        Dim dirfVal As Double
        Dim prest_ant As String = "", cpftit_ant As String = ""
        Dim qtdeDep As Short, Idade As Short
        Dim cpftit_dep As String = ""
        Dim dtnasc_dep As Object = Nothing
        Dim Achou As Boolean
        Dim nomeDepend As String = ""
        Dim msgAlertaCarregada As String = ""

        ' Every runtime error, including a cancelled Save As dialog, lands in ErrorHandler, which
        ' can resume at label 2, retry, skip or end the run.
        On Error GoTo ErrorHandler

        ' Val reads leading digits and gives 0 for text without them, so an empty or non-numeric
        ' year is caught by the lower bound: "2009" and "abc" both fail, while "2013" passes. Each
        ' failed check shows its message, selects the tab holding the field and returns before
        ' anything is written.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            nErr = oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If
        ' With opGrupo(1) a group denomination must be filled in, and vrCodGrupo keeps the value
        ' it already holds. With opGrupo(0) the group is fixed at 7 just below. vrCodGrupo then
        ' selects the GRUPAMENTO_RUBRICA rows in every detail query and the subgroup name lookups.
        If opGrupo(1).Value = True Then
            If Trim(txDenomGrupo.Text) = "" Then
                nErr = oErr.CR_Msg(24, vbInformation, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If
        If opGrupo(0).Value Then
            vrCodGrupo = 7
        End If
        If Trim(txNomeResp.Text) = "" Then
            nErr = oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 3
            txNomeResp.SetFocus()
            Exit Sub
        End If
        'Validação do CPF do respons. pela declaração.
        cpftit = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        If VB6Methods.Len6(cpftit) = 11 Then
            If Not oLib.CR_fCalcDgCPF(cpftit) Then
                If oErr.CR_Msg(276, 36 + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 3
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 36 + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                SSTab1.Tab = 3
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If
        ' The telephone must be two numeric parts joined by a hyphen. The text before the first
        ' hyphen goes to dddTelefResp and the rest to nroTelefResp, so "11-33334444" gives 11 and
        ' 33334444. "1133334444" has no hyphen and is rejected.
        ind = InStr(txTel.Text, "-")
        If ind = 0 Then
            nErr = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        If Not VB6Methods.IsNumeric6(Mid(txTel.Text, 1, ind - 1)) Then
            nErr = oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        Else
            ' Mid is given the whole text length as its count; it simply returns what is left
            ' after the hyphen, so the count does not need to be exact.
            If Not VB6Methods.IsNumeric6(Mid(txTel.Text, ind + 1, VB6Methods.Len6(txTel.Text))) Then
                nErr = oErr.CR_Msg(374, 16, "DIRF")
                SSTab1.Tab = 3
                txTel.SetFocus()
                Exit Sub
            Else
                dddTelefResp = Mid(txTel.Text, 1, ind - 1)
                nroTelefResp = Mid(txTel.Text, ind + 1, VB6Methods.Len6(txTel.Text))
            End If
        End If
        ' The extension is optional. When present it must be numeric after trimming, but it is not
        ' stored by this method.
        If Trim(txRamalResp.Text) <> "" Then
            If Not VB6Methods.IsNumeric6(Trim(txRamalResp.Text)) Then
                nErr = oErr.CR_Msg(24, vbInformation, "Crítica")
                SSTab1.Tab = 3
                txRamalResp.SetFocus()
                Exit Sub
            End If
        End If
        ' The fax is optional: an empty field clears nrofaxResp. Otherwise it follows the
        ' telephone's hyphen rule, and both parts are checked, but only the part after the hyphen
        ' is kept.
        If Trim(txFax.Text) = "" Then
            nrofaxResp = ""
        Else
            ind = InStr(txFax.Text, "-")
            If ind = 0 Then
                nErr = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not VB6Methods.IsNumeric6(Mid(txFax.Text, 1, ind - 1)) Then
                nErr = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            Else
                If Not VB6Methods.IsNumeric6(Mid(txFax.Text, ind + 1, VB6Methods.Len6(txFax.Text))) Then
                    nErr = oErr.CR_Msg(375, 16, "RAIS")
                    SSTab1.Tab = 3
                    txFax.SetFocus()
                    Exit Sub
                Else
                    nrofaxResp = Mid(txFax.Text, ind + 1, VB6Methods.Len6(txFax.Text))
                End If
            End If
        End If
        ' An event date is demanded only when the first declaration-situation option is not
        ' selected; IsDate6 is applied to the field's formatted text.
        If Not opSitDecl(0).Value Then
            If Not VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                nErr = oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The CPF on the fourth tab goes through the same 11-character check and Yes/No
        ' confirmation as the responsible person's CPF; cpftit is only reused as a scratch value.
        cpftit = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If VB6Methods.Len6(cpftit) = 11 Then
            If Not oLib.CR_fCalcDgCPF(cpftit) Then
                If oErr.CR_Msg(276, 36 + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 4
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 36 + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                SSTab1.Tab = 4
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

        ' Both amount fields only need to be numeric at this point; their values are not read in
        ' this method.
        If Not VB6Methods.IsNumeric6(txVal.Text) Then
            nErr = oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If
        If Not VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            nErr = oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If

1:          If chkTratamAbono.Value = CheckBoxConstants.vbChecked Then
            ' With abono treatment checked, the user must confirm before generation. Answering No
            ' returns to the second tab, and no file is created or opened.
            msgAlertaCarregada = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            msgAlertaCarregada = msgAlertaCarregada & " limites e exigências estabelecidos para declaração na DIRF."
            msgAlertaCarregada = msgAlertaCarregada & " Você confirma a escolha?"
            If VB6Methods.MsgBox6(msgAlertaCarregada, MsgBoxStyle.YesNo, "Abono Pecuniário") <> vbYes Then
                SSTab1.Tab = 1
                Exit Sub
            End If
        End If

        SSTab1.Tab = 0
        ' The name of subgroup 508 is looked up only to prove the subgroup exists, and an empty
        ' name stops generation. Subgroup 108's name is kept in sExSG108. When it is empty, the
        ' DepINSS fallback from the header's dependant count is not applied.
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)
        If Trim(sDenomOutrRend) = "" Then
            VB6Methods.MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", MsgBoxStyle.Critical, "Geração DIRF")
            Exit Sub
        End If
        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)
        ' In global mode the company list comes from the user's restriction string and gets a
        ' trailing comma, so the parser at Proxima_Empresa finds a terminator after every code. A
        ' list such as "001,002" becomes "001,002," and yields 001 and then 002 before InStr
        ' returns 0.
        If chkGlobal.Value = CheckBoxConstants.vbChecked Then
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.CR_EMP)
            sListaEmp += ","
        End If

2:          Sucesso = 0
        ' Label 2 just above is where the error handler resumes after a drive or path error, so
        ' the dialog is shown again. Sucesso is reset first because no file is open at that point.
        ' CancelError makes a cancelled dialog raise error 32755, and Action 2 shows the Save As
        ' dialog.
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = ""
        oCmDialog.CancelError = True
        oCmDialog.Action = 2
        VB6Methods.DoEvents6()
        Me.Refresh()

        dirfTxt = oCmDialog.FileName
        ' Only the first character of the chosen path is tested. With the first or second
        ' destination option the path must not start with A or B; with the third it must.
        ' Otherwise a message is shown and nothing is written.
        dirfTxtDesc = Strings.Left(dirfTxt, 1)

        If opMgDest(0).Value = True Or opMgDest(1).Value = True Then
            If dirfTxtDesc = "A" Or dirfTxtDesc = "B" Then
                nErr = oErr.CR_Msg(279, vbInformation, "Crítica")
                Exit Sub
            End If
        End If
        If opMgDest(2).Value = True Then
            If dirfTxtDesc <> "A" And dirfTxtDesc <> "B" Then
                nErr = oErr.CR_Msg(279, vbInformation, "Crítica")
                Exit Sub
            End If
        End If

3:          If dirfTxt = "" Then Exit Sub

        ' An empty file name has already returned at label 3. With the second destination option
        ' or the second processing type, the name gets a .001 suffix, so DIRF.TXT becomes
        ' DIRF.TXT.001. iCont = 1 marks this as the first file.
        If opMgDest(1).Value = True Or opTpProc(1).Value = True Then
            dirfTxt = dirfTxt & ".001"
        End If

        iCont = 1

        ' The file number comes from FreeFile6, and the file is opened for Output, which replaces
        ' any existing file of that name. Sucesso becomes True only after the open succeeds, so a
        ' failing open leaves nothing for the cleanup to close.
        ArqMagto = VB6FileMethods.FreeFile6(0)
        VB6FileMethods.FileOpen6(ArqMagto, dirfTxt, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 1000)

        Sucesso = True
        MousePointer = MousePointerConstants.vbHourglass
4:          Retorno = fCargaDedDep()
        ' fCargaDedDep runs once, before any company is read. A -1 result goes to Rotina_Erro,
        ' which closes the file already opened.
        If Retorno = -1 Then GoTo Rotina_Erro
5:          If chkProcUnif.Value = CheckBoxConstants.vbChecked Then
            ' In unified mode fMontaProcUnif also runs once. The unified WHERE clauses below read
            ' tbEmpUnif from index 1 to its upper bound.
            Retorno = fMontaProcUnif()
            If Retorno = -1 Then GoTo Rotina_Erro
        End If

6:          If chkGlobal.Value = CheckBoxConstants.vbChecked Then
            ' In global mode both stores are emptied once for all companies, so every company's
            ' rows stay in them until the run ends. In single mode only the current company's rows
            ' are removed, at label 10, just before they are rebuilt.
            With oDrfOcor
                .ExcluiGeral()
            End With
            With oDrf
                .ExcluiGeral()
            End With
        End If
        ' These counters are set once per run. In single mode the file and sequence counters are
        ' cleared again before output at Err_ProxEmp. In global mode they carry on from one
        ' company to the next, so numbering continues within the same file.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        auxNumDisq = 0
        vrNrSeq = 0
7:
' Each global pass moves iIndEmp past the last comma and reads up to the next one. With "001,002,"
' the first pass reads from position 1 to the comma at 4, giving 001, and the second from 5 to 8,
' giving 002. The third starts at 9, finds no comma and jumps to Gera_Arquivo. In single mode
' there is one pass, with the session's company.
Proxima_Empresa:
        If chkGlobal.Value = CheckBoxConstants.vbChecked Then
            iIndEmp = iIndEmp + 1
            ind = InStr(iIndEmp, sListaEmp, ",")
            If ind = 0 Then GoTo Gera_Arquivo
            sCodEmp = Mid(sListaEmp, iIndEmp, ind - iIndEmp)
            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = ind
        Else
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = HSIS.CodEmpresa
        End If
8:          nErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        ' The company and branch lookups run for the current sCodEmp before any payroll row is
        ' read. A -1 from either resets the progress dialog and ends the run.
        Retorno = fPesqPrDirfEmp()
        If Retorno = -1 Then
            Call CR_sResetProgresso()
            GoTo Rotina_Erro
        End If
9:          Retorno = fPesqPrDirfFil()
        If Retorno = -1 Then
            Call CR_sResetProgresso()
            GoTo Rotina_Erro
        End If
10:         If chkGlobal.Value = CheckBoxConstants.vbUnchecked Then
            ' In single mode lgOcorr is cleared together with the company's occurrence rows. At
            ' Sai_Lim_Cor the occurrence report is printed only when it equals 1.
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
11:         Sql = " FROM " & _
              "FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA, " & _
              "MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, " & _
              "PESSOA_FUNC"
        ' Phase one reads payroll headers of individuals (tppTipoFisJur = 1) with a retention
        ' code, paid between dtInicio and DtFinal, for people whose contract started by DtFinal.
        ' Only the FROM/WHERE tail is built, so the count and data queries share one filter.
        ' Company codes have single quotes doubled. In unified mode the company test becomes an OR
        ' list over tbEmpUnif, wrapped in parentheses so the following ANDs apply to all of it.
        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & _
                  " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For ind = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If ind = 1 Then
                    Sql = Sql & _
                  " WHERE (fihCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                Else
                    Sql = Sql & _
                  " OR fihCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                End If
            Next ind
            Sql = Sql & ")"
        End If
        Sql = Sql & _
              " AND fihTipoPessoa = tppCodTipoPessoa" & _
              " AND fihTipoFolhaSecund = tflCodFolha" & _
              " AND tflCodEmpresa = '" & Replace(P_EmpTpFolha, "'", "''") & "'" & _
              " AND tppCodRetencao is Not Null" & _
              " AND fihCodPessoa = mteCodPessoa" & _
              " AND fihCodPessoa = pfiCodPessoa" & _
              " AND fihCodPessoa = pesCodPessoa" & _
              " AND fihCodPessoa = pfuCodPessoa" & _
              " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse) & _
              " AND tppTipoFisJur = 1" & _
              " AND fihDataPagto BETWEEN " & _
              oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & _
              oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        ' For one custom installation a fixed set of secondary payroll types is left out; the same
        ' exclusion is repeated in the legal-entity and health-plan queries.
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If
        NumReg = 0

        ' The count is read through a "0" prefix: a value of 250 becomes "0250", which converts to
        ' 250, and an empty value gives 0.
        linha = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(linha, , 0)
12:         If Not dsethea.EOF Then
            NumReg = 0 & dsethea.Fields("c").Value
        End If
        ' With no rows the phase is skipped. This also keeps pctReg from dividing by zero and
        ' keeps the first-row reads below from running on an empty recordset.
        If NumReg = 0 Then GoTo Gera_Arquivo_Unica_Fonte_Pagto
13:         pctReg = 100 / NumReg
        ' pctReg, computed just above, is the percentage each row adds to the progress bar. With
        ' 400 rows it is 0.25, so after 200 rows CShort(200 * 0.25) shows 50.
        Contador = 0

        ' Sorting by company, retention code, CPF, person and payment date keeps every header of
        ' one payee under one retention code together, in payment order.
        linha = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*," &
                " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*," &
                " PESSOA_FISICA.pfiCPFNumeroDigito" & _
            Sql & _
            " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito," & _
            " fihCodPessoa, fihDataPagto ASC"
        dsethea = HSIS.BDConexao.Execute(linha, , 0)
14:         nErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
15:         If opRegRec(0).Value = True Then
            ' filialAtu is the header's own branch with the first registration option, and
            ' otherwise the value vtRegRec holds for that branch number.
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If
16:         filialAnt = filialAtu
        ' The Ant values and identifAtu are seeded from the first sorted row and are not changed
        ' again in this method, so any comparison between successive payees is left to the helpers
        ' called in the loop. A null or blank CPF is stored as an empty string.
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
        '{Regra
        '  Na Geração da DIRF 2012, preencher automaticamente com as informações
        'referente ao CPF, quando este estiver vazio no cadastro do colaborador/beneficiário.}
        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then identifAnt = "" Else identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
        identifAtu = identifAnt
        '{Fim-Regra
        'Zera Vetor Global
        For ind = 1 To 14
            For coluna = 1 To 40
                vtDirfGlo(ind, coluna) = 0
            Next coluna
        Next ind
        'Zera Outros Vetores Útilizados
        For ind = 1 To 12
            vtDedINSS(1, ind) = 0
            vtDedINSS(2, ind) = 0
        Next ind
        ' vtDirfGlo (14 by 40), vtDedINSS, these totals and the month trackers are reset once per
        ' phase, so nothing carries over from the previous company. vtDirf is cleared separately
        ' for each header.
        DedTotINSS = 0
        DedParcINSS = 0
        RendSal = 0
        RendFer = 0
        RendPL = 0

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
17:         Do While Not dsethea.EOF
            'LGPD - não gera o layout quando o CPF estiver em branco.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                ' A row without CPF is recorded through fGravaOccor(1) and skipped. The jump still
                ' goes to Proximo, so Contador advances and the progress bar reaches 100 even when
                ' rows are skipped.
                Retorno = fGravaOccor(1)
                If Retorno = -1 Then
                    Call CR_sResetProgresso()
                    GoTo Rotina_Erro
                Else
                    GoTo Proximo            'não pode prosseguir
                End If
            End If
18:             If opSitEst(3).Value = True Then
                ' With the fourth branch-situation option selected, headers of branches marked "N"
                ' in vtSitEst are skipped the same way, still counting toward progress.
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo Proximo
                End If
            End If
19:             Sql = "SELECT grrCodSubGrupo,"
            ' The detail query sums, per subgroup, each rubric value times the group's multiplier
            ' and divided by its divisor, for group vrCodGrupo and the header's exact key: person,
            ' competence, payroll type, secondary type, validity start and characteristic. A
            ' rubric of 300.00 with multiplier 1 and divisor 3 adds 100.00. Database class 4 casts
            ' the value to double first.
            If HSIS.BDClasse = 4 Then
                Sql += " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql += " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql += " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE" & _
                  " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "' AND grrCodGrupo=" & CStr(vrCodGrupo) & _
                  " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value & _
                  " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value & _
                  " AND finTipoFolha = '" & Replace("" & dsethea.Fields("fihTipoFolha").Value, "'", "''") & "'" & _
                  " AND finTipoFolhaSecund = '" & Replace("" & dsethea.Fields("fihTipoFolhaSecund").Value, "'", "''") & "'" & _
                  " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse) & _
                  " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value & _
                  " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & _
                  " GROUP BY grrCodSubGrupo" & _
                  " ORDER BY grrCodSubGrupo ASC"
            dsetdet = HSIS.BDConexao.Execute(Sql, , 0)
            For ind = 1 To 13
                For coluna = 1 To 40
                    vtDirf(ind, coluna) = 0
                Next coluna
            Next ind
            DepIR = 0
            DepINSS = 0
            DedTotINSS = 0
            DedParcINSS = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0
20:             Do While Not dsetdet.EOF
                ' Subgroups 101 to 106 and 108 feed scalar totals; 104, 105 and 106 are floored at
                ' zero, and 106 counts only for reference years before 2013. Any other code splits
                ' into a type digit and a two-digit column. Code 215 goes to vtDirf(payment month,
                ' 15), 305 to row 13 column 5 whatever the month, 402 to column 32, and 503 to
                ' column 23. Other type digits are dropped.
                dirfVal = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then    'Imposto Retido
                    DepIR = dirfVal
                Else
                    If dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                        DedTotINSS = dirfVal
                    Else
                        If dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                            DedParcINSS = dirfVal
                        Else
                            If dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                                RendSal = IIf(dirfVal > 0, dirfVal, 0)
                            Else
                                If dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                                    RendFer = IIf(dirfVal > 0, dirfVal, 0)
                                Else
                                    If dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                                        If Val(txeAnoRef.Text) < 2013 Then
                                            RendPL = IIf(dirfVal > 0, dirfVal, 0)
                                        Else
                                            RendPL = 0
                                        End If
                                    Else
                                        If dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                                            DepINSS = dirfVal
                                        Else
                                            ' ind is set here only for subgroups routed into
                                            ' vtDirf. The clearing loop above leaves it at 14,
                                            ' which is why the month is computed again after this
                                            ' loop before vtDirf is indexed.
                                            ind = Month(CDate(dsethea.Fields("fihDataPagto").Value))
                                            coluna = CShort(Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                                            tp2 = CShort(Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                                            If tp2 = 2 Then ' Proventos
                                                vtDirf(ind, coluna) = dirfVal
                                            Else
                                                If tp2 = 3 Then ' Apurações
                                                    vtDirf(13, coluna) = dirfVal
                                                Else
                                                    If tp2 = 4 Then ' Previdenciários
                                                        vtDirf(ind, coluna + 30) = dirfVal
                                                    Else
                                                        If tp2 = 5 Then ' Previd. Privadas
                                                            vtDirf(ind, coluna + 20) = dirfVal
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
21:                 dsetdet.MoveNext()
            Loop
22:             ind = Month(CDate(dsethea.Fields("fihDataPagto").Value))
23:             If dsethea.Fields("tflTipoFolha").Value = 4 Then   '13o Salário
                ' For this payroll type, columns 1, 2, 3, 5, 6 and 7 of the payment month are
                ' added into row 13 and then cleared, and the three salary totals are zeroed. For
                ' example, 5000.00 in column 1 of month 12 is added to row 13 column 1, and month
                ' 12 is left at 0. Column 4 is not moved; it is filled from DepIR below.
                vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(ind, 1)
                vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(ind, 2)
                vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(ind, 3)
                vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(ind, 5)
                vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(ind, 6)
                vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(ind, 7)
                vtDirf(ind, 1) = 0
                vtDirf(ind, 2) = 0
                vtDirf(ind, 3) = 0
                vtDirf(ind, 5) = 0
                vtDirf(ind, 6) = 0
                vtDirf(ind, 7) = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
            End If
24:             If DepIR = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                ' With no subgroup 101 value and dependants on the header, DepIR becomes the
                ' dependant count times the month's entry in vtDedDep. Example: 2 dependants
                ' at 100.00 give 200.00.
                DepIR = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(CDate(dsethea.Fields("fihDataPagto").Value)))
            End If
            ' DepINSS is filled the same way, but only when subgroup 108 exists.
            If DepINSS = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                DepINSS = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(CDate(dsethea.Fields("fihDataPagto").Value)))
            End If
25:             If vtDirf(ind, 1) > 0 Then
                ' Deductions are attached only where there is income. Column 1, fed by subgroup
                ' 201, gets DepIR in column 4, and column 31, fed by subgroup 401, gets DepINSS in
                ' column 34. With DepIR at 200.00 and column 1 of month 3 at 3000.00, column 4
                ' becomes 200.00; with column 1 at 0 it stays 0.
                vtDirf(ind, 4) = DepIR
            End If
            If vtDirf(13, 1) > 0 Then
                vtDirf(13, 4) = DepIR
            End If
            If vtDirf(ind, 31) > 0 Then
                vtDirf(ind, 34) = DepINSS
            End If
26:             Retorno = fGrvDirfCol(0, 1)
            If Retorno = -1 Then
                Call CR_sResetProgresso()
                GoTo Rotina_Erro
            End If
Proximo:
            Contador = Contador + 1
            nErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/6", CShort(Contador * pctReg))
27:             dsethea.MoveNext()
        Loop
        ' Each header was passed to fGrvDirfCol with 0 as first argument and 1 as the phase-one
        ' kind. After the last header a single call with 1 follows, before the next phase resets
        ' vtDirfGlo.
        Retorno = fGrvDirfCol(1, 1)
        If Retorno = -1 Then
            Call CR_sResetProgresso()
            GoTo Rotina_Erro
        End If

' Phase two repeats phase one for legal entities (tppTipoFisJur = 2), identified by
' pjuCGCCompleto. TIPOFOLHA is not joined, so there is no payroll-type company filter, no move of
' columns into row 13 and no derived dependant deductions.
Gera_Arquivo_Unica_Fonte_Pagto:
        Sql = " FROM " & _
              "FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC, " & _
              "MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & _
                  " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For ind = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If ind = 1 Then
                    Sql = Sql & _
                  " WHERE (fihCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                Else
                    Sql = Sql & _
                  " OR fihCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                End If
            Next ind
            Sql = Sql & ")"
        End If
        Sql = Sql & _
              " AND fihTipoPessoa = tppCodTipoPessoa" & _
              " AND tppCodRetencao is Not Null" & _
              " AND fihCodPessoa = mteCodPessoa" & _
              " AND fihCodPessoa = pjuCodPessoa" & _
              " AND fihCodPessoa = pesCodPessoa" & _
              " AND fihCodPessoa = pfuCodPessoa" & _
              " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse) & _
              " AND tppTipoFisJur = 2" & _
              " AND fihDataPagto BETWEEN " & _
                 oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & _
                 oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If
        NumReg = 0

        linha = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(linha, , 0)
        If Not dsethea.EOF Then
            NumReg = 0 & dsethea.Fields("c").Value
        End If
        If NumReg = 0 Then GoTo Gera_Pagto_Autonomo_Unica_Fonte
        pctReg = 100 / NumReg
        Contador = 0
        linha = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*," & _
                " TIPO_PESSOA.*, MATRICULA_EXTERNA.*," & _
                " PESSOA_JURIDICA.pjuCGCCompleto" & _
            Sql & _
            " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto," & _
            " fihCodPessoa, fihDataPagto ASC"
        dsethea = HSIS.BDConexao.Execute(linha, , 0)
        nErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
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
        '{Regra
        '  Na Geração da DIRF 2012, preencher automaticamente com as informações
        'referente ao CPF, quando este estiver vazio no cadastro do colaborador/beneficiário.}
        If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then identifAnt = "" Else identifAnt = dsethea.Fields("pjuCGCCompleto").Value
        identifAtu = identifAnt
        '{Fim-Regra
        'Zera Vetor Global
        For ind = 1 To 14
            For coluna = 1 To 40
                vtDirfGlo(ind, coluna) = 0
            Next coluna
        Next ind
        'Zera Outros Vetores Útilizados
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
        ' Rows without a CNPJ are recorded with the same fGravaOccor(1) call as in phase one and
        ' skipped, still counting toward progress.
        Do While Not dsethea.EOF
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                Retorno = fGravaOccor(1)
                If Retorno = -1 Then
                    Call CR_sResetProgresso()
                    GoTo Rotina_Erro
                Else
                    GoTo Proximo_Autonomo_Unica_Fonte
                End If
            End If
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo Proximo_Autonomo_Unica_Fonte
                End If
            End If
            Sql = "SELECT grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql += " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql += " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            Sql += " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE" & _
                  " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "' AND grrCodGrupo=" & CStr(vrCodGrupo) & _
                  " AND finCodPessoa = " & dsethea.Fields("fihCodPessoa").Value & _
                  " AND finDataCompet = " & dsethea.Fields("fihDataCompet").Value & _
                  " AND finTipoFolha = '" & Replace("" & dsethea.Fields("fihTipoFolha").Value, "'", "''") & "'" & _
                  " AND finTipoFolhaSecund = '" & Replace("" & dsethea.Fields("fihTipoFolhaSecund").Value, "'", "''") & "'" & _
                  " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea.Fields("fihDtInicVigencia").Value, HSIS.BDClasse) & _
                  " AND finCaracFolha = " & dsethea.Fields("fihCaracFolha").Value & _
                  " AND finCodigoRubrica = grrCodigoRubrica"
            Sql = Sql & _
                  " GROUP BY grrCodSubGrupo" & _
                  " ORDER BY grrCodSubGrupo ASC"
            dsetdet = HSIS.BDConexao.Execute(Sql, , 0)
            For ind = 1 To 13
                For coluna = 1 To 40
                    vtDirf(ind, coluna) = 0
                Next coluna
            Next ind
            ' For legal entities only type 2 columns 1 and 3 are kept, plus the type 4 and type 5
            ' columns. Scalar subgroups such as 101, and every type 3 value, are ignored. For
            ' example 201 fills column 1, 202 is dropped and 403 fills column 33.
            Do While Not dsetdet.EOF
                dirfVal = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                ind = Month(CDate(dsethea.Fields("fihDataPagto").Value))
                coluna = CShort(Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                tp2 = CShort(Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                If tp2 = 2 Then ' Proventos
                    If coluna = 1 Then ' PLR
                        vtDirf(ind, coluna) = dirfVal
                    ElseIf coluna = 3 Then ' P.L.R. referente ao ano anterior ao do curso
                        vtDirf(ind, coluna) = dirfVal
                    End If
                Else
                    If tp2 = 4 Then ' Previdenciários
                        vtDirf(ind, coluna + 30) = dirfVal
                    Else
                        If tp2 = 5 Then ' Previd. Privadas
                            vtDirf(ind, coluna + 20) = dirfVal
                        End If
                    End If
                End If
                dsetdet.MoveNext()
            Loop
            ' fGrvDirfCol gets 2 as its second argument for legal entities, both per header and in
            ' the closing call with 1 after the loop.
            Retorno = fGrvDirfCol(0, 2)
            If Retorno = -1 Then
                Call CR_sResetProgresso()
                GoTo Rotina_Erro
            End If
Proximo_Autonomo_Unica_Fonte:
            Contador = Contador + 1
            nErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/6", CShort(Contador * pctReg))
            dsethea.MoveNext()
        Loop
        Retorno = fGrvDirfCol(1, 2)
        If Retorno = -1 Then
            Call CR_sResetProgresso()
            GoTo Rotina_Erro
        End If
' Phase three reads external individual beneficiaries (behTipoPessoa = 1) by reference year rather
' than by payment date range. They have no external registration number, so matrExtAnt takes the
' beneficiary code.
Gera_Pagto_Autonomo_Unica_Fonte:
        Sql = " FROM " & _
              "BENEF_EXT_HEADER"
        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & _
                  " WHERE behCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For ind = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If ind = 1 Then
                    Sql = Sql & _
                  " WHERE (behCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                Else
                    Sql = Sql & _
                  " OR behCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                End If
            Next ind
            Sql = Sql & ")"
        End If
        Sql = Sql & _
              " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) & _
              " AND behTipoPessoa = 1"
        NumReg = 0
        linha = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(linha, , 0)
        If Not dsethea.EOF Then
            NumReg = 0 & dsethea.Fields("c").Value
        End If
        If NumReg = 0 Then GoTo proxemp
        pctReg = 100 / NumReg
        Contador = 0
        linha = "SELECT * " & Sql & _
            " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF," & _
            " behCodBenefExt ASC"
        dsethea = HSIS.BDConexao.Execute(linha, , 0)
        nErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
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
        '{Regra
        '  Na Geração da DIRF 2012, preencher automaticamente com as informações
        'referente ao CPF, quando este estiver vazio no cadastro do colaborador/beneficiário.}
        If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then identifAnt = "" Else identifAnt = dsethea.Fields("behCPF").Value
        identifAtu = identifAnt
        '{Fim-Regra
        'Zera Vetor Global
        For ind = 1 To 14
            For coluna = 1 To 40
                vtDirfGlo(ind, coluna) = 0
            Next coluna
        Next ind
        'Zera Outros Vetores Útilizados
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
        ' External beneficiaries without CPF are recorded with fGravaOccor(2) rather than 1 and
        ' skipped.
        Do While Not dsethea.EOF
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                Retorno = fGravaOccor(2)
                If Retorno = -1 Then
                    Call CR_sResetProgresso()
                    GoTo Rotina_Erro
                Else
                    GoTo Proximo_Benef
                End If
            End If
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo Proximo_Benef
                End If
            End If
            ' The detail query groups by reference month and subgroup, so each month's subgroups
            ' arrive together and in month order. This is what lets a change of bedMesRef mark the
            ' end of a month.
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql += " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql += " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If
            Sql += " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE" &
                  " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "' AND grrCodGrupo=" & CStr(vrCodGrupo) &
                  " AND bedCodEmpresa = '" & Replace("" & dsethea.Fields("behCodEmpresa").Value, "'", "''") & "'" &
                  " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value &
                  " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value &
                  " AND bedCodRetencao = '" & Replace("" & dsethea.Fields("behCodRetencao").Value, "'", "''") & "'" &
                  " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value &
                  " AND bedCodigoRubrica = grrCodigoRubrica" &
                  " GROUP BY bedMesRef, grrCodSubGrupo" &
                  " ORDER BY bedMesRef, grrCodSubGrupo ASC"
            dsetdet = HSIS.BDConexao.Execute(Sql, , 0)
            For ind = 1 To 13
                For coluna = 1 To 40
                    vtDirf(ind, coluna) = 0
                Next coluna
            Next ind
            DepIR = 0
            DepINSS = 0
            mes = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0
            ' iMesBE holds the month being collected. Each time bedMesRef changes, fGrvDirfExt(0,
            ' 1) is called for the finished month before the next is collected. An empty detail
            ' set leaves iMesBE at 0.
            If Not dsetdet.EOF Then
                iMesBE = dsetdet.Fields("bedMesRef").Value
            Else
                iMesBE = 0
            End If
            Do While Not dsetdet.EOF
                If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                    Retorno = fGrvDirfExt(0, 1)
                    If Retorno = -1 Then
                        Call CR_sResetProgresso()
                        GoTo Rotina_Erro
                    End If
                    iMesBE = dsetdet.Fields("bedMesRef").Value
                End If
                ' DepIR and DepINSS are cleared on a month change so that one month's values are
                ' not copied into column 4 or 34 of the next month.
                If dsetdet.Fields("bedMesRef").Value <> mes Then DepIR = 0 : DepINSS = 0
                ind = dsetdet.Fields("bedMesRef").Value
                mes = ind
                dirfVal = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then    'Imposto Retido
                    DepIR = dirfVal
                Else
                    If dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                        RendSal = IIf(dirfVal > 0, dirfVal, 0)
                    Else
                        If dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                            RendFer = IIf(dirfVal > 0, dirfVal, 0)
                        Else
                            If dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                                If Val(txeAnoRef.Text) < 2013 Then
                                    RendPL = IIf(dirfVal > 0, dirfVal, 0)
                                Else
                                    RendPL = 0
                                End If
                            Else
                                If dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                                    DepINSS = dirfVal
                                Else
                                    coluna = CShort(Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                                    tp2 = CShort(Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                                    If tp2 = 2 Then ' Proventos
                                        vtDirf(ind, coluna) = dirfVal
                                    Else
                                        If tp2 = 3 Then ' Apurações
                                            vtDirf(13, coluna) = dirfVal
                                        Else
                                            If tp2 = 4 Then ' Previdenciários
                                                vtDirf(ind, coluna + 30) = dirfVal
                                            Else
                                                If tp2 = 5 Then ' Previd. Privadas
                                                    vtDirf(ind, coluna + 20) = dirfVal
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' The copy into columns 4 and 34 runs after every detail row, so the last row of a
                ' month decides. If month 3 holds 101 at 50.00 followed by 201 at 1000.00, the
                ' first row finds column 1 at 0 and copies nothing, and the second sets column 4
                ' to 50.00. Unlike phase one, no deduction is derived from a dependant count.
                If mes <> 0 Then
                    ind = mes
                    If vtDirf(ind, 1) > 0 Then
                        vtDirf(ind, 4) = DepIR
                    End If
                    If vtDirf(13, 1) > 0 Then
                        vtDirf(13, 4) = DepIR
                    End If
                    If vtDirf(ind, 31) > 0 Then
                        vtDirf(ind, 34) = DepINSS
                    End If
                End If
                dsetdet.MoveNext()
            Loop
            ' The last month of each beneficiary is written here, since no later month change
            ' triggers it. This call also runs when the beneficiary had no detail rows.
            ' fGrvDirfExt(1, 1) follows once after all beneficiaries.
            Retorno = fGrvDirfExt(0, 1)
            If Retorno = -1 Then
                Call CR_sResetProgresso()
                GoTo Rotina_Erro
            End If
Proximo_Benef:
            Contador = Contador + 1
            nErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/6", CShort(Contador * pctReg))
            dsethea.MoveNext()
            ' DoEvents6 lets the form repaint between beneficiaries.
            VB6Methods.DoEvents6()
        Loop
        Retorno = fGrvDirfExt(1, 1)
        If Retorno = -1 Then
            Call CR_sResetProgresso()
            GoTo Rotina_Erro
        End If
' Phase four reads external legal-entity beneficiaries (behTipoPessoa = 2), identified by behCGC.
' With no rows it goes straight to Err_ProxEmp, skipping its setup and its closing call.
proxemp:
        Sql = " FROM " & _
              "BENEF_EXT_HEADER"
        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & _
                  " WHERE behCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For ind = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If ind = 1 Then
                    Sql = Sql & _
                        " WHERE (behCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                Else
                    Sql = Sql & _
                        " OR behCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                End If
            Next ind
            Sql = Sql & ")"
        End If
        Sql = Sql & _
              " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) & _
              " AND behTipoPessoa = 2"
        NumReg = 0
        linha = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(linha, , 0)
        If Not dsethea.EOF Then
            NumReg = 0 & dsethea.Fields("c").Value
        End If
        If NumReg = 0 Then GoTo Err_ProxEmp
        pctReg = 100 / NumReg
        Contador = 0

        linha = "SELECT * " & Sql & _
            " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC," & _
            " behCodBenefExt ASC"
        dsethea = HSIS.BDConexao.Execute(linha, , 0)
        nErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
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
        '{Regra
        '  Na Geração da DIRF 2012, preencher automaticamente com as informações
        'referente ao CPF, quando este estiver vazio no cadastro do colaborador/beneficiário.}
        If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then identifAnt = "" Else identifAnt = dsethea.Fields("behCGC").Value
        identifAtu = identifAnt
        '{Fim-Regra
        'Zera Vetor Global
        For ind = 1 To 14
            For coluna = 1 To 40
                vtDirfGlo(ind, coluna) = 0
            Next coluna
        Next ind
        'Zera Outros Vetores Útilizados
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
        Do While Not dsethea.EOF
            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                Retorno = fGravaOccor(2)
                If Retorno = -1 Then
                    Call CR_sResetProgresso()
                    GoTo Rotina_Erro
                Else
                    GoTo Proxima_Plan_Pri
                End If
            End If
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo Proxima_Plan_Pri
                End If
            End If
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql += " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql += " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
            End If
            Sql += " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE" &
                  " WHERE grrCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "' AND grrCodGrupo=" & CStr(vrCodGrupo) &
                  " AND bedCodEmpresa = '" & Replace("" & dsethea.Fields("behCodEmpresa").Value, "'", "''") & "'" &
                  " AND bedAnoRef = " & dsethea.Fields("behAnoRef").Value &
                  " AND bedNroFilial = " & dsethea.Fields("behNroFilial").Value &
                  " AND bedCodRetencao = '" & Replace("" & dsethea.Fields("behCodRetencao").Value, "'", "''") & "'" &
                  " AND bedCodBenefExt = " & dsethea.Fields("behCodBenefExt").Value &
                  " AND bedCodigoRubrica = grrCodigoRubrica" &
                  " GROUP BY bedMesRef, grrCodSubGrupo" &
                  " ORDER BY bedMesRef, grrCodSubGrupo ASC"
            dsetdet = HSIS.BDConexao.Execute(Sql, , 0)
            For ind = 1 To 13
                For coluna = 1 To 40
                    vtDirf(ind, coluna) = 0
                Next coluna
            Next ind

            ' Each row lands in vtDirf by its own reference month, with the same reduced routing
            ' as phase two. The whole beneficiary is passed once to fGrvDirfExt(0, 2), not once
            ' per month.
            Do While Not dsetdet.EOF
                dirfVal = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                ind = dsetdet.Fields("bedMesRef").Value
                coluna = CShort(Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                tp2 = CShort(Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                If tp2 = 2 Then ' Proventos
                    If coluna = 1 Then ' PLR
                        vtDirf(ind, coluna) = dirfVal
                    ElseIf coluna = 3 Then ' P.L.R. referente ao ano anterior ao do curso
                        vtDirf(ind, coluna) = dirfVal
                    End If
                Else
                    If tp2 = 4 Then ' Previdenciários
                        vtDirf(ind, coluna + 30) = dirfVal
                    Else
                        If tp2 = 5 Then ' Previd. Privadas
                            vtDirf(ind, coluna + 20) = dirfVal
                        End If
                    End If
                End If
                dsetdet.MoveNext()
                VB6Methods.DoEvents6()
            Loop
            Retorno = fGrvDirfExt(0, 2)
            If Retorno = -1 Then
                Call CR_sResetProgresso()
                GoTo Rotina_Erro
            End If
Proxima_Plan_Pri:
            Contador = Contador + 1
            nErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/6", CShort(Contador * pctReg))
            dsethea.MoveNext()
        Loop

        Retorno = fGrvDirfExt(1, 2)
        If Retorno = -1 Then
            Call CR_sResetProgresso()
            GoTo Rotina_Erro
        End If
' Err_ProxEmp is reached after phase four, or directly when that phase has no rows. The recordsets
' are released before output starts. fPesqCgcCompl signals failure with the string "-1", so the
' trimmed text is compared.
Err_ProxEmp:
        If Not dsethea Is Nothing Then dsethea = Nothing
        If Not dsetdet Is Nothing Then dsetdet = Nothing
        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)
        'Recupera CGC completo
        cgcResp = fPesqCgcCompl(filial_resp)
        If Trim(cgcResp) = "-1" Then GoTo Rotina_Erro
        ' Only in single mode are the file counters cleared here; in global mode they continue
        ' across companies into the same output file.
        If chkGlobal.Value = CheckBoxConstants.vbUnchecked Then
            vrRegDisq = 0
            auxNumDisq = 0
            vrNrSeq = 0
        End If

        ' vtDirf and vr_Tp2_Tot are cleared so the record writers start the output phase from
        ' zero.
        For ind = 1 To 13
            For coluna = 1 To 40
                vtDirf(ind, coluna) = 0
            Next coluna
        Next ind
        vr_Tp2_Tot = 0
        NumReg = 0
        ' Each pass, in global mode too, reads only the rows of the company being processed.
        oDrf.CodEmpresa = sCodEmp
        ' NumReg counts the stored rows for the company. Zero shows a message and skips both the
        ' output loop and the health-plan section, so this company adds no records to the file.
        oDrf.TotalSet = True
        NumReg = oDrf.CalcNroRegs()
        If NumReg = 0 Then
            nErr = oErr.CR_Msg(289, 16, "Crítica")
        Else
            'Não deixar entrar em loop em bd vazio.
            pctReg = 100 / NumReg
            Contador = 0
            oDrf.MontaSet()
            nErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)
            cont_reg = 0
            ' The output loop walks the stored rows while oDrf.Retorno is 0. On the first row,
            ' cont_reg is still 0, so that row's branch CNPJ and data are loaded and fGeraReg1 and
            ' the first retention-code record are written. fGeraReg2 follows for every row, after
            ' any header or code records it needs.
            Do While oDrf.Retorno = 0
                If cont_reg = 0 Then
                    cont_reg = 1
                    filial_ant = oDrf.NroFilial
                    cdret_ant = oDrf.CodRetencao
                    cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                    If Trim(cgcDecl) = "-1" Then GoTo Rotina_Erro
                    filialCGCCompleto = cgcDecl
                    Retorno = fPesqFil(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                    If Retorno = -1 Then
                        Call CR_sResetProgresso()
                        GoTo Rotina_Erro
                    End If
                    Retorno = fGeraReg1()
                    If Retorno = -1 Then
                        Call CR_sResetProgresso()
                        GoTo Rotina_Erro
                    End If
                    Retorno = fGeraRegCodReceita(oDrf.CodRetencao)
                    If Retorno = -1 Then
                        Call CR_sResetProgresso()
                        GoTo Rotina_Erro
                    End If
                Else
                    ' A change of branch writes fGeraReg3. With the second processing type it also
                    ' writes the end record, restarts vrNrSeq at 0 and calls TrocaDisq. The new
                    ' branch then gets its own CNPJ, fGeraReg1 and code record. For example, rows
                    ' of branches 1, 1, 2 give fGeraReg1, code, two fGeraReg2, fGeraReg3, then
                    ' fGeraReg1 and code for branch 2 before its fGeraReg2.
                    If oDrf.NroFilial <> filial_ant Then
                        Retorno = fGeraReg3()
                        If Retorno = -1 Then
                            Call CR_sResetProgresso()
                            GoTo Rotina_Erro
                        End If

                        If opTpProc(1).Value = True Then
                            Retorno = fGeraRegFimDirf()
                            If Retorno = -1 Then
                                Call CR_sResetProgresso()
                                GoTo Rotina_Erro
                            End If
                            vrNrSeq = 0
                            ' If TrocaDisq leaves auxNumDisq at -1, generation jumps to
                            ' Sai_Lim_Cor, skipping the remaining rows, the other companies and
                            ' the final end record.
                            TrocaDisq(Sucesso, nErr, auxNumDisq, iCont, dirfTxt)
                            If auxNumDisq = -1 Then 'não prossegue processamento
                                GoTo Sai_Lim_Cor
                            End If
                        End If

                        filial_ant = oDrf.NroFilial
                        cdret_ant = oDrf.CodRetencao
                        cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                        If Trim(cgcDecl) = "-1" Then GoTo Rotina_Erro
                        filialCGCCompleto = cgcDecl
                        Retorno = fPesqFil(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                        If Retorno = -1 Then
                            Call CR_sResetProgresso()
                            GoTo Rotina_Erro
                        End If
                        Retorno = fGeraReg1()
                        If Retorno = -1 Then
                            Call CR_sResetProgresso()
                            GoTo Rotina_Erro
                        End If
                        Retorno = fGeraRegCodReceita(oDrf.CodRetencao)
                        If Retorno = -1 Then
                            Call CR_sResetProgresso()
                            GoTo Rotina_Erro
                        End If
                    Else
                        'Para que não duplique pessoas vendedoras de bens e serviços,
                        '  que têm de estar reunidas pelo código de retenção.
                        If oDrf.CodRetencao <> cdret_ant Then
                            ' Within one branch, a change of retention code writes fGeraReg3 and a
                            ' new code record, and cdret_ant then follows the new code. A branch
                            ' change also resets cdret_ant, so codes are compared only within a
                            ' branch.
                            Retorno = fGeraReg3()
                            If Retorno = -1 Then
                                Call CR_sResetProgresso()
                                GoTo Rotina_Erro
                            End If
                            Retorno = fGeraRegCodReceita(oDrf.CodRetencao)
                            If Retorno = -1 Then
                                Call CR_sResetProgresso()
                                GoTo Rotina_Erro
                            End If
                            cdret_ant = oDrf.CodRetencao
                        End If
                    End If
                End If

                Retorno = fGeraReg2()
                If Retorno = -1 Then
                    Call CR_sResetProgresso()
                    GoTo Rotina_Erro
                End If

                ' Except with the first destination option, the file is split once vrRegDisq
                ' exceeds 1900: the end record is written and TrocaDisq is called. vrRegDisq is
                ' only reset in this method; its growth comes from elsewhere.
                If opMgDest(0).Value <> True Then
                    'liberado para virar disquete
                    If vrRegDisq > 1900 Then
                        Retorno = fGeraRegFimDirf()
                        If Retorno = -1 Then
                            Call CR_sResetProgresso()
                            GoTo Rotina_Erro
                        End If
                        TrocaDisq(Sucesso, nErr, auxNumDisq, iCont, dirfTxt)
                        If auxNumDisq = -1 Then 'não prossegue processamento
                            GoTo Sai_Lim_Cor
                        End If
                    End If
                End If
                Contador = Contador + 1
                nErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/6", CShort(Contador * pctReg))
                oDrf.LeProximo()
            Loop
            ' The last branch's fGeraReg3 is written after the loop, since no branch change
            ' follows it.
            Retorno = fGeraReg3()
            If Retorno = -1 Then
                Call CR_sResetProgresso()
                GoTo Rotina_Erro
            End If
            ' Health-plan records are built only when that option is checked; otherwise control
            ' goes straight to Gera_T5.
            If chkIdPlanoPrivAssistSaude.Value = CheckBoxConstants.vbUnchecked Then GoTo Gera_T5
            ' The health-plan query sums benefit values per provider CNPJ, supplier, titular CPF,
            ' beneficiary CPF, birth date, person and dependant number. It covers headers with
            ' retention code 0561 paid between dtInicio and DtFinal. The ORDER BY matches the
            ' grouping, so each titular's rows are consecutive under one provider.
            Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF," &
                  " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR" &
                  " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO,"
            ' Without the general option, the DIRF table is joined. Only titulars whose CPF
            ' appears as drfIdentificacao for this company and code 0561 are then included. With
            ' the option, every matching payroll titular is declared.
            If chkDeclPlanoSaudeGeral.Value = CheckBoxConstants.vbUnchecked Then
                Sql = Sql & _
                  " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
            Else
                Sql = Sql & _
                      " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
            End If
            If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
                Sql = Sql & _
                      " WHERE fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            Else
                For ind = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    If ind = 1 Then
                        Sql = Sql & _
                              " WHERE (fihCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                    Else
                        Sql = Sql & _
                              " OR fihCodEmpresa = '" & Replace(tbEmpUnif(ind), "'", "''") & "'"
                    End If
                Next ind
                Sql = Sql & ")"
            End If
            Sql = Sql & _
                  " AND fihTipoPessoa = tppCodTipoPessoa" & _
                  " AND tppCodRetencao ='0561'" & _
                  " AND fihCodPessoa = pfuCodPessoa" & _
                  " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse) & _
                  " AND fihCodPessoa = finCodPessoa" & _
                  " AND fihDataCompet = finDataCompet" & _
                  " AND fihTipoFolha = finTipoFolha" & _
                  " AND fihTipoFolhaSecund = finTipoFolhaSecund" & _
                  " AND fihDtInicVigencia = finDtInicVigencia" & _
                  " AND fihCaracFolha = finCaracFolha" & _
                  " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & _
                  " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse) & _
                  " AND finCodFornecedor = prsCodPrestador"
            ' Providers come from the current company unless P_EmpPrest is "000", in which case
            ' provider rows of company 000 are used.
            If P_EmpPrest <> "000" Then
                Sql = Sql & _
                      " AND prsCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            Else
                Sql = Sql & _
                      " AND prsCodEmpresa = '" & Replace(P_EmpPrest, "'", "''") & "'"
            End If
            If chkDeclPlanoSaudeGeral.Value = CheckBoxConstants.vbUnchecked Then
                Sql = Sql & _
                      " AND drfCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'" & _
                      " AND finBenefCPFTitular = drfIdentificacao" & _
                      " AND drfCodRetencao = '0561'"
            End If
            If HSIS.CustomID = "CST0071" Then
                Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
            End If
            Sql = Sql & _
                  " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF," & _
                  " finBenefDataNascimento, finCodPessoa, finNroDependente" & _
                  " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF," & _
                  " finBenefDataNascimento, finCodPessoa, finNroDependente"
            dsethea = HSIS.BDConexao.Execute(Sql, , 0)
            If dsethea.EOF Then
                GoTo Gera_T5
            End If
            nErr = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)
            'Obtem número de registros do cursor.
            NumReg = 0
            ' The rows are counted by reading to EOF. The query is then executed again, because
            ' the counting loop leaves the cursor at the end.
            Do While Not dsethea.EOF
                NumReg = NumReg + 1
                dsethea.MoveNext()
            Loop
            pctReg = 100 / NumReg
            Contador = 0
            dsethea = HSIS.BDConexao.Execute(Sql, , 0)
            ' The plan indicator record is written once per company, followed by the first
            ' provider's record for the first row's supplier, before any beneficiary.
            Retorno = fGeraRegIndPagPlanoPrivAssMed()
            If Retorno = -1 Then
                Call CR_sResetProgresso()
                GoTo Rotina_Erro
            End If
            Retorno = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
            If Retorno = -1 Then
                Call CR_sResetProgresso()
                GoTo Rotina_Erro
            End If
            'Obter CPF do titular...
            prest_ant = dsethea.Fields("prsCGCCompleto").Value
            cpftit_ant = dsethea.Fields("finBenefCPFTitular").Value
            'Zerar informações do beneficiário.
            ReDim vtRegBenef(0)
            ' Slot 1 of vtRegBenef holds the titular and slots 2 upward hold dependants; slot 0 is
            ' not used. ReDim without Preserve recreates the array, so the previous titular's
            ' values are gone.
            ReDim vtRegBenef(1)
            qtdeDep = 0
            Do While Not dsethea.EOF
                ' A row stays in the current group while titular CPF and provider CNPJ both match
                ' the previous ones. A row whose beneficiary CPF equals the titular's adds to slot
                ' 1. Other rows become dependants when a birth date makes them under 18 or when
                ' they carry a CPF; otherwise their value is added to the titular.
                If dsethea.Fields("finBenefCPFTitular").Value = cpftit_ant And prest_ant = dsethea.Fields("prsCGCCompleto").Value Then
                    If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(1).RelDepend = ""
                        vtRegBenef(1).Proc = 0
                    ElseIf Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then
                        ' Age is in whole years at DtFinal. DateDiff counts calendar-year
                        ' boundaries, and one is taken off when the birthday in DtFinal's year
                        ' comes after DtFinal. The "yyyy/mm/dd" strings compare in date order.
                        ' With a July birthday and DtFinal in December seventeen years on, age is
                        ' 17; with DtFinal in June of that year, it is 16.
                        Idade = CShort(VB6VariantMethods.DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
                        If VB6Methods.Format6(VB6VariantMethods.DateAdd6("yyyy", Idade, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd", 0, 0) > VB6Methods.Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then Idade = CShort(Idade - 1)
                        If Idade < 0 Then Idade = 0
                        If Idade < 18 Then ' Dependente - menor de idade
                            ' The first dependant of a titular takes slot 2 without a search.
                            ' Later ones look for a slot with the same CPF, birth-date text and
                            ' dependant name, so two rows for the same child under one titular add
                            ' into one slot.
                            If qtdeDep < 2 Then
                                qtdeDep = 2
                                ReDim Preserve vtRegBenef(qtdeDep)
                            Else
                                Achou = False
                                For ind = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                    cpftit_dep = "" & dsethea.Fields("finBenefCPF").Value
                                    dtnasc_dep = "" & dsethea.Fields("finBenefDataNascimento").Value
                                    nomeDepend = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                    If cpftit_dep = vtRegBenef(ind).CPF And dtnasc_dep = vtRegBenef(ind).DataNasc And nomeDepend = vtRegBenef(ind).Nome Then
                                        qtdeDep = ind
                                        Achou = True
                                        Exit For
                                    End If
                                Next ind
                                ' With no matching slot, a new slot is added after the last
                                ' one with Preserve.
                                If Not Achou Then
                                    qtdeDep = CShort(VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1)
                                    ReDim Preserve vtRegBenef(qtdeDep)
                                End If
                            End If
                            vtRegBenef(qtdeDep).CPF = "" & dsethea.Fields("finBenefCPF").Value
                            vtRegBenef(qtdeDep).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(qtdeDep).Valor = vtRegBenef(qtdeDep).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(qtdeDep).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            vtRegBenef(qtdeDep).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(qtdeDep).Proc = 0
                            ' Slot 1 gets the titular's CPF and name on every dependant row, so it
                            ' is filled even when the titular has no value row of their own.
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                            If qtdeDep < 2 Then
                                qtdeDep = 2
                                ReDim Preserve vtRegBenef(qtdeDep)
                            Else
                                Achou = False
                                For ind = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                    cpftit_dep = "" & dsethea.Fields("finBenefCPF").Value
                                    dtnasc_dep = "" & dsethea.Fields("finBenefDataNascimento").Value
                                    nomeDepend = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                    If cpftit_dep = vtRegBenef(ind).CPF And dtnasc_dep = vtRegBenef(ind).DataNasc And nomeDepend = vtRegBenef(ind).Nome Then
                                        qtdeDep = ind
                                        Achou = True
                                        Exit For
                                    End If
                                Next ind
                                If Not Achou Then
                                    qtdeDep = CShort(VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1)
                                    ReDim Preserve vtRegBenef(qtdeDep)
                                End If
                            End If
                            vtRegBenef(qtdeDep).CPF = "" & dsethea.Fields("finBenefCPF").Value
                            vtRegBenef(qtdeDep).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(qtdeDep).Valor = vtRegBenef(qtdeDep).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(qtdeDep).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            vtRegBenef(qtdeDep).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(qtdeDep).Proc = 0
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        Else
                            vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        End If
                    ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                        If qtdeDep < 2 Then
                            qtdeDep = 2
                            ReDim Preserve vtRegBenef(qtdeDep)
                        Else
                            Achou = False
                            For ind = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
                                cpftit_dep = "" & dsethea.Fields("finBenefCPF").Value
                                dtnasc_dep = "" & dsethea.Fields("finBenefDataNascimento").Value
                                nomeDepend = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                If cpftit_dep = vtRegBenef(ind).CPF And dtnasc_dep = vtRegBenef(ind).DataNasc And nomeDepend = vtRegBenef(ind).Nome Then
                                    qtdeDep = ind
                                    Achou = True
                                    Exit For
                                End If
                            Next ind
                            If Not Achou Then
                                qtdeDep = CShort(VB6ArrayMethods.UBound6(vtRegBenef, 1) + 1)
                                ReDim Preserve vtRegBenef(qtdeDep)
                            End If
                        End If
                        vtRegBenef(qtdeDep).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(qtdeDep).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(qtdeDep).Valor = vtRegBenef(qtdeDep).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(qtdeDep).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(qtdeDep).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(qtdeDep).Proc = 0
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    Else
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    End If
                Else
                    'Mudou Prestador ou Titular não tem + do prestador.
                    Retorno = fGeraRegBenefAssMed()
                    ' On a change of titular or provider, fGeraRegBenefAssMed has just written the
                    ' gathered slots. A provider record is added only if the CNPJ changed, and the
                    ' slots are reset. Continue Do skips MoveNext, so the current row is read
                    ' again as the first of the new group and is counted only once for progress.
                    If Retorno = -1 Then
                        Call CR_sResetProgresso()
                        GoTo Rotina_Erro
                    End If
                    ' CPF do Titular do benef. mudou
                    cpftit_ant = dsethea.Fields("finBenefCPFTitular").Value
                    ' Se CPF do Prestador mudou
                    If dsethea.Fields("prsCGCCompleto").Value <> prest_ant Then
                        Retorno = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                        If Retorno = -1 Then
                            Call CR_sResetProgresso()
                            GoTo Rotina_Erro
                        End If
                        prest_ant = dsethea.Fields("prsCGCCompleto").Value
                    End If
                    'Zerar dependentes e CPF/Valor do beneficiário.
                    ReDim vtRegBenef(0)
                    ReDim vtRegBenef(1)
                    qtdeDep = 0
                    Continue Do
                End If
                Contador = Contador + 1
                nErr = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 6/6", CShort(Contador * pctReg))
                dsethea.MoveNext()
            Loop
            ' The last titular is written after the loop, since no change of titular follows it.
            Retorno = fGeraRegBenefAssMed()
            If Retorno = -1 Then
                Call CR_sResetProgresso()
                GoTo Rotina_Erro
            End If
        End If
' In global mode control loops back for the next company. The file stays open, and the end record
' is written only once, after the list runs out.
Gera_T5:
        If chkGlobal.Value = CheckBoxConstants.vbChecked Then
            GoTo Proxima_Empresa
        End If
' The end record is written here once per run: after the single pass, or when the global list has
' no more companies.
Gera_Arquivo:
        Retorno = fGeraRegFimDirf()
        If Retorno = -1 Then
            Call CR_sResetProgresso()
            GoTo Rotina_Erro
        End If
' Generation also lands here when TrocaDisq returns -1. The occurrence report runs only when
' lgOcorr is 1. Its selection is limited to the current company in single mode and covers all
' companies in global mode. A failed Action(1) shows the report's own error code and message.
Sai_Lim_Cor:
        Call CR_sResetProgresso()
        Me.Refresh()
        Call CR_s77SetRPreviewDim(Report1, "DIRF")
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
            If chkGlobal.Value = CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & Replace(sCodEmp, "'", "''") & "'"
            End If
            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)
            If Not Report1.Action(1) Then
                nErr = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If
' Rotina_Erro is the common exit for normal completion, which falls through from Sai_Lim_Cor, and
' for helper failures. The file is closed only if it was opened.
Rotina_Erro:
        'Finaliza os processos.
        Call CR_sResetProgresso()
        Me.Refresh()
        If Sucesso = True Then VB6FileMethods.FileClose6(ArqMagto)
        'Coloca o mouse da forma convencional.
        MousePointer = MousePointerConstants.vbDefault
        Exit Sub
ErrorHandler:
        ' Error 32755 is the common dialog's cancel error, raised because CancelError is True. The
        ' pointer is restored and the method ends with no file opened.
        If Err.Number = 32755 Then
            MousePointer = MousePointerConstants.vbDefault
        Else
            ' iCont is set to 1 here and otherwise only passed to TrocaDisq. Once it is above 1,
            ' drive and path errors end the run through Rotina_Erro instead of asking for a new
            ' path, and other errors go to Erro.
            If iCont > 1 Then
                If Err.Number = 71 Then
                    VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                    GoTo Rotina_Erro
                End If
                If Err.Number = 76 Then
                    VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                    GoTo Rotina_Erro
                Else
                    GoTo Erro
                End If
            End If
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                ' On the first file (iCont = 1), a drive that is not ready (71) or a missing
                ' path (76) resumes at label 2. The Save As dialog is then shown again so
                ' another path can be chosen. A file already open is closed first.
                If Sucesso = True Then VB6FileMethods.FileClose6(ArqMagto)
                Resume 2
            End If
            If Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                If Sucesso = True Then VB6FileMethods.FileClose6(ArqMagto)
                Resume 2
            End If
Erro:
            ' CR_TrataErros decides how to go on: 4 retries the failing statement, 5 skips it, and
            ' any other answer ends the run through Rotina_Erro. Erl reports the last numeric
            ' label passed, so the message points to the stage that failed.
            nErr = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF Ln.: " & CStr(Erl))
            Select Case nErr
                Case 4 'Reticência
                    Resume
                Case 5 'Continua e Desativa Ln.
                    Resume Next
            End Select
            Resume Rotina_Erro
            Resume
        End If
    End Sub
End Class
