' Checks the parameters on the form's tabs, asks for an output file, and then builds the DIRF file
' either for the current company or for each company in the user's restriction list. It works in
' two stages. First it reads the payroll headers of natural and legal persons and the external
' beneficiary records, sums their payroll items by subgroup into the month-by-column array vtDirf,
' and hands each person to fGrvDirfCol or fGrvDirfExt. Next it walks the work records of oDrf,
' which were cleared before the first stage, and writes header, detail, total and trailer records
' through fGeraReg1, fGeraReg2, fGeraReg3 and fGeraReg9. It moves on to a new file on a branch
' change or when the record count passes its limit. Control flows through labels: a stack of
' return markers stands in for a subroutine call into the file-switch block, and ErrorLoad is the
' common exit for both success and failure. Previous-row values, counters and arrays are
' form-level state shared with those helper functions.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Friend Class f76Dirf2007Retr
	Inherits VBLibrary.VB6Form

    Private Sub cmdGera_Click() Handles cmdGera.Click

        ' stkProcess holds return markers, 1 or 2, pushed just before each GoTo TrataErro.
        ' Passadisk pops one to jump back to TrataArq1 or TrataArq2, so every push must be
        ' followed by exactly one pass through TrataErro.
        Dim stkProcess As Stack(Of Integer) = New Stack(Of Integer)
        Dim sPath As String = ""
        ' vResp, vResp2 and vResp3 are reused throughout as loop counters, InStr positions, month
        ' rows and array columns. vGrupo counts output files: it starts at 1 and is raised on
        ' every file switch, and ErroGera uses it to tell the first file from later ones.
        Dim vArq, vMsg2, vGrupo, vMsg1, vResp As Short
        Dim vNumTrab As Integer
        Dim vPc As Single
        Dim vRet, vResp2 As Short
        Dim vrDedDep As Double
        Dim vResp3 As Short
        Dim filtro As String = ""
        Dim vNumAtu, vPrim As Short
        Dim vMes As Integer
        Dim sRetorno As String = ""
        Dim sSql As String = ""
        Dim vVal As Double

        Const msgCrit As String = "Crítica"
        Const msgConf As String = "Confirmação de Parâmetros"

        ' Every runtime error lands in ErroGera, including the one raised when the save dialog is
        ' cancelled.
        On Error GoTo ErroGera

        ' Val gives 0 for blank or non-numeric text, so an empty year also fails the lower bound
        ' of 1900.
        If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
            vMsg1 = oErr.CR_Msg(24, 64, msgCrit)
            SSTab1.Tab = 0
            txeAnoRef.SetFocus()
            Exit Sub
        End If

        ' The two check boxes are accepted only for base year 2004. For any other year the run
        ' stops on tab 0, before any file is opened.
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> 2004 Then
            If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked Or chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                VB6Methods.MsgBox6("Assinalamento indevido para ano base (calendário) diferente de 2004!", MsgBoxStyle.Information, "Crítica")
                SSTab1.Tab = 0
                Exit Sub
            End If
        End If

        ' With the second group option a group name is required. With the first option the
        ' subgroup queries below all use group code 7.
        If opGrupo(1).Value Then
            If Trim(txDenomGrupo.Text) = "" Then
                vMsg1 = oErr.CR_Msg(24, 64, msgCrit)
                SSTab1.Tab = 2
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        If opGrupo(0).Value Then
            vrCodGrupo = 7
        End If

        ' Switching to tab 3 before the responsible-person checks makes the failing field visible
        ' when focus is set on it.
        SSTab1.Tab = 3
        If Trim(txNomeResp.Text) = "" Then
            vMsg1 = oErr.CR_Msg(24, 64, msgCrit)
            txNomeResp.SetFocus()
            Exit Sub
        End If

        ' An 11-character CPF with a wrong check digit, or a CPF of any other length, only raises
        ' a confirmation. An answer other than 6 returns to the field; 6 lets the run continue
        ' with the value as typed.
        sRetorno = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)

        If VB6Methods.Len6(sRetorno) = 11 Then
            If Not oLib.CR_fCalcDgCPF(sRetorno) Then
                If oErr.CR_Msg(276, 292, msgConf) <> 6 Then
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, msgConf) <> 6 Then
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        ' The phone must be an area code, a dash and a number, both parts numeric. For example,
        ' "11-32345678" gives dddTelefResp "11" and nroTelefResp "32345678". A leading dash leaves
        ' an empty area part, which IsNumeric6 rejects.
        vResp = InStr(txTel.Text, "-")

        If vResp = 0 Then
            vMsg1 = oErr.CR_Msg(374, 16, "DIRF")
            txTel.SetFocus()
            Exit Sub
        End If

        If Not VB6Methods.IsNumeric6(Mid(txTel.Text, 1, vResp - 1)) Then
            vMsg1 = oErr.CR_Msg(374, 16, "DIRf")
            txTel.SetFocus()
            Exit Sub
        End If

        ' Passing the full text length as the Mid count simply takes everything after the dash.
        If Not VB6Methods.IsNumeric6(Mid(txTel.Text, vResp + 1, VB6Methods.Len6(txTel.Text))) Then
            vMsg1 = oErr.CR_Msg(374, 16, "DIRF")
            txTel.SetFocus()
            Exit Sub
        End If

        dddTelefResp = Mid(txTel.Text, 1, vResp - 1)

        nroTelefResp = Mid(txTel.Text, vResp + 1, VB6Methods.Len6(txTel.Text))

        ' A blank extension is set to 0 so that the numeric test below accepts it.
        If Trim(txRamalResp.Text) = "" Then
            txRamalResp.Text = 0
        End If

        If Not VB6Methods.IsNumeric6(Trim(txRamalResp.Text)) Then
            vMsg1 = oErr.CR_Msg(24, 64, msgCrit)
            txRamalResp.SetFocus()
            Exit Sub
        End If

        ' A blank fax stores "0". Otherwise the fax gets the same area-dash-number check as the
        ' phone, but only the part after the dash is kept in nrofaxResp.
        If Trim(txFax.Text) = "" Then
            nrofaxResp = "0"
        Else
            vResp = InStr(txFax.Text, "-")
            If vResp = 0 Then
                vMsg1 = oErr.CR_Msg(375, 16, "RAIS")
                txFax.SetFocus()
                Exit Sub
            End If
            If Not VB6Methods.IsNumeric6(Mid(txFax.Text, 1, vResp - 1)) Then
                vMsg1 = oErr.CR_Msg(375, 16, "RAIS")
                txFax.SetFocus()
                Exit Sub
            End If
            If Not VB6Methods.IsNumeric6(Mid(txFax.Text, vResp + 1, VB6Methods.Len6(txFax.Text))) Then
                vMsg1 = oErr.CR_Msg(375, 16, "RAIS")
                txFax.SetFocus()
                Exit Sub
            End If
            nrofaxResp = Mid(txFax.Text, vResp + 1, VB6Methods.Len6(txFax.Text))
        End If

        SSTab1.Tab = 4

        ' The event date is required only when the first declaration-situation option is not
        ' selected.
        If Not opSitDecl(0).Value Then

            If Not VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                vMsg1 = oErr.CR_Msg(22, 16, msgCrit)
                txeDataEvento.SetFocus()
                Exit Sub
            End If
        End If

        ' The second CPF follows the same length, check-digit and confirmation rule as the
        ' responsible person's CPF above.
        sRetorno = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)

        If VB6Methods.Len6(sRetorno) = 11 Then
            If Not oLib.CR_fCalcDgCPF(sRetorno) Then
                If oErr.CR_Msg(276, 292, msgConf) <> 6 Then
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If oErr.CR_Msg(276, 292, msgConf) <> 6 Then
                txeCpfRespEst.SetFocus()
                Exit Sub
            End If
        End If

        If Not VB6Methods.IsNumeric6(txVal.Text) Then
            vMsg1 = oErr.CR_Msg(24, 64, msgCrit)
            txVal.SetFocus()
            Exit Sub
        End If

        SSTab1.Tab = 0

        ' In global mode the company list comes from the user's restriction string. A comma is
        ' appended so that every code, including the last, is followed by the comma that the parse
        ' at ProcEmpGlobal2 searches for.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then

            sListaEmp = oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.ctrOutros)
            sListaEmp = sListaEmp & ","

        End If

