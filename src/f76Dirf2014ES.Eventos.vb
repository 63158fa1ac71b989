' Event handlers for a form: a picklist fills in the selected group, the reference year becomes a
' start and end date, CPF fields are checked when Enter is pressed, and two amount fields are
' checked and formatted. State is shared through the form fields vrCodGrupo, txDenomGrupo,
' dtInicio and DtFinal, which these handlers set for the rest of the form to read.
Imports VBLibrary.VB6Methods

Partial Class f76Dirf2014ES
    Inherits VBLibrary.VB6Form

#Region " PL1_Change "
Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
    ' A False status means no item was picked. Only picklist index 4 clears the stored group code
    ' and its description.
    If Status = False Then
        If Indice = 4 Then
            vrCodGrupo = 0
            txDenomGrupo.Text = ""
        End If
        MousePointer = Nothing
        Exit Sub
    End If
    Select Case Indice
        Case 4
            ' Val turns non-numeric text into 0, so CShort receives 0 rather than failing.
            vrCodGrupo = CShort(Val(PL1.Retorno1))
            txDenomGrupo.Text = CStr(PL1.Retorno2)
            ' Selects the second group option so the option buttons match the chosen group.
            opGrupo(1).Value = True
    End Select
    MousePointer = Nothing
End Sub
#End Region

#Region " PL1_TrapError "
Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
    ' Sends every picklist error to the shared handler with a fixed style of 16 and the caption
    ' "Picklist". Tipo and OndeOcorreu are not passed on.
    oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
    MousePointer = Nothing
End Sub
#End Region

#Region " txeAnoRef_GotFocus "
Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
    ' A four-digit mask, so the year is entered as exactly four digits.
    txeAnoRef.Mask = "####"
End Sub
#End Region

#Region " txeAnoRef_LostFocus "
Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
    If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
        ' Builds the first and last day of the year: typing 2014 gives dtInicio "01/01/2014" and
        ' DtFinal "31/12/2014", both formatted as dd/mm/yyyy.
        dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        dtInicio = Format6(dtInicio, "dd/mm/yyyy", 0, 0)
        DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        DtFinal = Format6(DtFinal, "dd/mm/yyyy", 0, 0)
    Else
        ' A blank year clears both date bounds.
        dtInicio = ""
        DtFinal = ""
    End If
End Sub
#End Region

#Region " txeCPF_GotFocus "
Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
    txeCPF.Mask = CPFMask
    'Coloca o controle em formato padrão
    txeCPF.Format = ""
End Sub
#End Region

#Region " txeCPF_KeyDown "
Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
    Dim vl_cpf As String
    vl_cpf = ""
    Select Case KeyCode
        Case 13
            vl_cpf = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF))
            ' Only an 11-character value reaches the digit check. Any other length, such as 10
            ' digits, gets the same message 275 and focus stays on the field.
            If Len6(vl_cpf) = 11 Then
                If oLib.CR_fCalcDgCPF(vl_cpf) = False Then
                    oErr.CR_Msg(275, 64, "Crítica")
                    txeCPF.SetFocus()
                    Exit Sub
                End If
            Else
                oErr.CR_Msg(275, 64, "Crítica")
                txeCPF.SetFocus()
            End If
    End Select
End Sub
#End Region

#Region " txeCpfRespEst_GotFocus "
Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
    txeCpfRespEst.Mask = CPFMask
    'Coloca o controle em formato padrão
    txeCpfRespEst.Format = ""
End Sub
#End Region

#Region " txeCpfRespEst_KeyDown "
''' <summary>
''' Same Enter-key check as txeCPF_KeyDown, applied to txeCpfRespEst.
''' </summary>
Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
    Dim vl_cpf As String
    vl_cpf = ""
    Select Case KeyCode
        Case 13
            vl_cpf = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst))
            If Len6(vl_cpf) = 11 Then
                If oLib.CR_fCalcDgCPF(vl_cpf) = False Then
                    oErr.CR_Msg(275, 64, "Crítica")
                    txeCpfRespEst.SetFocus()
                    Exit Sub
                End If
            Else
                oErr.CR_Msg(275, 64, "Crítica")
                txeCpfRespEst.SetFocus()
            End If
    End Select
End Sub
#End Region

#Region " txVal_KeyPress "
Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
    Select Case KeyAscii
        Case 13
            ' On Enter, non-numeric text shows message 24, keeps the focus and is left
            ' unformatted.
            If Not IsNumeric6(txVal.Text) Then
                oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
                Exit Sub
            End If
            'Formata o controle para numeric
            txVal.Text = Format6(txVal.Text, "#,##0.00", 0, 0)
    End Select
End Sub
#End Region

#Region " txVal_LostFocus "
Private Sub txVal_LostFocus() Handles txVal.LostFocus
    ' Leaving the field formats only numeric text, with thousands grouping and two decimals
    ' (1234.5 becomes 1,234.50 where the comma groups thousands). Non-numeric text stays as typed
    ' and shows no message.
    If IsNumeric6(txVal.Text) Then
        txVal.Text = Format6(txVal.Text, "#,##0.00", 0, 0)
    End If
End Sub
#End Region

#Region " txValAnualMinimo_KeyPress "
''' <summary>
''' Same Enter handling as txVal_KeyPress.
''' </summary>
Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
    Select Case KeyAscii
        Case 13
            If Not IsNumeric6(txValAnualMinimo.Text) Then
                oErr.CR_Msg(24, 16, "Crítica")
                txValAnualMinimo.SetFocus()
                Exit Sub
            End If
            'Formata o controle para numeric
            txValAnualMinimo.Text = Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
    End Select
End Sub
#End Region

#Region " txValAnualMinimo_LostFocus "
Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
    ' Same formatting on leaving the field as txVal_LostFocus.
    If IsNumeric6(txValAnualMinimo.Text) Then
        txValAnualMinimo.Text = Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
    End If
End Sub
#End Region
End Class
