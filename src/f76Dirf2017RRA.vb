' Builds this form's designer controls and groups individually declared option buttons, plus one
' command button, into control arrays, then declares the form-level state for the rest of the
' class. The constructor's base call runs first, then the field initializers, then
' InitializeComponents. That method sets ObjectIsInitializing to True while the designer controls
' are built and the arrays assembled, and sets it back to False only after the last array exists.
' Option Strict Off permits late binding and implicit narrowing, which the Object-typed fields
' below rely on.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports ADODB

Imports VBLibrary
Imports CR_URLCheck

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class f76Dirf2017RRA
    Inherits VBLibrary.VB6Form

#Region "Windows Form Designer generated code "
	''' <summary>
	''' Any field declared As New below already exists when InitializeComponents runs, because VB
	''' field initializers run right after MyBase.New.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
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

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Finally guarantees the base form is disposed even if disposing the component container
		' throws.
		Try
			' The container is released only on an explicit dispose, not during finalization.
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public opGrupo As VB6ControlArray(Of VB6OptionButton)
	Public cmdPLst As VB6ControlArray(Of VB6CommandButton)
	Public opSitDecl As VB6ControlArray(Of VB6OptionButton)
	Public opNatDecl As VB6ControlArray(Of VB6OptionButton)
    Public opTpProc As VB6ControlArray(Of VB6OptionButton)
	Public opMgDest As VB6ControlArray(Of VB6OptionButton)
	Public opSitEst As VB6ControlArray(Of VB6OptionButton)
	Public opRegRec As VB6ControlArray(Of VB6OptionButton)
	Public WithEvents opTpProc_000 As VB6OptionButton
	Public WithEvents opTpProc_001 As VB6OptionButton
    Public WithEvents opSitEst_003 As VB6OptionButton
    Public WithEvents opSitEst_001 As VB6OptionButton
    Public WithEvents opSitEst_000 As VB6OptionButton
    Public WithEvents opRegRec_001 As VB6OptionButton
    Public WithEvents opRegRec_000 As VB6OptionButton
    Public WithEvents opNatDecl_008 As VB6OptionButton
    Public WithEvents opNatDecl_000 As VB6OptionButton
    Public WithEvents opNatDecl_001 As VB6OptionButton
    Public WithEvents opNatDecl_002 As VB6OptionButton
    Public WithEvents opNatDecl_003 As VB6OptionButton
    Public WithEvents opNatDecl_004 As VB6OptionButton
    Public WithEvents opGrupo_000 As VB6OptionButton
    Public WithEvents opGrupo_001 As VB6OptionButton
    Public WithEvents cmdPLst_004 As VB6CommandButton
    Public WithEvents opMgDest_002 As VB6OptionButton
    Public WithEvents opMgDest_001 As VB6OptionButton
    Public WithEvents opMgDest_000 As VB6OptionButton
    Public WithEvents opSitDecl_000 As VB6OptionButton
    Public WithEvents opSitDecl_001 As VB6OptionButton
    Public WithEvents opSitDecl_002 As VB6OptionButton
    Public WithEvents opSitDecl_003 As VB6OptionButton
#End Region

    ''' <summary>
    ''' These As New objects are created once per form instance and shared by all of its methods.
    ''' </summary>
    Dim oCmDialog As New VB6CommonDialog
    Dim dsethea As Recordset
    Dim dsetdet As Recordset

    Dim oDrf As New oDirf2011

    Dim oDrfRRA As New o77DirfRRA
    Dim oDrfOcor As New oDirfOcorrencia

    Dim oDrfDet As New o77DirfDetalhe

    ''' <summary>
    ''' VB bounds are upper indexes, so each of these arrays holds 10 elements, 0 through 9.
    ''' </summary>
    Dim vtDirfRRA(9) As TD_DirfRRA
    Dim vtDirfRRAAux(9) As TD_DirfRRA

    ''' <summary>
    ''' Dimensions 14 and 260 give 15 by 261 elements; vtDirf below has one row fewer than vtDirfAux
    ''' and vtDirfGlo.
    ''' </summary>
    Dim vtDirfAux(14, 260) As Double

    Dim vrCodGrupo As Short
    Dim vrCodPessoa As Integer
    Dim Sql As String = ""

    ''' <summary>
    ''' In VB.NET the trailing As applies to every name, so dtInicio and DtFinal are both Object and
    ''' are late-bound under Option Strict Off.
    ''' </summary>
    Dim dtInicio, DtFinal As Object
    ''' <summary>
    ''' Unsized arrays stay Nothing until a ReDim sizes them, so they need a ReDim before any
    ''' element is read or written.
    ''' </summary>
    Dim vtDedDep() As Double
    Dim vtDirf(13, 260) As Double
    Dim vtDirfGlo(14, 260) As Double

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
    ''' Bounds 2 and 12 give 3 rows of 13 entries each.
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
    ''' <summary>
    ''' Like vtDedDep, these tables remain Nothing until they are dimensioned.
    ''' </summary>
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
    Dim vRedSL, vRedAcSL, vRendAntSL As Double
    ''' <summary>
    ''' Every name in this list is Double, not only the last one, because the As clause covers the
    ''' whole declaration; the same holds for the declaration above.
    ''' </summary>
    Dim vRedFer, vRedAcFer, vRendAntFer, vRedPL, vRedAcPL, vRendAntPL, vRed13, vRedAc13, vRendAnt13, vRedExt As Double
    Dim sDenomOutrRend As String = ""
    Dim TotRendIsentos As Double
    Dim vtRegBenef As TD_RegBenef()
    Dim sExSG108 As String = ""
    Dim TotRRA As Double
    Dim sCnpjPrestadora As String = ""
    Dim iIdSubGrupo As Short
    Dim NROLINHAERRO As Integer

End Class
