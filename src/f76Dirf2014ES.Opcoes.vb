' Keeps chkGlobal and chkProcUnif from both being checked: checking either one while the other is
' already checked shows message 561 and unchecks the box just clicked.
Partial Class f76Dirf2014ES
    Inherits VBLibrary.VB6Form

    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
            chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

    ''' <summary>
    ''' Mirrors chkGlobal_Click, so whichever box was checked first stays checked and the later one
    ''' is reverted.
    ''' </summary>
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
            chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

End Class
