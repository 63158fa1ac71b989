Partial Class f77Rais2012
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Checks the form top to bottom and leaves at the first failure, before any file is opened:
    ''' reference year, retification date when opRaisRetif(1) is set, a PAT option, a numeric
    ''' nonzero txVal, the group name when opGrupo(1) is set, at least one person type, the
    ''' generation date, the inscription for the chosen responsible type, name, street, state,
    ''' phone, delivery CPF and birth date. Passing checks also set form state used later: Lim5SM,
    ''' vrCodGrupo 8 for opGrupo(0), vtTpPess, DDDTelefone and NroTelefone. The phone must be
    ''' digits, a dash, digits: "11-55551234" gives "11" and "55551234", while "1155551234" has no
    ''' dash and is refused.
    ''' </summary>
    Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click
       ' Declared inside the handler, so each click starts with an empty stack and no code from an
       ' earlier run can reach LabRetornoTroca; one code at most is on it at a time here, since it
       ' is pushed just before the jump and popped on the way back.
       Dim vrNivelPilha As New Stack(Of Integer)
10000: Dim est, iRet, iInd, iInd2, iIndTp As Short
       ' First holds a selected lstTpPes entry cut to the text before its first dash, so an entry
       ' "3-Outros" stores "3" in vtTpPess for the person type filters of phases 1 and 2. Later it
       ' holds the first character of the chosen path, compared with "A" and "B": opMgDest(0) and
       ' opMgDest(1) refuse those drives and opMgDest(2) requires one of them.
       Dim sAux As String
10005: Dim sPath As String
       ' Phase 4 flag, reset to 0 for each company and set to 1 by its first RAIS row. That row
       ' calls fGeraReg0 (in global mode only while IdReg0 is 0, so the header is written once for
       ' the whole file) and fGeraReg1; later rows call fGeraReg1 again when raiNroFilial changes,
       ' which also resets iNroPrefixo to -1, or when raiInscrVinc changes inside the same branch.
       ' The ORDER BY company, branch, link inscription and PIS keeps those groups contiguous.
       ' Placeholder rows for branches without people carry raiNegativa 1, so they open a group
       ' but never reach fGeraReg2.
       Dim iContador As Short
       ' Value saved as salContr and used for the Lim5SM split: salContr, plus vlrDiretor when
       ' pffRAISTpVinculo is "80", plus totComis when pffRAISComissao is 1 or 2. With txVal 1000,
       ' Lim5SM is 5000, so dVlr 5200 sets IdVincAc5SM and adds to VincAc5SM of the vtVincRais
       ' entry for this branch and link inscription, while exactly 5000 goes to Vinc5SM because
       ' the test is strict. A new entry is appended with ReDim Preserve when none matches.
       ' Counting covers every record when opPartPAT(0) is set, otherwise only people whose user
       ' field named by global parameter 8 is "S".
       Dim dVlr As Double
       ' Scratch text for NumCart and SerieCart. Val keeps the leading number and drops leading
       ' zeros, then the text is left-padded with zeros to 8 or 5 characters, or cut to its first
       ' 8 or 5 when longer: "1234" becomes "00001234" and "123456789" becomes "12345678". A null
       ' column writes all zeros instead.
       Dim sMsgProc As String
       ' Each phase runs the same FROM/WHERE tail twice, first as SELECT Count(*) for the progress
       ' step and then with its column list and ORDER BY, so count and rows agree. In phase 3 the
       ' tail also inner-joins the schedule tables, limited to schedules of company '000', to read
       ' GH.CHSemanal for the Horas field; a person whose pffCodHorario has no such schedule drops
       ' out of the join and gets no oRais record.
       Dim sSql As String
10040: Dim PriVez, iMultEmp, iNrDisq As Short
       ' Row count of the current phase. In phases 1 to 3 a count of zero leaves bPct as it was,
       ' which does no harm because the data query then has no rows to walk. In phase 4 a zero
       ' count means the company has no RAIS rows at all, so a message is shown and control goes
       ' to LabFim, which moves to the next company in global mode or falls through to fGeraReg9
       ' otherwise.
       Dim iNrReg As Integer
       ' Rows read in the current phase, reset together with bPct. Skipped rows are counted too,
       ' so the bar reaches 100 at the end of each recordset; in phase 3 it advances once per
       ' RAIS_TRAB row, not once per link code record written.
       Dim iPctLido As Integer
       ' Progress per row, 100 divided by the phase count: 400 rows give 0.25, so after 120 rows
       ' CR_fSetProgresso receives 30.
       Dim bPct As Single
       ' Holds the shared FROM/WHERE tail of each phase, and inside the phase 1 and 2 loops the
       ' whole per-person history query, which overwrites it; each phase builds its own tail from
       ' the start before using it. Text values pass through Replace so a quote is doubled, a code
       ' D'X being sent as 'D''X', and dates pass through CR_FormatData with the connection's
       ' BDClasse.
       Dim sWhere As String
10055: Dim bRet As Boolean
       ' CPF text read from txeCPF when opTpPess(2) is chosen and then from txeCpfRespEntrega. An
       ' 11 character value is passed to CR_fCalcDgCPF; a value of any other length, or one that
       ' fails that check, is not refused outright but asks for confirmation with No as the
       ' default button, and only Yes lets the checks go on.
       Dim sCPF As String
10060: Dim vUsr As String
10075: Dim iIndVinc, iIndMes As Short
       ' Day/month/year text for a month of the reference year, the day taken from
       ' CR_fUltimoDiaMes. A month belongs to link iIndVinc when vtVinc(month) equals
       ' vtVincDifCod(iIndVinc). For a nonzero inscription other than the first link, dtAdm uses
       ' the first such month: CR_fGetLotHistPessoa runs at that date, and a dtAdmErr on or after
       ' the 1st becomes dtAdm, otherwise the 1st does. For March 2012, dtAdmErr 15/03/2012 gives
       ' "15032012" and 20/02/2012 gives "01032012". TpAdm is "04" and the previous company and
       ' branch are the current ones.
       Dim dtVinc As Object
10080: Dim bAchou As Boolean
       ' Out values of CR_fGetLotHistPessoa; of these only the found flag and dtAdmErr are read.
       ' For a nonzero inscription other than the last link, DtDeslig uses the last month of the
       ' link and looks up the day after that month's last day. If dtAdmErr falls after the 1st of
       ' that month, DtDeslig is the day before dtAdmErr, else the month's last day, with
       ' CausaDeslig "31"; for May, dtAdmErr 10/05 gives "0905". All-zero inscriptions, the first
       ' link for dtAdm, the last link for DtDeslig and links with no matching month use
       ' fGetDtEntr and fGetDtDeslg.
       Dim sLotacao As String
10090: Dim sCodLotacao As String
10095: Dim dtAdmErr As Object
10100: Dim pCargo As String
10115: Dim iMesFim, iMesIni As Short
       ' Start of the fGetAfast window for a nonzero inscription: the 1st of the first month of
       ' the link, paired with the last day of its last month, so months 4 and 9 give a window
       ' from 01/04 to the end of September. With no matching month the window is dtInicio to
       ' DtFinal. For an all-zero inscription the window runs from dtEntrada, or from dtInicio
       ' when dtEntrada is earlier, to dtSaida. fGetSalContr likewise gets the last day of the
       ' link's last month, or dtSaida for the last link, all-zero inscriptions and links with no
       ' month.
       Dim dtIniVinc As Object
10140: Dim bAfast As Boolean
       ' Used when vt_RaisAfast reaches index 4 or more: three passes each take the entry without
       ' a SituaAfa mark that has the most QtDiaAfa and mark it "1", the strict comparison keeping
       ' the earlier index on ties. Marked entries are then written in array order, not by size:
       ' days 5, 30, 12, 40 pick entries 4, 2 and 3, which fill slots 1, 2 and 3 as entries 2, 3
       ' and 4. Below index 4, entries 1 to 3 are copied as they stand. Dates are written as ddmm,
       ' and QtdeDiasAf takes iTotDiasAfast.
       Dim iIndAfa, iIndAfaCrit As Short
       ' Accumulator reused field by field. ResFerias, ResHorExtras, ResAcrSalar, ResOutrAcrSalar
       ' and ResMultaFGTS first sum vtRaisGlo columns 7, 8, 9, 10 and 11 over the link's months;
       ' then, when global parameters 20, 21, 23, 25 and 27 hold a number and the person has that
       ' user field, VcuValorDbl replaces the sum rather than adding to it. The M fields use
       ' parameters 22, 24 and 26 with VcuValorInt and start from 0. Column 6 feeds AvPrevioInd
       ' the same way without any override. Example: column 7 at 100 in three months sums 300, and
       ' a user value 450 makes ResFerias 450.
       Dim varAux As Double
       ' vtVincSind code of the first month with a nonzero column 12 value; that month and later
       ' months with the same code add to ValorContrAssociativa1. Months of any other code add to
       ' the second value, whose CNPJ comes from the first of those other codes: January code A
       ' 10, February code B 5 and March code C 7 give 10 under A's CNPJ and 12 under B's. A value
       ' with no code gets fourteen zeros as CNPJ.
       Dim sIndContr As String
10150: Dim varAux2 As Double
       ' First code other than sIndContr for the associative value. Columns 13, 14 and 15, for
       ' ValorContrSindical, ValorContrAssistencial and ValorContrConfederativa, keep one total
       ' each over the link's months and reuse sIndContr for the code of the first nonzero month,
       ' so amounts from two codes are summed under the first code's CNPJ.
       Dim sIndContr2 As String
10155: Dim sNomeFix As New VBLibrary.VB6FixedString(52)
10160: Dim sNomeAux As String
       ' Copied from raiCodEmpresaAnt of the row that opens each phase 4 group: the first row, a
       ' branch change, or a link inscription change.
       Dim sdaEmpAnte As String
       ' Copied from raiNroFilialAnt at the same three points as sdaEmpAnte.
       Dim sdaFilialAnte As Short
10165: On Error GoTo LabErro
       ' Val turns text that is not a number into 0, which fails the lower bound. For the install
       ' whose CustomID is "CST0090" the lowest year accepted is 2011; for any other it is 2012.
       ' Both branches cap the year at 9999 and show the same message.
       If CR77LibLogin.HSIS.CustomID = "CST0090" Then
         ' Example: "2011" passes here but is refused in the Else branch; "20x2" reads as 20 and
         ' is refused in both.
         If Val(txeAnoRef.Text) < 2011 Or Val(txeAnoRef.Text) > 9999 Then
           est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
           ' Each failed check follows this pattern: show the message, bring forward the tab that
           ' holds the field, focus it where there is one, and leave. Tab 0 holds the year,
           ' retification, PAT, value and group fields; tab 1 the person types and generation
           ' date; tab 2 the responsible's data.
           SSTab1.Tab = 0
           ' Phase 3 later passes txeAnoRef.Text to CShort when it builds dates, which depends on
           ' this check having accepted only numbers up to 9999.
           txeAnoRef.SetFocus()
           ' Nothing has been opened or changed yet, so a plain exit is enough; the exits after
           ' the file is opened go through LabSaida instead.
           Exit Sub
         End If
       Else
10170:   If Val(txeAnoRef.Text) < 2012 Or Val(txeAnoRef.Text) > 9999 Then
10175:     est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10180:     SSTab1.Tab = 0
10185:     txeAnoRef.SetFocus()
10190:     Exit Sub
10195:   End If
       End If
10200: If opRaisRetif(1).Value = True Then
10205:   If Not VBLibrary.VB6Methods.IsDate6(txeDtRetif.Text) Then
10210:     est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10215:     SSTab1.Tab = 0
10220:     txeDtRetif.SetFocus()
10225:     Exit Sub
10230:   End If
10235: End If
       '
10240: If opPartPAT(0).Value = False And opPartPAT(1).Value = False Then
10245:   VBLibrary.VB6Methods.MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", vbInformation, "Crítica")
10250:   SSTab1.Tab = 0
10255:   Exit Sub
10260: End If
       '