' Inicio is also where Resume returns after a drive or path error on the first file, so the user
' gets the save dialog again. vArq is set to 0 so the error handler knows that no file is open.
Inicio:

        vArq = 0

        oCmDialog.DialogTitle = "Salva arquivo DIRF como"

        oCmDialog.Filter = "DIRF"

        oCmDialog.FileName = "DIRF"

        oCmDialog.InitDir = ""

        ' With CancelError set to True, pressing Cancel in the dialog raises a runtime error,
        ' which ErroGera treats as a silent exit. Action 2 shows the dialog as a save dialog.
        oCmDialog.CancelError = True

        oCmDialog.Action = 2

        VB6Methods.DoEvents6()

        ' DoEvents6 and Refresh repaint the form after the dialog closes, before the long run
        ' starts.
        Me.Refresh()

        sPath = oCmDialog.FileName

        ' Only the first character of the path is checked, taken as the drive letter. Destinations
        ' 0 and 1 must not be on drive A or B, and destination 2 must be on one of them.
        filtro = Strings.Left(sPath, 1)

        If opMgDest(0).Value Or opMgDest(1).Value Then

            If filtro = "A" Or filtro = "B" Then
                vMsg1 = oErr.CR_Msg(279, 64, msgCrit)
                Exit Sub
            End If

        End If

        If opMgDest(2).Value Then

            If filtro <> "A" And filtro <> "B" Then
                vMsg1 = oErr.CR_Msg(279, 64, msgCrit)
                Exit Sub
            End If

        End If

        If sPath = "" Then Exit Sub

        ' When output may be split into several files, the first file name gets the suffix .001.
        ' TrataErro later replaces those last three characters with the next file number.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            sPath = sPath & ".001"
        End If

        vGrupo = 1

        ' vArq is set to -1 right after the open to mark the file as open. ErrorLoad, ErroGera and
        ' TrataErro close the file only when this mark is set.
        ArqMagto = VB6FileMethods.FreeFile6(0)

        VB6FileMethods.FileOpen6(ArqMagto, sPath, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        vArq = -1

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Each helper returns -1 on failure, which jumps straight to the cleanup at ErrorLoad
        ' without writing a trailer.
        vRet = fCargaDedDep()
        If vRet = -1 Then
            GoTo ErrorLoad
        End If

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            vRet = fMontaProcUnif()
            If vRet = -1 Then
                GoTo ErrorLoad
            End If
        End If

        ' In global mode the work and occurrence records are deleted once for all companies,
        ' before the company loop. In single mode they are deleted per company further down.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            oDrfOcor.ExcluiGeral()
            oDrf.ExcluiGeral()
        End If

        ' These counters are zeroed once per run. In global mode vrRegDisq, vMsg2 and vrNrSeq
        ' carry over from company to company, so all companies are written into the same file
        ' sequence. lgOcorr is checked at the end to decide whether to print the occurrence
        ' report.
        iIndEmp = 0

        iNrEmpProc = 0

        lgOcorr = 0

        vrRegDisq = 0

        vMsg2 = 0

        vrNrSeq = 0

ProcEmpGlobal2:

        ' Each pass takes the next code from sListaEmp, with iIndEmp starting one past the last
        ' comma found. For "01,02," the first pass reads "01" and sets iIndEmp to 3. The second
        ' pass reads from position 4, gets "02" and sets it to 6. The third finds no comma from 7
        ' and jumps to FimEmpr.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then

            iIndEmp = iIndEmp + 1

            vResp = InStr(iIndEmp, sListaEmp, ",")

            If vResp = 0 Then GoTo FimEmpr

            sCodEmp = Mid(sListaEmp, iIndEmp, vResp - iIndEmp)

            iNrEmpProc = iNrEmpProc + 1

            iIndEmp = vResp

        Else

            ' Without the global option the loop runs once, for the current company only.
            iNrEmpProc = iNrEmpProc + 1

            sCodEmp = HSIS.CodEmpresa

        End If

        vMsg1 = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        ' fPesqPrDirfEmp and fPesqPrDirfFil run for every company pass. A -1 from either one
        ' resets the progress bar and ends the run.
        vRet = fPesqPrDirfEmp()

        If vRet = -1 Then
            CR_sResetProgresso()
            GoTo ErrorLoad
        End If

        vRet = fPesqPrDirfFil()
        If vRet = -1 Then
            CR_sResetProgresso()
            GoTo ErrorLoad
        End If

        ' In single mode only this company's occurrence and work records are deleted before they
        ' are rebuilt.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            oDrfOcor.CodEmpresa = sCodEmp
            oDrfOcor.Exclui()

            oDrf.CodEmpresa = sCodEmp
            oDrf.Exclui(0)

            lgOcorr = 0
        End If

        ' The FROM and WHERE text is built once and shared by the count query and the data query,
        ' so both see the same rows. With unified processing the company filter becomes an OR list
        ' over tbEmpUnif, starting at index 1, wrapped in parentheses so it binds before the AND
        ' clauses. Only rows with tppTipoFisJur 1 are taken, and each must also have a retention
        ' code, a contract started by DtFinal and a payment date between dtInicio and DtFinal.
        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, TIPOFOLHA,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_FISICA, PESSOA_PESS, PESSOA_FUNC"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For vResp = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If vResp = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(vResp) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(vResp) & "'"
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
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 1"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(CStr(dtInicio), HSIS.BDClasse) & " AND " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)

        vNumTrab = 0

        ' The count sets the progress step and also guards the first-row reads below, which do not
        ' test EOF. With a count of zero the whole phase is skipped.
        sSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(sSql)

        If Not dsethea.EOF Then
            ' Prefixing 0 turns a Null count into "0" before conversion.
            vNumTrab = 0 & dsethea.Fields("c").Value
        End If

        If vNumTrab = 0 Then
            GoTo ProcJuridica
        End If

        ' Each row moves the bar forward by vPc percent. With 400 rows each adds 0.25, so the last
        ' row reaches 100.
        vPc = 100 / vNumTrab

        vMes = 0

        sSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        sSql = sSql & " TIPO_PESSOA.*, TIPOFOLHA.*, MATRICULA_EXTERNA.*,"
        sSql = sSql & " PESSOA_FISICA.pfiCPFNumeroDigito"
        sSql = sSql & Sql
        ' Rows are sorted by company, retention code, CPF, person and payment date. The
        ' previous-row fields are seeded from the first row below, and the write routines read
        ' them with rows arriving in this order.
        sSql = sSql & " ORDER BY fihCodEmpresa, tppCodRetencao, pfiCPFNumeroDigito,"
        sSql = sSql & " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(sSql)

        vMsg1 = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        ' With the first option, filialAtu is the branch number itself; otherwise it is the branch
        ' mapped through vtRegRec.
        If opRegRec(0).Value Then 'filial
            filialAtu = dsethea.Fields("fihNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("fihNroFilial").Value)
        End If

        filialAnt = filialAtu

        codRetAnt = dsethea.Fields("tppCodRetencao").Value

        codPesAnt = dsethea.Fields("fihCodPessoa").Value

        nomeAnt = dsethea.Fields("mteNomeExtenso").Value

        matrExtAnt = dsethea.Fields("mteNroMatrExterno").Value

        ' A Null or blank CPF is stored as an empty identifier.
        If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("pfiCPFNumeroDigito").Value
        End If

        identifAtu = identifAnt

        ' vtDirfGlo, 14 by 7, is cleared at the start of every phase. vtDedINSS is cleared only
        ' here, in the natural-person phase.
        For vResp = 1 To 14
            For vResp2 = 1 To 7
                vtDirfGlo(vResp, vResp2) = 0
            Next vResp2
        Next vResp

        For vResp = 1 To 12
            vtDedINSS(1, vResp) = 0
            vtDedINSS(2, vResp) = 0
        Next vResp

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

        Do While Not dsethea.EOF

            ' A row without a CPF is logged through fGravaOccor and skipped. A row is also skipped
            ' when the fourth branch-situation option is on and its branch is marked "N" in
            ' vtSitEst.
            If IsDBNull(dsethea.Fields("pfiCPFNumeroDigito").Value) OrElse Trim(dsethea.Fields("pfiCPFNumeroDigito").Value) = "" Then
                vRet = fGravaOccor(1)
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                GoTo ProxTrab
            End If

            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo ProxTrab
                End If
            End If

            ' For one payroll header, this query sums value × multiplier ÷ divisor for each
            ' subgroup of the chosen group. It matches on person, competence date, both payroll
            ' types, validity date and payroll feature. When BDClasse is 4 the value is cast to
            ' double first.
            Sql = "SELECT grrCodSubGrupo,"
            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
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

            ' vtDirf is cleared for every header row, so it only ever holds the amounts of the
            ' current payment.
            For vResp = 1 To 13
                For vResp2 = 1 To 7
                    vtDirf(vResp, vResp2) = 0
                Next vResp2
            Next vResp

            vrDedDep = 0
            DedTotINSS = 0
            DedParcINSS = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0

            Do While Not dsetdet.EOF

                ' Prefixing 0 turns a Null sum into "0" before CR_fFormataValor converts it.
                vVal = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                ' Subgroups 101 to 106 set single totals, and 104 to 106 are floored at zero, so a
                ' negative sum is stored as 0. Other codes starting with 1 are ignored.
                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    vrDedDep = vVal

                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 102 Then
                    DedTotINSS = vVal

                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 103 Then
                    DedParcINSS = vVal

                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = If(vVal > 0, vVal, 0)

                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(vVal > 0, vVal, 0)

                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    RendPL = If(vVal > 0, vVal, 0)

                Else

                    ' Any other subgroup is formatted as three digits: the first digit picks the
                    ' row and the last two pick the column. For a payment in March, subgroup 203
                    ' sets vtDirf(3, 3), while subgroup 305 sets vtDirf(13, 5) whatever the month.
                    ' Codes with any other leading digit are ignored.
                    vResp = Month(dsethea.Fields("fihDataPagto").Value)

                    vResp2 = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                    vResp3 = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)

                    If vResp3 = 2 Then

                        vtDirf(vResp, vResp2) = vVal

                    ElseIf vResp3 = 3 Then

                        vtDirf(13, vResp2) = vVal

                    End If

                End If

                dsetdet.MoveNext()

            Loop

            ' For a sheet whose payroll type is 4, columns 1, 2, 3, 5, 6 and 7 of the payment
            ' month are added into row 13, the month row is zeroed, and the three income totals
            ' are dropped. Column 4 is left alone because the dependant deduction is set there
            ' below.
            vResp = Month(dsethea.Fields("fihDataPagto").Value)

            If dsethea.Fields("tflTipoFolha").Value = 4 Then
                vtDirf(13, 1) = vtDirf(13, 1) + vtDirf(vResp, 1)
                vtDirf(13, 2) = vtDirf(13, 2) + vtDirf(vResp, 2)
                vtDirf(13, 3) = vtDirf(13, 3) + vtDirf(vResp, 3)
                vtDirf(13, 5) = vtDirf(13, 5) + vtDirf(vResp, 5)
                vtDirf(13, 6) = vtDirf(13, 6) + vtDirf(vResp, 6)
                vtDirf(13, 7) = vtDirf(13, 7) + vtDirf(vResp, 7)
                vtDirf(vResp, 1) = 0
                vtDirf(vResp, 2) = 0
                vtDirf(vResp, 3) = 0
                vtDirf(vResp, 5) = 0
                vtDirf(vResp, 6) = 0
                vtDirf(vResp, 7) = 0
                RendSal = 0
                RendFer = 0
                RendPL = 0
            End If

            ' When no subgroup 101 amount was found, the deduction falls back to the number of
            ' dependants times that month's entry in vtDedDep. For example, 2 dependants paid in
            ' May with vtDedDep(5) = 100 gives 200.
            If vrDedDep = 0 And dsethea.Fields("fihDepIRRF").Value <> 0 Then
                vrDedDep = dsethea.Fields("fihDepIRRF").Value * vtDedDep(Month(dsethea.Fields("fihDataPagto").Value))
            End If

            ' The deduction goes into column 4 only for rows whose column 1 is positive, checked
            ' separately for the payment month and for row 13.
            If vtDirf(vResp, 1) > 0 Then

                vtDirf(vResp, 4) = vrDedDep

            End If

            If vtDirf(13, 1) > 0 Then

                vtDirf(13, 4) = vrDedDep

            End If

            'GRAVA TRABALHADOR !!!
            vRet = fGrvDirfCol(0, 1)
            ' A -1 from the write routine resets the progress bar and ends the run through
            ' ErrorLoad.
            If vRet = -1 Then
                CR_sResetProgresso()
                GoTo ErrorLoad
            End If

ProxTrab:

            ' Skipped rows also reach this point, so the progress count stays in step with the
            ' count query.
            vMes = vMes + 1

            vMsg1 = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 1/5", vMes * vPc)

            dsethea.MoveNext()

        Loop

        'GRAVA TOTAL DA EMPRESA !!!
        vRet = fGrvDirfCol(1, 1)
        If vRet = -1 Then
            CR_sResetProgresso()
            GoTo ErrorLoad
        End If

' Legal persons are read the same way: tppTipoFisJur is 2, PESSOA_JURIDICA is joined instead of
' PESSOA_FISICA, and there is no TIPOFOLHA join. Rows are sorted on pjuCGCCompleto, which also
' serves as the identifier.
ProcJuridica:

        Sql = " FROM FICHAFINANC_HEADER, TIPO_PESSOA, PESSOA_FUNC,"
        Sql = Sql & " MATRICULA_EXTERNA, PESSOA_JURIDICA, PESSOA_PESS"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE fihCodEmpresa = '" & sCodEmp & "'"
        Else
            For vResp = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If vResp = 1 Then
                    Sql = Sql & " WHERE (fihCodEmpresa = '" & tbEmpUnif(vResp) & "'"
                Else
                    Sql = Sql & " OR fihCodEmpresa = '" & tbEmpUnif(vResp) & "'"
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
        Sql = Sql & " AND pfuDtInicioContrato <= " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)
        Sql = Sql & " AND tppTipoFisJur = 2"
        Sql = Sql & " AND fihDataPagto BETWEEN " & oLib.CR_FormatData(CStr(dtInicio), HSIS.BDClasse) & " AND " & oLib.CR_FormatData(CStr(DtFinal), HSIS.BDClasse)

        vNumTrab = 0

        sSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(sSql)

        If Not dsethea.EOF Then
            vNumTrab = 0 & dsethea.Fields("c").Value
        End If

        ' With no rows the phase jumps ahead, which also keeps the unguarded first-row reads below
        ' from running on an empty set.
        If vNumTrab = 0 Then
            GoTo ProcBenefExtFis
        End If

        vPc = 100 / vNumTrab

        vMes = 0

        sSql = "SELECT FICHAFINANC_HEADER.*, PESSOA_PESS.*,"
        sSql = sSql & " TIPO_PESSOA.*, MATRICULA_EXTERNA.*,"
        sSql = sSql & " PESSOA_JURIDICA.pjuCGCCompleto"
        sSql = sSql & Sql
        sSql = sSql & " ORDER BY fihCodEmpresa, tppCodRetencao, pjuCGCCompleto,"
        sSql = sSql & " fihCodPessoa, fihDataPagto ASC"

        dsethea = HSIS.BDConexao.Execute(sSql)

        vMsg1 = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then 'filial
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

        For vResp = 1 To 14
            For vResp2 = 1 To 7
                vtDirfGlo(vResp, vResp2) = 0
            Next vResp2
        Next vResp

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While Not dsethea.EOF

            If IsDBNull(dsethea.Fields("pjuCGCCompleto").Value) OrElse Trim(dsethea.Fields("pjuCGCCompleto").Value) = "" Then
                vRet = fGravaOccor(1)
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                GoTo ProxEmp
            End If

            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("fihNroFilial").Value) = "N" Then
                    GoTo ProxEmp
                End If
            End If

            Sql = "SELECT grrCodSubGrupo,"

            If HSIS.BDClasse = 4 Then
                Sql = Sql & " sum(Cast(finValorMonetario as double) * grrFatorMultipl / grrFatorDivisao) as VLR"
            Else
                Sql = Sql & " sum(finValorMonetario * grrFatorMultipl / grrFatorDivisao) as VLR"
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

            For vResp = 1 To 13
                For vResp2 = 1 To 7
                    vtDirf(vResp, vResp2) = 0
                Next vResp2
            Next vResp

            ' Only subgroups 201 and 203 are kept, in the row of the payment month. Codes starting
            ' with 1 or 3, and other columns, are ignored, and no dependant amount is set in this
            ' phase.
            Do While Not dsetdet.EOF

                vVal = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                vResp = Month(dsethea.Fields("fihDataPagto").Value)

                vResp2 = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                vResp3 = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)

                If vResp3 = 2 Then

                    If vResp2 = 1 Then

                        vtDirf(vResp, vResp2) = vVal

                    ElseIf vResp2 = 3 Then

                        vtDirf(vResp, vResp2) = vVal

                    End If

                End If

                dsetdet.MoveNext()

            Loop

            'GRAVA TRABALHADOR !!!
            vRet = fGrvDirfCol(0, 2)
            If vRet = -1 Then
                CR_sResetProgresso()
                GoTo ErrorLoad
            End If


