' Generates the DIRF declaration file from the Generate button, in two stages. After validating
' the form and opening a destination file, it reads data for one company or, in global mode, for a
' comma-separated list of companies. For each company it reads payroll rows for individuals and
' legal entities, then external beneficiaries, sums amounts per rubric subgroup into the
' month-by-column matrix vtDirf, and hands each person to fGrvDirfCol or fGrvDirfExt. It then
' reads the stored rows back through oDrf and oDrfRRA and writes header, retention-code, detail
' and closing records, plus an optional health-plan section. Control moves through GoTo labels
' that share form-level state, with pilhaRetorno acting as a return stack for the file-switching
' block FimArquivo.
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VBRUN.CheckBoxConstants
Imports VBLibrary.VBRUN.MousePointerConstants

Partial Friend Class f76Dirf2016RRA
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' The whole generation runs inside this one handler, using labels instead of helper methods.
    ''' LeNovaEmp starts each company, and ProcEmpFil, FlhBenefExt and FlhBenefPjuExt start the
    ''' later reading phases. FimFil starts the writing phase, and FimProg is the single cleanup
    ''' exit. Any helper returning -1 jumps to FimProg, and runtime errors go to trataerro, which
    ''' reports the last ErrorNumber checkpoint.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click
        Dim i As Short
        ' Holds return addresses for the FimArquivo block, which is entered with GoTo. A caller
        ' pushes 1 to come back at RetornoNovoArq or 2 to come back at RetornoNovoDisq, and the
        ' code at posicao pops the value to jump back.
        Dim pilhaRetorno As New Stack(Of Integer)

        Dim ArqDest As String = ""
        Dim pos As Short
        Dim Bpos As Short
        Dim letra As String = ""
        Dim ArqAberto As Short
        Dim erro As Short

        Dim DirfTrue As Short

        Dim CPerc As Single
        Dim mes As Short
        Dim mesRef As Short
        Dim vrDepIRRF As Double
        Dim vrDepIRRFFer As Double
        Dim vrMS1 As Double
        Dim iNroArq As Short
        Dim testeNrReg As Integer
        Dim StrigErro As String = ""
        Dim j As Integer
        Dim vValor As Double
        Dim X As Short
        Dim iFase As Short
        Dim NrRRAant As Short

        Dim sCPF As String = ""
        Dim Sql6 As String = ""
        Dim cgcPrestador As String = ""
        Dim cpftitularant As String = ""
        Dim i_Dep As Short
        Dim dif_Ano As Short
        Dim GrupoRRA As String = ""
        Dim xCPF As String = ""
        Dim xNasc As Object = Nothing
        Dim UltimoRegBenef As Boolean
        Dim xNome As String = ""
        Dim ecpfValido As Boolean
        Dim ErrorNumber As Short
        ' Trap any runtime errors
        On Error GoTo trataerro
        ' ErrorNumber is a progress checkpoint, not an error code. It is raised step by step below
        ' so that trataerro can append it to the message as the place where the failure happened,
        ' for example 11 while the phase-one count query is being built.
        ErrorNumber = 0

        ' Val returns 0 for text that does not start with a number, so an empty or non-numeric
        ' year falls below 2010 and is rejected here before anything else runs.
        If Val(txeAnoRef.Text) < 2010 Or Val(txeAnoRef.Text) > 9999 Then
            erro = oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' With the named-group option the group description is required. With opGrupo(0) the
        ' rubric group code is forced to 7; otherwise vrCodGrupo keeps the value it already had.
        ' Every detail query below filters GRUPAMENTO_RUBRICA by this code.
        If opGrupo(1).Value Then
            If Trim(txDenomGrupo.Text) = "" Then
                erro = oErr.CR_Msg(24, vbOKOnly + vbInformation, "Crítica")
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        If opGrupo(0).Value Then
            vrCodGrupo = 7
        End If

        If Trim(txNomeResp.Text) = "" Then
            erro = oErr.CR_Msg(24, vbOKOnly + vbInformation, "Crítica")
            SSTab1.Tab = 3
            txNomeResp.SetFocus()
            Exit Sub
        End If

        ' The responsible person's CPF must have 11 characters and pass the check-digit test. A
        ' wrong length or a failed check does not block generation outright: the user is asked to
        ' confirm, and only a Yes answer continues. Any other answer returns to the field on tab
        ' 3.
        sCPF = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF))
        If Len6(sCPF) = 11 Then
            ecpfValido = oLib.CR_fCalcDgCPF(sCPF)
            If Not ecpfValido Then
                erro = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
                If erro <> vbYes Then
                    SSTab1.Tab = 3
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            erro = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
            If erro <> vbYes Then
                SSTab1.Tab = 3
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        ' The phone must be written as area code, dash, number. For "11-55551234" InStr gives 3,
        ' so the area code is Mid(text, 1, 2) = "11" and the number is everything after position
        ' 3. Text with no dash is rejected here.
        i = InStr(txTel.Text, "-", vbBinaryCompare)
        If i = 0 Then
            erro = oErr.CR_Msg(374, vbOKOnly + vbCritical, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(Mid(txTel.Text, 1, i - 1)) Then
            erro = oErr.CR_Msg(374, 16, "DIRf")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(Mid(txTel.Text, i + 1, Len6(txTel.Text))) Then
            erro = oErr.CR_Msg(374, 16, "DIRF")
            SSTab1.Tab = 3
            txTel.SetFocus()
            Exit Sub
        End If

        ' The halves are stored in the shared fields dddTelefResp and nroTelefResp only after both
        ' pass the numeric checks. The length argument Len6(text) is longer than what remains
        ' after the dash, so Mid simply returns the rest of the string.
        dddTelefResp = Mid(txTel.Text, 1, i - 1)
        nroTelefResp = Mid(txTel.Text, i + 1, Len6(txTel.Text))

        ' consiste ramal
        If Trim(txRamalResp.Text) <> "" Then
            If Not IsNumeric6(Trim(txRamalResp.Text)) Then
                erro = oErr.CR_Msg(24, vbOKOnly + vbInformation, "Crítica")
                SSTab1.Tab = 3
                txRamalResp.SetFocus()
                Exit Sub
            End If
        End If

        ' The fax is optional, and nrofaxResp is left empty when the field is blank. When a fax is
        ' given it needs the same area-code-dash-number form as the phone, but only the part after
        ' the dash is kept. The area code is checked and then dropped.
        If Trim(txFax.Text) = "" Then
            nrofaxResp = ""
        Else
            i = InStr(txFax.Text, "-", vbBinaryCompare)
            If i = 0 Then
                erro = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If

            If Not IsNumeric6(Mid(txFax.Text, 1, i - 1)) Then
                erro = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If

            If Not IsNumeric6(Mid(txFax.Text, i + 1, Len6(txFax.Text))) Then
                erro = oErr.CR_Msg(375, 16, "RAIS")
                SSTab1.Tab = 3
                txFax.SetFocus()
                Exit Sub
            End If
            nrofaxResp = Mid(txFax.Text, i + 1, Len6(txFax.Text))
        End If

        ' The event date on tab 4 is required unless the first declaration-situation option is
        ' selected, and it must parse as a date.
        If Not opSitDecl(0).Value Then
            If Not IsDate6(txeDataEvento.FormattedText) Then
                erro = oErr.CR_Msg(22, 16, "Crítica")
                SSTab1.Tab = 4
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The second CPF, on tab 4, goes through the same length test, check-digit test and
        ' confirm-to-continue flow as the responsible person's CPF above.
        sCPF = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst))

        If Len6(sCPF) = 11 Then
            ecpfValido = oLib.CR_fCalcDgCPF(sCPF)
            If Not ecpfValido Then
                erro = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
                If erro <> vbYes Then
                    SSTab1.Tab = 4
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            erro = oErr.CR_Msg(276, 292, "Confirmação de Parâmetros")
            If erro <> vbYes Then
                SSTab1.Tab = 4
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

        ' Both value fields must be numeric. A failure sends the user back to tab 0 with the field
        ' focused.
        If Not IsNumeric6(txVal.Text) Then
            erro = oErr.CR_Msg(24, vbOKOnly + vbInformation, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(txValAnualMinimo.Text) Then
            erro = oErr.CR_Msg(24, vbOKOnly + vbInformation, "Crítica")
            SSTab1.Tab = 0
            txValAnualMinimo.SetFocus()
            Exit Sub
        End If

        ' A non-numeric record limit is replaced by 0. This matters because the health-plan loop
        ' converts this text with CDbl on every row. A value of 0 turns off the diagnostic message
        ' boxes shown there once testeNrReg reaches the limit.
        If Not IsNumeric6(txNRegistros.Text) Then
            txNRegistros.Text = 0
        End If

        ErrorNumber = 1

        ' With the vacation-bonus option checked, the user must confirm the warning. A No answer
        ' returns to tab 1 before any file is chosen.
        If chkTratamAbono.Value = vbChecked Then
            StrigErro = "O Abono Pecuniário somente será declarado para os colaboradores que se enquadrarem nos"
            StrigErro &= " limites e exigências estabelecidos para declaração na DIRF."
            StrigErro &= " Você confirma a escolha?"

            If MsgBox6(StrigErro, vbYesNo, "Abono Pecuniário") <> vbYes Then
                SSTab1.Tab = 1
                Exit Sub
            End If
        End If

        SSTab1.Tab = 0
        ' Subgroup 508 must have a name in the current rubric group, or generation stops before
        ' the save dialog opens.
        sDenomOutrRend = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 508)
        If Trim(sDenomOutrRend) = "" Then
            MsgBox6("O Subgrupo 508 (Outros Rendimentos Isentos) precisa ser criado, mesmo que não haja rubricas vinculadas!", vbCritical, "Geração DIRF")
            Exit Sub
        End If

        ' Only the name of subgroup 108 is fetched here. A non-blank sExSG108 later enables the
        ' fallback vacation dependents deduction computed from the header's dependent count.
        sExSG108 = oModObj.CR_fGetNomeSubGrupo(P_EmpRubrica, vrCodGrupo, 108)

        ' In global mode the list of permitted companies gets a trailing comma, so the parser at
        ' LeNovaEmp finds a terminator after the last code too. For example, "001,002" becomes
        ' "001,002,".
        If chkGlobal.Value = vbChecked Then
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crSGRestricaoDePaginaOuRotina)
            sListaEmp &= ","
        End If

        ErrorNumber = 2
