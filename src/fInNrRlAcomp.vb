' Collects parameters for a report, validates them and runs the report through Report1. The
' toolbar handler routes the print button to sImprime, which checks the dates, the required text
' fields and the two CPF boxes, then fills numbered report formulas from the form and reads one
' count row from a table chosen by the opTpAcomp option. Form_Activate fills CPFMask and
' CPFFormat, which the CPF boxes and sImprime read, so they stay empty until the form has been
' activated. dset is kept in a form field so each print run can close the previous recordset and
' Form_Unload can close the last one.
Partial Friend Class fInNrRlAcomp
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' sImprime turns whichever option is checked into a numbered formula value: opTpAcomp
    ''' positions 0 to 2 give TpAcomp 1 to 3, and opTpMagto positions 0 to 4 give TpMagto 1 to 5.
    ''' </summary>
    Public opTpAcomp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpMagto As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

    ''' <summary>
    ''' Edit mask and display format for both CPF boxes, loaded in Form_Activate; CPFFormat also
    ''' becomes the maskImpCPF report formula.
    ''' </summary>
    Dim CPFMask As String = ""
    Dim CPFFormat As String = ""
    ''' <summary>
    ''' Shared between sImprime and Form_Unload: each print run overwrites Sql and reopens dset.
    ''' </summary>
    Dim Sql As String = ""
    Dim dset As ADODB.Recordset
    ''' <summary>
    ''' Form_Load assigns a new instance before applying the preview settings, so that instance is
    ''' the one sImprime runs.
    ''' </summary>
    Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opTpAcomp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpAcomp_002, opTpAcomp_001, opTpAcomp_000})
        opTpMagto = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpMagto_004, opTpMagto_003, opTpMagto_002, opTpMagto_001, opTpMagto_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Runs a text query whose single ? placeholder is bound to the company code and returns the
    ''' recordset. The caller owns the result and must close it.
    ''' </summary>
    Private Function fAbreConsulta(ByVal sSql As String, ByVal sCodEmpresa As String) As ADODB.Recordset
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmd.CommandText = sSql
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ' The parameter size is clamped to at least 1, so an empty company code still gets a
        ' positive size.
        cmd.Parameters.Append(cmd.CreateParameter("CodEmpresa", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(sCodEmpresa)), sCodEmpresa))
        Return cmd.Execute()
    End Function

    ''' <summary>
    ''' Validates in screen order and stops at the first failure, switching SSTab1 to the tab that
    ''' holds the field and focusing it. It then builds the mask strings and formulas and runs the
    ''' report. Any runtime error jumps to Erro, which reports it and resumes at Bye to restore the
    ''' cursor.
    ''' </summary>
    Private Sub sImprime()
        Dim Cont As Short
        Dim CPFAux As String = ""
        Dim CPFAux2 As String = ""
        Dim CPFAux3 As String = ""
        Dim CPFAux4 As String = ""
        Dim FormatCnpj As String = ""
        Dim tNulo As Object = Nothing
        Dim sMask As String = ""
        Dim sFormat As String = ""

        On Error GoTo Erro

        If Not VBLibrary.VB6Methods.IsDate6(txeDtGeracao.Text) Then
            Call CR77Lib.oErr.CR_Msg(22, vbInformation, "Crítica")
            SSTab1.Tab = 0
            txeDtGeracao.SetFocus()
            Exit Sub
        End If

        If Not VBLibrary.VB6Methods.IsDate6(txeDtEntrega.Text) Then
            Call CR77Lib.oErr.CR_Msg(22, vbInformation, "Crítica")
            SSTab1.Tab = 0
            txeDtEntrega.SetFocus()
            Exit Sub
        End If

        ' The free-text media field is required only when the fifth media option is chosen.
        If opTpMagto(4).Value = True Then
            If Trim(txOutrMagto.Text) = "" Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbInformation, "Crítica")
                SSTab1.Tab = 1
                txOutrMagto.SetFocus()
                Exit Sub
            End If
        End If

        If Trim(txTamArq.Text) = "" Then
            Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbInformation, "Crítica")
            SSTab1.Tab = 2
            txTamArq.SetFocus()
            Exit Sub
        End If

        If Trim(txNomFuncResp.Text) = "" Then
            Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbInformation, "Crítica")
            SSTab1.Tab = 3
            txNomFuncResp.SetFocus()
            Exit Sub
        End If

        CPFAux = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF))
        ' An 11-character value whose check passes goes through without a prompt. A failing check,
        ' or any other length (for example, 10 characters), asks the user to confirm, and anything
        ' but Yes returns to the field.
        If VBLibrary.VB6Methods.Len6(CPFAux) = 11 Then
            If Not CR77Lib.oLib.CR_fCalcDgCPF(CPFAux) Then
                ' vbDefaultButton2 makes No the default, so pressing Enter cancels printing.
                If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO276, vbYesNo + vbQuestion + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 3
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO276, vbYesNo + vbQuestion + vbDefaultButton2, "Confirmação de Parâmetros") = vbYes Then
            Else
                SSTab1.Tab = 3
                txeCPF.SetFocus()
                Exit Sub
            End If
        End If

        If Trim(txNomAnalistResp.Text) = "" Then
            Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO24, vbInformation, "Crítica")
            SSTab1.Tab = 3
            txNomAnalistResp.SetFocus()
            Exit Sub
        End If

        CPFAux = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPFAnalistResp))
        If VBLibrary.VB6Methods.Len6(CPFAux) = 11 Then
            If Not CR77Lib.oLib.CR_fCalcDgCPF(CPFAux) Then
                If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO276, vbYesNo + vbQuestion + vbDefaultButton2, "Confirmação de Parâmetros") <> vbYes Then
                    SSTab1.Tab = 3
                    txeCPFAnalistResp.SetFocus()
                    Exit Sub
                End If
            End If
        Else
            If CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO276, vbYesNo + vbQuestion + vbDefaultButton2, "Confirmação de Parâmetros") = vbYes Then
            Else
                SSTab1.Tab = 3
                txeCPFAnalistResp.SetFocus()
                Exit Sub
            End If
        End If

        ' A positive return from CR_fGetMascEdicao is treated as failure. Only the format output
        ' is used here. These exits come before the hourglass is set, so the cursor needs no
        ' reset.
        If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", tNulo, FormatCnpj) > 0 Then
            Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO30, vbInformation, "Crítica")
            Exit Sub
        End If

        If CR77Lib.oModObj.CR_fGetMascEdicao(7, "global", sMask, sFormat) > 0 Then
            Call CR77Lib.oErr.CR_Msg(33, vbInformation, "Crítica")
            Exit Sub
        End If

        ' From here on, every early exit must reset MousePointer itself, as the EOF branches do.
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

        'Mascara Numero de Inscricao do CNPJ ou CPF
        For Cont = 1 To 30
            ' Converts a format into a display pattern: "@" becomes X, a backslash is dropped
            ' while the character after it is kept, a space ends the scan, and other characters
            ' are copied. For example, "@@@.@@@-@@" gives "XXX.XXX-XX". Past the end of the string
            ' Mid returns "", so short formats just stop adding.
            Select Case Mid(FormatCnpj, Cont, 1)
                Case " "
                    Exit For
                Case "@" : CPFAux2 += "X"
                Case "\" : CPFAux2 += ""
                Case Else : CPFAux2 += Mid(FormatCnpj, Cont, 1)
            End Select
        Next

        For Cont = 1 To 30
            ' If Form_Activate failed to load CPFFormat, this yields an empty maskImpCPF.
            Select Case Mid(CPFFormat, Cont, 1)
                Case " "
                    Exit For
                Case "@" : CPFAux3 += "X"
                Case "\" : CPFAux3 += ""
                Case Else : CPFAux3 += Mid(CPFFormat, Cont, 1)
            End Select
        Next

        'Mascara Numero de Inscricao do Servico
        For Cont = 1 To 30
            Select Case Mid(sFormat, Cont, 1)
                Case " "
                    Exit For
                Case "@" : CPFAux4 += "X"
                Case "\" : CPFAux4 += ""
                Case Else : CPFAux4 += Mid(sFormat, Cont, 1)
            End Select
        Next

        Call Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)
        ' Restricts the report to the logged-in company. The second argument of each SetFormula is
        ' the formula's slot number.
        Report1.SelectionFormula = "{EMPRESA.empCodEmpresa} = '" & CR77LibLogin.HSIS.CodEmpresa & "'"

        Call Report1.SetFormula("maskImpCPF= '" & CPFAux3 & "'", 1)
        ' The branch text is inserted without quotes, so the formula receives it as a bare value.
        Call Report1.SetFormula("FilialResp= " & cbFilial.Text, 3)

        ' Closes the recordset from a previous run before the next query reuses dset.
        If dset IsNot Nothing AndAlso dset.State = ADODB.ObjectStateEnum.adStateOpen Then dset.Close()
        ' Only the checked follow-up option runs its query. Each branch reads the company's row
        ' whose type is 'C' from its own table. If no option is checked, the TpAcomp, QtdeVol and
        ' QtdeReg formulas are not set in this run.
        If opTpAcomp(0).Value = True Then
            Call Report1.SetFormula("TpAcomp= 1", 4)

            Sql = "SELECT * FROM INSTRNRCAD WHERE incCodEmpresa = ?"
            Sql = Sql & " AND incTipo = 'C'"
            dset = fAbreConsulta(Sql, CR77LibLogin.HSIS.CodEmpresa)
            If dset.EOF Then
                Call CR77Lib.oErr.CR_Msg(292, vbInformation, "Crítica")
                MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
                Exit Sub
            End If

            ' CShort raises an error on Null, non-numeric text or values above 32767, which sends
            ' control to Erro.
            Call Report1.SetFormula("QtdeVol= " & CStr(CShort(dset.Fields("incTexto1").Value)), 20)
            Call Report1.SetFormula("QtdeReg= " & dset.Fields("incNroReg").Value, 21)
        End If

        If opTpAcomp(1).Value = True Then
            Call Report1.SetFormula("TpAcomp= 2", 4)

            Sql = "SELECT * FROM INSTRNRFOL WHERE infCodEmpresa = ?"
            Sql = Sql & " AND infTipo = 'C'"
            dset = fAbreConsulta(Sql, CR77LibLogin.HSIS.CodEmpresa)
            If dset.EOF Then
                Call CR77Lib.oErr.CR_Msg(292, vbInformation, "Crítica")
                MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
                Exit Sub
            End If

            Call Report1.SetFormula("QtdeVol= " & CStr(CShort(dset.Fields("infTexto").Value)), 20)
            Call Report1.SetFormula("QtdeReg= " & dset.Fields("infNroReg").Value, 21)
        End If

        If opTpAcomp(2).Value = True Then
            Call Report1.SetFormula("TpAcomp= 3", 4)

            Sql = "SELECT * FROM INSTRNRTAB WHERE intCodEmpresa = ?"
            Sql = Sql & " AND intTipo = 'C'"
            dset = fAbreConsulta(Sql, CR77LibLogin.HSIS.CodEmpresa)
            If dset.EOF Then
                Call CR77Lib.oErr.CR_Msg(292, vbInformation, "Crítica")
                MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
                Exit Sub
            End If

            Call Report1.SetFormula("QtdeVol= " & CStr(CShort(dset.Fields("intTexto").Value)), 20)
            Call Report1.SetFormula("QtdeReg= " & dset.Fields("intNroReg").Value, 21)
        End If

        Call Report1.SetFormula("DataEnt= '" & txeDtEntrega.Text & "'", 5)
        Call Report1.SetFormula("DtGeracao= '" & txeDtGeracao.Text & "'", 6)
        ' At most one TpMagto value is set, taken from the checked option's position plus one.
        If opTpMagto(0).Value = True Then Call Report1.SetFormula("TpMagto= 1", 7)
        If opTpMagto(1).Value = True Then Call Report1.SetFormula("TpMagto= 2", 7)
        If opTpMagto(2).Value = True Then Call Report1.SetFormula("TpMagto= 3", 7)
        If opTpMagto(3).Value = True Then Call Report1.SetFormula("TpMagto= 4", 7)
        If opTpMagto(4).Value = True Then Call Report1.SetFormula("TpMagto= 5", 7)
        Call Report1.SetFormula("CPFAux= '" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF) & "'", 8)
        Call Report1.SetFormula("TelefFuncResp= '" & txTelefFuncResp.Text & "'", 9)
        Call Report1.SetFormula("FaxFuncResp= '" & txFaxFuncResp.Text & "'", 10)
        Call Report1.SetFormula("TelefAnalistResp= '" & txTelefAnalistResp.Text & "'", 11)
        Call Report1.SetFormula("FaxAnalistResp= '" & txFaxAnalistResp.Text & "'", 12)
        Call Report1.SetFormula("OutrMagto= '" & txOutrMagto.Text & "'", 13)
        Call Report1.SetFormula("TamArq= '" & txTamArq.Text & "'", 14)
        Call Report1.SetFormula("OutrosPar= '" & txOutrPar.Text & "'", 15)
        Call Report1.SetFormula("EmailContrib= '" & txEmailContrib.Text & "'", 16)
        Call Report1.SetFormula("CPFRespTecAux= '" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPFAnalistResp) & "'", 17)
        ' Single quotes in the names are doubled so they stay inside the quoted formula literal.
        Call Report1.SetFormula("NomFuncResp= '" & Replace(txNomFuncResp.Text, "'", "''") & "'", 18)
        Call Report1.SetFormula("NomAnalistResp= '" & Replace(txNomAnalistResp.Text, "'", "''") & "'", 19)
        Call Report1.SetFormula("EmailRespTec= '" & txEmailAnalistResp.Text & "'", 22)

        Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrinra", False, 0)
        ' Action returns False on failure, and the manager's own code and message are then shown.
        If Not Report1.Action(1) Then Call CR77Lib.oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0)

Bye:
        MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

        Exit Sub

' Reports the error and resumes at Bye, so the hourglass is always cleared.
Erro:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Impressão", 0)
        Resume Bye

    End Sub

    ''' <summary>
    ''' Dispatches toolbar buttons by key: SAI unloads the form and IMPRIME prints. Other keys are
    ''' ignored.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal Button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado

        On Error GoTo Erro

        Select Case Button.Key

            Case "SAI"

                VBLibrary.VB6Methods.Unload6(Me)

            Case "IMPRIME"

                Call sImprime()

        End Select

        Exit Sub

