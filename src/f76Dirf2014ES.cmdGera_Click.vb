' Validates the DIRF generation form, asks for an output file and then, for one company or for
' each company in a comma-terminated list in global mode, runs six phases. The first four phases
' fill the vtDirf matrix and pass it to helper routines: natural-person payroll, legal-entity
' payees, external beneficiaries with CPF, then those with CNPJ. Phase five reads the stored DIRF
' rows back through oDrf and writes the file records, splitting files when needed. Phase six
' optionally writes health-plan records. Control moves through labels and GoTo, state lives in
' form-level variables, and every failure lands in FimProc or TratErro.
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VB6SpecialMethods

Partial Friend Class f76Dirf2014ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Every helper here signals failure by returning -1, and each caller then jumps to FimProc.
    ''' Inside the loops the progress display is reset first. FimAux and OutroLoop are reached only
    ''' by GoTo and work like a local subroutine whose return point is taken from pilhaRetorno.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click

        ' Local, so it starts empty on each click; a value is pushed right before each GoTo FimAux
        ' and popped at OutroLoop to pick the label to continue at.
        Dim pilhaRetorno As New Stack(Of Integer)
        Dim sArquivo As String = ""
        ' iArqAberto is -1 while file number ArqMagto is open and 0 otherwise; both FimProc and
        ' FimAux close the file only when it is -1. iDisq counts output files from 1 and tells
        ' TratErro whether the failure hit the first file or a later one. iFim becomes -1 when the
        ' user cancels a disk swap.
        Dim iArqAberto, iFim, iDisq, Ret, i As Short
        Dim Qtd As Integer
        Dim ppc As Single
        Dim iRet, m As Short
        Dim DepIR As Double
        Dim p As Short
        Dim sLetra As String = ""
        Dim DepINSS As Double
        Dim iNrMes, iInd As Short
        Dim j As Integer
        Dim sCPF As String = ""
        Dim sAux As String = ""
        Dim ValCol As Double
        Dim sCGCAux As String = ""
        Dim sCPFAux As String = ""
        Dim iBenef, iNrAni As Short
        Dim CPFBenef As String = ""
        Dim vrDtNasc As Object = Nothing
        Dim bNovoBenef As Boolean
        Dim nomeDepend As String = ""
        Dim sMsg As String = ""
        Dim iLn As Short

        On Error GoTo TratErro

        ' iLn marks the stage reached and is appended to the error text passed to CR_TrataErros,
        ' so a reported failure points at the section that raised it.
        iLn = 0

        ' The year must lie between 2010 and 9999; Val gives 0 for non-numeric text, so blank
        ' input is rejected too. Each failed check shows a message, switches SSTab1 to the tab
        ' holding the field, focuses it and leaves before any file is opened.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            Ret = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            Me.txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' With opGrupo(1) chosen a group name is mandatory. With opGrupo(0) the group code is
        ' forced to 7; otherwise vrCodGrupo keeps the value the form already holds, and every
        ' subgroup query below filters grrCodGrupo by it.
        If Me.opGrupo(1).Value Then
            If Trim(Me.txDenomGrupo.Text) = "" Then
                Ret = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                Me.cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        If Me.opGrupo(0).Value Then
            vrCodGrupo = 7
        End If

        If Trim(Me.txNomeResp.Text) = "" Then
            Ret = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 3
            Me.txNomeResp.SetFocus()
            Exit Sub
        End If

        ' An 11-character CPF is checked by its check digits; a wrong length or bad digits still
        ' lets the run go on if the user answers Yes to the confirmation, so an unusual CPF is
        ' allowed on purpose.
        sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCPF)
        If Len6(sCPF) = 11 Then
            If Not oLib.CR_fCalcDgCPF(sCPF) Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
                    SSTab1.Tab = 3
                    Me.txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
                SSTab1.Tab = 3
                Me.txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        ' The phone must be "area-number" split at the first hyphen. For "11-12345678", i is 3,
        ' dddTelefResp gets "11" and nroTelefResp gets "12345678". Mid with the full text length
        ' as count simply takes the rest of the string.
        i = InStr(Me.txTel.Text, "-")
        If i = 0 Then
            Ret = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            Me.txTel.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(Mid(Me.txTel.Text, 1, i - 1)) Then
            Ret = oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            Me.txTel.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(Mid(Me.txTel.Text, i + 1, Len6(Me.txTel.Text))) Then
            Ret = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            Me.txTel.SetFocus()
            Exit Sub
        End If
        dddTelefResp = Mid(Me.txTel.Text, 1, i - 1)
        nroTelefResp = Mid(Me.txTel.Text, i + 1, Len6(Me.txTel.Text))

        ' The extension is optional; it is only checked for being numeric when something was
        ' typed.
        If Trim(Me.txRamalResp.Text) <> "" Then
            If Not IsNumeric6(Trim(Me.txRamalResp.Text)) Then
                Ret = oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 3
                Me.txRamalResp.SetFocus()
                Exit Sub
            End If
        End If

        ' The fax is optional and an empty field clears nrofaxResp. When filled it follows the
        ' same hyphen rule as the phone, but only the part after the hyphen is kept.
        If Trim(Me.txFax.Text) = "" Then
            nrofaxResp = ""
        Else
            i = InStr(Me.txFax.Text, "-")
            If i = 0 Then
                Ret = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                Me.txFax.SetFocus()
                Exit Sub
            End If

            If Not IsNumeric6(Mid(Me.txFax.Text, 1, i - 1)) Then
                Ret = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                Me.txFax.SetFocus()
                Exit Sub
            End If

            If Not IsNumeric6(Mid(Me.txFax.Text, i + 1, Len6(Me.txFax.Text))) Then
                Ret = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                Me.txFax.SetFocus()
                Exit Sub
            End If
            nrofaxResp = Mid(Me.txFax.Text, i + 1, Len6(Me.txFax.Text))
        End If

        ' An event date is required for every declaration situation except opSitDecl(0).
        If Not Me.opSitDecl(0).Value Then
            If Not IsDate6(Me.txeDataEvento.FormattedText) Then
                Ret = oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                Me.txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The second CPF, on tab 4, follows the same check-digit-or-confirm rule as the
        ' responsible person's CPF.
        sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeCpfRespEst)
        If Len6(sCPF) = 11 Then
            If Not oLib.CR_fCalcDgCPF(sCPF) Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
                    SSTab1.Tab = 4
                    Me.txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
                SSTab1.Tab = 4
                Me.txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

        ' The value and the annual minimum must both be numeric before any processing starts.
        If Not IsNumeric6(Me.txVal.Text) Then
            Ret = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            Me.txVal.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(Me.txValAnualMinimo.Text) Then
            Ret = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            Me.txValAnualMinimo.SetFocus()
            Exit Sub
        End If

        ' Forcing a non-numeric entry to 0 keeps the later CDbl(txNRegistros.Text) calls in phase
        ' six from failing. A value of 0 also turns off their monitoring messages.
        If Not IsNumeric6(Me.txNRegistros.Text) Then
            Me.txNRegistros.Text = 0
        End If

        iLn = 1

        ' Choosing abono treatment needs an explicit Yes; any other answer returns the user to tab
        ' 1 without generating anything.
        If Me.chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
            sMsg = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            sMsg = sMsg & " limites e exigências estabelecidos para declaração na DIRF."
            sMsg = sMsg & " Você confirma a escolha?"

            If MsgBox6(sMsg, MsgBoxStyle.YesNo, "Abono Pecuniário") <> MsgBoxResult.Yes Then
                SSTab1.Tab = 1
                Exit Sub
            End If
        End If

        SSTab1.Tab = 0

        ' Subgroup 508 must exist for the rubric company and group, even with no rubrics linked;
        ' an empty name stops the run here.
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)
        If Trim(sDenomOutrRend) = "" Then
            MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", MsgBoxStyle.Critical, "Geração DIRF")
            Exit Sub
        End If

        ' An empty sExSG108 means subgroup 108 does not exist. That turns off the DepINSS fallback
        ' from dependant counts in phase one.
        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)

        ' The appended comma makes every code, the last one included, end with a comma, which is
        ' what the search at AnaliseEmpresa relies on to cut out each code.
        If Me.chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crRestEmpresa)
            sListaEmp = sListaEmp & ","
        End If

        iLn = 2

        ''''''''''''''''''''''''''''''''''Arquivos''''''''''''''''''''''''''''''''
SalvaArq:

        ' A file left open by a failed try is closed first; the flag is then cleared so a
        ' retry from TratErro does not close a file that was never opened.
        If iArqAberto = -1 Then
            iArqAberto = 0
            FileClose6(ArqMagto)
        End If
        iArqAberto = 0
        ' CancelError is True, so cancelling the dialog raises error 32755, which TratErro answers
        ' by leaving with the default mouse pointer.
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = ""
        oCmDialog.CancelError = True
        oCmDialog.Action = 2
        DoEvents6()
        Me.Refresh()

        sArquivo = oCmDialog.FileName

        ' The first character of the chosen path is taken as the drive letter. opMgDest(0) and
        ' opMgDest(1) refuse drives A and B, while opMgDest(2) accepts only A or B.
        sLetra = Strings.Left(sArquivo, 1)

        If Me.opMgDest(0).Value Or Me.opMgDest(1).Value Then
            If sLetra = "A" Or sLetra = "B" Then
                Ret = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        If Me.opMgDest(2).Value Then
            If sLetra <> "A" And sLetra <> "B" Then
                Ret = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        iLn = 3

        ' Verifica se o usuário selecionou algum arquivo.
        If sArquivo = "" Then
            Exit Sub
        End If

        ' Multi-file modes start with a ".001" suffix. FimAux later swaps the last three
        ' characters for the file counter, so DIRF.TXT.001 becomes DIRF.TXT.002.
        If Me.opMgDest(1).Value Or Me.opTpProc(1).Value Then
            sArquivo = sArquivo & ".001"
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        iDisq = 1
        ' The file is opened for output with a record length of 1000; the flag is raised only
        ' after the open succeeds, so a failed open is never closed.
        ArqMagto = FreeFile6(0)

        FileOpen6(ArqMagto, sArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 1000)

        iArqAberto = -1

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        iLn = 4
        ' fCargaDedDep runs before any phase, since phase one reads vtDedDep to price dependants
        ' when subgroups 101 or 108 bring no value.
        iRet = fCargaDedDep()
        If iRet = -1 Then GoTo FimProc

        iLn = 5
        ' fMontaProcUnif is called only for unified processing. The tbEmpUnif list it leaves
        ' behind feeds the OR conditions of the five company filters below.
        If Me.chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            iRet = fMontaProcUnif()
            If iRet = -1 Then GoTo FimProc
        End If

        iLn = 6
        ' In global mode all DIRF and occurrence rows are cleared once, before the company loop;
        ' in single-company mode only that company's rows are cleared, inside the loop.
        If Me.chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            oDrfOcor.ExcluiGeral()
            oDrf.ExcluiGeral()
        End If

        ' These counters are reset only here. Later they are reset per company only when chkGlobal
        ' is off, so in global mode record and sequence numbering run on across companies into one
        ' file.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        iFim = 0
        vrNrSeq = 0

        iLn = 7
AnaliseEmpresa:
        ' With sListaEmp "001,002,", the first pass sets iIndEmp to 1, finds the comma at 4 and
        ' takes "001", leaving iIndEmp at 4. The second pass starts at 5, finds 8 and takes "002".
        ' The third starts at 9, finds no comma and jumps to Continua to write the closing record.
        If Me.chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            'pesquisando a próxima empresa da lista
            iIndEmp = iIndEmp + 1
            i = InStr(iIndEmp, sListaEmp, ",")
            If i = 0 Then
                GoTo Continua
            End If
            sCodEmp = Mid(sListaEmp, iIndEmp, i - iIndEmp)
            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = i
        Else
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = HSIS.CodEmpresa
        End If

        iLn = 8

        ' Mode 2 shows an initialising message with 0 percent; the mode 1 calls in the loops pass
        ' the phase label and the running percentage.
        Ret = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        ' Company-level and branch-level parameters are loaded for each company before its rows
        ' are read. A -1 from either lookup ends the whole run.
        iRet = fPesqPrDirfEmp()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

        iLn = 9
        iRet = fPesqPrDirfFil()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

        iLn = 10
        'Inicializa ocorrências antes do processamento
        If Me.chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            oDrfOcor.CodEmpresa = sCodEmp
            oDrfOcor.Exclui()
            oDrf.CodEmpresa = sCodEmp
            oDrf.Exclui(0)
            lgOcorr = 0
        End If

        iLn = 11

        ' Only the FROM and WHERE part is built here, so the count query and the data query share
        ' exactly the same filter.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
        If Me.chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            ' With two unified codes, 001 and 002, the filter reads " WHERE (fihCodEmpresa = '001'
            ' OR fihCodEmpresa = '002')" and the rest is added with AND.
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next

            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha"
        Sql = Sql & " AND tflCodEmpresa = '" & P_EmpTpFolha & "'"
        Sql = Sql & " AND tppCodRetencao is Not Null"
        Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfiCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        ' Rows are limited to contracts started by DtFinal, natural persons (tppTipoFisJur 1) and
        ' payment dates between dtInicio and DtFinal, which the BDClasse-specific date format
        ' turns into literals.
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 1"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If
        Qtd = 0
        sAux = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(sAux, , 0)
        iLn = 12
        If Not dsethea.EOF Then
            ' Concatenating "0" in front of the count turns a null into "0" and "57" into "057",
            ' which both convert to the Integer numbers 0 and 57.
            Qtd = 0 & dsethea.Fields("c").Value
        End If

        ' An empty result skips phase one entirely; this also guards the division by Qtd and the
        ' first-row field reads below, which need at least one row.
        If Qtd = 0 Then GoTo DirfEsp

        iLn = 13

        ' ppc is the percent each row is worth: with 400 rows it is 0.25, so after 200 rows the
        ' bar shows 50.
        ppc = 100 / Qtd
        j = 0

        sAux = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        sAux = sAux & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        sAux = sAux & " PESSOA_FISICA.pfiCPFNumeroDigito"
        sAux = sAux & Sql
        ' Sorting by company, retention code, CPF, person and payment date keeps all rows of one
        ' person and code next to each other.
        sAux = sAux & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        sAux = sAux & " fihCodPessoa, fihDataPagto ASC"
        dsethea = HSIS.BDConexao.Execute(sAux, , 0)

        iLn = 14
        Ret = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        iLn = 15
        ' With opRegRec(0) the branch number is used as is; otherwise vtRegRec maps each branch
        ' number to the branch it reports under.
        If Me.opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If

        iLn = 16
        ' The branch, retention, person, name, registration and identification variables are
        ' form-level and are not updated inside the loop below; here they start with the first
        ' row's values.
        filialAnt = filialAtu
        ' Seta as Variaveis auxiliares com o codigo primeiro cpf, nome e matr externa
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        ' A null or blank CPF is stored as an empty identification rather than left as a database
        ' null.
        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
        End If
        identifAtu = identifAnt

        ' vtDirfGlo (14 rows by 40 columns) is cleared once per phase, while vtDirf is cleared for
        ' every header row inside the loop.
        For i = 1 To 14
            For m = 1 To 40
                vtDirfGlo(i, m) = 0
            Next
        Next

        For i = 1 To 12
            vtDedINSS(1, i) = 0
            vtDedINSS(2, i) = 0
        Next

        DedTotINSS = 0
        DedParcINSS = 0

        '''''''' OUTROS RENDIMENTOS'''''''''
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
        iLn = 17

        While Not dsethea.EOF
            ' Rows without a CPF are logged through fGravaOccor(1) and skipped, but they still
            ' pass through Proxima so the progress count reaches Qtd.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                iRet = fGravaOccor(1)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If
                GoTo Proxima
            End If

            iLn = 18
            ' With opSitEst(3) chosen, rows of branches marked "N" in vtSitEst are skipped.
            If Me.opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo Proxima
                End If
            End If

            ''''''''''''''''''''''''MONTANDO SELECT PARA SUBGRUPOS''''''''''''''''''''''''
            iLn = 19
            ' For one payroll header the detail rows are summed per subgroup of the chosen group.
            ' Each value is multiplied by grrFatorMultipl and divided by grrFatorDivisao, and for
            ' BDClasse 4 it is first cast to double. The key fields of the header row narrow the
            ' detail to that one payroll.
            Sql = "SELECT grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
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
            '''''''''''''''''''''''''''SE CHEGOU ATE AQUI SERÁ FEITO O CALCULO DO INSS'''''''''''''''''''
            For i = 1 To 13
                For m = 1 To 40
                    vtDirf(i, m) = 0
                Next
            Next

            ' vtDirf rows 1 to 12 are months and row 13 is a separate accumulation row. Every
            ' scalar below is reset per header row, so no value carries from one payroll into the
            ' next.
            DepIR = 0
            DepINSS = 0
            DedTotINSS = 0
            DedParcINSS = 0

            'zerando variáveis para rendimentos.
            RendSal = 0
            RendFer = 0
            RendPL = 0

            iLn = 20
            While Not dsetdet.EOF
                ' Prefixing "0" turns a null sum into "0" before CR_fFormataValor reads it.
                ValCol = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                ' Subgroups 101 to 108 go to scalars instead of the matrix. 104, 105 and 106 clip
                ' negative sums to 0, and 101, 102, 103 and 108 keep the sign.
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário"
                    DepIR = ValCol
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                    '"Dedução Total de Contribuição Previdenciária Oficial"
                    DedTotINSS = ValCol
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                    '"Dedução Parcial de Contribuição Previdenciária Oficial"
                    DedParcINSS = ValCol
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Salário"
                    RendSal = If(ValCol > 0, ValCol, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Férias"
                    RendFer = If(ValCol > 0, ValCol, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Participação nos Lucros"
                    If Val(Me.txeAnoRef.Text) < 2013 Then
                        ' From reference year 2013 on, subgroup 106 is ignored here and RendPL
                        ' stays 0.
                        RendPL = If(ValCol > 0, ValCol, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Outros rendimentos"
                    DepINSS = ValCol
                Else
                    ' Other subgroups are split into a first digit p and last two digits m after
                    ' zero-padding to three digits, with the row taken from the payment month. 203
                    ' paid in March fills vtDirf(3, 3), 302 fills row 13 column 2, 401 fills
                    ' column 31 of the month, and 502 fills column 22. Any other first digit is
                    ' ignored.
                    i = Month(dsethea.Fields("fihDataPagto").Value)
                    m = CShort(Microsoft.VisualBasic.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                    p = CShort(Microsoft.VisualBasic.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                    If p = 2 Then
                        '"Salário - Tributável Exceto Abono Pecuniário - Mês"
                        vtDirf(i, m) = ValCol
                    ElseIf p = 3 Then
                        '"Salário - Tributação Exclusiva/Definitiva"
                        vtDirf(13, m) = ValCol
                    ElseIf p = 4 Then
                        vtDirf(i, m + 30) = ValCol
                    ElseIf p = 5 Then
                        vtDirf(i, m + 20) = ValCol
                    End If
                End If

                iLn = 21
                dsetdet.MoveNext()
            End While

            iLn = 22
            ' Only the Else branch above sets i, and the clearing loops leave it past their
            ' bounds, so the payment month is taken again before the rows are used.
            i = Month(dsethea.Fields("fihDataPagto").Value)

            iLn = 23
            ' For payrolls whose tflTipoFolha is 4, columns 1, 2, 3, 5, 6 and 7 of the payment
            ' month are moved into row 13 and the month cells are zeroed. For example, 5000 in
            ' December column 1 adds 5000 to row 13 column 1 and leaves December column 1 at 0.
            ' The rendimento scalars are also dropped for such payrolls.
            If dsethea.Fields("tflTipoFolha").Value = 4 Then
                vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(i, 1)
                vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(i, 2)
                vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(i, 3)
                vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(i, 5)
                vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(i, 6)
                vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(i, 7)
                vtDirf(i, 1) = 0
                vtDirf(i, 2) = 0
                vtDirf(i, 3) = 0
                vtDirf(i, 5) = 0
                vtDirf(i, 6) = 0
                vtDirf(i, 7) = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
            End If

            iLn = 24
            'Obtido esta informação quando DepIR = 0 para Não duplicar valores
            If DepIR = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                ' The fallback is used only when subgroup 101 brought nothing, so the same
                ' deduction is never counted twice. With 2 dependants and a vtDedDep value of 100
                ' for the payment month, DepIR becomes 200.
                DepIR = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            ' The DepINSS fallback uses the same dependant count and monthly amount, and only
            ' applies when subgroup 108 exists for the group.
            If DepINSS = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                DepINSS = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            iLn = 25
            'Diferenciando "rendimento tributável" - exceto "abono pecuniário" salário/férias
            If vtDirf(i, 1) > 0 Then
                ' Column 4 takes DepIR only when column 1 of the same row is positive, and column
                ' 34 takes DepINSS only when column 31 is positive.
                vtDirf(i, 4) = DepIR
            End If
            If vtDirf(13, 1) > 0 Then
                vtDirf(13, 4) = DepIR
            End If
            If vtDirf(i, 31) > 0 Then
                vtDirf(i, 34) = DepINSS
            End If

            ''''''''''''''''''''''''''''''''GRAVANDO DADOS'''''''''''''''''''''''''''''''''''
            iLn = 26
            ' The filled vtDirf for this header row is handed to fGrvDirfCol with kind 1 for
            ' natural persons; a -1 result aborts the run.
            iRet = fGrvDirfCol(0, 1)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo FimProc
            End If
