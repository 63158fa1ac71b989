' Keeps the chkGlobal and chkProcUnif checkboxes from being checked together. When a click leaves
' both checked, the form shows message 561 and unchecks the box just clicked.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Dirf2013ES
	Inherits VBLibrary.VB6Form

    Private Sub chkGlobal_Click() Handles chkGlobal.Click
        If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            Call CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
            ' The box just clicked is unchecked, so the option chosen earlier stays in place.
            chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            Call CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
            ' Mirrors chkGlobal_Click with the roles reversed, so the rule holds whichever box is
            ' clicked second.
            chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
        End If
    End Sub

End Class
