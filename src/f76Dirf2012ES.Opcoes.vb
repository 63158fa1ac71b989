' Keeps the chkGlobal and chkProcUnif options mutually exclusive: checking either while the other
' is checked shows message 561 through oErr.CR_Msg and clears the box just clicked.
Partial Class f76Dirf2012ES
    Inherits VBLibrary.VB6Form

    Private Sub chkGlobal_Click() Handles chkGlobal.Click

        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                oErr.CR_Msg(561, vbCritical, "Crítica")
                ' Only this click is undone, so the other box stays checked.
                chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
                Exit Sub
            End If
        End If

    End Sub

    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click

        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
                oErr.CR_Msg(561, vbCritical, "Crítica")
                ' Same rule as chkGlobal_Click, with the two boxes swapped.
                chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
                Exit Sub
            End If
        End If

    End Sub

End Class
