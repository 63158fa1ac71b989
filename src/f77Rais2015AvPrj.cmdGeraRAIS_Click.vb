' Validates the RAIS form, asks for an output path, and then, for the logged company or for each
' company in the user's access list, fills the RAIS_TRAB and RAIS tables and writes the file in
' four phases. Phase 1 stages employees from MATRICULA_EXTERNA. Phase 2 adds people found through
' HIST_MOVIMENTACAO movements. Phase 3 builds one RAIS row per distinct bond, plus negative rows
' for flagged branches that have no worker, and phase 4 reads RAIS back through fGeraReg0,
' fGeraReg1, fGeraReg2 and fGeraReg9. Control runs through GoTo labels, and form-level state such
' as dtInicio, DtFinal, vtVinc and vtRaisGlo is read here but assigned elsewhere.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.Vb6.Compatibility
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6VariantMethods
Imports VBLibrary.VB6ArrayMethods
Imports CRLib80

Imports VBLibrary.Compatibility.Constructs
Partial Friend Class f77Rais2015AvPrj
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' The whole job runs inside this one Sub. ProxEmp starts each company, ProxRegra and ProVinc
    ''' close the rows of phases 1 and 2, and ProxVinc and ProxTbs step through bonds and rows in
    ''' phase 3. TrailRais either loops back to ProxEmp or falls into Final. FimExecucao is the
    ''' single exit that resets progress, closes the file and restores the pointer. Final1, Final2
    ''' and RetFinal1 form an out-of-line block, jumped to from inside the phase 4 loop, that closes
    ''' the current output file and opens the next one.
    ''' </summary>
    Private Sub cmdGeraRAIS_Click() Handles cmdGeraRAIS.Click

        Dim iResp As Short
        Dim iRetFunc As Short
        Dim iInd As Short
        Dim iInd2 As Short
        Dim iQtdTpPess As Short

        Dim sAux As String
        Dim sNomeArq As String
        Dim iFlgIni As Short
        Dim vlrSalario As Double
        Dim sNumCart As String
        Dim sSql As String

        ' ArqSeq is -1 exactly while ArqMagto is open. L24, Final1 and FimExecucao close the file
        ' only when it holds -1, so it must be set right after every successful open.
        Dim ArqSeq As Short
        Dim iUltTipo As Short
        ' Sequence number of the output file being written, starting at 1 for the first file. L73
        ' uses it to decide whether a drive error lets the user choose the path again (first file)
        ' or ends the run (later files).
        Dim iNroSeqArq As Short
        Dim CountConta As Integer
        ' Progress percentage added per row, computed as 100 divided by the phase's row count. For
        ' 250 rows it is 0.4, so row 100 reports 40.
        Dim fatorProgresso As Single
        Dim lContReg As Integer

        Dim sFrom As String
        Dim flg As Boolean
        Dim sCPF As String
        Dim sParGlobal As String

        ' Index of the distinct bond being emitted for the current RAIS_TRAB row, running from 1
        ' to iNroVincDif.
        Dim iVinc As Short
        Dim iMesVinc As Short
        Dim vDtRef As Object

        Dim lgAchou As Boolean
        Dim sLotacao As String
        Dim sLotacao2 As String
        Dim vDtLotacao As Object
        Dim sParFil As String

        Dim iMesFim As Short
        Dim iMesIni As Short
        Dim dtIniVinc As Object

        Dim lgAfast As Boolean
        Dim iMaxDias As Short
        Dim iIndMax As Short
        Dim dblValor As Double
        Dim sSind1 As String
        Dim dblValor2 As Double
        Dim sSind2 As String

        Dim fsNome As New VBLibrary.VB6FixedString(52)
        Dim sNomeSemAcento As String
        Dim rsResc As ADODB.Recordset
        Dim dtRescisao As Object
        Dim vDtFimAviso As Object
        ' Lower bound for the dismissal date in the phase 1 query: either six months before
        ' dtInicio or dtInicio itself, depending on the year and on opProjAvP.
        Dim vDtCorte As Object

        Dim sCodEmpAnt As String
        Dim iNroFilAnt As Short

        ' Every runtime error is routed to L73, including the one raised when the save dialog is
        ' cancelled.
        On Error GoTo L73

        ' The reference year must lie between a minimum and 9999. The installation with CustomID
        ' CST0090 accepts 2011, and all others start at 2012. Val returns 0 for non-numeric text,
        ' so such input fails the lower bound.
        If CR77LibLogin.HSIS.CustomID = "CST0090" Then
            If Val(txeAnoRef.Text) < 2011 Or Val(txeAnoRef.Text) > 9999 Then
                iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 0
                txeAnoRef.SetFocus()
                Exit Sub
            End If
        Else
            If Val(txeAnoRef.Text) < 2012 Or Val(txeAnoRef.Text) > 9999 Then
                iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 0
                txeAnoRef.SetFocus()
                Exit Sub

            End If
        End If

        ' A rectifying file, chosen with opRaisRetif(1), needs a valid rectification date.
        If opRaisRetif(1).Value Then
            If Not IsDate6(txeDtRetif.Text) Then
                iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 0
                txeDtRetif.SetFocus()
                Exit Sub
            End If
        End If

        ' One of the two PAT options is required. In phase 3, opPartPAT(0) counts every bond per
        ' branch and inscription, while opPartPAT(1) counts only people whose user field from
        ' global parameter 8 holds S.
        If Not opPartPAT(0).Value And Not opPartPAT(1).Value Then
            MsgBox6("Selecione a forma de participação dos colaboradores no PAT!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Crítica")
            SSTab1.Tab = 0
            Exit Sub
        End If

        ' txVal must be numeric and non-zero, and five times its value becomes Lim5SM, the
        ' threshold that phase 3 compares each bond's salary against. For example, 788 gives 3940,
        ' so a salary of 3940 counts as within the limit and 3940.01 counts as above it.
        If Not IsNumeric6(txVal.Text) Or Val(txVal.Text) = 0 Then
            iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 0
            txVal.SetFocus()
            Exit Sub
        End If

        Lim5SM = CDbl(txVal.Text) * 5


        ' A named group (opGrupo(1)) needs a denomination, and on failure focus goes to cmdPLst(4)
        ' rather than to the text box. opGrupo(0) sets vrCodGrupo to 8.
        If opGrupo(1).Value Then
            If Trim(txDenomGrupo.Text) = "" Then
                iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 0
                cmdPLst(4).SetFocus()
                Exit Sub
            End If
        End If

        If opGrupo(0).Value Then
            vrCodGrupo = 8
        End If

        iQtdTpPess = 0

        ' Each selected person-type entry contributes the text before its first hyphen, stored
        ' 1-based in vtTpPess; an entry "F-Employees" yields "F". These codes feed the
        ' pesTipoPessoa filters of phases 1 and 2.
        For iInd = 0 To lstTpPes.ListCount - 1
            If lstTpPes.Selected(iInd) Then
                sAux = lstTpPes.List(iInd)
                iInd2 = InStr(sAux, "-")
                sAux = VB.Left(sAux, iInd2 - 1)
                iQtdTpPess = iQtdTpPess + 1
                vtTpPess(iQtdTpPess) = sAux
            End If
        Next

        ' At least one person type is required. This also guarantees that the parenthesis opened
        ' by the pesTipoPessoa filter in phases 1 and 2 gets closed.
        If iQtdTpPess = 0 Then
            iResp = CR77Lib.oErr.CR_Msg(264, 64, "Crítica")
            SSTab1.Tab = 1
            Exit Sub
        End If

        If Not IsDate6(Trim(txeDtGeracao.Text)) Then
            iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 1
            txeDtGeracao.SetFocus()
            Exit Sub
        End If

        ' The responsible party's inscription must be typed for the chosen kind: CNPJ in txeCGC,
        ' CEI in txeCEI or CPF in txeCPF.
        If Not opTpPess(0).Value And Not opTpPess(1).Value And Not opTpPess(2).Value Then
            MsgBox6("Selecione o tipo de inscrição do responsável!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Crítica")
            SSTab1.Tab = 2
            Exit Sub
        End If

        If opTpPess(0).Value Then
            If CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
                iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txeCGC.SetFocus()
                Exit Sub
            End If
        ElseIf opTpPess(1).Value Then
            If CRBiblioteca.GetTextBoxValue(txeCEI) = "" Then
                iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txeCEI.SetFocus()
                Exit Sub
            End If
        Else
            If CRBiblioteca.GetTextBoxValue(txeCPF) = "" Then
                iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txeCPF.SetFocus()
                Exit Sub
            Else
                ' A CPF that is not 11 digits long, or whose check digits fail CR_fCalcDgCPF, is
                ' not rejected outright. The user is asked to confirm, and only an answer other
                ' than Yes sends focus back to the box.
                sCPF = CRBiblioteca.GetTextBoxValue(txeCPF)
                If Len6(sCPF) = 11 Then
                    If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
                        If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
                            SSTab1.Tab = 2
                            txeCPF.SetFocus()
                            Exit Sub
                        End If
                    End If
                Else
                    If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
                        SSTab1.Tab = 2
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            End If
        End If

        If Trim(txNomeResp.Text) = "" Then
            iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txNomeResp.SetFocus()
            Exit Sub
        End If

        If Trim(txEndRua.Text) = "" Then
            iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txEndRua.SetFocus()
            Exit Sub
        End If

        ' The state is optional. When given, it is upper-cased in the box and must have a
        ' description in the ESTADO table; an empty description rejects it.
        If Trim(txEndEstado.Text) <> "" Then

            txEndEstado.Text = VB.UCase(txEndEstado.Text)
            If CR77Lib.oModObj.CR_fGetDescrCarac("ESTADO", (txEndEstado.Text)) = "" Then
                iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
                SSTab1.Tab = 2
                txEndEstado.SetFocus()
                Exit Sub
            End If
        End If

        ' The phone must be written as area code, hyphen, number, with both parts numeric. For
        ' example, "11-55551234" gives DDDTelefone "11" and NroTelefone "55551234". A missing
        ' hyphen fails with message 374 before Mid is reached.
        iInd = InStr(txTelefone.Text, "-")
        If iInd = 0 Then
            iResp = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
            SSTab1.Tab = 2
            txTelefone.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(Mid(txTelefone.Text, 1, iInd - 1)) Then
            iResp = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
            SSTab1.Tab = 2
            txTelefone.SetFocus()
            Exit Sub
        End If

        If Not IsNumeric6(Mid(txTelefone.Text, iInd + 1, Len6(txTelefone.Text))) Then
            iResp = CR77Lib.oErr.CR_Msg(374, 64, "Crítica")
            SSTab1.Tab = 2
            txTelefone.SetFocus()
            Exit Sub
        End If

        ' Mid with the full text length as its count simply takes everything after the hyphen.
        DDDTelefone = Mid(txTelefone.Text, 1, iInd - 1)
        NroTelefone = Mid(txTelefone.Text, iInd + 1, Len6(txTelefone.Text))

        If CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega) = "" Then
            iResp = CR77Lib.oErr.CR_Msg(24, 64, "Crítica")
            SSTab1.Tab = 2
            txeCpfRespEntrega.SetFocus()
            Exit Sub

        Else
            ' The CPF of the person delivering the file follows the same rule as above: a wrong
            ' length or bad check digits need a Yes to continue.
            sCPF = CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega)
            If Len6(sCPF) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(sCPF) Then
                    If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
                        SSTab1.Tab = 2
                        txeCpfRespEntrega.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If CR77Lib.oErr.CR_Msg(276, 292, "Confirmação de Parâmetros") <> MsgBoxResult.Yes Then
                    SSTab1.Tab = 2
                    txeCpfRespEntrega.SetFocus()
                    Exit Sub
                End If
            End If
        End If

        ' The birth date is checked on FormattedText, the masked form of the box.
        If Not IsDate6(txeDtNascResp.FormattedText) Then
            iResp = CR77Lib.oErr.CR_Msg(22, 64, "Crítica")
            SSTab1.Tab = 2
            txeDtNascResp.SetFocus()
            Exit Sub
        End If

        ' For 2015 only, one of the opProjAvP options must be chosen. That choice decides vDtCorte
        ' and whether the notice-period check in phase 1 runs. Unlike the other checks, this one
        ' does not switch tabs.
        If CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 Then
            If Not opProjAvP(0).Value And Not opProjAvP(1).Value Then
                MsgBox6("Selecione a forma de processamento das rescisões com aviso prévio indenizado de 2014 com relação à projeção do aviso!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Crítica")
                Exit Sub
            End If
        End If

        ' In global mode sListaEmp gets a trailing comma, so the parser at ProxEmp finds a
        ' terminator after the last code: "001,002" becomes "001,002,".
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            sListaEmp = CR77Lib.oSegMgr.CR_GetStrRestricao("", 0, CRSegMgr80.crEnumTipoRestricao.rsAcesso)
            sListaEmp = sListaEmp + ","
        End If

