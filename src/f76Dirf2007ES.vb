' Holds the designer half of a form: it groups individually named option and command buttons into
' control arrays once the components exist, disposes them on close, and declares the state the
' form's other code shares. That state includes two ADODB recordsets, several two-dimensional
' Double accumulators, and paired "previous" and "current" key values that are compared to detect
' breaks between groups of records. It also declares four record-layout objects, each paired with
' a string buffer, and address, phone and company/branch lookup fields. These fields keep their
' values for as long as the form instance lives.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary
Imports RotGeneral
Imports Rotinas
Imports VBChart

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2007ES
	Inherits VB6Form
	
#Region "Windows Form Designer generated code "
	''' <summary>
	''' The control-array fields below stay Nothing until InitializeComponents runs, so this
	''' constructor must call it before anything touches them.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponents()
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Each array is built in InitializeComponents from the WithEvents buttons below. Those lists
	''' do not always follow suffix order: opNatDecl starts with _008, and opMgDest, opSitEst and
	''' opRegRec run from the highest suffix down. Reordering a list changes which button sits at
	''' each position.
	''' </summary>
	Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	''' <summary>
	''' This array wraps a single button, cmdPLst_004.
	''' </summary>
	Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
	Public opSitDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opNatDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opRegRec As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public WithEvents opTpProc_000 As VBLibrary.VB6OptionButton
	Public WithEvents opTpProc_001 As VBLibrary.VB6OptionButton
	Public WithEvents opSitEst_003 As VBLibrary.VB6OptionButton
	Public WithEvents opSitEst_002 As VBLibrary.VB6OptionButton
	Public WithEvents opSitEst_001 As VBLibrary.VB6OptionButton
	Public WithEvents opSitEst_000 As VBLibrary.VB6OptionButton
	Public WithEvents opRegRec_001 As VBLibrary.VB6OptionButton
	Public WithEvents opRegRec_000 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_008 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_000 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_001 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_002 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_003 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_004 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_005 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_006 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_007 As VBLibrary.VB6OptionButton
	Public WithEvents opNatDecl_009 As VBLibrary.VB6OptionButton
	Public WithEvents opMgDest_002 As VBLibrary.VB6OptionButton
	Public WithEvents opMgDest_001 As VBLibrary.VB6OptionButton
	Public WithEvents opMgDest_000 As VBLibrary.VB6OptionButton
	Public WithEvents opGrupo_000 As VBLibrary.VB6OptionButton
	Public WithEvents opGrupo_001 As VBLibrary.VB6OptionButton
	Public WithEvents cmdPLst_004 As VBLibrary.VB6CommandButton
	Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
	Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
	Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
	Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton
	
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
		MyBase.ObjectIsInitializing = True
		InitializeComponent()
		opGrupo = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_000, opGrupo_001})
		cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004})
		opSitDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitDecl_000, opSitDecl_001, opSitDecl_002, opSitDecl_003})
		opNatDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opNatDecl_008, opNatDecl_000, opNatDecl_001, opNatDecl_002, opNatDecl_003, opNatDecl_004, opNatDecl_005, opNatDecl_006, opNatDecl_007, opNatDecl_009})
		opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_000, opTpProc_001})
		opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
		opSitEst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_003, opSitEst_002, opSitEst_001, opSitEst_000})
		opRegRec = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegRec_001, opRegRec_000})
		MyBase.ObjectIsInitializing = False
	End Sub
	
	''' <summary>
	''' The Finally ensures MyBase.Dispose runs even if disposing the container throws. The
	''' container is disposed only on an explicit dispose (disposing True) and only when it was
	''' created.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub
#End Region 
	
	Dim oCmDialog As New VBLibrary.VB6CommonDialog
	
	''' <summary>
	''' Both recordsets start as Nothing until other code assigns them.
	''' </summary>
	Dim dsethea As Recordset
	Dim dsetdet As Recordset
	Dim oDrf As New oDirf2007
	Dim oDrfOcor As New oDirfOcorrencia
	''' <summary>
	''' The bounds are upper indexes, not sizes: (14, 20) gives 15 rows of 21 Doubles, one row more
	''' than vtDirf's (13, 20).
	''' </summary>
	Dim vtDirfAux(14, 20) As Double
	Dim vrCodGrupo As Short
	Dim vrCodPessoa As Integer
	Dim Sql As String = ""
	Dim dtInicio As Object
	Dim DtFinal As Object
	''' <summary>
	''' This array has no elements until it is ReDim'd.
	''' </summary>
	Dim vtDedDep() As Double
	
	Dim vtDirf(13, 20) As Double
	Dim vtDirfGlo(14, 20) As Double
	
	'Declaração de des de variáveis destinadas a apurar e comparar
	'as chaves para definição de alterações para quebra de registros (grupo de pagamento e
	'mês, filial, código de retenção)
	'Para tanto devemos declarar abaixa as variáveis de comparação
	Dim lgOcorr As Short
	''' <summary>
	''' These hold the previous row's keys and are compared against the current values (filialAtu,
	''' identifAtu) to spot a change of group.
	''' </summary>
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
	''' <summary>
	''' Both Object arrays are unsized until ReDim.
	''' </summary>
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
	
	''' <summary>
	''' Each record object is created with True when the form is built and pairs with the Tx string
	''' of the same number.
	''' </summary>
	Dim RegDirf01 As New TD_Dirf012007(True)
	Dim RegDirf01Tx As String = ""
	Dim RegDirf02 As New TD_Dirf022007(True)
	Dim RegDirf02Tx As String = ""
	Dim RegDirf03 As New TD_Dirf032007(True)
	Dim RegDirf03Tx As String = ""
	Dim RegDirf99 As New TD_Dirf992007(True)
	Dim RegDirf99Tx As String = ""
	
	''' <summary>
	''' (2, 12) gives 3 rows, and each row indexes 0 through 12.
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
	''' <summary>
	''' These lookup tables are unsized until ReDim.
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
	''' <summary>
	''' The report manager is created together with the form, not on first use.
	''' </summary>
	Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios
	
	''' <summary>
	''' These Doubles start at 0 for each new form instance.
	''' </summary>
	Dim vRedSL, vRedAcSL, vRendAntSL As Double
	Dim vRedFer, vRedAcFer, vRendAntFer As Double
	Dim vRedPL, vRedAcPL, vRendAntPL As Double
	Dim vRed13, vRedAc13, vRendAnt13 As Double
	Dim vRedExt As Double
End Class