ProxEmp:

            vMes = vMes + 1

            vMsg1 = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 2/5", vMes * vPc)

            dsethea.MoveNext()

        Loop

        'GRAVA TOTAL DA EMPRESA !!!
        vRet = fGrvDirfCol(1, 2)
        If vRet = -1 Then
            CR_sResetProgresso()
            GoTo ErrorLoad
        End If

' External beneficiaries come from BENEF_EXT_HEADER for the reference year typed on tab 0, with
' natural persons (behTipoPessoa 1) in this phase. They have no external registration, so
' matrExtAnt reuses the beneficiary code.
ProcBenefExtFis:

        Sql = " FROM BENEF_EXT_HEADER"

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For vResp = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If vResp = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(vResp) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(vResp) & "'"
                End If
            Next
            Sql = Sql & ")"
        End If

        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))

        Sql = Sql & " AND behTipoPessoa = 1"

        vNumTrab = 0

        sSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(sSql)

        If Not dsethea.EOF Then
            vNumTrab = 0 & dsethea.Fields("c").Value
        End If

        If vNumTrab = 0 Then
            GoTo ProcBenefExtJur
        End If

        vPc = 100 / vNumTrab

        vMes = 0

        sSql = "SELECT * "
        sSql = sSql & Sql
        sSql = sSql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCPF,"
        sSql = sSql & " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(sSql)

        vMsg1 = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then 'filial
            filialAtu = dsethea.Fields("behNroFilial").Value
        Else
            filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
        End If

        filialAnt = filialAtu

        codRetAnt = dsethea.Fields("behCodRetencao").Value

        codPesAnt = dsethea.Fields("behCodBenefExt").Value

        nomeAnt = dsethea.Fields("behNomeBenef").Value

        matrExtAnt = codPesAnt

        If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
            identifAnt = ""
        Else
            identifAnt = dsethea.Fields("behCPF").Value
        End If

        identifAtu = identifAnt

        For vResp = 1 To 14
            For vResp2 = 1 To 7
                vtDirfGlo(vResp, vResp2) = 0
            Next vResp2
        Next vResp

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

            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                vRet = fGravaOccor(2)
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                GoTo ProxEmpExt1
            End If

            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo ProxEmpExt1
                End If
            End If

            ' The detail sums are grouped by reference month as well as subgroup, so each
            ' beneficiary's rows arrive month by month, in month order.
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

            For vResp = 1 To 13
                For vResp2 = 1 To 7
                    vtDirf(vResp, vResp2) = 0
                Next vResp2
            Next vResp

            vrDedDep = 0

            vNumAtu = 0

            RendSal = 0
            RendFer = 0
            RendPL = 0

            ' iMesBE holds the month being accumulated. When a row of a new month arrives,
            ' fGrvDirfExt writes the finished month before switching. With rows for months 1, 1
            ' and 2, a write happens on reaching month 2 and another after the loop. With no
            ' detail rows iMesBE is 0 and only the final write runs.
            If Not dsetdet.EOF Then
                iMesBE = dsetdet.Fields("bedMesRef").Value
            Else
                iMesBE = 0
            End If

            Do While Not dsetdet.EOF

                If iMesBE <> dsetdet.Fields("bedMesRef").Value Then

                    vRet = fGrvDirfExt(0, 1)
                    If vRet = -1 Then
                        CR_sResetProgresso()
                        GoTo ErrorLoad
                    End If

                    iMesBE = dsetdet.Fields("bedMesRef").Value

                End If

                ' The dependant deduction restarts with each month, so a month without subgroup
                ' 101 gets 0 instead of the previous month's value.
                If dsetdet.Fields("bedMesRef").Value <> vNumAtu Then
                    vrDedDep = 0
                End If

                ' Here the row index is the reference month stored on the detail row, not the
                ' month of a payment date.
                vResp = dsetdet.Fields("bedMesRef").Value

                vNumAtu = vResp

                vVal = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                If dsetdet.Fields("grrCodSubGrupo").Value = 101 Then
                    vrDedDep = vVal

                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 104 Then
                    RendSal = If(vVal > 0, vVal, 0)

                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 105 Then
                    RendFer = If(vVal > 0, vVal, 0)

                ElseIf dsetdet.Fields("grrCodSubGrupo").Value = 106 Then
                    RendPL = If(vVal > 0, vVal, 0)

                Else

                    vResp2 = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)

                    vResp3 = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)

                    If vResp3 = 2 Then
                        vtDirf(vResp, vResp2) = vVal

                    ElseIf vResp3 = 3 Then
                        vtDirf(13, vResp2) = vVal

                    End If
                End If

                ' Rows arrive in subgroup order, so a month's 101 amount is known before its 2xx
                ' rows. Repeating the copy after every row puts the deduction into column 4 as
                ' soon as column 1 of the month, or of row 13, becomes positive.
                If vNumAtu <> 0 Then

                    vResp = vNumAtu

                    If vtDirf(vResp, 1) > 0 Then
                        vtDirf(vResp, 4) = vrDedDep
                    End If

                    If vtDirf(13, 1) > 0 Then
                        vtDirf(13, 4) = vrDedDep
                    End If

                End If

                dsetdet.MoveNext()
            Loop


            vRet = fGrvDirfExt(0, 1)
            If vRet = -1 Then
                CR_sResetProgresso()
                GoTo ErrorLoad
            End If