' L24 is where a drive error on the first file brings the user back to choose the path again.
' The file that error left open is closed first.
L24:

        If ArqSeq = -1 Then FileClose6(ArqMagto)
        ArqSeq = 0
        ' CancelError is True, so cancelling raises an error that L73 turns into a quiet exit.
        ' Action 2 opens the dialog in save mode. The suggested name follows the year, for example
        ' RAIS2015.txt.
        oCmDialog.DialogTitle = "Salva arquivo RAIS como"

        oCmDialog.Filter = "RAIS" & CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
        oCmDialog.FileName = "RAIS" & CRBiblioteca.GetTextBoxValue(txeAnoRef) & ".txt"
        oCmDialog.InitDir = ""
        oCmDialog.CancelError = True
        oCmDialog.Action = 2

        ' DoEvents6 and Refresh let the form repaint after the dialog closes and before the long
        ' run starts.
        DoEvents6()
        Me.Refresh()

        sNomeArq = oCmDialog.FileName

        ' The first character of the chosen path is treated as the drive. Destinations opMgDest(0)
        ' and opMgDest(1) reject A and B, while opMgDest(2) requires one of them; both failures
        ' show message 279.
        sAux = VB.Left(sNomeArq, 1)

        If opMgDest(0).Value Or opMgDest(1).Value Then
            If sAux = "A" Or sAux = "B" Then
                iResp = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        If opMgDest(2).Value Then
            If sAux <> "A" And sAux <> "B" Then
                iResp = CR77Lib.oErr.CR_Msg(279, 64, "Crítica")
                Exit Sub
            End If
        End If

        ' An empty path can reach this test only under opMgDest(0) or opMgDest(1), since
        ' opMgDest(2) has already rejected it above.
        If sNomeArq = "" Then Exit Sub

        ' Under opMgDest(1) the name gets a three-digit volume suffix, for example
        ' RAIS2015.txt.001. Final1 later replaces these three characters with the next number.
        If opMgDest(1).Value Then
            sNomeArq = sNomeArq & ".001"
        End If

        iNroSeqArq = 1
        ' ArqMagto is form-level, and the record length 551 is passed on each open, both here and
        ' in Final1.
        ArqMagto = FreeFile6(0)
        FileOpen6(ArqMagto, sNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)

        ArqSeq = -1

        ' Pointer 11, the hourglass, stays until FimExecucao or L73 sets it back to 0.
        Me.MousePointer = 11

        ' vtVincRais starts each run with a single element 0 holding default values. Phase 3
        ' searches it from index 0 and appends a counter element for each new pair of branch and
        ' bond inscription.
        ReDim vtVincRais(0)

        ' When chkProcUnif is ticked, the queries and lookups below read tbEmpUnif, tbEmp, tbFil,
        ' tbFilUni and sCodEmpUnif, none of which this handler assigns. fMontaProcUnif runs first,
        ' and a -1 from it abandons the run.
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            iRetFunc = fMontaProcUnif()
            If iRetFunc = -1 Then
                GoTo FimExecucao
            End If
        End If

        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            'Exclui Geral
            oRaisTrab.Exclui(1)
            oRais.Exclui(1)
        End If

        ' Totals, the sequence number and the per-volume counters start once per run. In global
        ' mode they carry across companies, because the reset after phase 3 happens only when
        ' chkGlobal is unticked. IdReg0 ensures a single header record 0 per run in global mode.
        iIndEmp = 0
        iNrEmpProc = 0
        vr_Tp1_Tot = 0
        vr_Tp2_Tot = 0
        vrNrSeq = 0
        vrRegDisq = 0
        iUltTipo = 0

        IdReg0 = 0
        IdReg9 = 0

