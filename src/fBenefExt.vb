' Maintains external beneficiaries, each identified by company, year, branch, the txCdRetIR code
' and a number, together with the monthly rubric values recorded for each. oBenExtHd loads, saves
' and deletes the beneficiary and fills the name, person type and CPF or CGC boxes, and
' smostragrid reads the monthly rows through oBenExtDt into grCot. sOper holds the screen mode:
' the insert paths set "I", user edits caught by the Change and Click handlers set "A", deletion
' sets "E", and the save and cancel paths reset it to empty. The lfLoading, lfLoadCPF and
' lfLoadCGC flags are raised around programmatic field updates so those updates do not switch the
' screen into "A". Changing the year, branch or number outside a mode clears the screen, so the
' key fields must be set before Mostra loads anything.
Imports VBLibrary
Imports VBLibrary.VBRUN
Imports CRToolBar80

''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
'Sistema..............: Cadastro Unico
'Modulo...............: Mãe
'Componente...........: fBenefExt
'Chamada de...........: Menu
'Responsabilidade.....: Recebe dados da tela e chama objetos de dados da Classe
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
Friend Class fBenefExt
	Inherits VBLibrary.VB6Form

''' <summary>
''' Carries the key fields (company, year, branch, txCdRetIR code, number) plus NomeBenef,
''' TipoPessoa, CPF and CGC. Callers set the keys, call MontaSet, Salva or Exclui, then read
''' Retorno, which every check in this form treats as success only when it is 0.
''' </summary>
Dim oBenExtHd As New oBenefExtHd
''' <summary>
''' Uses the same keys as oBenExtHd plus MesRef, CodigoRubrica and VALOR. MontaSet followed by
''' LeProximo while Retorno stays 0 walks the monthly rows. TotalSet is True for the
''' whole-beneficiary delete, which sends no month or rubric, and False for the single-row delete,
''' which does.
''' </summary>
Dim oBenExtDt As New oBenefExtDt

''' <summary>
''' Display format and edit mask for the CGC box, filled from CR_fGetMascEdicao in Form_Load. Format
''' is applied when a stored value is shown; txeCGC_GotFocus clears Format and applies the Mask for
''' typing.
''' </summary>
Dim CGCFormat As String = ""
Dim CGCMask As String = ""
''' <summary>
''' Same pair for the CPF box, applied the same way by the load paths and txeCPF_GotFocus.
''' </summary>
Dim CPFFormat As String = ""
Dim CPFMask As String = ""


''' <summary>
''' Screen mode shared by every handler. "A" blocks the key-field handlers and form closing with a
''' warning, "I" makes those handlers return silently, and empty lets key changes clear the screen.
''' </summary>
Dim sOper As String = ""

''' <summary>
''' While set, txNomeBenef_Change and opTpPess_Click do not switch to "A"; lfLoadCPF and lfLoadCGC
''' do the same for the two masked boxes. These are Short, so True stores -1 and Not -1 is 0; Not
''' works bitwise, so a value such as 1 would give -2 and the handlers would see the flag as clear.
''' Assign only True or False.
''' </summary>
Dim lfLoading As Short
Dim lfLoadCPF As Short
Dim lfLoadCGC As Short

''' <summary>
''' Privilege set read in Form_Load and passed to CR_f76ChecaUsrPriv before each insert, save and
''' delete.
''' </summary>
Dim lsUsrPrivInd As String = ""

<System.Diagnostics.DebuggerNonUserCode()> _
Public Sub New()
    MyBase.New()
    InitializeComponents()
End Sub

<System.Diagnostics.DebuggerNonUserCode()> _
Protected Overrides Sub InitializeComponents()
    MyBase.ObjectIsInitializing = True
    InitializeComponent()
    cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_001, cmdPLst_000, cmdPLst_002})
    opTpPess = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpPess_001, opTpPess_000})
    MyBase.ObjectIsInitializing = False
End Sub

''' <summary>
''' Returns the beneficiary area to its empty state. It disables the delete button, selects the
''' first person type, locks the type and detail frames, and clears the number, name and both masked
''' boxes. Each masked box has its Mask cleared before its Text. The flags stay raised throughout,
''' so none of the resulting Change or Click events moves the screen into "A". They are lowered only
''' at the end.
''' </summary>
Private Sub sDesabilitaTela()

   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True
   
   CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatDisabled)

   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True
   opTpPess(0).Value = True
   frTpPess.Enabled = False
   

   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True
   txNroMatric.Text = ""
   
   
   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True
   txNomeBenef.Text = ""
   
   
   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True

   txeCGC.Mask = ""
   
   
   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True

   txeCGC.Text = ""
   
   
   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True

   txeCPF.Mask = ""
  
   
   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True

   txeCPF.Text = ""
   
   
   lfLoading = True
   lfLoadCPF = True
   lfLoadCGC = True

   frBenefDet.Enabled = False
   
   ' Lowered here so user edits made after the reset are detected again.
   lfLoading = False
    lfLoadCPF = False
    lfLoadCGC = False

End Sub

''' <summary>
''' Changing the branch invalidates the loaded beneficiary. In "A" the user is warned and nothing is
''' cleared, so pending edits survive. In "I" the change is accepted silently. Otherwise the
''' beneficiary fields, grid and monthly entry boxes are all cleared.
''' </summary>
Private Sub cbFilial_Click() Handles cbFilial.Click

    If sOper = "A" Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO202, vbInformation, "Crítica")
        Exit Sub
    End If
    
    If sOper = "I" Then
        Exit Sub
    End If
    
   
    Call sDesabilitaTela()
    
    Call CRObsoletas.CR_sLimpaGrid(grCot)
    
    txMesRef.Text = ""
    txRub.Text = ""
    txVal.Text = ""
    cmdExclui.Enabled = False
    
    frBenefDet.Enabled = False

End Sub


''' <summary>
''' Deletes the one monthly row shown in the entry boxes, which grCot_Click fills, then reloads the
''' grid. A delete-privilege check comes first, then a Yes/No confirmation whose default button is
''' No. Every path past the privilege check reaches Control_L0, including a declined confirmation
''' and an error that is not retried. So the entry boxes are cleared and the button disabled each
''' time.
''' </summary>
Private Sub cmdExclui_Click() Handles cmdExclui.Click
Dim lretorno As Short

On Error GoTo Control_Err

    
    If CR77Lib.CR_f76ChecaUsrPriv(lsUsrPrivInd, CRSegMgr80.crEnumPrivilegios.PRIV_EXCLUSAO, 0) = False Then Exit Sub

    If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO12, vbQuestion + vbYesNo + vbDefaultButton2, "Exclusão de Ocorrência") = vbYes Then
        
        Me.MousePointer = MousePointerConstants.vbHourglass
                
        With oBenExtDt
            .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
            .AnoRef = txeAnoRef.Text
            .NroFilial = cbFilial.Text
            .CodRetencao = txCdRetIR.Text
            ' CInt raises an error for non-numeric text, which Control_Err handles.
            .CodBenefExt = CInt(txNroMatric.Text)
            .MesRef = txMesRef.Text
            .CodigoRubrica = txRub.Text
            ' False together with the month and rubric set above limits the delete to one row; the
            ' whole-beneficiary delete uses True instead.
            .TotalSet = False
            .Exclui()
        End With
        
        Call smostragrid()
    
    End If