' The save dialog is reopened from here when the first file cannot be created. CancelError makes a
' Cancel raise error 32755, which trataerro turns into a silent exit, so nothing after Action = 2
' runs on cancel.
ProximaGeracao:
        ArqAberto = 0
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF.TXT"
        oCmDialog.FileName = "DIRF.TXT"
        oCmDialog.InitDir = "" ' Caminho Padrão do aplicativo
        oCmDialog.CancelError = True
        oCmDialog.Action = 2

        DoEvents6()
        Me.Refresh()
        ArqDest = oCmDialog.FileName
        ' Only the first character of the path decides whether the target is a diskette drive.
        ' Options 0 and 1 refuse drives A and B, and option 2 requires one of them. Either
        ' mismatch ends the handler before the file is opened.
        letra = Strings.Left(ArqDest, 1)
        If opMgDest(0).Value Or opMgDest(1).Value Then
            If letra = "A" Or letra = "B" Then
                erro = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        If opMgDest(2).Value Then
            If letra <> "A" And letra <> "B" Then
                erro = oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If
        ErrorNumber = 3
        ' Algum arquivo...
        If ArqDest = "" Then
            Exit Sub
        End If

        ' When output is split (opMgDest(1), or one file per branch with opTpProc(1)), the first
        ' file gets the suffix .001, so "DIRF.TXT" becomes "DIRF.TXT.001". FimArquivo later
        ' replaces the last three characters with the next number. iNroArq counts the files and
        ' also tells trataerro whether the first file is being opened.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            ArqDest = ArqDest & ".001"
        End If
        iNroArq = 1

        ArqMagto = FreeFile6(0)

        ' Abre o arquivo de destino no HD
        FileOpen6(ArqMagto, ArqDest, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 1000)
        ' ArqAberto = -1 marks that ArqMagto holds an open file. FimProg and FimArquivo close the
        ' file only when this flag is set, and ProximaGeracao clears the flag before a retry.
        ArqAberto = -1
        Me.MousePointer = vbHourglass

        ErrorNumber = 4
        ' Para todos os benef
        Dim errors As Short = fCargaDedDep()
        If errors = -1 Then
            GoTo FimProg
        End If

        ErrorNumber = 5
        ' Unified processing is prepared once per run. The payroll, external-beneficiary and
        ' health-plan queries below then read company codes from tbEmpUnif(1) up to its upper
        ' bound instead of using sCodEmp alone.
        If chkProcUnif.Value = vbChecked Then
            errors = fMontaProcUnif()
            If errors = -1 Then
                GoTo FimProg
            End If
        End If

        ErrorNumber = 6
        ' Global mode wipes all stored occurrence, declaration, RRA and detail rows once, before
        ' the company loop. As a result, rows gathered for earlier companies in this run survive
        ' the later passes. Without global mode the same four stores are cleared per company at
        ' checkpoint 10.
        If chkGlobal.Value = vbChecked Then
            Dim xDrfOcor As oDirfOcorrencia = oDrfOcor
            xDrfOcor.ExcluiGeral()
            xDrfOcor = Nothing

            Dim xDrf As oDirf2011 = oDrf
            xDrf.ExcluiGeral()
            xDrf = Nothing

            Dim xDrfRRA As o77DirfRRA = oDrfRRA
            xDrfRRA.ExcluiGeral()
            xDrfRRA = Nothing

            Dim xDrfDet As o77DirfDetalhe = oDrfDet
            xDrfDet.ExcluiGeral()
            xDrfDet = Nothing
        End If

        ' These counters are reset once per run. In global mode vrRegDisq, DirfTrue and vrNrSeq
        ' therefore carry over from one company to the next, while the non-global path resets them
        ' again before writing. iIndEmp is the scan position inside sListaEmp.
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        DirfTrue = 0
        vrNrSeq = 0
        ErrorNumber = 7
