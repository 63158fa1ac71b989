' Declares the controls and private working state of a form built on a VB6 compatibility base
' class. The constructor runs InitializeComponents, which sets ObjectIsInitializing, lets the
' designer's InitializeComponent create the individual buttons, and then wraps those buttons into
' control arrays. Other private fields hold ADO recordsets, fixed-size Double tables, values
' carried from a previous record, address text and running totals.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f77ComprovRendimentos2013
    Inherits VBLibrary.VB6Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These arrays stay Nothing until InitializeComponents runs. Each is filled in the order given
    ''' there, which is not always ascending by suffix: cmdPLst holds _004, _001 and _000 in that
    ''' order.
    ''' </summary>
    Public opGrupo As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opOrdem As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opIdFilial As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opIndRet As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opBenImp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opAbrang As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these buttons. The designer's InitializeComponent
    ''' assigns them before the arrays are built.
    ''' </summary>
    Public WithEvents opGrupo_000 As VBLibrary.VB6OptionButton
    Public WithEvents opGrupo_001 As VBLibrary.VB6OptionButton
    Public WithEvents cmdPLst_004 As VBLibrary.VB6CommandButton
    Public WithEvents opOrdem_000 As VBLibrary.VB6OptionButton
    Public WithEvents opOrdem_001 As VBLibrary.VB6OptionButton
    Public WithEvents opOrdem_002 As VBLibrary.VB6OptionButton
    Public WithEvents opOrdem_003 As VBLibrary.VB6OptionButton
    Public WithEvents opOrdem_004 As VBLibrary.VB6OptionButton
    Public WithEvents opTpProc_001 As VBLibrary.VB6OptionButton
    Public WithEvents opTpProc_000 As VBLibrary.VB6OptionButton
    Public WithEvents opIdFilial_002 As VBLibrary.VB6OptionButton
    Public WithEvents opIdFilial_001 As VBLibrary.VB6OptionButton
    Public WithEvents opIdFilial_000 As VBLibrary.VB6OptionButton
    Public WithEvents cmdPLst_001 As VBLibrary.VB6CommandButton
    Public WithEvents opIndRet_001 As VBLibrary.VB6OptionButton
    Public WithEvents opIndRet_000 As VBLibrary.VB6OptionButton
    Public WithEvents opBenImp_001 As VBLibrary.VB6OptionButton
    Public WithEvents opBenImp_000 As VBLibrary.VB6OptionButton
    Public WithEvents opAbrang_003 As VBLibrary.VB6OptionButton
    Public WithEvents cmdPLst_000 As VBLibrary.VB6CommandButton
    Public WithEvents opAbrang_002 As VBLibrary.VB6OptionButton
    Public WithEvents opAbrang_001 As VBLibrary.VB6OptionButton
    Public WithEvents opAbrang_000 As VBLibrary.VB6OptionButton

    Private oCRndPago As oCompRendPagos
    Private oCRndOcor As oCompRendOcor
    Private dsethea As ADODB.Recordset
    Private dsetdet As ADODB.Recordset
    Private dsetgsg As ADODB.Recordset
    Private dsetdep As ADODB.Recordset

    Private vrCodGrupo As Short
    Private vrCodPessoa As Integer
    Private Sql As String = ""
    ''' <summary>
    ''' Both variables are typed Object, so they take any value and are late-bound.
    ''' </summary>
    Private dtInicio, DtFinal As Object

    ''' <summary>
    ''' vtDedDep has no bounds, so it is Nothing until it is ReDim'd. VB upper bounds are inclusive,
    ''' so vtCprRd and vtCprGlo each span 0..7 by 0..40, which is 8 × 41 = 328 cells.
    ''' </summary>
    Private vtDedDep(), vtCprRd(7, 40), vtCprGlo(7, 40) As Double
    ''' <summary>
    ''' A single As clause after a comma list types every name, so all four are Double and start at
    ''' 0.
    ''' </summary>
    Private vlTotDed, vlDepend, vlTotDedPL, vlDependPL As Double

    Private lgOcorr As Short
    Private filialAnt As Short
    ''' <summary>
    ''' These strings start as empty strings rather than Nothing, so comparisons and concatenation
    ''' work before the first assignment.
    ''' </summary>
    Private codRetAnt As String = ""
    Private codPesAnt As Integer
    Private cpfAnt As String = ""
    Private nomeAnt As String = ""
    Private vrDescrRetIR As String = ""
    Private mesAnt, mesAntSal, mesAntFer, mesAntPL As Short
    Private mesAntSalDD, mesAntFerDD, mesAntPLDD As Short
    Private mes13SalDD As Short
    Private iMesBE As Short

    ''' <summary>
    ''' With inclusive bounds this table is 3 by 13, indices 0..2 and 0..12.
    ''' </summary>
    Private vtDedINSS(2, 12) As Double
    Private DedTotINSS, DedParcINSS As Double
    Private RendSal, RendFer, RendPL As Double

    'Coordenadas da empresa Titular do Profissional Autonomo (S)
    Private cgcResp As String = ""
    Private rua As String = ""
    Private numero As String = ""
    Private complem As String = ""
    Private bairro As String = ""
    Private cidade As String = ""
    Private estado As String = ""
    Private sListaEmp As String = ""
    Private sCodEmp As String = ""

    Private iIndEmp, iNrEmpProc As Short
    Private cpfAtu As String = ""
    ''' <summary>
    ''' A field initializer runs when the instance is built, so the report manager exists before the
    ''' constructor body executes.
    ''' </summary>
    Private Report1 As New CRRelMgr80.CRGerenciadorRelatorios

    'Variaveis para Folha de Rosto
    Private vRedSL, vRedAcSL, vRendAntSL As Double
    Private vRedFer, vRedAcFer, vRendAntFer As Double
    Private vRedPL, vRedAcPL, vRendAntPL As Double
    Private vRed13, vRedAc13, vRendAnt13 As Double
    Private vRedExt, Ded13S As Double

    Private dsetpsa As ADODB.Recordset
    Private sDenomOutrRend As String = ""
    Private TotRendIsentos As Double

    ''' <summary>
    ''' This array has no bounds until it is ReDim'd.
    ''' </summary>
    Private vtRegBenef() As TD_RegBenef
    Private iNroBenPLS As Short
    Private sExSG108 As String = ""

    ''' <summary>
    ''' Construction delegates all setup to InitializeComponents.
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
        cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004, cmdPLst_001, cmdPLst_000})
        opOrdem = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opOrdem_000, opOrdem_001, opOrdem_002, opOrdem_003, opOrdem_004})
        opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_001, opTpProc_000})
        opIdFilial = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opIdFilial_002, opIdFilial_001, opIdFilial_000})
        opIndRet = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opIndRet_001, opIndRet_000})
        opBenImp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opBenImp_001, opBenImp_000})
        opAbrang = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAbrang_003, opAbrang_002, opAbrang_001, opAbrang_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose (disposing True), and only if
            ' the designer created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally, the base Dispose still runs when components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