Control_L0:
    Me.MousePointer = MousePointerConstants.vbDefault
    
    txMesRef.Text = ""
    txRub.Text = ""
    txVal.Text = ""
    txMesRef.SetFocus()
    cmdExclui.Enabled = False
    
    Exit Sub
    
Control_Err:
        ' CR_TrataErros returns the user's choice: vbRetry repeats the failing statement, and any
        ' other answer goes on to Control_L0 for the cleanup.
        lretorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Exclusão")
        If lretorno = vbRetry Then Resume
        Me.MousePointer = MousePointerConstants.vbDefault
        Resume Control_L0
   
End Sub

''' <summary>
''' Saves one monthly row after checks that stop at the first failure and focus the bad box. Month
''' must be 1 to 12, so "13" or "0" is rejected. Rubric must be numeric, nonzero and present under
''' CR77Lib.P_EmpRubrica. Value must be numeric. A blank value is replaced by zero formatted as
''' #,##0.00 before saving.
''' </summary>
Private Sub cmdGrava_Click() Handles cmdGrava.Click
     
     
     If CR77Lib.CR_f76ChecaUsrPriv(lsUsrPrivInd, CRSegMgr80.crEnumPrivilegios.PRIV_ALTERACAO, 0) = False Then Exit Sub

     
     If Val(Trim(txMesRef.Text)) < 1 Or Val(Trim(txMesRef.Text)) > 12 Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
        txMesRef.SetFocus()
        Exit Sub
     End If
     
     If VB6Methods.IsNumeric6(txRub.Text) = False Or Val(txRub.Text) = 0 Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO47, vbCritical, "Crítica")
        txRub.SetFocus()
        Exit Sub
     End If
         
     ' The rubric is checked against CR77Lib.P_EmpRubrica, the same company used by the rubric
     ' list and grid lookups, not the login company.
     If CR77Lib.oModObj.CR_fExisteRubrica(CR77Lib.P_EmpRubrica, txRub.Text) = False Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO93, vbCritical, "Crítica")
        txRub.SetFocus()
        Exit Sub
     End If
     
     If txVal.Text = "" Then
        txVal.Text = VB6Methods.Format6(0.0, "#,##0.00", 0, 0)
     Else
        If VB6Methods.IsNumeric6(txVal.Text) = False Then
           Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
           txVal.SetFocus()
           Exit Sub
        End If
     End If
     
     ' From here a raised error skips only the failing statement, so the grid refresh, button
     ' disable and refocus still run; sGravaLanc reports its own errors first.
     On Error Resume Next
     
     Call sGravaLanc()
     
     Call smostragrid()
     
     cmdExclui.Enabled = False
     txMesRef.SetFocus()
    

End Sub

''' <summary>
''' Loads the beneficiary for the current keys and then its monthly rows. Year must be 1900 to 9999
''' (Val("85") gives 85 and fails), the txCdRetIR code must be nonblank, and the number must be
''' numeric and nonzero. PL1_Change also calls this after a number is picked.
''' </summary>
Private Sub cmdMostra_click() Handles cmdMostra.Click
    
    If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
        txeAnoRef.SetFocus()
        Exit Sub
    End If
    
    If Trim(txCdRetIR.Text) = "" Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO293, vbInformation, "Crítica")
        cmdPLst(0).SetFocus()
        Exit Sub
    End If
    
    If VB6Methods.IsNumeric6(Trim(txNroMatric.Text)) = False Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO13, vbInformation, "Crítica")
        txNroMatric.SetFocus()
        Exit Sub
    End If
    
    If Val(txNroMatric.Text) = 0 Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO13, vbInformation, "Crítica")
        txNroMatric.SetFocus()
        Exit Sub
    End If
    
On Error GoTo Control_Err
    
    Me.MousePointer = MousePointerConstants.vbHourglass
    
    ' Raised so that filling the name, option and masked boxes below does not mark the screen as
    ' edited.
    lfLoading = True
    lfLoadCPF = True
    lfLoadCGC = True
    
    With oBenExtHd
        .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
        .AnoRef = txeAnoRef.Text
        .NroFilial = cbFilial.Text
        .CodRetencao = txCdRetIR.Text
        .CodBenefExt = CInt(txNroMatric.Text)
        .MontaSet()
    End With
    
    ' A nonzero Retorno means no beneficiary for these keys. The screen is reset and the mode
    ' cleared, so a stale mode cannot block the next lookup.
    If oBenExtHd.Retorno <> 0 Then
        Me.MousePointer = MousePointerConstants.vbDefault
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO45, vbInformation, "Crítica")
        
        Call sDesabilitaTela()
    
        txNroMatric.SetFocus()

        lfLoading = False
        lfLoadCPF = False
        lfLoadCGC = False
        sOper = ""
        Exit Sub
    End If

    txNomeBenef.Text = oBenExtHd.NomeBenef
    frTpPess.Enabled = True
    ' TipoPessoa 1 shows the CPF box and any other value shows the CGC box. The Mask is cleared
    ' and Format applied so the stored digits display formatted, and a database null becomes an
    ' empty box.
    If oBenExtHd.TipoPessoa = 1 Then
        opTpPess(0).Value = True
        txeCPF.Mask = ""
        txeCPF.Format = CPFFormat
        txeCPF.Text = If(IsDBNull(oBenExtHd.CPF), "", oBenExtHd.CPF)
    Else
        opTpPess(1).Value = True
        txeCGC.Mask = ""
        txeCGC.Format = CGCFormat
        txeCGC.Text = If(IsDBNull(oBenExtHd.CGC), "", oBenExtHd.CGC)
    End If

    ' Delete is enabled only after a successful load; sDesabilitaTela and txNroMatric_Change
    ' disable it again.
    CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatEnabled)
    
    frBenefDet.Enabled = True
    
    lfLoading = False
    lfLoadCPF = False
    lfLoadCGC = False

    
    ' smostragrid reuses the same keys, so the grid always matches the beneficiary just shown.
    Call smostragrid()

    sOper = ""
    Me.MousePointer = MousePointerConstants.vbDefault
    
    Exit Sub

' Errors here are reported once with no retry, and the routine ends with the flags and mode as
' they stood.
Control_Err:
        Me.MousePointer = MousePointerConstants.vbDefault
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca")
End Sub

''' <summary>
''' Reminds the user that edits in mode "A" are still pending before another lookup.
''' </summary>
Private Sub cmdMostra_GotFocus() Handles cmdMostra.GotFocus
    
    If sOper = "A" Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO202, vbInformation, "Crítica")
    End If

End Sub

