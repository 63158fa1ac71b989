' A designer-generated partial form class, derived from VB6Form, that gathers its separately
' declared option buttons and one command button into indexed control arrays while it initializes.
' It also holds form-wide state: two ADODB recordsets, several helper objects created with the
' form, fixed-size Double arrays, previous and current tracking values, address and contact
' strings, and record structures that each have a matching text buffer.
Option Strict Off
Option Explicit On
Imports VBLibrary
Imports CRToolBar80
Imports CRPLst80
Imports CRRelMgr80
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class f76Dirf2018RRA
	Inherits VB6Form
#Region "Código gerado pelo Windows Form Designer"
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		' The base constructor runs first. The overridden InitializeComponents then calls
		' InitializeComponent before it builds the arrays, because each array is filled from the
		' individual control fields. ObjectIsInitializing stays True for that whole span.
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

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			' The container is disposed only on an explicit Dispose call and only if one exists.
			' The Finally block makes sure the base Dispose still runs if that call throws.
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	Private components As System.ComponentModel.IContainer
	Public opGrupo As VB6ControlArray(Of VB6OptionButton)
	Public cmdPLst As VB6ControlArray(Of VB6CommandButton)
	Public opSitDecl As VB6ControlArray(Of VB6OptionButton)
	''' <summary>
	''' The buttons are passed in the order _008, then _000 through _004, so _008 comes first.
	''' Likewise opMgDest and opSitEst list their buttons from the highest suffix down.
	''' </summary>
	Public opNatDecl As VB6ControlArray(Of VB6OptionButton)
	Public opTpProc As VB6ControlArray(Of VB6OptionButton)
	Public opMgDest As VB6ControlArray(Of VB6OptionButton)
	Public opSitEst As VB6ControlArray(Of VB6OptionButton)
	Public opRegRec As VB6ControlArray(Of VB6OptionButton)

	''' <summary>
	''' Declared WithEvents so handlers can attach to each button by name; the same four instances
	''' also fill opSitDecl.
	''' </summary>
	Public WithEvents opSitDecl_000 As VB6OptionButton
	Public WithEvents opSitDecl_001 As VB6OptionButton
	Public WithEvents opSitDecl_002 As VB6OptionButton
	Public WithEvents opSitDecl_003 As VB6OptionButton
#End Region
	
	Dim oCmDialog As New VB6CommonDialog
	
	Dim dsethea As ADODB.Recordset
	Dim dsetdet As ADODB.Recordset
	
	Dim oDrf As New oDirf2011
	Dim oDrfRRA As New o77DirfRRA ' ET-Outros Rend
	Dim oDrfOcor As New oDirfOcorrencia
	Dim oDrfDet As New o77DirfDetalhe
	''' <summary>
	''' With a zero-based upper bound of 9, each array holds 10 entries.
	''' </summary>
	Dim vtDirfRRA(9) As TD_DirfRRA
	Dim vtDirfRRAAux(9) As TD_DirfRRA
	''' <summary>
	''' This is 15 by 261 cells, the same shape as vtDirfGlo, while vtDirf below has one row fewer
	''' (14 by 261).
	''' </summary>
	Dim vtDirfAux(14, 260) As Double
	
	Dim vrCodGrupo As Short
	Dim vrCodPessoa As Integer
	
	Dim Sql As String = ""
	
	''' <summary>
	''' Typed as Object, so any use is late-bound, which Option Strict Off allows.
	''' </summary>
	Dim dtInicio As Object
	Dim DtFinal As Object
	
	''' <summary>
	''' Declared with no size, so it is Nothing until a ReDim, and indexing it before that throws.
	''' </summary>
	Dim vtDedDep() As Double
	
	Dim vtDirf(13, 260) As Double
	Dim vtDirfGlo(14, 260) As Double
	Dim lgOcorr As Short 'INCLUSAO PARA VERIFICAR SE EXISTE OCORRENCIAS PARA UMA DETERMINADA PESSOA NA DIRF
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
	''' Bounds 2 and 12 give 3 rows by 13 columns.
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
	
	''' <summary>
	''' Created together with the form, so the form always holds a report manager instance.
	''' </summary>
	Dim Report1 As New CRGerenciadorRelatorios
	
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
	Dim sCnpjPrestadora As String = ""
	Dim iIdSubGrupo As Short
	
	Dim NROLINHAERRO As Integer
End Class