ProxEmp:

        ' Global mode walks sListaEmp, with iIndEmp sitting on the last comma used and moving one
        ' past it. With "001,002,", the first pass finds the comma at 4 and takes "001". The
        ' second starts at 5, finds 8 and takes "002". The third starts at 9, finds none and jumps
        ' to Final.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            iIndEmp = iIndEmp + 1
            iInd = InStr(iIndEmp, sListaEmp, ",")
            If iInd = 0 Then
                GoTo Final
            End If
            sCodEmp = Mid(sListaEmp, iIndEmp, iInd - iIndEmp)
            iNrEmpProc = iNrEmpProc + 1
            iIndEmp = iInd
        Else
            ' Single mode processes only the login company. TrailRais does not loop back in this
            ' mode, so ProxEmp runs once.
            iNrEmpProc = iNrEmpProc + 1
            sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        End If

        iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        ' Without global mode, the staging rows are removed per company with Exclui(0) after
        ' setting CodEmpresa. This replaces the single Exclui(1) done before the loop in global
        ' mode.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            With oRaisTrab
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
        End If

        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            With oRais
                .CodEmpresa = sCodEmp
                .Exclui(0)
            End With
        End If

        ' A -1 from fPesqPrRaisFil abandons the run. dtInicio and DtFinal, used from here on as
        ' the period bounds, are not assigned in this handler.
        iRetFunc = fPesqPrRaisFil()
        If iRetFunc = -1 Then GoTo FimExecucao

        ' Cut date for dismissals. With opProjAvP(0) in 2015, or in any later year, it is six
        ' months before dtInicio; for example, dtInicio 01/01/2015 gives 01/07/2014. Otherwise it
        ' is dtInicio itself. The earlier date lets people dismissed in that window reach the
        ' notice check below.
        If CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 Then
            If opProjAvP(0).Value = True Then
                vDtCorte = DateAdd6("m", -6, dtInicio)
            Else
                vDtCorte = dtInicio
            End If
        ElseIf CRBiblioteca.GetTextBoxValue(txeAnoRef) > 2015 Then
            vDtCorte = DateAdd6("m", -6, dtInicio)
        Else
            vDtCorte = dtInicio
        End If

        ' The same FROM/WHERE text serves both the count and the data query, so the progress
        ' factor matches the rows actually read. Codes are embedded with their single quotes
        ' doubled.
        sFrom = " FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC, PESSOA_PESS"

        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            sFrom = sFrom & " WHERE mteCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            ' Under unified processing, the company filter is an OR list in parentheses over
            ' tbEmpUnif, such as (mteCodEmpresa = '001' OR mteCodEmpresa = '002').
            For iInd = 1 To UBound6(tbEmpUnif, 1)
                If iInd = 1 Then
                    sFrom = sFrom & " WHERE (mteCodEmpresa = '" & Replace(tbEmpUnif(iInd), "'", "''") & "'"
                Else
                    sFrom = sFrom & " OR mteCodEmpresa = '" & Replace(tbEmpUnif(iInd), "'", "''") & "'"
                End If
            Next
            sFrom = sFrom & ")"
        End If

        sFrom = sFrom & " AND mteCodPessoa = pesCodPessoa"
        sFrom = sFrom & " AND pesCodPessoa = pfuCodPessoa"
        sFrom = sFrom & " AND pfuCodPessoa = pffCodPessoa"
        sFrom = sFrom & " AND pffRAISPartcipa = 1"
        ' A row is kept when its contract started by DtFinal and it has either no dismissal or one
        ' on or after vDtCorte. Only persons flagged pffRAISPartcipa = 1 take part.
        sFrom = sFrom & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(CStr(vDtCorte), CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " OR  pffDtRescisao is Null)"

        ' Person-type filter: an OR list opened at the first type and closed below. iQtdTpPess is
        ' at least 1 after validation, so the parenthesis always pairs.
        For iInd = 1 To iQtdTpPess
            If iInd = 1 Then
                sFrom = sFrom & " AND (pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
            Else
                sFrom = sFrom & " OR pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
            End If
        Next

        sFrom = sFrom & ")"

        CountConta = 0
        sSql = "SELECT Count(*) AS C" & sFrom
        dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
        CountConta = dset.Fields("c").Value

        ' With no rows, fatorProgresso and lContReg keep their earlier values, but the loop body
        ' then never runs.
        If CountConta > 0 Then
            fatorProgresso = 100 / CountConta
            lContReg = 0
        End If

        ' Rows arrive ordered by branch and then by person.
        sSql = "SELECT  mteCodEmpresa, mteNroFilial, mteCodPessoa, mteNroMatrExterno, pffDtRescisao" & sFrom
        sSql = sSql & " ORDER BY mteNroFilial, mteCodPessoa ASC"

        dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & sCodEmp, "", 0)

        Do While Not dset.EOF

            ' A dismissed worker is dropped when the projection rule applies and the notice ends
            ' on or before dtInicio; only the person's first SELECAO_RESCISAO row is read. With
            ' paid notice, the end is the dismissal date plus the notice days minus one:
            ' 10/12/2014 with 30 days ends on 08/01/2015. With dtInicio 01/01/2015, DateDiff gives
            ' -7, so the worker stays. Without paid notice, the dismissal date itself is the end.
            If Not IsDBNull(dset.Fields("pffDtRescisao").Value) Then

                ' And binds tighter than Or here, so the check runs for 2015 with opProjAvP(0), or
                ' for any year after 2015.
                If CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2015 And opProjAvP(0).Value Or CRBiblioteca.GetTextBoxValue(txeAnoRef) > 2015 Then

                    sFrom = "SELECT * FROM SELECAO_RESCISAO WHERE rscCodPessoa=" & dset.Fields("mteCodPessoa").Value
                    rsResc = CR77LibLogin.HSIS.BDConexao.Execute(sFrom)

                    If Not rsResc.EOF Then

                        If Not IsDBNull(rsResc.Fields("rscDataRescisao").Value) Then

                            If rsResc.Fields("rscAvisoIndenizado").Value = 1 Then
                                dtRescisao = "" & rsResc.Fields("rscDataRescisao").Value
                                vDtFimAviso = DateAdd6("d", rsResc.Fields("rscNroDiasAviso").Value - 1, dtRescisao)
                            Else
                                vDtFimAviso = "" & rsResc.Fields("rscDataRescisao").Value
                            End If

                            If DateDiff6("d", vDtFimAviso, dtInicio, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= 0 Then
                                GoTo ProxRegra
                            End If

                        End If

                    End If

                End If

            End If

            ' With opSitEst(1), the row's branch must be found in vtFil. A For loop that ends
            ' without Exit For leaves iInd at NroFil + 1, which signals a missing branch and
            ' abandons the run. Branches whose vtPrFil(iInd, 9) is N are skipped; vtPrFil is
            ' indexed by position in vtFil.
            If opSitEst(1).Value Then
                If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    For iInd = 1 To NroFil
                        If vtFil(iInd) = dset.Fields("mteNroFilial").Value Then
                            Exit For
                        End If
                    Next

                    If iInd > NroFil Then
                        MsgBox6("Filial Inexistente (Origem Cadastro)! Emp./Filial:" & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "RAIS")
                        GoTo FimExecucao
                    End If

                    If vtPrFil(iInd, 9) = "N" Then
                        GoTo ProxRegra
                    End If

                Else
                    ' Unified variant: the company and branch pair is looked up in tbEmp and
                    ' tbFil, and that same position indexes vtPrFil.
                    For iInd = 1 To UBound6(tbEmp, 1)
                        If dset.Fields("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields("mteNroFilial").Value = tbFil(iInd) Then
                            Exit For
                        End If
                    Next

                    If iInd > UBound6(tbEmp, 1) Then
                        MsgBox6("Filial Inexistente! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value & " (Matr." & dset.Fields("mteNroMatrExterno").Value & ")", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "RAIS")
                        GoTo FimExecucao
                    End If

                    If vtPrFil(iInd, 9) = "N" Then
                        GoTo ProxRegra
                    End If

                End If

            End If

            ' Any CE, FE, IE or TE movement after DtFinal for this person and branch sends the row
            ' to ProxRegra without staging it. Only EOF is tested, so the descending order does
            ' not matter.
            sFrom = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("mteCodPessoa").Value

            If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                sFrom = sFrom & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "' and hmvNroFilial = " & dset.Fields("mteNroFilial").Value
            Else
                sFrom = sFrom & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
                flg = False
                ' Under unified processing, the history is searched in sCodEmpUnif and in the
                ' unified branch tbFilUni mapped from the row's pair. flg stays False when no pair
                ' matches, and the run then stops.
                For iInd = 1 To UBound6(tbEmp, 1)
                    If dset.Fields("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields("mteNroFilial").Value = tbFil(iInd) Then
                        sFrom = sFrom & " AND hmvNroFilial = " & CStr(tbFilUni(iInd))
                        flg = True
                    End If
                Next

                If flg = False Then
                    MsgBox6("Empresa/Filial(H1) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
                    GoTo FimExecucao
                End If

            End If

            sFrom = sFrom & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
            sFrom = sFrom & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
            sFrom = sFrom & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
            sFrom = sFrom & " ORDER BY hmvDataMovimentacao DESC"
            dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sFrom)

            If Not dsetvt.EOF Then GoTo ProxRegra

            ' Phase 1 stages the person in RAIS_TRAB with Origem C under sCodEmp; in unified mode
            ' the branch stored is the unified one. A non-zero Retorno after Salva abandons the
            ' run.
            With oRaisTrab

                .CodEmpresa = sCodEmp

                If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    .NroFilial = dset.Fields("mteNroFilial").Value
                Else
                    flg = False
                    For iInd = 1 To UBound6(tbEmp, 1)
                        If dset.Fields("MteCodEmpresa").Value = tbEmp(iInd) And dset.Fields("mteNroFilial").Value = tbFil(iInd) Then
                            .NroFilial = tbFilUni(iInd)
                            flg = True
                        End If
                    Next

                    If flg = False Then
                        MsgBox6("Empresa/Filial(H2) sem parâmetro unificador! " & dset.Fields("MteCodEmpresa").Value & "-" & dset.Fields("mteNroFilial").Value, MsgBoxStyle.Critical, "RAIS")
                        GoTo FimExecucao
                    End If
                End If

                .CodPessoa = dset.Fields("mteCodPessoa").Value
                .Origem = "C"
                .Salva()

                If .Retorno <> 0 Then GoTo FimExecucao

            End With

' Skipped and staged rows alike advance the progress bar, which reports phase 1 of 4.
ProxRegra:

            lContReg = lContReg + 1
            iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", _
                                       1, _
                                       "Processando...Empresa " & sCodEmp, _
                                       "Fase 1/4", _
                                        CShort(lContReg * fatorProgresso))
            dset.MoveNext()
            DoEvents6()

        Loop

        ' Phase 2 gathers people from movement history: entries (CE, FE, IE, TE) on or before
        ' DtFinal, or exits (CS, FS, IS, TS) on or after dtInicio. Unlike phase 1, the dismissal
        ' bound here is dtInicio rather than vDtCorte. A person with several matching movements
        ' appears once per movement.
        sFrom = " FROM HIST_MOVIMENTACAO, PESSOA_FUNC, PESSOA_FIS_FUNC,"
        sFrom = sFrom & " PESSOA_PESS"

        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            sFrom = sFrom & " WHERE hmvCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            sFrom = sFrom & " WHERE hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
        End If

        sFrom = sFrom & " AND hmvCodPessoa = pesCodPessoa"
        sFrom = sFrom & " AND pesCodPessoa = pfuCodPessoa"
        sFrom = sFrom & " AND pfuCodPessoa = pffCodPessoa"
        sFrom = sFrom & " AND pffRAISPartcipa = 1"
        sFrom = sFrom & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)

        sFrom = sFrom & " AND (pffDtRescisao >= " & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " OR  pffDtRescisao is Null)"

        sFrom = sFrom & " AND ((hmvDataMovimentacao <= " & CR77Lib.oLib.CR_FormatData(CStr(DtFinal), CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
        sFrom = sFrom & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE'))"

        sFrom = sFrom & " OR (hmvDataMovimentacao >=" & CR77Lib.oLib.CR_FormatData(CStr(dtInicio), CR77LibLogin.HSIS.BDClasse)
        sFrom = sFrom & " AND (hmvTipoMovimentacao ='CS' OR hmvTipoMovimentacao ='FS'"
        sFrom = sFrom & " Or hmvTipoMovimentacao ='IS' OR hmvTipoMovimentacao ='TS')))"

        For iInd = 1 To iQtdTpPess
            If iInd = 1 Then
                sFrom = sFrom & " AND (pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
            Else
                sFrom = sFrom & " OR pesTipoPessoa = '" & Replace(vtTpPess(iInd), "'", "''") & "'"
            End If
        Next

        sFrom = sFrom & ")"

        CountConta = 0
        sSql = "SELECT Count(*) AS C" & sFrom
        dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
        CountConta = dset.Fields("c").Value

        If CountConta > 0 Then
            fatorProgresso = 100 / CountConta
            lContReg = 0
        End If

        sSql = "SELECT  hmvNroFilial, hmvCodPessoa, hmvDataMovimentacao, pesMatrExterna" & sFrom
        sSql = sSql & " ORDER BY hmvNroFilial, hmvCodPessoa ASC"

        dset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", _
                           2, _
                           "Inicializando...Empresa " & sCodEmp, _
                           "", _
                           0)

        Do While Not dset.EOF

            ' Under opSitEst(1), the branch is checked in vtFil even when unified processing is
            ' on. A missing branch abandons the run, and a branch flagged N skips the row.
            If opSitEst(1).Value Then

                For iInd = 1 To NroFil
                    If vtFil(iInd) = dset.Fields("hmvNroFilial").Value Then
                        Exit For
                    End If
                Next

                If iInd > NroFil Then
                    MsgBox6("Filial Inexistente (Origem Histórico)! Filial:" & dset.Fields("hmvNroFilial").Value & " (Matr." & dset.Fields("pesMatrExterna").Value & ")", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "RAIS")
                    GoTo FimExecucao
                End If

                If vtPrFil(iInd, 9) = "N" Then
                    GoTo ProVinc
                End If

            End If

            ' A movement before dtInicio is kept only if no entry movement follows it. Dates
            ' compare as yyyy/mm/dd strings, so text order matches date order: 2014/12/31 sorts
            ' before 2015/01/01.
            If Format6(dset.Fields("hmvDataMovimentacao").Value, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then

                sFrom = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa=" & dset.Fields("hmvCodPessoa").Value

                If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    sFrom = sFrom & " AND hmvCodEmpresa ='" & Replace(sCodEmp, "'", "''") & "'"
                Else
                    sFrom = sFrom & " AND hmvCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
                End If

                sFrom = sFrom & " AND hmvDataMovimentacao > " & CR77Lib.oLib.CR_FormatData(dset.Fields("hmvDataMovimentacao").Value, CR77LibLogin.HSIS.BDClasse)
                sFrom = sFrom & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
                sFrom = sFrom & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
                sFrom = sFrom & " ORDER BY hmvDataMovimentacao DESC"
                dsetvt = CR77LibLogin.HSIS.BDConexao.Execute(sFrom)

                If Not dsetvt.EOF Then GoTo ProVinc

            End If

            ' RegJaExiste guards against duplicates coming from phase 1 or from earlier movements
            ' of the same person. Only new keys are saved, with Origem H.
            With oRaisTrab

                .CodEmpresa = sCodEmp
                .NroFilial = dset.Fields("hmvNroFilial").Value
                .CodPessoa = dset.Fields("hmvCodPessoa").Value

                If Not .RegJaExiste Then

                    .Origem = "H"
                    .Salva()

                    If .Retorno <> 0 Then GoTo FimExecucao

                End If

            End With

ProVinc:

            lContReg = lContReg + 1
            iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", _
                                       1, _
                                       "Processando...Empresa " & sCodEmp, _
                                       "Fase 2/4", _
                                        CShort(lContReg * fatorProgresso))
            dset.MoveNext()

        Loop

        ' Phase 3 reads the staged rows together with person, contract, company and branch data.
        ' The inner joins with RGL_HORARIO under company '000' and with RGL_GRUPO_HORARIO mean
        ' that a staged person without a matching schedule row yields no RAIS record.
        sFrom = " FROM RAIS_TRAB, PESSOA_PESS, PESSOA_FUNC, EMPRESA, FILIAL,"
        sFrom = sFrom & " PESSOA_FIS_FUNC,  PESSOA_FISICA, RGL_HORARIO H, RGL_GRUPO_HORARIO GH"
        sFrom = sFrom & " WHERE  ratCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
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

        CountConta = 0
        sSql = "SELECT Count(*) AS C" & sFrom
        dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
        CountConta = dsetrat.Fields("c").Value

        If CountConta > 0 Then
            fatorProgresso = 100 / CountConta
            lContReg = 0
        End If

        ' CHSemanal comes from the schedule group. EMPRESA.* and FILIAL.* supply empTipoEmpresa,
        ' filCGCCompleto and filCEINumero for the main inscription.
        sSql = "SELECT RAIS_TRAB.*, pesTipoPessoa, pesMatrExterna, pesNomeExtenso,"
        sSql = sSql & " pfiPISNumeroDigito, pfiDataNascim, pfiGrauInstrucao,"
        sSql = sSql & " pfiCTPSNumero, pfiCTPSSerie, pfiCTPSEstado, pfiNaturalizado,"
        sSql = sSql & " pfiDtChegada, pfiNacionalidade, pfiCPFNumeroDigito,"
        sSql = sSql & " pfiDeficFisico, pfiTipoDeficiencia, pfiSexo,"
        sSql = sSql & " pffRAISTpSalario, pffRAISTpVinculo, pffFGTSDtOpcao, pffRAISComissao,"
        sSql = sSql & " pffRAISMesAdt13Sal, pffRAISMes13Sal, pffRAISNroMeses, pffValorSalario,"
        sSql = sSql & " pffRAISTpAdmissao, pffRAISCausaResc, pffDtRescisao, pffCodCargo,"
        sSql = sSql & " pffRacaCor,"
        sSql = sSql & " pfuDtInicioContrato, GH.CHSemanal, EMPRESA.*, FILIAL.*"
        sSql = sSql & sFrom
        sSql = sSql & " ORDER BY ratNroFilial, ratCodPessoa ASC"

        dsetrat = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        ' PREENCHE OS FIL ATIVOS COM ZERO
        For iInd = 1 To 9999
            ' vtFilEx is indexed by branch number, not by position. It marks with 1 the branches
            ' that received at least one staged row, and the negative-record pass after the loop
            ' reads it.
            vtFilEx(iInd) = 0
        Next

        iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", _
                           2, _
                           "Inicializando...Empresa " & sCodEmp, _
                           "", _
                           0)

        Do While Not dsetrat.EOF

            ' After this call the handler reads iNroVincDif, vtVinc, vtVincDifCod, vtVincDifInscr,
            ' vtVincCodGRPS, vtVincSind, vtRaisGlo and the salary values without assigning them,
            ' so they must describe the current row. A -1 abandons the run.
            iRetFunc = fGetRemun()
            If iRetFunc = -1 Then GoTo FimExecucao

            ' The branch is marked before the bond loop, so a person with zero bonds still keeps
            ' the branch from getting a negative record.
            vtFilEx(dsetrat.Fields("ratNroFilial").Value) = 1

            iVinc = 0

ProxVinc:

            ' One RAIS row is built per distinct bond. vtVinc(m) holds the bond code of month m,
            ' and every monthly sum below covers only the months whose code equals
            ' vtVincDifCod(iVinc). If January to June hold bond A and July to December hold bond
            ' B, two rows are written, and the first has its July to December remunerations at
            ' zero.
            iVinc = iVinc + 1
            ' When iVinc passes iNroVincDif, the row is finished. With iNroVincDif at 0, no RAIS
            ' row is built for the person.
            If iVinc > iNroVincDif Then GoTo ProxTbs

            With oRais

                .CodEmpresa = sCodEmp
                .NroFilial = dsetrat.Fields("ratNroFilial").Value
                .CodPessoa = dsetrat.Fields("ratCodPessoa").Value
                .Negativa = 0
                ' A missing PIS or CPF becomes eleven zeros, and a present one is padded to eleven
                ' digits.
                .PisPasep = If(IsDBNull(dsetrat.Fields("pfiPISNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiPISNumeroDigito").Value, "00000000000"))
                ' The name is trimmed, stripped of accents by CR_fEliminaAcentos and cut to 52
                ' characters.
                fsNome.Value = Trim(dsetrat.Fields("pesNomeExtenso").Value)
                sNomeSemAcento = CR77Lib.oLib.CR_fEliminaAcentos(fsNome.Value, False)
                .Nome = VB.Mid(VB.Trim(sNomeSemAcento), 1, 52)
                ' Birth date in ddmmyyyy form, so 05/03/1980 gives 05031980.
                .DtNasc = Format6(VB.Day(dsetrat.Fields("pfiDataNascim").Value), "00") & Format6(VB.Month(dsetrat.Fields("pfiDataNascim").Value), "00") & Format6(VB.Year(dsetrat.Fields("pfiDataNascim").Value), "0000")
                .Nacion = If(IsDBNull(dsetrat.Fields("pfiNacionalidade").Value), "00", dsetrat.Fields("pfiNacionalidade").Value)

                ' The arrival year is looked up when the nationality is null or anything other
                ' than 10. It is 0000 when no arrival date exists.
                If IsDBNull(dsetrat.Fields("pfiNacionalidade").Value) OrElse Trim(dsetrat.Fields("pfiNacionalidade").Value) <> "10" Then
                    If Not IsDBNull(dsetrat.Fields("pfiDtChegada").Value) Then
                        .AnoCheg = Format6(VB.Year(dsetrat.Fields("pfiDtChegada").Value), "0000")
                    Else
                        .AnoCheg = "0000"
                    End If
                Else
                    .AnoCheg = "0000"
                End If

                ' Codes are translated through fGetCodRAIS tables: GRAUINST here, and TPSLRAIS,
                ' VINCRAIS and TPDEFIC below. A blank translation or a null source falls back to a
                ' default.
                If Not IsDBNull(dsetrat.Fields("pfiGrauInstrucao").Value) Then
                    vrCodRAIS = fGetCodRAIS("GRAUINST", dsetrat.Fields("pfiGrauInstrucao").Value)
                    If Trim(vrCodRAIS) = "" Then
                        .GrauInstr = "0"
                    Else
                        .GrauInstr = vrCodRAIS
                    End If
                Else
                    .GrauInstr = "0"
                End If

                .CPF = If(IsDBNull(dsetrat.Fields("pfiCPFNumeroDigito").Value), "00000000000", Format6(dsetrat.Fields("pfiCPFNumeroDigito").Value, "00000000000"))

                If Not IsDBNull(dsetrat.Fields("pfiCTPSNumero").Value) Then
                    ' Val keeps the leading digits, so "00123" becomes 123. More than eight digits
                    ' keeps the first eight, and fewer are left-padded, so 1234 gives 00001234.
                    ' The series below follows the same rule with five digits.
                    sNumCart = Val(dsetrat.Fields("pfiCTPSNumero").Value)
                    iResp = Len6(sNumCart)
                    If iResp > 8 Then
                        .NumCart = VB.Left(sNumCart, 8)
                    Else
                        .NumCart = VB.Right("00000000" & sNumCart, 8)
                    End If
                Else
                    .NumCart = "00000000"
                End If

                If Not IsDBNull(dsetrat.Fields("pfiCTPSSerie").Value) Then
                    sNumCart = Val(dsetrat.Fields("pfiCTPSSerie").Value)
                    iResp = Len6(sNumCart)
                    If iResp > 5 Then
                        .SerieCart = VB.Left(sNumCart, 5)
                    Else
                        .SerieCart = VB.Right("00000" & sNumCart, 5)
                    End If
                Else
                    .SerieCart = "00000"
                End If

                ' A bond whose inscription is fourteen zeros, and the first bond of a worker with
                ' several inscriptions, take the admission date from fGetDtEntr. Later bonds start
                ' in the first month that carries their code.
                If vtVincDifInscr(iVinc) = String6(14, "0") Then
                    iRetFunc = fGetDtEntr()
                Else
                    If iVinc = 1 Then
                        iRetFunc = fGetDtEntr()
                    Else

                        ' Exit For stops at the earliest month of this bond. When no month is
                        ' found, fGetDtEntr is used instead.
                        iMesVinc = 0

                        For iInd = 1 To 12
                            If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                                iMesVinc = iInd
                                Exit For
                            End If
                        Next

                        If iMesVinc <> 0 Then

                            ' vDtRef is the last day of that month; for example, month 3 of
                            ' 2015 gives 31/03/2015.
                            vDtRef = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text)) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                            ' The lotação history is queried at that month end. Its found flag and
                            ' vDtLotacao then choose the admission date.
                            lgAchou = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vDtRef, sLotacao, sLotacao2, vDtLotacao)

                            If lgAchou And vDtLotacao <> "" Then
                                ' vDtLotacao becomes the admission date when it falls on or after the
                                ' first of the start month; otherwise the first of the month is
                                ' used. For March 2015: vDtLotacao 12/03/2015 gives "12032015", and
                                ' vDtLotacao 20/01/2015 gives "01032015". Every path here sets TpAdm
                                ' "04" and points the previous company and branch at the current
                                ' ones.
                                vDtRef = Format6("01/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                If Format6(vDtLotacao, "yyyy/mm/dd") >= Format6(vDtRef, "yyyy/mm/dd") Then
                                    .dtAdm = Format6(VB.Day(vDtLotacao), "00") & Format6(VB.Month(vDtLotacao), "00") & Format6(VB.Year(vDtLotacao), "0000")
                                    .TpAdm = "04"
                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = CShort(dsetrat.Fields("ratNroFilial").Value)
                                Else
                                    .dtAdm = "01" & Format6(VB.Month(vDtRef), "00") & Format6(VB.Year(vDtRef), "0000")
                                    .TpAdm = "04"
                                    .CodEmpresaAnt = sCodEmp
                                    .NroFilialAnt = CShort(dsetrat.Fields("ratNroFilial").Value)
                                End If
                            Else
                                ' Without a lotação date, the admission date is the first of the
                                ' month. vDtRef still holds the month end from above, whose month
                                ' and year are the same.
                                .dtAdm = "01" & Format6(VB.Month(vDtRef), "00") & Format6(VB.Year(vDtRef), "0000")
                                .TpAdm = "04"
                                .CodEmpresaAnt = sCodEmp
                                .NroFilialAnt = CShort(dsetrat.Fields("ratNroFilial").Value)
                            End If
                        Else
                            iRetFunc = fGetDtEntr()
                        End If
                    End If
                End If

                ' On the branches that build the date here, iRetFunc keeps a value already
                ' checked, so only a -1 from fGetDtEntr stops the run.
                If iRetFunc = -1 Then GoTo FimExecucao

                If Not IsDBNull(dsetrat.Fields("pffRAISTpSalario").Value) Then
                    vrCodRAIS = fGetCodRAIS("TPSLRAIS", dsetrat.Fields("pffRAISTpSalario").Value)
                    If Trim(vrCodRAIS) = "" Then
                        .TipoSal = "0"
                    Else
                        .TipoSal = vrCodRAIS
                    End If
                Else
                    .TipoSal = "0"
                End If

                ' Weekly hours come from the schedule group's CHSemanal, formatted to two digits;
                ' null gives 00.
                If IsDBNull(dsetrat.Fields("CHSemanal").Value) Then
                    .Horas = "00"
                Else
                    .Horas = Format6(CR77Lib.oLib.CR_fFormataValor(dsetrat.Fields("CHSemanal").Value), "00")
                End If

                If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
                    vrCodRAIS = fGetCodRAIS("VINCRAIS", dsetrat.Fields("pffRAISTpVinculo").Value)
                    If Trim(vrCodRAIS) = "" Then
                        .VincEmpr = "00"
                    Else
                        .VincEmpr = Format6(vrCodRAIS, "00")
                    End If
                Else
                    .VincEmpr = "00"
                End If

                ' FGTS option: a date gives 1 with its month and year, and no date gives 2 with
                ' zeros.
                If Not IsDBNull(dsetrat.Fields("pffFGTSDtOpcao").Value) Then
                    .Opcao = "1"
                    .MesOpcao = Format6(VB.Month(dsetrat.Fields("pffFGTSDtOpcao").Value), "00")
                    .AnoOpcao = Format6(VB.Year(dsetrat.Fields("pffFGTSDtOpcao").Value), "0000")
                Else
                    .Opcao = "2"
                    .MesOpcao = "00"
                    .AnoOpcao = "0000"
                End If

                If vtVincDifInscr(iVinc) = String6(14, "0") Then
                    iRetFunc = fGetDtDeslg()
                Else
                    ' The last bond, and bonds with a single inscription, take the dismissal date
                    ' from fGetDtDeslg. Earlier bonds end in their last month.
                    If iVinc = iNroVincDif Then
                        iRetFunc = fGetDtDeslg()
                    Else
                        iMesVinc = 0
                        ' There is no Exit For, so iMesVinc ends on the last month of this bond.
                        For iInd = 1 To 12
                            If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                                iMesVinc = iInd
                            End If
                        Next

                        If iMesVinc <> 0 Then
                            vDtRef = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text)) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                            ' The day after the month end is passed to CR_fGetLotHistPessoa.
                            ' vDtRef is then reset to the first of that same month for the
                            ' comparison below.
                            vDtRef = DateAdd6("d", 1, vDtRef)

                            lgAchou = CR77Lib.oModObj.CR_fGetLotHistPessoa(dsetrat.Fields("ratCodPessoa").Value, vDtRef, sLotacao, sLotacao2, vDtLotacao)

                            If lgAchou And vDtLotacao <> "" Then
                                vDtRef = Format6("01/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                                ' A found date after the first of the last month gives a dismissal
                                ' one day before it; otherwise the month's last day is used. For
                                ' June 2015: vDtLotacao 01/07/2015 gives "3006", vDtLotacao 15/06/2015
                                ' gives "1406", and a date on or before 01/06/2015 gives "3006".
                                ' DtDeslig holds day and month only, and the cause on this path is
                                ' always "31".
                                If Format6(vDtLotacao, "yyyy/mm/dd") > Format6(vDtRef, "yyyy/mm/dd") Then
                                    vDtLotacao = DateAdd6("d", -1, vDtLotacao)
                                    .DtDeslig = Format6(VB.Day(vDtLotacao), "00") & Format6(VB.Month(vDtLotacao), "00")
                                    .CausaDeslig = "31"
                                Else
                                    .DtDeslig = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text)), "00") & Format6(VB.Month(vDtRef), "00")
                                    .CausaDeslig = "31"
                                End If
                            Else
                                ' Without a lotação date, the bond ends on the last day of its
                                ' last month; June 2015 gives 3006.
                                .DtDeslig = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text)), "00") & Format6(iMesVinc, "00")
                                .CausaDeslig = "31"
                            End If
                        Else
                            iRetFunc = fGetDtDeslg()
                        End If
                    End If
                End If

                If iRetFunc = -1 Then GoTo FimExecucao

                ' The contract salary is taken at dtSaida for the last bond or a single
                ' inscription, and otherwise at the month end of the bond's last month. dtSaida is
                ' not assigned in this handler.
                If vtVincDifInscr(iVinc) = String6(14, "0") Then
                    iRetFunc = fGetSalContr(dtSaida)
                Else
                    If iVinc = iNroVincDif Then
                        iRetFunc = fGetSalContr(dtSaida)
                    Else
                        iMesVinc = 0
                        For iInd = 1 To 12
                            If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                                iMesVinc = iInd
                            End If
                        Next

                        If iMesVinc <> 0 Then
                            vDtRef = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesVinc, CShort(txeAnoRef.Text)) & "/" & Format6(iMesVinc, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                            iRetFunc = fGetSalContr(vDtRef)
                        Else
                            iRetFunc = fGetSalContr(dtSaida)
                        End If
                    End If
                End If

                If iRetFunc = -1 Then GoTo FimExecucao

                ' Absence window: for a single inscription it runs from the later of dtEntrada and
                ' dtInicio to dtSaida. For a bond it spans the bond's months, so months 3 to 6 of
                ' 2015 give 01/03/2015 to 30/06/2015. With no months found, the window is dtInicio
                ' to DtFinal.
                If vtVincDifInscr(iVinc) = String6(14, "0") Then
                    If Format6(dtEntrada, "yyyy/mm/dd") < Format6(dtInicio, "yyyy/mm/dd") Then
                        lgAfast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, dtSaida)
                    Else
                        lgAfast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtEntrada, dtSaida)
                    End If
                Else
                    iMesIni = 0
                    iMesFim = 0

                    For iInd = 1 To 12
                        If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                            If iMesIni = 0 Then
                                iMesIni = iInd
                            End If
                            iMesFim = iInd
                        End If
                    Next

                    If iMesIni <> 0 And iMesFim <> 0 Then
                        dtIniVinc = Format6("01/" & Format6(iMesIni, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                        vDtRef = Format6(CR77Lib.oLib.CR_fUltimoDiaMes(iMesFim, CShort(txeAnoRef.Text)) & "/" & Format6(iMesFim, "0#") & "/" & txeAnoRef.Text, "dd/mm/yyyy")
                        lgAfast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtIniVinc, vDtRef)
                    Else
                        lgAfast = fGetAfast(dsetrat.Fields("ratCodPessoa").Value, dtInicio, DtFinal)
                    End If
                End If

                ' oRais is reused for every bond and person, so the three absence slots are reset
                ' to zeros before being filled.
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

                If lgAfast Then
                    ' Up to three absences are copied in list order, with dates as ddmm.
                    If UBound6(vt_RaisAfast, 1) < 4 Then
                        For iInd = 1 To UBound6(vt_RaisAfast, 1)
                            If iInd = 1 Then
                                .MotAf1 = vt_RaisAfast(iInd).MotvoAfa
                                .DtIniAf1 = Format6(VB.Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
                                .DtFimAf1 = Format6(VB.Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
                            ElseIf iInd = 2 Then
                                .MotAf2 = vt_RaisAfast(iInd).MotvoAfa
                                .DtIniAf2 = Format6(VB.Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
                                .DtFimAf2 = Format6(VB.Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
                            ElseIf iInd = 3 Then
                                .MotAf3 = vt_RaisAfast(iInd).MotvoAfa
                                .DtIniAf3 = Format6(VB.Day(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd).DtIniAfa)), "00")
                                .DtFimAf3 = Format6(VB.Day(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd).DtFimAfa)), "00")
                            End If
                        Next
                    Else
                        ' With four or more absences, three passes each mark with SituaAfa 1 the
                        ' unmarked absence with the most days, and the strict > keeps the earliest
                        ' one on ties. For durations 10, 40, 5, 40 the marks land on 2, 4 and 1,
                        ' and the slots are filled in list order 1, 2, 4. If no unmarked absence
                        ' has more than zero days, iIndMax stays 0 and element 0 is marked.
                        For iInd = 1 To 3
                            iMaxDias = 0
                            iIndMax = 0
                            For iInd2 = 1 To UBound6(vt_RaisAfast, 1)
                                If vt_RaisAfast(iInd2).SituaAfa = "" Then
                                    If vt_RaisAfast(iInd2).QtDiaAfa > iMaxDias Then
                                        iMaxDias = vt_RaisAfast(iInd2).QtDiaAfa
                                        iIndMax = iInd2
                                    End If
                                End If
                            Next
                            vt_RaisAfast(iIndMax).SituaAfa = "1"
                        Next

                        iInd = 0
                        For iInd2 = 1 To UBound6(vt_RaisAfast, 1)
                            If vt_RaisAfast(iInd2).SituaAfa = "1" Then
                                iInd = iInd + 1
                                If iInd = 1 Then
                                    .MotAf1 = vt_RaisAfast(iInd2).MotvoAfa
                                    .DtIniAf1 = Format6(VB.Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
                                    .DtFimAf1 = Format6(VB.Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
                                ElseIf iInd = 2 Then
                                    .MotAf2 = vt_RaisAfast(iInd2).MotvoAfa
                                    .DtIniAf2 = Format6(VB.Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
                                    .DtFimAf2 = Format6(VB.Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
                                ElseIf iInd = 3 Then
                                    .MotAf3 = vt_RaisAfast(iInd2).MotvoAfa
                                    .DtIniAf3 = Format6(VB.Day(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd2).DtIniAfa)), "00")
                                    .DtFimAf3 = Format6(VB.Day(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00") & Format6(VB.Month(CDate(vt_RaisAfast(iInd2).DtFimAfa)), "00")
                                End If
                            End If
                        Next
                    End If
                    ' QtdeDiasAf takes iTotDiasAfast, which is not limited to the three absences
                    ' reported.
                    .QtdeDiasAf = iTotDiasAfast
                End If

                ' The CBO is padded to six digits and keeps the rightmost six; null gives 000000.
                .CBO = If(IsDBNull(cboColab), "000000", VB.Right(Format6(cboColab, "000000"), 6))

                ' The salary used for the record and for the PAT test is salContr, plus vlrDiretor
                ' when the bond type is 80, plus totComis when pffRAISComissao is 1 or 2. For
                ' example, 3000 plus 500 commission gives 3500.
                vlrSalario = 0
                vlrSalario = salContr

                If Not IsDBNull(dsetrat.Fields("pffRAISTpVinculo").Value) Then
                    If dsetrat.Fields("pffRAISTpVinculo").Value = "80" Then
                        vlrSalario = vlrSalario + vlrDiretor
                    End If
                End If

                If dsetrat.Fields("pffRAISComissao").Value = 1 Or dsetrat.Fields("pffRAISComissao").Value = 2 Then
                    vlrSalario = vlrSalario + totComis
                End If

                .salContr = vlrSalario

                ' Monthly remuneration comes from column 1 of vtRaisGlo, and months belonging to
                ' another bond are zero.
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

                ' Columns 2 and 3 are summed over the bond's months into RemAd13 and Rem13Sal.
                ' Each total also decides below whether its month field is filled.
                totAdt13 = 0
                tot13Sal = 0
                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        totAdt13 = totAdt13 + vtRaisGlo(iInd, 2)
                        tot13Sal = tot13Sal + vtRaisGlo(iInd, 3)
                    End If
                Next

                .RemAd13 = totAdt13
                .Rem13Sal = tot13Sal

                ' Advance month: the person's pffRAISMesAdt13Sal when it is non-zero, otherwise
                ' mesAdt13. It is 00 when the advance total is zero.
                If totAdt13 <> 0 Then
                    If Not IsDBNull(dsetrat.Fields("pffRAISMesAdt13Sal").Value) Then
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

                ' sParFil is parameter 24. It is read from the branch, or, for a separate
                ' inscription, from the group in vtVincCodGRPS, falling back to the branch when
                ' the group's value is blank.
                If vtVincDifInscr(iVinc) = String6(14, "0") Then
                    CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                    sParFil = CR77Lib.oModObj.CR_fPesqPrFil(CInt(dsetrat.Fields("ratNroFilial").Value), 24)
                Else
                    CR77Lib.oModObj.CR_CodEmpresa = sCodEmp
                    sParFil = CR77Lib.oModObj.CR_fPesqPrGrp(vtVincCodGRPS(iVinc), 24)
                    If Trim(sParFil) = "" Then
                        sParFil = CR77Lib.oModObj.CR_fPesqPrFil(CInt(dsetrat.Fields("ratNroFilial").Value), 24)
                    End If
                End If

                ' 13th-salary month: the person's pffRAISMes13Sal when it is non-zero; otherwise
                ' 99 when sParFil is S in any case; otherwise mes13Sal. Under CustomID CST0027, an
                ' advance in the same month is moved one month back, so both at 12 give an advance
                ' month of 11.
                If tot13Sal <> 0 Then
                    If Not IsDBNull(dsetrat.Fields("pffRAISMes13Sal").Value) Then
                        If dsetrat.Fields("pffRAISMes13Sal").Value <> 0 Then
                            .mes13Sal = Format6(Trim(dsetrat.Fields("pffRAISMes13Sal").Value), "00")
                        Else
                            If UCase(sParFil) = "S" Then
                                .mes13Sal = "99"
                            Else
                                .mes13Sal = Format6(mes13Sal, "00")

                                If CR77LibLogin.HSIS.CustomID = "CST0027" Then
                                    If .mes13Sal = .MesAd13 And .MesAd13 <> "00" Then
                                        .MesAd13 = Val(.MesAd13) - 1
                                        If CDbl(.MesAd13) < 0 Then
                                            .MesAd13 = 0
                                        End If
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
                                    If CDbl(.MesAd13) < 0 Then
                                        .MesAd13 = 0
                                    End If
                                End If
                            End If

                        End If
                    End If

                Else
                    .mes13Sal = String6(2, "0")
                End If

                ' Race: 0 becomes 1, and other values keep their last character. Without a value,
                ' the last character of txRacaCor is used, or a single space when that box is
                ' empty.
                If Not IsDBNull(dsetrat.Fields("pffRacaCor").Value) Then
                    If Trim(dsetrat.Fields("pffRacaCor").Value) = "0" Then
                        .RacaCor = "1"
                    Else
                        .RacaCor = VB.Right(Trim(dsetrat.Fields("pffRacaCor").Value), 1)
                    End If
                Else
                    If txRacaCor.Text <> "" Then
                        .RacaCor = VB.Right(Trim(txRacaCor.Text), 1)
                    Else
                        .RacaCor = Space(1)
                    End If
                End If

                ' Disability: pfiDeficFisico 2 or 5 gives 6, and 0, 3 or 4 give 0. Any other value
                ' uses the TPDEFIC translation of pfiTipoDeficiencia, or a space when that is
                ' blank or missing. A null pfiDeficFisico gives 0.
                If Not IsDBNull(dsetrat.Fields("pfiDeficFisico").Value) Then
                    Select Case dsetrat.Fields("pfiDeficFisico").Value
                        Case 2, 5
                            .DeficFisico = 6
                        Case 0, 3, 4
                            .DeficFisico = 0
                        Case Else
                            If Not IsDBNull(dsetrat.Fields("pfiTipoDeficiencia").Value) Then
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

                ' Global parameter 9 names a user field. When the parameter is numeric and the
                ' person has a value in that field, S in any case gives 1; every other outcome
                ' gives 2. Parameters 20 to 28 and 47 below follow the same lookup, and a value
                ' found there replaces the default or computed one instead of adding to it.
                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(9)
                If Not IsNumeric6(Trim(sParGlobal)) Then
                    .IndAlvara = "2"
                Else
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        If UCase(oEstCUs.VcuString) = "S" Then
                            .IndAlvara = "1"
                        Else
                            .IndAlvara = "2"
                        End If
                    Else
                        .IndAlvara = "2"
                    End If
                End If

                ' pfiSexo 0 gives 2, and every other value gives 1.
                If dsetrat.Fields("pfiSexo").Value = 0 Then
                    .Sexo = "2"
                Else
                    .Sexo = "1"
                End If

                ' Column 6 of vtRaisGlo, summed over the bond's months, gives the paid-notice
                ' amount.
                AvisoPrevio = 0
                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        AvisoPrevio = AvisoPrevio + vtRaisGlo(iInd, 6)
                    End If
                Next

                .AvPrevioInd = AvisoPrevio

                ' Vacation amount: column 7 summed over the bond's months, unless the user field
                ' of parameter 20 has a value.
                dblValor = 0

                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        dblValor = dblValor + vtRaisGlo(iInd, 7)
                    End If
                Next

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(20)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        dblValor = oEstCUs.VcuValorDbl
                    End If
                End If

                .ResFerias = dblValor

                ' Overtime: column 8 over the bond's months, or the user field of parameter 21.
                ' Its month count below has no monthly source and comes only from parameter 22, as
                ' an integer value.
                dblValor = 0

                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        dblValor = dblValor + vtRaisGlo(iInd, 8)
                    End If
                Next

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(21)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        dblValor = oEstCUs.VcuValorDbl
                    End If
                End If

                .ResHorExtras = dblValor

                dblValor = 0

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(22)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        dblValor = oEstCUs.VcuValorInt
                    End If
                End If

                .ResHorExtrasM = dblValor

                ' Salary additions: column 9 or parameter 23, with the month count taken only from
                ' parameter 24.
                dblValor = 0
                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        dblValor = dblValor + vtRaisGlo(iInd, 9)
                    End If
                Next

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(23)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        dblValor = oEstCUs.VcuValorDbl
                    End If
                End If

                .ResAcrSalar = dblValor

                dblValor = 0

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(24)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        dblValor = oEstCUs.VcuValorInt
                    End If
                End If

                .ResAcrSalarM = dblValor

                ' Other additions: column 10 or parameter 25, with the month count taken only from
                ' parameter 26.
                dblValor = 0
                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        dblValor = dblValor + vtRaisGlo(iInd, 10)
                    End If
                Next

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(25)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        dblValor = oEstCUs.VcuValorDbl
                    End If
                End If

                .ResOutrAcrSalar = dblValor

                dblValor = 0

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(26)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        dblValor = oEstCUs.VcuValorInt
                    End If
                End If

                .ResOutrAcrSalarM = dblValor

                ' FGTS fine: column 11 or parameter 27.
                dblValor = 0
                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        dblValor = dblValor + vtRaisGlo(iInd, 11)
                    End If
                Next

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(27)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        dblValor = oEstCUs.VcuValorDbl
                    End If
                End If

                .ResMultaFGTS = dblValor

                ' Associative contributions, column 12, are split across at most two unions by
                ' each month's union code. The first union seen gets the first total, and every
                ' other month with a value goes to the second, even when its union differs from
                ' sSind2. For example, Jan–Mar union X at 10 each, Apr union Y at 12 and May union
                ' Z at 8 give 30 for X and 20 under Y's CNPJ.
                dblValor = 0
                dblValor2 = 0
                sSind1 = ""
                sSind2 = ""

                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        If vtRaisGlo(iInd, 12) <> 0 Then
                            If sSind1 = "" Then
                                sSind1 = vtVincSind(iInd)
                                dblValor = dblValor + vtRaisGlo(iInd, 12)
                            Else
                                If sSind1 = vtVincSind(iInd) Then
                                    dblValor = dblValor + vtRaisGlo(iInd, 12)
                                Else
                                    If sSind2 = "" Then
                                        sSind2 = vtVincSind(iInd)
                                        dblValor2 = dblValor2 + vtRaisGlo(iInd, 12)
                                    Else
                                        dblValor2 = dblValor2 + vtRaisGlo(iInd, 12)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                .ValorContrAssociativa1 = dblValor

                ' Union CNPJs come from CR_fGetCNPJSind, and no union gives fourteen zeros.
                If sSind1 <> "" Then
                    .CNPJContrAssociativa1 = CR77Lib.oModObj.CR_fGetCNPJSind(sSind1)
                Else
                    .CNPJContrAssociativa1 = String6(14, "0")
                End If

                .ValorContrAssociativa2 = dblValor2

                If sSind2 <> "" Then
                    .CNPJContrAssociativa2 = CR77Lib.oModObj.CR_fGetCNPJSind(sSind2)
                Else
                    .CNPJContrAssociativa2 = String6(14, "0")
                End If

                ' Union dues, column 13: the whole sum over the bond's months goes to one CNPJ,
                ' that of the first month with a non-zero value. Columns 14 and 15 below follow
                ' the same rule.
                dblValor = 0
                sSind1 = ""
                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        dblValor = dblValor + vtRaisGlo(iInd, 13)
                        If vtRaisGlo(iInd, 13) <> 0 Then
                            If sSind1 = "" Then
                                sSind1 = vtVincSind(iInd)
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
                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        dblValor = dblValor + vtRaisGlo(iInd, 14)
                        If vtRaisGlo(iInd, 14) <> 0 Then
                            If sSind1 = "" Then
                                sSind1 = vtVincSind(iInd)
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
                For iInd = 1 To 12
                    If vtVinc(iInd) = vtVincDifCod(iVinc) Then
                        dblValor = dblValor + vtRaisGlo(iInd, 15)
                        If vtRaisGlo(iInd, 15) <> 0 Then
                            If sSind1 = "" Then
                                sSind1 = vtVincSind(iInd)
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

                ' The workplace municipality defaults to seven zeros and takes the user field of
                ' parameter 28 when that value is non-empty.
                .CodMunicipioTrabalho = String6(7, "0")

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(28)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        If oEstCUs.VcuString <> "" Then
                            .CodMunicipioTrabalho = oEstCUs.VcuString
                        End If
                    End If
                End If

                ' Hours per month, column 16, round up only when the fraction, formatted to two
                ' decimals, exceeds 0.5. So 175.5 gives 175, 175.51 gives 176, and 175.499 shows
                ' as 0.50 and stays 175.
                If vtVinc(1) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(1, 16) - VB.Int(vtRaisGlo(1, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabJan = VB.Int(vtRaisGlo(1, 16)) + 1
                    Else
                        .HorasTrabJan = VB.Int(vtRaisGlo(1, 16))
                    End If
                Else
                    .HorasTrabJan = 0
                End If

                If vtVinc(2) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(2, 16) - VB.Int(vtRaisGlo(2, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabFev = VB.Int(vtRaisGlo(2, 16)) + 1
                    Else
                        .HorasTrabFev = VB.Int(vtRaisGlo(2, 16))
                    End If
                Else
                    .HorasTrabFev = 0
                End If

                If vtVinc(3) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(3, 16) - VB.Int(vtRaisGlo(3, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabMar = VB.Int(vtRaisGlo(3, 16)) + 1
                    Else
                        .HorasTrabMar = VB.Int(vtRaisGlo(3, 16))
                    End If
                Else
                    .HorasTrabMar = 0
                End If

                If vtVinc(4) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(4, 16) - VB.Int(vtRaisGlo(4, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabAbr = VB.Int(vtRaisGlo(4, 16)) + 1
                    Else
                        .HorasTrabAbr = VB.Int(vtRaisGlo(4, 16))
                    End If
                Else
                    .HorasTrabAbr = 0
                End If

                If vtVinc(5) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(5, 16) - VB.Int(vtRaisGlo(5, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabMai = VB.Int(vtRaisGlo(5, 16)) + 1
                    Else
                        .HorasTrabMai = VB.Int(vtRaisGlo(5, 16))
                    End If
                Else
                    .HorasTrabMai = 0
                End If

                If vtVinc(6) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(6, 16) - VB.Int(vtRaisGlo(6, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabJun = VB.Int(vtRaisGlo(6, 16)) + 1
                    Else
                        .HorasTrabJun = VB.Int(vtRaisGlo(6, 16))
                    End If
                Else
                    .HorasTrabJun = 0
                End If

                If vtVinc(7) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(7, 16) - VB.Int(vtRaisGlo(7, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabJul = VB.Int(vtRaisGlo(7, 16)) + 1
                    Else
                        .HorasTrabJul = VB.Int(vtRaisGlo(7, 16))
                    End If
                Else
                    .HorasTrabJul = 0
                End If

                If vtVinc(8) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(8, 16) - VB.Int(vtRaisGlo(8, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabAgo = VB.Int(vtRaisGlo(8, 16)) + 1
                    Else
                        .HorasTrabAgo = VB.Int(vtRaisGlo(8, 16))
                    End If
                Else
                    .HorasTrabAgo = 0
                End If

                If vtVinc(9) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(9, 16) - VB.Int(vtRaisGlo(9, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabSet = VB.Int(vtRaisGlo(9, 16)) + 1
                    Else
                        .HorasTrabSet = VB.Int(vtRaisGlo(9, 16))
                    End If
                Else
                    .HorasTrabSet = 0
                End If

                If vtVinc(10) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(10, 16) - VB.Int(vtRaisGlo(10, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabOut = VB.Int(vtRaisGlo(10, 16)) + 1
                    Else
                        .HorasTrabOut = VB.Int(vtRaisGlo(10, 16))
                    End If
                Else
                    .HorasTrabOut = 0
                End If

                If vtVinc(11) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(11, 16) - VB.Int(vtRaisGlo(11, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabNov = VB.Int(vtRaisGlo(11, 16)) + 1
                    Else
                        .HorasTrabNov = VB.Int(vtRaisGlo(11, 16))
                    End If
                Else
                    .HorasTrabNov = 0
                End If

                If vtVinc(12) = vtVincDifCod(iVinc) Then
                    If CDbl(Format6(vtRaisGlo(12, 16) - VB.Int(vtRaisGlo(12, 16)), "#,##0.00")) > 0.5 Then
                        .HorasTrabDez = VB.Int(vtRaisGlo(12, 16)) + 1
                    Else
                        .HorasTrabDez = VB.Int(vtRaisGlo(12, 16))
                    End If
                Else
                    .HorasTrabDez = 0
                End If

                ' Union membership follows opSindical, and the user field of parameter 47
                ' overrides it when the person has a value there.
                If opSindical(0).Value Then
                    .IndSindicalizado = "1"
                Else
                    .IndSindicalizado = "2"
                End If

                sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(47)
                If IsNumeric6(Trim(sParGlobal)) Then
                    If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                        If UCase(oEstCUs.VcuString) = "S" Then
                            .IndSindicalizado = "1"
                        Else
                            .IndSindicalizado = "2"
                        End If
                    End If
                End If

                .MATRIC = dsetrat.Fields("pesMatrExterna").Value
                .CodVinc = vtVincDifCod(iVinc)

                ' Main inscription: empTipoEmpresa 1 uses the branch's full CNPJ, and other types
                ' use the CEI number, both padded to fourteen digits.
                If dsetrat.Fields("empTipoEmpresa").Value = "1" Then
                    .InscrPrinc = Format6(dsetrat.Fields("filCGCCompleto").Value, "00000000000000")
                Else
                    .InscrPrinc = Format6(dsetrat.Fields("filCEINumero").Value, "00000000000000")
                End If

                .InscrVinc = vtVincDifInscr(iVinc)
                .CodGRPS = vtVincCodGRPS(iVinc)

                ' PAT counts are kept per branch and bond inscription in vtVincRais, separating
                ' bonds above Lim5SM from the rest. The record's two flags mirror the bucket the
                ' bond fell into.
                If opPartPAT(0).Value Then
                    ' The search starts at element 0, which holds default values after the ReDim.
                    ' With no match, the loop leaves iInd at UBound + 1, so ReDim Preserve grows
                    ' the array by one and the new element takes the pair.
                    lgAchou = False
                    For iInd = 0 To UBound6(vtVincRais, 1)
                        If vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(iInd).InscrVinc = vtVincDifInscr(iVinc) Then
                            lgAchou = True
                            Exit For
                        End If
                    Next
                    If Not lgAchou Then
                        ReDim Preserve vtVincRais(iInd)
                        vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
                        vtVincRais(iInd).InscrVinc = vtVincDifInscr(iVinc)
                    End If

                    If vlrSalario > Lim5SM Then
                        vtVincRais(iInd).VincAc5SM = vtVincRais(iInd).VincAc5SM + 1
                        .IdVincAc5SM = 1
                        .IdVinc5SM = 0
                    Else
                        vtVincRais(iInd).Vinc5SM = vtVincRais(iInd).Vinc5SM + 1
                        .IdVincAc5SM = 0
                        .IdVinc5SM = 1
                    End If
                Else
                    ' With opPartPAT(1), the same counting runs only for people whose user field
                    ' from parameter 8 holds S.
                    sParGlobal = CR77Lib.oModObj.CR_fGetParamGlobal(8)
                    If IsNumeric6(Trim(sParGlobal)) Then
                        If oEstCUs.BuscaValorCmpUsr(dsetrat.Fields("ratCodPessoa").Value, Val(Trim(sParGlobal))) Then
                            If UCase(oEstCUs.VcuString) = "S" Then
                                lgAchou = False
                                For iInd = 0 To UBound6(vtVincRais, 1)
                                    If vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value And vtVincRais(iInd).InscrVinc = vtVincDifInscr(iVinc) Then
                                        lgAchou = True
                                        Exit For
                                    End If
                                Next
                                If Not lgAchou Then
                                    ReDim Preserve vtVincRais(iInd)
                                    vtVincRais(iInd).FilialPrinc = dsetrat.Fields("ratNroFilial").Value
                                    vtVincRais(iInd).InscrVinc = vtVincDifInscr(iVinc)
                                End If

                                If vlrSalario > Lim5SM Then
                                    vtVincRais(iInd).VincAc5SM = vtVincRais(iInd).VincAc5SM + 1
                                    .IdVincAc5SM = 1
                                    .IdVinc5SM = 0
                                Else
                                    vtVincRais(iInd).Vinc5SM = vtVincRais(iInd).Vinc5SM + 1
                                    .IdVincAc5SM = 0
                                    .IdVinc5SM = 1
                                End If
                            End If
                        End If
                    End If

                End If

                ' BuscaChave is called on the key set above before Salva(1) writes the bond, and
                ' its result in iResp is not tested. A non-zero Retorno abandons the run.
                iResp = .BuscaChave()
                .Salva(1)
                If .Retorno <> 0 Then
                    GoTo FimExecucao
                End If

            End With

            ' After each bond, the loop returns to ProxVinc for the next one.
            DoEvents6()
            GoTo ProxVinc

ProxTbs:

            ' Progress counts persons, not bonds, and reports phase 3 of 4.
            lContReg = lContReg + 1
            iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", _
                           1, _
                           "Processando...Empresa " & sCodEmp, _
                           "Fase 3/4", _
                            CShort(lContReg * fatorProgresso))

            dsetrat.MoveNext()

        Loop

        ' Negative records: each branch flagged S in vtPrFil(iInd, 9) that received no worker gets
        ' a RAIS row with Negativa 1, CodPessoa 0, CodVinc 1 and its branch number as text in
        ' InscrPrinc. Phase 4 writes headers for such a row but no record 2.
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            For iInd = 1 To NroFil
                If vtFilEx(vtFil(iInd)) = 0 Then
                    For iInd2 = 1 To NroFil
                        If vtFil(iInd2) = iInd Then
                            Exit For
                        End If
                    Next
                    If vtPrFil(iInd, 9) = "S" Then
                        With oRais
                            .CodEmpresa = sCodEmp
                            .NroFilial = vtFil(iInd)
                            .CodPessoa = 0
                            .Negativa = 1
                            .CodEmpresaAnt = sCodEmp
                            .NroFilialAnt = vtFil(iInd)
                            .CodVinc = 1
                            .InscrPrinc = CStr(vtFil(iInd))
                            .InscrVinc = String6(14, "0")
                            .CodGRPS = 0
                            .IdVinc5SM = 0
                            .IdVincAc5SM = 0
                            iResp = .BuscaChave()
                            .Salva(1)
                            If .Retorno <> 0 Then
                                GoTo FimExecucao
                            End If
                        End With
                    End If
                End If
                DoEvents6()
            Next
        Else
            ' Unified variant: branches are checked by their unified number in tbFilUni. vtFilEx
            ' is set after writing, so a unified branch shared by several company and branch pairs
            ' gets only one negative row.
            For iInd = 1 To UBound6(tbEmp, 1)
                If vtFilEx(tbFilUni(iInd)) = 0 Then
                    For iInd2 = 1 To UBound6(tbEmp, 1)
                        If vtFil(iInd2) = iInd Then
                            Exit For
                        End If
                    Next
                    If vtPrFil(iInd, 9) = "S" Then
                        With oRais
                            .CodEmpresa = sCodEmp
                            .NroFilial = tbFilUni(iInd)
                            .CodPessoa = 0
                            .Negativa = 1
                            .CodEmpresaAnt = sCodEmp
                            .NroFilialAnt = tbFilUni(iInd)
                            .CodVinc = 1
                            .InscrPrinc = CStr(vtFil(iInd))
                            .InscrVinc = String6(14, "0")
                            .CodGRPS = 0
                            .IdVinc5SM = 0
                            .IdVincAc5SM = 0
                            iResp = .BuscaChave()
                            .Salva(1)
                            If .Retorno <> 0 Then
                                GoTo FimExecucao
                            End If
                        End With
                        vtFilEx(tbFilUni(iInd)) = 1
                    End If
                End If
                DoEvents6()
            Next
        End If

        'Reinicializa variavel da Empresa
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            vr_Tp1_Tot = 0
            vr_Tp2_Tot = 0
            vrNrSeq = 0
            vrRegDisq = 0
            iUltTipo = 0
        End If

        ' Phase 4 reads back every RAIS row of the company joined with its branch. With none,
        ' message 289 is shown and the company goes straight to TrailRais, so no header is written
        ' for it.
        sFrom = " FROM EMPRESA, FILIAL, RAIS"
        sFrom = sFrom & " WHERE empCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "' AND"
        sFrom = sFrom & " empCodEmpresa = filCodEmpresa"
        sFrom = sFrom & " AND filCodEmpresa = raiCodEmpresa"
        sFrom = sFrom & " AND filNroFilial = raiNroFilial"

        CountConta = 0
        sSql = "SELECT Count(raiCodPessoa) AS C" & sFrom
        dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
        CountConta = dsetrai.Fields("c").Value

        If CountConta = 0 Then
            iResp = CR77Lib.oErr.CR_Msg(289, 64, "Crítica")
            GoTo TrailRais
        End If

        If CountConta > 0 Then
            fatorProgresso = 100 / CountConta
            lContReg = 0
        End If

        ' Ordering by company, branch, bond inscription and PIS lets the loop emit a record 1
        ' exactly when the branch or the inscription changes.
        sSql = "SELECT * " & sFrom
        sSql = sSql & " ORDER BY raiCodEmpresa, raiNroFilial, "
        sSql = sSql & " raiInscrVinc, raiPisPasep ASC"
        dsetrai = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", 2, "Inicializando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, "", 0)

        'Classificacao
        iFlgIni = 0
        ' iNroPrefixo restarts at -1 at each new branch. It, filial_ant and sVincAnt are
        ' form-level.
        iNroPrefixo = -1
        sVincAnt = ""
        filial_ant = 0

        Do While Not dsetrai.EOF

            ' On the first row of a company, record 0 is written once per run in global mode
            ' (guarded by IdReg0) or once per company otherwise, followed by record 1. A new
            ' branch resets iNroPrefixo and writes record 1, and a new inscription within the same
            ' branch also writes record 1.
            If iFlgIni = 0 Then
                iFlgIni = 1
                If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                    If IdReg0 = 0 Then
                        iRetFunc = fGeraReg0()
                        If iRetFunc = -1 Then GoTo FimExecucao
                        IdReg0 = 1
                    End If
                Else
                    iRetFunc = fGeraReg0()
                    If iRetFunc = -1 Then GoTo FimExecucao
                End If

                iRetFunc = fGeraReg1()
                If iRetFunc = -1 Then GoTo FimExecucao

                filial_ant = dsetrai.Fields("raiNroFilial").Value
                sCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
                iNroFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
                sVincAnt = dsetrai.Fields("raiInscrVinc").Value
            Else
                If dsetrai.Fields("raiNroFilial").Value <> filial_ant Then
                    iNroPrefixo = -1
                    iRetFunc = fGeraReg1()
                    If iRetFunc = -1 Then GoTo FimExecucao
                    filial_ant = dsetrai.Fields("raiNroFilial").Value
                    sCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
                    iNroFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
                    sVincAnt = dsetrai.Fields("raiInscrVinc").Value
                Else
                    If dsetrai.Fields("raiInscrVinc").Value <> sVincAnt Then
                        iRetFunc = fGeraReg1()
                        If iRetFunc = -1 Then GoTo FimExecucao
                        sCodEmpAnt = dsetrai.Fields("raiCodEmpresaAnt").Value
                        iNroFilAnt = dsetrai.Fields("raiNroFilialAnt").Value
                        sVincAnt = dsetrai.Fields("raiInscrVinc").Value
                    End If
                End If
            End If

            ' Volume split: when UltTipo is 2, the destination is not opMgDest(0) and more than
            ' 4500 records have gone to the current file, record 9 closes that file. Final1 then
            ' opens the next file and returns to RetFinal1, where records 0 and 1 restart it.
            ' UltTipo is a different variable from the local iUltTipo that Final1 sets.
            If UltTipo = 2 Then
                If Not opMgDest(0).Value Then
                    If vrRegDisq > 4500 Then
                        iRetFunc = fGeraReg9()
                        If iRetFunc = -1 Then
                            GoTo FimExecucao
                        End If
                        GoTo Final1
RetFinal1:
                        ' iUltTipo -1 means the user cancelled the disk change. The file is
                        ' already closed, so the run ends.
                        If iUltTipo = -1 Then
                            GoTo FimExecucao
                        End If
                        iRetFunc = fGeraReg0()
                        If iRetFunc = -1 Then GoTo FimExecucao

                        iRetFunc = fGeraReg1()
                        If iRetFunc = -1 Then GoTo FimExecucao
                    End If
                End If
            End If

            ' Only rows with Negativa 0 produce a record 2.
            If dsetrai.Fields("raiNegativa").Value = 0 Then

                iRetFunc = fGeraReg2()
                If iRetFunc = -1 Then
                    GoTo FimExecucao
                End If

            End If

            lContReg = lContReg + 1

            iResp = CR77LibView.CR_fSetProgresso("Geração RAIS...", _
                           1, _
                           "Processando...Empresa " & dsetrai.Fields("raiCodEmpresa").Value, _
                           "Fase 4/4", _
                            CShort(lContReg * fatorProgresso))

            dsetrai.MoveNext()
            DoEvents6()
        Loop

TrailRais:

        ' Global mode loops to ProxEmp until the company list is exhausted, and ProxEmp then jumps
        ' to Final.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            GoTo ProxEmp
        End If

Final:
        ' Record 9 ends the file once at the end of the run, after the last company in global
        ' mode.
        iRetFunc = fGeraReg9()
        If iRetFunc = -1 Then
            GoTo FimExecucao
        End If

FimExecucao:

        ' Shared exit for success and every abort: progress is reset, and the file is closed if
        ' ArqSeq says it is open.
        CR77Lib.CR_sResetProgresso()
        Me.Refresh()
        If ArqSeq = -1 Then FileClose6(ArqMagto)

        Me.MousePointer = 0

        Exit Sub

L73:

        ' Error 32755, raised when the save dialog is cancelled, ends the handler after resetting
        ' the pointer.
        If Err.Number = 32755 Then
            Me.MousePointer = 0
            Exit Sub
        End If

        ' Drive errors 71 and 76 on a later volume end the run through FimExecucao. On the first
        ' volume they resume at L24.
        If iNroSeqArq > 1 Then
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Geração RAIS: " & "Rotina Principal " & " Ln.: " & Erl())
                GoTo FimExecucao
            ElseIf Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Geração RAIS: " & "Rotina Principal " & " Ln.: " & Erl())
                GoTo FimExecucao
            End If
        Else
            If Err.Number = 71 Then
                MsgBox6("Unidade não preparada!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Geração RAIS: " & "Rotina Principal " & " Ln.: " & Erl())
                Resume L24
            ElseIf Err.Number = 76 Then
                MsgBox6("Caminho inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Geração RAIS: " & "Rotina Principal " & " Ln.: " & Erl())
                Resume L24
            End If
        End If

        ' Other errors go to CR_TrataErros. Retry runs the failing statement again, ignore
        ' continues after it, and any other answer resets progress and leaves through FimExecucao.
        iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, ("Geração RAIS: " & "Rotina Principal " & " Ln.: " & Erl()))

        Select Case iResp

            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select

        CR77Lib.CR_sResetProgresso()
        Resume FimExecucao

        Resume
Final1:
        ' Reached only from the volume split inside phase 4. The current file is closed, and with
        ' opMgDest(2) the user is asked for another diskette; Cancel sets iUltTipo to -1 and skips
        ' the reopen.
        If ArqSeq = -1 Then FileClose6(ArqMagto)
        ArqSeq = 0
        If opMgDest(2).Value Then
            iResp = MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
            If iResp = MsgBoxResult.Cancel Then
                iUltTipo = -1
                GoTo Final2
            Else
                iUltTipo = 0
            End If
        Else
            iUltTipo = 0
        End If

        ' Only opMgDest(1) and opMgDest(2) reach here. Under opMgDest(1), the last three
        ' characters are replaced by the new number, so RAIS2015.txt.001 becomes RAIS2015.txt.002.
        ' Under opMgDest(2), the same name is opened on the new disk.
        iNroSeqArq = iNroSeqArq + 1

        If opMgDest(1).Value Then
            sNomeArq = VB.Mid(sNomeArq, 1, Len6(sNomeArq) - 3)
            sNomeArq = sNomeArq & Format6(iNroSeqArq, "000")
        End If

        ArqMagto = FreeFile6(0)
        FileOpen6(ArqMagto, sNomeArq, OpenMode.Output, OpenAccess.Default, OpenShare.Default, 551)

        ArqSeq = -1

        ' vrRegDisq restarts for the new file. This handler only resets it; its growth toward 4500
        ' happens outside this handler.
        vrRegDisq = 0

Final2:
        ' Final2 returns to RetFinal1 whether or not a new file was opened.
        GoTo RetFinal1
    End Sub
End Class
