' Handles input events for the form's fields: validating and formatting them and deriving a date
' range from the reference year. The year field fills the form-level dtInicio and DtFinal with the
' first and last day of that year. The two CPF fields apply CPFMask on entry and check length and
' check digits when Enter is pressed. The two value fields accept only numeric text on Enter and
' show amounts with two decimals.
Imports VBLibrary
Imports CRLib80

Partial Friend Class f76Dirf2015ES
    Inherits VB6Form

    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus

        If CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then

            ' Entering a year Y gives "01/01/Y" and "31/12/Y", which Format6 then renders again as
            ' dd/mm/yyyy.
            dtInicio = "01/01/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)

        Else
            ' An empty year clears both bounds so no range from an earlier year is kept.
            dtInicio = ""
            DtFinal = ""
        End If

    End Sub

    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
        ' Clearing Format on entry leaves only the mask in effect while the user types.
        txeCPF.Mask = CPFMask
        txeCPF.Format = ""
    End Sub

    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
        Dim CPF As String
        CPF = ""
        ' The check runs only on Enter (13); leaving the field another way skips it.
        If KeyCode = 13 Then
            CPF = CRBiblioteca.GetTextBoxValue(txeCPF)
            ' Text that is not exactly 11 characters fails before any check-digit test; both
            ' failures show message 275 and return focus.
            If VB6Methods.Len6(CPF) = 11 Then 'CPF
                If Not CR77Lib.oLib.CR_fCalcDgCPF(CPF) Then
                    CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                    txeCPF.SetFocus()
                End If
            Else
                CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                txeCPF.SetFocus()
            End If
        End If
    End Sub

    Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
        txeCpfRespEst.Mask = CPFMask
        txeCpfRespEst.Format = ""
    End Sub

    Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
        Dim CPF As String
        CPF = ""
        ' Same Enter-only rule as txeCPF, applied to the second CPF field.
        If KeyCode = 13 Then
            CPF = CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
            If VB6Methods.Len6(CPF) = 11 Then 'CPF
                If Not CR77Lib.oLib.CR_fCalcDgCPF(CPF) Then
                    CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                    txeCpfRespEst.SetFocus()
                End If
            Else
                CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                txeCpfRespEst.SetFocus()
            End If
        End If
    End Sub

    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
        If KeyAscii = 13 Then
            ' For example, 1234.5 becomes 1,234.50 under the format, with separators following the
            ' locale.
            If Not VB6Methods.IsNumeric6(txVal.Text) Then
                CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
            Else
                txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
            End If
        End If
    End Sub

    Private Sub txVal_LostFocus() Handles txVal.LostFocus
        ' Only numeric text is reformatted on leaving; invalid text stays unchanged and no message
        ' is shown.
        If VB6Methods.IsNumeric6(txVal.Text) Then
            txVal.Text = VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
        ' Same Enter rule and message 24 as txVal.
        If KeyAscii = 13 Then
            If Not VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
                CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
                txValAnualMinimo.SetFocus()
            Else
                txValAnualMinimo.Text = VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
            End If
        End If
    End Sub

    Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
        If VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            txValAnualMinimo.Text = VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
        End If
    End Sub

    Private Function TwipsToScale(ByVal value As Single) As Single
        ' In design mode the value is divided by 15, e.g. 1500 becomes 100; at run time it is
        ' returned unchanged.
        If Me.DesignMode Then
            TwipsToScale = value / 15
        Else
            TwipsToScale = value
        End If
    End Function

End Class
