Partial Class f76Dirf2010ES
	Inherits VBLibrary.VB6Form
	
    ''' <summary>
    ''' chkGlobal and chkProcUnif are never both left checked. Only checking a box is tested, so
    ''' unchecking either one never shows the message.
    ''' </summary>
    Private Sub chkGlobal_Click() Handles chkGlobal.Click
		
		'UPGRADE_WARNING: Evento chkGlobal.Click tem um novo comportamento. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			'UPGRADE_WARNING: Constante Checked tem um novo comportamento. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DFCDE711-9694-47D7-9C50-45A99CD8E6F5"'
			If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
				Call CR77Lib.oErr.CR_Msg((561), (16), "Crítica")
                ' Clearing the box just clicked, not the other, keeps the option chosen first. If
                ' this assignment raises Click again, the outer vbChecked test skips it.
                chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
			End If
		End If
	End Sub
	
    Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
        
		'UPGRADE_WARNING: Evento chkProcUnif.Click tem um novo comportamento. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
			'UPGRADE_WARNING: Constante Checked tem um novo comportamento. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DFCDE711-9694-47D7-9C50-45A99CD8E6F5"'
			If chkGlobal.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
				Call CR77Lib.oErr.CR_Msg((561), (16), "Crítica")
                ' Same rule as chkGlobal_Click: the newly checked box yields.
                chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
			End If
		End If
		
	End Sub
End Class