''' <summary>
''' Runs the beneficiary operations by Index: 1 starts an insert, 2 deletes, 3 cancels, 4 saves and
''' 5 opens fBenefExtImp. It mirrors the toolbar cases but leaves toolbar button states untouched.
''' The error handler calls it with 3 to restore the screen after a failed save.
''' </summary>
Private Sub cmdOper_Click(ByRef Index As Short)

Dim lretorno As Short
Dim CpfAux As String = ""

On Error GoTo Control_Err


    Select Case Index
        Case 1
            
            If CR77Lib.CR_f76ChecaUsrPriv(lsUsrPrivInd, CRSegMgr80.crEnumPrivilegios.PRIV_ALTERACAO, 0) = False Then Exit Sub

            Me.MousePointer = MousePointerConstants.vbHourglass

            Call CRObsoletas.CR_sLimpaGrid(grCot)
                
            ' The mode is set to "I" before the fields are cleared, so txNroMatric_Change returns
            ' early instead of resetting the screen. The raised flags keep the other Change
            ' handlers quiet.
            sOper = "I"
            lfLoading = True
            lfLoadCPF = True
            lfLoadCGC = True
            frBenefDet.Enabled = False
            frTpPess.Enabled = True
            opTpPess(0).Value = True
            txNomeBenef.Enabled = True
            txeCGC.Mask = ""
            txeCPF.Mask = ""
            txNroMatric.Text = ""
            txNomeBenef.Text = ""
            txeCGC.Text = ""
            txeCPF.Text = ""
            cmdPLst(0).Enabled = True
            txNroMatric.SetFocus()
            lfLoading = False
            lfLoadCPF = False
            lfLoadCGC = False

            Me.MousePointer = MousePointerConstants.vbDefault

        Case 2
            If CR77Lib.CR_f76ChecaUsrPriv(lsUsrPrivInd, CRSegMgr80.crEnumPrivilegios.PRIV_EXCLUSAO, 0) = False Then Exit Sub

            If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO12, vbQuestion + vbYesNo + vbDefaultButton2, "Exclusão") = vbYes Then
                Me.MousePointer = MousePointerConstants.vbHourglass
                sOper = "E"
                
                ' Monthly rows go first, with TotalSet True and no month or rubric, so every row
                ' for the beneficiary is removed before its header.
                With oBenExtDt
                    .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                    .AnoRef = txeAnoRef.Text
                    .NroFilial = cbFilial.Text
                    .CodRetencao = txCdRetIR.Text
                    .CodBenefExt = CInt(txNroMatric.Text)
                    .TotalSet = True
                    .Exclui()
                End With
                
                
                ' If the row delete reports a nonzero Retorno, the routine stops before the header
                ' delete, so a header is never removed after a failed row delete.
                If oBenExtDt.Retorno <> 0 Then
                    Me.MousePointer = MousePointerConstants.vbDefault
                    Exit Sub
                End If
                    
                    
                With oBenExtHd
                    .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                    .AnoRef = txeAnoRef.Text
                    .NroFilial = cbFilial.Text
                    .CodRetencao = txCdRetIR.Text
                    .CodBenefExt = CInt(txNroMatric.Text)
                    .Exclui()
                End With
                
                If oBenExtHd.Retorno <> 0 Then
                    Me.MousePointer = MousePointerConstants.vbDefault
                    Exit Sub
                End If
                    
                ' Flags are raised before the cleared values are written, so the Change handlers
                ' do not mark an edit.
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True

                Me.MousePointer = MousePointerConstants.vbDefault

                txNroMatric.Text = ""
                opTpPess(0).Value = True
                txNomeBenef.Text = ""
                txeCGC.Mask = ""
                txeCGC.Text = ""
                txeCPF.Mask = ""
                txeCPF.Text = ""
                frBenefDet.Enabled = False
                txNroMatric.SetFocus()
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True

            End If
        Case 3
            Me.MousePointer = MousePointerConstants.vbHourglass
            
            lfLoading = True
            lfLoadCPF = True
            lfLoadCGC = True

            ' Cancel depends on the mode. "I" discards the new record. "A" reloads the stored
            ' values through MontaSet, discarding the edits, and if the reload fails it clears and
            ' locks the beneficiary area. Any other mode only lowers the flags and resets the
            ' mode.
            If sOper = "I" Then
                txNomeBenef.Text = ""
                txeCGC.Mask = ""
                txeCGC.Text = ""
                txeCPF.Mask = ""
                txeCPF.Text = ""
                opTpPess(0).Value = True
                txNroMatric.Text = ""
                txNroMatric.SetFocus()
            ElseIf sOper = "A" Then

                With oBenExtHd
                    .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                    .AnoRef = txeAnoRef.Text
                    .NroFilial = cbFilial.Text
                    .CodRetencao = txCdRetIR.Text
                    .CodBenefExt = CInt(txNroMatric.Text)
                    .MontaSet()

                End With

                ' Retorno 0 means the stored record was found; its values are written while the
                ' flags are still raised.
                If oBenExtHd.Retorno = 0 Then
                    txNomeBenef.Text = oBenExtHd.NomeBenef
                    If oBenExtHd.TipoPessoa = 1 Then
                        opTpPess(0).Value = True
                        txeCPF.Mask = ""
                        txeCPF.Format = CPFFormat
                        txeCPF.Text = If(IsDBNull(oBenExtHd.CPF), "", oBenExtHd.CPF)
                    Else
                        opTpPess(1).Value = True
                        txeCGC.Mask = ""
                        txeCGC.Format = CGCFormat
                        txeCGC.Text = If(IsDBNull(oBenExtHd.CGC), "", oBenExtHd.CGC)
                    End If
                
                    frBenefDet.Enabled = True
                    
                    Call smostragrid()

                Else
                    opTpPess(0).Value = True
                    txNomeBenef.Text = ""
                    txeCGC.Mask = ""
                    txeCGC.Text = ""
                    txeCPF.Mask = ""
                    txeCPF.Text = ""
                    frTpPess.Enabled = False
                    txNomeBenef.Enabled = False
                    frBenefDet.Enabled = False

                    txNroMatric.Text = ""
                    txNroMatric.SetFocus()

                End If
            End If
            lfLoading = False
            lfLoadCPF = False
            lfLoadCGC = False

            sOper = ""
            Me.MousePointer = MousePointerConstants.vbDefault

        ' Saves the beneficiary after the same key checks as Mostra, plus a nonblank name. For
        ' person type 1, a CPF of 11 characters that passes CR_fCalcDgCPF goes straight through.
        ' Any other length, such as 10, or a failed check raises a Yes/No question defaulting to
        ' No, and only Yes continues. For the other type, a nonempty CGC is enough.
        Case 4

            If CR77Lib.CR_f76ChecaUsrPriv(lsUsrPrivInd, CRSegMgr80.crEnumPrivilegios.PRIV_ALTERACAO, 0) = False Then Exit Sub

            If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
                lretorno = CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
                txeAnoRef.SetFocus()
                Exit Sub
            End If

            If Trim(txCdRetIR.Text) = "" Then
                lretorno = CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO293, vbInformation, "Crítica")
                cmdPLst(0).SetFocus()
                Exit Sub
            End If

            If VB6Methods.IsNumeric6(Trim(txNroMatric.Text)) = False Then
                lretorno = CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO13, vbInformation, "Crítica")
                txNroMatric.SetFocus()
                Exit Sub
            End If

            If Val(txNroMatric.Text) = 0 Then
                lretorno = CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO13, vbInformation, "Crítica")
                txNroMatric.SetFocus()
                Exit Sub
            End If

            If Trim(txNomeBenef.Text) = "" Then
                lretorno = CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbInformation, "Crítica")
                txNomeBenef.SetFocus()
                Exit Sub
            End If

            If opTpPess(0).Value = True Then
                CpfAux = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
                
                If VB6Methods.Len6(CpfAux) = 11 Then
                    If (CR77Lib.oLib.CR_fCalcDgCPF(CpfAux) = False) Then
                        If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO276, vbQuestion + vbYesNo + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                            txeCPF.SetFocus()
                            Exit Sub
                        End If
                    End If
                Else
                    If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO276, vbQuestion + vbYesNo + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
                    lretorno = CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbInformation, "Crítica")
                    txeCGC.SetFocus()
                    Exit Sub
                End If


            End If

            Me.MousePointer = MousePointerConstants.vbHourglass

            With oBenExtHd
                .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                .AnoRef = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
                .NroFilial = cbFilial.Text
                .CodRetencao = txCdRetIR.Text
                .CodBenefExt = CInt(txNroMatric.Text)
                .NomeBenef = txNomeBenef.Text
                If opTpPess(0).Value = True Then
                    .TipoPessoa = 1
                Else
                    .TipoPessoa = 2
                End If
                ' Both documents are sent whatever the type. opTpPess_Click clears the box of the
                ' type not chosen, so the unused one is normally empty.
                .CGC = CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC)
                .CPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
                ' Salva receives 1 when the screen is in insert mode and 2 otherwise.
                .Salva(If(sOper = "I", 1, 2))
            End With

            ' The detail frame opens after the first save, so monthly rows can be added to a
            ' beneficiary only once it exists.
            frBenefDet.Enabled = True
            Call smostragrid()

            sOper = ""
            Me.MousePointer = MousePointerConstants.vbDefault

        Case 5
            Me.MousePointer = MousePointerConstants.vbHourglass
            
            My.Forms.fBenefExtImp.Show(0, Nothing)
            Me.Refresh()

            Me.MousePointer = MousePointerConstants.vbDefault
            
    End Select

Control_Exit:

   
    Exit Sub
' For a failed save, vbRetry repeats the statement. Any other answer runs index 3, which uses the
' still-set mode to clear a new record or reload the stored one. Delete and print errors are only
' reported. Other indexes reset the pointer without a message.
Control_Err:
        Select Case Index
            Case 4
                lretorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Atualização")
                If lretorno = vbRetry Then Resume

                Call cmdOper_Click(3)
                Exit Sub
            Case 2
                lretorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Exclusão")
            Case 5
                lretorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Impressão")
        End Select
        Me.MousePointer = MousePointerConstants.vbDefault
        
        Exit Sub

End Sub

''' <summary>
''' Configures PL1 for the button pressed and activates it. PL1_Change receives the same Index as
''' Indice and applies the result. Indexes 0 and 1 are refused in "A" and "I", and otherwise clear
''' the beneficiary area and grid first, because the chosen value replaces a key.
''' </summary>
Private Sub cmdPLst_Click(ByRef Index As Short)
Dim lsWhere As String = ""

  Me.MousePointer = MousePointerConstants.vbHourglass

  PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
  PL1.DBConexao = CR77LibLogin.HSIS.BDConexao

  PL1.Indice = Index
  PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLPadrao

  Select Case Index
    Case 0
        If sOper = "A" Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO202, vbInformation, "Crítica")
                Exit Sub
            ElseIf sOper = "I" Then
                Me.MousePointer = MousePointerConstants.vbDefault
                Exit Sub
            End If
    
    
                Call sDesabilitaTela()
                
                Call CRObsoletas.CR_sLimpaGrid(grCot)
                
                txMesRef.Text = ""
                txRub.Text = ""
                txVal.Text = ""
                cmdExclui.Enabled = False
                
                frBenefDet.Enabled = False
      
      ' Index 0 switches to the table type with the fixed "CDRETIR" value, instead of the default
      ' type used by the other two lists.
      PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLTabela
      PL1.Titulo = "Cód. de Retenção IRRF"
      PL1.Sql = "CDRETIR"
      
    Case 1
        If sOper = "A" Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO202, vbInformation, "Crítica")
                Exit Sub
            ElseIf sOper = "I" Then
                Me.MousePointer = MousePointerConstants.vbDefault
                Exit Sub
            End If
    
    
                Call sDesabilitaTela()
                
                Call CRObsoletas.CR_sLimpaGrid(grCot)
                
                txMesRef.Text = ""
                txRub.Text = ""
                txVal.Text = ""
                cmdExclui.Enabled = False
                
                frBenefDet.Enabled = False
                
                
                ' The beneficiary list is filtered by year and the txCdRetIR code, so both must be
                ' valid before it opens.
                If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
                    Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
                    txeAnoRef.SetFocus()
                    Me.MousePointer = MousePointerConstants.vbDefault
                    Exit Sub
                End If
                
                If Trim(txCdRetIR.Text) = "" Then
                    Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO293, vbCritical, "Crítica")
                    cmdPLst(0).SetFocus()
                    Me.MousePointer = MousePointerConstants.vbDefault
                    Exit Sub
                End If
                
                
                PL1.Titulo = "Benef. Externos"
                PL1.Campo1 = "behCodBenefExt"
                PL1.Campo2 = "behNomeBenef"
            
                ' Quotes in text values are doubled, so O'B becomes O''B inside the literal. The
                ' year passes through Val and becomes a bare number, for example behAnoRef=2020.
                ' The branch is appended as the combo text.
                lsWhere = "BENEF_EXT_HEADER WHERE behCodEmpresa='" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
                lsWhere = lsWhere & " AND behAnoRef=" & Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef))
                lsWhere = lsWhere & " AND behCodRetencao='" & Replace(txCdRetIR.Text, "'", "''") & "'"
                lsWhere = lsWhere & " AND behNroFilial=" & cbFilial.Text
            
                PL1.Sql = lsWhere
                PL1.SqlOrdCod = "ORDER BY behCodBenefExt ASC"
                PL1.SqlOrdAlfa = "ORDER BY behNomeBenef ASC"
            
    Case 2
        PL1.Titulo = "Rubricas"
        PL1.Campo1 = "rubCodigoRubrica"
        PL1.Campo2 = "rubDenominacao"
        ' Lists only rubrics with rubHabilitada 0 or NULL under CR77Lib.P_EmpRubrica, matching the
        ' company used by CR_fExisteRubrica.
        PL1.Sql = "RUBRICA WHERE rubCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "' AND (rubHabilitada=0 OR rubHabilitada is NULL)"
        PL1.SqlOrdCod = "ORDER BY rubCodigoRubrica ASC"
        PL1.SqlOrdAlfa = "ORDER BY rubDenominacao ASC"
    
        
  End Select
  
  PL1.Ativa()