Proxima:
            ' The progress percentage is j times ppc, so after the last of Qtd rows it reaches
            ' 100.
            j = j + 1
            Ret = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/6", j * ppc)

            iLn = 27
            dsethea.MoveNext()
        End While

        ' A final call with a first argument of 1 follows the last row of the phase.
        iRet = fGrvDirfCol(1, 1)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If
DirfEsp:
        'pessoa jurídica
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
        If Me.chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            'Montando a instrução SELECT com todos os códigos da unificação
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next

            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql = Sql & " AND tppCodRetencao is Not Null"
        Sql = Sql & " AND fihCodPessoa = mteCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pjuCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pesCodPessoa"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 2"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If
        Qtd = 0
        sAux = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(sAux, , 0)
        If Not dsethea.EOF Then
            Qtd = 0 & dsethea.Fields("c").Value
        End If

        ' No legal-entity rows skips straight to the external beneficiaries.
        If Qtd = 0 Then GoTo fim_prc2

        ppc = 100 / Qtd
        j = 0

        sAux = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        sAux = sAux & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        sAux = sAux & " PESSOA_JURIDICA.pjuCGCCompleto"
        sAux = sAux & Sql
        sAux = sAux & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        sAux = sAux & " fihCodPessoa, fihDataPagto ASC"
        dsethea = HSIS.BDConexao.Execute(sAux, , 0)

        Ret = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If Me.opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If

        filialAnt = filialAtu
        ' Seta as Variaveis auxiliares com o codigo primeiro cpf, nome e matr externa
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        ' A null or blank CNPJ is stored as an empty identification, just as the CPF was in phase
        ' one.
        If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("pjuCGCCompleto").Value
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For m = 1 To 40
                vtDirfGlo(i, m) = 0
            Next
        Next

        '''''''' OUTROS RENDIMENTOS'''''''''
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
        While Not dsethea.EOF
            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                iRet = fGravaOccor(1)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If
                GoTo Proxima2
            End If

            If Me.opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo Proxima2
                End If
            End If

            ''''''''''''''''''''''''MONTANDO SELECT PARA SUBGRUPOS''''''''''''''''''''''''
            Sql = "SELECT grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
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

            For i = 1 To 13
                For m = 1 To 40
                    vtDirf(i, m) = 0
                Next
            Next

            While Not dsetdet.EOF
                ValCol = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                ' Phase two keeps only first digit 2 with m of 1 or 3, plus digits 4 and 5. There
                ' are no special subgroups, no row 13 and no dependant deductions here.
                i = Month(dsethea.Fields("fihDataPagto").Value)
                m = CShort(Microsoft.VisualBasic.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                p = CShort(Microsoft.VisualBasic.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                If p = 2 Then
                    If m = 1 Then '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Salários"
                        vtDirf(i, m) = ValCol
                    ElseIf m = 3 Then '"Décimo Terceiro Salário"
                        vtDirf(i, m) = ValCol
                    End If
                ElseIf p = 4 Then
                    vtDirf(i, m + 30) = ValCol
                ElseIf p = 5 Then
                    vtDirf(i, m + 20) = ValCol
                End If
                dsetdet.MoveNext()
            End While

            ' Kind 2 tells fGrvDirfCol the rows come from the legal-entity query.
            iRet = fGrvDirfCol(0, 2)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo FimProc
            End If
Proxima2:
            j = j + 1
            Ret = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/6", j * ppc)
            dsethea.MoveNext()
        End While
        iRet = fGrvDirfCol(1, 2)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

        'INCLUSÃO DE BENEFICIÁRIOS EXTERNOS
fim_prc2:
        ' External beneficiaries are selected by company and by the reference year typed in
        ' txeAnoRef; behTipoPessoa 1 marks those identified by CPF.
        Sql = " FROM BENEF_EXT_HEADER"

        If Me.chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next

            Sql = Sql & ")"
        End If
        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 1"
        Qtd = 0

        sAux = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(sAux, , 0)
        If Not dsethea.EOF Then
            Qtd = 0 & dsethea.Fields("c").Value
        End If

        'Não existe Benef Externo com CPF para o parâmetro estabelecido
        If Qtd = 0 Then GoTo NoBenef_ext_cgc

        ppc = 100 / Qtd
        j = 0

        sAux = "SELECT * "
        sAux = sAux & Sql
        ' Sorting by company, branch, retention code, CPF and beneficiary code keeps each
        ' beneficiary's header rows together.
        sAux = sAux & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        sAux = sAux & " behCodBenefExt ASC"
        dsethea = HSIS.BDConexao.Execute(sAux, , 0)

        Ret = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If Me.opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If

        filialAnt = filialAtu
        ' Seta as Variaveis auxiliares com o codigo primeiro cpf, nome e matr externa
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        ' External beneficiaries have no external registration, so their beneficiary code is used
        ' in its place.
        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("behCPF").Value
        End If
        identifAtu = identifAnt
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        For i = 1 To 14
            For m = 1 To 40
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

        '''''''''''''''''''''''''''''''''''
        RendSal = 0
        RendFer = 0
        RendPL = 0
        While Not dsethea.EOF
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                iRet = fGravaOccor(2)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If
                GoTo Proxima3
            End If

            If Me.opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo Proxima3
                End If
            End If

            '''''''''''''''''''''''''''''Montando Select para buscar subgrupos'''''''''''''''''''''''''''''''''''''''''''''
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If
            ' The detail is grouped and sorted by reference month and then subgroup, so all rows
            ' of one month come out together in the loop below.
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
            ''''''''''''''''''''''''''SE CHEGOU ATE AQUI SERÁ FEITO O CALCULO DO INSS'''''''''''''''''

            For i = 1 To 13
                For m = 1 To 40
                    vtDirf(i, m) = 0
                Next
            Next

            DepIR = 0
            DepINSS = 0
            iNrMes = 0

            'zerando variáveis para rendimentos.
            RendSal = 0
            RendFer = 0
            RendPL = 0

            ' iMesBE starts at the first month present, or 0 when the beneficiary has no detail.
            ' The call after the loop still runs in the 0 case.
            If Not dsetdet.EOF Then
                iMesBE = dsetdet.Fields("bedMesRef").Value
            Else
                iMesBE = 0
            End If

            While Not dsetdet.EOF
                ' When the month changes, the month just finished is written through
                ' fGrvDirfExt(0, 1) before iMesBE moves on. For months 3, 3, 5, month 3 is written
                ' on reaching the first 5, and month 5 is written after the loop.
                If iMesBE <> dsetdet.Fields("bedMesRef").Value Then
                    iRet = fGrvDirfExt(0, 1)
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProc
                    End If
                    iMesBE = dsetdet.Fields("bedMesRef").Value
                End If

                ' DepIR and DepINSS are reset at each new month, so a 101 or 108 value does not
                ' carry into another month's column 4 or 34.
                If dsetdet.Fields("bedMesRef").Value <> iNrMes Then
                    DepIR = 0
                    DepINSS = 0
                End If

                ' Here the matrix row is the reference month stored with the detail, not the month
                ' of a payment date.
                i = dsetdet.Fields("bedMesRef").Value

                iNrMes = i

                ValCol = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário"
                    DepIR = ValCol
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Salário"
                    RendSal = If(ValCol > 0, ValCol, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Férias"
                    RendFer = If(ValCol > 0, ValCol, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Participação nos Lucros"
                    If Val(Me.txeAnoRef.Text) < 2013 Then
                        RendPL = If(ValCol > 0, ValCol, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 108 Then
                    '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Outros rendimentos"
                    DepINSS = ValCol
                Else
                    m = CShort(Microsoft.VisualBasic.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                    p = CShort(Microsoft.VisualBasic.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                    If p = 2 Then '"Salário - Tributável Exceto Abono Pecuniário - Mês"
                        vtDirf(i, m) = ValCol
                    ElseIf p = 3 Then '"Salário - Tributação Exclusiva/Definitiva"
                        vtDirf(13, m) = ValCol
                    ElseIf p = 4 Then
                        vtDirf(i, m + 30) = ValCol
                    ElseIf p = 5 Then
                        vtDirf(i, m + 20) = ValCol
                    End If
                End If

                ''''''''''''''''''''''''''''''''GRAVANDO DADOS'''''''''''''''''''''''''''''''''''
                If iNrMes <> 0 Then
                    ' Repeated after every detail row, so by the last row of a month columns 4 and
                    ' 34 hold that month's DepIR and DepINSS whenever columns 1 and 31 are
                    ' positive, whatever order the subgroups came in.
                    i = iNrMes
                    'Diferenciando "rendimento tributável" - exceto "abono pecuniário" salário/férias
                    If vtDirf(i, 1) > 0 Then
                        vtDirf(i, 4) = DepIR
                    End If
                    If vtDirf(13, 1) > 0 Then
                        vtDirf(13, 4) = DepIR
                    End If
                    If vtDirf(i, 31) > 0 Then
                        vtDirf(i, 34) = DepINSS
                    End If
                End If
                dsetdet.MoveNext()
            End While

            'Feito para gravar o último mês com valor.
            iRet = fGrvDirfExt(0, 1)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo FimProc
            End If

