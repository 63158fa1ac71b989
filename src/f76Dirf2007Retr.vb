' Holds the state and startup wiring for a form that works with two ADODB recordsets, fixed-layout
' record structures and a report manager. The constructor calls InitializeComponents. That method
' runs InitializeComponent and then groups the individual buttons into control arrays, with
' ObjectIsInitializing set for the whole setup. The Double arrays, record structures and string
' fields are private state shared by the form's other members. Dispose releases the components
' container before the base class.
Imports ADODB
Imports CRRelMgr80
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class f76Dirf2007Retr
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Disposed only when Dispose is called with disposing True and the container is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each control array stays Nothing until InitializeComponents builds it. Its index order
    ''' follows the array literal, not the name suffix: for opNatDecl, index 0 is opNatDecl_008 and
    ''' index 9 is opNatDecl_009; for opMgDest, index 0 is opMgDest_002.
    ''' </summary>
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opSitDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opNatDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' These four buttons also sit in opSitDecl at indexes 0 to 3, in suffix order.
    ''' </summary>
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

    Private oCmDialog As New VBLibrary.VB6CommonDialog
    Private dsethea As ADODB.Recordset
    Private dsetdet As ADODB.Recordset
    Private oDrf As New oDirf2007
    Private oDrfOcor As New oDirfOcorrencia
    ''' <summary>
    ''' VB upper bounds are inclusive, so (14, 7) gives 15 by 8 elements, vtDirf gives 14 by 8 and
    ''' vtDedINSS gives 3 by 13.
    ''' </summary>
    Private vtDirfAux(14, 7) As Double
    Private vrCodPessoa As Integer
    Private Sql As String = ""
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until it is given a size.
    ''' </summary>
    Private vtDedDep() As Double
    Private vtDirf(13, 7) As Double
    Private vtDirfGlo(14, 7) As Double
    Private lgOcorr As Short
    Private filialAnt As Short
    Private codRetAnt As String = ""
    Private codPesAnt As Integer
    Private mesAnt As Short
    Private filialAtu As Short
    Private filialCGCCompleto As String = ""
    Private identifAnt As String = ""
    Private nomeAnt As String = ""
    Private identifAtu As String = ""
    Private matrExtAnt As Integer
    Private vr_Tp2_Tot As Integer
    Private filial_ant As Short
    Private cdret_ant As String = ""
    Private cgcDecl As String = ""
    Private dddTelefResp As String = ""
    Private nroTelefResp As String = ""
    Private nrofaxResp As String = ""
    Private CPFMask As String = ""
    Private CPFFormat As String = ""
    Private filial_resp As String = ""
    Private cgcResp As String = ""
    Private rua As String = ""
    Private numero As String = ""
    Private complem As String = ""
    Private bairro As String = ""
    Private cep As String = ""
    Private cidade As String = ""
    Private estado As String = ""
    Private dddtelef As String = ""
    Private Telefone As String = ""
    Private Fax As String = ""
    Private vrNrSeq As Integer
    Private vrRegDisq As Integer
    Private ArqMagto As Short
    ''' <summary>
    ''' Each record is built with True when the form is created and is paired with a String field
    ''' beside it.
    ''' </summary>
    Private RegDirf01 As TD_Dirf012007 = New TD_Dirf012007(True)
    Private RegDirf01Tx As String = ""
    Private RegDirf02 As TD_Dirf022007 = New TD_Dirf022007(True)
    Private RegDirf02Tx As String = ""
    Private RegDirf03 As TD_Dirf032007 = New TD_Dirf032007(True)
    Private RegDirf03Tx As String = ""
    Private RegDirf99 As TD_Dirf992007 = New TD_Dirf992007(True)
    Private RegDirf99Tx As String = ""
    Private vtDedINSS(2, 12) As Double
    Private DedTotINSS As Double
    Private DedParcINSS As Double
    Private RendSal As Double
    Private RendFer As Double
    Private RendPL As Double
    Private mesAntSal As Short
    Private mesAntFer As Short
    Private mesAntPL As Short
    Private mesAntSalDD As Short
    Private mesAntFerDD As Short
    Private mesAntPLDD As Short
    Private mes13SalDD As Short
    Private iMesBE As Short
    Private sCodEmpUnif As String = ""
    Private tbEmp() As String
    Private tbFil() As Short
    Private tbFilUni() As Short
    Private sTpEmpresa As String = ""
    Private sListaEmp As String = ""
    Private sCodEmp As String = ""
    Private iIndEmp As Short
    Private iNrEmpProc As Short
    Private nomeFilial As String = ""
    Private tipoFilial As String = ""
    Private cpfRespCNPJ As String = ""
    ''' <summary>
    ''' Created along with the form, before the constructor body runs.
    ''' </summary>
    Private Report1 As New CRRelMgr80.CRGerenciadorRelatorios
    Private vRedSL As Double
    Private vRedAcSL As Double
    Private vRendAntSL As Double
    Private vRedFer As Double
    Private vRedAcFer As Double
    Private vRendAntFer As Double
    Private vRedPL As Double
    Private vRedAcPL As Double
    Private vRendAntPL As Double
    Private vRed13 As Double
    Private vRedAc13 As Double
    Private vRendAnt13 As Double
    Private vRedExt As Double

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The base form is constructed first, so InitializeComponents runs on a fully built base.
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004})
        opGrupo = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_001, opGrupo_000})
        opSitDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitDecl_000, opSitDecl_001, opSitDecl_002, opSitDecl_003})
        opNatDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opNatDecl_008, opNatDecl_000, opNatDecl_001, opNatDecl_002, opNatDecl_003, opNatDecl_004, opNatDecl_005, opNatDecl_006, opNatDecl_007, opNatDecl_009})
        opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_000, opTpProc_001})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
        opSitEst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_003, opSitEst_002, opSitEst_001, opSitEst_000})
        opRegRec = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegRec_001, opRegRec_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if components.Dispose throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
