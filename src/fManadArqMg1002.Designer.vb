Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class fManadArqMg1002
	Inherits VB6Form
    Public optConta As VB6ControlArray(Of VB6OptionButton)
    Public opCodFolManad As VB6ControlArray(Of VB6OptionButton)
    Public cmdPLst As VB6ControlArray(Of VB6CommandButton)
    Public opFinArq As VB6ControlArray(Of VB6OptionButton)
    Public opTpEmpresa As VB6ControlArray(Of VB6OptionButton)
    Public opRegEmp As VB6ControlArray(Of VB6OptionButton)
    Public opCrIdent As VB6ControlArray(Of VB6OptionButton)
    Public opAbrang As VB6ControlArray(Of VB6OptionButton)
    Public opEnqFol As VB6ControlArray(Of VB6OptionButton)

    Public WithEvents opCodFolManad_002 As VB6OptionButton
    Public WithEvents opCodFolManad_001 As VB6OptionButton
    Public WithEvents opCodFolManad_000 As VB6OptionButton
    Public WithEvents opFinArq_000 As VB6OptionButton
    Public WithEvents opFinArq_001 As VB6OptionButton
    Public WithEvents opFinArq_002 As VB6OptionButton
    Public WithEvents opTpEmpresa_001 As VB6OptionButton
    Public WithEvents opTpEmpresa_000 As VB6OptionButton
    Public WithEvents opCrIdent_001 As VB6OptionButton
    Public WithEvents opCrIdent_000 As VB6OptionButton
    Public WithEvents cmdPLst_005 As VB6CommandButton
    Public WithEvents opAbrang_002 As VB6OptionButton
    Public WithEvents opAbrang_001 As VB6OptionButton
    Public WithEvents opAbrang_000 As VB6OptionButton
    Public WithEvents opEnqFol_001 As VB6OptionButton
    Public WithEvents opEnqFol_000 As VB6OptionButton
    Public WithEvents opRegEmp_000 As VB6OptionButton
    Public WithEvents opRegEmp_001 As VB6OptionButton
    Public WithEvents cmdPLst_001 As VB6CommandButton
    Public WithEvents cmdPLst_000 As VB6CommandButton
    Public WithEvents cmdPLst_002 As VB6CommandButton
    Public WithEvents cmdPLst_003 As VB6CommandButton
    Public WithEvents cmdPLst_004 As VB6CommandButton
    Public WithEvents optConta_001 As VB6OptionButton
    Public WithEvents optConta_000 As VB6OptionButton

#Region "Código generado por el Diseñador de Windows Forms "
    <System.Diagnostics.DebuggerNonUserCode()> _
 Protected Overrides Sub InitializeComponents()

        'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
        'Se puede modificar utilizando el Diseñador de Windows Forms. 
        'No lo modifique con el editor de código.
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        Me.optConta = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {optConta_001, optConta_000})
        Me.opCodFolManad = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opCodFolManad_002, opCodFolManad_001, opCodFolManad_000})
        Me.cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004, cmdPLst_003, cmdPLst_002, cmdPLst_001, cmdPLst_000, cmdPLst_005})
        Me.opFinArq = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opFinArq_000, opFinArq_001, opFinArq_002})
        Me.opTpEmpresa = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpEmpresa_001, opTpEmpresa_000})
        Me.opRegEmp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegEmp_000, opRegEmp_001})
        Me.opCrIdent = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opCrIdent_001, opCrIdent_000})
        Me.opAbrang = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAbrang_002, opAbrang_001, opAbrang_000})
        Me.opEnqFol = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opEnqFol_001, opEnqFol_000})
        MyBase.ObjectIsInitializing = False
    End Sub
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer


    'Puede modificarse utilizando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
