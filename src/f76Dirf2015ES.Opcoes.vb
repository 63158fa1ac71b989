' Keeps the two option checkboxes mutually exclusive: checking one while the other is already
' checked shows message 561 and unchecks the one just clicked, so the earlier choice stays.
Option Strict Off
Option Explicit On


Partial Friend Class f76Dirf2015ES
	Inherits VBLibrary.VB6Form

    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            Call CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
            ' Only the box just clicked is reverted, so clicking its partner later reaches the
            ' same check in chkProcUnif_Click.
            chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            Call CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
            chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub
End Class