10265: If Not VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Or Val(txVal.Text) = 0 Then
10270:   est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10275:   SSTab1.Tab = 0
10280:   txVal.SetFocus()
10285:   Exit Sub
10290: End If
10295: Lim5SM = CDbl(txVal.Text) * 5
       '
10300: If opGrupo(1).Value Then
10305:   If Trim(txDenomGrupo.Text) = "" Then
10310:     est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10315:     SSTab1.Tab = 0
10320:     cmdPLst(4).SetFocus()
10325:     Exit Sub
10330:   End If
10335: End If
10340: If opGrupo(0).Value Then
10345:   vrCodGrupo = 8
10350: End If
       '
10355: iIndTp = 0
10360: For iInd = 0 To lstTpPes.ListCount - 1
10365:   If lstTpPes.Selected(iInd) Then
10370:     sAux = lstTpPes.List(iInd)
10375:     iInd2 = InStr(sAux, "-")
10380:     sAux = Strings.Left(sAux, iInd2 - 1)
10385:     iIndTp = iIndTp + 1
10390:     vtTpPess(iIndTp) = sAux
10395:   End If
10400: Next iInd
       '
10405: If iIndTp = 0 Then
10410:   est = CR77Lib.oErr.CR_Msg(264, vbInformation + vbOKOnly, "Crítica")
10415:   SSTab1.Tab = 1
10420:   Exit Sub
10425: End If
       '
10430: If Not VBLibrary.VB6Methods.IsDate6(Trim(txeDtGeracao.Text)) Then
10435:   est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10440:   SSTab1.Tab = 1
10445:   txeDtGeracao.SetFocus()
10450:   Exit Sub
10455: End If
       '
10460: If opTpPess(0).Value = False And opTpPess(1).Value = False And opTpPess(2).Value = False Then
10465:   VBLibrary.VB6Methods.MsgBox6("Selecione o tipo de inscrição do responsável!", vbInformation, "Crítica")
10470:   SSTab1.Tab = 2
10475:   Exit Sub
10480: End If
10485: If opTpPess(0).Value Then ' CNPJ
10490:   If CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
10495:     est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10500:     SSTab1.Tab = 2
10505:     txeCGC.SetFocus()
10510:     Exit Sub
10515:   End If
10520: ElseIf opTpPess(1).Value Then ' CEI
10525:   If CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI) = "" Then
10530:     est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10535:     SSTab1.Tab = 2
10540:     txeCEI.SetFocus()
10545:     Exit Sub
10550:   End If
10555: Else
10560:   If CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF) = "" Then
10565:     est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10570:     SSTab1.Tab = 2
10575:     txeCPF.SetFocus()
10580:     Exit Sub
10585:   End If
10590:   sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
         '
         ' Verifica CPF válido
10595:   If VBLibrary.VB6Methods.Len6(sCPF) = 11 Then
10600:     If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
10605:       If CR77Lib.oErr.CR_Msg(276, vbQuestion + vbYesNo + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
10610:         SSTab1.Tab = 2
10615:         txeCPF.SetFocus()
10620:         Exit Sub
10625:       End If
10630:     End If
10635:   Else
10640:     If CR77Lib.oErr.CR_Msg(276, vbQuestion + vbYesNo + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
10645:       SSTab1.Tab = 2
10650:       txeCPF.SetFocus()
10655:       Exit Sub
10660:     End If
10665:   End If
10670: End If
       '
10675: If Trim(txNomeResp.Text) = "" Then
10680:   est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10685:   SSTab1.Tab = 2
10690:   txNomeResp.SetFocus()
10695:   Exit Sub
10700: End If
10705: If Trim(txEndRua.Text) = "" Then
10710:   est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10715:   SSTab1.Tab = 2
10720:   txEndRua.SetFocus()
10725:   Exit Sub
10730: End If
       '
10735: If Trim(txEndEstado.Text) <> "" Then
10740:   txEndEstado.Text = UCase(txEndEstado.Text)
10745:   If CR77Lib.oModObj.CR_fGetDescrCarac("ESTADO", txEndEstado.Text) = "" Then
10750:     est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10755:     SSTab1.Tab = 2
10760:     txEndEstado.SetFocus()
10765:     Exit Sub
10770:   End If
10775: End If
       '
10780: iInd = InStr(txTelefone.Text, "-")
10785: If iInd = 0 Then
10790:   est = CR77Lib.oErr.CR_Msg(374, vbInformation + vbOKOnly, "Crítica")
10795:   SSTab1.Tab = 2
10800:   txTelefone.SetFocus()
10805:   Exit Sub
10810: End If
10815: If Not VBLibrary.VB6Methods.IsNumeric6(Mid(txTelefone.Text, 1, iInd - 1)) Then
10820:   est = CR77Lib.oErr.CR_Msg(374, vbInformation + vbOKOnly, "Crítica")
10825:   SSTab1.Tab = 2
10830:   txTelefone.SetFocus()
10835:   Exit Sub
10840: End If
10845: If Not VBLibrary.VB6Methods.IsNumeric6(Mid(txTelefone.Text, iInd + 1, VBLibrary.VB6Methods.Len6(txTelefone.Text))) Then
10850:   est = CR77Lib.oErr.CR_Msg(374, vbInformation + vbOKOnly, "Crítica")
10855:   SSTab1.Tab = 2
10860:   txTelefone.SetFocus()
10865:   Exit Sub
10870: End If
10875: DDDTelefone = Mid(txTelefone.Text, 1, iInd - 1)
10880: NroTelefone = Mid(txTelefone.Text, iInd + 1, VBLibrary.VB6Methods.Len6(txTelefone.Text))
       '
10885: If CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega) = "" Then
10890:   est = CR77Lib.oErr.CR_Msg(24, vbInformation + vbOKOnly, "Crítica")
10895:   SSTab1.Tab = 2
10900:   txeCpfRespEntrega.SetFocus()
10905:   Exit Sub
10910: End If
       '
10915: sCPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega)
       '
       ' Verifica CPF válido
10920: If VBLibrary.VB6Methods.Len6(sCPF) = 11 Then
10925:   If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
10930:     If CR77Lib.oErr.CR_Msg(276, vbQuestion + vbYesNo + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
10935:       SSTab1.Tab = 2
10940:       txeCpfRespEntrega.SetFocus()
10945:       Exit Sub
10950:     End If
10955:   End If
10960: Else
10965:   If CR77Lib.oErr.CR_Msg(276, vbQuestion + vbYesNo + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
10970:     SSTab1.Tab = 2
10975:     txeCpfRespEntrega.SetFocus()
10980:     Exit Sub
10985:   End If
10990: End If
       '
10995: If Not VBLibrary.VB6Methods.IsDate6(txeDtNascResp.FormattedText) Then
11000:   est = CR77Lib.oErr.CR_Msg(22, vbInformation + vbOKOnly, "Crítica")
11005:   SSTab1.Tab = 2
11010:   txeDtNascResp.SetFocus()
11015:   Exit Sub
11020: End If
       '
11025: If chkGlobal.Value = 1 Then ' Sim
11030:   sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.PAY77_Empresa)
11035:   sListaEmp = sListaEmp & ","
11040: End If
11045:
' Path selection; the error handler resumes here when the first volume hits error 71 or 76, so
' PriVez goes back to 0 before the dialog opens again. CancelError makes Cancel raise an error
' that LabErro handles. The default name is RAIS, the year and .txt. The drive letter rule is
' checked before the empty path test, and opMgDest(1) appends ".001" so later volumes can replace
' the last three characters with 002, 003 and so on. The file then opens on a free handle, with
' PriVez -1 marking it open.
additionalempresas:
11050: PriVez = 0
       '
11055: oCmDialog.DialogTitle = "Salva arquivo RAIS como"
11060: oCmDialog.Filter = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
11065: oCmDialog.FileName = "RAIS" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
11070: oCmDialog.InitDir = ""
11075: oCmDialog.CancelError = True
11080: oCmDialog.Action = 2
       '
11085: VBLibrary.VB6Methods.DoEvents6()
11090: Refresh()
       '
11095: sPath = oCmDialog.FileName
11100: sAux = Strings.Left(sPath, 1)
       '
11105: If opMgDest(0).Value = True Or opMgDest(1).Value = True Then
11110:   If sAux = "A" Or sAux = "B" Then
11115:     est = CR77Lib.oErr.CR_Msg(279, vbInformation + vbOKOnly, "Crítica")
11120:     Exit Sub
11125:   End If
11130: End If
       '
11135: If opMgDest(2).Value = True Then
11140:   If sAux <> "A" And sAux <> "B" Then
11145:     est = CR77Lib.oErr.CR_Msg(279, vbInformation + vbOKOnly, "Crítica")
11150:     Exit Sub
11155:   End If
11160: End If
       '
11165: If sPath = "" Then
11170:   Exit Sub
11175: End If
11180: If opMgDest(1).Value = True Then
11185:   sPath = sPath & ".001"
11190: End If
       '
11195: iNrDisq = 1
11200: ArqMagto = VBLibrary.VB6FileMethods.FreeFile6()
11205: VBLibrary.VB6FileMethods.FileOpen6(ArqMagto, sPath, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
11210: PriVez = -1
11215: Me.MousePointer = 11
11220: ReDim vtVincRais(0)
       '
11225: If chkProcUnif.Value = 1 Then ' Sim
11230:   iRet = fMontaProcUnif()
11235:   If iRet = -1 Then GoTo LabSaida
11240: End If
       '
11245: If chkGlobal.Value = 1 Then ' Sim
11250:   oRaisTrab.Exclui(1)
11255:   oRais.Exclui(1)
11260: End If
11265: iIndEmp = 0
11270: iNrEmpProc = 0
11275: vr_Tp1_Tot = 0 ' totalizadores gerais para imprimir no reg. 9 (fim do arquivo)
11280: vr_Tp2_Tot = 0
11285: vrNrSeq = 0
11290: vrRegDisq = 0
11295: iMultEmp = 0
11300: IdReg0 = 0
11305: IdReg9 = 0
11310:
' Start of one company. In global mode sListaEmp ends with a comma and iIndEmp walks it: with
' "001,002," the first pass reads "001" and leaves iIndEmp on the comma at 4, the second reads
' "002" from 5, and the third finds no comma from 9 on and goes to LabTerminou. Otherwise the
' login company is used and LabFim does not loop. Outside global mode Exclui(0) clears only this
' company in oRaisTrab and oRais; global mode called Exclui(1) on both before the loop. After
' fPesqPrRaisFil, the phase 1 loop reads NroFil, vtFil and vtPrFil.
LabUmaEmp: ' Início da execução de 1 empresa
       '
11315: If chkGlobal.Value = 1 Then ' Sim
11320:   iIndEmp = iIndEmp + 1
11325:   iInd = InStr(iIndEmp, sListaEmp, ",")
11330:   If iInd = 0 Then
11335:     GoTo LabTerminou
11340:   End If
11345:   sCodEmp = Mid(sListaEmp, iIndEmp, iInd - iIndEmp)
11350:   iNrEmpProc = iNrEmpProc + 1
11355:   iIndEmp = iInd
11360: Else
11365:   iNrEmpProc = iNrEmpProc + 1
11370:   sCodEmp = CR77LibLogin.HSIS.CodEmpresa
11375: End If
       '
11380: est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
       '
11385: If chkGlobal.Value = 0 Then ' Não
11390:   With oRaisTrab
11395:     .CodEmpresa = sCodEmp
11400:     .Exclui(0)
11405:   End With ' oRaisTrab
11410: End If
       '
11415: If chkGlobal.Value = 0 Then ' Não
11420:   With oRais
11425:     .CodEmpresa = sCodEmp
11430:     .Exclui(0)
11435:   End With ' oRais
11440: End If
       '
11445: iRet = fPesqPrRaisFil()
11450: If iRet = -1 Then GoTo LabSaida
       '
11455: sWhere = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC, PESSOA_PESS"
       '
11460: If chkProcUnif.Value = 0 Then ' Não
11465:   sWhere = sWhere & " WHERE mteCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
11470: Else ' Sim
11475:   For iInd = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif)
11480:     If iInd = 1 Then
11485:       sWhere = sWhere & " WHERE (mteCodEmpresa = '" & Replace(tbEmpUnif(iInd), "'", "''") & "'"
11490:     Else
11495:       sWhere = sWhere & " OR mteCodEmpresa = '" & Replace(tbEmpUnif(iInd), "'", "''") & "'"
11500:     End If
11505:   Next iInd
11510:   sWhere = sWhere & ")"
11515: End If
11520: sWhere = sWhere & " AND mteCodPessoa = pesCodPessoa"
11525: sWhere = sWhere & " AND pesCodPessoa = pfuCodPessoa"
11530: sWhere = sWhere & " AND pfuCodPessoa = pffCodPessoa"
11535: sWhere = sWhere & " AND pffRAISPartcipa = 1"
11540: sWhere = sWhere & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
11545: sWhere = sWhere & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
11550: sWhere = sWhere & " OR  pffDtRescisao is Null)"
11555: For iInd = 1 To iIndTp
11560:   If iInd = 1 Then
11565:     sWhere = sWhere & " AND (pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
11570:   Else
11575:     sWhere = sWhere & " OR pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
11580:   End If
11585: Next iInd
11590: sWhere = sWhere & ")"
       '
11595: iNrReg = 0
       '
11600: sSql = "SELECT Count(*) AS C" & sWhere
11605: dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
11610: iNrReg = dset.Fields("c").Value
11615: If iNrReg > 0 Then
11620:   bPct = 100 / iNrReg
11625:   iPctLido = 0
11630: End If
       '
11635: sSql = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno" & sWhere
       '
11640: sSql = sSql & " ORDER BY mteNroFilial, mteCodPessoa ASC"
       '
11645: dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
       '
11650: est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
       '
11655: While Not dset.EOF
11660:   If opSitEst(1).Value = True Then ' Filiais Ativas
11665:     If chkProcUnif.Value = 0 Then ' Não
11670:       For iInd = 1 To NroFil
11675:         If vtFil(iInd) = dset.Fields.Item("mteNroFilial").Value Then
11680:           Exit For
11685:         End If
11690:       Next iInd
11695:       If iInd > NroFil Then
11700:         VBLibrary.VB6Methods.MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields.Item("MteCodEmpresa").Value & "-" & dset.Fields.Item("mteNroFilial").Value & " (Matr." & dset.Fields.Item("mteNroMatrExterno").Value & ")", vbCritical, "RAIS")
11705:         GoTo LabSaida
11710:       End If
11715:       If vtPrFil(iInd, 9) = "N" Then
11720:         GoTo LabProx
11725:       End If
11730:     Else ' Sim
11735:       For iInd = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp)
11740:         If dset.Fields.Item("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields.Item("mteNroFilial").Value = tbFil(iInd) Then
11745:           Exit For
11750:         End If
11755:       Next iInd
11760:       If iInd > VBLibrary.VB6ArrayMethods.UBound6(tbEmp) Then
11765:         VBLibrary.VB6Methods.MsgBox6("Filial Inexistente! " & dset.Fields.Item("MteCodEmpresa").Value & "-" & dset.Fields.Item("mteNroFilial").Value & " (Matr." & dset.Fields.Item("mteNroMatrExterno").Value & ")", vbCritical, "RAIS")
11770:         GoTo LabSaida
11775:       End If
11780:       If vtPrFil(iInd, 9) = "N" Then
11785:         GoTo LabProx
11790:       End If
11795:     End If
11800:   End If
11805:   sWhere = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value
         '
11810:   If chkProcUnif.Value = 0 Then ' Não
11815:     sWhere = sWhere & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
11820:   Else ' Sim
11825:     sWhere = sWhere & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
11830:     bRet = False
11835:     For iInd = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp)
11840:       If dset.Fields.Item("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields.Item("mteNroFilial").Value = tbFil(iInd) Then
11845:         sWhere = sWhere & " AND hmvNroFilial = " & CStr(tbFilUni(iInd))
11850:         bRet = True
11855:       End If
11860:     Next iInd
11865:     If Not bRet Then
11870:       VBLibrary.VB6Methods.MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields.Item("MteCodEmpresa").Value & "-" & dset.Fields.Item("mteNroFilial").Value, vbCritical, "RAIS")
11875:       GoTo LabSaida
11880:     End If
11885:   End If
11890:   sWhere = sWhere & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
11895:   sWhere = sWhere & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
11900:   sWhere = sWhere & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
11905:   sWhere = sWhere & " ORDER BY hmvDataMovimentacao DESC"
11910:   dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sWhere, , 0)
11915:   If Not dsetvt.EOF Then
11920:     GoTo LabProx
11925:   End If
         '
