' Declares the state of a designer-generated form that inherits VBLibrary.VB6Form: option-button
' control arrays, ADODB recordsets, helper objects, Double work tables, record structures with
' their text forms, and a report manager. The constructor calls InitializeComponents. That method
' raises the base ObjectIsInitializing flag, runs InitializeComponent, groups the individually
' declared buttons into control arrays, then clears the flag. Dispose releases the designer's
' component container before the base form cleans up. Option Strict Off permits late-bound use of
' the Object-typed fields such as dtInicio and vtRegRec.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.Compatibility
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2017ES
	Inherits VBLibrary.VB6Form
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These arrays stay Nothing until InitializeComponents fills them, after InitializeComponent
    ''' has created the buttons. Each index follows the order of that method's array literal, not
    ''' the name suffix: opNatDecl(0) is opNatDecl_008, and opMgDest(0) is opMgDest_002.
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
    ''' WithEvents lets Handles clauses receive these buttons' events directly, while the same four
    ''' instances are also reachable through opSitDecl by index 0 to 3.
    ''' </summary>
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

    ''' <summary>
    ''' Field initializers with New run after MyBase.New and before InitializeComponents, so these
    ''' helper objects exist before any control is built.
    ''' </summary>
    Private oCmDialog As New VBLibrary.VB6CommonDialog
	Private dsethea As ADODB.Recordset
	Private dsetdet As ADODB.Recordset
	Private oDrf As New oDirf2011
	Private oDrfOcor As New oDirfOcorrencia
	Private oDrfDet As New o77DirfDetalhe
    ''' <summary>
    ''' VB bounds are inclusive, so this table holds 15 by 261 Doubles, vtDirf holds 14 by 261, and
    ''' vtDirfGlo matches this one.
    ''' </summary>
    Private vtDirfAux(14, 260) As Double
    Private vrCodGrupo As Short
	Private vrCodPessoa As Integer
	Private Sql As String = "" ' variavel criada para escrever a frase SQL
	Private dtInicio As Object
	Private DtFinal As Object
    ''' <summary>
    ''' Declared without bounds, this array is Nothing until a ReDim sizes it; the same applies to
    ''' vtRegRec, vtSitEst, vtRegBenef and the tb arrays.
    ''' </summary>
    Private vtDedDep() As Double
    Private vtDirf(13, 260) As Double
    Private vtDirfGlo(14, 260) As Double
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
    Private vtRegRec() As Object
	Private vtSitEst() As Object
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

    Private rua As String = "" '-- Endere?o O 106
    Private numero As String = ""
    Private complem As String = ""
    Private bairro As String = ""
    Private cep As String = ""
    Private cidade As String = ""
    Private estado As String = ""
    Private dddtelef As String = ""
    Private Telefone As String = ""
    Private Fax As String = ""
    Private vrNrSeq As Integer 'n?mero L
    Private vrRegDisq As Integer

    Private ArqMagto As Short


    Private RegDirf01 As TD_Dirf012010
    Private RegDirf01Tx As String = ""
    Private RegDirf02 As TD_Dirf022010
    Private RegDirf02Tx As String = ""
    Private RegDirf03 As TD_Dirf032010
    Private RegDirf03Tx As String = ""
    Private RegDirf99 As TD_Dirf992010
    Private RegDirf99Tx As String = ""

    ''' <summary>
    ''' Inclusive bounds give 3 rows by 13 columns.
    ''' </summary>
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
    Private cpfRespCNPJ As String = "" 'CPF do Informante/Responsável pela declaração referente a declarante filial (a filial não tem CPF)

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

    Private sDenomOutrRend As String = ""
    Private TotRendIsentos As Double
    Private vtRegBenef() As TD_RegBenef

    Private sExSG108 As String = ""

    Private iIdSubGrupo As Short

    Private NROLINHAERRO As Integer

#Region "Windows Form Designer generated code "
	''' <summary>
	''' Each new form builds its controls and control arrays here, so they are usable once
	''' construction returns.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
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
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Finally makes the base form's Dispose run even if releasing the components throws.
		Try
			' Disposing is False on the finalizer path, so the component container is released
			' only on an explicit Dispose call.
			If Disposing Then
				' The container may be Nothing when the designer created no components, so it is
				' checked before use.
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
