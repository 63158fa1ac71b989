' Keeps the chkGlobal and chkProcUnif check boxes from both being checked: checking either while
' the other is checked shows message 561 and unchecks the one just clicked.
Option Strict Off
Option Explicit On

Imports VBLibrary
Imports VBLibrary.VB6Compatibility
Imports VBLibrary.Support

Partial Friend Class f76Dirf2017ES
    Inherits VBLibrary.VB6Form

    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked And chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked Then
            oErr.CR_Msg(561, 16, "Crítica")
            ' The box that was already checked keeps its state; only the new click is undone.
            chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked And chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked Then
            oErr.CR_Msg(561, 16, "Crítica")
            ' Same rule, mirrored so chkGlobal stays as it was.
            chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

End Class
