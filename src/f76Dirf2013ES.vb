' Declares the designer half of a VB6-style form and the state its logic uses. The constructor
' calls InitializeComponents, which sets ObjectIsInitializing, runs InitializeComponent and then
' groups the individual option and command buttons into control arrays. The remaining fields hold
' ADODB recordsets, Double accumulator matrices, record structures with their text buffers, and
' many tracking values, shared by code outside this declaration.
Imports VBLibrary
Imports CRSql80
Imports CRRelMgr80.CROptionsPagina
Imports CRRelMgr80.CRGerenciadorRelatorios
Imports System.Management

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2013ES
	Inherits VBLibrary.VB6Form

#Region "Windows Form Designer generated code "
	''' <summary>
	''' Only runs the base constructor and the InitializeComponents override. Field initializers
	''' such as oCmDialog, oDrf and Report1 run right after MyBase.New, so those objects exist
	''' before the controls are built.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The Finally makes MyBase.Dispose run even if disposing the component container throws.
		Try
			' The container is disposed only on an explicit Dispose call (Disposing True), and
			' only if the designer created one.
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' These arrays stay Nothing until InitializeComponents fills them. Their element order is the
	''' order of the array literals there, not the name suffixes. For example, opNatDecl starts with
	''' opNatDecl_008, and opMgDest runs from _002 down to _000.
	''' </summary>
	Public opGrupo As VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public cmdPLst As VB6ControlArray(Of VBLibrary.VB6CommandButton)
	Public opSitDecl As VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opNatDecl As VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opTpProc As VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opMgDest As VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opSitEst As VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opRegRec As VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
	Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
	Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
	Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
		MyBase.ObjectIsInitializing = True
		InitializeComponent()
		opGrupo = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_000, opGrupo_001})
		cmdPLst = New VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004})
		opSitDecl = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitDecl_000, opSitDecl_001, opSitDecl_002, opSitDecl_003})
		opNatDecl = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opNatDecl_008, opNatDecl_000, opNatDecl_001, opNatDecl_002, opNatDecl_003, opNatDecl_004})
		opTpProc = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_000, opTpProc_001})
		opMgDest = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
		opSitEst = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_003, opSitEst_001, opSitEst_000})
		opRegRec = New VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegRec_001, opRegRec_000})
		MyBase.ObjectIsInitializing = False
	End Sub
#End Region

	Private oCmDialog As New VBLibrary.VB6CommonDialog
	Private dsethea As ADODB.Recordset
	Private dsetdet As ADODB.Recordset
	
	Private oDrf As New oDirf2011
	Private oDrfOcor As New oDirfOcorrencia
	
	''' <summary>
	''' VB bounds are inclusive upper limits, so this matrix is 15 by 41 (indices 0..14 and 0..40).
	''' </summary>
	Private vtDirfAux(14, 40) As Double
	Private vrCodGrupo As Short
	Private vrCodPessoa As Integer
	''' <summary>
	''' Strings start as "" rather than Nothing, so they can be concatenated or compared without a
	''' null check.
	''' </summary>
	Private Sql As String = ""
	Private dtInicio As Object
	Private DtFinal As Object
	
	''' <summary>
	''' Declared without bounds, so it is Nothing until a ReDim sizes it; the same holds for
	''' vtRegRec, vtSitEst, the tb arrays and vtRegBenef.
	''' </summary>
	Private vtDedDep() As Double
	''' <summary>
	''' Same 41 columns as vtDirfAux but one row fewer: 14 rows, indices 0..13.
	''' </summary>
	Private vtDirf(13, 40) As Double ''Totalizador.
	Private vtDirfGlo(14, 40) As Double ''Global (unificado entre filiais).
	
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
	''' Each structured record field has a matching Tx string field beside it.
	''' </summary>
	Private RegDirf01 As TD_Dirf012010
	Private RegDirf01Tx As String = ""
	Private RegDirf02 As TD_Dirf022010
	Private RegDirf02Tx As String = ""
	Private RegDirf03 As TD_Dirf032010
	Private RegDirf03Tx As String = ""
	Private RegDirf99 As TD_Dirf992010
	Private RegDirf99Tx As String = ""
	
	''12 Meses composto das estruturas:'1'-Base de Calc; '2'-INSS; '3'-CatA
	Private vtDedINSS(2, 12) As Double
	Private DedTotINSS As Double
	Private DedParcINSS As Double
	Private RendSal As Double
	Private RendFer As Double
	Private RendPL As Double
	'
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
	Private cpfRespCNPJ As String = ""
	
	Private Report1 As CRRelMgr80.CRGerenciadorRelatorios = New CRRelMgr80.CRGerenciadorRelatorios
	''' <summary>
	''' One As clause types all three names, so each is a Double starting at 0.
	''' </summary>
	Private vRedSL, vRedAcSL, vRendAntSL As Double
	Private vRedFer, vRedAcFer, vRendAntFer As Double
	Private vRedPL, vRedAcPL, vRendAntPL As Double
	Private vRed13, vRedAc13, vRendAnt13 As Double
	Private vRedExt As Double
	'
	Private sDenomOutrRend As String = ""
	Private TotRendIsentos As Double
	Private vtRegBenef() As TD_RegBenef
	Private sExSG108 As String = ""
End Class