ProxEmpExt1:

            vMes = vMes + 1

            vMsg1 = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 3/5", vMes * vPc)

            dsethea.MoveNext()

            ' DoEvents6 keeps the form responsive between beneficiaries.
            VB6Methods.DoEvents6()

        Loop

        'GRAVA TOTAL DA EMPRESA !!!
        vRet = fGrvDirfExt(1, 1)
        If vRet = -1 Then
            CR_sResetProgresso()
            GoTo ErrorLoad
        End If

' Legal external beneficiaries (behTipoPessoa 2) are read the same way, sorted on behCGC and
' identified by it.
ProcBenefExtJur:

        Sql = " FROM BENEF_EXT_HEADER"

        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & " WHERE behCodEmpresa = '" & sCodEmp & "'"
        Else
            For vResp = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If vResp = 1 Then
                    Sql = Sql & " WHERE (behCodEmpresa = '" & tbEmpUnif(vResp) & "'"
                Else
                    Sql = Sql & " OR behCodEmpresa = '" & tbEmpUnif(vResp) & "'"
                End If
            Next
            Sql = Sql & ")"
        End If

        Sql = Sql & " AND behAnoRef = " & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))

        Sql = Sql & " AND behTipoPessoa = 2"

        vNumTrab = 0

        sSql = "SELECT Count(*) AS C" & Sql

        dsethea = HSIS.BDConexao.Execute(sSql)

        If Not dsethea.EOF Then
            vNumTrab = 0 & dsethea.Fields("c").Value
        End If

        If vNumTrab = 0 Then
            GoTo FimBenefExt
        End If

        vPc = 100 / vNumTrab

        vMes = 0

        sSql = "SELECT * "
        sSql = sSql & Sql
        sSql = sSql & " ORDER BY behCodEmpresa, behNroFilial, behCodRetencao, behCGC,"
        sSql = sSql & " behCodBenefExt ASC"

        dsethea = HSIS.BDConexao.Execute(sSql)

        vMsg1 = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        If opRegRec(0).Value Then 'filial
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

        For vResp = 1 To 14
            For vResp2 = 1 To 7
                vtDirfGlo(vResp, vResp2) = 0
            Next vResp2
        Next vResp

        mesAntSal = 0
        mesAntFer = 0
        mesAntPL = 0
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        mes13SalDD = 0

        Do While Not dsethea.EOF

            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                vRet = fGravaOccor(2)
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                GoTo ProxEmpExt2
            End If

            If opSitEst(3).Value Then
                If vtSitEst(dsethea.Fields("behNroFilial").Value) = "N" Then
                    GoTo ProxEmpExt2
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

            For vResp = 1 To 13
                For vResp2 = 1 To 7
                    vtDirf(vResp, vResp2) = 0
                Next vResp2
            Next vResp

            ' As with legal persons, only columns 1 and 3 of 2xx subgroups are kept. Here, though,
            ' the row is the detail's reference month, and a single write follows for each
            ' beneficiary.
            Do While Not dsetdet.EOF

                vVal = oLib.CR_fFormataValor(0 & dsetdet.Fields("VLR").Value)

                vResp = dsetdet.Fields("bedMesRef").Value

                vResp2 = Strings.Right(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 2)
                vResp3 = Strings.Left(VB6Methods.Format6(dsetdet.Fields("grrCodSubGrupo").Value, "000", 0, 0), 1)

                If vResp3 = 2 Then

                    If vResp2 = 1 Then

                        vtDirf(vResp, vResp2) = vVal

                    ElseIf vResp2 = 3 Then

                        vtDirf(vResp, vResp2) = vVal

                    End If

                End If

                dsetdet.MoveNext()

                VB6Methods.DoEvents6()

            Loop

            'GRAVA BENEF EXT !!!
            vRet = fGrvDirfExt(0, 2)
            If vRet = -1 Then
                CR_sResetProgresso()
                GoTo ErrorLoad
            End If