11930:   With oRaisTrab
11935:     .CodEmpresa = sCodEmp
11940:     If chkProcUnif.Value = 0 Then ' Não
11945:       .NroFilial = dset.Fields.Item("mteNroFilial").Value
11950:     Else ' Sim
11955:       bRet = False
11960:       For iInd = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp)
11965:         If dset.Fields.Item("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields.Item("mteNroFilial").Value = tbFil(iInd) Then
11970:           .NroFilial = tbFilUni(iInd)
11975:           bRet = True
11980:         End If
11985:       Next iInd
11990:       If Not bRet Then
11995:         VBLibrary.VB6Methods.MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields.Item("MteCodEmpresa").Value & "-" & dset.Fields.Item("mteNroFilial").Value, vbCritical, "RAIS")
12000:         GoTo LabSaida
12005:       End If
12010:     End If
12015:     .CodPessoa = CInt(dset.Fields.Item("mteCodPessoa").Value)
12020:     .Origem = "C"
12025:     .Salva()
12030:     If .Retorno <> 0 Then
12035:       GoTo LabSaida
12040:     End If
12045:   End With ' oRaisTrab
12050:
' Phase 1 target for every row. A person with an external registration in the company, or in any
' tbEmpUnif company when unified, flagged pffRAISPartcipa = 1, whose contract starts by DtFinal,
' whose pffDtRescisao is null or not before dtInicio, and who is of a selected type, is saved to
' oRaisTrab with Origem "C". With opSitEst(1), a branch marked "N" in column 9 of vtPrFil skips
' the person and an unknown branch ends the run. A CE, FE, IE or TE movement dated after DtFinal
' also skips the person. Unified runs save the mapped tbFilUni branch.
LabProx: ' Próx. registro
12055:   iPctLido = iPctLido + 1
12060:   est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/4", iPctLido * bPct)
12065:   dset.MoveNext()
12070:   VBLibrary.VB6Methods.DoEvents6()
12075: End While ' Not dset.EOF
       '
       ' hist_movimentacao
       '
12080: sWhere = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
12085: sWhere = sWhere & " PESSOA_PESS"
12090: If chkProcUnif.Value = 0 Then ' Não
12095:   sWhere = sWhere & " WHERE hmvCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
12100: Else ' Sim
12105:   sWhere = sWhere & " WHERE hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
12110: End If
12115: sWhere = sWhere & " AND hmvCodPessoa = pesCodPessoa"
12120: sWhere = sWhere & " AND pesCodPessoa = pfuCodPessoa"
12125: sWhere = sWhere & " AND pfuCodPessoa = pffCodPessoa"
12130: sWhere = sWhere & " AND pffRAISPartcipa = 1"
12135: sWhere = sWhere & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
12140: sWhere = sWhere & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
12145: sWhere = sWhere & " OR  pffDtRescisao is Null)"
12150: sWhere = sWhere & " AND ((hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
12155: sWhere = sWhere & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12160: sWhere = sWhere & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"
12165: sWhere = sWhere & " OR (hmvDataMovimentacao >=" & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse)
12170: sWhere = sWhere & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
12175: sWhere = sWhere & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"
12180: For iInd = 1 To iIndTp
12185:   If iInd = 1 Then
12190:     sWhere = sWhere & " AND (pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
12195:   Else
12200:     sWhere = sWhere & " OR pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
12205:   End If
12210: Next iInd
12215: sWhere = sWhere & ")"
       '
12220: iNrReg = 0
       '
12225: sSql = "SELECT Count(*) AS C" & sWhere
12230: dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
12235: iNrReg = dset.Fields("c").Value
12240: If iNrReg > 0 Then
12245:   bPct = 100 / iNrReg
12250:   iPctLido = 0
12255: End If
       '
12260: sSql = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna" & sWhere
       '
12265: sSql = sSql & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"
       '
12270: dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
       '
12275: est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
       '
12280: While Not dset.EOF
         '
12285:   If opSitEst(1).Value = True Then ' Filiais Ativas
12290:     For iInd = 1 To NroFil
12295:       If vtFil(iInd) = dset.Fields.Item("hmvNroFilial").Value Then
12300:         Exit For
12305:       End If
12310:     Next iInd
12315:     If iInd > NroFil Then
12320:       VBLibrary.VB6Methods.MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields.Item("hmvNroFilial").Value & " (Matr." & dset.Fields.Item("pesMatrExterna").Value & ")", vbCritical, "RAIS")
12325:       GoTo LabSaida
12330:     End If
12335:     If vtPrFil(iInd, 9) = "N" Then
12340:       GoTo LabProx4
12345:     End If
12350:   End If
12355:   If VBLibrary.VB6Methods.Format6(dset.Fields.Item("hmvDataMovimentacao").Value, "yyyy/mm/dd") < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd") Then
12360:     sWhere = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value
12365:     If chkProcUnif.Value = 0 Then ' Não
12370:       sWhere = sWhere & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
12375:     Else ' Sim
12380:       sWhere = sWhere & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
12385:     End If
12390:     sWhere = sWhere & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(dset.Fields.Item("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
12395:     sWhere = sWhere & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
12400:     sWhere = sWhere & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
12405:     sWhere = sWhere & " ORDER BY hmvDataMovimentacao DESC"
12410:     dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sWhere, , 0)
12415:     If Not dsetvt.EOF Then
12420:       GoTo LabProx4
12425:     End If
12430:   End If
         '
12435:   With oRaisTrab
12440:     .CodEmpresa = sCodEmp
12445:     .NroFilial = dset.Fields.Item("hmvNroFilial").Value
12450:     .CodPessoa = CInt(dset.Fields.Item("hmvCodPessoa").Value)
12455:     If Not .RegJaExiste() Then
12460:       .Origem = "H"
12465:       .Salva()
12470:       If .Retorno <> 0 Then
12475:         GoTo LabSaida
12480:       End If
12485:     End If
12490:   End With ' oRaisTrab
12495:
' Phase 2 adds people found through history: CE, FE, IE or TE movements up to DtFinal, or CS, FS,
' IS or TS movements from dtInicio, with the same participation, contract and type filters. A
' person can appear in several rows, so RegJaExiste keeps one entry and leaves phase 1 entries,
' Origem "C", as they are; new ones get "H". A movement dated before dtInicio is ignored when the
' person has any later CE, FE, IE or TE movement in the company. This phase saves hmvNroFilial
' directly and checks active branches against vtFil in unified runs as well.
LabProx4: ' Próx. registro
12500:   iPctLido = iPctLido + 1
12505:   est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/4", iPctLido * bPct)
12510:   dset.MoveNext()
12515: End While
       '
12520: sWhere = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
12525: sWhere = sWhere & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
12530: sWhere = sWhere & " WHERE  ratCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
12535: sWhere = sWhere & " AND ratCodPessoa = pesCodPessoa"
12540: sWhere = sWhere & " AND pesCodPessoa = pfuCodPessoa"
12545: sWhere = sWhere & " AND pfuCodPessoa = pffCodPessoa"
12550: sWhere = sWhere & " AND pffCodPessoa = pfiCodPessoa"
12555: sWhere = sWhere & " AND pffCodHorario = H.CodHorario"
12560: sWhere = sWhere & " AND H.CodEmpresa = '000'"
12565: sWhere = sWhere & " AND H.CodEmpresa = GH.CodEmpresa"
12570: sWhere = sWhere & " AND H.CodGrupo = GH.CodGrupo"
12575: sWhere = sWhere & " AND ratCodEmpresa = empCodEmpresa"
12580: sWhere = sWhere & " AND ratCodEmpresa = filCodEmpresa"
12585: sWhere = sWhere & " AND ratNroFilial = filNroFilial"
       '
12590: iNrReg = 0
       '
12595: sSql = "SELECT Count(*) AS C" & sWhere
12600: dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
12605: iNrReg = dsetrat.Fields("c").Value
12610: If iNrReg > 0 Then
12615:   bPct = 100 / iNrReg
12620:   iPctLido = 0
12625: End If
       '
12630: sSql = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
12635: sSql = sSql & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
12640: sSql = sSql & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
12645: sSql = sSql & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
12650: sSql = sSql & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
12655: sSql = sSql & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
12660: sSql = sSql & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
12665: sSql = sSql & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
12670: sSql = sSql & " pffRacaCor,"
12675: sSql = sSql & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
12680: sSql = sSql & sWhere
12685: sSql = sSql & " ORDER BY ratNroFilial, ratCodPessoa ASC"
12690: dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
       '
12695: For iInd = 1 To 9999
12700:   vtFilEx(iInd) = 0
12705: Next iInd
12710: est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)
12715: While Not dsetrat.EOF
12720:   iRet = fGetRemun()
12725:   If iRet = -1 Then GoTo LabSaida
12730:   vtFilEx(dsetrat.Fields.Item("ratNroFilial").Value) = 1
12735:   iIndVinc = 0
12740:   Do
12745:     iIndVinc = iIndVinc + 1
12750:     If iIndVinc > iNroVincDif Then
12755:       Exit Do
12760:     End If
12765:     With oRais
12770:       .CodEmpresa = sCodEmp
12775:       .NroFilial = dsetrat.Fields.Item("ratNroFilial").Value
12780:       .CodPessoa = dsetrat.Fields.Item("ratCodPessoa").Value
12785:       .Negativa = 0
12790:       .PisPasep = If(IsDBNull(dsetrat.Fields.Item("pfiPISNumeroDigito").Value), "00000000000", VBLibrary.VB6Methods.Format6(dsetrat.Fields.Item("pfiPISNumeroDigito").Value, "00000000000"))
12795:       sNomeFix.Value = Trim(dsetrat.Fields.Item("pesNomeExtenso").Value)
12800:       sNomeAux = CR77Lib.oLib.CR_fEliminaAcentos(sNomeFix.Value, False)
12805:       .Nome = Mid(Trim(sNomeAux), 1, 52)
12810:       .DtNasc = VBLibrary.VB6Methods.Format6(Day(CDate(dsetrat.Fields.Item("pfiDataNascim").Value)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(dsetrat.Fields.Item("pfiDataNascim").Value)), "00") & VBLibrary.VB6Methods.Format6(Year(CDate(dsetrat.Fields.Item("pfiDataNascim").Value)), "0000")
12815:       .Nacion = If(IsDBNull(dsetrat.Fields.Item("pfiNacionalidade").Value), "00", dsetrat.Fields.Item("pfiNacionalidade").Value)
             '
