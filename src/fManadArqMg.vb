' Holds the state and designer setup of a form that builds a record-based output file. For each
' record code there is a record object, a string buffer and an integer counter, plus three more
' counters, and these fields are kept for the whole life of the form. The creation step first
' builds the designer controls and then groups the numbered option and command buttons into
' control arrays. Dispose frees the designer container before the base form.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class fManadArqMg
	Inherits VBLibrary.VB6Form

    Private components As System.ComponentModel.IContainer

    Dim oCmDialog As New VBLibrary.VB6CommonDialog
Dim oMan As New oManad
Dim oEstCUs As New oEstrCmpUsr
Dim vtTpFol() As Object
Dim Sql As String = ""
Dim Sqln As String = ""
Dim dset As ADODB.Recordset
Dim dsethd As ADODB.Recordset
Dim vrNrSeq As Integer

Dim ArqMagto As Short


Dim Reg0000 As New TD_ManadReg0000(True)
Dim Reg0001 As New TD_ManadReg0001(True)
Dim Reg0100 As New TD_ManadReg0100(True)
Dim Reg0990 As New TD_ManadReg0990(True)
Dim RegK001 As New TD_ManadRegK001(True)
Dim RegK050 As New TD_ManadRegK050(True)
Dim RegK100 As New TD_ManadRegK100(True)
Dim RegK150 As New TD_ManadRegK150(True)
Dim RegK200 As New TD_ManadRegK200(True)
Dim RegK250 As New TD_ManadRegK250(True)
Dim RegK300 As New TD_ManadRegK300(True)
Dim RegK990 As New TD_ManadRegK990(True)
Dim Reg9000 As New TD_ManadReg9000(True)
Dim Reg9900 As New TD_ManadReg9900(True)
Dim Reg9990 As New TD_ManadReg9990(True)
Dim Reg9999 As New TD_ManadReg9999(True)

Dim Reg0000x As String = ""
Dim Reg0001x As String = ""
Dim Reg0100x As String = ""
Dim Reg0990x As String = ""
Dim RegK001x As String = ""
Dim RegK050x As String = ""
Dim RegK100x As String = ""
Dim RegK150x As String = ""
Dim RegK200x As String = ""
Dim RegK250x As String = ""
Dim RegK300x As String = ""
Dim RegK990x As String = ""
Dim Reg9000x As String = ""
Dim Reg9900x As String = ""
Dim Reg9990x As String = ""
Dim Reg9999x As String = ""


Dim TtReg0000 As Integer
Dim TtReg0001 As Integer
Dim TtReg0100 As Integer
Dim TtReg0990 As Integer
Dim TtRegK001 As Integer
Dim TtRegK050 As Integer
Dim TtRegK100 As Integer
Dim TtRegK150 As Integer
Dim TtRegK200 As Integer
Dim TtRegK250 As Integer
Dim TtRegK300 As Integer
Dim TtRegK990 As Integer
Dim TtReg9000 As Integer
Dim TtReg9900 As Integer
Dim TtReg9990 As Integer
Dim TtReg9999 As Integer
Dim TtRegBl0 As Integer
Dim TtRegBlK As Integer
Dim TtRegBl9 As Integer

Dim CGCFormat As String = ""
Dim CGCMask As String = ""
Dim CeiFormat As String = ""
Dim CEImask As String = ""
Dim CPFFormat As String = ""
Dim CPFMask As String = ""

Dim codPessoaAnt As Integer
Dim atualiz As Short
Dim dataResc As String
Dim dataRescAnt As String
'decide se Fol.Gerencial ou Caixa
Dim categ As String = ""
Dim categAnt As String = ""


Dim iTpFolha As Short '1-gerencial; 0-caixa

Dim vtRubGer() As Object
Dim vtCNPJ() As Object
Dim NroCnpj As Short

Dim vrTpPlano As String = "" 'ECD
Dim vrCodGrupo As Short
Dim vrCodGrupoCtb As Short


    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opFinArq As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpEmpresa As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opRegEmp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opCrIdent As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opAbrang As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opEnqFol As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004, cmdPLst_003, cmdPLst_002, cmdPLst_001, cmdPLst_000})
        opFinArq = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opFinArq_000, opFinArq_001, opFinArq_002})
        opTpEmpresa = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpEmpresa_001, opTpEmpresa_000})
        opRegEmp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegEmp_000, opRegEmp_001})
        opCrIdent = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opCrIdent_001, opCrIdent_000})
        opAbrang = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAbrang_001, opAbrang_000})
        opEnqFol = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opEnqFol_001, opEnqFol_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the call comes from finalization, so the managed container
            ' is left alone, and the Nothing check covers forms that never created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
