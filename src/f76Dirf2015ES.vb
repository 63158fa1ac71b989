' Declares the designer-side half of a partial form that inherits VB6Form, holding grouped
' option-button arrays and many private working fields used by the form's other half. Those fields
' include two ADO recordsets, Double accumulator arrays, record structures with matching text
' buffers, and pairs of previous and current key values. The constructor calls
' InitializeComponents, which sets ObjectIsInitializing, runs InitializeComponent and then wraps
' individual designer controls into VB6ControlArray instances before clearing the flag. Dispose
' releases the component container and then the base form.
Imports CRAcesso80.cAcesso
Imports CRBase80
Imports CRBusRot80.cRot
Imports CRConexao80.cConexao
Imports CREmp80.cEmp
Imports CREmpGrupos80.cEmpGrupos
Imports CRErro80.cErro
Imports CRExcel80.cExcel
Imports CRFAD.cFAD
Imports CRFil80.cFil
Imports CRKey.cKey

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2015ES
    Inherits VBLibrary.VB6Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These control-array fields are Nothing until InitializeComponents assigns them, so no code
    ''' may index them before the constructor has finished.
    ''' </summary>
    Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opSitDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Array index does not match the suffix here: index 0 is opNatDecl_008, and _000 through _004
    ''' sit at indices 1 to 5.
    ''' </summary>
    Public opNatDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Indices run opposite to the suffixes: index 0 is opMgDest_002 and index 2 is opMgDest_000.
    ''' </summary>
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Index 0 is opSitEst_003, index 1 is _001 and index 2 is _000, so code reading an index must
    ''' not assume it equals the suffix.
    ''' </summary>
    Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Index 0 is opRegRec_001 and index 1 is opRegRec_000.
    ''' </summary>
    Public opRegRec As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' These four buttons go into opSitDecl in suffix order, so for this array the index equals the
    ''' suffix.
    ''' </summary>
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

    Private oCmDialog As New VBLibrary.VB6CommonDialog

    Private dsethea As ADODB.Recordset
    Private dsetdet As ADODB.Recordset
    Private oDrf As New oDirf2011
    Private oDrfOcor As New oDirfOcorrencia

    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 15 by 41 values; vtDirf below holds 14 by 41.
    ''' </summary>
    Private vtDirfAux(14, 40) As Double

    Private vrCodGrupo As Short, vrCodPessoa As Integer
    Private Sql As String = ""

    Private vtDedDep() As Double, vtDirf(13, 40) As Double, vtDirfGlo(14, 40) As Double

    Private lgOcorr As Short, filialAnt As Short, codRetAnt As String = "", codPesAnt As Integer, mesAnt As Short

    Private filialAtu As Short
    Private filialCGCCompleto As String = ""

    Private identifAnt As String = "", nomeAnt As String = "", identifAtu As String = "", matrExtAnt As Integer


    Private vtRegRec() As Object ' Object
    Private vtSitEst() As Object ' Object

    Private vr_Tp2_Tot As Integer

    Private filial_ant As Short, cdret_ant As String = ""

    Private cgcDecl As String = "", dddTelefResp As String = "", nroTelefResp As String = "", nrofaxResp As String = ""
    Private CPFMask As String = "", CPFFormat As String = ""
    Private filial_resp As String = "", cgcResp As String = ""

    Private rua As String = "", numero As String = "", complem As String = "", bairro As String = "", cep As String = "", cidade As String = "", estado As String = "", dddtelef As String = "", Telefone As String = "", Fax As String = ""

    Private vrNrSeq As Integer, vrRegDisq As Integer

    Private ArqMagto As Short
    Private RegDirf01 As TD_Dirf012010, RegDirf01Tx As String = ""
    Private RegDirf02 As TD_Dirf022010, RegDirf02Tx As String = ""
    Private RegDirf03 As TD_Dirf032010, RegDirf03Tx As String = ""
    Private RegDirf99 As TD_Dirf992010, RegDirf99Tx As String = ""

    ''' <summary>
    ''' Inclusive bounds give 3 rows by 13 columns, 39 Doubles in all.
    ''' </summary>
    Private vtDedINSS(2, 12) As Double
    ''' <summary>
    ''' In VB.NET the As clause applies to every name in the list, so all five are Double; likewise
    ''' all seven names on the next line are Short.
    ''' </summary>
    Private DedTotINSS, DedParcINSS, RendSal, RendFer, RendPL As Double
    Private mesAntSal, mesAntFer, mesAntPL, mesAntSalDD, mesAntFerDD, mesAntPLDD, mes13SalDD As Short

    '*** Rotina de Empresas Unificadas
    Private iMesBE As Short
    Private sCodEmpUnif As String = ""
    Private tbEmpUnif() As String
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
    ''' The report manager is created when the form is constructed, not on first use.
    ''' </summary>
    Dim Report1 As CRRelMgr80.CRGerenciadorRelatorios = New CRRelMgr80.CRGerenciadorRelatorios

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

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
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
        ' The Finally block ensures the base form is disposed even if releasing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
