' Partial designer class for a form: it declares option buttons and groups them into indexed
' control arrays, then declares private working state (recordsets, accumulator tables,
' previous-row trackers, record buffers and their text) used by the form's processing. The
' constructor calls InitializeComponents, which runs InitializeComponent before building the
' arrays from the individual button fields. The base flag ObjectIsInitializing is held true for
' the whole setup. Dispose releases the component container and then always defers to the base
' class.
Imports ADODB
Imports CRRelMgr80


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2007
	Inherits VBLibrary.VB6Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each array is filled in InitializeComponents only after InitializeComponent has created the
    ''' buttons, so the arrays are Nothing before the constructor finishes.
    ''' </summary>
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
    ''' <summary>
    ''' opNatDecl lists opNatDecl_008 first, so opNatDecl(0) is opNatDecl_008 and opNatDecl(1) is
    ''' opNatDecl_000; the array index does not match the name suffix here.
    ''' </summary>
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
    ''' <summary>
    ''' opMgDest is built in reverse: opMgDest(0) is opMgDest_002 and opMgDest(2) is opMgDest_000.
    ''' opSitEst and opRegRec are reversed the same way, for example opSitEst(0) is opSitEst_003.
    ''' </summary>
    Public WithEvents opMgDest_002 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_001 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton
	
	Dim oCmDialog As New VBLibrary.VB6CommonDialog ''INCLUIR NO PROJETO A REFERENCIA A COMMON DIALOG CONTROL 6.0 (SP6) ****
	''' <summary>
	''' In VB.NET both names in this declaration are typed as ADODB.Recordset.
	''' </summary>
	Dim dsethea, dsetdet As ADODB.Recordset
	Dim oDrf As New oDirf2007
	Dim oDrfOcor As New oDirfOcorrencia
    ''' <summary>
    ''' Bounds are inclusive upper limits, so this table has 15 by 8 cells. vtDirf below is 14 by 8
    ''' and vtDirfGlo 15 by 8.
    ''' </summary>
    Dim vtDirfAux(14, 7) As Double
	Dim vrCodGrupo As Short
	Dim vrCodPessoa As Integer
	Dim Sql As String = ""
    ''' <summary>
    ''' Declared as Object, so these can hold dates, Nothing or any other value without conversion.
    ''' </summary>
    Dim dtInicio, DtFinal As Object
    Dim vtDedDep() As Double
    Dim vtDirf(13, 7) As Double
    Dim vtDirfGlo(14, 7) As Double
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
    ''' <summary>
    ''' Both vtRegRec and vtSitEst are unsized Object arrays until they are ReDim'd.
    ''' </summary>
    Dim vtRegRec(), vtSitEst() As Object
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
	''' <summary>
	''' Both counters are Integer and start at 0.
	''' </summary>
	Dim vrNrSeq, vrRegDisq As Integer
    Dim ArqMagto As Short
    Dim RegDirf01 As New TD_Dirf012007(True)
	Dim RegDirf01Tx As String = ""
    Dim RegDirf02 As New TD_Dirf022007(True)
	Dim RegDirf02Tx As String = ""
    Dim RegDirf03 As New TD_Dirf032007(True)
	Dim RegDirf03Tx As String = ""
    Dim RegDirf99 As New TD_Dirf992007(True)
    Dim RegDirf99Tx As String = ""

	''' <summary>
	''' Indices 0 to 2 by 0 to 12 give 3 by 13 slots, so a month number from 1 to 12 can be used
	''' directly with slot 0 to spare.
	''' </summary>
	Dim vtDedINSS(2, 12) As Double ' [tp,mês]
	Dim DedTotINSS, DedParcINSS As Double
	'DedTotINSS - Valor total acumulado, 'DedParcINSS - Valor parcial para cada tipo de rendimento
	Dim RendSal, RendFer, RendPL As Double
    ''' <summary>
    ''' All three are Short and start at 0.
    ''' </summary>
    Dim mesAntSal, mesAntFer, mesAntPL As Short
    Dim mesAntSalDD, mesAntFerDD, mesAntPLDD, mes13SalDD As Short
    Dim iMesBE As Short ' Mês Base de Cálculo do Exercício "MP 529"
	Dim sCodEmpUnif As String = ""
    Dim tbEmpUnif() As String
    Dim tbEmp() As String
    Dim tbFil() As Short
    Dim tbFilUni() As Short
	Dim sTpEmpresa As String = ""
	Dim sListaEmp As String = ""
	Dim sCodEmp As String = ""
    Dim iIndEmp, iNrEmpProc As Short
	Dim nomeFilial As String = ""
	Dim tipoFilial As String = ""
    Dim cpfRespCNPJ As String = ""
	Dim Report1 As New CRGerenciadorRelatorios
	
    Dim vRedSL, vRedAcSL, vRendAntSL As Double
    Dim vRedFer, vRedAcFer, vRendAntFer As Double
    Dim vRedPL, vRedAcPL, vRendAntPL As Double
    Dim vRed13, vRedAc13, vRendAnt13 As Double ' MP 670
    Dim vRedExt As Double ' Redução Extraordinário / RRA

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base form must be constructed first, so that InitializeComponents works on a ready
        ' base object.
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opSitDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitDecl_000, opSitDecl_001, opSitDecl_002, opSitDecl_003})
        opNatDecl = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opNatDecl_008, opNatDecl_000, opNatDecl_001, opNatDecl_002, opNatDecl_003, opNatDecl_004, opNatDecl_005, opNatDecl_006, opNatDecl_007, opNatDecl_009})
        opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_000, opTpProc_001})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
        opSitEst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_003, opSitEst_002, opSitEst_001, opSitEst_000})
        opRegRec = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegRec_001, opRegRec_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees MyBase.Dispose runs even if disposing the container throws.
        Try
            ' The container may be Nothing when no designer component was ever added, hence the
            ' check; it is touched only on an explicit dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
	
End Class
