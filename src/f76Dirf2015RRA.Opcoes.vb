' Keeps the chkGlobal and chkProcUnif check boxes from both being checked: when either box's Click
' handler finds its box checked while the other already is, it shows message 561 and unchecks the
' box just clicked.
Partial Friend Class f76Dirf2015RRA
    Inherits VBLibrary.VB6Form

    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            oErr.CR_Msg(561, 16, "Crítica")
            ' Unchecking the clicked box leaves the box that was checked first as the one that
            ' stays set.
            Me.chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso Me.chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            oErr.CR_Msg(561, 16, "Crítica")
            Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

End Class