12820:       If IsDBNull(dsetrat.Fields.Item("pfiNacionalidade").Value) OrElse Trim(dsetrat.Fields.Item("pfiNacionalidade").Value) <> "10" Then
12825:         If Not IsDBNull(dsetrat.Fields.Item("pfiDtChegada").Value) Then
12830:           .AnoCheg = VBLibrary.VB6Methods.Format6(Year(CDate(dsetrat.Fields.Item("pfiDtChegada").Value)), "0000")
12835:         Else
12840:           .AnoCheg = "0000"
12845:         End If
12850:       Else
12855:         .AnoCheg = "0000"
12860:       End If
             '
12865:       If Not IsDBNull(dsetrat.Fields.Item("pfiGrauInstrucao").Value) Then
12870:         vrCodRAIS = fGetCodRAIS("GRAUINST", dsetrat.Fields.Item("pfiGrauInstrucao").Value)
12875:         If Trim(vrCodRAIS) = "" Then
12880:           .GrauInstr = "0"
12885:         Else
12890:           .GrauInstr = vrCodRAIS
12895:         End If
12900:       Else
12905:         .GrauInstr = "0"
12910:       End If
             '
12915:       .CPF = If(IsDBNull(dsetrat.Fields.Item("pfiCPFNumeroDigito").Value), "00000000000", VBLibrary.VB6Methods.Format6(dsetrat.Fields.Item("pfiCPFNumeroDigito").Value, "00000000000"))
12920:       If Not IsDBNull(dsetrat.Fields.Item("pfiCTPSNumero").Value) Then
12925:         sMsgProc = Val(dsetrat.Fields("pfiCTPSNumero").Value)
12930:         est = VBLibrary.VB6Methods.Len6(sMsgProc)
12935:         If est > 8 Then
12940:           .NumCart = Strings.Left(sMsgProc, 8)
12945:         Else
12950:           .NumCart = Strings.Right("00000000" & sMsgProc, 8)
12955:         End If
12960:       Else
12965:         .NumCart = "00000000"
12970:       End If
12975:       If Not IsDBNull(dsetrat.Fields.Item("pfiCTPSSerie").Value) Then
12980:         sMsgProc = Val(dsetrat.Fields("pfiCTPSSerie").Value)
12985:         est = VBLibrary.VB6Methods.Len6(sMsgProc)
12990:         If est > 5 Then
12995:           .SerieCart = Strings.Left(sMsgProc, 5)
13000:         Else
13005:           .SerieCart = Strings.Right("00000" & sMsgProc, 5)
13010:         End If
13015:       Else
13020:         .SerieCart = "00000"
13025:       End If
             '
13030:       If vtVincDifInscr(iIndVinc) = VBLibrary.VB6Methods.String6(14, "0") Then
13035:         iRet = fGetDtEntr()
13040:       Else
13045:         If iIndVinc = 1 Then
13050:           iRet = fGetDtEntr()
13055:         Else
13060:           iIndMes = 0
13065:           For iInd = 1 To 12
13070:             If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
13075:               iIndMes = iInd
13080:               Exit For
13085:             End If
13090:           Next iInd
13095:           If iIndMes <> 0 Then
13100:             dtVinc = VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iIndMes, CShort(txeAnoRef.Text)) & "/" & VBLibrary.VB6Methods.Format6(iIndMes, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13105:             bAchou = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields.Item("ratCodPessoa").Value, dtVinc, sLotacao, sCodLotacao, dtAdmErr)
13110:             If bAchou And dtAdmErr <> "" Then
13115:               dtVinc = VBLibrary.VB6Methods.Format6("01/" & VBLibrary.VB6Methods.Format6(iIndMes, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13120:               If VBLibrary.VB6Methods.Format6(dtAdmErr, "yyyy/mm/dd") >= VBLibrary.VB6Methods.Format6(dtVinc, "yyyy/mm/dd") Then
13125:                 .dtAdm = VBLibrary.VB6Methods.Format6(Day(CDate(dtAdmErr)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(dtAdmErr)), "00") & VBLibrary.VB6Methods.Format6(Year(CDate(dtAdmErr)), "0000")
13130:                 .TpAdm = "04"
13135:                 .CodEmpresaAnt = sCodEmp
13140:                 .NroFilialAnt = dsetrat.Fields.Item("ratNroFilial").Value
13145:               Else
13150:                 .dtAdm = "01" & VBLibrary.VB6Methods.Format6(Month(CDate(dtVinc)), "00") & VBLibrary.VB6Methods.Format6(Year(CDate(dtVinc)), "0000")
13155:                 .TpAdm = "04"
13160:                 .CodEmpresaAnt = sCodEmp
13165:                 .NroFilialAnt = dsetrat.Fields.Item("ratNroFilial").Value
13170:               End If
13175:             Else
13180:               .dtAdm = "01" & VBLibrary.VB6Methods.Format6(Month(CDate(dtVinc)), "00") & VBLibrary.VB6Methods.Format6(Year(CDate(dtVinc)), "0000")
13185:               .TpAdm = "04"
13190:               .CodEmpresaAnt = sCodEmp
13195:               .NroFilialAnt = dsetrat.Fields.Item("ratNroFilial").Value
13200:             End If
13205:           Else
13210:             iRet = fGetDtEntr()
13215:           End If
13220:         End If
13225:       End If
13230:       If iRet = -1 Then GoTo LabSaida
13235:       If Not IsDBNull(dsetrat.Fields.Item("pffRAISTpSalario").Value) Then
13240:         vrCodRAIS = fGetCodRAIS("TPSLRAIS", dsetrat.Fields.Item("pffRAISTpSalario").Value)
13245:         If Trim(vrCodRAIS) = "" Then
13250:           .TipoSal = "0"
13255:         Else
13260:           .TipoSal = vrCodRAIS
13265:         End If
13270:       Else
13275:         .TipoSal = "0"
13280:       End If
13285:       If IsDBNull(dsetrat.Fields.Item("CHSemanal").Value) Then
13290:         .Horas = "00"
13295:       Else
13300:         .Horas = VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(dsetrat.Fields.Item("CHSemanal").Value), "00")
13305:       End If
             '
13310:       If Not IsDBNull(dsetrat.Fields.Item("pffRAISTpVinculo").Value) Then
13315:         vrCodRAIS = fGetCodRAIS("VINCRAIS", dsetrat.Fields.Item("pffRAISTpVinculo").Value)
13320:         If Trim(vrCodRAIS) = "" Then
13325:           .VincEmpr = "00"
13330:         Else
13335:           .VincEmpr = VBLibrary.VB6Methods.Format6(vrCodRAIS, "00")
13340:         End If
13345:       Else
13350:         .VincEmpr = "00"
13355:       End If
             '
13360:       If Not IsDBNull(dsetrat.Fields.Item("pffFGTSDtOpcao").Value) Then
13365:         .Opcao = "1"
13370:         .MesOpcao = VBLibrary.VB6Methods.Format6(Month(CDate(dsetrat.Fields.Item("pffFGTSDtOpcao").Value)), "00")
13375:         .AnoOpcao = VBLibrary.VB6Methods.Format6(Year(CDate(dsetrat.Fields.Item("pffFGTSDtOpcao").Value)), "0000")
13380:       Else
13385:         .Opcao = "2"
13390:         .MesOpcao = "00"
13395:         .AnoOpcao = "0000"
13400:       End If
             '
13405:       If vtVincDifInscr(iIndVinc) = VBLibrary.VB6Methods.String6(14, "0") Then
13410:         iRet = fGetDtDeslg()
13415:       Else
13420:         If iIndVinc = iNroVincDif Then
13425:           iRet = fGetDtDeslg()
13430:         Else
13435:           iIndMes = 0
13440:           For iInd = 1 To 12
13445:             If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
13450:               iIndMes = iInd
13455:             End If
13460:           Next iInd
13465:           If iIndMes <> 0 Then
13470:             dtVinc = VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iIndMes, CShort(txeAnoRef.Text)) & "/" & VBLibrary.VB6Methods.Format6(iIndMes, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13475:             dtVinc = VBLibrary.VB6VariantMethods.DateAdd6("d", 1, dtVinc)
13480:             bAchou = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields.Item("ratCodPessoa").Value, dtVinc, sLotacao, sCodLotacao, dtAdmErr)
13485:             If bAchou And dtAdmErr <> "" Then
13490:               dtVinc = VBLibrary.VB6Methods.Format6("01/" & VBLibrary.VB6Methods.Format6(iIndMes, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13495:               If VBLibrary.VB6Methods.Format6(dtAdmErr, "yyyy/mm/dd") > VBLibrary.VB6Methods.Format6(dtVinc, "yyyy/mm/dd") Then
13500:                 dtAdmErr = VBLibrary.VB6VariantMethods.DateAdd6("d", -1, dtAdmErr)
13505:                 .DtDeslig = VBLibrary.VB6Methods.Format6(Day(CDate(dtAdmErr)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(dtAdmErr)), "00")
13510:                 .CausaDeslig = "31"
13515:               Else
13520:                 .DtDeslig = VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iIndMes, CShort(txeAnoRef.Text)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(dtVinc)), "00")
13525:                 .CausaDeslig = "31"
13530:               End If
13535:             Else
13540:               .DtDeslig = VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iIndMes, CShort(txeAnoRef.Text)), "00") & VBLibrary.VB6Methods.Format6(iIndMes, "00")
13545:               .CausaDeslig = "31"
13550:             End If
13555:           Else
13560:             iRet = fGetDtDeslg()
13565:           End If
13570:         End If
13575:       End If
13580:       If iRet = -1 Then GoTo LabSaida
             '
