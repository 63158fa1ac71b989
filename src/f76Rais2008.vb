' Designer-generated half of the partial f76Rais2008 form, holding the control fields and the
' form-level working state that the form's other code shares. Construction runs
' InitializeComponents, which builds the designer controls and then groups the separate option and
' command buttons into control arrays. The remaining fields are recordsets, counters, text
' buffers, TD_Rais0/1/2/9 record structures and fixed-size tables. They keep their values for the
' life of the form instance. Dispose releases the designer component container before handing off
' to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class f76Rais2008
    Inherits VBLibrary.VB6Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control array stays Nothing until InitializeComponents wraps the individually named
    ''' buttons, so it must not be used before construction finishes.
    ''' </summary>
    Public opSindical As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpProc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opAgrupColab As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opPartPAT As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opTpPess As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opRaisRetif As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opSitEst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' These three buttons are declared WithEvents so their events can be handled directly, and
    ''' InitializeComponents also collects them into opTpPess.
    ''' </summary>
    Public WithEvents opTpPess_002 As VBLibrary.VB6OptionButton
    Public WithEvents opTpPess_000 As VBLibrary.VB6OptionButton
    Public WithEvents opTpPess_001 As VBLibrary.VB6OptionButton

    ''' <summary>
    ''' Built by the field initializer, so the dialog exists before the constructor body runs.
    ''' </summary>
    Dim oCmDialog As New VBLibrary.VB6CommonDialog

    Dim oRais As oRais
    Dim oRaisTrab As oRaisTrab

    Dim oEstCUs As New o76EstrutExtCadastro

    Dim dset As ADODB.Recordset
    Dim dsetvt As ADODB.Recordset
    Dim dsetrat As ADODB.Recordset
    Dim dsetrai As ADODB.Recordset

    Dim filial_ant As Short

    Dim Sql As String = "", dtInicio As Object, DtFinal As Object, RsFun As Short, vrCodGrupo As Short
    ''' <summary>
    ''' VB upper bounds are inclusive, so vtFilEx has 10000 slots (0 to 9999). vtPrFil and vtFil
    ''' have no size and stay Nothing until they are ReDim'd.
    ''' </summary>
    Dim vtPrFil(,) As String, vtFil() As Short, vtFilEx(9999) As Short
    ''' <summary>
    ''' Each table has bounds (12, 20), giving 13 x 21 = 273 Double cells that start at zero.
    ''' </summary>
    Dim vtRais(12, 20) As Double, vtRaisGlo(12, 20) As Double, vr_Tp1_Tot As Integer, vr_Tp2_Tot As Integer
    Dim vrCodRAIS As String = "", vrTipoDefic As String = ""
    Dim mesAdt13 As Short, mes13Sal As Short, totComis As Double, vlrDiretor As Double, primMes As Short, ultMes As Short
    Dim salContr As Double, tot13Sal As Double, totAdt13 As Double
    Dim NroFil As Short, UltTipo As Short
    Dim tpEmpInc As Short
    Dim insEmpInc As String = ""
    Dim InscrFilial As String = ""
    Dim dtSaida As Object, dtEntrada As Object, cboColab As String = ""
    Dim filial_resp As String = "", rua As String = "", numero As String = "", complem As String = "", bairro As String = "", cep As String = "", _
        cdmunic As String = "", cidade As String = "", estado As String = "", DDDTelefone As String = "", _
        NroTelefone As String = "", PartPAT As String = "", MicroEmpr As String = "", PeqEmpr As String = "", _
        simples As String = ""

    Dim vrNrSeq As Integer, vrRegDisq As Integer
    Dim ArqMagto As Short
    ''' <summary>
    ''' Each record structure is created through its New(True) constructor and paired with a text
    ''' buffer that starts empty.
    ''' </summary>
    Dim Reg0 As TD_Rais0 = New TD_Rais0(True), Reg0Tx As String = ""
    Dim Reg1 As TD_Rais1 = New TD_Rais1(True), Reg1Tx As String = ""
    Dim Reg2 As TD_Rais2 = New TD_Rais2(True), Reg2Tx As String = ""
    Dim Reg9 As TD_Rais9 = New TD_Rais9(True), Reg9Tx As String = ""
    Dim sCodEmpUnif As String = ""
    Dim tbEmpUnif() As String, tbEmp() As String, tbFil() As Short, tbFilUni() As Short
    Dim salContrFF As Double, cargoFF As String = ""
    Dim Lim5SM As Double
    Dim CGCFormat As String = "", CGCMask As String = "", CeiFormat As String = "", CEImask As String = "", CPFFormat As String = "", CPFMask As String = "", CodMnIBGEformat As String = "", CodMnIBGEmask As String = ""

    Dim AvisoPrevio As Double, totGerColab As Double
    ''' <summary>
    ''' This table and the seven below it share an upper bound of 12, so each has 13 slots (0 to
    ''' 12).
    ''' </summary>
    Dim vtVinc(12) As Short 'matricula,ano,vinculo,mesadm,mesdemi,fil,ocorr
    Dim vtVincDifCod(12) As Short 'vinculo ate 50
    Dim vtVincDifInscr(12) As String
    Dim vtVincCodGRPS(12) As Short 'Codigo de recolhimento GRPS
    Dim vtVincSind(12) As String
    Dim vtVincHor(12) As String
    Dim vtVincHorDia(12) As Double 'horas por dia
    Dim vtVincTpSal(12) As String

    Dim iNroVincDif As Short, iNroPrefixo As Short, sVincAnt As String = ""
    Dim vtVincRais() As TD_RaisVinc

    Dim DDDTelefoneGrp As String = "", NroTelefoneGrp As String = ""
    Dim grpNatJurid As String = "", grpAtivEcon As String = "", grpNroProp As String = ""
    Dim grpMesDtBase As String = "", grpPag13Sal As String = "", grpPartPAT As String = ""
    Dim grpVinc5SM As String = "", grpVincAc5SM As String = "", grpPorcServProp As String = ""
    Dim grpPorcAdmCozinha As String = "", grpPorcRefConv As String = "", grpPorcRefTransp As String = ""
    Dim grpPorcCestaAlim As String = "", grpPorcAlimConv As String = "", grpIndEncer As String = ""
    Dim grpDtEncerr As String = "", grpCNPJSindPatrContrAssoc As String = "", gprValorSindPatrContrAssoc As String = ""
    Dim gprCNPJSindPatrContrSind As String = "", gprValorSindPatrContrSind As String = ""
    Dim gprCNPJSindPatrContrAssist As String = "", gprValorSindPatrContrAssist As String = ""
    Dim gprCNPJSindPatrContrConfed As String = "", gprValorSindPatrContrConfed As String = ""
    Dim gprAtividade As String = ""
    Dim sListaEmp As String = "", sCodEmp As String = "", iIndEmp As Short, iNrEmpProc As Short
    Dim IdReg0 As Short, IdReg9 As Short
    Dim vt_RaisAfast() As TD_RaisAfast
    Dim iTotDiasAfast As Short

    ''' <summary>
    ''' Bounds (1, 31) give 2 x 32 = 64 Short cells.
    ''' </summary>
    Dim iVetor(1, 31) As Short
    Dim dTrab As Short, dFerias As Short, dAfast As Short, dDescReal As Short

    ''' <summary>
    ''' The constructor only delegates to InitializeComponents. ObjectIsInitializing is raised
    ''' around InitializeComponent and the control-array setup, then cleared.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opSindical = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSindical_001, opSindical_000})
        opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_001, opTpProc_000})
        opAgrupColab = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAgrupColab_001, opAgrupColab_000})
        opPartPAT = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opPartPAT_001, opPartPAT_000})
        cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_000, cmdPLst_001})
        opTpPess = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpPess_002, opTpPess_000, opTpPess_001})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_000, opMgDest_001, opMgDest_002})
        opRaisRetif = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRaisRetif_000, opRaisRetif_001})
        opSitEst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_000, opSitEst_001})
        MyBase.ObjectIsInitializing = False
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the component container throws.
        Try
            ' components can be Nothing when no designer components were added. When disposing is
            ' False, the container is left untouched and only the base class is called.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
