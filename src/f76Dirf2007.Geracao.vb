Partial Friend Class f76Dirf2007
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Geração DIRF, as the sibling 2007 forms run it: checks the fields, asks for the file, totals
    ''' each company's payslips (individuals, then legal entities) through fGrvDirfCol and its
    ''' external beneficiaries through fGrvDirfExt into DIRF rows, then writes records 1, 2, 3 and 9
    ''' from those rows, splitting the file where the destination asks, and prints the occurrence
    ''' report. This form has no rubric-group choice: the DIRF group 7 is used.
    ''' </summary>
    Private Sub cmdGera_Click() Handles cmdGera.Click
        ' Return points after FIMMUDA has opened the next file: 1 a branch break, 2 the record limit.
        Dim pilhaRetorno As New Stack(Of Integer)
        Dim Arquivo As String = ""
        Dim vsCpf As String = ""
        Dim sIn As String = ""
        Dim sIdent As String = ""
        Dim vEmp, vPar As List(Of Object)
        Dim JaAcessou, msgRet, i, j, iTp, iMes, y1, nUnidade As Short
        Dim vnQtdLin, vnSequencial As Integer
        Dim var As Single
        Dim ganN As Double

        On Error GoTo TratErro
        If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
            msgRet = oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If
        ' chkSubDD and chkLimDed are accepted only for base year 2004.
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> 2004 And (chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked Or chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked) Then
            MsgBox6("Assinalamento indevido para ano base (calendário) diferente de 2004!", MsgBoxStyle.Information, "Crítica")
            SSTab1.Tab = 0
            Exit Sub
        End If
        vrCodGrupo = 7
        SSTab1.Tab = 3
        If Trim(txNomeResp.Text) = "" Then
            msgRet = oErr.CR_Msg(24, 64, "Crítica")
            txNomeResp.SetFocus()
            Exit Sub
        End If
        ' A CPF that is not 11 digits or fails its check digit goes on only when confirmed (6, Yes).
        vsCpf = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        If Len6(vsCpf) <> 11 OrElse Not oLib.CR_fCalcDgCPF(vsCpf) Then
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If
        ' The phone is "area-number", both numeric: "11-5551234" gives "11" and "5551234".
        i = InStr(txTel.Text, "-")
        If i = 0 OrElse Not IsNumeric6(Mid(txTel.Text, 1, i - 1)) OrElse Not IsNumeric6(Mid(txTel.Text, i + 1)) Then
            msgRet = oErr.CR_Msg(374, 16, "DIRF")
            txTel.SetFocus()
            Exit Sub
        End If
        dddTelefResp = Mid(txTel.Text, 1, i - 1)
        nroTelefResp = Mid(txTel.Text, i + 1)
        If Trim(txRamalResp.Text) = "" Then txRamalResp.Text = 0
        If Not IsNumeric6(Trim(txRamalResp.Text)) Then
            msgRet = oErr.CR_Msg(24, 64, "Crítica")
            txRamalResp.SetFocus()
            Exit Sub
        End If
        ' Of the fax only the number after the dash is kept; an empty fax is "0".
        If Trim(txFax.Text) = "" Then
            nrofaxResp = "0"
        Else
            i = InStr(txFax.Text, "-")
            If i = 0 OrElse Not IsNumeric6(Mid(txFax.Text, 1, i - 1)) OrElse Not IsNumeric6(Mid(txFax.Text, i + 1)) Then
                msgRet = oErr.CR_Msg(375, 16, "DIRF")
                txFax.SetFocus()
                Exit Sub
            End If
            nrofaxResp = Mid(txFax.Text, i + 1)
        End If
        SSTab1.Tab = 4
        ' The event date is required unless the declaration is the normal one (opSitDecl(0)).
        If Not opSitDecl(0).Value AndAlso Not IsDate6(txeDataEvento.FormattedText) Then
            msgRet = oErr.CR_Msg(22, 16, "Crítica")
            txeDataEvento.SetFocus()
            Exit Sub
        End If
        vsCpf = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        If Len6(vsCpf) <> 11 OrElse Not oLib.CR_fCalcDgCPF(vsCpf) Then
            If oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> 6 Then
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If
        If Not IsNumeric6(txVal.Text) Then
            msgRet = oErr.CR_Msg(24, 64, "Crítica")
            txVal.SetFocus()
            Exit Sub
        End If
        SSTab1.Tab = 0
        ' Global: every company the user may see; the trailing comma ends the last code.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.crEnumTipoEmpresa) & ","
        End If

INICIO:
        JaAcessou = 0
        oCmDialog.DialogTitle = "Salva arquivo DIRF como"
        oCmDialog.Filter = "DIRF"
        oCmDialog.FileName = "DIRF"
        oCmDialog.InitDir = ""
        ' Cancelling the dialog raises 32755, which TratErro handles.
        oCmDialog.CancelError = True
        oCmDialog.Action = 2
        DoEvents6()
        Me.Refresh()
        Arquivo = oCmDialog.FileName
        ' A diskette (opMgDest(2)) needs drive A or B; the other destinations refuse them.
        If opMgDest(2).Value <> (Strings.Left(Arquivo, 1) = "A" Or Strings.Left(Arquivo, 1) = "B") Then
            msgRet = oErr.CR_Msg(279, 64, "Crítica")
            Exit Sub
        End If
        If Arquivo = "" Then Exit Sub
        ' Split files are numbered in the last three characters: DIRF.001, DIRF.002 ...
        If opMgDest(1).Value Or opTpProc(1).Value Then Arquivo = Arquivo & ".001"
        y1 = 1
        ArqMagto = FreeFile6(0)
        FileOpen6(ArqMagto, Arquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        JaAcessou = -1
        MousePointer = 11
        msgRet = fCargaDedDep()
        If msgRet = -1 Then GoTo FIMTRAT
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            msgRet = fMontaProcUnif()
            If msgRet = -1 Then GoTo FIMTRAT
        End If
        ' Global mode clears every company's rows once; a single company only its own, below.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            oDrfOcor.ExcluiGeral()
            oDrf.ExcluiGeral()
        End If
        iIndEmp = 0
        iNrEmpProc = 0
        lgOcorr = 0
        vrRegDisq = 0
        nUnidade = 0
        vrNrSeq = 0
PROXEMP:
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            iIndEmp = iIndEmp + 1
            i = InStr(iIndEmp, sListaEmp, ",")
            If i = 0 Then GoTo GERAFIM
            sCodEmp = Mid(sListaEmp, iIndEmp, i - iIndEmp)
            iIndEmp = i
        Else
            sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        End If
        iNrEmpProc = iNrEmpProc + 1
        msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
        If fPesqPrDirfEmp() = -1 OrElse fPesqPrDirfFil() = -1 Then
            CR_sResetProgresso()
            GoTo FIMTRAT
        End If
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            oDrfOcor.CodEmpresa = sCodEmp
            oDrfOcor.Exclui()
            oDrf.CodEmpresa = sCodEmp
            oDrf.Exclui(0)
            lgOcorr = 0
        End If
        ' The companies read: this one, or with unified processing every company in tbEmpUnif.
        vEmp = New List(Of Object)
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            vEmp.Add(sCodEmp)
        Else
            For i = 1 To UBound6(tbEmpUnif, 1)
                vEmp.Add(tbEmpUnif(i))
            Next
        End If
        sIn = " IN (" & Mid(Replace(Space(vEmp.Count), " ", ",?"), 2) & ")"

        ' Phases 1 and 2: payslips of individuals (iTp 1, by CPF) and of legal entities (iTp 2, by CNPJ).
        For iTp = 1 To 2
            vPar = New List(Of Object)(vEmp)
            sIdent = If(iTp = 1, "pfiCPFNumeroDigito", "pjuCGCCompleto")
            Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, MATRICULA_EXTERNA, PESSOA_PESS, PESSOA_FUNC"
            If iTp = 1 Then
                Sql = Sql & ", PESSOA_FISICA, TIPOFOLHA WHERE fihCodEmpresa" & sIn
                Sql = Sql & " AND fihTipoFolhaSecund = tflCodFolha AND tflCodEmpresa = ? AND fihCodPessoa = pfiCodPessoa"
                vPar.Add(P_EmpTpFolha)
            Else
                Sql = Sql & ", PESSOA_JURIDICA WHERE fihCodEmpresa" & sIn & " AND fihCodPessoa = pjuCodPessoa"
            End If
            Sql = Sql & " AND fihTipoPessoa = tppCodTipoPessoa AND tppCodRetencao is Not Null"
            Sql = Sql & " AND fihCodPessoa = mteCodPessoa AND fihCodPessoa = pesCodPessoa AND fihCodPessoa = pfuCodPessoa"
            Sql = Sql & " AND pfuDtInicioContrato <= ? AND tppTipoFisJur = " & iTp & " AND fihDataPagto BETWEEN ? AND ?"
            vPar.AddRange({Format6(DtFinal, "yyyy-mm-dd"), Format6(dtInicio, "yyyy-mm-dd"), Format6(DtFinal, "yyyy-mm-dd")})
            dsethea = fAbreConsulta("SELECT Count(*) AS C" & Sql, vPar.ToArray())
            vnQtdLin = 0 & dsethea.Fields("c").Value
            If vnQtdLin = 0 Then GoTo PROXFASE
            var = 100 / vnQtdLin
            vnSequencial = 0
            If iTp = 1 Then
                Sql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*, TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*, pfiCPFNumeroDigito" & Sql
            Else
                Sql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*, TIPO_PESSOA.*, MATRICULA_EXTERNA.*, pjuCGCCompleto" & Sql
            End If
            Sql = Sql & " ORDER BY fihCodEmpresa, tppCodRetencao, " & sIdent & ", fihCodPessoa, fihDataPagto ASC"
            dsethea = fAbreConsulta(Sql, vPar.ToArray())
            msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
            ' The group kept by fGrvDirfCol starts as the first row's.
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
            identifAnt = "" & dsethea.Fields(sIdent).Value
            If Trim(identifAnt) = "" Then identifAnt = ""
            identifAtu = identifAnt
            sZeraDirf(True)
            While Not dsethea.EOF
                ' A row without CPF/CNPJ is logged as an occurrence and left out.
                If Trim("" & dsethea.Fields(sIdent).Value) = "" Then
                    If fGravaOccor(1) = -1 Then GoTo FIMTRAT
                    GoTo PROXHEA
                End If
                If opSitEst(3).Value AndAlso vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then GoTo PROXHEA
                Sql = "SELECT grrCodSubGrupo, sum(" & If(CR77LibLogin.HSIS.BDClasse = 4, "Cast(finValorMonetario as double)", "finValorMonetario") & " * grrFatorMultipl / grrFatorDivisao) as VLR"
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, FICHAFINANC_DETALHE WHERE grrCodEmpresa = ? AND grrCodGrupo = ?"
                Sql = Sql & " AND finCodPessoa = ? AND finDataCompet = ? AND finTipoFolha = ? AND finTipoFolhaSecund = ?"
                Sql = Sql & " AND finDtInicVigencia = ? AND finCaracFolha = ? AND finCodigoRubrica = grrCodigoRubrica"
                Sql = Sql & " GROUP BY grrCodSubGrupo ORDER BY grrCodSubGrupo ASC"
                With dsethea
                    dsetdet = fAbreConsulta(Sql, P_EmpRubrica, vrCodGrupo, .Fields("fihCodPessoa").Value, .Fields("fihDataCompet").Value, .Fields("fihTipoFolha").Value,
                                            .Fields("fihTipoFolhaSecund").Value, Format6(.Fields("fihDtInicVigencia").Value, "yyyy-mm-dd"), .Fields("fihCaracFolha").Value)
                End With
                sZeraDirf(False)
                ganN = 0
                iMes = Month(dsethea.Fields("fihDataPagto").Value)
                While Not dsetdet.EOF
                    sSomaSubGrupo(iTp, iMes, ganN)
                    dsetdet.MoveNext()
                End While
                If iTp = 1 Then
                    ' A payroll of type 4 goes to row 13 (the 13th salary's), without the income deductions.
                    If dsethea.Fields("tflTipoFolha").Value = 4 Then
                        For j = 1 To 7
                            If j <> 4 Then
                                vtDirf(13, j) = vtDirf(13, j) + vtDirf(iMes, j)
                                vtDirf(iMes, j) = 0
                            End If
                        Next
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                    End If
                    ' Without subgroup 101 the dependants' deduction is their number times the month's value.
                    If ganN = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then ganN = dsethea.Fields("fihDepIRRF").Value * vtDedDep(iMes)
                    If vtDirf(iMes, 1) > 0 Then vtDirf(iMes, 4) = ganN
                    If vtDirf(13, 1) > 0 Then vtDirf(13, 4) = ganN
                End If
                If fGrvDirfCol(0, iTp) = -1 Then GoTo FIMTRAT
PROXHEA:
                vnSequencial = vnSequencial + 1
                msgRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase " & iTp & "/5", vnSequencial * var)
                dsethea.MoveNext()
            End While
            If fGrvDirfCol(1, iTp) = -1 Then GoTo FIMTRAT
PROXFASE:
        Next iTp

        ' Phases 3 and 4: external beneficiaries, individuals (by CPF) and legal entities (by CNPJ).
        For iTp = 1 To 2
            vPar = New List(Of Object)(vEmp)
            vPar.Add(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)))
            sIdent = If(iTp = 1, "behCPF", "behCGC")
            Sql = " FROM BENEF_EXT_HEADER WHERE behCodEmpresa" & sIn & " AND behAnoRef = ? AND behTipoPessoa = " & iTp
            dsethea = fAbreConsulta("SELECT Count(*) AS C" & Sql, vPar.ToArray())
            vnQtdLin = 0 & dsethea.Fields("c").Value
            If vnQtdLin = 0 Then GoTo PROXFASEEXT
            var = 100 / vnQtdLin
            vnSequencial = 0
            Sql = "SELECT *" & Sql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, " & sIdent & ", behCodBenefExt ASC"
            dsethea = fAbreConsulta(Sql, vPar.ToArray())
            msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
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
            identifAnt = "" & dsethea.Fields(sIdent).Value
            If Trim(identifAnt) = "" Then identifAnt = ""
            identifAtu = identifAnt
            sZeraDirf(True)
            While Not dsethea.EOF
                If Trim("" & dsethea.Fields(sIdent).Value) = "" Then
                    If fGravaOccor(2) = -1 Then GoTo FIMTRAT
                    GoTo PROXBEH
                End If
                If opSitEst(3).Value AndAlso vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then GoTo PROXBEH
                Sql = "SELECT bedMesRef, grrCodSubGrupo, sum(" & If(CR77LibLogin.HSIS.BDClasse = 4, "Cast(bedValor as double)", "bedValor") & " * grrFatorMultipl / grrFatorDivisao) as VLR"
                Sql = Sql & " FROM GRUPAMENTO_RUBRICA, BENEF_EXT_DETALHE WHERE grrCodEmpresa = ? AND grrCodGrupo = ?"
                Sql = Sql & " AND bedCodEmpresa = ? AND bedAnoRef = ? AND bedNroFilial = ? AND bedCodRetencao = ? AND bedCodBenefExt = ?"
                Sql = Sql & " AND bedCodigoRubrica = grrCodigoRubrica GROUP BY bedMesRef, grrCodSubGrupo ORDER BY bedMesRef, grrCodSubGrupo ASC"
                With dsethea
                    dsetdet = fAbreConsulta(Sql, P_EmpRubrica, vrCodGrupo, .Fields("behCodEmpresa").Value, .Fields("behAnoRef").Value, .Fields("behNroFilial").Value,
                                            .Fields("behCodRetencao").Value, .Fields("behCodBenefExt").Value)
                End With
                sZeraDirf(False)
                ganN = 0
                ' The details come by month; an individual's month is handed to fGrvDirfExt when the
                ' next month starts, and the last one after the loop.
                iMesBE = If(dsetdet.EOF, 0, dsetdet.Fields("bedMesRef").Value)
                While Not dsetdet.EOF
                    iMes = dsetdet.Fields("bedMesRef").Value
                    If iTp = 1 And iMesBE <> iMes Then
                        If fGrvDirfExt(0, 1) = -1 Then GoTo FIMTRAT
                        iMesBE = iMes
                        ganN = 0
                    End If
                    sSomaSubGrupo(iTp, iMes, ganN)
                    If iTp = 1 And iMes <> 0 Then
                        If vtDirf(iMes, 1) > 0 Then vtDirf(iMes, 4) = ganN
                        If vtDirf(13, 1) > 0 Then vtDirf(13, 4) = ganN
                    End If
                    dsetdet.MoveNext()
                End While
                If fGrvDirfExt(0, iTp) = -1 Then GoTo FIMTRAT
PROXBEH:
                vnSequencial = vnSequencial + 1
                msgRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase " & (iTp + 2) & "/5", vnSequencial * var)
                dsethea.MoveNext()
                DoEvents6()
            End While
            If fGrvDirfExt(1, iTp) = -1 Then GoTo FIMTRAT
PROXFASEEXT:
        Next iTp
        dsethea = Nothing
        dsetdet = Nothing

        ' Phase 5: the file, from the DIRF rows of this company (of company "000" in global mode).
        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)
        cgcResp = fPesqCgcCompl(filial_resp)
        If Trim(cgcResp) = "-1" Then GoTo FIMTRAT
        ' In global mode all companies share one file, so the counters run on.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            vrRegDisq = 0
            nUnidade = 0
            vrNrSeq = 0
        End If
        sZeraDirf(False)
        vr_Tp2_Tot = 0
        oDrf.CodEmpresa = sCodEmp
        oDrf.TotalSet = True
        vnQtdLin = oDrf.CalcNroRegs()
        If vnQtdLin = 0 Then
            msgRet = oErr.CR_Msg(289, 16, "Crítica")
            GoTo FIMARQ
        End If
        var = 100 / vnQtdLin
        vnSequencial = 0
        oDrf.MontaSet()
        msgRet = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)
        ' The first row opens its branch with a type 1 record. A branch break closes the group
        ' with a type 3 record (and, by CNPJ, the file with a type 9) and opens the next branch;
        ' a change of retention code only closes the group.
        If oDrf.Retorno <> 0 Then GoTo FIMREG
        GoTo NOVAFIL
PROXREG:
        If oDrf.NroFilial <> filial_ant Then
            If fGeraReg3() = -1 Then GoTo FIMTRAT
            If opTpProc(1).Value Then
                If fGeraReg9() = -1 Then GoTo FIMTRAT
                vrNrSeq = 0
                pilhaRetorno.Push(1)
                GoTo FIMMUDA
            End If
            GoTo NOVAFIL
        ElseIf oDrf.CodRetencao <> cdret_ant Then
            If fGeraReg3() = -1 Then GoTo FIMTRAT
            cdret_ant = oDrf.CodRetencao
        End If
        GoTo REG2
VOLTA1:
        If nUnidade = -1 Then GoTo RELAT
NOVAFIL:
        filial_ant = oDrf.NroFilial
        cdret_ant = oDrf.CodRetencao
        cgcDecl = fPesqCgcCompl(oDrf.NroFilial)
        If Trim(cgcDecl) = "-1" Then GoTo FIMTRAT
        filialCGCCompleto = cgcDecl
        If fPesqFil(oDrf.NroFilial) = -1 OrElse fGeraReg1() = -1 Then GoTo FIMTRAT
REG2:
        If fGeraReg2() = -1 Then GoTo FIMTRAT
        ' Other than to a single file (opMgDest(0)), a file holds at most 1900 records.
        If Not opMgDest(0).Value And vrRegDisq > 1900 Then
            If fGeraReg9() = -1 Then GoTo FIMTRAT
            pilhaRetorno.Push(2)
            GoTo FIMMUDA
        End If
        GoTo PROXIMO
VOLTA2:
        If nUnidade = -1 Then GoTo RELAT
PROXIMO:
        vnSequencial = vnSequencial + 1
        msgRet = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/5", vnSequencial * var)
        oDrf.LeProximo()
        If oDrf.Retorno = 0 Then GoTo PROXREG
FIMREG:
        If fGeraReg3() = -1 Then GoTo FIMTRAT
FIMARQ:
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then GoTo PROXEMP
GERAFIM:
        If fGeraReg9() = -1 Then GoTo FIMTRAT
RELAT:
        CR_sResetProgresso()
        Me.Refresh()
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")
        ' The occurrence report is printed when this run logged an occurrence.
        If lgOcorr = 1 Then
            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
            If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If
            Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 1)
            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)
            If Report1.Action(1) <> True Then
                msgRet = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If
        End If
FIMTRAT:
        CR_sResetProgresso()
        Me.Refresh()
        If JaAcessou = -1 Then FileClose6(ArqMagto)
        MousePointer = 0
        Exit Sub

TratErro:
        ' 32755: the dialog was cancelled. 71 and 76 (drive not ready, path not found) on the
        ' first file ask for the file again; on a later one they end the run.
        If Err.Number = 32755 Then
            MousePointer = 0
            Exit Sub
        End If
        If Err.Number = 71 Or Err.Number = 76 Then
            MsgBox6(If(Err.Number = 71, "Unidade não preparada!", "Caminho inexistente!"), MsgBoxStyle.Critical, "Geração DIRF")
            If y1 > 1 Then Resume FIMTRAT
            If JaAcessou = -1 Then FileClose6(ArqMagto)
            Resume INICIO
        End If
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume FIMTRAT

FIMMUDA:
        ' Closes this file and opens the next (on a diskette, after the user changes it; Cancel
        ' stops the output and goes to the report).
        If JaAcessou = -1 Then FileClose6(ArqMagto)
        JaAcessou = 0
        nUnidade = 0
        If opMgDest(2).Value Then
            If MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete") = MsgBoxResult.Cancel Then
                nUnidade = -1
                GoTo VOLTA
            End If
        End If
        y1 = y1 + 1
        If opMgDest(1).Value Or opTpProc(1).Value Then Arquivo = Mid(Arquivo, 1, Len6(Arquivo) - 3) & Format6(y1, "000")
        ArqMagto = FreeFile6(0)
        FileOpen6(ArqMagto, Arquivo, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        JaAcessou = -1
        vrRegDisq = 0
VOLTA:
        If pilhaRetorno.Pop() = 1 Then GoTo VOLTA1
        GoTo VOLTA2
    End Sub

    ' Puts the subgroup total of the current dsetdet row (a null sum is 0) where fGrvDirfCol and
    ' fGrvDirfExt read it: 2nn in month pMes, column nn; 3nn in row 13; 101 to 106 the dependants,
    ' INSS and the incomes of individuals. Legal entities (pTp 2) keep income (201) and tax (203) only.
    Private Sub sSomaSubGrupo(ByVal pTp As Short, ByVal pMes As Short, ByRef pGanN As Double)
        Dim valor As Double = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)
        Dim iSub As Short = dsetdet.Fields("grrCodSubGrupo").Value
        Dim j As Short = iSub Mod 100
        If pTp = 2 Then
            If iSub = 201 Or iSub = 203 Then vtDirf(pMes, j) = valor
        ElseIf iSub = 101 Then
            pGanN = valor
        ElseIf iSub = 102 Then
            DedTotINSS = valor
        ElseIf iSub = 103 Then
            DedParcINSS = valor
        ElseIf iSub = 104 Then
            RendSal = If(valor > 0, valor, 0)
        ElseIf iSub = 105 Then
            RendFer = If(valor > 0, valor, 0)
        ElseIf iSub = 106 Then
            RendPL = If(valor > 0, valor, 0)
        ElseIf iSub \ 100 = 2 Then
            vtDirf(pMes, j) = valor
        ElseIf iSub \ 100 = 3 Then
            vtDirf(13, j) = valor
        End If
    End Sub

    ' Clears vtDirf (rows 1 to 13) and, with pGlo, the year's totals and the month trackers that
    ' fGrvDirfCol and fGrvDirfExt keep for a new phase.
    Private Sub sZeraDirf(ByVal pGlo As Boolean)
        Array.Clear(vtDirf, 0, vtDirf.Length)
        RendSal = 0
        RendFer = 0
        RendPL = 0
        DedTotINSS = 0
        DedParcINSS = 0
        If Not pGlo Then Exit Sub
        Array.Clear(vtDirfGlo, 0, vtDirfGlo.Length)
        Array.Clear(vtDedINSS, 0, vtDedINSS.Length)
        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0
    End Sub

    ' Runs sSql with its "?" markers bound to vValores, as the later years' forms do.
    Private Function fAbreConsulta(ByVal sSql As String, ByVal ParamArray vValores() As Object) As ADODB.Recordset
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmd.CommandText = sSql
        For Each v As Object In vValores
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(CStr(v))), CStr(v)))
        Next
        Return cmd.Execute()
    End Function

End Class
