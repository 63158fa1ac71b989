' Validates the DIRF parameter tabs, asks for an output file, then builds a DIRF text file for one
' company or, in global mode, for each company in a comma list. For each company, four collection
' phases read two kinds of source. Payroll headers cover individuals and legal entities, and
' external-beneficiary headers cover both kinds as well. Each phase sums rubrics per subgroup into
' the shared vtDirf month grid and hands it to fGrvDirfCol or fGrvDirfExt. A fifth phase walks the
' stored oDrf set and writes records through the fGeraReg helpers, and an optional sixth adds
' health-plan beneficiary records. File splits jump to trocadisq and come back through the stack
' s, and errors land in TrataErro.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VBRUN
Partial Class f76Dirf2010ES
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Runs as one long GoTo-driven routine. Validation exits early with the offending tab selected
    ''' and its field focused. After the file is opened, every failure must pass through sai, so the
    ''' progress bar is reset, the cursor restored and the file closed. Helpers signal failure by
    ''' returning -1, or the string "-1" for the CGC lookups, and each such result is routed to sai.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click

        ' Return-address stack for the trocadisq block: callers push 1 or 2 before jumping there,
        ' and the value popped at L90 decides whether control resumes at L82 or at L87.
        Dim s As New Stack(Of Int32)

        Dim stName As String = ""
        ' cont_disq is -1 exactly while arqmagto is open; sai, TrataErro and trocadisq test it
        ' before closing the file, and L20 sets it back to 0 before the dialog.
        Dim cont_disq As Int16
        ' flagarq becomes -1 when the user cancels a disk swap; the return points L82 and L87 then
        ' jump to trocadeempresa, so no further records are written.
        Dim flagarq As Int16
        ' nro_disq numbers the output files from 1; TrataErro uses it to decide whether a drive
        ' error may go back to the file dialog (first file) or must end the run.
        Dim nro_disq As Int16
        Dim iRetorno As Int16
        Dim i As Int16
        Dim qtd_linha As Int32
        Dim percent As Single
        Dim iRet As Int16
        Dim indice_vetor, qtd_ocorr As Int16
        Dim valor As Double
        Dim indice_peq As Int16
        Dim vrDedDep As Double
        Dim StringNomeArquivo As String = ""
        Const NomeArquivo As String = "DIRF.TXT"
        Dim mes_ant As Int16
        Dim indice As Int32
        Dim cript_empresa As String = ""
        Dim StSql As String = ""
        Dim cgcPlanoPrivAssMed As String = ""
        Dim cpfPlanoPrivAssMed As String = ""
        Dim AnoCom As Int16
        Dim aux_cpf As String = ""
        Dim aux_nasc As Object = Nothing
        Dim achei As Boolean
        Dim nome_dep As String = ""
        Dim msg As String = ""
        ' sfase records how far the routine got and is passed to CR_TrataErros inside the error
        ' text; it is assigned only up to the end of the first collection phase, so failures in
        ' later phases report the last value set.
        Dim sfase As Int16

        On Error GoTo TrataErro

        sfase = 0

        ' The reference year must lie between 2010 and 9999; Val returns 0 for non-numeric text,
        ' so such input fails this test too.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            iRetorno = oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' Choosing opGrupo(1) requires a group denomination. Choosing opGrupo(0) fixes vrCodGrupo
        ' at 7; otherwise vrCodGrupo keeps whatever value the form already holds. vrCodGrupo
        ' filters GRUPAMENTO_RUBRICA in every detail query below.
        If opGrupo(1).Value Then
            If Trim(txDenomGrupo.Text) = "" Then
                iRetorno = oErr.CR_Msg(24, vbInformation, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        If opGrupo(0).Value Then
            vrCodGrupo = 7
        End If

        If Trim(txNomeResp.Text) = "" Then
            iRetorno = oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 3
            txNomeResp.SetFocus()
            Exit Sub
        End If

        ' A CPF that is not 11 characters long, or is 11 long but rejected by CR_fCalcDgCPF, does
        ' not block generation by itself. The user is asked to confirm, and only an answer other
        ' than Yes sends focus back to the field.
        cript_empresa = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        If Len6(cript_empresa) = 11 Then
            If Not oLib.CR_fCalcDgCPF(cript_empresa) Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 3
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                SSTab1.Tab = 3
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        ' The phone must be written as area code, dash, number, with both parts numeric. For
        ' example, '12-3456789' gives InStr 3, dddTelefResp '12' and nroTelefResp '3456789'; Mid
        ' with length Len6 simply takes the rest of the text.
        i = InStr(txTel.Text, "-")
        If i = 0 Then
            iRetorno = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        If Not IsNumeric6(Mid(txTel.Text, 1, i - 1)) Then
            iRetorno = oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        If Not IsNumeric6(Mid(txTel.Text, i + 1, Len6(txTel.Text))) Then
            iRetorno = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If
        dddTelefResp = Mid(txTel.Text, 1, i - 1)
        nroTelefResp = Mid(txTel.Text, i + 1, Len6(txTel.Text))

        ' The extension is optional, but when filled it must be numeric.
        If Trim(txRamalResp.Text) <> "" Then
            If Not IsNumeric6(Trim(txRamalResp.Text)) Then
                iRetorno = oErr.CR_Msg(24, vbInformation, "Crítica")
                SSTab1.Tab = 3
                txRamalResp.SetFocus()
                Exit Sub
            End If
        End If

        ' The fax is optional and follows the same dash rule as the phone, yet only the part after
        ' the dash is kept in nrofaxResp; a blank fax stores an empty string.
        If Trim(txFax.Text) = "" Then
            nrofaxResp = ""
        Else
            i = InStr(txFax.Text, "-")
            If i = 0 Then
                iRetorno = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not IsNumeric6(Mid(txFax.Text, 1, i - 1)) Then
                iRetorno = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            If Not IsNumeric6(Mid(txFax.Text, i + 1, Len6(txFax.Text))) Then
                iRetorno = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            nrofaxResp = Mid(txFax.Text, i + 1, Len6(txFax.Text))
        End If

        ' An event date is demanded only when the first situation option is not selected.
        If Not opSitDecl(0).Value Then
            If Not IsDate6(txeDataEvento.FormattedText) Then
                iRetorno = oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The second CPF, on the same tab as the event date, goes through the same
        ' confirm-when-in-doubt rule as the first.
        cript_empresa = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If Len6(cript_empresa) = 11 Then
            If Not oLib.CR_fCalcDgCPF(cript_empresa) Then
                If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 4
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> vbYes Then
                SSTab1.Tab = 4
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

        ' Both amount fields must be numeric before any file work starts; this method does not
        ' read them again.
        If Not IsNumeric6(txVal.Text) Then
            iRetorno = oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If


        If Not IsNumeric6(txValAnualMinimo.Text) Then
            iRetorno = oErr.CR_Msg(24, vbInformation, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If


        sfase = 1
        ' Checking the abono option needs an explicit Yes; declining leaves the user on tab 1
        ' without generating anything.
        If chkTratamAbono.Value = CheckBoxConstants.vbChecked Then

            msg = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            msg = msg & " limites e exigências estabelecidos para declaração na DIRF."
            msg = msg & " Você confirma a escolha?"

            If MsgBox6(msg, vbYesNo, "Abono Pecuniário") <> vbYes Then
                SSTab1.Tab = 1
                Exit Sub
            End If

        End If

        SSTab1.Tab = 0


        ' Subgroup 508 must exist for the rubric company and the chosen group even when no rubric
        ' is linked; a blank name stops the run before the file dialog opens.
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)
        If Trim(sDenomOutrRend) = "" Then
            MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", vbCritical, "Geração DIRF")
            Exit Sub
        End If

        ' In global mode the company list gets a trailing comma, so the parser at L30 finds a
        ' terminator after the last code.
        If chkGlobal.Value = CheckBoxConstants.vbChecked Then

            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, 1)
            sListaEmp = sListaEmp & ","

        End If

        sfase = 2

' L20 is the re-entry point used by TrataErro after a drive error on the first file: the dialog is
' shown again and the file reopened.
L20:

        cont_disq = 0
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = NomeArquivo
        oCmDialog.FileName = NomeArquivo
        oCmDialog.InitDir = ""
        ' With CancelError set, cancelling the save dialog raises error 32755, which TrataErro
        ' treats as a silent exit.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2

        ' The form is repainted after the dialog closes and before the long work starts.
        DoEvents6()
        Me.Refresh()

        stName = oCmDialog.FileName
        ' Only the first character of the chosen path is checked. Destinations 0 and 1 must not
        ' start with A or B, while destination 2 must start with one of them.
        StringNomeArquivo = VB.Left(stName, 1)

        If opMgDest(0).Value Or opMgDest(1).Value Then
            If StringNomeArquivo = "A" Or StringNomeArquivo = "B" Then
                iRetorno = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        If opMgDest(2).Value Then
            If StringNomeArquivo <> "A" And StringNomeArquivo <> "B" Then
                iRetorno = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        sfase = 3

        If stName = "" Then
            Exit Sub
        End If

        ' For destination 1 or process type 1, the first file gets the suffix .001. trocadisq
        ' later replaces the last three characters with the next sequence number, so
        ' 'DIRF.TXT.001' becomes 'DIRF.TXT.002'.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            stName = stName & ".001"
        End If
        nro_disq = 1

        ' The file is opened for output with record length 1000, replacing any existing file.
        ' cont_disq is set to -1 so every exit path knows to close it.
        arqmagto = FreeFile6(0)
        FileOpen6(arqmagto, stName, OpenMode.Output, , , 1000)
        cont_disq = -1
        Me.MousePointer = MousePointerConstants.vbHourglass

        sfase = 4
        ' Dependant-deduction loading runs once per run, before any company. A -1 from it, or from
        ' fMontaProcUnif when unified processing is on, goes straight to sai.
        iRet = fCargaDedDep()
        If iRet = -1 Then
            GoTo sai
        End If

        sfase = 5
        If chkProcUnif.Value = CheckBoxConstants.vbChecked Then
            iRet = fMontaProcUnif()
            If iRet = -1 Then
                GoTo sai
            End If
        End If


        ' Global mode clears all stored DIRF and occurrence rows once here. Single-company mode
        ' instead clears only its own company just before collection.
        sfase = 6
        If chkGlobal.Value = CheckBoxConstants.vbChecked Then
            Call oDrfOcor.ExcluiGeral()
            Call oDrf.ExcluiGeral()
        End If

        ' These counters are reset once before the company loop, so in global mode record
        ' sequence, per-file record count and the occurrence flag carry across companies into one
        ' output. Single-company mode resets vrRegDisq, flagarq and vrNrSeq again before writing.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        flagarq = 0
        vrNrSeq = 0

        sfase = 7
' Each pass takes the next company. With sListaEmp '001,002,', the first pass finds the comma at 4
' and takes '001'. The second finds 8 and takes '002'. The third starts at 9, finds none and jumps
' to troca_empresa1. Without global mode the session company is used and the pass runs once.
L30:

        If chkGlobal.Value = CheckBoxConstants.vbChecked Then
            iIndEmp = iIndEmp + 1
            i = InStr(iIndEmp, sListaEmp, ",")
            If i = 0 Then
                GoTo troca_empresa1
            End If
            sCodEmp = Mid(sListaEmp, iIndEmp, i - iIndEmp)
            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = i
        Else
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = HSIS.CodEmpresa
        End If

        sfase = 8
        ' fPesqPrDirfEmp and fPesqPrDirfFil are called for the current sCodEmp; a -1 from either
        ' resets the progress bar and aborts the whole run, not just this company.
        iRetorno = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        iRet = fPesqPrDirfEmp()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

        sfase = 9
        iRet = fPesqPrDirfFil()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If


        ' Single-company mode deletes this company's stored DIRF and occurrence rows and resets
        ' lgOcorr before collecting new ones.
        sfase = 10
        If chkGlobal.Value = CheckBoxConstants.vbUnchecked Then
            oDrfOcor.CodEmpresa = sCodEmp
            oDrfOcor.Exclui()
            oDrf.CodEmpresa = sCodEmp
            oDrf.Exclui(0)
            lgOcorr = 0
        End If


        sfase = 11
        ' Phase 1 query body, shared by the count and the data select. It takes payroll headers of
        ' individuals (tppTipoFisJur 1) that have a retention code, a contract started by DtFinal
        ' and a payment date between dtInicio and DtFinal.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"

        ' With unified processing, all companies in tbEmpUnif are ORed together; entries '001' and
        ' '002' yield WHERE (fihCodEmpresa = '001' OR fihCodEmpresa = '002').
        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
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
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 1"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        ' For this CustomID, headers whose secondary payroll type is in the listed set are left
        ' out; the same filter appears in each phase that reads FICHAFINANC_HEADER.
        If HSIS.CustomID = "CST0071" Then
            Sql = Sql & " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        ' FICHAFINANC_HEADER
        qtd_linha = 0
        ' The count is taken first so the progress bar can step per header. Prefixing '0' turns a
        ' null count into 0.
        StSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(StSql)
        sfase = 12
        If Not dsethea.EOF Then
            qtd_linha = 0 & dsethea.Fields("c").Value
        End If
        ' With no individual headers, the rest of phase 1, including its final fGrvDirfCol call,
        ' is skipped.
        If qtd_linha = 0 Then
            GoTo L42
        End If

        sfase = 13
        ' percent is the progress share per header, for example 100 / 40 = 2.5 for 40 headers.
        percent = 100 / qtd_linha
        indice = 0

        StSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        StSql = StSql & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        StSql = StSql & " PESSOA_FISICA.pfiCPFNumeroDigito"
        StSql = StSql & Sql
        ' Ordering by company, retention code, CPF, person and payment date keeps each person's
        ' headers together and in payment order within a retention code.
        StSql = StSql & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        StSql = StSql & " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(StSql)

        sfase = 14
        iRetorno = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        sfase = 15
        ' The branch used is either the header's own branch or, when opRegRec(0) is not selected,
        ' its mapping in vtRegRec.
        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If

        sfase = 16
        ' The previous-key fields are seeded from the first row, so they already hold its branch,
        ' retention code, person, name, external registration and CPF when the loop starts.
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("tppCodRetencao").Value
        codPesAnt = dsethea.Fields("fihCodPessoa").Value
        nomeAnt = dsethea.Fields("mteNomeExtenso").Value
        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value
        ' A blank or null CPF seeds identifAnt with an empty string; identifAtu starts equal to
        ' it.
        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
        End If
        identifAtu = identifAnt

        ' vtDirfGlo (rows 1 to 14, columns 1 to 30) and the monthly INSS and mesAnt/mes13 fields
        ' are cleared once at the start of the phase rather than per header.
        For i = 1 To 14
            For indice_vetor = 1 To 30
                vtDirfGlo(i, indice_vetor) = 0
            Next indice_vetor
        Next i

        For i = 1 To 12
            vtDedINSS(1, i) = 0
            vtDedINSS(2, i) = 0
        Next i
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

        sfase = 17
        Do While Not dsethea.EOF

            ' Headers without a CPF are not declared: fGravaOccor(1) logs them and the loop moves
            ' on through L41. Only a -1 from it aborts the run.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                iRet = fGravaOccor(1)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo sai
                Else
                    GoTo L41
                End If
            End If

            sfase = 18
            ' Se Situação do Estabelecimento for próprio.
            If opSitEst(3).Value = True Then
                ' With opSitEst(3) chosen, headers of branches marked 'N' in vtSitEst are skipped
                ' entirely.
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo L41
                End If
            End If

            sfase = 19
            ' The detail query sums the header's rubrics per subgroup of group vrCodGrupo, matched
            ' on all six header key fields. Each amount is weighted by grrFatorMultipl /
            ' grrFatorDivisao, so 1500 with factor 1/1 adds 1500 and with -1/1 subtracts it. For
            ' BDClasse 4 the value is cast to double first.
            Sql = "SELECT grrCodSubGrupo,"

            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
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

            dsetdet = HSIS.BDConexao.Execute(Sql)

            ' vtDirf holds one header's figures in columns 1 to 30. Rows 1 to 12 are payment
            ' months; row 13 receives subgroups 3xx and the type-4 transfer below.
            For i = 1 To 13
                For indice_vetor = 1 To 30
                    vtDirf(i, indice_vetor) = 0
                Next indice_vetor
            Next i

            vrDedDep = 0
            DedTotINSS = 0
            DedParcINSS = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0

            sfase = 20
            Do While Not dsetdet.EOF
                ' CR_fFormataValor receives '0' prefixed to the sum, so a null sum becomes 0.
                valor = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                ' Subgroups 101 to 106 feed scalar fields instead of the grid. Subgroups 104, 105
                ' and 106 are clamped at zero, so a net negative sum is stored as 0.
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    vrDedDep = valor
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                    DedTotINSS = valor
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                    DedParcINSS = valor
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = If(valor > 0, valor, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(valor > 0, valor, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    RendPL = If(valor > 0, valor, 0)
                Else
                    ' Other subgroups are split by their three-digit form: the first digit chooses
                    ' the target and the last two the column. Thus 215 sets vtDirf(month, 15), 305
                    ' sets vtDirf(13, 5) and 507 sets vtDirf(month, 27). First digits 1, 4 and
                    ' above 5 are ignored. Column 20 + n stays inside the cleared columns only for
                    ' 501 to 510.
                    i = CShort(Month(dsethea.Fields("fihDataPagto").Value))
                    indice_peq = VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                    qtd_ocorr = VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)
                    If qtd_ocorr = 2 Then
                        vtDirf(i, indice_peq) = valor
                    ElseIf qtd_ocorr = 3 Then
                        vtDirf(13, indice_peq) = valor
                    ElseIf qtd_ocorr = 5 Then
                        vtDirf(i, indice_peq + 20) = valor
                    End If
                End If
                sfase = 21
                dsetdet.MoveNext()
            Loop

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Transferir Rendimentos  Salario, Férias e P.Lucro para o Mês 13
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            sfase = 22
            ' The month is taken again because the clearing loop leaves i at 14 when a header
            ' yields only subgroups 101 to 106.
            i = CShort(Month(dsethea.Fields("fihDataPagto").Value))

            sfase = 23
            ' For folha type 4 the month's values in columns 1, 2, 3, 5, 6 and 7 are moved onto
            ' row 13 and cleared from the month. Column 4 is left out because it is assigned from
            ' vrDedDep just below.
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

            sfase = 24
            ' When no subgroup 101 amount exists, the dependant deduction falls back to the
            ' header's dependant count times the monthly value in vtDedDep. For example, 2
            ' dependants paid in month 3 give 2 * vtDedDep(3).
            If vrDedDep = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                vrDedDep = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            sfase = 25
            ' The deduction goes into column 4 only on rows whose column 1 is positive, checked
            ' separately for the payment month and for row 13. For a type-4 payroll the month row
            ' was just cleared, so only row 13 receives it.
            If vtDirf(i, 1) > 0 Then
                vtDirf(i, 4) = vrDedDep
            End If
            If vtDirf(13, 1) > 0 Then
                vtDirf(13, 4) = vrDedDep
            End If

            sfase = 26
            ' fGrvDirfCol(0, 1) is called once per declared header with that header's grid. After
            ' the loop, fGrvDirfCol(1, 1) is called once more, so the last person is handled too.
            ' The second argument is 1 here and 2 in the legal-entity phase.
            iRet = fGrvDirfCol(0, 1)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
' L41 is reached both after processing and after a skip, so the progress count matches the header
' count taken above.
L41:
            indice = indice + 1
            iRetorno = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/6", indice * percent)
            sfase = 27
            dsethea.MoveNext()
        Loop

        iRet = fGrvDirfCol(1, 1)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

L42:
        ' Phase 2 mirrors phase 1 for legal entities (tppTipoFisJur 2), identified by
        ' pjuCGCCompleto. It does not join TIPOFOLHA, so no payroll-type filter and no type-4
        ' transfer apply. L42 is also the target when phase 1 finds no headers.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"

        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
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

        qtd_linha = 0
        StSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(StSql)
        If Not dsethea.EOF Then
            qtd_linha = 0 & dsethea.Fields("c").Value
        End If
        If qtd_linha = 0 Then
            GoTo L52
        End If

        percent = 100 / qtd_linha
        indice = 0

        StSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        StSql = StSql & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        StSql = StSql & " PESSOA_JURIDICA.pjuCGCCompleto"

        StSql = StSql & Sql
        StSql = StSql & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        StSql = StSql & " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(StSql)
        iRetorno = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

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
        If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("pjuCGCCompleto").Value
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For indice_vetor = 1 To 30
                vtDirfGlo(i, indice_vetor) = 0
            Next indice_vetor
        Next i

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While Not dsethea.EOF

            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                iRet = fGravaOccor(1)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo sai
                Else
                    GoTo L51
                End If
            End If

            ' Se Situação do Estabelecimento for próprio.
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo L51
                End If
            End If
            Sql = "SELECT grrCodSubGrupo,"

            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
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

            dsetdet = HSIS.BDConexao.Execute(Sql)

            For i = 1 To 13
                For indice_vetor = 1 To 30
                    vtDirf(i, indice_vetor) = 0
                Next indice_vetor
            Next i

            ' For legal entities only the monthly 2xx columns 1 and 3 and the 5xx columns are
            ' kept. Subgroups 101 to 106 and 3xx are ignored, and no dependant deduction is added.
            Do While Not dsetdet.EOF
                valor = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                i = CShort(Month(dsethea.Fields("fihDataPagto").Value))
                indice_peq = VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2)
                qtd_ocorr = VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1)
                If qtd_ocorr = 2 Then
                    If indice_peq = 1 Then 'Rendimento Tributável
                        vtDirf(i, indice_peq) = valor
                    ElseIf indice_peq = 3 Then 'IRRF
                        vtDirf(i, indice_peq) = valor
                    End If
                ElseIf qtd_ocorr = 5 Then 'outros
                    vtDirf(i, indice_peq + 20) = valor
                End If
                dsetdet.MoveNext()
            Loop
            ' Each legal-entity header goes to fGrvDirfCol with type 2, and the call after the
            ' loop uses flag 1 as in phase 1.
            iRet = fGrvDirfCol(0, 2)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
L51:
            indice = indice + 1
            iRetorno = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/6", indice * percent)
            dsethea.MoveNext()
        Loop

        iRet = fGrvDirfCol(1, 2)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

L52:
        ' Phase 3 reads external beneficiaries who are individuals (behTipoPessoa 1), selected by
        ' the reference year typed on the form rather than by payment dates.
        Sql = " FROM BENEF_EXT_HEADER"

        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
            Sql = Sql & ")"
        End If

        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 1"

        qtd_linha = 0
        StSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(StSql)
        If Not dsethea.EOF Then
            qtd_linha = 0 & dsethea.Fields("c").Value
        End If
        If qtd_linha = 0 Then
            GoTo L61
        End If

        percent = 100 / qtd_linha
        indice = 0

        StSql = "SELECT * "
        StSql = StSql & Sql
        ' Ordered by company, branch, retention code, CPF and beneficiary code, so each
        ' beneficiary's header follows the others of the same branch and retention code.
        StSql = StSql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        StSql = StSql & " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(StSql)
        iRetorno = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If

        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        ' External beneficiaries have no external registration, so their beneficiary code also
        ' fills matrExtAnt.
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt
        If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("behCPF").Value
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For indice_vetor = 1 To 30
                vtDirfGlo(i, indice_vetor) = 0
            Next indice_vetor
        Next i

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

            ' Beneficiaries without a CPF are logged through fGravaOccor(2) and skipped.
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                iRet = fGravaOccor(2)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo sai
                Else
                    GoTo L53
                End If
            End If

            ' Se Situação do Estabelecimento for próprio.
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo L53
                End If
            End If

            ' Details are summed per reference month and subgroup, ordered by month and then
            ' subgroup, so within a month subgroup 101 arrives before the 2xx amounts.
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"

            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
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

            dsetdet = HSIS.BDConexao.Execute(Sql)

            For i = 1 To 13
                For indice_vetor = 1 To 30
                    vtDirf(i, indice_vetor) = 0
                Next indice_vetor
            Next i

            ' mes_ant tracks the month of the previous detail row. iMesBE tracks the month whose
            ' figures are still pending for fGrvDirfExt; it is taken from the first row, or is 0
            ' when there are no details.
            vrDedDep = 0
            mes_ant = 0
            RendSal = 0
            RendFer = 0
            RendPL = 0

            If Not dsetdet.EOF Then
                iMesBE = dsetdet.Fields("bedMesRef").Value
            Else
                iMesBE = 0
            End If
            Do While Not dsetdet.EOF

                ' When the month changes, the grid goes to fGrvDirfExt(0, 1) before the new
                ' month's rows are added. vtDirf is not cleared between months, so later calls
                ' also see earlier months' rows. For rows in months 1, 1, 2, the call happens once
                ' on reaching month 2 and once more after the loop.
                If iMesBE <> dsetdet.Fields("bedMesRef").Value Then

                    iRet = fGrvDirfExt(0, 1)
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo sai
                    End If

                    iMesBE = dsetdet.Fields("bedMesRef").Value

                End If

                ' The dependant deduction belongs to a single month, so it is zeroed when the
                ' month changes.
                If dsetdet.Fields("bedMesRef").Value <> mes_ant Then
                    vrDedDep = 0
                End If

                ' bedMesRef indexes the grid directly, so it has to lie within rows 1 to 13, the
                ' rows that are cleared.
                i = CShort(dsetdet.Fields("bedMesRef").Value)
                mes_ant = i

                valor = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    vrDedDep = valor
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = If(valor > 0, valor, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(valor > 0, valor, 0)
                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    RendPL = If(valor > 0, valor, 0)
                Else
                    indice_peq = CShort(VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2))
                    qtd_ocorr = CShort(VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1))
                    If qtd_ocorr = 2 Then
                        vtDirf(i, indice_peq) = valor
                    ElseIf qtd_ocorr = 3 Then
                        vtDirf(13, indice_peq) = valor
                    ElseIf qtd_ocorr = 5 Then
                        vtDirf(i, indice_peq + 20) = valor
                    End If
                End If

                ' Column 4 is refreshed after every row because 101 sorts before the 2xx rows.
                ' With 101 = 500 and 201 = 3000 in month 3, the first row leaves vtDirf(3, 4)
                ' unset since column 1 is still 0; the second row then sets it to 500.
                If mes_ant <> 0 Then

                    i = mes_ant

                    If vtDirf(i, 1) > 0 Then
                        vtDirf(i, 4) = vrDedDep
                    End If

                    If vtDirf(13, 1) > 0 Then
                        vtDirf(13, 4) = vrDedDep
                    End If

                End If

                dsetdet.MoveNext()
            Loop

            ' This call handles the last pending month of the beneficiary. It also runs when the
            ' beneficiary had no detail rows, with an all-zero grid and iMesBE 0.
            iRet = fGrvDirfExt(0, 1)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
L53:
            indice = indice + 1
            iRetorno = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/6", indice * percent)
            dsethea.MoveNext()
            ' DoEvents6 keeps the form responsive during the external-beneficiary loop.
            DoEvents6()
        Loop

        iRet = fGrvDirfExt(1, 1)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

L61:
        ' Phase 4 is the legal-entity counterpart of phase 3 (behTipoPessoa 2, identified by
        ' behCGC).
        Sql = " FROM BENEF_EXT_HEADER"

        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif)
                If i = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
            Sql = Sql & ")"
        End If

        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql = Sql & " AND behTipoPessoa = 2"

        qtd_linha = 0
        StSql = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(StSql)
        If Not dsethea.EOF Then
            qtd_linha = 0 & dsethea.Fields("c").Value
        End If
        If qtd_linha = 0 Then
            GoTo L71
        End If

        percent = 100 / qtd_linha
        indice = 0

        StSql = "SELECT * "
        StSql = StSql & Sql
        StSql = StSql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        StSql = StSql & " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(StSql)
        iRetorno = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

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
        If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("behCGC").Value
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For indice_vetor = 1 To 30
                vtDirfGlo(i, indice_vetor) = 0
            Next indice_vetor
        Next i

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While Not dsethea.EOF

            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                iRet = fGravaOccor(2)
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo sai
                Else
                    GoTo L54
                End If
            End If

            ' Se Situação do Estabelecimento for próprio.
            If opSitEst(3).Value = True Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo L54
                End If
            End If

            Sql = "SELECT bedMesRef, grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql = Sql & " sum(bedValor * grrFatorMultipl / grrFatorDivisao) as VLR"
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

            dsetdet = HSIS.BDConexao.Execute(Sql)

            For i = 1 To 13
                For indice_vetor = 1 To 30
                    vtDirf(i, indice_vetor) = 0
                Next indice_vetor
            Next i

            ' All months of one beneficiary fill different rows of one grid, which is cleared per
            ' beneficiary and passed to fGrvDirfExt(0, 2) once after this loop. As in phase 2,
            ' only columns 1, 3 and the 5xx columns are kept.
            Do While Not dsetdet.EOF

                valor = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
                i = dsetdet.Fields("bedMesRef").Value
                indice_peq = CShort(VB.Right(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 2))
                qtd_ocorr = CShort(VB.Left(Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000"), 1))

                If qtd_ocorr = 2 Then
                    If indice_peq = 1 Then
                        vtDirf(i, indice_peq) = valor
                    ElseIf indice_peq = 3 Then
                        vtDirf(i, indice_peq) = valor
                    End If
                ElseIf qtd_ocorr = 5 Then
                    vtDirf(i, indice_peq + 20) = valor
                End If
                dsetdet.MoveNext()
                DoEvents6()
            Loop

            iRet = fGrvDirfExt(0, 2)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
L54:
            indice = indice + 1
            iRetorno = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/6", indice * percent)
            dsethea.MoveNext()
        Loop

        iRet = fGrvDirfExt(1, 2)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

L71:
        ' All four collection phases meet here; the recordsets are released before the stored DIRF
        ' set is written out.
        If Not dsethea Is Nothing Then
            dsethea = Nothing
        End If
        If Not dsetdet Is Nothing Then
            dsetdet = Nothing
        End If

        ' Output writing starts here: cgcResp is looked up for the responsible branch, and the
        ' string '-1' signals a failed lookup.
        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)

        cgcResp = fPesqCgcCompl(filial_resp)
        If Trim(cgcResp) = "-1" Then
            GoTo sai
        End If

        ' Single-company runs restart the per-file counters here; global runs keep them, so all
        ' companies share one sequence and one size count.
        If chkGlobal.Value = CheckBoxConstants.vbUnchecked Then
            vrRegDisq = 0
            flagarq = 0
            vrNrSeq = 0
        End If

        For i = 1 To 13
            For indice_vetor = 1 To 30
                vtDirf(i, indice_vetor) = 0
            Next indice_vetor
        Next i

        vr_Tp2_Tot = 0

        qtd_linha = 0
        ' Each pass, in global mode too, reads only the stored DIRF set of the current company.
        oDrf.CodEmpresa = sCodEmp
        ' TotalSet and CalcNroRegs give the number of stored rows. An empty set shows message 289
        ' and moves to the next company, or in single-company mode to the final trailer.
        oDrf.TotalSet = True
        qtd_linha = oDrf.CalcNroRegs()
        If qtd_linha = 0 Then
            iRetorno = oErr.CR_Msg(289, 16, "Crítica")
            GoTo troca_empresa
        End If

        percent = 100 / qtd_linha
        indice = 0

        ' MontaSet prepares the stored set; the walk at L81 continues while oDrf.Retorno is 0.
        Call oDrf.MontaSet()
        iRetorno = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        ' nivel separates the first stored row, which opens the first branch and retention block,
        ' from later rows, which are compared against filial_ant and cdret_ant.
        Dim nivel As Int16 = 0
        GoTo L81

' Per-row dispatch. The first row writes fGeraReg1 and the retention-code record. A branch change
' closes the block with fGeraReg3 and opens a new one at L83, and a retention change within a
' branch is handled at L84. All paths end with fGeraReg2 at L85.
L80:
        If nivel = 0 Then
            nivel = 1
            filial_ant = oDrf.NroFilial
            cdret_ant = oDrf.CodRetencao
            ' cgcDecl and filialCGCCompleto take the CGC of the stored row's branch, and fPesqFil
            ' is called for the same branch before fGeraReg1.
            cgcDecl = fPesqCgcCompl(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
            If Trim(cgcDecl) = "-1" Then GoTo sai
            filialCGCCompleto = cgcDecl
            iRet = fPesqFil(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
            iRet = fGeraReg1()
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
            iRet = fGeraRegCodReceita(oDrf.CodRetencao)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            Else
                GoTo L85
            End If
        End If

        ' A branch change always closes the current block with fGeraReg3 first.
        If oDrf.NroFilial <> filial_ant Then
            iRet = fGeraReg3()
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
            ' With process type 1 each branch ends its own file. The trailer is written and
            ' vrNrSeq restarts, and once trocadisq opens the next file, control comes back to L82
            ' through stack value 1.
            If opTpProc(1).Value = True Then
                iRet = fGeraRegFimDirf()
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo sai
                End If
                vrNrSeq = 0
                s.Push(1)
                GoTo L86
            Else
                GoTo L83
            End If
        Else
            GoTo L84
        End If

' Return point for value 1: if the user cancelled the swap the run stops at trocadeempresa,
' otherwise the new branch header is written at L83.
L82:
        If flagarq = -1 Then
            GoTo trocadeempresa
        End If

L83:
        filial_ant = oDrf.NroFilial
        cdret_ant = oDrf.CodRetencao
        cgcDecl = fPesqCgcCompl(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
        If Trim(cgcDecl) = "-1" Then GoTo sai
        filialCGCCompleto = cgcDecl
        iRet = fPesqFil(VBLibrary.VB6SpecialMethods.ByVal6(oDrf.NroFilial))
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If
        iRet = fGeraReg1()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If
        iRet = fGeraRegCodReceita(oDrf.CodRetencao)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        Else
            GoTo L85
        End If

L84:
        ' A retention change inside the same branch closes the previous block with fGeraReg3 and
        ' writes a new retention record without a new fGeraReg1.
        If oDrf.CodRetencao <> cdret_ant Then
            iRet = fGeraReg3()
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
            iRet = fGeraRegCodReceita(oDrf.CodRetencao)
            If iRet = -1 Then
                CR_sResetProgresso()
                GoTo sai
            End If
            cdret_ant = oDrf.CodRetencao
        End If

L85:
        ' fGeraReg2 runs for every stored row. Outside destination 0, once vrRegDisq exceeds 1900
        ' the current file gets its trailer, and trocadisq opens the next file and returns to L87
        ' through stack value 2. This routine itself only resets vrRegDisq.
        iRet = fGeraReg2()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

        ' Destination 0 never splits the file by size.
        If opMgDest(0).Value <> True Then
            If vrRegDisq > 1900 Then 'Quebra o arquivo
                iRet = fGeraRegFimDirf()
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo sai
                End If
                s.Push(2)
            Else
                GoTo L89
            End If
        Else
            GoTo L89
        End If

' Jump to the file-switch block; the stack already holds the return value.
L86:
        GoTo trocadisq

L87:
        If flagarq = -1 Then
            GoTo trocadeempresa
        End If

' Advances oDrf and the progress bar before L81 tests for another row.
L89:
        indice = indice + 1
        iRetorno = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/6", indice * percent)
        oDrf.LeProximo()

L81:
        If oDrf.Retorno = 0 Then
            GoTo L80
        End If

        ' After the last stored row, the open branch block is closed with fGeraReg3.
        iRet = fGeraReg3()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

        ' Phase 6, the health-plan records, runs only when chkIdPlanoPrivAssistSaude is checked.
        If chkIdPlanoPrivAssistSaude.Value = CheckBoxConstants.vbUnchecked Then
            GoTo troca_empresa
        End If

        ' The health-plan query takes retention 0561 headers paid in the period. It sums amounts
        ' per operator CGC, supplier, titular CPF, beneficiary CPF, birth date, person and
        ' dependant number. Unless chkDeclPlanoSaudeGeral is checked, the join to DIRF keeps only
        ' titulars already stored under retention 0561 for this company.
        Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql = Sql & " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR"
        Sql = Sql & " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO,"
        If chkDeclPlanoSaudeGeral.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
        Else
            Sql = Sql & " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
        End If
        If chkProcUnif.Value = CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif)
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
        ' When P_EmpPrest is '000', providers registered under '000' are used; otherwise those of
        ' the current company.
        If P_EmpPrest <> "000" Then
            Sql = Sql & " AND prsCodEmpresa = '" & sCodEmp & "'"
        Else
            Sql = Sql & " AND prsCodEmpresa = '" & P_EmpPrest & "'"
        End If

        If chkDeclPlanoSaudeGeral.Value = CheckBoxConstants.vbUnchecked Then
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

        dsethea = HSIS.BDConexao.Execute(Sql)

        ' With no health-plan rows, the company is finished without any plan records.
        If dsethea.EOF Then
            GoTo troca_empresa
        End If

        iRetorno = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        ' Rows are counted by walking the recordset to EOF, and the query is executed again so
        ' processing starts from the first row.
        qtd_linha = 0
        Do While Not dsethea.EOF
            qtd_linha = qtd_linha + 1
            dsethea.MoveNext()
        Loop

        percent = 100 / qtd_linha
        indice = 0

        dsethea = HSIS.BDConexao.Execute(Sql)

        ' The plan header record and the first operator's record are written before the loop,
        ' using the first row's supplier.
        iRet = fGeraRegIndPagPlanoPrivAssMed()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

        iRet = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

        ' A beneficiary group is one titular CPF under one operator CGC; these two values mark the
        ' group being collected.
        cgcPlanoPrivAssMed = dsethea.Fields("prsCGCCompleto").Value
        cpfPlanoPrivAssMed = dsethea.Fields("finBenefCPFTitular").Value

        Dim indice_benef As Int16

        ' Slot 1 of vtRegBenef holds the titular and slots 2 upward the dependants. ReDim without
        ' Preserve discards earlier contents, so each Valor sum starts from zero.
        ReDim vtRegBenef(0)
        ReDim vtRegBenef(1)
        indice_benef = 0

        Do While Not dsethea.EOF
            ' Rows stay in the current group while both the titular CPF and the operator CGC match
            ' the group's values.
            If dsethea.Fields("finBenefCPFTitular").Value = cpfPlanoPrivAssMed And cgcPlanoPrivAssMed = dsethea.Fields("prsCGCCompleto").Value Then
                ' A row whose beneficiary CPF equals the titular CPF is the titular's own cost and
                ' adds to slot 1.
                If dsethea.Fields("finBenefCPFTitular").Value = dsethea.Fields("finBenefCPF").Value Then
                    vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPF").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                    vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                    vtRegBenef(1).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                    vtRegBenef(1).RelDepend = ""
                    vtRegBenef(1).Proc = 0
                Else
                    If Not IsDBNull(dsethea.Fields("finBenefDataNascimento").Value) Then
                        ' This computes the age at DtFinal. DateDiff counts calendar-year
                        ' boundaries, so one is subtracted when that year's birthday falls after
                        ' DtFinal. For someone born on the last day of a year, with DtFinal the
                        ' day before that birthday 18 years later, DateDiff gives 18 and the
                        ' correction gives 17.
                        AnoCom = DateDiff6("yyyy", dsethea.Fields("finBenefDataNascimento").Value, DtFinal)
                        If Format6(DateAdd6("yyyy", AnoCom, dsethea.Fields("finBenefDataNascimento").Value), "yyyy/mm/dd") > Format6(DtFinal, "yyyy/mm/dd") Then
                            AnoCom = AnoCom - 1
                        End If
                        If AnoCom < 0 Then
                            AnoCom = 0
                        End If
                        ' Dependants under 18 get their own slot even without a CPF. Those 18 and
                        ' over need a non-blank CPF; otherwise their amount is added to the
                        ' titular's slot.
                        If AnoCom < 18 Then
                            ' The first dependant of a group always opens slot 2. Later ones are
                            ' matched against slots 2 upward on CPF, birth-date text and dependant
                            ' name, and are appended when nothing matches, so repeated rows for
                            ' one dependant add to a single Valor.
                            If indice_benef < 2 Then
                                indice_benef = 2
                                ReDim Preserve vtRegBenef(indice_benef)
                            Else
                                achei = False
                                For i = 2 To UBound6(vtRegBenef)
                                    aux_cpf = "" & dsethea.Fields("finBenefCPF").Value
                                    aux_nasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                    nome_dep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                    If aux_cpf = vtRegBenef(i).CPF And aux_nasc = vtRegBenef(i).DataNasc And nome_dep = vtRegBenef(i).Nome Then
                                        indice_benef = i
                                        achei = True
                                        Exit For
                                    End If
                                Next i
                                If Not achei Then
                                    indice_benef = UBound6(vtRegBenef) + 1
                                    ReDim Preserve vtRegBenef(indice_benef)
                                End If
                            End If
                            vtRegBenef(indice_benef).CPF = "" & dsethea.Fields("finBenefCPF").Value
                            vtRegBenef(indice_benef).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(indice_benef).Valor = vtRegBenef(indice_benef).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(indice_benef).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            vtRegBenef(indice_benef).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(indice_benef).Proc = 0
                            ' Slot 1 gets the titular's CPF and name from every dependant row, so
                            ' it is filled even when the titular has no cost row of their own.
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        Else
                            ' For adults, a blank beneficiary CPF means the amount is merged into
                            ' the titular's slot.
                            If Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                                If indice_benef < 2 Then
                                    indice_benef = 2
                                    ReDim Preserve vtRegBenef(indice_benef)
                                Else
                                    achei = False
                                    For i = 2 To UBound6(vtRegBenef)
                                        aux_cpf = "" & dsethea.Fields("finBenefCPF").Value
                                        aux_nasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                        nome_dep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                        If aux_cpf = vtRegBenef(i).CPF And aux_nasc = vtRegBenef(i).DataNasc And nome_dep = vtRegBenef(i).Nome Then
                                            indice_benef = i
                                            achei = True
                                            Exit For
                                        End If
                                    Next i
                                    If Not achei Then
                                        indice_benef = UBound6(vtRegBenef) + 1
                                        ReDim Preserve vtRegBenef(indice_benef)
                                    End If
                                End If
                                vtRegBenef(indice_benef).CPF = "" & dsethea.Fields("finBenefCPF").Value
                                vtRegBenef(indice_benef).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                vtRegBenef(indice_benef).Valor = vtRegBenef(indice_benef).Valor + dsethea.Fields("VLR").Value
                                vtRegBenef(indice_benef).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                vtRegBenef(indice_benef).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                vtRegBenef(indice_benef).Proc = 0
                                vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                                vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                            Else
                                vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                                vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                                vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                            End If
                        End If
                    Else
                        ' Without a birth date the dependant cannot be aged, so it follows the
                        ' adult rule: a CPF is required for a separate slot.
                        If Not IsDBNull(dsethea.Fields("finBenefCPF").Value) AndAlso Trim(dsethea.Fields("finBenefCPF").Value) <> "" Then
                            If indice_benef < 2 Then
                                indice_benef = 2
                                ReDim Preserve vtRegBenef(indice_benef)
                            Else
                                achei = False
                                For i = 2 To UBound6(vtRegBenef)
                                    aux_cpf = "" & dsethea.Fields("finBenefCPF").Value
                                    aux_nasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                                    nome_dep = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                                    If aux_cpf = vtRegBenef(i).CPF And aux_nasc = vtRegBenef(i).DataNasc And nome_dep = vtRegBenef(i).Nome Then
                                        indice_benef = i
                                        achei = True
                                        Exit For
                                    End If
                                Next i
                                If Not achei Then
                                    indice_benef = UBound6(vtRegBenef) + 1
                                    ReDim Preserve vtRegBenef(indice_benef)
                                End If
                            End If
                            vtRegBenef(indice_benef).CPF = "" & dsethea.Fields("finBenefCPF").Value
                            vtRegBenef(indice_benef).Nome = oModObj.CR_fGetNomeDependente(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(indice_benef).Valor = vtRegBenef(indice_benef).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(indice_benef).DataNasc = "" & dsethea.Fields("finBenefDataNascimento").Value
                            vtRegBenef(indice_benef).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea.Fields("finCodPessoa").Value, dsethea.Fields("finNroDependente").Value)
                            vtRegBenef(indice_benef).Proc = 0
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        Else
                            vtRegBenef(1).Valor = vtRegBenef(1).Valor + dsethea.Fields("VLR").Value
                            vtRegBenef(1).CPF = "" & dsethea.Fields("finBenefCPFTitular").Value
                            vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea.Fields("finCodPessoa").Value)
                        End If
                    End If
                End If
            Else
                ' A change of titular or operator closes the group: fGeraRegBenefAssMed writes it
                ' and the array is reset. Continue Do then handles the same row again without
                ' MoveNext, so it becomes the first row of the new group.
                iRet = fGeraRegBenefAssMed()
                If iRet = -1 Then
                    CR_sResetProgresso()
                    GoTo sai
                End If
                cpfPlanoPrivAssMed = dsethea.Fields("finBenefCPFTitular").Value
                ' An operator record is written only when the CGC changes; a new titular under the
                ' same operator stays under the existing one.
                If dsethea.Fields("prsCGCCompleto").Value <> cgcPlanoPrivAssMed Then
                    iRet = fGeraRegInfOperPlanoPrivAssMed(dsethea.Fields("finCodFornecedor").Value)
                    If iRet = -1 Then
                        CR_sResetProgresso()
                        GoTo sai
                    End If
                    cgcPlanoPrivAssMed = dsethea.Fields("prsCGCCompleto").Value
                End If
                ReDim vtRegBenef(0)
                ReDim vtRegBenef(1)
                indice_benef = 0
                Continue Do
            End If
            ' Progress and MoveNext run only for rows added to a group, so each row is counted
            ' once.
            indice = indice + 1
            iRetorno = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 6/6", indice * percent)
            dsethea.MoveNext()
        Loop

        ' The last group is written after the loop.
        iRet = fGeraRegBenefAssMed()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

' In global mode the next company starts at L30 with the same file still open. Single-company
' runs, and global runs once the list is exhausted, fall through to write the final trailer once.
troca_empresa:
        If chkGlobal.Value = CheckBoxConstants.vbChecked Then
            GoTo L30
        End If

troca_empresa1:
        iRet = fGeraRegFimDirf()
        If iRet = -1 Then
            CR_sResetProgresso()
            GoTo sai
        End If

' The occurrence report is printed only when lgOcorr is 1; this routine itself only resets that
' flag. Single-company runs filter the report to sCodEmp, and single quotes in the company name
' are doubled inside the report formula.
trocadeempresa:
        CR_sResetProgresso()

        Me.Refresh()
        CR_s77SetRPreviewDim(Report1, "DIRF")

        If lgOcorr = 1 Then
            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)

            If chkGlobal.Value = CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If
            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)
            If Not Report1.Action(1) Then iRetorno = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
        End If

' Common exit: the progress bar is reset, the file is closed when cont_disq is -1, and the cursor
' is restored.
sai:
        CR_sResetProgresso()
        Me.Refresh()
        If cont_disq = -1 Then
            FileClose6(arqmagto)
        End If
        Me.MousePointer = MousePointerConstants.vbDefault
        Exit Sub

' Error 32755 is the save-dialog cancel. Drive errors 71 and 76 on the first file close it and
' return to the dialog at L20; once nro_disq exceeds 1, they end the run. Other errors go to
' CR_TrataErros with sfase. A result of 4 retries the failing statement, 5 skips it, and anything
' else goes to sai.
TrataErro:

        If Err.Number = 32755 Then
            Me.MousePointer = MousePointerConstants.vbDefault
            Exit Sub
        ElseIf nro_disq > 1 Then
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", vbCritical, "Geração DIRF")
                GoTo sai
            ElseIf Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", vbCritical, "Geração DIRF")
                GoTo sai
            End If
        Else
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", vbCritical, "Geração DIRF")
                If cont_disq = -1 Then
                    FileClose6(arqmagto)
                End If
                Resume L20
            ElseIf Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", vbCritical, "Geração DIRF")
                If cont_disq = -1 Then
                    FileClose6(arqmagto)
                End If
                Resume L20
            End If
        End If

        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF Ln.: " & sfase)
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        Resume sai

        Resume

' File switch: closes the current file and asks for a new disk only for destination 2, where
' Cancel sets flagarq to -1 and skips reopening. Otherwise it numbers the next file, reopens it
' with record length 730 and resets vrRegDisq.
trocadisq:

        If cont_disq = -1 Then
            FileClose6(arqmagto)
        End If
        cont_disq = 0
        If opMgDest(2).Value Then
            iRetorno = MsgBox6("Coloque outro disquete na unidade!", vbOKCancel, "Troca de Disquete")
            If iRetorno = vbCancel Then
                flagarq = -1
                GoTo L90
            Else
                flagarq = 0
            End If
        Else
            flagarq = 0
        End If
        nro_disq = nro_disq + 1
        ' Only names that received the .001 suffix are renumbered, so nro_disq 2 turns
        ' '...TXT.001' into '...TXT.002'. For destination 2 alone, the same name is reused on the
        ' new disk.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            stName = Mid(stName, 1, Len6(stName) - 3)
            stName = stName & Format6(nro_disq, "000")
        End If
        arqmagto = FreeFile6(0)
        FileOpen6(arqmagto, stName, OpenMode.Output, , , 730)
        cont_disq = -1
        vrRegDisq = 0

L90:

        ' An empty stack means trocadisq was entered without a return value; Err.Raise(3) sends
        ' this to TrataErro.
        If s.Count = 0 Then
            Err.Raise(3)
        End If

        ' Value 1 returns to L82 after a branch split, value 2 to L87 after a size split.
        Select Case s.Pop()
            Case 1
                GoTo L82
            Case 2
                GoTo L87
        End Select

    End Sub

End Class
