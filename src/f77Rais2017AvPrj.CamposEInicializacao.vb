Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class f77Rais2017AvPrj
	Inherits VBLibrary.VB6Form

    'Required by the Windows Form Designer
	'-------------------------------------------------------------------------------------------
	'Internal interface of component.
	Dim oCmDialog As VBLibrary.VB6CommonDialog = New VBLibrary.VB6CommonDialog 'CommonDialog
	Dim oEstCUs As o76EstrutExtCadastro = New o76EstrutExtCadastro
	Dim Sql As String = ""
    ''' <summary>
    ''' The upper bound is inclusive, which gives 10000 elements (0 to 9999). A branch sequence can
    ''' then be used directly as the index.
    ''' </summary>
    Dim vtFilEx(9999) As Short 'Pode chegar a ter até 9999 sequenciais de filiais
    ''' <summary>
    ''' Each dimension runs from 0 to its bound, so this holds 13 x 21 values. vtRaisGlo must keep
    ''' the same shape.
    ''' </summary>
    Dim vtRais(12, 20) As Double
    Dim vtRaisGlo(12, 20) As Double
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
	Dim Reg0 As TD_Rais0_2012 = New TD_Rais0_2012(True)
	Dim Reg0Tx As String = ""
	Dim Reg1 As TD_Rais1_2012 = New TD_Rais1_2012(True)
	Dim Reg1Tx As String = ""
	Dim Reg2 As TD_Rais2_2012 = New TD_Rais2_2012(True)
	Dim Reg2Tx As String = ""
	Dim Reg9 As TD_Rais9_2012 = New TD_Rais9_2012(True)
	Dim Reg9Tx As String = ""
	Dim sCodEmpUnif As String = "" '-1 inclusive é um código válido da Estrutura Administrativa 3, porém é um indicador de que o campo UPGCEE, tabela Filial_, ainda não foi preenchido para a filial em questão
	Dim cargoFF As String = "" 'Indicador se está pegando o cargo do colaborador ou do funcionário em exercício provisório, na CopiaCEPPara....
	Dim CGCFormat As String = ""
	Dim CGCMask As String = ""
	Dim CeiFormat As String = ""
	Dim CEImask As String = ""
	Dim CPFFormat As String = ""
	Dim CPFMask As String = ""
	Dim CodMnIBGEformat As String = ""
	Dim CodMnIBGEmask As String = ""
	''' <summary>
	''' Indices 0 to 12 give 13 slots. The other vtVinc arrays use the same bound, so they stay
	''' aligned by link sequence.
	''' </summary>
	Dim vtVinc(12) As Short 'Podem ter valores 0, 1, 2, 3, ... e a posição do vetor identificará a seq. do vínculo (Col)
	Dim vtVincDifCod(12) As Short 'Podem ter valores 0, 1, 2, 3, ... e a posição do vetor identificará a seq. do vínculo (Col)
	Dim vtVincDifInscr(12) As String 'A posição do vetor identificará a seq. do vínculo (Col)
	Dim vtVincCodGRPS(12) As Short
	Dim vtVincSind(12) As String
	Dim vtVincHor(12) As String
	Dim vtVincHorDia(12) As Double
	Dim vtVincTpSal(12) As String
	Dim sVincAnt As String = ""
	Dim DDDTelefoneGrp As String = ""
	Dim NroTelefoneGrp As String = ""
	Dim grpNatJurid As String = ""
	Dim grpAtivEcon As String = ""
	Dim grpNroProp As String = ""
	Dim grpMesDtBase As String = ""
	Dim grpPag13Sal As String = ""
	Dim grpPartPAT As String = ""
	Dim grpVinc5SM As String = ""
	Dim grpVincAc5SM As String = ""
	Dim grpPorcServProp As String = ""
	Dim grpPorcAdmCozinha As String = ""
	Dim grpPorcRefConv As String = ""
	Dim grpPorcRefTransp As String = ""
	Dim grpPorcCestaAlim As String = ""
	Dim grpPorcAlimConv As String = ""
	Dim grpIndEncer As String = ""
	Dim grpDtEncerr As String = ""
    Dim grpCNPJSindPatrContrAssoc As String = ""
    Dim gprValorSindPatrContrAssoc As String = ""
    Dim gprCNPJSindPatrContrSind As String = ""
    Dim gprValorSindPatrContrSind As String = ""
    Dim gprCNPJSindPatrContrAssist As String = ""
    Dim gprValorSindPatrContrAssist As String = ""
    Dim gprCNPJSindPatrContrConfed As String = ""
    Dim gprValorSindPatrContrConfed As String = ""
    Dim gprAtividade As String = ""
	Dim sListaEmp As String = ""
    Dim sCodEmp As String = "" 'Este variável só servirá para o processo de fazer a geração do RAIS de Unificadores
	''' <summary>
	''' The second dimension runs from 0 to 31, so day numbers 1 to 31 index it directly.
	''' </summary>
	Dim iVetor(1, 31) As Short 'Dimensão 2: dias do mês (de 01 a 31)

    Public WithEvents cmdPLst_001 As VBLibrary.VB6CommandButton

    Public WithEvents opTpPess_002 As VBLibrary.VB6OptionButton
    Public WithEvents opTpPess_000 As VBLibrary.VB6OptionButton
    Public WithEvents opTpPess_001 As VBLibrary.VB6OptionButton

    Public WithEvents opProjAvP_001 As VBLibrary.VB6OptionButton
    Public WithEvents opProjAvP_000 As VBLibrary.VB6OptionButton

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        ' The base form is built first. Control arrays and fields set in InitializeComponents are
        ' only usable after the next call.
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opIndTeletrabalho = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opIndTeletrabalho_001, opIndTeletrabalho_000})
        opIndTrabParcial = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opIndTrabParcial_001, opIndTrabParcial_000})
        cmdPLst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPLst_004, cmdPLst_000, cmdPLst_001})
        opGrupo = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opGrupo_001, opGrupo_000})
        opSindical = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSindical_001, opSindical_000})
        opTpProc = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpProc_001, opTpProc_000})
        opAgrupColab = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAgrupColab_001, opAgrupColab_000})
        opPartPAT = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opPartPAT_001, opPartPAT_000})
        opTpPess = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpPess_002, opTpPess_000, opTpPess_001})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_000, opMgDest_001, opMgDest_002})
        opRaisRetif = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRaisRetif_000, opRaisRetif_001})
        opSitEst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opSitEst_000, opSitEst_001})
        opProjAvP = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opProjAvP_001, opProjAvP_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing components throws.
        Try
            If disposing Then
                ' components stays Nothing when the designer created no components.
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
