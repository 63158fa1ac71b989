' Handlers that check the year, CPF and amount fields of the form as the user leaves them or
' presses Enter. The year handler fills the shared fields dtInicio and DtFinal with the first and
' last day of that year, or clears both when the year is blank. The CPF handlers set an input mask
' when a field gets focus and check the number when Enter is pressed. The amount handlers check
' and format values.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VB6Methods

Partial Class f76Dirf2013ES
    Inherits VBLibrary.VB6Form

#Region "Ocorrências do formulário"

    Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus

        ' For year 2013 this sets dtInicio to 01/01/2013 and DtFinal to 31/12/2013. Format6 then
        ' rewrites each string in dd/mm/yyyy form.
        If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = VBLibrary.VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
            DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = VBLibrary.VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
        Else
            ' A blank year clears both dates, so nothing older stays in them.
            dtInicio = ""
            DtFinal = ""
        End If

    End Sub

#Region "Enderecamento"

    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus

        ' The mask is applied each time the field gets focus, and Format is cleared so only the
        ' mask shapes the text.
        txeCPF.Mask = CPFMask
        txeCPF.Format = ""

    End Sub

    Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown

        Dim Cpf As String = ""
        ' Only Enter (13) triggers the check. Input that is not 11 characters, including a blank
        ' field, gets the same message as a failed library check, and focus returns to the field.
        If KeyCode = 13 Then
            Cpf = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
            If VBLibrary.VB6Methods.Len6(Cpf) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(Cpf) Then
                    CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                    Me.txeCPF.SetFocus()
                End If
            Else
                CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                Me.txeCPF.SetFocus()
            End If
        End If

    End Sub

    Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus

        txeCpfRespEst.Mask = CPFMask
        txeCpfRespEst.Format = ""

    End Sub

    Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown

        Dim Cpf As String = ""
        If KeyCode = 13 Then
            Cpf = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
            If VBLibrary.VB6Methods.Len6(Cpf) = 11 Then
                If Not CR77Lib.oLib.CR_fCalcDgCPF(Cpf) Then
                    CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                    Me.txeCpfRespEst.SetFocus()
                End If
            Else
                CR77Lib.oErr.CR_Msg(275, 64, "Crítica")
                Me.txeCpfRespEst.SetFocus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' On Enter, text that is not numeric gets a message and keeps focus. Numeric text is
    ''' reformatted with two decimals and thousands grouping.
    ''' </summary>
    Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress

        If KeyAscii = 13 Then
            If Not VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
                CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
                txVal.SetFocus()
            Else
                txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
            End If
        End If

    End Sub

    Private Sub txVal_LostFocus() Handles txVal.LostFocus

        ' On leaving the field, only numeric text is reformatted. Invalid text stays as typed and
        ' gets no message.
        If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
            txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
        End If

    End Sub

    ''' <summary>
    ''' Same Enter rule as txVal, applied to the minimum annual amount.
    ''' </summary>
    Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress

        If KeyAscii = 13 Then
            If Not VBLibrary.VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
                CR77Lib.oErr.CR_Msg(24, 16, "Crítica")
                txValAnualMinimo.SetFocus()
            Else
                txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
            End If
        End If

    End Sub

    Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus

        ' Same leave rule as txVal: only numeric text is reformatted.
        If VBLibrary.VB6Methods.IsNumeric6(txValAnualMinimo.Text) Then
            txValAnualMinimo.Text = VBLibrary.VB6Methods.Format6(txValAnualMinimo.Text, "#,##0.00", 0, 0)
        End If

    End Sub

#End Region

#End Region

End Class