13585:       If vtVincDifInscr(iIndVinc) = VBLibrary.VB6Methods.String6(14, "0") Then
13590:         iRet = fGetSalContr(dtSaida)
13595:       Else
13600:         If iIndVinc = iNroVincDif Then
13605:           iRet = fGetSalContr(dtSaida)
13610:         Else
13615:           iIndMes = 0
13620:           For iInd = 1 To 12
13625:             If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
13630:               iIndMes = iInd
13635:             End If
13640:           Next iInd
13645:           If iIndMes <> 0 Then
13650:             dtVinc = VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iIndMes, CShort(txeAnoRef.Text)) & "/" & VBLibrary.VB6Methods.Format6(iIndMes, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13655:             iRet = fGetSalContr(dtVinc)
13660:           Else
13665:             iRet = fGetSalContr(dtSaida)
13670:           End If
13675:         End If
13680:       End If
13685:       If iRet = -1 Then GoTo LabSaida
             '
13690:       If vtVincDifInscr(iIndVinc) = VBLibrary.VB6Methods.String6(14, "0") Then
13695:         If VBLibrary.VB6Methods.Format6(dtEntrada, "yyyy/mm/dd") < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd") Then
13700:           bAfast = fGetAfast(dsetrat.Fields.Item("ratCodPessoa").Value, dtInicio, dtSaida)
13705:         Else
13710:           bAfast = fGetAfast(dsetrat.Fields.Item("ratCodPessoa").Value, dtEntrada, dtSaida)
13715:         End If
13720:       Else
13725:         iMesIni = 0
13730:         iMesFim = 0
13735:         For iInd = 1 To 12
13740:           If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
13745:             If iMesIni = 0 Then
13750:               iMesIni = iInd
13755:             End If
13760:             iMesFim = iInd
13765:           End If
13770:         Next iInd
13775:         If iMesIni <> 0 And iMesFim <> 0 Then
13780:           dtIniVinc = VBLibrary.VB6Methods.Format6("01/" & VBLibrary.VB6Methods.Format6(iMesIni, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13785:           dtVinc = VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesFim, CShort(txeAnoRef.Text)) & "/" & VBLibrary.VB6Methods.Format6(iMesFim, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
13790:           bAfast = fGetAfast(dsetrat.Fields.Item("ratCodPessoa").Value, dtIniVinc, dtVinc)
13795:         Else
13800:           bAfast = fGetAfast(dsetrat.Fields.Item("ratCodPessoa").Value, dtInicio, DtFinal)
13805:         End If
13810:       End If
13815:       .MotAf1 = "00"
13820:       .DtIniAf1 = "0000"
13825:       .DtFimAf1 = "0000"
13830:       .MotAf2 = "00"
13835:       .DtIniAf2 = "0000"
13840:       .DtFimAf2 = "0000"
13845:       .MotAf3 = "00"
13850:       .DtIniAf3 = "0000"
13855:       .DtFimAf3 = "0000"
13860:       .QtdeDiasAf = 0
13865:       If bAfast Then
13870:         If VBLibrary.VB6ArrayMethods.UBound6(vt_RaisAfast) < 4 Then
13875:           For iInd = 1 To VBLibrary.VB6ArrayMethods.UBound6(vt_RaisAfast)
13880:             If iInd = 1 Then
13885:               .MotAf1 = vt_RaisAfast(iInd).MotvoAfa
13890:               .DtIniAf1 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
13895:               .DtFimAf1 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
13900:             ElseIf iInd = 2 Then
13905:               .MotAf2 = vt_RaisAfast(iInd).MotvoAfa
13910:               .DtIniAf2 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
13915:               .DtFimAf2 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
13920:             ElseIf iInd = 3 Then
13925:               .MotAf3 = vt_RaisAfast(iInd).MotvoAfa
13930:               .DtIniAf3 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
13935:               .DtFimAf3 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
13940:             End If
13945:           Next iInd
13950:         Else ' se tiver 4 ou mais afastamentos, seleciona os 3 mais significativos
13955:           For iInd = 1 To 3
13960:             iIndAfa = 0
13965:             iIndAfaCrit = 0
13970:             For iInd2 = 1 To VBLibrary.VB6ArrayMethods.UBound6(vt_RaisAfast)
13975:               If vt_RaisAfast(iInd2).SituaAfa = "" Then
13980:                 If vt_RaisAfast(iInd2).QtDiaAfa > iIndAfa Then
13985:                   iIndAfa = vt_RaisAfast(iInd2).QtDiaAfa
13990:                   iIndAfaCrit = iInd2
13995:                 End If
14000:               End If
14005:             Next iInd2
14010:             vt_RaisAfast(iIndAfaCrit).SituaAfa = "1" ' Marca o indice dos afast. selecionados
14015:           Next iInd
14020:           iInd = 0
14025:           For iInd2 = 1 To VBLibrary.VB6ArrayMethods.UBound6(vt_RaisAfast)
14030:             If vt_RaisAfast(iInd2).SituaAfa = "1" Then
14035:               iInd = iInd + 1
14040:               If iInd = 1 Then
14045:                 .MotAf1 = vt_RaisAfast(iInd2).MotvoAfa
14050:                 .DtIniAf1 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
14055:                 .DtFimAf1 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
14060:               ElseIf iInd = 2 Then
14065:                 .MotAf2 = vt_RaisAfast(iInd2).MotvoAfa
14070:                 .DtIniAf2 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
14075:                 .DtFimAf2 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
14080:               ElseIf iInd = 3 Then
14085:                 .MotAf3 = vt_RaisAfast(iInd2).MotvoAfa
14090:                 .DtIniAf3 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
14095:                 .DtFimAf3 = VBLibrary.VB6Methods.Format6(Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & VBLibrary.VB6Methods.Format6(Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
14100:               End If
14105:             End If
14110:           Next iInd2
14115:         End If
14120:         .QtdeDiasAf = iTotDiasAfast
14125:       End If
             '
14130:       .CBO = If(IsDBNull(cboColab), "000000", Strings.Right(VBLibrary.VB6Methods.Format6(cboColab, "000000"), 6))
             '
14135:       dVlr = 0
14140:       dVlr = salContr
14145:       If Not IsDBNull(dsetrat.Fields.Item("pffRAISTpVinculo").Value) Then
14150:         If dsetrat.Fields.Item("pffRAISTpVinculo").Value = "80" Then
14155:           dVlr = dVlr + vlrDiretor 'Soma Pró-labore
14160:         End If
14165:       End If
14170:       If dsetrat.Fields.Item("pffRAISComissao").Value = 1 Or dsetrat.Fields.Item("pffRAISComissao").Value = 2 Then
14175:         dVlr = dVlr + totComis 'Soma comissoes
14180:       End If
14185:       .salContr = dVlr
             '
14190:       If vtVinc(1) = vtVincDifCod(iIndVinc) Then
14195:         .RemJan = vtRaisGlo(1, 1)
14200:       Else
14205:         .RemJan = 0
14210:       End If
14215:       If vtVinc(2) = vtVincDifCod(iIndVinc) Then
14220:         .RemFev = vtRaisGlo(2, 1)
14225:       Else
14230:         .RemFev = 0
14235:       End If
14240:       If vtVinc(3) = vtVincDifCod(iIndVinc) Then
14245:         .RemMar = vtRaisGlo(3, 1)
14250:       Else
14255:         .RemMar = 0
14260:       End If
14265:       If vtVinc(4) = vtVincDifCod(iIndVinc) Then
14270:         .RemAbr = vtRaisGlo(4, 1)
14275:       Else
14280:         .RemAbr = 0
14285:       End If
14290:       If vtVinc(5) = vtVincDifCod(iIndVinc) Then
14295:         .RemMai = vtRaisGlo(5, 1)
14300:       Else
14305:         .RemMai = 0
14310:       End If
14315:       If vtVinc(6) = vtVincDifCod(iIndVinc) Then
14320:         .RemJun = vtRaisGlo(6, 1)
14325:       Else
14330:         .RemJun = 0
14335:       End If
14340:       If vtVinc(7) = vtVincDifCod(iIndVinc) Then
14345:         .RemJul = vtRaisGlo(7, 1)
14350:       Else
14355:         .RemJul = 0
14360:       End If
14365:       If vtVinc(8) = vtVincDifCod(iIndVinc) Then
14370:         .RemAgo = vtRaisGlo(8, 1)
14375:       Else
14380:         .RemAgo = 0
14385:       End If
14390:       If vtVinc(9) = vtVincDifCod(iIndVinc) Then
14395:         .RemSet = vtRaisGlo(9, 1)
14400:       Else
14405:         .RemSet = 0
14410:       End If
14415:       If vtVinc(10) = vtVincDifCod(iIndVinc) Then
14420:         .RemOut = vtRaisGlo(10, 1)
14425:       Else
14430:         .RemOut = 0
14435:       End If
14440:       If vtVinc(11) = vtVincDifCod(iIndVinc) Then
14445:         .RemNov = vtRaisGlo(11, 1)
14450:       Else
14455:         .RemNov = 0
14460:       End If
14465:       If vtVinc(12) = vtVincDifCod(iIndVinc) Then
14470:         .RemDez = vtRaisGlo(12, 1)
14475:       Else
14480:         .RemDez = 0
14485:       End If
             '
14490:       totAdt13 = 0
14495:       tot13Sal = 0
14500:       For iInd = 1 To 12
14505:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
14510:           totAdt13 = totAdt13 + vtRaisGlo(iInd, 2) 'Soma adto 13o
14515:           tot13Sal = tot13Sal + vtRaisGlo(iInd, 3) 'Soma 13o salario
14520:         End If
14525:       Next iInd
14530:       .RemAd13 = totAdt13
14535:       .Rem13Sal = tot13Sal
14540:       If totAdt13 <> 0 Then 'Mes Adto 13o salario
14545:         If Not IsDBNull(dsetrat.Fields.Item("pffRAISMesAdt13Sal").Value) Then
14550:           If dsetrat.Fields.Item("pffRAISMesAdt13Sal").Value <> 0 Then
14555:             .MesAd13 = VBLibrary.VB6Methods.Format6(Trim(dsetrat.Fields.Item("pffRAISMesAdt13Sal").Value), "00")
14560:           Else
14565:             .MesAd13 = VBLibrary.VB6Methods.Format6(mesAdt13, "00")
14570:           End If
14575:         Else
14580:           .MesAd13 = VBLibrary.VB6Methods.Format6(mesAdt13, "00")
14585:         End If
14590:       Else
14595:         .MesAd13 = VBLibrary.VB6Methods.String6(2, "0")
14600:       End If
             '
14605:       If vtVincDifInscr(iIndVinc) = VBLibrary.VB6Methods.String6(14, "0") Then
14610:         CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
14615:         pCargo = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields.Item("ratNroFilial").Value, 24)
14620:       Else
14625:         CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
14630:         pCargo = CR77Lib.oModObj.CR_fPesqPrGrp(vtVincCodGRPS(iIndVinc), 24)
14635:         If Trim(pCargo) = "" Then
14640:           pCargo = CR77Lib.oModObj.CR_fPesqPrFil(dsetrat.Fields.Item("ratNroFilial").Value, 24)
14645:         End If
14650:       End If
             '
14655:       If tot13Sal <> 0 Then '13o salario
14660:         If Not IsDBNull(dsetrat.Fields.Item("pffRAISMes13Sal").Value) Then
14665:           If dsetrat.Fields.Item("pffRAISMes13Sal").Value <> 0 Then
14670:             .mes13Sal = VBLibrary.VB6Methods.Format6(Trim(dsetrat.Fields.Item("pffRAISMes13Sal").Value), "00")
14675:           Else
14680:             If UCase(pCargo) = "S" Then
14685:               .mes13Sal = "99"
14690:             Else
14695:               .mes13Sal = VBLibrary.VB6Methods.Format6(mes13Sal, "00")
14700:               If CR77LibLogin.HSIS.CustomID = "CST0027" Then
14705:                 If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
14710:                   .MesAd13 = CStr(Val(.MesAd13) - 1)
14715:                   If CDbl(.MesAd13) < 0 Then
14720:                     .MesAd13 = CStr(0)
14725:                   End If
14730:                 End If
14735:               End If
14740:             End If
14745:           End If
14750:         Else
14755:           If UCase(pCargo) = "S" Then
14760:             .mes13Sal = "99"
14765:           Else
14770:             .mes13Sal = VBLibrary.VB6Methods.Format6(mes13Sal, "00")
14775:             If CR77LibLogin.HSIS.CustomID = "CST0027" Then
14780:               If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
14785:                 .MesAd13 = CStr(Val(.MesAd13) - 1)
14790:                 If CDbl(.MesAd13) < 0 Then
14795:                   .MesAd13 = CStr(0)
14800:                 End If
14805:               End If
14810:             End If
14815:           End If
14820:         End If
14825:       Else
14830:         .mes13Sal = VBLibrary.VB6Methods.String6(2, "0")
14835:       End If
             '
14840:       If Not IsDBNull(dsetrat.Fields.Item("pffRacaCor").Value) Then
14845:         If Trim(dsetrat.Fields.Item("pffRacaCor").Value) = "0" Then
14850:           .RacaCor = "1"
14855:         Else
14860:           .RacaCor = Strings.Right(Trim(dsetrat.Fields.Item("pffRacaCor").Value), 1)
14865:         End If
14870:       Else
14875:         If txRacaCor.Text <> "" Then
14880:           .RacaCor = Strings.Right(Trim(txRacaCor.Text), 1)
14885:         Else
14890:           .RacaCor = Space(1)
14895:         End If
14900:       End If
             '
14905:       If Not IsDBNull(dsetrat.Fields.Item("pfiDeficFisico").Value) Then
14910:         Select Case dsetrat.Fields.Item("pfiDeficFisico").Value
                 ' A stored pfiDeficFisico of 2 or 5 is written as 6 without looking at
                 ' pfiTipoDeficiencia; a null pfiDeficFisico is written as "0".
                 Case 2, 5
14915:             .DeficFisico = 6
                 ' Values 0, 3 and 4 write 0.
                 Case 0, 3, 4
14920:             .DeficFisico = 0
                 ' Any other value, 1 for example, takes its code from fGetCodRAIS with the
                 ' TPDEFIC table applied to pfiTipoDeficiencia; a null type or a blank code leaves
                 ' a single space in the field.
                 Case Else
14925:             If Not IsDBNull(dsetrat.Fields.Item("pfiTipoDeficiencia").Value) Then
14930:               vrTipoDefic = fGetCodRAIS("TPDEFIC", dsetrat.Fields.Item("pfiTipoDeficiencia").Value)
14935:               If Trim(vrTipoDefic) = "" Then
14940:                 .DeficFisico = Space(1)
14945:               Else
14950:                 .DeficFisico = vrTipoDefic
14955:               End If
14960:             Else
14965:               .DeficFisico = Space(1)
14970:             End If
14975:         End Select
14980:       Else
14985:         .DeficFisico = "0"
14990:       End If
             '
14995:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(9)
15000:       If Not VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15005:         .IndAlvara = "2"
15010:       Else
15015:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15020:           If UCase(oEstCUs.VcuString) = "S" Then
15025:             .IndAlvara = "1"
15030:           Else
15035:             .IndAlvara = "2"
15040:           End If
15045:         Else
15050:           .IndAlvara = "2"
15055:         End If
15060:       End If
             '
15065:       If dsetrat.Fields.Item("pfiSexo").Value = 0 Then
15070:         .Sexo = "2"
15075:       Else
15080:         .Sexo = "1"
15085:       End If
             '
15090:       AvisoPrevio = 0
15095:       For iInd = 1 To 12
15100:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15105:           AvisoPrevio = AvisoPrevio + vtRaisGlo(iInd, 6)
15110:         End If
15115:       Next iInd
15120:       .AvPrevioInd = AvisoPrevio
             '
15125:       varAux = 0
15130:       For iInd = 1 To 12
15135:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15140:           varAux = varAux + vtRaisGlo(iInd, 7)
15145:         End If
15150:       Next iInd
15155:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(20)
15160:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15165:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15170:           varAux = oEstCUs.VcuValorDbl
15175:         End If
15180:       End If
15185:       .ResFerias = varAux
15190:       varAux = 0
15195:       For iInd = 1 To 12
15200:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15205:           varAux = varAux + vtRaisGlo(iInd, 8)
15210:         End If
15215:       Next iInd
15220:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(21)
15225:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15230:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15235:           varAux = oEstCUs.VcuValorDbl
15240:         End If
15245:       End If
15250:       .ResHorExtras = varAux
15255:       varAux = 0
15260:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(22)
15265:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15270:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15275:           varAux = oEstCUs.VcuValorInt
15280:         End If
15285:       End If
15290:       .ResHorExtrasM = varAux
15295:       varAux = 0
15300:       For iInd = 1 To 12
15305:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15310:           varAux = varAux + vtRaisGlo(iInd, 9)
15315:         End If
15320:       Next iInd
15325:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(23)
15330:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15335:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15340:           varAux = oEstCUs.VcuValorDbl
15345:         End If
15350:       End If
15355:       .ResAcrSalar = varAux
15360:       varAux = 0
15365:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(24)
15370:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15375:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15380:           varAux = oEstCUs.VcuValorInt
15385:         End If
15390:       End If
15395:       .ResAcrSalarM = varAux
15400:       varAux = 0
15405:       For iInd = 1 To 12
15410:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15415:           varAux = varAux + vtRaisGlo(iInd, 10)
15420:         End If
15425:       Next iInd
15430:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(25)
15435:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15440:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15445:           varAux = oEstCUs.VcuValorDbl
15450:         End If
15455:       End If
15460:       .ResOutrAcrSalar = varAux
15465:       varAux = 0
15470:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(26)
15475:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15480:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15485:           varAux = oEstCUs.VcuValorInt
15490:         End If
15495:       End If
15500:       .ResOutrAcrSalarM = varAux
15505:       varAux = 0
15510:       For iInd = 1 To 12
15515:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15520:           varAux = varAux + vtRaisGlo(iInd, 11)
15525:         End If
15530:       Next iInd
15535:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(27)
15540:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
15545:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
15550:           varAux = oEstCUs.VcuValorDbl
15555:         End If
15560:       End If
15565:       .ResMultaFGTS = varAux
15570:       varAux = 0
15575:       varAux2 = 0
15580:       sIndContr = ""
15585:       sIndContr2 = ""
15590:       For iInd = 1 To 12
15595:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15600:           If vtRaisGlo(iInd, 12) <> 0 Then
15605:             If sIndContr = "" Then
15610:               sIndContr = vtVincSind(iInd)
15615:               varAux = varAux + vtRaisGlo(iInd, 12)
15620:             Else
15625:               If sIndContr = vtVincSind(iInd) Then
15630:                 varAux = varAux + vtRaisGlo(iInd, 12)
15635:               Else
15640:                 If sIndContr2 = "" Then
15645:                   sIndContr2 = vtVincSind(iInd)
15650:                   varAux2 = varAux2 + vtRaisGlo(iInd, 12)
15655:                 Else
15660:                   varAux2 = varAux2 + vtRaisGlo(iInd, 12)
15665:                 End If
15670:               End If
15675:             End If
15680:           End If
15685:         End If
15690:       Next iInd
15695:       .ValorContrAssociativa1 = varAux
15700:       If sIndContr <> "" Then
15705:         .CNPJContrAssociativa1 = CR77Lib.oModObj.CR_fGetCNPJSind(sIndContr)
15710:       Else
15715:         .CNPJContrAssociativa1 = VBLibrary.VB6Methods.String6(14, "0")
15720:       End If
15725:       .ValorContrAssociativa2 = varAux2
15730:       If sIndContr2 <> "" Then
15735:         .CNPJContrAssociativa2 = CR77Lib.oModObj.CR_fGetCNPJSind(sIndContr2)
15740:       Else
15745:         .CNPJContrAssociativa2 = VBLibrary.VB6Methods.String6(14, "0")
15750:       End If
             '
15755:       varAux = 0
15760:       sIndContr = ""
15765:       For iInd = 1 To 12
15770:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15775:           varAux = varAux + vtRaisGlo(iInd, 13)
15780:           If vtRaisGlo(iInd, 13) <> 0 Then
15785:             If sIndContr = "" Then
15790:               sIndContr = vtVincSind(iInd)
15795:             End If
15800:           End If
15805:         End If
15810:       Next iInd
15815:       .ValorContrSindical = varAux
15820:       If sIndContr <> "" Then
15825:         .CNPJContrSindical = CR77Lib.oModObj.CR_fGetCNPJSind(sIndContr)
15830:       Else
15835:         .CNPJContrSindical = VBLibrary.VB6Methods.String6(14, "0")
15840:       End If
15845:       varAux = 0
15850:       sIndContr = ""
15855:       For iInd = 1 To 12
15860:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15865:           varAux = varAux + vtRaisGlo(iInd, 14)
15870:           If vtRaisGlo(iInd, 14) <> 0 Then
15875:             If sIndContr = "" Then
15880:               sIndContr = vtVincSind(iInd)
15885:             End If
15890:           End If
15895:         End If
15900:       Next iInd
15905:       .ValorContrAssistencial = varAux
15910:       If sIndContr <> "" Then
15915:         .CNPJContrAssistencial = CR77Lib.oModObj.CR_fGetCNPJSind(sIndContr)
15920:       Else
15925:         .CNPJContrAssistencial = VBLibrary.VB6Methods.String6(14, "0")
15930:       End If
15935:       varAux = 0
15940:       sIndContr = ""
15945:       For iInd = 1 To 12
15950:         If vtVinc(iInd) = vtVincDifCod(iIndVinc) Then
15955:           varAux = varAux + vtRaisGlo(iInd, 15)
15960:           If vtRaisGlo(iInd, 15) <> 0 Then
15965:             If sIndContr = "" Then
15970:               sIndContr = vtVincSind(iInd)
15975:             End If
15980:           End If
15985:         End If
15990:       Next iInd
15995:       .ValorContrConfederativa = varAux
16000:       If sIndContr <> "" Then
16005:         .CNPJContrConfederativa = CR77Lib.oModObj.CR_fGetCNPJSind(sIndContr)
16010:       Else
16015:         .CNPJContrConfederativa = VBLibrary.VB6Methods.String6(14, "0")
16020:       End If
             '
16025:       .CodMunicipioTrabalho = VBLibrary.VB6Methods.String6(7, "0") ' SPED só (dscodmunic)
16030:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(28)
16035:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
16040:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
16045:           If oEstCUs.VcuString <> "" Then
16050:             .CodMunicipioTrabalho = oEstCUs.VcuString
16055:           End If
16060:         End If
16065:       End If
             '
16070:       If vtVinc(1) = vtVincDifCod(iIndVinc) Then
16075:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(1, 16) - Int(vtRaisGlo(1, 16)), "#,##0.00") > 0.5 Then
16080:           .HorasTrabJan = Int(vtRaisGlo(1, 16)) + 1
16085:         Else
16090:           .HorasTrabJan = Int(vtRaisGlo(1, 16))
16095:         End If
16100:       Else
16105:         .HorasTrabJan = 0
16110:       End If
16115:       If vtVinc(2) = vtVincDifCod(iIndVinc) Then
16120:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(2, 16) - Int(vtRaisGlo(2, 16)), "#,##0.00") > 0.5 Then
16125:           .HorasTrabFev = Int(vtRaisGlo(2, 16)) + 1
16130:         Else
16135:           .HorasTrabFev = Int(vtRaisGlo(2, 16))
16140:         End If
16145:       Else
16150:         .HorasTrabFev = 0
16155:       End If
16160:       If vtVinc(3) = vtVincDifCod(iIndVinc) Then
16165:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(3, 16) - Int(vtRaisGlo(3, 16)), "#,##0.00") > 0.5 Then
16170:           .HorasTrabMar = Int(vtRaisGlo(3, 16)) + 1
16175:         Else
16180:           .HorasTrabMar = Int(vtRaisGlo(3, 16))
16185:         End If
16190:       Else
16195:         .HorasTrabMar = 0
16200:       End If
16205:       If vtVinc(4) = vtVincDifCod(iIndVinc) Then
16210:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(4, 16) - Int(vtRaisGlo(4, 16)), "#,##0.00") > 0.5 Then
16215:           .HorasTrabAbr = Int(vtRaisGlo(4, 16)) + 1
16220:         Else
16225:           .HorasTrabAbr = Int(vtRaisGlo(4, 16))
16230:         End If
16235:       Else
16240:         .HorasTrabAbr = 0
16245:       End If
16250:       If vtVinc(5) = vtVincDifCod(iIndVinc) Then
16255:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(5, 16) - Int(vtRaisGlo(5, 16)), "#,##0.00") > 0.5 Then
16260:           .HorasTrabMai = Int(vtRaisGlo(5, 16)) + 1
16265:         Else
16270:           .HorasTrabMai = Int(vtRaisGlo(5, 16))
16275:         End If
16280:       Else
16285:         .HorasTrabMai = 0
16290:       End If
16295:       If vtVinc(6) = vtVincDifCod(iIndVinc) Then
16300:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(6, 16) - Int(vtRaisGlo(6, 16)), "#,##0.00") > 0.5 Then
16305:           .HorasTrabJun = Int(vtRaisGlo(6, 16)) + 1
16310:         Else
16315:           .HorasTrabJun = Int(vtRaisGlo(6, 16))
16320:         End If
16325:       Else
16330:         .HorasTrabJun = 0
16335:       End If
16340:       If vtVinc(7) = vtVincDifCod(iIndVinc) Then
16345:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(7, 16) - Int(vtRaisGlo(7, 16)), "#,##0.00") > 0.5 Then
16350:           .HorasTrabJul = Int(vtRaisGlo(7, 16)) + 1
16355:         Else
16360:           .HorasTrabJul = Int(vtRaisGlo(7, 16))
16365:         End If
16370:       Else
16375:         .HorasTrabJul = 0
16380:       End If
16385:       If vtVinc(8) = vtVincDifCod(iIndVinc) Then
16390:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(8, 16) - Int(vtRaisGlo(8, 16)), "#,##0.00") > 0.5 Then
16395:           .HorasTrabAgo = Int(vtRaisGlo(8, 16)) + 1
16400:         Else
16405:           .HorasTrabAgo = Int(vtRaisGlo(8, 16))
16410:         End If
16415:       Else
16420:         .HorasTrabAgo = 0
16425:       End If
16430:       If vtVinc(9) = vtVincDifCod(iIndVinc) Then
16435:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(9, 16) - Int(vtRaisGlo(9, 16)), "#,##0.00") > 0.5 Then
16440:           .HorasTrabSet = Int(vtRaisGlo(9, 16)) + 1
16445:         Else
16450:           .HorasTrabSet = Int(vtRaisGlo(9, 16))
16455:         End If
16460:       Else
16465:         .HorasTrabSet = 0
16470:       End If
16475:       If vtVinc(10) = vtVincDifCod(iIndVinc) Then
16480:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(10, 16) - Int(vtRaisGlo(10, 16)), "#,##0.00") > 0.5 Then
16485:           .HorasTrabOut = Int(vtRaisGlo(10, 16)) + 1
16490:         Else
16495:           .HorasTrabOut = Int(vtRaisGlo(10, 16))
16500:         End If
16505:       Else
16510:         .HorasTrabOut = 0
16515:       End If
16520:       If vtVinc(11) = vtVincDifCod(iIndVinc) Then
16525:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(11, 16) - Int(vtRaisGlo(11, 16)), "#,##0.00") > 0.5 Then
16530:           .HorasTrabNov = Int(vtRaisGlo(11, 16)) + 1
16535:         Else
16540:           .HorasTrabNov = Int(vtRaisGlo(11, 16))
16545:         End If
16550:       Else
16555:         .HorasTrabNov = 0
16560:       End If
16565:       If vtVinc(12) = vtVincDifCod(iIndVinc) Then
16570:         If VBLibrary.VB6Methods.Format6(vtRaisGlo(12, 16) - Int(vtRaisGlo(12, 16)), "#,##0.00") > 0.5 Then
16575:           .HorasTrabDez = Int(vtRaisGlo(12, 16)) + 1
16580:         Else
16585:           .HorasTrabDez = Int(vtRaisGlo(12, 16))
16590:         End If
16595:       Else
16600:         .HorasTrabDez = 0
16605:       End If
             '
