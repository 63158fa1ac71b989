Partial Friend Class f77Rais2014
	Inherits VBLibrary.VB6Form

#Region "Windows Form Designer generated code "
	'UPGRADE_NOTE: Required by the Windows Form Designer.
	Private components As System.ComponentModel.IContainer

	Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
	Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opSindical As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opAgrupColab As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opPartPAT As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opTpPess As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opRaisRetif As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

	Public WithEvents cmdPLst_004 As VBLibrary.VB6CommandButton
	Public WithEvents opGrupo_001 As VBLibrary.VB6OptionButton
	Public WithEvents opGrupo_000 As VBLibrary.VB6OptionButton
	Public WithEvents opTpProc_001 As VBLibrary.VB6OptionButton
	Public WithEvents opTpProc_000 As VBLibrary.VB6OptionButton
	Public WithEvents opPartPAT_001 As VBLibrary.VB6OptionButton
	Public WithEvents opPartPAT_000 As VBLibrary.VB6OptionButton
	Public WithEvents opRaisRetif_000 As VBLibrary.VB6OptionButton
	Public WithEvents opRaisRetif_001 As VBLibrary.VB6OptionButton
	Public WithEvents opSitEst_000 As VBLibrary.VB6OptionButton
	Public WithEvents opSitEst_001 As VBLibrary.VB6OptionButton
	Public WithEvents opSindical_001 As VBLibrary.VB6OptionButton
	Public WithEvents opSindical_000 As VBLibrary.VB6OptionButton
	Public WithEvents opAgrupColab_001 As VBLibrary.VB6OptionButton
	Public WithEvents opAgrupColab_000 As VBLibrary.VB6OptionButton
	Public WithEvents cmdPLst_000 As VBLibrary.VB6CommandButton
	Public WithEvents opMgDest_000 As VBLibrary.VB6OptionButton
	Public WithEvents opMgDest_001 As VBLibrary.VB6OptionButton
	Public WithEvents opMgDest_002 As VBLibrary.VB6OptionButton
	Public WithEvents cmdPLst_001 As VBLibrary.VB6CommandButton
	Public WithEvents opTpPess_002 As VBLibrary.VB6OptionButton
	Public WithEvents opTpPess_000 As VBLibrary.VB6OptionButton
	Public WithEvents opTpPess_001 As VBLibrary.VB6OptionButton

	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
		Me.ObjectIsInitializing = True
		InitializeComponent()
		Me.cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004, cmdPLst_000, cmdPLst_001})
		Me.opGrupo = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_001, opGrupo_000})
		Me.opSindical = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSindical_001, opSindical_000})
		Me.opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_001, opTpProc_000})
		Me.opAgrupColab = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAgrupColab_001, opAgrupColab_000})
		Me.opPartPAT = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opPartPAT_001, opPartPAT_000})
		Me.opTpPess = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpPess_002, opTpPess_000, opTpPess_001})
		Me.opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_000, opMgDest_001, opMgDest_002})
		Me.opRaisRetif = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRaisRetif_000, opRaisRetif_001})
		Me.opSitEst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_000, opSitEst_001})
		Me.ObjectIsInitializing = False
	End Sub
	'UPGRADE_NOTE: Form overrides dispose to clean up component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
#End Region
End Class
