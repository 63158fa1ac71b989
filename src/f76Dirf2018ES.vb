' Partial form class that gathers individually declared option and command buttons into indexed
' control arrays and holds the form-level working state: two ADODB recordsets, Double accumulator
' arrays, fixed-layout record structures each paired with a text field, and many scalar fields.
' New runs the base constructor and then InitializeComponents, which builds the designer controls
' first so that every array element already exists. ObjectIsInitializing stays True while the
' arrays are built.
Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Dirf2018ES
    Inherits VBLibrary.VB6Form

#Region "Código gerado pelo Windows Form Designer"

    Private components As System.ComponentModel.IContainer

    Public opGrupo As VB6ControlArray(Of VB6OptionButton)

    Public cmdPLst As VB6ControlArray(Of VB6CommandButton)
    Public opSitDecl As VB6ControlArray(Of VB6OptionButton)
    ''' <summary>
    ''' An array's index follows the order of its literal in InitializeComponents, not the name
    ''' suffix. For example, opNatDecl(0) is opNatDecl_008 and opMgDest(0) is opMgDest_002, while
    ''' opSitDecl indexes 0 to 3 happen to match their suffixes.
    ''' </summary>
    Public opNatDecl As VB6ControlArray(Of VB6OptionButton)
    Public opTpProc As VB6ControlArray(Of VB6OptionButton)
    Public opMgDest As VB6ControlArray(Of VB6OptionButton)
    Public opSitEst As VB6ControlArray(Of VB6OptionButton)
    Public opRegRec As VB6ControlArray(Of VB6OptionButton)
    ''' <summary>
    ''' WithEvents lets handlers on this form bind to these buttons through Handles clauses.
    ''' </summary>
    Public WithEvents opSitDecl_000 As VB6OptionButton
    Public WithEvents opSitDecl_001 As VB6OptionButton
    Public WithEvents opSitDecl_002 As VB6OptionButton
    Public WithEvents opSitDecl_003 As VB6OptionButton

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' Field initializers such as oCmDialog, oDrf and Report1 have already run when this call
        ' returns, so they exist before InitializeComponents starts.
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opGrupo = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opGrupo_000, opGrupo_001})
        cmdPLst = New VB6ControlArray(Of VB6CommandButton)(New VB6CommandButton() {cmdPLst_004})
        opSitDecl = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opSitDecl_000, opSitDecl_001, opSitDecl_002, opSitDecl_003})
        opNatDecl = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opNatDecl_008, opNatDecl_000, opNatDecl_001, opNatDecl_002, opNatDecl_003, opNatDecl_004})
        opTpProc = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opTpProc_000, opTpProc_001})
        opMgDest = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
        opSitEst = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opSitEst_003, opSitEst_001, opSitEst_000})
        opRegRec = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opRegRec_001, opRegRec_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' The container is disposed only on explicit disposal. The Finally block still calls the base
    ''' Dispose if components.Dispose throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region

    Dim oCmDialog As New VB6CommonDialog

    ''' <summary>
    ''' These recordsets start as Nothing and must be assigned before any member is read.
    ''' </summary>
    Dim dsethea As ADODB.Recordset
    Dim dsetdet As ADODB.Recordset

    Dim oDrf As New oDirf2011
    Dim oDrfOcor As New oDirfOcorrencia
    Dim oDrfDet As New o77DirfDetalhe
    ''' <summary>
    ''' Upper bounds are inclusive, so this array is 15 by 261. vtDirf below is 14 by 261, one row
    ''' fewer than vtDirfAux and vtDirfGlo.
    ''' </summary>
    Dim vtDirfAux(14, 260) As Double
    Dim vrCodGrupo As Short
    Dim vrCodPessoa As Integer
    Dim Sql As String = ""

    ''' <summary>
    ''' This array has no bounds and stays Nothing until a ReDim sizes it.
    ''' </summary>
    Dim vtDedDep() As Double
    Dim vtDirf(13, 260) As Double
    Dim vtDirfGlo(14, 260) As Double
    ''' <summary>
    ''' A single As clause types both names, so lgOcorr and filialAnt are both Short.
    ''' </summary>
    Dim lgOcorr, filialAnt As Short
    Dim codRetAnt As String = ""
    Dim codPesAnt As Integer
    Dim mesAnt As Short
    Dim filialAtu As Short
    Dim filialCGCCompleto As String = ""
    Dim identifAnt As String = ""
    Dim nomeAnt As String = ""
    Dim identifAtu As String = ""
    Dim matrExtAnt As Integer
    Dim vtRegRec() As Object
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
    ''' <summary>
    ''' Each structure field is paired with a String field of the same name plus Tx.
    ''' </summary>
    Dim RegDirf01 As TD_Dirf012010
    Dim RegDirf01Tx As String = ""
    Dim RegDirf02 As TD_Dirf022010
    Dim RegDirf02Tx As String = ""
    Dim RegDirf03 As TD_Dirf032010
    Dim RegDirf03Tx As String = ""
    Dim RegDirf99 As TD_Dirf992010
    Dim RegDirf99Tx As String = ""

    ''' <summary>
    ''' These bounds give 3 rows by 13 columns.
    ''' </summary>
    Dim vtDedINSS(2, 12) As Double
    Dim DedTotINSS As Double
    Dim DedParcINSS As Double

    Dim RendSal As Double
    Dim RendFer As Double
    Dim RendPL As Double

    Dim mesAntSal As Short
    Dim mesAntFer As Short
    Dim mesAntPL As Short

    Dim mesAntSalDD As Short
    Dim mesAntFerDD As Short
    Dim mesAntPLDD As Short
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

    Dim vtRegBenef As TD_RegBenef()
    Dim sExSG108 As String = ""
    Dim iIdSubGrupo As Short

    ''' <summary>
    ''' NROLINHAERRO starts at 0 until code assigns it.
    ''' </summary>
    Dim NROLINHAERRO As Integer
End Class