Proxima3:
            j = j + 1

            Ret = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/6", j * ppc)

            dsethea.MoveNext()

            ' DoEvents6 lets the form repaint and process messages during long runs.
            DoEvents6()
        End While

        'Feito para gravar o último mês com valor.
        iRet = fGrvDirfExt(1, 1)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

        'Benef. Ext. Juríd. incluido por Rotina de Anuarios'''''''''''''''''''''''''
NoBenef_ext_cgc:
        ' Phase four handles external beneficiaries with behTipoPessoa 2, identified by CNPJ in
        ' behCGC.
        Sql = " FROM BENEF_EXT_HEADER"

        If Me.chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            'Montando a instrução SELECT com todos os códigos da unificação
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next

            Sql = Sql & ")"
        End If
        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(Me.txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 2"
        Qtd = 0

        sAux = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(sAux, , 0)
        If Not dsethea.EOF Then
            Qtd = 0 & dsethea.Fields("c").Value
        End If

        'Não existe Benef Externo com CNPJ para o parâmetro estabelecido
        If Qtd = 0 Then GoTo Fim_prc_Benef_ext

        ppc = 100 / Qtd
        j = 0

        sAux = "SELECT * "
        sAux = sAux & Sql
        sAux = sAux & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        sAux = sAux & " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(sAux, , 0)

        Ret = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If Me.opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If

        filialAnt = filialAtu
        ' Seta as Variaveis auxiliares com o codigo primeiro cpf, nome e matr externa
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("behCGC").Value
        End If
        identifAtu = identifAnt
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        For i = 1 To 14
            For m = 1 To 40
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

        '''''''''''''''''''''''''''''''''''
        While Not dsethea.EOF
            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                iRet = fGravaOccor(2)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If
                GoTo Proxima4
            End If

            If Me.opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo Proxima4
                End If
            End If

            '''''''''''''''''''''''''''''Montando Select para buscar subgrupos'''''''''''''''''''''''''''''''''''''''''''''

            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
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
            ''''''''''''''''''''''''''SE CHEGOU ATE AQUI SERÁ FEITO O CALCULO DO INSS'''''''''''''''''

            For i = 1 To 13
                For m = 1 To 40
                    vtDirf(i, m) = 0
                Next
            Next

            '''''''' OUTROS RENDIMENTOS'''''''''
            While Not dsetdet.EOF
                ValCol = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                ' Unlike phase three there is no month break: every month fills its own row of
                ' vtDirf, and fGrvDirfExt(0, 2) is called once per beneficiary.
                i = dsetdet.Fields("bedMesRef").Value
                m = CShort(Microsoft.VisualBasic.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2))
                p = CShort(Microsoft.VisualBasic.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1))
                If p = 2 Then
                    If m = 1 Then  '"Rendimentos Tributáveis - Exceto Abono Pecuniário - Salários"
                        vtDirf(i, m) = ValCol
                    ElseIf m = 3 Then '"Décimo Terceiro Salário"
                        vtDirf(i, m) = ValCol
                    End If
                ElseIf p = 4 Then
                    vtDirf(i, m + 30) = ValCol
                ElseIf p = 5 Then
                    vtDirf(i, m + 20) = ValCol
                End If

                dsetdet.MoveNext()

                DoEvents6()
            End While

            iRet = fGrvDirfExt(0, 2)

            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo FimProc
            End If
Proxima4:
            j = j + 1

            Ret = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/6", j * ppc)

            dsethea.MoveNext()
        End While

        'Feito para gravar o último mês com valor.
        iRet = fGrvDirfExt(1, 2)

        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

        'Benef. Ext. Juríd. incluido por Rotina de Anuarios
Fim_prc_Benef_ext:

        ' The recordsets are released before the DIRF rows are read back through oDrf.
        If Not (dsethea Is Nothing) Then
            dsethea = Nothing
        End If

        If Not (dsetdet Is Nothing) Then
            dsetdet = Nothing
        End If

        ' fPesqCgcCompl returns the string "-1" on failure, which is why its result is compared as
        ' text.
        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)

        cgcResp = fPesqCgcCompl(filial_resp)
        If Trim(cgcResp) = "-1" Then GoTo FimProc

        ' In single-company mode the disk record count, the cancel flag and the sequence restart
        ' for every run; in global mode they carry over from the previous company.
        If Me.chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            vrRegDisq = 0
            iFim = 0
            vrNrSeq = 0
        End If

        For i = 1 To 13
            For m = 1 To 40
                vtDirf(i, m) = 0
            Next
        Next

        vr_Tp2_Tot = 0

        Qtd = 0

        ' Each pass, in global runs too, reads only the DIRF rows of the company being
        ' processed.
        oDrf.CodEmpresa = sCodEmp

        ' Setting TotalSet before CalcNroRegs makes oDrf count the rows that MontaSet will then
        ' load.
        oDrf.TotalSet = True
        Qtd = oDrf.CalcNroRegs()

        ' With no DIRF rows the company gets message 289 and goes straight to ChecaContinuacao,
        ' which also skips the health-plan phase.
        If Qtd = 0 Then
            Ret = oErr.CR_Msg(289, 16, "Crítica")
            GoTo ChecaContinuacao
        End If

        ppc = 100 / Qtd
        j = 0

        ' MontaSet positions oDrf on its first row; Retorno stays 0 while a row is available and
        ' LeProximo moves forward.
        oDrf.MontaSet()

        Ret = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        iInd = 0

        While oDrf.Retorno = 0
            ' The first row writes the branch header and the retention-code header. For later rows
            ' the code compares the branch and retention code with the previous ones to decide
            ' which groups to close and open.
            If iInd = 0 Then
                iInd = 1
                filial_ant = oDrf.NroFilial
                cdret_ant = oDrf.CodRetencao
                cgcDecl = fPesqCgcCompl(ByVal6(oDrf.NroFilial))
                If Trim(cgcDecl) = "-1" Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If
                filialCGCCompleto = cgcDecl
                iRet = fPesqFil(ByVal6(oDrf.NroFilial))
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If
                iRet = fGeraReg1()
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If

                iRet = fGeraRegCodReceita(oDrf.CodRetencao)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If
            Else
                ' A branch change closes the open retention group with fGeraReg3, may end the
                ' file, and then writes new branch and retention headers for the new branch.
                If oDrf.NroFilial <> filial_ant Then
                    iRet = fGeraReg3()
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProc
                    End If

                    ' With opTpProc(1) each branch gets its own file: the closing record is
                    ' written and sequence numbering restarts at 0. Pushing 1 makes FimAux come
                    ' back to RetTroca1.
                    If Me.opTpProc(1).Value Then
                        iRet = fGeraRegFimDirf()
                        If iRet = -1 Then
                            CR_sResetProgresso()
                            GoTo FimProc
                        End If
                        vrNrSeq = 0
                        pilhaRetorno.Push(1)
                        GoTo FimAux
RetTroca1:
                        ' A cancelled disk swap leaves iFim at -1, and the run goes to Final
                        ' without writing the remaining rows.
                        If iFim = -1 Then GoTo Final
                    End If

                    filial_ant = oDrf.NroFilial
                    cdret_ant = oDrf.CodRetencao
                    cgcDecl = fPesqCgcCompl(ByVal6(oDrf.NroFilial))
                    If Trim(cgcDecl) = "-1" Then
                        CR_sResetProgresso()
                        GoTo FimProc
                    End If
                    filialCGCCompleto = cgcDecl
                    iRet = fPesqFil(ByVal6(oDrf.NroFilial))
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProc
                    End If
                    iRet = fGeraReg1()
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProc
                    End If

                    iRet = fGeraRegCodReceita(oDrf.CodRetencao)
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProc
                    End If
                Else
                    ' Within the same branch, a new retention code closes the previous group and
                    ' opens a new one; cdret_ant is updated only after the header is written.
                    If oDrf.CodRetencao <> cdret_ant Then
                        iRet = fGeraReg3()
                        If iRet = -1 Then
                            CR_sResetProgresso()
                            GoTo FimProc
                        End If

                        iRet = fGeraRegCodReceita(oDrf.CodRetencao)
                        If iRet = -1 Then
                            CR_sResetProgresso()
                            GoTo FimProc
                        End If
                        cdret_ant = oDrf.CodRetencao
                    End If
                End If
            End If

            ' fGeraReg2 writes the detail for each oDrf row, after any headers required by the
            ' breaks above.
            iRet = fGeraReg2()
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo FimProc
            End If

            ' vrRegDisq is set back to 0 each time FimAux opens a new file. Pushing 2 brings
            ' control back to RetTroca2 so the same row's processing continues on the new file.
            If Not Me.opMgDest(0).Value Then 'Para impressora, não corta, pois pode ter numeração contínua...

                'Se o numero for mais de 1900 dá quebra para trocar o disquete
                'esta quebra será em Milésimos. Assim 1900,001 trocará o Disquete
                'Este numeração máxima é devida a limitação das impressoras matriciais
                'que permitem imprimir apenas 80 Colunas por linha.
                '   Porém como estas impressoras imprimem 6 linhas por polegada, temos
                '   6 * 12,5 = 75 Linhas
                '   Assim podemos ter até 1900 Recibos resumidos.

                If vrRegDisq > 1900 Then
                    iRet = fGeraRegFimDirf()
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProc
                    End If
                    pilhaRetorno.Push(2)
                    GoTo FimAux
RetTroca2:
                    If iFim = -1 Then GoTo Final
                End If
            End If

            j = j + 1
            Ret = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/6", j * ppc)

            oDrf.LeProximo()
        End While

        ' The last retention group of the last branch is closed after the loop, since no later
        ' break triggers it.
        iRet = fGeraReg3()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

        'LANÇAMENTO DE BENEF. ASSIST. PLANO PRIV. DE SAUDE EM SUBGRUPOS AUTOMÁTICOS QUE SÃO IDENTIFICADOS PELA TARJA CINZA NO MATRIX,
        'É POSSIVEL INCLUIR MÚLTIPLOS VALORES DA MESMA RUBRICA NA DECLARAÇÃO DE IMPOSTO DE RENDA, A DIFERENÇA PARA O DEMONSTRATIVO FICA À CARGO
        'DE RUBRICA ESPECIAL CADASTRADA PARA EXIBIÇÃO NO MATRIX O RESUMO DOS VALORES
        'ASSIM FACULTAMOS AO USUÁRIO OPTAR POR INCLUIR OU NÃO, O(S) BENEFICIÁRIOS ASS.MÉDICA NA DIRF
        If Me.chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            GoTo ChecaContinuacao
        End If

        'Planos de Saúde Gerais por Prestador

        Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        ' Health-plan amounts are summed per provider, titular CPF, beneficiary CPF, birth date,
        ' person and dependant number, for retention code 0561 and payment dates in the period.
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR"
        Sql = Sql & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO,"
        ' With chkDeclPlanoSaudeGeral unchecked, the DIRF table is joined in so only titulars
        ' already stored with code 0561 for this company are included. When checked, every titular
        ' found is taken.
        If Me.chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
        Else
            Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
        End If

        If Me.chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            'Montando a instrução SELECT com todos os códigos da unificação
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa"

        Sql = Sql & " AND tppCodRetencao ='0561'"
        Sql = Sql & " AND fihCodPessoa = pfuCodPessoa"
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND fihCodPessoa = finCodPessoa"
        Sql = Sql & " AND fihDataCompet = finDataCompet"
        Sql = Sql & " AND fihTipoFolha = finTipoFolha"
        Sql = Sql & " AND fihTipoFolhaSecund = finTipoFolhaSecund"
        Sql = Sql & " AND fihDtInicVigencia = finDtInicVigencia"
        Sql = Sql & " AND fihCaracFolha = finCaracFolha"
        Sql = Sql & " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql = Sql & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND finCodFornecedor = prsCodPrestador"
        ' When P_EmpPrest is not "000" the providers are looked up under the company being
        ' processed; otherwise under "000".
        If P_EmpPrest <> "000" Then
            Sql = Sql & " AND prsCodEmpresa = '" & sCodEmp & "'"
        Else
            Sql = Sql & " AND prsCodEmpresa = '" & P_EmpPrest & "'"
        End If
        If Me.chkDeclPlanoSaudeGeral.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " AND drfCodEmpresa = '" & sCodEmp & "'"
            Sql = Sql & " AND finBenefCPFTitular = drfIdentificacao"
            Sql = Sql & " AND drfCodRetencao = '0561'"
        End If

        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        Sql = Sql & " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"
        Sql = Sql & " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente"

        dsethea = HSIS.BDConexao.Execute(Sql, , 0)

        If dsethea.EOF Then GoTo ChecaContinuacao
        Ret = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        Qtd = 0
        ' Rows are counted by walking the recordset, and the query is then run again so reading
        ' starts from the first row.
        While Not dsethea.EOF
            Qtd = Qtd + 1
            dsethea.MoveNext()
        End While

        ppc = 100 / Qtd
        j = 0

        dsethea = HSIS.BDConexao.Execute(Sql, , 0)

        ' The payments header is written once, then the operator record for the first provider;
        ' later providers get their own operator record at each provider break.
        iRet = fGeraRegIndPagPlanoPrivAssMed()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

        iRet = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

        ' Rows are grouped by provider CNPJ in sCGCAux and titular CPF in sCPFAux; a row that
        ' matches both joins the group being built in vtRegBenef.
        sCGCAux = dsethea.Fields("prsCGCCompleto").Value
        sCPFAux = dsethea.Fields("finBenefCPFTitular").Value

        'Se tem apenas um descritor.....
        ReDim vtRegBenef(0)
        ' The two ReDims leave a fresh array: index 0 is unused, index 1 is the titular, and
        ' dependants are added from index 2 on.
        ReDim vtRegBenef(1)
        iBenef = 0
        While Not dsethea.EOF
            ' When txNRegistros is above 0, rows from that count on show numbered monitoring
            ' messages with the person, CPFs and CNPJs being compared.
            If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                MsgBox6("Display 1 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
            End If
            If dsethea.Fields("finBenefCPFTitular").Value = sCPFAux And sCGCAux = dsethea.Fields("prsCGCCompleto").Value Then
                ' A row whose beneficiary CPF equals the titular's is the titular's own cost,
                ' added to entry 1 with no dependency relation.
                If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then
                    If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 2 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                    vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(1).RelDepend = ""
                    vtRegBenef(1).Proc = 0
                ElseIf Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then
                    If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 3 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    ' Age on DtFinal is the year difference, less one when the birthday of that
                    ' year falls after DtFinal, compared as yyyy/mm/dd strings. Born 2000-07-15
                    ' with DtFinal 2014-12-31 gives 14. Born 2001-03-10 with DtFinal 2014-02-28
                    ' gives 13 minus 1, that is 12.
                    iNrAni = DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    If Format6(DateAdd6("yyyy", iNrAni, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd", 0, 0) > Format6(DtFinal, "yyyy/mm/dd", 0, 0) Then
                        iNrAni = iNrAni - 1
                    End If

                    If iNrAni < 0 Then
                        iNrAni = 0
                    End If

                    ' Dependants under 18 get their own entry even without a CPF.
                    If iNrAni < 18 Then
                        If iBenef < 2 Then
                            iBenef = 2
                            ReDim Preserve vtRegBenef(iBenef)
                        Else
                            bNovoBenef = False
                            ' Existing dependant entries are searched from index 2 by CPF, birth
                            ' date and name; bNovoBenef becomes True when one matches, and that
                            ' entry is then added to.
                            For i = 2 To UBound6(vtRegBenef, 1)
                                CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                vrDtNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                nomeDepend = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                If CPFBenef = vtRegBenef(i).CPF And vrDtNasc = vtRegBenef(i).DataNasc And nomeDepend = vtRegBenef(i).Nome Then
                                    iBenef = i
                                    bNovoBenef = True
                                    Exit For
                                End If
                            Next
                            If Not bNovoBenef Then
                                ' With no match the array grows by one: entries 2 and 3 already in
                                ' use put the new dependant at 4.
                                iBenef = UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(iBenef)
                            End If
                        End If

                        vtRegBenef(iBenef).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(iBenef).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(iBenef).Valor = vtRegBenef(iBenef).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(iBenef).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(iBenef).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(iBenef).Proc = 0
                        ' The titular's CPF and name are filled even when the titular has no row
                        ' of their own with the provider.
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                        If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                            MsgBox6("Display 4 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                        End If
                        If iBenef < 2 Then
                            iBenef = 2
                            ReDim Preserve vtRegBenef(iBenef)
                        Else
                            bNovoBenef = False
                            For i = 2 To UBound6(vtRegBenef, 1)
                                CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                                vrDtNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                nomeDepend = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                If CPFBenef = vtRegBenef(i).CPF And vrDtNasc = vtRegBenef(i).DataNasc And nomeDepend = vtRegBenef(i).Nome Then
                                    iBenef = i
                                    bNovoBenef = True
                                    Exit For
                                End If
                            Next
                            If Not bNovoBenef Then
                                iBenef = UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(iBenef)
                            End If
                        End If
                        vtRegBenef(iBenef).CPF = "" & dsethea.Fields("finBenefCPF").Value
                        vtRegBenef(iBenef).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(iBenef).Valor = vtRegBenef(iBenef).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(iBenef).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                        vtRegBenef(iBenef).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                        vtRegBenef(iBenef).Proc = 0
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    Else
                        If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                            MsgBox6("Display 5 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                        End If
                        ' A dependant aged 18 or more without a CPF has the amount added to the
                        ' titular's entry.
                        vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                        vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    End If
                ElseIf Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                    If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 6 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    If iBenef < 2 Then
                        iBenef = 2
                        ReDim Preserve vtRegBenef(iBenef)
                    Else
                        bNovoBenef = False
                        For i = 2 To UBound6(vtRegBenef, 1)
                            CPFBenef = "" & dsethea.Fields("finBenefCPF").Value
                            vrDtNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            nomeDepend = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            If CPFBenef = vtRegBenef(i).CPF And vrDtNasc = vtRegBenef(i).DataNasc And nomeDepend = vtRegBenef(i).Nome Then
                                iBenef = i
                                bNovoBenef = True
                                Exit For
                            End If
                        Next
                        If Not bNovoBenef Then
                            iBenef = UBound6(vtRegBenef, 1) + 1
                            ReDim Preserve vtRegBenef(iBenef)
                        End If
                    End If

                    vtRegBenef(iBenef).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(iBenef).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(iBenef).Valor = vtRegBenef(iBenef).Valor + dsethea.Fields("VLR").Value
                    vtRegBenef(iBenef).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(iBenef).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                    vtRegBenef(iBenef).Proc = 0
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                Else
                    'Não possui nem CPF do beneficiário nem DtNascimento
                    If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 7 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    ' With neither a birth date nor a CPF, the amount goes to the titular.
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                End If
            Else
                If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                    MsgBox6("Display 8 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                End If
                'Grava o último antes da quebra...
                iRet = fGeraRegBenefAssMed()
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProc
                End If

                sCPFAux = dsethea.Fields("finBenefCPFTitular").Value
                If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                    MsgBox6("Display 9 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                End If
                ' A new provider CNPJ also gets its operator record before its first titular group
                ' starts.
                If dsethea.Fields("prsCGCCompleto").Value <> sCGCAux Then
                    If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 10 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    If CDbl(txNRegistros.Text) > 0 And j >= CDbl(txNRegistros.Text) Then
                        MsgBox6("Display 11 CodPessoa:" & dsethea.Fields("finCodPessoa").Value & " CPF:" & dsethea.Fields("finBenefCPFTitular").Value & "/" & sCPFAux & " Cnpj Prest." & dsethea.Fields("prsCGCCompleto").Value & "/" & sCGCAux, MsgBoxStyle.Critical, "Monitoramento")
                    End If
                    iRet = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProc
                    End If

                    sCGCAux = dsethea.Fields("prsCGCCompleto").Value
                End If
                'Se tem apenas um descritor.....
                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)
                iBenef = 0
                ' The loop continues without MoveNext, so the same row is examined again; it now
                ' matches the new keys and enters the fresh vtRegBenef. j is not advanced for that
                ' pass.
                Continue While
            End If
            j = j + 1
            Ret = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 6/6 Reg.: " & j, j * ppc)
            dsethea.MoveNext()
        End While
        ' The last group gathered is written after the loop, since no later break writes it.
        iRet = fGeraRegBenefAssMed()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If

ChecaContinuacao:
        ' In global mode control goes back to AnaliseEmpresa for the next code; once the list is
        ' used up it ends at Continua.
        If Me.chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then GoTo AnaliseEmpresa
Continua:
        ' The closing record is written once, after all companies, so a global run produces a
        ' single file.
        iRet = fGeraRegFimDirf()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo FimProc
        End If
' Final is also reached after a cancelled disk swap, which skips the closing record at Continua.
Final:
        CR_sResetProgresso()
        Me.Refresh()

        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")
        ' The occurrence report runs only when lgOcorr is 1; it was reset to 0 before the company
        ' loop and cleared per company in single-company mode.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)

            If Me.chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                ' In single-company mode the report shows only that company's occurrences; in
                ' global mode it shows every company.
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If
            ' Doubling the apostrophes keeps a company name with an apostrophe from ending the
            ' quoted formula string early.
            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrocdf", False, 0)

            If Not Report1.Action(1) Then
                Ret = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If

' Every exit path, successful or failed, ends here: progress is reset, an open file is closed and
' the mouse pointer is restored.
FimProc:
        CR_sResetProgresso()
        Me.Refresh()

        If iArqAberto = -1 Then
            FileClose6(ArqMagto)
        End If

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        Exit Sub

TratErro:

        ' Error 32755 comes from cancelling the file dialog; the run ends without touching the
        ' file.
        If Err.Number = 32755 Then
            Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        ' For a later file, errors 71 and 76 end the run; for the first file, they send the user
        ' back to SalvaArq to choose another path.
        If iDisq > 1 Then
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo FimProc
            Else
                If Err.Number = 76 Then
                    MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                    GoTo FimProc
                End If
            End If
        ElseIf Err.Number = 71 Then
            MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
            Resume SalvaArq
        End If

        If Err.Number = 76 Then 'Caminho inexistente
            MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
            Resume SalvaArq
        End If

        ' CR_TrataErros decides the outcome: 4 retries the failing statement, 5 continues with the
        ' next one, and any other value ends the run at FimProc.
        Ret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF Ln.: " & CStr(iLn))
        Select Case Ret
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        Resume FimProc
        Resume

FimAux:

        ' FimAux closes the current file and clears the flag first, so a cancel here leaves
        ' nothing open for FimProc to close.
        If iArqAberto = -1 Then
            FileClose6(ArqMagto)
        End If
        iArqAberto = 0

        ' Pede a troca do disquete.
        If Me.opMgDest(2).Value Then
            ' Only the floppy destination asks for a new disk. Cancel sets iFim to -1 and skips
            ' opening a new file, and the return label then jumps to Final.
            Ret = MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
            If Ret = MsgBoxResult.Cancel Then
                iFim = -1
                GoTo OutroLoop
            End If
            iFim = 0
        Else
            iFim = 0
        End If

        ' iDisq numbers the new file and also tells TratErro that a failure now concerns a file
        ' after the first.
        iDisq = iDisq + 1

        If Me.opMgDest(1).Value Or Me.opTpProc(1).Value Then
            ' The three-digit suffix is replaced with the new counter: with iDisq 3, DIRF.TXT.002
            ' becomes DIRF.TXT.003. Other modes reopen the same name.
            sArquivo = Mid(sArquivo, 1, Len6(sArquivo) - 3)
            sArquivo = sArquivo & Format6(iDisq, "000", 0, 0)
        End If

        ArqMagto = FreeFile6(0)

        ' The new file is opened for output under a fresh file number, and the record count for
        ' the file-size limit starts again at 0.
        FileOpen6(ArqMagto, sArquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)

        iArqAberto = -1
        vrRegDisq = 0

OutroLoop:

        ' pilhaRetorno acts as a return-address stack for the jump to FimAux. A 1 resumes at
        ' RetTroca1 (branch change) and a 2 at RetTroca2 (record limit). Arriving here with an
        ' empty stack raises error 3, which TratErro handles.
        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' The popped value picks the label to resume at; RetTroca1 and RetTroca2 each check iFim
        ' before carrying on.
        Select Case pilhaRetorno.Pop
            Case 1
                GoTo RetTroca1
            Case 2
                GoTo RetTroca2
        End Select
    End Sub
End Class