ProxEmpExt2:

            vMes = vMes + 1

            vMsg1 = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & sCodEmp, "Fase 4/5", vMes * vPc)

            dsethea.MoveNext()

        Loop

        'GRAVA TOTAL DA EMPRESA !!!
        vRet = fGrvDirfExt(1, 2)
        If vRet = -1 Then
            CR_sResetProgresso()
            GoTo ErrorLoad
        End If

FimBenefExt:

        '************************************************************************************************************
        'Continua programa após processamento da empresa
        '************************************************************************************************************
        If Not dsethea Is Nothing Then
            ' Both recordsets are released before the second stage, which reads through oDrf
            ' instead.
            dsethea = Nothing
        End If

        If Not dsetdet Is Nothing Then
            dsetdet = Nothing
        End If

        sTpEmpresa = oModObj.CR_fGetTipoEmpresa(sCodEmp)

        ' fPesqCgcCompl signals failure with the text "-1" rather than a number, hence the string
        ' comparison.
        cgcResp = fPesqCgcCompl(filial_resp)
        If Trim(cgcResp) = "-1" Then GoTo ErrorLoad

        ' In single mode the record, cancel and sequence counters restart for this company's file.
        ' In global mode they continue from the previous company.
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            vrRegDisq = 0
            vMsg2 = 0
            vrNrSeq = 0
        End If


        For vResp = 1 To 13
            For vResp2 = 1 To 7
                vtDirf(vResp, vResp2) = 0
            Next vResp2
        Next vResp

        vr_Tp2_Tot = 0 'VAP/13 Salário ou VAP/Férias

        vNumTrab = 0

        ' Each pass, in global mode too, reads only the work records of the company being processed.
        oDrf.CodEmpresa = sCodEmp

        oDrf.TotalSet = True

        ' CalcNroRegs counts the work records. With none, a message is shown and the company goes
        ' straight to EndEmpr, so no branch records are written for it.
        vNumTrab = oDrf.CalcNroRegs()
        If vNumTrab = 0 Then
            vMsg1 = oErr.CR_Msg(289, 16, msgCrit)
            GoTo EndEmpr
        End If

        vPc = 100 / vNumTrab

        vMes = 0

        ' MontaSet opens the records. The branch and retention-code break tests below assume that
        ' records sharing a branch and a code come one after another.
        oDrf.MontaSet()

        vMsg1 = CR_fSetProgresso("Geração DIRF...", 2, "Inicializando...Empresa " & oDrf.CodEmpresa, "", 0)

        vPrim = 0

        ' Records are read until oDrf.Retorno is non-zero. The first record opens the first
        ' branch: its CGC and branch data are loaded, and fGeraReg1 writes a header before the
        ' first detail at Passou.
        Do While oDrf.Retorno = 0

            If vPrim = 0 Then
                vPrim = 1
                filial_ant = oDrf.NroFilial
                cdret_ant = oDrf.CodRetencao
                cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                If Trim(cgcDecl) = "-1" Then GoTo ErrorLoad
                filialCGCCompleto = cgcDecl
                vRet = fPesqFil(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                vRet = fGeraReg1()
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                GoTo Passou
            End If

            ' A branch change closes the previous branch with fGeraReg3. With the second
            ' processing type each branch gets its own file: a trailer is written, the sequence
            ' restarts, and TrataErro opens the next file before returning to TrataArq1.
            If oDrf.NroFilial <> filial_ant Then

                vRet = fGeraReg3()
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If

                If opTpProc(1).Value Then

                    vRet = fGeraReg9()
                    If vRet = -1 Then
                        CR_sResetProgresso()
                        GoTo ErrorLoad
                    End If

                    vrNrSeq = 0

                    stkProcess.Push(1)
                    GoTo TrataErro

TrataArq1:

                    ' vMsg2 is -1 when the user cancelled the diskette swap. No new file is open
                    ' then, so the run leaves without writing a trailer.
                    If vMsg2 = -1 Then GoTo SaiFiliais

                End If

' InicioQueb opens the new branch the same way the first record did: it sets the previous values,
' loads the CGC and branch data, and writes a header.
InicioQueb:

                filial_ant = oDrf.NroFilial
                cdret_ant = oDrf.CodRetencao
                cgcDecl = fPesqCgcCompl(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                If Trim(cgcDecl) = "-1" Then GoTo ErrorLoad
                filialCGCCompleto = cgcDecl
                vRet = fPesqFil(VB6SpecialMethods.ByVal6(oDrf.NroFilial))
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                vRet = fGeraReg1()
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                GoTo Passou
            End If

            ' A retention-code change within the same branch closes that code's totals with
            ' fGeraReg3 but writes no new header.
            If oDrf.CodRetencao <> cdret_ant Then
                vRet = fGeraReg3()
                If vRet = -1 Then
                    CR_sResetProgresso()
                    GoTo ErrorLoad
                End If
                cdret_ant = oDrf.CodRetencao
            End If

Passou:
            ' Every work record produces one detail record through fGeraReg2.
            vRet = fGeraReg2()
            If vRet = -1 Then
                CR_sResetProgresso()
                GoTo ErrorLoad
            End If

            ' For any destination other than 0, once vrRegDisq passes 1900 the current file gets a
            ' trailer and writing continues in a new file opened by TrataErro, which zeroes
            ' vrRegDisq.
            If Not opMgDest(0).Value Then

                If vrRegDisq > 1900 Then
                    vRet = fGeraReg9()
                    If vRet = -1 Then
                        CR_sResetProgresso()
                        GoTo ErrorLoad
                    End If
                    stkProcess.Push(2)
                    GoTo TrataErro
TrataArq2:
                    If vMsg2 = -1 Then GoTo SaiFiliais
                End If

            End If


            vMes = vMes + 1

            vMsg1 = CR_fSetProgresso("Geração DIRF...", 1, "Processando...Empresa " & oDrf.CodEmpresa, "Fase 5/5", vMes * vPc)

            oDrf.LeProximo()

        Loop

        'GRAVA TOTAL DOS DESCONTOS DA ÚLTIMA FILIAL !!!

        vRet = fGeraReg3()
        If vRet = -1 Then
            CR_sResetProgresso()
            GoTo ErrorLoad
        End If

EndEmpr:

        '************************************************************************************************************
        'Continua programa após processamento da empresa
        '************************************************************************************************************

        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            ' In global mode control goes back for the next company code. FimEmpr is reached only
            ' once the list is used up, so a single trailer closes the shared file.
            GoTo ProcEmpGlobal2
        End If


FimEmpr:

        vRet = fGeraReg9() 'TRAILLER

        If vRet = -1 Then
            CR_sResetProgresso()
            GoTo ErrorLoad
        End If

        '**********************************************************************************

SaiFiliais:

        ' SaiFiliais is reached after the trailer and also when a diskette swap is cancelled.
        CR_sResetProgresso()

        Me.Refresh()

        CR_s77SetRPreviewDim(Report1, "DIRF")

        ' The occurrence report prints only when lgOcorr is 1. Global runs print every company,
        ' while single runs filter on sCodEmp. Single quotes in the company name are doubled so
        ' the formula string stays well formed.
        If lgOcorr = 1 Then

            Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)

            If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
                Report1.SelectionFormula = ""
            Else
                Report1.SelectionFormula = "{DIRF_OCORR.dfoCodEmpresa} = '" & sCodEmp & "'"
            End If

            Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 1)

            Report1.ReportFileName = CR_f76MontaNomeExterno("rrocdf", False, 0)
            If Not Report1.Action(1) Then
                vMsg1 = oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)
            End If

        End If