End Sub

''' <summary>
''' Dispatches toolbar buttons by Key. Unlike cmdOper_Click, each case also sets the toolbar buttons
''' to match the new mode. Any raised error is shown by CR_ExibeErros, and the routine leaves
''' through Control_Exit with the pointer reset.
''' </summary>
Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado

On Error GoTo Control_Err

    Dim lretorno As Short

    Dim CpfAux As String = ""


    Select Case button.Key
       Case "SAI"

            ' The form closes only when no mode is active, so pending inserts or edits must be
            ' saved or cancelled first.
            If sOper <> "" Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO202, vbInformation, "Crítica")
                Exit Sub
            Else
                VB6Methods.Unload6(Me)
                Exit Sub
            End If


        Case "INCLUI"

            ' Only the txCdRetIR list stays available during an insert (cmdPLst(0) is re-enabled
            ' below). The beneficiary list stays off until save or cancel.
            If CR77Lib.CR_f76ChecaUsrPriv(lsUsrPrivInd, CRSegMgr80.crEnumPrivilegios.PRIV_ALTERACAO, 0) = False Then Exit Sub

            cmdPLst(0).Enabled = False
            cmdPLst(1).Enabled = False
            Me.MousePointer = MousePointerConstants.vbHourglass

            Call CRObsoletas.CR_sLimpaGrid(grCot)

            sOper = "I"
            lfLoading = True
            lfLoadCPF = True
            lfLoadCGC = True
            
            ' In insert mode only save and cancel are enabled; insert, delete and print are off.
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatDisabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatDisabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatEnabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatEnabled)

            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatDisabled)

            frBenefDet.Enabled = False
            frTpPess.Enabled = True
            opTpPess(0).Value = True
            txNomeBenef.Enabled = True
            txeCGC.Mask = ""
            txeCPF.Mask = ""
            txNroMatric.Text = ""
            txNomeBenef.Text = ""
            txeCGC.Text = ""
            txeCPF.Text = ""
            cmdPLst(0).Enabled = True
            txNroMatric.SetFocus()
            lfLoading = False
            lfLoadCPF = False
            lfLoadCGC = False

            Me.MousePointer = MousePointerConstants.vbDefault

        Case "SALVA"

            ' Same checks, CPF confirmation and Salva call as cmdOper_Click index 4, followed by
            ' the toolbar reset to browse state.
            If CR77Lib.CR_f76ChecaUsrPriv(lsUsrPrivInd, CRSegMgr80.crEnumPrivilegios.PRIV_ALTERACAO, 0) = False Then Exit Sub

            If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
                txeAnoRef.SetFocus()
                Exit Sub
            End If

            If Trim(txCdRetIR.Text) = "" Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO293, vbInformation, "Crítica")
                cmdPLst(0).SetFocus()
                Exit Sub
            End If

            If VB6Methods.IsNumeric6(Trim(txNroMatric.Text)) = False Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO13, vbInformation, "Crítica")
                txNroMatric.SetFocus()
                Exit Sub
            End If

            If Val(txNroMatric.Text) = 0 Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO13, vbInformation, "Crítica")
                txNroMatric.SetFocus()
                Exit Sub
            End If

            If Trim(txNomeBenef.Text) = "" Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbInformation, "Crítica")
                txNomeBenef.SetFocus()
                Exit Sub
            End If


            If opTpPess(0).Value = True Then
                CpfAux = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
                
                If VB6Methods.Len6(CpfAux) = 11 Then
                    If (CR77Lib.oLib.CR_fCalcDgCPF(CpfAux) = False) Then
                        If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO276, vbQuestion + vbYesNo + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                            txeCPF.SetFocus()
                            Exit Sub
                        End If
                    End If
                Else
                    If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO276, vbQuestion + vbYesNo + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                        txeCPF.SetFocus()
                        Exit Sub
                    End If
                End If
            Else
                If CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC) = "" Then
                    Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbInformation, "Crítica")
                    txeCGC.SetFocus()
                    Exit Sub
                End If
            End If

            Me.MousePointer = MousePointerConstants.vbHourglass

            With oBenExtHd
                .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                .AnoRef = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
                .NroFilial = cbFilial.Text
                .CodRetencao = txCdRetIR.Text
                .CodBenefExt = CInt(txNroMatric.Text)
                .NomeBenef = txNomeBenef.Text
                If opTpPess(0).Value = True Then
                    .TipoPessoa = 1
                Else
                    .TipoPessoa = 2
                End If
                .CGC = CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC)
                .CPF = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
                .Salva(If(sOper = "I", 1, 2))
            End With

    
            ' After a save the toolbar returns to browse state and both list buttons are
            ' re-enabled.
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatEnabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatEnabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatDisabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatDisabled)

            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatEnabled)


            frBenefDet.Enabled = True

            cmdPLst(0).Enabled = True
            cmdPLst(1).Enabled = True
            Call smostragrid()

            sOper = ""
            Me.MousePointer = MousePointerConstants.vbDefault

        Case "EXCLUI"

            If CR77Lib.CR_f76ChecaUsrPriv(lsUsrPrivInd, CRSegMgr80.crEnumPrivilegios.PRIV_EXCLUSAO, 0) = False Then Exit Sub

            ' The confirmation defaults to No. The toolbar is set to browse state before the
            ' delete calls, so it stays that way even if one of them reports a nonzero Retorno.
            If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO12, vbQuestion + vbYesNo + vbDefaultButton2, "Exclusão") = vbYes Then
                Me.MousePointer = MousePointerConstants.vbHourglass
                sOper = "E"
                CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatEnabled)
                CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatEnabled)
                CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatDisabled)
                CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatDisabled)
                CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatEnabled)

                ' Rows are deleted before the header, and the header delete is skipped when the
                ' row delete reports failure, as in cmdOper_Click index 2.
                With oBenExtDt
                    .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                    .AnoRef = txeAnoRef.Text
                    .NroFilial = cbFilial.Text
                    .CodRetencao = txCdRetIR.Text
                    .CodBenefExt = CInt(txNroMatric.Text)
                    .TotalSet = True
                    .Exclui()
                End With

                If oBenExtDt.Retorno <> 0 Then
                    Me.MousePointer = MousePointerConstants.vbDefault
                    Exit Sub
                End If

                With oBenExtHd
                    .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                    .AnoRef = txeAnoRef.Text
                    .NroFilial = cbFilial.Text
                    .CodRetencao = txCdRetIR.Text
                    .CodBenefExt = CInt(txNroMatric.Text)
                    .Exclui()
                End With
                
                If oBenExtHd.Retorno <> 0 Then
                    Me.MousePointer = MousePointerConstants.vbDefault
                    Exit Sub
                End If
                
                ' Flags are re-raised around each cleared field so none of the Change handlers
                ' switches the mode to "A".
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True
                Me.MousePointer = MousePointerConstants.vbDefault

                txNroMatric.Text = ""
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True
                opTpPess(0).Value = True
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True
                txNomeBenef.Text = ""
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True
                txeCGC.Mask = ""
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True
                txeCGC.Text = ""
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True
                txeCPF.Mask = ""
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True
                txeCPF.Text = ""
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True

                frBenefDet.Enabled = False
                txNroMatric.SetFocus()
                lfLoading = True
                lfLoadCPF = True
                lfLoadCGC = True

            End If


        ' Restores the toolbar and both list buttons, then undoes the current mode as
        ' cmdOper_Click index 3 does. In "A" the reload runs only when the number is numeric,
        ' which keeps CInt from raising here.
        Case "CANCELA"
            Me.MousePointer = MousePointerConstants.vbHourglass
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatEnabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatDisabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatDisabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatDisabled)
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatEnabled)

            cmdPLst(0).Enabled = True
            cmdPLst(1).Enabled = True
            lfLoading = True
            lfLoadCPF = True
            lfLoadCGC = True

            If sOper = "I" Then
                txNomeBenef.Text = ""
                txeCGC.Mask = ""
                txeCGC.Text = ""
                txeCPF.Mask = ""
                txeCPF.Text = ""
                opTpPess(0).Value = True
                txNroMatric.Text = ""
                txNroMatric.SetFocus()
            ElseIf sOper = "A" Then
                If VB6Methods.IsNumeric6(txNroMatric.Text) Then
                    With oBenExtHd
                        .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                        .AnoRef = txeAnoRef.Text
                        .NroFilial = cbFilial.Text
                        .CodRetencao = txCdRetIR.Text
                        .CodBenefExt = CInt(txNroMatric.Text)
                        .MontaSet()
                    End With

                    ' When the reload fails, the beneficiary area is cleared and locked and the
                    ' number emptied, leaving the user to pick or type another.
                    If oBenExtHd.Retorno = 0 Then
                        txNomeBenef.Text = oBenExtHd.NomeBenef
                        If oBenExtHd.TipoPessoa = 1 Then
                            opTpPess(0).Value = True
                            txeCPF.Mask = ""
                            txeCPF.Format = CPFFormat
                            txeCPF.Text = If(IsDBNull(oBenExtHd.CPF), "", oBenExtHd.CPF)
                        Else
                            opTpPess(1).Value = True
                            txeCGC.Mask = ""
                            txeCGC.Format = CGCFormat
                            txeCGC.Text = If(IsDBNull(oBenExtHd.CGC), "", oBenExtHd.CGC)
                        End If
                    
                        frBenefDet.Enabled = True

                        Call smostragrid()
                    Else
                        opTpPess(0).Value = True
                        txNomeBenef.Text = ""
                        txeCGC.Mask = ""
                        txeCGC.Text = ""
                        txeCPF.Mask = ""
                        txeCPF.Text = ""
                        frTpPess.Enabled = False
                        txNomeBenef.Enabled = False
                        frBenefDet.Enabled = False
                        txNroMatric.Text = ""
                        txNroMatric.SetFocus()
                    End If
                End If
            End If
            lfLoading = False
            lfLoadCPF = False
            lfLoadCGC = False

            sOper = ""
            Me.MousePointer = MousePointerConstants.vbDefault


        Case "IMPRIME"
        
            Me.MousePointer = MousePointerConstants.vbHourglass
            
            ' Opens fBenefExtImp and refreshes this form behind it.
            My.Forms.fBenefExtImp.Show(0, Nothing)
            Me.Refresh()

            Me.MousePointer = MousePointerConstants.vbDefault

    End Select

Control_Exit:
    Me.MousePointer = MousePointerConstants.vbDefault

    Exit Sub


' CR_ExibeErros reports the error, and Resume Control_Exit always moves on to the pointer reset.
Control_Err:
    lretorno = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical, "Operação", 0)
    Resume Control_Exit
    Resume
End Sub

''' <summary>
''' Prepares the form in order. It sets up the toolbar and privileges, gives both data objects their
''' connection, lays out grCot, loads the CGC and CPF masks, fills the branch combo, and registers
''' the audit entry. A mask lookup returning above 0 shows a message and ends the load early, so the
''' branches are not loaded and no audit entry is made.
''' </summary>
Private Sub Form_Load() Handles MyBase.Load


    Call CR77Lib.setaHelpContextID(Me)
    Me.Icon = CType(CR77LibView.FMDI, VB6Form).Icon
    CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
    CRTBAR1.CR_SetBarra("1222201")
    
    lsUsrPrivInd = RALib.PE_Priv.BenefExt
    
    ' Both data objects must have BD and TipoBanco before any MontaSet, Salva or Exclui call.
    oBenExtHd.BD = CR77LibLogin.HSIS.BDConexao
    oBenExtHd.TipoBanco = CR77LibLogin.HSIS.BDClasse
    oBenExtDt.BD = CR77LibLogin.HSIS.BDConexao
    oBenExtDt.TipoBanco = CR77LibLogin.HSIS.BDClasse
                                      
    Me.Left = 45
    Me.Top = 45

    CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatEnabled)
    CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatEnabled)
    CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatDisabled)
    CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatDisabled)
    CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatDisabled)
    
    ' Four columns: month, rubric, denomination and value. Row count follows the control height,
    ' so a height of 2300 gives 10 rows, with row 0 used for headers.
    grCot.Cols = 4
    grCot.Rows = grCot.Height / 230
    
    grCot.set_FixedAlignment(0, 2)
    grCot.set_FixedAlignment(1, 2)
    grCot.set_FixedAlignment(2, 2)
    grCot.set_FixedAlignment(3, 2)
    
    grCot.set_ColWidth(0, 625)
    grCot.set_ColWidth(1, 875)
    grCot.set_ColWidth(2, 4250)
    grCot.set_ColWidth(3, 2250)
    
    grCot.Row = 0
    grCot.Col = 0
    grCot.Text = "Mês"
    grCot.Col = 1
    grCot.Text = "Rubrica"
    grCot.Col = 2
    grCot.Text = "Denominação"
    grCot.Col = 3
    grCot.Text = "Valor"
    
    ' Raised before the Format assignments below so they do not mark the CPF or CGC box as edited.
    lfLoadCPF = True
    lfLoadCGC = True
    
    ' CR_fGetMascEdicao receives CGCMask and CGCFormat, and a result above 0 is treated as
    ' failure.
    If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO30, vbInformation, "Crítica")
        Exit Sub
    Else
        txeCGC.Format = CGCFormat
        
    End If
    
    If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO32, vbInformation, "Crítica")
        Exit Sub
    Else
       txeCPF.Format = CPFFormat
    End If
    
    ' Fills cbFilial, whose text becomes NroFilial in every lookup and save.
    CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 0)
    
    lfLoading = True
    lfLoadCPF = True
    lfLoadCGC = True

    opTpPess(0).Value = True
    lblCdRet.Caption = ""
    frTpPess.Enabled = False
    sOper = ""

    lfLoading = False
    lfLoadCPF = False
    lfLoadCGC = False
    ' Recorded only when every step above succeeded.
    Call CR77Lib.oAudit.CR_Registra("Beneficiários Externos")

End Sub

Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
    
    On Error Resume Next
    Me.MousePointer = MousePointerConstants.vbHourglass
    Me.MousePointer = MousePointerConstants.vbDefault

End Sub

''' <summary>
''' Copies the clicked grid row into the entry boxes for editing or deleting. Setting Col and then
''' reading Text reads the clicked row. An empty month cell marks one of the spare rows beyond the
''' data, so delete stays disabled. Column 2 is not copied because smostragrid derives it from the
''' rubric.
''' </summary>
Private Sub grCot_Click() Handles grCot.Click
    
    grCot.Col = 0
    
    If grCot.Text = "" Then
        cmdExclui.Enabled = False
        grCot.HighLight = VBLibrary.MSFlexGridLib.HighLightSettings.flexHighlightNever
        txRub.SetFocus()
    Else
        cmdExclui.Enabled = True
        grCot.Col = 0
        txMesRef.Text = grCot.Text
        grCot.Col = 1
        txRub.Text = grCot.Text
        grCot.Col = 3
        txVal.Text = grCot.Text
        
        cmdGrava.SetFocus()
    End If

End Sub

''' <summary>
''' Enables only the box for the chosen person type and clears the other one, so a save never
''' carries both documents. Only lfLoading is checked here. The switch to "A" is skipped during
''' insert because "I" already covers the pending record.
''' </summary>
Private Sub opTpPess_Click(ByRef Index As Short)
    If opTpPess(0).Value = True Then    ' Pessoa Física
        lbCGC.Enabled = False
        txeCGC.Enabled = False
        lbCPF.Enabled = True
        txeCPF.Enabled = True
        txeCGC.Mask = ""
        txeCGC.Text = ""
    Else
        lbCGC.Enabled = True
        txeCGC.Enabled = True
        lbCPF.Enabled = False
        txeCPF.Enabled = False
        txeCPF.Mask = ""
        txeCPF.Text = ""
    End If

    If (Not lfLoading) And (sOper <> "I") Then
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatDisabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatDisabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatEnabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatEnabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatDisabled)
        sOper = "A"
    End If

