Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f77Rais2015
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Third entry in the cmdPLst array built by InitializeComponents, after cmdPLst_004 and
    ''' cmdPLst_000, so its suffix does not give its position in that list.
    ''' </summary>
    Public WithEvents cmdPLst_001 As VBLibrary.VB6CommandButton
    ''' <summary>
    ''' InitializeComponents lists the opTpPess buttons in the order 002, 000, 001, so this button
    ''' comes first in that array.
    ''' </summary>
    Public WithEvents opTpPess_002 As VBLibrary.VB6OptionButton
    Public WithEvents opTpPess_000 As VBLibrary.VB6OptionButton
    Public WithEvents opTpPess_001 As VBLibrary.VB6OptionButton

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        cmdPLst = New VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004, cmdPLst_000, cmdPLst_001})
        opGrupo = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_001, opGrupo_000})
        opSindical = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSindical_001, opSindical_000})
        opTpProc = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_001, opTpProc_000})
        opAgrupColab = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAgrupColab_001, opAgrupColab_000})
        opPartPAT = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opPartPAT_001, opPartPAT_000})
        opTpPess = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpPess_002, opTpPess_000, opTpPess_001})
        opMgDest = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_000, opMgDest_001, opMgDest_002})
        opRaisRetif = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRaisRetif_000, opRaisRetif_001})
        opSitEst = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_000, opSitEst_001})
        MyBase.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components can be Nothing. Only release it on an explicit dispose, not from
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form is still disposed if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