16610:       If opSindical(0).Value Then
16615:         .IndSindicalizado = "1"
16620:       Else
16625:         .IndSindicalizado = "2"
16630:       End If
             '
16635:       vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(47)
16640:       If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
16645:         If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
16650:           If UCase(oEstCUs.VcuString) = "S" Then
16655:             .IndSindicalizado = "1"
16660:           Else
16665:             .IndSindicalizado = "2"
16670:           End If
16675:         End If
16680:       End If
             '
16685:       .MATRIC = dsetrat.Fields.Item("pesMatrExterna").Value
16690:       .CodVinc = vtVincDifCod(iIndVinc)
16695:       If dsetrat.Fields.Item("empTipoEmpresa").Value = "1" Then
16700:         .InscrPrinc = VBLibrary.VB6Methods.Format6(dsetrat.Fields.Item("filCGCCompleto").Value, "00000000000000")
16705:       Else
16710:         .InscrPrinc = VBLibrary.VB6Methods.Format6(dsetrat.Fields.Item("filCEINumero").Value, "00000000000000")
16715:       End If
16720:       .InscrVinc = vtVincDifInscr(iIndVinc)
16725:       .CodGRPS = vtVincCodGRPS(iIndVinc)
             '
16730:       If opPartPAT(0).Value = True Then ' Todos
16735:         bAchou = False
16740:         For iInd = 0 To VBLibrary.VB6ArrayMethods.UBound6(vtVincRais)
16745:           If vtVincRais(iInd).FilialPrinc = dsetrat.Fields.Item("ratNroFilial").Value And vtVincRais(iInd).InscrVinc = vtVincDifInscr(iIndVinc) Then
16750:             bAchou = True
16755:             Exit For
16760:           End If
16765:         Next iInd
16770:         If bAchou = False Then
16775:           ReDim Preserve vtVincRais(iInd)
16780:           vtVincRais(iInd).FilialPrinc = dsetrat.Fields.Item("ratNroFilial").Value
16785:           vtVincRais(iInd).InscrVinc = vtVincDifInscr(iIndVinc)
16790:         End If
16795:         If dVlr > Lim5SM Then
16800:           vtVincRais(iInd).VincAc5SM = vtVincRais(iInd).VincAc5SM + 1
16805:           .IdVincAc5SM = 1
16810:           .IdVinc5SM = 0
16815:         Else
16820:           vtVincRais(iInd).Vinc5SM = vtVincRais(iInd).Vinc5SM + 1
16825:           .IdVincAc5SM = 0
16830:           .IdVinc5SM = 1
16835:         End If
16840:       Else
16845:         vUsr = CR77Lib.oModObj.CR_fGetParamGlobal(8)
16850:         If VBLibrary.VB6Methods.IsNumeric6(Trim(vUsr)) Then
16855:           If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields.Item("ratCodPessoa").Value, Val(Trim(vUsr))) Then
16860:             If UCase(oEstCUs.VcuString) = "S" Then
16865:               bAchou = False
16870:               For iInd = 0 To VBLibrary.VB6ArrayMethods.UBound6(vtVincRais)
16875:                 If vtVincRais(iInd).FilialPrinc = dsetrat.Fields.Item("ratNroFilial").Value And vtVincRais(iInd).InscrVinc = vtVincDifInscr(iIndVinc) Then
16880:                   bAchou = True
16885:                   Exit For
16890:                 End If
16895:               Next iInd
16900:               If bAchou = False Then
16905:                 ReDim Preserve vtVincRais(iInd)
16910:                 vtVincRais(iInd).FilialPrinc = dsetrat.Fields.Item("ratNroFilial").Value
16915:                 vtVincRais(iInd).InscrVinc = vtVincDifInscr(iIndVinc)
16920:               End If
16925:               If dVlr > Lim5SM Then
16930:                 vtVincRais(iInd).VincAc5SM = vtVincRais(iInd).VincAc5SM + 1
16935:                 .IdVincAc5SM = 1
16940:                 .IdVinc5SM = 0
16945:               Else
16950:                 vtVincRais(iInd).Vinc5SM = vtVincRais(iInd).Vinc5SM + 1
16955:                 .IdVincAc5SM = 0
16960:                 .IdVinc5SM = 1
16965:               End If
16970:             End If
16975:           End If
16980:         End If
16985:       End If
16990:       est = .BuscaChave()
16995:       .Salva(1)
17000:       If .Retorno <> 0 Then
17005:         GoTo LabSaida
17010:       End If
17015:     End With ' oRais
17020:     VBLibrary.VB6Methods.DoEvents6()
17025:   Loop
17030:
17035:   iPctLido = iPctLido + 1
17040:   est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/4", iPctLido * bPct)
17045:   dsetrat.MoveNext()
17050: End While ' Not dsetrat.EOF
       ' Grava registros de filiais sem movimentação