End Sub

''' <summary>
''' Saves one monthly row using the beneficiary keys and the entry boxes. The value passes through
''' CR_fTrunca with 2 before being stored. On error, vbRetry repeats the statement, and any other
''' answer ends at Control_L0 with the pointer reset.
''' </summary>
Private Sub sGravaLanc()

Dim lretorno As Short

On Error GoTo Control_Err

    Me.MousePointer = MousePointerConstants.vbHourglass
    With oBenExtDt
        .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
        .AnoRef = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        .NroFilial = cbFilial.Text
        .CodRetencao = txCdRetIR.Text
        .CodBenefExt = CInt(txNroMatric.Text)
        .MesRef = txMesRef.Text
        .CodigoRubrica = txRub.Text
        .VALOR = CR77Lib.oLib.CR_fTrunca(VB6SpecialMethods.ByVal6(Of String)(txVal.Text), 2)
        .Salva()
    End With
    
Control_L0:
    Me.MousePointer = MousePointerConstants.vbDefault

    Exit Sub

Control_Err:
    lretorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação do Movimento")
    If lretorno = vbRetry Then Resume
    Resume Control_L0
End Sub

''' <summary>
''' Rebuilds grCot from oBenExtDt. It resets the rows, calls MontaSet for the current keys, then
''' writes one grid row per record until Retorno turns nonzero. If MontaSet fails, the grid stays
''' empty. Print is enabled even when no rows are found.
''' </summary>
Private Sub smostragrid()
Dim liaux As Short
Dim limaior As Short
Dim lretorno As Short

