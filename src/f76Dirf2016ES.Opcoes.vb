' Keeps the chkGlobal and chkProcUnif checkboxes mutually exclusive: whenever a click leaves both
' checked, its handler reports message 561 through CR77Lib.oErr.CR_Msg and unchecks the box just
' clicked, so the previously checked box stays on.
Partial Friend Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form

	Private Sub chkGlobal_Click() Handles chkGlobal.Click
		If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked AndAlso chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			Call CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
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
