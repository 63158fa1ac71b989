' Declares the form-level state of a Windows form built on the VB6 compatibility base class:
' grouped option and command buttons, ADODB recordsets, numeric accumulator arrays and scalar
' fields that the form's procedures share. Construction runs InitializeComponents, which sets the
' base class's ObjectIsInitializing flag, lets InitializeComponent set up the controls, wraps
' individual buttons into control arrays and then clears the flag. Disposal releases the component
' container before handing off to the base form. Option Strict Off permits late-bound use of the
' Object-typed fields.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2012ES
    Inherits VBLibrary.VB6Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control array stays Nothing until InitializeComponents builds it, so code running
    ''' before that point cannot index these.
    ''' </summary>
    Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opSitDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' InitializeComponents lists opNatDecl as _008 followed by _000 to _004, so list position does
    ''' not follow the name suffix. opMgDest, opSitEst and opRegRec are likewise listed with the
    ''' highest suffix first, for example opMgDest as _002, _001, _000.
    ''' </summary>
    Public opNatDecl As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opRegRec As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public WithEvents opSitDecl_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitDecl_003 As VBLibrary.VB6OptionButton

    ''' <summary>
    ''' Fields declared As New get their instances while the form is constructed, before the
    ''' constructor body calls InitializeComponents.
    ''' </summary>
    Dim oCmDialog As New VBLibrary.VB6CommonDialog
    Dim dsethea As Recordset
    Dim dsetdet As Recordset
    Dim oDrf As New oDirf2011
    Dim oDrfOcor As New oDirfOcorrencia
    ''' <summary>
    ''' VB array bounds are inclusive upper limits, so this is 15 by 31 elements (0 to 14, 0 to 30),
    ''' one row more than vtDirf.
    ''' </summary>
    Dim vtDirfAux(14, 30) As Double
    Dim vrCodGrupo As Short
    Dim vrCodPessoa As Integer
    Dim Sql As String = ""
    Dim dtInicio As Object
    Dim DtFinal As Object
    ''' <summary>
    ''' Declared without bounds, this array is Nothing until it is dimensioned, as are the other
    ''' unsized arrays below.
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
    ''' Bounds 2 and 12 give 3 by 13 elements, indices 0 to 2 and 0 to 12.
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
    ''' The constructor does all of its setup through InitializeComponents. The arrays there wrap
    ''' whatever button instances the fields hold at that moment, so they must be built after
    ''' InitializeComponent has run.
    ''' </summary>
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
        ' Finally makes the base form's Dispose run even if releasing the components throws.
        Try
            ' The container is released only on explicit disposal, meaning disposing is True, and
            ' only when it exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