On Error GoTo Control_Err

    Me.MousePointer = MousePointerConstants.vbHourglass
    
    With grCot
        .Rows = 1
        ' Setting Rows to 1 first drops every old data row; the height then decides how many blank
        ' rows are shown, so a height of 2350 gives 10.
        .Rows = (.Height / 235)
    End With
    
    CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatEnabled)
    
    
    
    With oBenExtDt
        .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
        .AnoRef = txeAnoRef.Text
        .NroFilial = cbFilial.Text
        .CodRetencao = txCdRetIR.Text
        .CodBenefExt = CInt(txNroMatric.Text)
        .MontaSet()
    End With
    
    
    If oBenExtDt.Retorno <> 0 Then
        Me.MousePointer = MousePointerConstants.vbDefault
        Exit Sub
    End If
    
   
    liaux = 1
    limaior = grCot.Rows - 1
    
    With oBenExtDt
        Do While .Retorno = 0
            grCot.Row = liaux
            grCot.Col = 0
            grCot.set_ColAlignment(0, 2)
            ' "0#" pads the month to two digits, so 3 shows as 03. "00#" pads the rubric to three,
            ' so 7 shows as 007.
            grCot.Text = VB6Methods.Format6(.MesRef, "0#", 0, 0)
            grCot.Col = 1
            grCot.set_ColAlignment(1, 2)
            grCot.Text = VB6Methods.Format6(.CodigoRubrica, "00#", 0, 0)
            grCot.Col = 2
            grCot.set_ColAlignment(2, 0)
            ' The denomination is fetched for each row from the rubric code rather than read from
            ' oBenExtDt.
            grCot.Text = CR77Lib.oModObj.CR_fGetRubNome(CR77Lib.P_EmpRubrica, .CodigoRubrica)
            grCot.Col = 3
            grCot.set_ColAlignment(3, 1)
            grCot.Text = VB6Methods.Format6(.VALOR, "#,##0.00", 0, 0)
            liaux = liaux + 1
            ' The grid grows one row at a time once the blank rows run out. With 10 rows, limaior
            ' starts at 9. After filling row 9, liaux becomes 10, and Rows becomes 11, giving row
            ' 10 for the next record.
            If liaux > limaior Then
                limaior = liaux
                grCot.Rows = limaior + 1
            End If
            
            ' LeProximo advances the set, and the loop ends when it sets Retorno to nonzero.
            .LeProximo()
        Loop
    End With
    
    Me.MousePointer = MousePointerConstants.vbDefault
    
    Exit Sub

