' Holds the state and control wiring of a form class that derives from VB6Form. The constructor
' calls InitializeComponents. That method runs InitializeComponent while ObjectIsInitializing is
' True, then groups the individual buttons into control arrays before clearing the flag. Many
' fields are shared state: ADODB recordsets, fixed-size Double matrices, TD_ record structures and
' a report manager. Dispose releases the components container and then the base form.
Imports ADODB
Imports cRotinasRH.Funcoes
Imports cRotinasRH.ConstantesDirf
Imports VB6 = VBLibrary

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Dirf2016RRA
    Inherits VB6.VB6Form

    ''' <summary>
    ''' Container that Dispose releases. It stays Nothing if nothing was ever added to it, which is
    ''' why Dispose checks it first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' A control's position in each array's initializer sets its index, not its name suffix. For
    ''' example, opNatDecl(0) is opNatDecl_008 and opNatDecl(1) is opNatDecl_000. opMgDest(0) is
    ''' opMgDest_002 and opMgDest(2) is opMgDest_000. opRegRec(0) is opRegRec_001. Keep this order
    ''' when adding or renaming buttons.
    ''' </summary>
    Public opGrupo As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
    Public cmdPLst As VB6.VB6ControlArray(Of VB6.VB6CommandButton)
    Public opSitDecl As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
    Public opNatDecl As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
    Public opTpProc As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
    Public opMgDest As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
    Public opSitEst As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
    Public opRegRec As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these four buttons, which fill opSitDecl at
    ''' indexes 0 to 3 in suffix order.
    ''' </summary>
    Public WithEvents opSitDecl_000 As VB6.VB6OptionButton
    Public WithEvents opSitDecl_001 As VB6.VB6OptionButton
    Public WithEvents opSitDecl_002 As VB6.VB6OptionButton
    Public WithEvents opSitDecl_003 As VB6.VB6OptionButton

    Dim oCmDialog As New VB6.VB6CommonDialog
    ''' <summary>
    ''' A single As clause gives both names the Recordset type. The same applies to dtInicio and
    ''' DtFinal as Object.
    ''' </summary>
    Dim dsethea, dsetdet As Recordset
    Dim oDrf As New oDirf2011
    Dim oDrfRRA As New o77DirfRRA
    Dim oDrfOcor As New oDirfOcorrencia
    Dim oDrfDet As New o77DirfDetalhe
    ''' <summary>
    ''' An upper bound of 9 gives ten elements, indexes 0 to 9.
    ''' </summary>
    Dim vtDirfRRA(9) As TD_DirfRRA
    Dim vtDirfRRAAux(9) As TD_DirfRRA
    ''' <summary>
    ''' The bounds are inclusive, so this matrix is 15 by 261. vtDirf below is 14 by 261 and
    ''' vtDirfGlo is 15 by 261.
    ''' </summary>
    Dim vtDirfAux(14, 260) As Double
    Dim vrCodGrupo As Short
    Dim vrCodPessoa As Integer
    Dim Sql As String = ""
    Dim dtInicio, DtFinal As Object
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is ReDim'd. The same holds for
    ''' vtRegRec, vtSitEst, the tb arrays and vtRegBenef.
    ''' </summary>
    Dim vtDedDep() As Double
    Dim vtDirf(13, 260), vtDirfGlo(14, 260) As Double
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
    ''' Bounds 2 and 12 give a 3 by 13 matrix.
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
    Dim nomeFilial As String = "", tipoFilial As String = "", cpfRespCNPJ As String = ""
    Private Report1 As New CRRelMgr80.CRGerenciadorRelatorios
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

    ''' <summary>
    ''' The constructor only builds the controls. All field initializers, such as the New objects
    ''' above, have already run by then.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opGrupo = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opGrupo_000, opGrupo_001})
        cmdPLst = New VB6.VB6ControlArray(Of VB6.VB6CommandButton)(New VB6.VB6CommandButton() {cmdPLst_004})
        opSitDecl = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opSitDecl_000, opSitDecl_001, opSitDecl_002, opSitDecl_003})
        opNatDecl = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opNatDecl_008, opNatDecl_000, opNatDecl_001, opNatDecl_002, opNatDecl_003, opNatDecl_004})
        opTpProc = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opTpProc_000, opTpProc_001})
        opMgDest = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
        opSitEst = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opSitEst_003, opSitEst_001, opSitEst_000})
        opRegRec = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opRegRec_001, opRegRec_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure MyBase.Dispose still runs even if components.Dispose throws.
        Try
            ' Components are released only on an explicit dispose (disposing True), not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