17055: If chkProcUnif.Value = 0 Then ' Não
17060:   For iInd = 1 To NroFil
17065:     If vtFilEx(vtFil(iInd)) = 0 Then ' Se não teve movimentação desta filial, então inclui nos totalizadores
17070:       For iInd2 = 1 To NroFil
17075:         If vtFil(iInd2) = iInd Then
17080:           Exit For
17085:         End If
17090:       Next iInd2
17095:       If vtPrFil(iInd, 9) = "S" Then ' Se esta filial não está inativa
17100:         With oRais
17105:           .CodEmpresa = sCodEmp
17110:           .NroFilial = vtFil(iInd)
17115:           .CodPessoa = 0
17120:           .Negativa = 1
17125:           .CodEmpresaAnt = sCodEmp
17130:           .NroFilialAnt = vtFil(iInd)
17135:           .CodVinc = 1
17140:           .InscrPrinc = CStr(vtFil(iInd))
17145:           .InscrVinc = VBLibrary.VB6Methods.String6(14, "0")
17150:           .CodGRPS = 0
17155:           .IdVinc5SM = 0
17160:           .IdVincAc5SM = 0
17165:           est = .BuscaChave()
17170:           .Salva(1)
17175:           If .Retorno <> 0 Then
17180:             GoTo LabSaida
17185:           End If
17190:         End With ' oRais
17195:       End If
17200:     End If
17205:     VBLibrary.VB6Methods.DoEvents6()
17210:   Next iInd
17215: Else ' Sim
17220:   For iInd = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp)
17225:     If vtFilEx(tbFilUni(iInd)) = 0 Then ' Se não teve movimentação desta filial, então inclui nos totalizadores
17230:       For iInd2 = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp)
17235:         If vtFil(iInd2) = iInd Then
17240:           Exit For
17245:         End If
17250:       Next iInd2
17255:       If vtPrFil(iInd, 9) = "S" Then ' Se esta filial não está inativa
17260:         With oRais
17265:           .CodEmpresa = sCodEmp
17270:           .NroFilial = tbFilUni(iInd)
17275:           .CodPessoa = 0
17280:           .Negativa = 1
17285:           .CodEmpresaAnt = sCodEmp
17290:           .NroFilialAnt = tbFilUni(iInd)
17295:           .CodVinc = 1
17300:           .InscrPrinc = CStr(vtFil(iInd))
17305:           .InscrVinc = VBLibrary.VB6Methods.String6(14, "0")
17310:           .CodGRPS = 0
17315:           .IdVinc5SM = 0
17320:           .IdVincAc5SM = 0
17325:           est = .BuscaChave()
17330:           .Salva(1)
17335:           If .Retorno <> 0 Then
17340:             GoTo LabSaida
17345:           End If
17350:         End With ' oRais
17355:         vtFilEx(tbFilUni(iInd)) = 1
17360:       End If
17365:     End If
17370:     VBLibrary.VB6Methods.DoEvents6()
17375:   Next iInd
17380: End If
       '