Control_Err:
    lretorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Exibição da Tela")
    ' vbIgnore continues with the statement after the failing one, so one bad cell need not stop
    ' the listing. Any other answer ends the routine.
    If lretorno = vbIgnore Then Resume Next
    Me.MousePointer = MousePointerConstants.vbDefault
    
End Sub

''' <summary>
''' Applies the value chosen for the list opened by cmdPLst_Click; Indice equals the Index set
''' there. A False Status only resets the pointer, leaving every field unchanged.
''' </summary>
Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change


    If Status = False Then
        Me.MousePointer = MousePointerConstants.vbDefault
        Exit Sub
    End If
    
    
    Select Case Indice
        Case 0
            ' Retorno1 becomes the code and Retorno2 its label.
            txCdRetIR.Text = PL1.Retorno1
            lblCdRet.Caption = PL1.Retorno2
            
            If Val(txeAnoRef.Text) < 1900 Or Val(txeAnoRef.Text) > 9999 Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
                Me.MousePointer = MousePointerConstants.vbDefault
                txeAnoRef.SetFocus()
                Exit Sub
            End If
            
            ' Print becomes available once a code is chosen and the year is valid.
            CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatEnabled)

        
        Case 1
        ' Writing the number raises txNroMatric_Change, which clears the old beneficiary before
        ' cmdMostra_click loads the new one.
        txNroMatric.Text = PL1.Retorno1
        cmdMostra_click()
        
        Case 2
        ' Padded like typed rubrics, so 5 becomes 005.
        txRub.Text = VB6Methods.Format6(PL1.Retorno1, "00#", 0, 0)
        
    End Select
    
    Me.MousePointer = MousePointerConstants.vbDefault
    
End Sub
''' <summary>
''' Reports errors raised by PL1 through CR_TrataErros and resets the pointer the caller left as an
''' hourglass.
''' </summary>
Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
    Call CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
    Me.MousePointer = MousePointerConstants.vbDefault
End Sub

' FIM DA FUNCAO #PL1_TrapError

Private Sub txeAnoRef_Change() Handles txeAnoRef.Change

    ' Same rule as the branch combo: a warning in "A", silent in "I", otherwise a full reset,
    ' because the year is part of every key.
    If sOper = "A" Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO202, vbInformation, "Crítica")
        Exit Sub
    End If
    
    If sOper = "I" Then
        Exit Sub
    End If
    
   
    Call sDesabilitaTela()
    
    Call CRObsoletas.CR_sLimpaGrid(grCot)
    
    txMesRef.Text = ""
    txRub.Text = ""
    txVal.Text = ""
    cmdExclui.Enabled = False
    
    frBenefDet.Enabled = False
    
End Sub

Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
    lfLoading = True
    lfLoadCPF = True
    lfLoadCGC = True
    ' Each # takes one digit, which matches the four-digit 1900 to 9999 range checked elsewhere.
    txeAnoRef.Mask = "####"
    lfLoading = False
    lfLoadCPF = False
    lfLoadCGC = False
End Sub


Private Sub txeCGC_Change() Handles txeCGC.Change

    ' An edit counts only after txeCGC_GotFocus has cleared lfLoadCGC, so values written by code
    ' before the box is entered do not switch the mode.
    If (Not lfLoadCGC) And (sOper <> "I") Then
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatDisabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatDisabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatEnabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatEnabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatDisabled)
        sOper = "A"
    End If

