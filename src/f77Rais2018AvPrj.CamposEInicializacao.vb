Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports ADODB

Partial Friend Class f77Rais2018AvPrj
	Inherits VB6Form

    'Required by the Windows Form Designer

    '
    Dim oCmDialog As New VB6CommonDialog
    Dim oEstCUs As New o76EstrutExtCadastro
    '
    Dim Sql As String = ""
    ''' <summary>
    ''' Array bounds are inclusive, so this holds 10000 entries, indices 0 to 9999.
    ''' </summary>
    Dim vtFilEx(9999) As Short
    '
    Dim vtRais(12, 20) As Double
    Dim vtRaisGlo(12, 20) As Double
    '
    Dim vrCodRAIS As String = ""
    Dim vrTipoDefic As String = ""
    Dim insEmpInc As String = ""
    Dim InscrFilial As String = ""
    Dim cboColab As String = ""
    Dim filial_resp As String = ""

    Dim rua As String = ""
    Dim numero As String = ""
    Dim complem As String = ""
    Dim bairro As String = ""
    Dim cep As String = ""
    Dim cdmunic As String = ""
    Dim cidade As String = ""
    Dim estado As String = ""
    Dim DDDTelefone As String = ""
    Dim NroTelefone As String = ""
    Dim PartPAT As String = ""
    Dim MicroEmpr As String = ""
    Dim PeqEmpr As String = ""
    Dim simples As String = ""
    '
    Dim Reg0 As New TD_Rais0_2012(True)
    Dim Reg0Tx As String = ""
    Dim Reg1 As New TD_Rais1_2012(True)
    Dim Reg1Tx As String = ""
    Dim Reg2 As New TD_Rais2_2012(True)
    Dim Reg2Tx As String = ""
    Dim Reg9 As New TD_Rais9_2012(True)
    Dim Reg9Tx As String = ""
    Dim sCodEmpUnif As String = ""
    '
    Dim cargoFF As String = ""
    '
    Dim CGCFormat As String = ""
    Dim CGCMask As String = ""
    '
    Dim CeiFormat As String = ""
    Dim CEImask As String = ""
    '
    Dim CPFFormat As String = ""
    Dim CPFMask As String = ""
    '
    Dim CodMnIBGEformat As String = ""
    Dim CodMnIBGEmask As String = ""
    '
    Dim vtVinc(12) As Short
    Dim vtVincDifCod(12) As Short
    Dim vtVincDifInscr(12) As String
    Dim vtVincCodGRPS(12) As Short
    Dim vtVincSind(12) As String
    Dim vtVincHor(12) As String
    Dim vtVincHorDia(12) As Double
    Dim vtVincTpSal(12) As String
    Dim sVincAnt As String = ""
    Dim sCodEmpAnt As String = "", sNroFilAnt As String = ""
    '
    'Variaveis do grupo do campo de DDD do telefone
    Dim DDDTelefoneGrp As String = ""
    'Variaveis do grupo do campo telefone
    Dim NroTelefoneGrp As String = ""
    'Variaveis do grupo do campo Nat Juridica
    Dim grpNatJurid As String = ""
    'Variaveis do grupo do campo Ativ Economica
    Dim grpAtivEcon As String = ""
    'Variaveis do grupo do campo Numero de Proprietario
    Dim grpNroProp As String = ""
    'Variaveis do grupo do campo Mes Data Base
    Dim grpMesDtBase As String = ""
    'Variaveis do grupo do campo Pag13 Salarios
    Dim grpPag13Sal As String = ""
    'Variaveis do grupo do campo Participante PAT
    Dim grpPartPAT As String = ""
    'Variaveis do grupo do campo Vinc 5 Salarios
    Dim grpVinc5SM As String = ""
    Dim grpVincAc5SM As String = ""
    'Variaveis do grupo do campo Porcentagem dos Empregados de Servicos Prestados Proprios
    Dim grpPorcServProp As String = ""
    'Variaveis do grupo do campo Porcentagem de administracao de cozinha
    Dim grpPorcAdmCozinha As String = ""
    'Variaveis do grupo do campo Porcentagem de refeicoes convencinadas
    Dim grpPorcRefConv As String = ""
    'Variaveis do grupo do campo Porcentagem de refeicoes do convenio transporte
    Dim grpPorcRefTransp As String = ""
    'Variaveis do grupo do campo Porcentagem de cesta basica de alimentação
    Dim grpPorcCestaAlim As String = ""
    'Variaveis do grupo do campo Porcentagem de alimentações não convenciondas
    Dim grpPorcAlimConv As String = ""
    'Variaveis do grupo do campo Indicador de Encerramento
    Dim grpIndEncer As String = ""
    'Variaveis do grupo do campo Data de Encerramento
    Dim grpDtEncerr As String = ""
    'Variaveis do grupo do campo CNPJ de Contribuição ao Sindicato patronal
    Dim grpCNPJSindPatrContrAssoc As String = ""
    Dim gprValorSindPatrContrAssoc As String = ""
    Dim gprCNPJSindPatrContrSind As String = ""
    Dim gprValorSindPatrContrSind As String = ""
    Dim gprCNPJSindPatrContrAssist As String = ""
    Dim gprValorSindPatrContrAssist As String = ""
    Dim gprCNPJSindPatrContrConfed As String = ""
    Dim gprValorSindPatrContrConfed As String = ""
    '
    Dim gprAtividade As String = ""
    '
    Dim sListaEmp As String = ""
    Dim sCodEmp As String = ""
    ''' <summary>
    ''' 2 by 32 entries, indices 0 to 1 and 0 to 31.
    ''' </summary>
    Dim iVetor(1, 31) As Short
    '
    Dim CAEPFMask As String = ""
    Dim CAEPFFormat As String = ""
    '============================================================= fim-Declaracoes

    Public WithEvents opTpPess_003 As VB6OptionButton
    Public WithEvents opTpPess_002 As VB6OptionButton
    Public WithEvents opTpPess_000 As VB6OptionButton
    Public WithEvents opTpPess_001 As VB6OptionButton
    Public WithEvents cmdPLst_001 As VB6CommandButton
    Public WithEvents opProjAvP_001 As VB6OptionButton
    Public WithEvents opProjAvP_000 As VB6OptionButton

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' InitializeComponents runs after the base constructor and builds the control arrays from
        ' the button fields only once InitializeComponent has set them up, with
        ' ObjectIsInitializing held true meanwhile.
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opIndTeletrabalho = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opIndTeletrabalho_001, opIndTeletrabalho_000})
        opIndTrabParcial = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opIndTrabParcial_001, opIndTrabParcial_000})
        cmdPLst = New VB6ControlArray(Of VB6CommandButton)(New VB6CommandButton() {cmdPLst_004, cmdPLst_000, cmdPLst_001})
        opGrupo = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opGrupo_001, opGrupo_000})
        opSindical = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opSindical_001, opSindical_000})
        opTpProc = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opTpProc_001, opTpProc_000})
        opAgrupColab = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opAgrupColab_001, opAgrupColab_000})
        opPartPAT = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opPartPAT_001, opPartPAT_000})
        opTpPess = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opTpPess_003, opTpPess_002, opTpPess_000, opTpPess_001})
        opMgDest = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opMgDest_000, opMgDest_001, opMgDest_002})
        opRaisRetif = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opRaisRetif_000, opRaisRetif_001})
        opSitEst = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opSitEst_000, opSitEst_001})
        opProjAvP = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opProjAvP_001, opProjAvP_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the component container
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose, not from the finalizer
            ' path, and the check covers a container that was never assigned.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
