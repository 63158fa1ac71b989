' Part of a form class: it gathers single option and command buttons into indexed control arrays
' and declares the form-level working state. That state includes recordsets, helper objects,
' fixed-size numeric accumulators, previous and current tracking values, declarant and
' responsible-party address fields, and record structures paired with text strings. The
' constructor calls InitializeComponents, which raises ObjectIsInitializing, creates the designer
' controls, and only then wraps them into arrays. The arrays therefore depend on those controls
' already existing.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2015RRA
	Inherits VBLibrary.VB6Form

#Region "Código gerado pelo Projetista do Windows Form "

    'Obrigatória para o projetista do Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control array takes its index order from its array literal, not from the suffix in the
    ''' control name.
    ''' </summary>
    Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opSitDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Index 0 here is opNatDecl_008 and index 1 is opNatDecl_000, so any index-based check is
    ''' shifted by one from the suffixes.
    ''' </summary>
    Public opNatDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Order is reversed: index 0 is opMgDest_002 and index 2 is opMgDest_000.
    ''' </summary>
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Also reversed: index 0 is opRegRec_001 and index 1 is opRegRec_000.
    ''' </summary>
    Public opRegRec As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

    ''' <summary>
    ''' The constructor must run InitializeComponents so that the control arrays are filled before
    ''' any handler uses them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opGrupo = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_000, opGrupo_001})
        cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004})
        opSitDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitDecl_000, opSitDecl_001, opSitDecl_002, opSitDecl_003})
        opNatDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opNatDecl_008, opNatDecl_000, opNatDecl_001, opNatDecl_002, opNatDecl_003, opNatDecl_004})
        opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_000, opTpProc_001})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
        opSitEst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_003, opSitEst_001, opSitEst_000})
        opRegRec = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegRec_001, opRegRec_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even when disposing the component container
        ' throws.
        Try
            ' The container is disposed only on the explicit-dispose path and only if it was
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' These four controls become opSitDecl indexes 0 to 3, in the same order.
    ''' </summary>
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

    Dim oCmDialog As New VBLibrary.VB6CommonDialog

    Dim dsethea, dsetdet As Recordset
    Dim oDrf As New oDirf2011

    Dim oDrfRRA As New o77DirfRRA
    Dim oDrfOcor As New oDirfOcorrencia

    ''' <summary>
    ''' A VB upper bound of 9 gives ten elements, indexes 0 through 9.
    ''' </summary>
    Dim vtDirfRRA(9) As TD_DirfRRA
    Dim vtDirfRRAAux(9) As TD_DirfRRA
    ''' <summary>
    ''' Dimensions 14 and 120 give 15 by 121 cells, one row more than vtDirf.
    ''' </summary>
    Dim vtDirfAux(14, 120) As Double
    Dim vrCodGrupo As Short
    Dim vrCodPessoa As Integer
    Dim Sql As String = ""
    ''' <summary>
    ''' These are typed Object, so with Option Strict Off their date handling is late-bound.
    ''' </summary>
    Dim dtInicio, DtFinal As Object
    ''' <summary>
    ''' The array has no bounds until it is ReDim'd, and it stays Nothing until then.
    ''' </summary>
    Dim vtDedDep() As Double
    Dim vtDirf(13, 120) As Double

    Dim vtDirfGlo(14, 120) As Double
    Dim lgOcorr As Short
    Dim filialAnt As Short
    Dim codPesAnt As Integer
    Dim codRetAnt As String = ""
    Dim mesAnt As Short
    Dim filialAtu As Short
    Dim filialCGCCompleto As String = ""
    Dim identifAnt As String = ""
    Dim nomeAnt As String = ""
    Dim identifAtu As String = ""
    Dim matrExtAnt As Integer
    Dim vtRegRec() As Object
    Dim vtSitEst() As Object
    Dim vr_Tp2_Tot As Integer
    Dim filial_ant As Short
    Dim cdret_ant As String = ""
    Dim cgcDecl As String = ""
    Dim dddTelefResp As String = ""
    Dim nroTelefResp As String = ""
    Dim nrofaxResp As String = ""
    Dim CPFMask As String = ""
    Dim CPFFormat As String = ""
    Dim filial_resp As String = ""
    Dim cgcResp As String = ""
    Dim rua As String = ""
    Dim numero As String = ""
    Dim complem As String = ""
    Dim bairro As String = ""
    Dim cep As String = ""
    Dim cidade As String = ""
    Dim estado As String = ""
    Dim dddtelef As String = ""
    Dim Telefone As String = ""
    Dim Fax As String = ""
    Dim vrNrSeq As Integer
    Dim vrRegDisq As Integer
    Dim ArqMagto As Short
    Dim RegDirf01 As TD_Dirf012010
    Dim RegDirf01Tx As String = ""
    Dim RegDirf02 As TD_Dirf022010
    Dim RegDirf02Tx As String = ""
    Dim RegDirf03 As TD_Dirf032010
    Dim RegDirf03Tx As String = ""
    Dim RegDirf99 As TD_Dirf992010
    Dim RegDirf99Tx As String = ""
    ''' <summary>
    ''' The bounds give 3 rows by 13 columns, indexes 0 to 2 and 0 to 12.
    ''' </summary>
    Dim vtDedINSS(2, 12) As Double
    Dim DedTotINSS As Double
    Dim DedParcINSS As Double
    Dim RendSal, RendFer, RendPL As Double
    Dim mesAntSal, mesAntFer, mesAntPL As Short
    Dim mesAntSalDD, mesAntFerDD, mesAntPLDD As Short
    Dim mes13SalDD As Short
    Dim iMesBE As Short
    Dim sCodEmpUnif As String = ""
    Dim tbEmpUnif() As String
    Dim tbEmp() As String
    Dim tbFil() As Short
    Dim tbFilUni() As Short
    Dim sTpEmpresa As String = ""
    Dim sListaEmp As String = ""
    Dim sCodEmp As String = ""
    Dim iIndEmp As Short
    Dim iNrEmpProc As Short
    Dim nomeFilial As String = ""
    Dim tipoFilial As String = ""
    Dim cpfRespCNPJ As String = ""
    ''' <summary>
    ''' The report manager is created together with each form instance.
    ''' </summary>
    Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios
    Dim vRedSL As Double
    Dim vRedAcSL As Double
    Dim vRendAntSL As Double
    Dim vRedFer As Double
    Dim vRedAcFer As Double
    Dim vRendAntFer As Double
    Dim vRedPL As Double
    Dim vRedAcPL As Double
    Dim vRendAntPL As Double
    Dim vRed13 As Double
    Dim vRedAc13 As Double
    Dim vRendAnt13 As Double
    Dim vRedExt As Double
    Dim sDenomOutrRend As String = ""
    Dim TotRendIsentos As Double
    Dim vtRegBenef() As TD_RegBenef
    Dim sExSG108 As String = ""
    Dim TotRRA As Double


End Class