Erro:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)

    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate

        ' On failure an error is shown, but the handler continues, and the boxes get whatever
        ' format was loaded before.
        If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO32, vbCritical, "Crítica")

        Call CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
        Call CRTBAR1.CR_SetBarra("0000001")

        'Máscara
        txeCPF.Format = CPFFormat
        ' The display format applies while a box is not focused; the GotFocus handlers swap it for
        ' the edit mask.
        txeCPFAnalistResp.Format = CPFFormat

    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        Call CR77Lib.setaHelpContextID(Me)
        Me.Icon = CR77LibView.FMDI.Icon
        Call CR77LibView.CR_s76CenterForm(Me)

        Call CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
        Call CRTBAR1.CR_SetBarra("0000001")

        'Inicializações
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        ' Sets the preview title on the new report instance created above.
        Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Relatório de Acompanhamento")

        'Carrega combos
        Call CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 0)

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        ' Errors are ignored so that a missing or already closed dset cannot block unloading.
        On Error Resume Next
        dset.Close()
        dset = Nothing
        Sql = ""
    End Sub

    ''' <summary>
    ''' Keeps the free-text media box usable only for the fifth option and clears it otherwise, so
    ''' sImprime never prints stale text for other options.
    ''' </summary>
    Private Sub opTpMagto_Click(ByRef Index As Short)

        If opTpMagto(4).Value = True Then
            txOutrMagto.Enabled = True
        Else
            txOutrMagto.Text = ""
            txOutrMagto.Enabled = False
        End If
    End Sub

    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
        ' Switches to edit mode: the mask is applied and the display format is removed until
        ' Form_Activate sets it again.
        txeCPF.Mask = CPFMask
        txeCPF.Format = ""
    End Sub

    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown

        Dim CPFNumericAux As String = ""

        ' Only Enter triggers the check. Unlike sImprime, a bad value here only warns and
        ' refocuses; it does not ask for confirmation.
        If KeyCode <> Windows.Forms.Keys.Return Then Exit Sub

        CPFNumericAux = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF))
        If VBLibrary.VB6Methods.Len6(CPFNumericAux) = 11 Then
            If Not CR77Lib.oLib.CR_fCalcDgCPF(CPFNumericAux) Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO275, vbInformation, "Crítica")
                txeCPF.SetFocus()
            End If
        Else
            Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO275, vbInformation, "Crítica")
            txeCPF.SetFocus()
        End If


    End Sub

    Private Sub txeCPFAnalistResp_GotFocus() Handles txeCPFAnalistResp.GotFocus
        txeCPFAnalistResp.Mask = CPFMask
        txeCPFAnalistResp.Format = ""
    End Sub

    Private Sub txeCPFAnalistResp_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPFAnalistResp.KeyDown

        Dim CPFNumericAux As String = ""

        If KeyCode <> Windows.Forms.Keys.Return Then Exit Sub

        CPFNumericAux = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPFAnalistResp))
        If VBLibrary.VB6Methods.Len6(CPFNumericAux) = 11 Then
            If Not CR77Lib.oLib.CR_fCalcDgCPF(CPFNumericAux) Then
                Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO275, vbInformation, "Crítica")
                txeCPFAnalistResp.SetFocus()
            End If
        Else
            Call CR77Lib.oErr.CR_Msg(cr77LibMens.CR_ERRO275, vbInformation, "Crítica")
            txeCPFAnalistResp.SetFocus()
        End If

    End Sub


    Private Sub txeDtEntrega_GotFocus() Handles txeDtEntrega.GotFocus
        ' The date mask is set when the box gets focus, and sImprime validates the text with
        ' IsDate6 before use.
        txeDtEntrega.Mask = "##/##/####"
    End Sub

    Private Sub txeDtGeracao_GotFocus() Handles txeDtGeracao.GotFocus
        txeDtGeracao.Mask = "##/##/####"
    End Sub

End Class