LeNovaEmp:
        ' Takes the next code from sListaEmp. With "001,002,", iIndEmp 1 finds the comma at 4,
        ' giving Mid(s, 1, 3) = "001" and iIndEmp = 4. The next pass starts at 5, finds the comma
        ' at 8 and gives "002". The third pass starts at 9, finds no comma and jumps to FimEmp to
        ' write the closing record.
        If chkGlobal.Value = vbChecked Then
            iIndEmp = iIndEmp + 1
            i = InStr(iIndEmp, sListaEmp, ",", vbBinaryCompare)
            If i <> 0 Then
                sCodEmp = Mid(sListaEmp, iIndEmp, i - iIndEmp)

                iNrEmpProc = iNrEmpProc + 1
                iIndEmp = i
            Else
                GoTo FimEmp
            End If
        Else
            ' Without global mode the body runs once, for the logged-in company, because the jump
            ' back to LeNovaEmp is taken only when chkGlobal is checked.
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = HSIS.CodEmpresa
        End If
        ErrorNumber = 8
        erro = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        ' Company-level and branch-level parameters are looked up per company. A -1 from either
        ' lookup resets the progress bar and aborts the run.
        errors = fPesqPrDirfEmp()
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If

        ErrorNumber = 9
        errors = fPesqPrDirfFil()
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If

        ErrorNumber = 10
        ' Non-global runs delete only the current company's stored rows from the four stores, and
        ' clear the occurrence flag lgOcorr that decides whether the report is printed at the end.
        If chkGlobal.Value = vbUnchecked Then

            Dim xDrfOcor As oDirfOcorrencia = oDrfOcor
            xDrfOcor.CodEmpresa = sCodEmp
            xDrfOcor.Exclui()
            xDrfOcor = Nothing

            Dim xDrf As oDirf2011 = oDrf
            xDrf.CodEmpresa = sCodEmp
            xDrf.Exclui(0)
            xDrf = Nothing

            Dim xDrfRRA As o77DirfRRA = oDrfRRA
            xDrfRRA.CodEmpresa = sCodEmp
            xDrfRRA.Exclui(0)
            xDrfRRA = Nothing

            Dim xDrfDet As o77DirfDetalhe = oDrfDet
            xDrfDet.CodEmpresa = sCodEmp
            xDrfDet.Exclui(0)
            xDrfDet = Nothing


            lgOcorr = 0

        End If

        ErrorNumber = 11
        ' Phase 1 selects payroll headers of individuals (tppTipoFisJur = 1) that have a retention
        ' code, whose contract started by DtFinal and whose payment date falls between dtInicio
        ' and DtFinal. The FROM and WHERE part is built once and reused, first for a count query
        ' and then for the data query.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql &= " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
        If chkProcUnif.Value = vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            ' In unified mode the company tests are wrapped in parentheses, as in " WHERE
            ' (fihCodEmpresa = '001' OR fihCodEmpresa = '002')". The parentheses matter because
            ' every following condition is joined with AND, which binds tighter than OR. Without
            ' them the remaining filters would apply only to the last company. The later queries
            ' build their company lists the same way.
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
            Sql &= ")"
        End If

        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND fihTipoFolhaSecund = tflCodFolha"
        Sql &= " AND tflCodEmpresa = '" & P_EmpTpFolha & "'"
        Sql &= " AND tppCodRetencao is Not Null"

        Sql &= " AND fihCodPessoa = mteCodPessoa"
        Sql &= " AND fihCodPessoa = pfiCodPessoa"
        Sql &= " AND fihCodPessoa = pesCodPessoa"
        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql &= " AND tppTipoFisJur = 1"
        Sql &= " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        ' For the CST0071 custom ID a fixed list of secondary payroll types is excluded. The same
        ' exclusion is repeated in the legal-entity and health-plan queries.
        If HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        j = 0
        ' Counting first serves two purposes. j drives the progress percentage, and a zero count
        ' skips straight to the legal-entity phase. The skip avoids a division by zero and avoids
        ' reading fields from an empty recordset.
        Sql6 = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(Sql6)

        ErrorNumber = 12
        If Not dsethea.EOF Then
            ' Prefixing "0" turns a Null count into "0" and a count of 37 into "037". Both convert
            ' to a number (0 and 37) when assigned to j.
            j = 0 & dsethea("c").Value
        End If

        If j = 0 Then
            GoTo ProcEmpFil
        End If

        ErrorNumber = 13
        ' CPerc is the percentage per row. With j = 400 it is 0.25, so after 200 rows the bar
        ' shows CShort(200 * 0.25) = 50.
        CPerc = 100 / j
        testeNrReg = 0
        Sql6 = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        Sql6 &= " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        Sql6 &= " PESSOA_FISICA.pfiCPFNumeroDigito"
        Sql6 &= Sql
        ' Ordering by company, retention code, CPF, person and payment date keeps all rows of one
        ' beneficiary together and in date order for the row-by-row fGrvDirfCol calls.
        Sql6 &= " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        Sql6 &= " fihCodPessoa, fihDataPagto ASC"
        dsethea = HSIS.BDConexao.Execute(Sql6)

        ErrorNumber = 14
        erro = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        ErrorNumber = 15
        ' With opRegRec(0) each branch reports for itself. Otherwise vtRegRec maps a branch number
        ' to the branch that reports for it, so vtRegRec(3) = 1 files branch 3 under branch 1.
        If opRegRec(0).Value Then
            filialAtu = CShort(dsethea("fihNroFilial").Value)
        Else
            filialAtu = CShort(vtRegRec(CInt(dsethea("fihNroFilial").Value)))
        End If

        ErrorNumber = 16
        ' The previous-row fields are seeded from the first row before the loop. The loop in this
        ' handler never assigns them again, so any later update of them happens inside the
        ' fGrvDirfCol calls.
        filialAnt = filialAtu
        codRetAnt = CStr(dsethea("tppCodRetencao").Value)
        codPesAnt = CInt(dsethea("fihCodPessoa").Value)
        nomeAnt = CStr(dsethea("mteNomeExtenso").Value)
        matrExtAnt = CInt(dsethea("mteNroMatrExterno").Value)

        ' A Null or blank CPF is stored as an empty identifier instead of failing the CStr
        ' conversion.
        If IsDBNull(dsethea("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea("pfiCPFNumeroDigito").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = CStr(dsethea("pfiCPFNumeroDigito").Value)
        End If
        identifAtu = identifAnt

        ' vtDirfGlo has rows 1 to 14 and columns 1 to (12 * 21) + 8 = 260, the same column range
        ' as vtDirf. It is cleared at the start of each of the four reading phases.
        For i = 1 To 14
            For mes = 1 To (12 * 21) + 8
                vtDirfGlo(i, mes) = 0
            Next mes
        Next i

        ' The ten RRA slots 0 to 9 are cleared so that texts parsed for an earlier company do not
        ' carry into this phase. The slot numbers come from the last two digits of 8xx subgroups.
        For mes = 0 To 9
            With vtDirfRRA(mes)
                .CodRetencao = ""
                .DeclPagador = ""
                .IdTpAdv = ""
                .InscrAdv = ""
                .NomeAdv = ""
                .NroProcesso = ""
                .Natureza = ""
                .VrPgAdv = ""
            End With
        Next

        ' The INSS deduction table, the income totals and the month markers are reset once per
        ' phase. The totals are reset again for each header row inside the loop.
        For i = 1 To 12
            vtDedINSS(1, i) = 0 'Dedução do INSS  pg 1
            vtDedINSS(2, i) = 0 'Dedução do INSS parc pg2
        Next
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

        ErrorNumber = 17
        Do While Not dsethea.EOF
            ' Rows without a CPF contribute no amounts. fGravaOccor(1) records an occurrence
            ' instead, and the row still advances the progress count.
            If IsDBNull(dsethea("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea("pfiCPFNumeroDigito").Value) = "" Then
                errors = fGravaOccor(1)
                If errors = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProg
                End If
            Else
                ErrorNumber = 18
                ' With opSitEst(3) set, branches flagged "N" in vtSitEst are skipped entirely. The
                ' jump lands on proximo_reg5, so the row is still counted for progress.
                If opSitEst(3).Value Then
                    If vtSitEst(CInt(dsethea("fihNroFilial").Value)) = "N" Then
                        GoTo proximo_reg5
                    End If
                End If

                ErrorNumber = 19
                'Acumula valores

                Sql = "SELECT grrCodSubGrupo,"

                'Conversão CAST necessária qd da migração do SQL para o Postgres
                'Sem o CAST a soma retorna zero
                If HSIS.BDClasse = 4 Then
                    Sql &= " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql &= " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                ' The detail query sums every rubric of this exact payroll (person, competence,
                ' payroll type, secondary type, validity date and character) per subgroup of the
                ' chosen rubric group. Each rubric's multiplier and divisor are applied, and one
                ' row comes back per subgroup in ascending order.
                Sql &= " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
                Sql &= " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql &= " AND finCodPessoa = " & dsethea("fihCodPessoa").Value
                Sql &= " AND finDataCompet = " & dsethea("fihDataCompet").Value
                Sql &= " AND finTipoFolha = '" & dsethea("fihTipoFolha").Value & "'"
                Sql &= " AND finTipoFolhaSecund = '" & dsethea("fihTipoFolhaSecund").Value & "'"
                Sql &= " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea("fihDtInicVigencia").Value, HSIS.BDClasse)
                Sql &= " AND finCaracFolha = " & dsethea("fihCaracFolha").Value
                Sql &= " AND finCodigoRubrica = grrCodigoRubrica"
                Sql &= " GROUP BY grrCodSubGrupo"
                Sql &= " ORDER BY grrCodSubGrupo ASC"
                dsetdet = HSIS.BDConexao.Execute(Sql)

                ' vtDirf is rebuilt from zero for each header row. Rows 1 to 12 are payment
                ' months, row 13 collects 13th-salary amounts, and columns 1 to 260 are filled
                ' from subgroup codes below.
                For i = 1 To 13
                    For mes = 1 To (12 * 21) + 8
                        vtDirf(i, mes) = 0 'Zera matriz do DIRF
                    Next mes
                Next i
                ' inicializações
                vrDepIRRF = 0
                vrDepIRRFFer = 0
                DedTotINSS = 0
                DedParcINSS = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0

                ErrorNumber = 20
                Do While Not dsetdet.EOF
                    ' The "0 &" guard turns a Null sum into 0 before formatting, the same way the
                    ' count was read.
                    vValor = oLib.CR_fFormataValor(0 & dsetdet("VLR").Value)
                    ' Subgroups 101 to 108 are scalar values rather than matrix columns. 101 and
                    ' 108 are dependent deductions, 102 and 103 are INSS deductions, and 104 and
                    ' 105 are incomes clamped at zero. 106 is taken only for reference years
                    ' before 2013. Subgroup 107 and any other 1xx code fall through to the generic
                    ' branch, where leading digit 1 matches no case and is ignored.
                    If dsetdet("grrCodSubGrupo").Value = 101 Then
                        vrDepIRRF = vValor
                    ElseIf dsetdet("grrCodSubGrupo").Value = 102 Then '102 - Dedução do INSS
                        DedTotINSS = vValor
                    ElseIf dsetdet("grrCodSubGrupo").Value = 103 Then '103 - Dedução do INSS parc
                        DedParcINSS = vValor
                    ElseIf dsetdet("grrCodSubGrupo").Value = 104 Then
                        RendSal = If(vValor > 0, vValor, 0)
                    ElseIf dsetdet("grrCodSubGrupo").Value = 105 Then
                        RendFer = If(vValor > 0, vValor, 0)
                    ElseIf dsetdet("grrCodSubGrupo").Value = 106 Then '106-12 Pro-labore
                        If Val(txeAnoRef.Text) < 2013 Then ' Lei 12832/2013 - Art.I Acresce o Art.10B a Lei.9.250/1995
                            RendPL = If(vValor > 0, vValor, 0)
                        Else
                            RendPL = 0
                        End If
                    ElseIf dsetdet("grrCodSubGrupo").Value = 108 Then
                        vrDepIRRFFer = vValor
                    Else
                        ' siga contabilizando as rubricas
                        i = Month(dsethea("fihDataPagto").Value)
                        ' The three-digit subgroup is split into a leading digit X, which selects
                        ' the column block, and its last two digits mes, the position inside that
                        ' block. For 215, X = 2 and mes = 15, so the value goes to vtDirf(payment
                        ' month, 15).
                        mes = CShort(Strings.Right(Format6(dsetdet("grrCodSubGrupo").Value, "000", 0, 0), 2))

                        X = CShort(Strings.Left(Format6(dsetdet("grrCodSubGrupo").Value, "000", 0, 0), 1))

                        ' Column mapping by leading digit: 2xx goes to column xx of the payment
                        ' month, 3xx to column xx of row 13, 5xx to column xx + 20, 8xx to xx + 50
                        ' and 9xx to xx + 170. Leading digits 0, 1, 6 and 7 are not stored. For
                        ' example, 501 lands in column 21 and 901 in column 171.
                        If X = 2 Then
                            vtDirf(i, mes) = vValor
                        ElseIf X = 3 Then
                            vtDirf(13, mes) = vValor
                        ElseIf X = 4 Then
                            ' Subgroups 451 to 480 go to columns 131 to 160. Most land in the
                            ' payment-month row at mes - 50 + 130, so 451 goes to column 131. The
                            ' codes listed in the Case, such as 452, go to row 13, one column to
                            ' the left, so 452 also lands in column 131 but on row 13. Other 4xx
                            ' codes use mes + 30; for example, 401 goes to column 31.
                            If dsetdet("grrCodSubGrupo").Value >= 451 And dsetdet("grrCodSubGrupo").Value <= 480 Then '451 a 480
                                Select Case dsetdet("grrCodSubGrupo").Value
                                    Case 452, 455, 458, 461, 464, 467, 470, 473, 476, 479 'Férias Dependentes
                                        vtDirf(13, mes - 1 - 50 + 130) = vValor
                                    Case Else 'Férias
                                        vtDirf(i, mes - 50 + 130) = vValor
                                End Select
                            Else
                                vtDirf(i, mes + 30) = vValor
                            End If

                        ElseIf X = 5 Then
                            vtDirf(i, mes + 20) = vValor
                        ElseIf X = 8 Then
                            vtDirf(i, mes + 50) = vValor

                            ' For 800 to 809 (mes below 10) the subgroup also carries an
                            ' expression that is read into slot vtDirfRRA(mes). Codes from 810 up
                            ' only add the amount.
                            If mes < 10 Then
                                GrupoRRA = oModObj.CR_f77GetExprGrupamento("000", vrCodGrupo, dsetdet("grrCodSubGrupo").Value)
                                pos = 1
                                ' The expression holds these fields in order, separated by '#':
                                ' CodRetencao, DeclPagador, NroProcesso, IdTpAdv, InscrAdv,
                                ' NomeAdv, Natureza and an optional VrPgAdv. The first six
                                ' separators must exist. If one is missing, InStr returns 0, Mid
                                ' gets a negative length, and the runtime error goes to trataerro.
                                Bpos = InStr(pos, GrupoRRA, "#", vbBinaryCompare)

                                vtDirfRRA(mes).CodRetencao = Mid(GrupoRRA, pos, Bpos - pos)

                                pos = Bpos + 1
                                Bpos = InStr(pos, GrupoRRA, "#", vbBinaryCompare)
                                vtDirfRRA(mes).DeclPagador = Mid(GrupoRRA, pos, Bpos - pos)

                                pos = Bpos + 1
                                Bpos = InStr(pos, GrupoRRA, "#", vbBinaryCompare)
                                vtDirfRRA(mes).NroProcesso = Mid(GrupoRRA, pos, Bpos - pos)

                                pos = Bpos + 1
                                Bpos = InStr(pos, GrupoRRA, "#", vbBinaryCompare)
                                vtDirfRRA(mes).IdTpAdv = Mid(GrupoRRA, pos, Bpos - pos)

                                pos = Bpos + 1
                                Bpos = InStr(pos, GrupoRRA, "#", vbBinaryCompare)
                                vtDirfRRA(mes).InscrAdv = Mid(GrupoRRA, pos, Bpos - pos)

                                pos = Bpos + 1
                                Bpos = InStr(pos, GrupoRRA, "#", vbBinaryCompare)
                                vtDirfRRA(mes).NomeAdv = Mid(GrupoRRA, pos, Bpos - pos)

                                pos = Bpos + 1
                                Bpos = InStr(pos, GrupoRRA, "#", vbBinaryCompare)
                                ' The seventh field may end the string. "R#S#P#T#I#N#K" gives
                                ' Natureza "K" and VrPgAdv "0". "R#S#P#T#I#N#K#150" gives Natureza
                                ' "K" and VrPgAdv "150". In the second form the last field must
                                ' convert with CDbl, or an error is raised.
                                If Bpos = 0 Then
                                    vtDirfRRA(mes).Natureza = Mid(GrupoRRA, pos)
                                    vtDirfRRA(mes).VrPgAdv = "0"
                                Else
                                    vtDirfRRA(mes).Natureza = Mid(GrupoRRA, pos, Bpos - pos)

                                    pos = Bpos + 1
                                    vrMS1 = CDbl(Mid(GrupoRRA, pos))
                                    vtDirfRRA(mes).VrPgAdv = Mid(GrupoRRA, pos)
                                End If

                            End If
                        ElseIf X = 9 Then
                            vtDirf(i, mes + 170) = vValor
                        End If
                    End If
                    ErrorNumber = 21
                    dsetdet.MoveNext()
                Loop
                ErrorNumber = 22
                ' After the zeroing loop i is left at 14, and if every subgroup was a scalar 1xx
                ' code the detail loop never set it. The payment month is therefore taken again
                ' before vtDirf is indexed.
                i = Month(dsethea("fihDataPagto").Value)

                ErrorNumber = 23
                'enviar todas as rubricas do 13o para o mês indicado no Holerite
                If dsethea("tflTipoFolha").Value = 4 Then 'tpTipFolha13oSalario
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
                ErrorNumber = 24
                ' When subgroup 101 gave no amount, the deduction is rebuilt as the header's
                ' dependent count times the per-dependent value for the payment month. For a
                ' payment in March, 2 dependents with vtDedDep(3) = 100 give 200. The vacation
                ' version does the same, but only when subgroup 108 has a name.
                If vrDepIRRF = 0 And dsethea("fihDepIRRF").Value <> 0 Then
                    vrDepIRRF = dsethea("fihDepIRRF").Value * vtDedDep(Month(dsethea("fihDataPagto").Value))
                End If
                If vrDepIRRFFer = 0 And dsethea("fihDepIRRF").Value <> 0 And Trim(sExSG108) <> "" Then
                    vrDepIRRFFer = dsethea("fihDepIRRF").Value * vtDedDep(Month(dsethea("fihDataPagto").Value))
                End If
                ErrorNumber = 25
                ' Deductions are written only next to a positive base. Column 4 of the month row
                ' and of row 13 is set when column 1 is above zero, and column 34 is set when
                ' column 31 (subgroup 401) is above zero. A row with no income therefore carries
                ' no deduction.
                If vtDirf(i, 1) > 0 Then
                    vtDirf(i, 4) = vrDepIRRF
                End If
                If vtDirf(13, 1) > 0 Then
                    vtDirf(13, 4) = vrDepIRRF
                End If

                If vtDirf(i, 31) > 0 Then
                    vtDirf(i, 34) = vrDepIRRFFer
                End If

                ErrorNumber = 26
                ' fGrvDirfCol(0, 1) handles one header row of an individual. After the loop,
                ' fGrvDirfCol(1, 1) is called once more as the company total. The second argument
                ' is 2 in the legal-entity phase.
                errors = fGrvDirfCol(0, 1)
                If errors = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProg
                End If
            End If
proximo_reg5:
            ' Skipped rows also reach this point, so testeNrReg reaches j at the end of the phase.
            testeNrReg = testeNrReg + 1
            erro = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/7", CShort(testeNrReg * CPerc))

            ErrorNumber = 27
            dsethea.MoveNext()
        Loop

        ' tot Geral da Empresa
        errors = fGrvDirfCol(1, 1)
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If

ProcEmpFil:
        ' inicio: Leitura das pessoa com CNPJ /PCD-GRU150901
        ' Não FUnc e Func desligadas, mas que receberam remuneração no ano
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        ' Phase 2 repeats the same scheme for legal entities (tppTipoFisJur = 2), identified by
        ' their full CNPJ from PESSOA_JURIDICA. Unlike phase 1 it does not join TIPOFOLHA, so
        ' there is no payroll-table filter and no 13th-salary handling.
        Sql &= " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"

        If chkProcUnif.Value = vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
            Sql &= ")"
        End If

        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND tppCodRetencao is Not Null"

        Sql &= " AND fihCodPessoa = mteCodPessoa"
        Sql &= " AND fihCodPessoa = pjuCodPessoa"
        Sql &= " AND fihCodPessoa = pesCodPessoa"
        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
        Sql &= " AND tppTipoFisJur = 2"
        Sql &= " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        If HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If

        j = 0
        Sql6 = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(Sql6)
        If Not dsethea.EOF Then
            j = 0 & dsethea("c").Value
        End If

        ' With no legal-entity rows the whole phase is skipped, including its closing
        ' fGrvDirfCol(1, 2).
        If j = 0 Then
            GoTo FlhBenefExt
        End If

        CPerc = 100 / j
        testeNrReg = 0
        Sql6 = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        Sql6 &= " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        Sql6 &= " PESSOA_JURIDICA.pjuCGCCompleto"
        Sql6 &= Sql
        Sql6 &= " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        Sql6 &= " fihCodPessoa, fihDataPagto ASC"
        dsethea = HSIS.BDConexao.Execute(Sql6)

        erro = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = CShort(dsethea("fihNroFilial").Value)
        Else
            filialAtu = CShort(vtRegRec(CInt(dsethea("fihNroFilial").Value)))
        End If

        filialAnt = filialAtu
        codRetAnt = CStr(dsethea("tppCodRetencao").Value)
        codPesAnt = CInt(dsethea("fihCodPessoa").Value)
        nomeAnt = CStr(dsethea("mteNomeExtenso").Value)
        matrExtAnt = CInt(dsethea("mteNroMatrExterno").Value)
        If IsDBNull(dsethea("pjuCGCCompleto").Value) OrElse Trim(dsethea("pjuCGCCompleto").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = CStr(dsethea("pjuCGCCompleto").Value)
        End If

        identifAtu = identifAnt

        For i = 1 To 14
            For mes = 1 To (12 * 21) + 8
                vtDirfGlo(i, mes) = 0
            Next mes
        Next i

        ' INICIALIZAR vtDirfRRA RRA
        For mes = 0 To 9
            With vtDirfRRA(mes)
                .CodRetencao = ""
                .DeclPagador = ""
                .IdTpAdv = ""
                .InscrAdv = ""
                .NomeAdv = ""
                .NroProcesso = ""
                .VrPgAdv = ""
            End With
        Next
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0

        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While Not dsethea.EOF
            If IsDBNull(dsethea("pjuCGCCompleto").Value) OrElse Trim(dsethea("pjuCGCCompleto").Value) = "" Then
                errors = fGravaOccor(1)
                If errors = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProg
                End If
            Else
                If opSitEst(3).Value Then
                    If vtSitEst(CInt(dsethea("fihNroFilial").Value)) = "N" Then
                        GoTo proximo_reg6
                    End If
                End If
                'Acumula valores
                Sql = "SELECT grrCodSubGrupo,"

                'Conversão CAST necessária qd da migração do SQL para o Postgres
                'Sem o CAST a soma retorna zero
                If HSIS.BDClasse = 4 Then
                    Sql &= " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
                Else
                    Sql &= " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) AS VLR"
                End If
                Sql &= " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE"
                '----------------------GRU150818- incluído grrCodEmpresa
                Sql &= " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
                Sql &= " AND finCodPessoa = " & dsethea("fihCodPessoa").Value
                Sql &= " AND finDataCompet = " & dsethea("fihDataCompet").Value
                Sql &= " AND finTipoFolha = '" & dsethea("fihTipoFolha").Value & "'"
                Sql &= " AND finTipoFolhaSecund = '" & dsethea("fihTipoFolhaSecund").Value & "'"
                Sql &= " AND finDtInicVigencia = " & oLib.CR_FormatData(dsethea("fihDtInicVigencia").Value, HSIS.BDClasse)
                Sql &= " AND finCaracFolha = " & dsethea("fihCaracFolha").Value
                Sql &= " AND finCodigoRubrica = grrCodigoRubrica"
                Sql &= " GROUP BY grrCodSubGrupo"
                Sql &= " ORDER BY grrCodSubGrupo ASC"
                dsetdet = HSIS.BDConexao.Execute(Sql)

                For i = 1 To 13
                    For mes = 1 To (12 * 21) + 8
                        vtDirf(i, mes) = 0 'Zera matriz do DIRF
                    Next mes
                Next i
                ' Legal entities get a reduced mapping. 201 and 203 go to columns 1 and 3 of the
                ' payment month, 4xx goes to xx + 30, and 5xx goes to xx + 20. Every other
                ' subgroup, including 101 to 108, is ignored, so no deductions are computed.
                Do While Not dsetdet.EOF
                    vValor = oLib.CR_fFormataValor(0 & dsetdet("VLR").Value)
                    'pega mes ref do grupamento
                    i = Month(dsethea("fihDataPagto").Value)
                    mes = CShort(Strings.Right(Format6(dsetdet("grrCodSubGrupo").Value, "000", 0, 0), 2))
                    X = CShort(Strings.Left(Format6(dsetdet("grrCodSubGrupo").Value, "000", 0, 0), 1))
                    If X = 2 Then
                        If mes = 1 Then
                            vtDirf(i, mes) = vValor
                        ElseIf mes = 3 Then
                            vtDirf(i, mes) = vValor
                        End If
                    ElseIf X = 4 Then
                        vtDirf(i, mes + 30) = vValor
                    ElseIf X = 5 Then
                        vtDirf(i, mes + 20) = vValor
                    End If

                    dsetdet.MoveNext()
                Loop
                errors = fGrvDirfCol(0, 2)
                If errors = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProg
                End If
            End If
proximo_reg6:
            testeNrReg = testeNrReg + 1
            erro = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/7", CShort(testeNrReg * CPerc))
            dsethea.MoveNext()

        Loop
        errors = fGrvDirfCol(1, 2)
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If
        ' fim: Leitura das pessoa com CNPJ

FlhBenefExt:
        'inicio  benefExt
        Sql = " FROM BENEF_EXT_HEADER"
        ' Phase 3 reads external beneficiaries of the reference year who are individuals
        ' (behTipoPessoa = 1). Their amounts already carry a reference month, so the vtDirf rows
        ' come from bedMesRef instead of a payment date.
        If chkProcUnif.Value = vbUnchecked Then
            Sql &= " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
            Sql &= ")"
        End If

        Sql &= " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql &= " AND behTipoPessoa = 1" 'PESSOA FISICA
        j = 0
        Sql6 = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(Sql6)

        If Not dsethea.EOF Then
            j = 0 & dsethea("c").Value
        End If

        If j = 0 Then
            GoTo FlhBenefPjuExt
        End If
        CPerc = 100 / j
        testeNrReg = 0
        Sql6 = "SELECT * "

        Sql6 &= Sql
        Sql6 &= " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        Sql6 &= " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(Sql6)
        erro = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = CShort(dsethea("behNroFilial").Value)
        Else
            filialAtu = CShort(vtRegRec(CInt(dsethea("behNroFilial").Value)))
        End If

        filialAnt = filialAtu
        codRetAnt = CStr(dsethea("behCodRetencao").Value)
        codPesAnt = CInt(dsethea("behCodBenefExt").Value)
        nomeAnt = CStr(dsethea("behNomeBenef").Value)
        ' External beneficiaries have no external registration number, so their own beneficiary
        ' code doubles as matrExtAnt.
        matrExtAnt = codPesAnt
        If IsDBNull(dsethea("behCPF").Value) OrElse Trim(dsethea("behCPF").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = CStr(dsethea("behCPF").Value)
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For mes = 1 To (12 * 21) + 8
                vtDirfGlo(i, mes) = 0
            Next mes
        Next i

        ' INICIALIZAR RRA
        For mes = 0 To 9
            With vtDirfRRA(mes)
                .CodRetencao = ""
                .DeclPagador = ""
                .IdTpAdv = ""
                .InscrAdv = ""
                .NomeAdv = ""
                .NroProcesso = ""
                .VrPgAdv = ""
            End With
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

            ' Without a CPF the row is logged with fGravaOccor(2). The explicit GoTo skips the
            ' detail work because this If has no Else branch.
            If IsDBNull(dsethea("behCPF").Value) OrElse Trim(dsethea("behCPF").Value) = "" Then
                errors = fGravaOccor(2)
                If errors = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProg
                Else
                    GoTo proximo_reg7
                End If
            End If

            If opSitEst(3).Value Then
                If vtSitEst(CInt(dsethea("behNroFilial").Value)) = "N" Then
                    GoTo proximo_reg7
                End If
            End If

            'Acumula valores
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"

            'Conversão CAST necessária qd da migração do SQL para o Postgres
            'Sem o CAST a soma retorna zero
            If HSIS.BDClasse = 4 Then
                Sql &= " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql &= " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If

            ' Grouping and ordering by bedMesRef and subgroup return the rows month by month, one
            ' per subgroup. The month-change test below depends on this order.
            Sql &= " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql &= " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql &= " AND bedCodEmpresa = '" & dsethea("behCodEmpresa").Value & "'"
            Sql &= " AND bedAnoRef = " & dsethea("behAnoRef").Value
            Sql &= " AND bedNroFilial = " & dsethea("behNroFilial").Value
            Sql &= " AND bedCodRetencao = '" & dsethea("behCodRetencao").Value & "'"
            Sql &= " AND bedCodBenefExt = " & dsethea("behCodBenefExt").Value
            Sql &= " AND bedCodigoRubrica = grrCodigoRubrica"
            Sql &= " GROUP BY bedMesRef, grrCodSubGrupo"
            Sql &= " ORDER BY bedMesRef, grrCodSubGrupo ASC"
            dsetdet = HSIS.BDConexao.Execute(Sql)

            For i = 1 To 13
                For mes = 1 To (12 * 21) + 8
                    vtDirf(i, mes) = 0 'Zera matriz do DIRF
                Next mes
            Next i
            vrDepIRRF = 0
            vrDepIRRFFer = 0
            mesRef = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0


            ' iMesBE holds the month whose amounts are being gathered. It starts at the first
            ' detail row's month, or at 0 when the beneficiary has no detail rows. In that case
            ' fGrvDirfExt(0, 1) is still called once, with an empty matrix.
            If Not dsetdet.EOF Then
                iMesBE = CShort(dsetdet("bedMesRef").Value)
            Else
                iMesBE = 0
            End If
            Do While Not dsetdet.EOF

                ' When the month changes, the months gathered so far are passed to fGrvDirfExt(0,
                ' 1) before the new month is read. With months 1, 1, 3 the call happens on
                ' reaching the first month-3 row and again after the loop. vtDirf is not cleared
                ' between these calls.
                If iMesBE <> dsetdet("bedMesRef").Value Then
                    ' Grava no arquivo DIRF o header+detalhe do mes ref.
                    errors = fGrvDirfExt(0, 1)
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    iMesBE = dsetdet("bedMesRef").Value
                End If

                ' The dependents deduction applies per month. It is cleared when a row of a new
                ' month arrives, so a month without subgroup 101 gets no deduction.
                If dsetdet("bedMesRef").Value <> mesRef Then
                    vrDepIRRF = 0
                End If
                i = CShort(dsetdet("bedMesRef").Value)
                mesRef = i
                vValor = oLib.CR_fFormataValor(0 & dsetdet("VLR").Value)
                'pega mes ref do grupamento
                If dsetdet("grrCodSubGrupo").Value = 101 Then
                    vrDepIRRF = vValor
                ElseIf dsetdet("grrCodSubGrupo").Value = 104 Then
                    RendSal = If(vValor > 0, vValor, 0)
                ElseIf dsetdet("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(vValor > 0, vValor, 0)
                ElseIf dsetdet("grrCodSubGrupo").Value = 106 Then '106-12 Pro-labore
                    If Val(txeAnoRef.Text) < 2013 Then ' Lei 12832/2013 - Art.I Acresce o Art.10B a Lei.9.250/1995
                        RendPL = If(vValor > 0, vValor, 0)
                    Else
                        RendPL = 0
                    End If
                ElseIf dsetdet("grrCodSubGrupo").Value = 108 Then
                    vrDepIRRFFer = vValor
                Else
                    mes = CShort(Strings.Right(Format6(dsetdet("grrCodSubGrupo").Value, "000", 0, 0), 2))
                    X = CShort(Strings.Left(Format6(dsetdet("grrCodSubGrupo").Value, "000", 0, 0), 1))

                    If X = 2 Then
                        vtDirf(i, mes) = vValor
                    ElseIf X = 3 Then
                        vtDirf(13, mes) = vValor
                    ElseIf X = 4 Then
                        vtDirf(i, mes + 30) = vValor
                    ElseIf X = 5 Then
                        vtDirf(i, mes + 20) = vValor
                    End If
                End If
                ' After each row the deductions are applied to the current month, using the same
                ' column 1 and column 31 tests as for payroll. A deduction read before its income
                ' row is therefore still placed once the income arrives.
                If mesRef <> 0 Then
                    i = mesRef
                    If vtDirf(i, 1) > 0 Then
                        vtDirf(i, 4) = vrDepIRRF
                    End If
                    If vtDirf(13, 1) > 0 Then
                        vtDirf(13, 4) = vrDepIRRF
                    End If
                    If vtDirf(i, 31) > 0 Then
                        vtDirf(i, 34) = vrDepIRRFFer
                    End If

                End If

                dsetdet.MoveNext()
            Loop

            errors = fGrvDirfExt(0, 1)
            If errors = -1 Then
                CR_sResetProgresso()
                GoTo FimProg
            End If
proximo_reg7:
            testeNrReg = testeNrReg + 1
            erro = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/7", CShort(testeNrReg * CPerc))
            dsethea.MoveNext()
            DoEvents6()
        Loop
        ' Closes phase 3, in the same way fGrvDirfCol(1, 1) closes the payroll phase.
        errors = fGrvDirfExt(1, 1)
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If

FlhBenefPjuExt:
        'inicio  benefExt/Pessoa Juridica
        Sql = " FROM BENEF_EXT_HEADER"
        ' Phase 4 reads external legal-entity beneficiaries (behTipoPessoa = 2), identified by
        ' CNPJ and ordered by branch, retention code and CNPJ. It uses the reduced mapping of
        ' phase 2, with bedMesRef as the row, and makes one fGrvDirfExt(0, 2) call per
        ' beneficiary, after all of its months.
        If chkProcUnif.Value = vbUnchecked Then
            Sql &= " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (behCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR behCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
            Sql &= ")"
        End If

        Sql &= " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
        Sql &= " AND behTipoPessoa = 2" 'PESSOA JURIDICA

        j = 0
        Sql6 = "SELECT Count(*) AS C" & Sql
        dsethea = HSIS.BDConexao.Execute(Sql6)

        If Not dsethea.EOF Then
            j = 0 & dsethea("c").Value
        End If
        ' An empty phase 4 jumps straight to FimFil, skipping its closing fGrvDirfExt(1, 2).
        If j = 0 Then
            GoTo FimFil
        End If
        CPerc = 100 / j
        testeNrReg = 0
        Sql6 = "SELECT * "
        Sql6 &= Sql
        Sql6 &= " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        Sql6 &= " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(Sql6)
        erro = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then
            filialAtu = CShort(dsethea("behNroFilial").Value)
        Else
            filialAtu = CShort(vtRegRec(CInt(dsethea("behNroFilial").Value)))
        End If

        filialAnt = filialAtu
        codRetAnt = CStr(dsethea("behCodRetencao").Value)
        codPesAnt = CInt(dsethea("behCodBenefExt").Value)
        nomeAnt = CStr(dsethea("behNomeBenef").Value)
        matrExtAnt = codPesAnt
        If IsDBNull(dsethea("behCGC").Value) OrElse Trim(dsethea("behCGC").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = CStr(dsethea("behCGC").Value)
        End If
        identifAtu = identifAnt

        For i = 1 To 14
            For mes = 1 To (12 * 21) + 8
                vtDirfGlo(i, mes) = 0
            Next mes
        Next i

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0

        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While Not dsethea.EOF

            If IsDBNull(dsethea("behCGC").Value) OrElse Trim(dsethea("behCGC").Value) = "" Then
                errors = fGravaOccor(2)
                If errors = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProg
                End If
                GoTo proximo_reg8
            End If

            If opSitEst(3).Value Then
                If vtSitEst(CInt(dsethea("behNroFilial").Value)) = "N" Then
                    GoTo proximo_reg8
                End If
            End If

            'Acumula valores
            Sql = "SELECT bedMesRef, grrCodSubGrupo,"

            'Conversão CAST necessária qd da migração do SQL para o Postgres
            'Sem o CAST a soma retorna zero
            If HSIS.BDClasse = 4 Then
                Sql &= " sum(Cast(bedValor as double) * grrFatorMultipl / grrFatorDivisao) AS VLR"
            Else
                Sql &= " sum(bedValor * grrFatorMultipl / grrFatorDivisao) AS VLR"
            End If

            Sql &= " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE"
            Sql &= " WHERE grrCodEmpresa='" & P_EmpRubrica & "' AND grrCodGrupo=" & vrCodGrupo
            Sql &= " AND bedCodEmpresa = '" & dsethea("behCodEmpresa").Value & "'"
            Sql &= " AND bedAnoRef = " & dsethea("behAnoRef").Value
            Sql &= " AND bedNroFilial = " & dsethea("behNroFilial").Value
            Sql &= " AND bedCodRetencao = '" & dsethea("behCodRetencao").Value & "'"
            Sql &= " AND bedCodBenefExt = " & dsethea("behCodBenefExt").Value
            Sql &= " AND bedCodigoRubrica = grrCodigoRubrica"
            Sql &= " GROUP BY bedMesRef, grrCodSubGrupo"
            Sql &= " ORDER BY bedMesRef, grrCodSubGrupo ASC"
            dsetdet = HSIS.BDConexao.Execute(Sql)

            For i = 1 To 13
                For mes = 1 To (12 * 21) + 8
                    vtDirf(i, mes) = 0 'Zera matriz do DIRF
                Next mes
            Next i
            Do While Not dsetdet.EOF

                vValor = oLib.CR_fFormataValor(0 & dsetdet("VLR").Value)
                i = CShort(dsetdet("bedMesRef").Value)

                'pega mes ref do grupamento
                mes = CShort(Strings.Right(Format6(dsetdet("grrCodSubGrupo").Value, "000", 0, 0), 2))

                X = CShort(Strings.Left(Format6(dsetdet("grrCodSubGrupo").Value, "000", 0, 0), 1))
                If X = 2 Then
                    If mes = 1 Then
                        vtDirf(i, mes) = vValor
                    ElseIf mes = 3 Then
                        vtDirf(i, mes) = vValor
                    End If
                ElseIf X = 4 Then
                    vtDirf(i, mes + 30) = vValor
                ElseIf X = 5 Then
                    vtDirf(i, mes + 20) = vValor
                End If
                dsetdet.MoveNext()
                DoEvents6()
            Loop
            errors = fGrvDirfExt(0, 2)

            If errors = -1 Then
                CR_sResetProgresso()
                GoTo FimProg
            End If
proximo_reg8:
            testeNrReg = testeNrReg + 1
            erro = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/7", CShort(testeNrReg * CPerc))
            dsethea.MoveNext()

        Loop
        errors = fGrvDirfExt(1, 2)
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If

FimFil:
        ' The recordset references are dropped before writing starts. The writing phase reads only
        ' through oDrf and oDrfRRA.
        If Not (dsethea Is Nothing) Then
            dsethea = Nothing
        End If
        If Not (dsetdet Is Nothing) Then
            dsetdet = Nothing
        End If
        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)

        ' cgcResp is the CNPJ of the responsible branch. The lookup returns the text "-1" on
        ' failure, which aborts the run.
        cgcResp = fPesqCgcCompl(filial_resp)
        If Trim(cgcResp) = "-1" Then
            GoTo FimProg
        End If

        ' Tem q ter um seq unico de registro para toda a empresa
        ' Não pode iniciar com 001 para cada filial
        If chkGlobal.Value = vbUnchecked Then
            vrRegDisq = 0
            DirfTrue = 0
            vrNrSeq = 0
        End If

        ' vtDirf and vr_Tp2_Tot are cleared before any record is written, so values left over from
        ' the reading phases are not carried into the writing phase.
        For i = 1 To 13
            For mes = 1 To (12 * 21) + 8
                vtDirf(i, mes) = 0 'Zera matriz do DIRF
            Next mes
        Next i

        vr_Tp2_Tot = 0

        j = 0
        Dim xDirf3 As oDirf2011 = oDrf
        ' Each pass reads back only its own company's stored rows. In global mode the table
        ' keeps the rows of the companies already written, which are not written again.
        xDirf3.CodEmpresa = sCodEmp
        xDirf3.TotalSet = True
        j = xDirf3.CalcNroRegs()
        ' When the company has no stored rows, a message is shown and control jumps past the RRA
        ' and health-plan sections to FimTitTmpDep. From there, global mode moves on to the next
        ' company, and a single-company run writes the closing record.
        If j = 0 Then
            erro = oErr.CR_Msg(289, vbCritical + vbOKOnly, "Crítica")
            GoTo FimTitTmpDep
        End If
        CPerc = 100 / j
        testeNrReg = 0
        ' MontaSet loads the rows, and the loop runs while Retorno is 0, with LeProximo advancing
        ' it. Select Case True takes the first true case, so a branch change is handled before a
        ' retention-code change. The first row always takes the iFase = 0 case.
        xDirf3.MontaSet()
        erro = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)
        iFase = 0
        xDirf3 = Nothing

        Do While oDrf.Retorno = 0
            Select Case True

                Case iFase = 0
                    iFase = 1

                    filial_ant = oDrf.NroFilial
                    cdret_ant = oDrf.CodRetencao

                    ' cgcDecl is the current branch's CNPJ and is copied to filialCGCCompleto. The
                    ' text "-1" means the lookup failed and ends the run. fGeraReg1 then writes
                    ' the branch header, followed by the first retention-code record.
                    cgcDecl = fPesqCgcCompl(oDrf.NroFilial)
                    If Trim(cgcDecl) = "-1" Then CR_sResetProgresso() : GoTo FimProg
                    filialCGCCompleto = cgcDecl
                    errors = fPesqFil(oDrf.NroFilial)

                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    errors = fGeraReg1()
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    errors = fGeraRegCodReceita(oDrf.CodRetencao)
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                ' A new branch closes the current retention group with fGeraReg3 and then repeats
                ' the opening steps for the new branch. cdret_ant is updated here too, so the
                ' retention-code case does not also fire for the same row.
                Case oDrf.NroFilial <> filial_ant
                    errors = fGeraReg3()
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    ' With one file per branch, the current file gets its closing record and the
                    ' sequence restarts. FimArquivo is then entered with return address 1 to close
                    ' this file and open the next numbered one. If the user cancelled a diskette
                    ' swap there, DirfTrue is -1 and generation ends at FimGeracao.
                    If opTpProc(1).Value Then ' Em meio magnético
                        errors = fGeraRegFimDirf()
                        If errors = -1 Then
                            CR_sResetProgresso()
                            GoTo FimProg
                        End If

                        vrNrSeq = 0
                        pilhaRetorno.Push(1)
                        GoTo FimArquivo
RetornoNovoArq:
                        If DirfTrue = -1 Then
                            GoTo FimGeracao
                        End If
                    End If

                    filial_ant = oDrf.NroFilial
                    cdret_ant = oDrf.CodRetencao

                    cgcDecl = fPesqCgcCompl(oDrf.NroFilial)
                    If Trim(cgcDecl) = "-1" Then CR_sResetProgresso() : GoTo FimProg
                    filialCGCCompleto = cgcDecl
                    errors = fPesqFil(oDrf.NroFilial)

                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    errors = fGeraReg1()
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    errors = fGeraRegCodReceita(oDrf.CodRetencao)
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                ' A retention-code change within the same branch only closes the old group and
                ' writes a record for the new code.
                Case oDrf.CodRetencao <> cdret_ant
                    errors = fGeraReg3()
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    errors = fGeraRegCodReceita(oDrf.CodRetencao)
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    cdret_ant = oDrf.CodRetencao
            End Select

            ' Every stored row, including the first row of each group, produces one detail record.
            errors = fGeraReg2()
            If errors = -1 Then
                CR_sResetProgresso()
                GoTo FimProg
            End If

            ' Unless opMgDest(0) is chosen, output is split once vrRegDisq exceeds 1900. A closing
            ' record is written, and FimArquivo, entered with return address 2, switches to the
            ' next file and resets vrRegDisq to 0 before the loop continues.
            If opMgDest(0).Value = False Then
                If vrRegDisq > 1900 Then
                    errors = fGeraRegFimDirf()
                    pilhaRetorno.Push(2)
                    GoTo FimArquivo
RetornoNovoDisq:
                    If DirfTrue = -1 Then
                        GoTo FimGeracao
                    End If
                End If
            End If

            testeNrReg = testeNrReg + 1
            erro = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/7", CShort(testeNrReg * CPerc))

            oDrf.LeProximo()
        Loop

        ' Closes the last retention group of the company after the loop ends.
        errors = fGeraReg3()
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If
        j = 0
        Dim xDirf2RRA As o77DirfRRA = oDrfRRA
        ' RRA rows are read for company "000" in global mode and for the current company
        ' otherwise. With no rows the whole section is skipped, including its closing fGeraReg3.
        If chkGlobal.Value = vbChecked Then
            xDirf2RRA.CodEmpresa = "000"
        Else
            xDirf2RRA.CodEmpresa = sCodEmp
        End If
        xDirf2RRA.TotalSet = True
        j = xDirf2RRA.CalcNroRegs()
        If j = 0 Then
            GoTo FimRRA
        End If
        CPerc = 100 / j
        testeNrReg = 0
        xDirf2RRA.MontaSet()
        erro = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrfRRA.CodEmpresa, "", 0)
        iFase = 0
        ' RRA rows are grouped by NrRRA. The first row and every change of number open a group
        ' with fGeraRegIndPagRRA and a retention-code record, and a change also first closes the
        ' previous group with fGeraReg3. Each row writes one fGeraReg2RRA record.
        Do While xDirf2RRA.Retorno = 0
            Select Case True

                Case iFase = 0
                    iFase = 1

                    ' NOVO REGISTRO COM O NUMERO
                    NrRRAant = xDirf2RRA.NrRRA
                    errors = fGeraRegIndPagRRA()
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If
                    errors = fGeraRegCodReceita(xDirf2RRA.CodRetencao)
                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                Case Else
                    ' Filtro para um mesmo RRA
                    If xDirf2RRA.NrRRA <> NrRRAant Then
                        ' REGISTRO 3
                        errors = fGeraReg3()
                        If errors = -1 Then
                            CR_sResetProgresso()
                            GoTo FimProg
                        End If
                        ' REGISTRO "09"
                        errors = fGeraRegIndPagRRA()
                        If errors = -1 Then
                            CR_sResetProgresso()
                            GoTo FimProg
                        End If
                        errors = fGeraRegCodReceita(xDirf2RRA.CodRetencao)
                        If errors = -1 Then
                            CR_sResetProgresso()
                            GoTo FimProg
                        End If
                        NrRRAant = xDirf2RRA.NrRRA
                    End If
            End Select
            ' REGISTRO ADVOGADO
            errors = fGeraReg2RRA()
            If errors = -1 Then
                CR_sResetProgresso()
                GoTo FimProg
            End If
            testeNrReg = testeNrReg + 1
            erro = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/7", CShort(testeNrReg * CPerc))
            xDirf2RRA.LeProximo()
        Loop
        xDirf2RRA = Nothing
        ' REGISTRO 3
        errors = fGeraReg3()
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If
FimRRA:

        ' The health-plan section runs only when its option is checked. Otherwise control passes
        ' to FimBenefTitularDependAssistMed, which falls through to the company-loop check.
        If chkIdPlanoPrivAssistSaude.Value = vbUnchecked Then
            GoTo FimBenefTitularDependAssistMed
        End If
        ' PCD_CST0004 - Planos de Saúde
        Sql = "SELECT prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        ' Health-plan amounts are summed per provider CNPJ, supplier, titular CPF, beneficiary
        ' CPF, birth date, person and dependent number, with the monetary value (VLR) and the
        ' co-participation (VLRCO) kept separate. The ORDER BY uses the same columns, so all rows
        ' of one provider and titular arrive together.
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente, sum(finValorMonetario) AS VLR,"
        Sql &= " sum(finVlrCoparticipacao) AS VLRCO"
        Sql &= " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PRESTADOR_BENEFICIO, "
        If HSIS.CustomID = "CST0004" Then
            Sql &= " RUBRICA,"
        End If

        ' Unless the general option is checked, the DIRF table is joined so that only titulars
        ' already stored under retention code 0561 for this company are included.
        If chkDeclPlanoSaudeGeral.Value = vbUnchecked Then
            Sql &= " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC, DIRF"
        Else
            Sql &= " FICHAFINANC_DETALHE_BENEF,PESSOA_FUNC"
        End If

        If chkProcUnif.Value = vbUnchecked Then
            Sql &= " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                If i = 1 Then
                    Sql &= " WHERE (fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                Else
                    Sql &= " OR fihCodEmpresa = '" & tbEmpUnif(i) & "'"
                End If
            Next i
            Sql &= ")"
        End If

        Sql &= " AND fihTipoPessoa = tppCodTipoPessoa"
        Sql &= " AND tppCodRetencao ='0561'"

        Sql &= " AND fihCodPessoa = pfuCodPessoa"
        Sql &= " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        Sql &= " AND fihCodPessoa = finCodPessoa"
        Sql &= " AND fihDataCompet = finDataCompet"
        Sql &= " AND fihTipoFolha = finTipoFolha"
        Sql &= " AND fihTipoFolhaSecund = finTipoFolhaSecund"
        Sql &= " AND fihDtInicVigencia = finDtInicVigencia"
        Sql &= " AND fihCaracFolha = finCaracFolha"
        Sql &= " AND finDataPagto BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse)
        Sql &= " AND " & oLib.CR_FormatData(DtFinal, HSIS.BDClasse)

        Sql &= " AND finCodFornecedor = prsCodPrestador"
        ' Providers are filtered by the current company when P_EmpPrest differs from "000", and by
        ' "000" otherwise.
        If P_EmpPrest <> "000" Then
            Sql &= " AND prsCodEmpresa = '" & sCodEmp & "'"
        Else
            Sql &= " AND prsCodEmpresa = '" & P_EmpPrest & "'"
        End If

        If chkDeclPlanoSaudeGeral.Value = vbUnchecked Then
            Sql &= " AND drfCodEmpresa = '" & sCodEmp & "'"
            Sql &= " AND finBenefCPFTitular = drfIdentificacao"
            Sql &= " AND drfCodRetencao = '0561'"
        End If

        If HSIS.CustomID = "CST0071" Then
            Sql &= " AND not (fihTipoFolhaSecund in ('0121','0302','0501','0602','0603','0604','1000'))"
        End If
        ' inicio: SQL - Rubr Titular
        If HSIS.CustomID = "CST0004" Then
            ' For the CST0004 custom ID only rubrics of type 'D' are summed. RUBRICA was added to
            ' the FROM list above for this join.
            Sql &= " AND finCodigoRubrica = rubCodigoRubrica"
            Sql &= " AND rubTipo = 'D'"
        End If
        ' final: Rubr Titular

        Sql &= " GROUP BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente"
        Sql &= " ORDER BY prsCGCCompleto, finCodFornecedor, finBenefCPFTitular, finBenefCPF,"
        Sql &= " finBenefDataNascimento, finCodPessoa, finNroDependente"

        dsethea = HSIS.BDConexao.Execute(Sql)

        ' With no health-plan rows the section is skipped, which also avoids a division by zero
        ' when CPerc is computed.
        If dsethea.EOF Then
            GoTo FimTitTmpDep
        End If
        erro = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)
        ' The rows are counted by walking the recordset, and then the query is run again so that
        ' processing starts from the first row.
        j = 0
        Do While Not dsethea.EOF
            j = j + 1
            dsethea.MoveNext()
        Loop
        CPerc = 100 / j

        testeNrReg = 0

        dsethea = HSIS.BDConexao.Execute(Sql)

        ' One indicator record and the first provider's record are written before the loop.
        ' cgcPrestador and cpftitularant are seeded from the first row, so that row enters the
        ' accumulating branch.
        errors = fGeraRegIndPagPlanoPrivAssMed()
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If

        errors = fGeraRegInfOperPlanoPrivAssMed(CStr(dsethea("finCodFornecedor").Value))

        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If

        cgcPrestador = CStr(dsethea("prsCGCCompleto").Value)
        cpftitularant = CStr(dsethea("finBenefCPFTitular").Value)

        ' vtRegBenef is rebuilt empty with slots 0 and 1. Slot 1 is the titular, slots from 2 up
        ' are dependents, and i_Dep = 0 means no dependent slot exists yet.
        ReDim vtRegBenef(0)
        ReDim vtRegBenef(1) ' Titular + Dep
        i_Dep = 0

        Do While Not dsethea.EOF

            'inicio: monitorando pq não declara valores -GRU161219-3
            If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                ' Diagnostic output: when txNRegistros holds a positive limit and testeNrReg has
                ' reached it, each row shows a numbered message naming the branch taken. Display 1
                ' marks entry to the loop body.
                MsgBox6("Display 1 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                       cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                       vbCritical, "Monitoramento")


            End If
            'fim: monitorando pq não declara valores -GRU161219-3
            If dsethea("finBenefCPFTitular").Value = cpftitularant And cgcPrestador = dsethea("prsCGCCompleto").Value Then  ' se mudou titular solta rodapé e inicia novo registro
                ' Same titular and same provider means the row is accumulated. A row whose
                ' beneficiary CPF equals the titular CPF adds to slot 1 and refreshes the
                ' titular's name and birth date.
                If dsethea("finBenefCPFTitular").Value = dsethea("finBenefCPF").Value Then
                    If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                        MsgBox6("Display 2 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                               cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                               vbCritical, "Monitoramento")
                    End If
                    vtRegBenef(1).CPF = CStr(dsethea("finBenefCPF").Value)
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea("finCodPessoa").Value)
                    vtRegBenef(1).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea("VLR").Value) + CDbl(0 & dsethea("VLRCO").Value)))
                    vtRegBenef(1).DataNasc = "" & dsethea("finBenefDataNascimento").Value
                    vtRegBenef(1).RelDepend = ""
                    vtRegBenef(1).Proc = 0
                    ' novos
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea("finBenefCPFTitular").Value

                ElseIf Not IsDBNull(dsethea("finBenefDataNascimento").Value) Then

                    If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                        MsgBox6("Display 3 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                               cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                               vbCritical, "Monitoramento")
                    End If
                    ' Age at DtFinal is computed in whole years. DateDiff counts calendar years,
                    ' and one is taken off when the birthday in DtFinal's year falls after
                    ' DtFinal. Someone born in July of year Y, with DtFinal in March of year Y +
                    ' 18, gets 18 - 1 = 17. Negative results become 0.
                    dif_Ano = DateDiff6("yyyy", dsethea("finBenefDataNascimento").Value, DtFinal, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                    If (Format6(DateAdd6("yyyy", dif_Ano, dsethea("finBenefDataNascimento").Value), "yyyy/mm/dd", 0, 0) > Format6(DtFinal, "yyyy/mm/dd", 0, 0)) Then dif_Ano = dif_Ano - 1
                    If dif_Ano < 0 Then dif_Ano = 0
                    ' A dependent under 18 gets a dependent slot even without a CPF. From 18 on a
                    ' CPF is required, and an adult without one has the amount added to the
                    ' titular's slot instead.
                    If dif_Ano < 18 Then

                        ' The first dependent takes slot 2 directly. Later rows search slots 2 up
                        ' to the upper bound for the same CPF, birth text and name. A match reuses
                        ' that slot, so its amounts add up; otherwise one slot is appended. Rows
                        ' for A, B, A fill slots 2, 3 and then 2 again.
                        If i_Dep < 2 Then
                            i_Dep = 2
                            ReDim Preserve vtRegBenef(i_Dep) 'tem q alocar +1
                        Else
                            UltimoRegBenef = False
                            For i = 2 To UBound6(vtRegBenef, 1)
                                xCPF = "" & dsethea("finBenefCPF").Value
                                xNasc = "" & dsethea("finBenefDataNascimento").Value
                                xNome = oModObj.CR_fGetNomeDependente(dsethea("finCodPessoa").Value, dsethea("finNroDependente").Value)

                                If xCPF = vtRegBenef(i).CPF And xNasc = vtRegBenef(i).DataNasc And xNome = vtRegBenef(i).Nome Then
                                    i_Dep = i
                                    UltimoRegBenef = True
                                    Exit For
                                End If
                            Next
                            If UltimoRegBenef = False Then
                                i_Dep = UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(i_Dep) 'tem q alocar +1
                            End If
                        End If

                        vtRegBenef(i_Dep).CPF = "" & dsethea("finBenefCPF").Value
                        vtRegBenef(i_Dep).Nome = oModObj.CR_fGetNomeDependente(dsethea("finCodPessoa").Value, dsethea("finNroDependente").Value)
                        vtRegBenef(i_Dep).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea("VLR").Value) + CDbl(0 & dsethea("VLRCO").Value)))
                        vtRegBenef(i_Dep).DataNasc = "" & dsethea("finBenefDataNascimento").Value
                        vtRegBenef(i_Dep).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea("finCodPessoa").Value, _
                                dsethea("finNroDependente").Value)
                        vtRegBenef(i_Dep).Proc = 0
                        ' novos
                        vtRegBenef(i_Dep).PrestadorCNPJ = "" & dsethea("prsCGCCompleto").Value
                        vtRegBenef(i_Dep).CPFTitular = "" & dsethea("finBenefCPFTitular").Value
                        ' Slot 1 gets the titular's CPF and name even when only dependents have
                        ' rows, so the titular slot is filled for fGeraRegBenefAssMed.
                        vtRegBenef(1).CPF = "" & dsethea("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea("finCodPessoa").Value)
                        ' fim: declara menores de 18 sim - GRU170216-3
                    ElseIf Not IsDBNull(dsethea("finBenefCPF").Value) AndAlso Trim(dsethea("finBenefCPF").Value) <> "" Then
                        If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                            MsgBox6("Display 4 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                                   cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                                   vbCritical, "Monitoramento")
                        End If

                        If i_Dep < 2 Then
                            i_Dep = 2
                            ReDim Preserve vtRegBenef(i_Dep) 'tem q alocar +1
                        Else
                            UltimoRegBenef = False
                            For i = 2 To UBound6(vtRegBenef, 1)
                                xCPF = "" & dsethea("finBenefCPF").Value
                                xNasc = "" & dsethea("finBenefDataNascimento").Value
                                xNome = oModObj.CR_fGetNomeDependente(dsethea("finCodPessoa").Value, dsethea("finNroDependente").Value)
                                If xCPF = vtRegBenef(i).CPF And xNasc = vtRegBenef(i).DataNasc And xNome = vtRegBenef(i).Nome Then
                                    i_Dep = i
                                    UltimoRegBenef = True
                                    Exit For
                                End If
                            Next
                            If UltimoRegBenef = False Then
                                i_Dep = UBound6(vtRegBenef, 1) + 1
                                ReDim Preserve vtRegBenef(i_Dep) 'tem q alocar +1
                            End If
                        End If

                        vtRegBenef(i_Dep).CPF = "" & dsethea("finBenefCPF").Value
                        vtRegBenef(i_Dep).Nome = oModObj.CR_fGetNomeDependente(dsethea("finCodPessoa").Value, dsethea("finNroDependente").Value)
                        vtRegBenef(i_Dep).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea("VLR").Value) + CDbl(0 & dsethea("VLRCO").Value)))
                        vtRegBenef(i_Dep).DataNasc = "" & dsethea("finBenefDataNascimento").Value
                        vtRegBenef(i_Dep).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea("finCodPessoa").Value, dsethea("finNroDependente").Value)
                        vtRegBenef(i_Dep).Proc = 0
                        ' novos
                        vtRegBenef(i_Dep).PrestadorCNPJ = "" & dsethea("prsCGCCompleto").Value
                        vtRegBenef(i_Dep).CPFTitular = "" & dsethea("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea("finCodPessoa").Value)
                    Else
                        If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                            MsgBox6("Display 5 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                                   cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                                   vbCritical, "Monitoramento")
                        End If
                        vtRegBenef(1).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea("VLR").Value) + CDbl(0 & dsethea("VLRCO").Value)))
                        ' novos
                        vtRegBenef(1).PrestadorCNPJ = "" & dsethea("prsCGCCompleto").Value
                        vtRegBenef(1).CPFTitular = "" & dsethea("finBenefCPFTitular").Value
                        vtRegBenef(1).CPF = "" & dsethea("finBenefCPFTitular").Value
                        vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea("finCodPessoa").Value)
                    End If

                ElseIf Not IsDBNull(dsethea("finBenefCPF").Value) AndAlso Trim(dsethea("finBenefCPF").Value) <> "" Then
                    ' Without a birth date, a dependent with a CPF is handled like an adult
                    ' dependent. With neither a birth date nor a CPF, the amount goes to the
                    ' titular.
                    If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                        MsgBox6("Display 6 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                               cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                               vbCritical, "Monitoramento")
                    End If

                    If i_Dep < 2 Then
                        i_Dep = 2
                        ReDim Preserve vtRegBenef(i_Dep) 'tem q alocar +1
                    Else
                        UltimoRegBenef = False
                        For i = 2 To UBound6(vtRegBenef, 1)
                            xCPF = "" & dsethea("finBenefCPF").Value
                            xNasc = "" & dsethea("finBenefDataNascimento").Value
                            xNome = oModObj.CR_fGetNomeDependente(dsethea("finCodPessoa").Value, dsethea("finNroDependente").Value)
                            If xCPF = vtRegBenef(i).CPF And xNasc = vtRegBenef(i).DataNasc And xNome = vtRegBenef(i).Nome Then
                                i_Dep = i
                                UltimoRegBenef = True
                                Exit For
                            End If
                        Next
                        If UltimoRegBenef = False Then
                            i_Dep = UBound6(vtRegBenef, 1) + 1
                            ReDim Preserve vtRegBenef(i_Dep) 'tem q alocar +1
                        End If
                    End If

                    vtRegBenef(i_Dep).CPF = "" & dsethea("finBenefCPF").Value
                    vtRegBenef(i_Dep).Nome = oModObj.CR_fGetNomeDependente(dsethea("finCodPessoa").Value, dsethea("finNroDependente").Value)

                    vtRegBenef(i_Dep).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea("VLR").Value) + CDbl(0 & dsethea("VLRCO").Value)))
                    vtRegBenef(i_Dep).DataNasc = "" & dsethea("finBenefDataNascimento").Value
                    vtRegBenef(i_Dep).RelDepend = oModObj.CR_f77RelDependDIRF(dsethea("finCodPessoa").Value, dsethea("finNroDependente").Value)
                    vtRegBenef(i_Dep).Proc = 0
                    ' novos
                    vtRegBenef(i_Dep).PrestadorCNPJ = "" & dsethea("prsCGCCompleto").Value
                    vtRegBenef(i_Dep).CPFTitular = "" & dsethea("finBenefCPFTitular").Value
                    vtRegBenef(1).CPF = "" & dsethea("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea("finCodPessoa").Value)
                Else
                    ' monitorando pq nao declara valores

                    If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                        MsgBox6("Display 7 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                               cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                               vbCritical, "Monitoramento")
                    End If
                    vtRegBenef(1).Valor += CDbl(oLib.CR_fFormataValor(CDbl(0 & dsethea("VLR").Value) + CDbl(0 & dsethea("VLRCO").Value)))
                    ' novos
                    vtRegBenef(1).PrestadorCNPJ = "" & dsethea("prsCGCCompleto").Value
                    vtRegBenef(1).CPFTitular = "" & dsethea("finBenefCPFTitular").Value
                    vtRegBenef(1).CPF = "" & dsethea("finBenefCPFTitular").Value
                    vtRegBenef(1).Nome = oModObj.CR_fGetNomePessoa(dsethea("finCodPessoa").Value)
                End If

            Else  ' Gera título com rodapé
                ' inicio: monitorando pq não declara valores
                If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                    MsgBox6("Display 8 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                           cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                           vbCritical, "Monitoramento")
                End If
                ' fim: monitorando pq não declara valores
                errors = fGeraRegBenefAssMed()
                If errors = -1 Then
                    CR_sResetProgresso()
                    GoTo FimProg
                End If

                ' A change of titular or provider writes the accumulated group with
                ' fGeraRegBenefAssMed before the new titular is remembered.
                cpftitularant = CStr(dsethea("finBenefCPFTitular").Value)
                ' inicio: monitorando pq não declara valores
                If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                    MsgBox6("Display 9 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                           cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                           vbCritical, "Monitoramento")
                End If
                ' fim: monitorando pq não declara valores

                If dsethea("prsCGCCompleto").Value <> cgcPrestador Then
                    ' inicio: monitorando pq não declara valores
                    If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                        MsgBox6("Display 10 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                               cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                               vbCritical, "Monitoramento")
                    End If
                    If CDbl(Me.txNRegistros.Text) > 0 And testeNrReg >= CDbl(Me.txNRegistros.Text) Then
                        MsgBox6("Display 11 " & "CodPessoa:" & dsethea("finCodPessoa").Value & " CPF:" & dsethea("finBenefCPFTitular").Value & "/" & _
                               cpftitularant & " Cnpj Prest." & dsethea("prsCGCCompleto").Value & "/" & cgcPrestador, _
                               vbCritical, "Monitoramento")
                    End If
                    ' fim: monitorando pq não declara valores
                    errors = fGeraRegInfOperPlanoPrivAssMed(CStr(dsethea("finCodFornecedor").Value))

                    If errors = -1 Then
                        CR_sResetProgresso()
                        GoTo FimProg
                    End If

                    ' A new provider also needs its own provider record before its titulars are
                    ' written. The provider CNPJ is remembered only after that record is written.
                    cgcPrestador = CStr(dsethea("prsCGCCompleto").Value)
                End If
                'GRU161219 - fim

                ReDim vtRegBenef(0)
                ' The array is reset, and Continue Do skips MoveNext and the progress count. The
                ' same row is read again, now matching cpftitularant and cgcPrestador, and is
                ' accumulated into the fresh group.
                ReDim vtRegBenef(1) ' Titular + Dep
                i_Dep = 0

                ' MUDOU O TITULAR
                ' pode ter mudado o CGC e não o Titular
                Continue Do
            End If

            testeNrReg = testeNrReg + 1

            erro = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 7/7 Reg.: " & testeNrReg, CShort(testeNrReg * CPerc))

            dsethea.MoveNext()
        Loop
        ' After the last row, the open group has not been written yet, so it is flushed here.
        errors = fGeraRegBenefAssMed()
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If

FimBenefTitularDependAssistMed:

FimTitTmpDep:

        ' fim PCD_CST0004
        ' Laço de filial substituído por laço de empresa
        If chkGlobal.Value = vbChecked Then
            ' Global mode loops back to LeNovaEmp for the next company. FimEmp is reached once,
            ' after the list runs out or after the single company.
            GoTo LeNovaEmp
        End If
FimEmp:
        ' The closing record ends the current file. A -1 from it aborts through FimProg.
        errors = fGeraRegFimDirf() ' Tot Geral da Empresa
        If errors = -1 Then
            CR_sResetProgresso()
            GoTo FimProg
        End If
FimGeracao:
        CR_sResetProgresso()
        Me.Refresh()

        CR_s77SetRPreviewDim(Report1, "DIRF")

        ' The occurrence report is printed only when lgOcorr is 1. A global run shows all stored
        ' occurrences, and a single-company run filters them by dfoCodEmpresa.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
            If chkGlobal.Value = vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If

            ' Single quotes in the company name are doubled so the formula string stays valid; for
            ' example, O'X becomes O''X.
            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)
            If Not Report1.Action(1) Then
                erro = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, vbCritical, "Impressão", 0)
            End If
        End If

FimProg:
        CR_sResetProgresso()
        Me.Refresh()
        ' FimProg is reached both on success and on aborts, so the file is closed only if
        ' ArqAberto says it is open, and the mouse pointer is restored in either case.
        If ArqAberto = -1 Then
            FileClose6(ArqMagto)
        End If
        Me.MousePointer = vbDefault
        Exit Sub

trataerro:
        ' The save dialog raises this error because CancelError is True. ProximaGeracao has
        ' already set ArqAberto to 0, so nothing needs closing before the exit.
        If Err.Number = 32755 Then ' Processo cancelado pelo usuário
            Me.MousePointer = vbDefault
            Exit Sub
        End If

        ' iNroArq above 1 means a continuation file was being opened, so drive-not-ready and
        ' missing-path errors end the run. On the first file the same errors go back to
        ' ProximaGeracao to ask for another name.
        If iNroArq > 1 Then
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", vbCritical, "Geração DIRF")
                GoTo FimProg
            ElseIf Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", vbCritical, "Geração DIRF")
                GoTo FimProg
            End If
        Else
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", vbCritical, "Geração DIRF")
                Resume ProximaGeracao
            ElseIf Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", vbCritical, "Geração DIRF")
                Resume ProximaGeracao
            End If
        End If
        ' Other errors go to the shared handler along with the checkpoint number. Its answer 4
        ' retries the failing statement with Resume, 5 continues with the next statement, and any
        ' other answer ends the run at FimProg.
        erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 1, "Geração DIRF Ln.: " & ErrorNumber)
        Select Case erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        Resume FimProg

        Resume
FimArquivo:

        ' FimArquivo closes the current file before a new one is opened. With the diskette option
        ' the user must swap disks. Cancel sets DirfTrue = -1 and jumps to posicao without opening
        ' a file, leaving ArqAberto at 0 so FimProg does not close the file again.
        If ArqAberto = -1 Then
            FileClose6(ArqMagto)
        End If

        ArqAberto = 0
        If opMgDest(2).Value Then
            erro = MsgBox6("Coloque outro disquete na unidade!", vbOKCancel, "Troca de Disquete")
            If erro = vbCancel Then
                DirfTrue = -1
                GoTo posicao
            End If
            DirfTrue = 0
        Else
            DirfTrue = 0
        End If

        ' Once iNroArq is above 1, a failure of the open below makes trataerro end the run instead
        ' of reopening the save dialog.
        iNroArq = iNroArq + 1

        If opMgDest(1).Value Or opTpProc(1).Value Then
            ' Swaps the three-digit suffix for the new sequence number. For example,
            ' "C:\DIRF.TXT.001" becomes "C:\DIRF.TXT.002" when iNroArq is 2. The condition is the
            ' same one that appended ".001", so the last three characters are always that suffix.
            ' With only the diskette option set, the same name is written again on the new disk.
            ArqDest = Mid(ArqDest, 1, Len6(ArqDest) - 3)
            ArqDest = ArqDest & Format6(iNroArq, "000", 0, 0)
        End If

        ArqMagto = FreeFile6(0)

        FileOpen6(ArqMagto, ArqDest, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        ArqAberto = -1

        ' vrRegDisq restarts at 0, so the 1900 threshold is measured per file.
        vrRegDisq = 0
posicao:

        ' Pops the address pushed by the caller and jumps back to it. Reaching posicao with an
        ' empty stack raises runtime error 3, which goes through trataerro like any other error.
        If pilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case pilhaRetorno.Pop()
            Case 1
                GoTo RetornoNovoArq
            Case 2
                GoTo RetornoNovoDisq
        End Select
    End Sub

End Class