17385: If chkGlobal.Value = 0 Then ' Não
17390:   vr_Tp1_Tot = 0 ' totalizadores gerais para imprimir no reg. 9 (fim do arquivo)
17395:   vr_Tp2_Tot = 0
17400:   vrNrSeq = 0
17405:   vrRegDisq = 0
17410:   iMultEmp = 0
17415: End If
       ' Grava Informações das filiais e empresa
17420: sWhere = " FROM EMPRESA, FILIAL, RAIS"
17425: sWhere = sWhere & " WHERE empCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "' AND"
17430: sWhere = sWhere & " empCodEmpresa = filCodEmpresa"
17435: sWhere = sWhere & " AND filCodEmpresa = raiCodEmpresa"
17440: sWhere = sWhere & " AND filNroFilial = raiNroFilial"
17445: iNrReg = 0
       '
17450: sSql = "SELECT Count(raiCodPessoa) AS C" & sWhere
17455: dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
17460: iNrReg = dsetrai.Fields.Item("c").Value
17465: If iNrReg = 0 Then
17470:   est = CR77Lib.oErr.CR_Msg(289, vbInformation + vbOKOnly, "Crítica")
17475:   GoTo LabFim
17480: End If
17485: If iNrReg > 0 Then
17490:   bPct = 100 / iNrReg
17495:   iPctLido = 0
17500: End If
17505: sSql = "SELECT * " & sWhere
17510: sSql = sSql & " ORDER BY raiCodEmpresa, raiNroFilial, "
17515: sSql = sSql & " raiInscrVinc, raiPisPasep ASC"
17520: dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
17525: est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields.Item("raiCodEmpresa").Value, "", 0)
17530: iContador = 0
17535: iNroPrefixo = -1
17540: sVincAnt = ""
17545: filial_ant = 0
17550:
17555:
17560: While Not dsetrai.EOF
17565:   If iContador = 0 Then
17570:     iContador = 1
17575:     If chkGlobal.Value = 1 Then ' Sim
17580:       If IdReg0 = 0 Then
17585:         iRet = fGeraReg0()
17590:         If iRet = -1 Then GoTo LabSaida
17595:         IdReg0 = 1
17600:       End If
17605:     Else
17610:       iRet = fGeraReg0()
17615:       If iRet = -1 Then GoTo LabSaida
17620:     End If
17625:     iRet = fGeraReg1()
17630:     If iRet = -1 Then GoTo LabSaida
17635:     filial_ant = dsetrai.Fields.Item("raiNroFilial").Value
17640:     sdaEmpAnte = dsetrai.Fields.Item("raiCodEmpresaAnt").Value
17645:     sdaFilialAnte = dsetrai.Fields.Item("raiNroFilialAnt").Value
17650:     sVincAnt = dsetrai.Fields.Item("raiInscrVinc").Value
17655:   Else
17660:     If dsetrai.Fields.Item("raiNroFilial").Value <> filial_ant Then
17665:       iNroPrefixo = -1
17670:       iRet = fGeraReg1()
17675:       If iRet = -1 Then GoTo LabSaida
17680:       filial_ant = dsetrai.Fields.Item("raiNroFilial").Value
17685:       sdaEmpAnte = dsetrai.Fields.Item("raiCodEmpresaAnt").Value
17690:       sdaFilialAnte = dsetrai.Fields.Item("raiNroFilialAnt").Value
17695:       sVincAnt = dsetrai.Fields.Item("raiInscrVinc").Value
17700:     Else
17705:       If dsetrai.Fields.Item("raiInscrVinc").Value <> sVincAnt Then
17710:         iRet = fGeraReg1()
17715:         If iRet = -1 Then GoTo LabSaida
17720:         sdaEmpAnte = dsetrai.Fields.Item("raiCodEmpresaAnt").Value
17725:         sdaFilialAnte = dsetrai.Fields.Item("raiNroFilialAnt").Value
17730:         sVincAnt = dsetrai.Fields.Item("raiInscrVinc").Value
17735:       End If
17740:     End If
17745:   End If
17750:   If UltTipo = 2 Then 'Se o último arquivo foi gerado em disquete
17755:     If Not opMgDest(0).Value Then
17760:       If vrRegDisq > 4500 Then
17765:         iRet = fGeraReg9()
17770:         If iRet = -1 Then GoTo LabSaida
17775:         vrNivelPilha.Push(1) : GoTo LabTrocaDisquete
' Return point after a volume change. The change happens in phase 4 only when UltTipo is 2,
' opMgDest(0) is not chosen and vrRegDisq is above 4500; fGeraReg9 is written to the full volume
' first, and the swap block sets vrRegDisq back to 0. When the swap ends with iMultEmp -1 the run
' leaves through LabSaida. Otherwise the new volume repeats fGeraReg0 and fGeraReg1, so it starts
' with a header and the current branch before the current row's fGeraReg2.
LabRetTroca1:
17780:         If iMultEmp = -1 Then
                 'Se mudar a empresa abandona o processo
17785:           GoTo LabSaida
17790:         End If
                 ' Grava Reg.0 - Cabeçalho
17795:         iRet = fGeraReg0()
17800:         If iRet = -1 Then GoTo LabSaida
                 ' Grava Reg.1 - Dados da Filial
17805:         iRet = fGeraReg1()
17810:         If iRet = -1 Then GoTo LabSaida
17815:       End If
17820:     End If
17825:   End If
17830:   If dsetrai.Fields.Item("raiNegativa").Value = 0 Then
17835:     iRet = fGeraReg2()
17840:     If iRet = -1 Then GoTo LabSaida
17845:   End If
17850:   iPctLido = iPctLido + 1
17855:   est = CR77LibView.CR_fSetProgresso("Geração RAIS...", 1, "Processando...Empresa " & dsetrai.Fields.Item("raiCodEmpresa").Value, "Fase 4/4", iPctLido * bPct)
17860:   dsetrai.MoveNext()
17865:   VBLibrary.VB6Methods.DoEvents6()
17870: End While
17875:
' End of one company. Global mode goes back to LabUmaEmp for the next code, keeping vr_Tp1_Tot,
' vr_Tp2_Tot, vrNrSeq and vrRegDisq running across companies; otherwise control falls through to
' the closing record. Outside global mode those totals were zeroed again just before phase 4,
' after phase 3 had saved its rows. The zero-row message of phase 4 also lands here, so in global
' mode a company without rows is passed over and the next one is processed.
LabFim:
17880: If chkGlobal.Value = 1 Then ' Sim
17885:   GoTo LabUmaEmp
17890: End If
17895:
' Reached when the company list runs out, or by falling through after the single company.
' fGeraReg9 writes the closing totals; its result goes to iRet and control continues into LabSaida
' either way.
LabTerminou:
       ' Grava Reg.9 - Totalizador Geral
17900: iRet = fGeraReg9()
' Shared exit for success and for failures after the file is opened; a failed step leaves in the
' file whatever was written before it. PriVez is -1 only while a file is open, so FileClose6 is
' skipped when the swap block closed one without opening the next, and when no file was opened at
' all. Progress and mouse pointer are restored on every path through here.
LabSaida:
17915: CR77Lib.CR_sResetProgresso()
17920: Refresh()
17925: If PriVez = -1 Then VBLibrary.VB6FileMethods.FileClose6(ArqMagto)
17930: Me.MousePointer = 0
17935: Exit Sub
17940:
' Dialog Cancel leaves at once with the pointer restored. Errors 71 and 76 while iNrDisq is still
' 1 show a message and resume at additionalempresas to ask for a path again; on a later volume
' they end the run through LabSaida. Other errors go to CR_TrataErros with Erl, the label number
' of the failing statement, in the title, and its return value chooses how to resume.
LabErro:
17945: If Err.Number = 32755 Then Me.MousePointer = 0 : Exit Sub ' Selecionou Cancela em telas de Caixas de Diálogos
17950: If iNrDisq > 1 Then
17955:   If Err.Number = 71 Then
17960:     VBLibrary.VB6Methods.MsgBox6("Unidade não preparada!", vbCritical, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
17965:     GoTo LabSaida
17970:   End If
17975:   If Err.Number = 76 Then
17980:     VBLibrary.VB6Methods.MsgBox6("Caminho inexistente!", vbCritical, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
17985:     GoTo LabSaida
17990:   End If
17995: Else
18000:   If Err.Number = 71 Then 'Erro de unidade não preparada
18005:     VBLibrary.VB6Methods.MsgBox6("Unidade não preparada!", vbCritical, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
18010:     Resume additionalempresas
18015:   End If
18020:   If Err.Number = 76 Then 'Erro de caminho inexistente
18025:     VBLibrary.VB6Methods.MsgBox6("Caminho inexistente!", vbCritical, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
18030:     Resume additionalempresas
18035:   End If
18040: End If
18045: est = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Rotina Principal  Ln.: " & Erl)
18050: Select Case est
         ' A return of 4 from CR_TrataErros runs the failing statement again; any value other than
         ' 4 or 5 falls through to resetting the progress and resuming at LabSaida.
         Case 4
           ' If the statement fails again, control comes back to LabErro and CR_TrataErros is
           ' asked once more.
           Resume
         ' With 5, execution carries on after the failing statement, so anything that statement
         ' should have set keeps its previous value.
         Case 5 'Ignorar erro
           Resume Next
       End Select
18055:
18060: CR77Lib.CR_sResetProgresso()
18065: Resume LabSaida
18070: Resume
18075:
' This block works like a subroutine. A caller pushes its return code on vrNivelPilha and jumps
' here, and LabRetornoTroca pops the code to jump back. The current file is closed first, so every
' record of the full volume is written out before the user swaps the disk. For opMgDest(2) the
' user is asked for another disk. Cancel sets iMultEmp to -1 and skips the reopen, and PriVez
' stays 0, so LabSaida does not close the file a second time.
LabTrocaDisquete:
18080: If PriVez = -1 Then VBLibrary.VB6FileMethods.FileClose6(ArqMagto)
18085: PriVez = 0
18090: If opMgDest(2).Value Then
18095:   est = VBLibrary.VB6Methods.MsgBox6("Coloque outro disquete na unidade!", vbOKCancel + vbApplicationModal, "Troca de Disquete")
18100:   If est = vbCancel Then
18105:     iMultEmp = -1
18110:     GoTo LabRetornoTroca
18115:   Else
18120:     iMultEmp = 0
18125:   End If
18130: Else
18135:   iMultEmp = 0
18140: End If
18145: iNrDisq = iNrDisq + 1
18150: If opMgDest(1).Value Then
18155:   sPath = Mid(sPath, 1, VBLibrary.VB6Methods.Len6(sPath) - 3)
18160:   sPath = sPath & VBLibrary.VB6Methods.Format6(iNrDisq, "000")
18165: End If
18170: ArqMagto = VBLibrary.VB6FileMethods.FreeFile6()
18175: VBLibrary.VB6FileMethods.FileOpen6(ArqMagto, sPath, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)
18180: PriVez = -1
18185: vrRegDisq = 0
18190:
' Return point of the disk swap block. Each value pushed on vrNivelPilha needs a matching Case here.
' Arriving with an empty stack raises error 3, which LabErro then treats like any other error.
' Return code 1, back into the phase 4 writing loop, is the only code in use.
LabRetornoTroca:
       ' Checked before Pop because Stack(Of Integer).Pop throws InvalidOperationException on an
       ' empty stack; raising error 3 keeps the failure inside On Error GoTo LabErro.
       If vrNivelPilha.Count = 0 Then Err.Raise(3)
       ' Pop removes the code, so after each swap the stack is empty again and the next swap
       ' pushes a fresh one.
       Select Case vrNivelPilha.Pop()
         ' Code 1 resumes right after its push in the phase 4 loop, with the new volume open and
         ' vrRegDisq back at 0.
         Case 1
           GoTo LabRetTroca1
       End Select
    End Sub
End Class