End Sub
''' <summary>
''' On entry the display format is dropped and the edit mask applied for typing, and lfLoadCGC is
''' cleared so the next change is treated as a user edit.
''' </summary>
Private Sub txeCGC_GotFocus() Handles txeCGC.GotFocus

    txeCGC.Format = ""
    txeCGC.Mask = CGCMask
    lfLoadCGC = False

End Sub

Private Sub txeCPF_Change() Handles txeCPF.Change

    ' Same rule as txeCGC_Change, using lfLoadCPF.
    If (Not lfLoadCPF) And (sOper <> "I") Then
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatDisabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatDisabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatEnabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatEnabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatDisabled)
        sOper = "A"
    End If

End Sub
''' <summary>
''' Mirrors txeCGC_GotFocus for the CPF box.
''' </summary>
Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
    
    txeCPF.Format = ""
    txeCPF.Mask = CPFMask
    lfLoadCPF = False

End Sub
''' <summary>
''' Checks the CPF when Enter is pressed. It must be 11 characters and pass CR_fCalcDgCPF. A failure
''' only shows ERRO275 and keeps focus here, while the save paths ask ERRO276 and let the user
''' continue.
''' </summary>
Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
Dim CpfAux As String

CpfAux = ""

    If KeyCode = 13 Then 'Enter
        CpfAux = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        If VB6Methods.Len6(CpfAux) = 11 Then
           If (CR77Lib.oLib.CR_fCalcDgCPF(CpfAux) = False) Then
             CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO275, vbInformation, "Crítica")
             txeCPF.SetFocus()
             Exit Sub
          End If
        Else
            CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO275, vbInformation, "Crítica")
            txeCPF.SetFocus()
        End If
    
    End If

End Sub


Private Sub txMesRef_GotFocus() Handles txMesRef.GotFocus

    ' Selects the whole month so typing replaces it.
    txMesRef.SelStart = 0
    txMesRef.SelLength = VB6Methods.Len6(txMesRef.Text)

End Sub

Private Sub txMesRef_KeyPress(ByRef KeyAscii As Short) Handles txMesRef.KeyPress

    ' On Enter, a month outside 1 to 12 is flagged, for example 0 or 13, although cmdGrava_Click
    ' repeats this check before saving.
    If KeyAscii = 13 And (Val(Trim(txMesRef.Text)) < 1 Or Val(Trim(txMesRef.Text)) > 12) Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
        txMesRef.SetFocus()
    End If

End Sub

Private Sub txMesRef_LostFocus() Handles txMesRef.LostFocus

    ' Pads the month to two digits, so 7 becomes 07, matching the grid format.
    txMesRef.Text = VB6Methods.Format6(txMesRef.Text, "0#", 0, 0)

End Sub

Private Sub txNomeBenef_Change() Handles txNomeBenef.Change

    ' Name edits switch the screen to "A" unless the text is being written by code or an insert is
    ' underway.
    If (Not lfLoading) And (sOper <> "I") Then
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODINCLUSAO, crEnumTBBotaoStatus.StatDisabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatDisabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODGRAVA, crEnumTBBotaoStatus.StatEnabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODCANCELA, crEnumTBBotaoStatus.StatEnabled)
        CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODIMPRESSAO, crEnumTBBotaoStatus.StatDisabled)
        sOper = "A"
    End If

End Sub

''' <summary>
''' A new number invalidates the loaded beneficiary. In "A" the user is warned and nothing is
''' cleared. In "I" the number is simply part of the new record. Otherwise the beneficiary fields,
''' grid and entry boxes are cleared, so Mostra must run again.
''' </summary>
Private Sub txNroMatric_Change() Handles txNroMatric.Change
    
    If sOper = "A" Then
        Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO202, vbInformation, "Crítica")
        Exit Sub
    End If
    
    If sOper = "I" Then
        Exit Sub
    End If
    
    ' Flags are raised while the fields are cleared and lowered before the grid reset, which
    ' raises none of the checked Change handlers.
    lfLoading = True
    lfLoadCPF = True
    lfLoadCGC = True

    CRTBAR1.CR_SetBotao(crEnumTBBotoes.CR_MODEXCLUSAO, crEnumTBBotaoStatus.StatDisabled)
    
    opTpPess(0).Value = True
    frTpPess.Enabled = False
    txNomeBenef.Text = ""
    txeCGC.Mask = ""
    txeCGC.Text = ""
    txeCPF.Mask = ""
    txeCPF.Text = ""
    frBenefDet.Enabled = False
    
    lfLoading = False
    lfLoadCPF = False
    lfLoadCGC = False

    
    Call CRObsoletas.CR_sLimpaGrid(grCot)
    
    txMesRef.Text = ""
    txRub.Text = ""
    txVal.Text = ""
    cmdExclui.Enabled = False
    
    frBenefDet.Enabled = False

End Sub

Private Sub txRub_GotFocus() Handles txRub.GotFocus
    ' Selects the whole rubric so typing replaces it.
    txRub.SelStart = 0
    txRub.SelLength = VB6Methods.Len6(txRub.Text)
End Sub

Private Sub txRub_KeyPress(ByRef KeyAscii As Short) Handles txRub.KeyPress
    ' On Enter with a nonblank rubric, it checks that the code is numeric and nonzero. It then
    ' pads the code, for example 12 to 012, before checking it exists, so the lookup uses the same
    ' form as the grid.
    If KeyAscii = 13 And Trim(txRub.Text) <> "" Then
        If VB6Methods.IsNumeric6(txRub.Text) = False Or Val(txRub.Text) = 0 Then
            Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO47, vbCritical, "Crítica")
            txRub.SetFocus()
        Else
            txRub.Text = VB6Methods.Format6(txRub.Text, "00#", 0, 0)
            If CR77Lib.oModObj.CR_fExisteRubrica(CR77Lib.P_EmpRubrica, txRub.Text) = False Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO93, vbCritical, "Crítica")
                txRub.SetFocus()
            End If
        End If
    End If

End Sub


Private Sub txRub_LostFocus() Handles txRub.LostFocus

    ' Keeps the rubric in the three-digit form used by the grid and the rubric list.
    txRub.Text = VB6Methods.Format6(txRub.Text, "00#", 0, 0)

End Sub

Private Sub txVal_GotFocus() Handles txVal.GotFocus

    ' Selects the whole value so typing replaces it.
    txVal.SelStart = 0
    txVal.SelLength = VB6Methods.Len6(txVal.Text)

End Sub

Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
    ' On Enter, a blank value becomes zero with six decimals and a non-numeric one is flagged;
    ' txVal_LostFocus later reformats to two decimals.
    If KeyAscii = 13 Then
        If txVal.Text = "" Then
            txVal.Text = VB6Methods.Format6(0.0, "#,##0.000000", 0, 0)
        Else
            If VB6Methods.IsNumeric6(txVal.Text) = False Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbCritical, "Crítica")
                txVal.SetFocus()
            End If
        End If
    End If

End Sub


Private Sub txVal_LostFocus() Handles txVal.LostFocus
    
    ' A blank value becomes 0 before formatting. The result always has two decimals with grouping,
    ' so 1234.5 shows as 1,234.50 where the culture groups with commas.
    If txVal.Text = "" Then
        txVal.Text = 0.0
    End If
    txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)

End Sub

End Class