' ErrorLoad is the common exit for both success and failure: it resets the progress bar, closes
' the file when vArq is -1, and restores the mouse pointer.
ErrorLoad:

        CR_sResetProgresso()

        Me.Refresh()

        If vArq = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

        Exit Sub

ErroGera:

        ' With CancelError set, cancelling the save dialog raises error 32755. That case just
        ' restores the pointer and leaves, since no file is open at that point.
        If Err.Number = 32755 Then
            Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        ' Errors 71 and 76 get the drive and path messages. After a file switch (vGrupo above 1)
        ' they end the run through ErrorLoad. On the first file, the file is closed if open and
        ' Resume Inicio shows the save dialog again so another path can be chosen.
        If vGrupo > 1 Then
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo ErrorLoad
            ElseIf Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                GoTo ErrorLoad
            End If
        Else
            If Err.Number = 71 Then
                VB6Methods.MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical, "Geração DIRF")
                If vArq = -1 Then VB6FileMethods.FileClose6(ArqMagto)
                Resume Inicio
            ElseIf Err.Number = 76 Then
                VB6Methods.MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical, "Geração DIRF")
                If vArq = -1 Then VB6FileMethods.FileClose6(ArqMagto)
                Resume Inicio
            End If
        End If

        ' Any other error goes to CR_TrataErros. A reply of 4 retries the failing statement, 5
        ' continues after it, and anything else ends the run through ErrorLoad.
        vMsg1 = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF")

        Select Case vMsg1

            Case 4 : Resume
            Case 5 : Resume Next

        End Select

        Resume ErrorLoad

        Resume

        '-----------------------------------------------------------------

        'Tratamento de arquivos divididos
