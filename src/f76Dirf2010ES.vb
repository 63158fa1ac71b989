' A partial form class that holds the module-level state and the grouped option and command
' buttons for one form. The constructor builds the base form and then runs InitializeComponents.
' InitializeComponents sets ObjectIsInitializing, calls InitializeComponent to create the
' controls, wraps the individual buttons into indexed control arrays, and clears the flag. Dispose
' releases the component container and then the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class f76Dirf2010ES
    Inherits VBLibrary.VB6Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' A control's index in these arrays follows the order of the array literal in
    ''' InitializeComponents, not its name suffix. For example, opNatDecl(0) is opNatDecl_008 and
    ''' opMgDest(0) is opMgDest_002.
    ''' </summary>
    Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opSitDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opNatDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opRegRec As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' These four are also grouped into opSitDecl in suffix order, so opSitDecl(2) is
    ''' opSitDecl_002.
    ''' </summary>
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

    ''' <summary>
    ''' Fields declared with New are created for each form instance before the constructor body
    ''' runs, while dsethea and dsetdet stay Nothing until they are assigned.
    ''' </summary>
    Dim oCmDialog As New VBLibrary.VB6CommonDialog
    Dim dsethea As ADODB.Recordset
    Dim dsetdet As ADODB.Recordset
    Dim oDrf As New oDirf2011
    Dim oDrfOcor As New oDirfOcorrencia
    ''' <summary>
    ''' Visual Basic bounds are inclusive, so (14, 30) gives 15 by 31 elements. vtDirf(13, 30)
    ''' therefore has one row fewer than vtDirfAux and vtDirfGlo.
    ''' </summary>
    Dim vtDirfAux(14, 30) As Double
    Dim vrCodGrupo As Short
    Dim vrCodPessoa As Integer
    Dim Sql As String = ""
    Dim dtInicio As Object
    Dim DtFinal As Object
    ''' <summary>
    ''' Arrays declared without bounds, such as this one and vtRegRec, vtSitEst, tbEmp and
    ''' vtRegBenef, are Nothing until sized with ReDim, so indexing them earlier throws.
    ''' </summary>
    Dim vtDedDep() As Double
    Dim vtDirf(13, 30) As Double
    Dim vtDirfGlo(14, 30) As Double
    Dim lgOcorr As Short
    Dim filialAnt As Short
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
    ''' With inclusive bounds, this array holds 3 by 13 elements.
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
    Dim vtRegBenef() As TD_RegBenef

    ''' <summary>
    ''' The base constructor runs first so the form exists before InitializeComponents wraps the
    ''' controls created by InitializeComponent into arrays.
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

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' The container is released only on an explicit dispose, and only when it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
