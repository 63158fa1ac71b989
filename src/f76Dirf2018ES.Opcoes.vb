' Keeps chkGlobal and chkProcUnif from both being checked, and enables txeDtObito only while
' chkIndDeclFalec is checked.
Partial Class f76Dirf2018ES
    Inherits VBLibrary.VB6Form

    Private Sub chkGlobal_Click() Handles chkGlobal.Click

        ' Mirrors chkProcUnif_Click: if the other box is already checked, message 561 is shown and
        ' the box just clicked is unchecked again.
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked And chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            oErr.CR_Msg(561, 16, "Crítica")
            chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

    Private Sub chkIndDeclFalec_Click() Handles chkIndDeclFalec.Click

        If chkIndDeclFalec.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            txeDtObito.Enabled = True
        Else
            ' The text is cleared before disabling, so no leftover value stays in the disabled
            ' field.
            txeDtObito.Text = ""
            txeDtObito.Enabled = False
        End If

    End Sub

    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click

        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked And chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            oErr.CR_Msg(561, 16, "Crítica")
            chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If

    End Sub

End Class