TrataErro:

        ' TrataErro closes the current file and opens the next one. It acts as a subroutine and
        ' returns through the marker on stkProcess.
        If vArq = -1 Then
            VB6FileMethods.FileClose6(ArqMagto)
        End If

        vArq = 0

        ' For destination 2 the user is asked to insert another diskette. Cancel (2) sets vMsg2 to
        ' -1 and skips opening a file, and both callers test for this.
        If opMgDest(2).Value Then

            vMsg1 = VB6Methods.MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
            If vMsg1 = 2 Then
                vMsg2 = -1
                GoTo Passadisk
            Else
                vMsg2 = 0
            End If
        Else
            vMsg2 = 0
        End If

        vGrupo = vGrupo + 1

        ' The last three characters of the path are replaced by the new file number, so "DIRF.001"
        ' becomes "DIRF.002" when vGrupo reaches 2. Otherwise the same path is opened again, on
        ' the diskette just inserted for destination 2.
        If opMgDest(1).Value Or opTpProc(1).Value Then
            sPath = Mid(sPath, 1, VB6Methods.Len6(sPath) - 3)
            sPath = sPath & VB6Methods.Format6(vGrupo, "000", 0, 0)
        End If

        ArqMagto = VB6FileMethods.FreeFile6(0)

        VB6FileMethods.FileOpen6(ArqMagto, sPath, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 730)
        vArq = -1

        ' The record counter restarts for the new file, so the 1900 limit applies to each file
        ' separately.
        vrRegDisq = 0

Passadisk:

        ' Popping with no marker would fail, so an empty stack raises error 3 instead, which is
        ' handled in ErroGera.
        If stkProcess.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case stkProcess.Pop

            Case 1 : GoTo TrataArq1
            Case 2 : GoTo TrataArq2

        End Select

    End Sub

End Class
