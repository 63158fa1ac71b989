Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f77Rais2015AvPrj
	Inherits VBLibrary.VB6Form

	''' <summary>
	''' Field initializers such as this one run before the constructor body, so oCmDialog and
	''' oEstCUs already exist when InitializeComponents runs.
	''' </summary>
	Private oCmDialog As New VB6CommonDialog()
	Private oEstCUs As New o76EstrutExtCadastro()
	''' <summary>
	''' Sql and the other String fields start as empty strings rather than Nothing, so instance
	''' methods such as Length or Trim can be called on them before any assignment.
	''' </summary>
	Private Sql As String = ""
	''' <summary>
	''' Upper bound is inclusive, so this holds 10000 entries, indices 0 through 9999.
	''' </summary>
	Private vtFilEx(9999) As Short
	''' <summary>
	''' 13 by 21 entries, indices 0 to 12 and 0 to 20; vtRaisGlo has the same shape.
	''' </summary>
	Private vtRais(12, 20) As Double
	Private vtRaisGlo(12, 20) As Double
	Private vrCodRAIS As String = ""
	Private vrTipoDefic As String = ""
	Private insEmpInc As String = ""
	Private InscrFilial As String = ""
	Private cboColab As String = ""
	Private filial_resp As String = ""
	Private rua As String = ""
	Private numero As String = ""
	Private complem As String = ""
	Private bairro As String = ""
	Private cep As String = ""
	Private cdmunic As String = ""
	Private cidade As String = ""
	Private estado As String = ""
	Private DDDTelefone As String = ""
	Private NroTelefone As String = ""
	Private PartPAT As String = ""
	Private MicroEmpr As String = ""
	Private PeqEmpr As String = ""
	Private simples As String = ""
	''' <summary>
	''' Each of the four record objects Reg0, Reg1, Reg2 and Reg9 is created with True passed to its
	''' constructor, and each is paired with a String field of the same prefix ending in Tx that
	''' starts empty.
	''' </summary>
	Private Reg0 As New TD_Rais0_2012(True)
	Private Reg0Tx As String = ""
	Private Reg1 As New TD_Rais1_2012(True)
	Private Reg1Tx As String = ""
	Private Reg2 As New TD_Rais2_2012(True)
	Private Reg2Tx As String = ""
	Private Reg9 As New TD_Rais9_2012(True)
	Private Reg9Tx As String = ""
	Private sCodEmpUnif As String = ""
	Private cargoFF As String = ""
	Private CGCFormat As String = ""
	Private CGCMask As String = ""
	Private CeiFormat As String = ""
	Private CEImask As String = ""
	Private CPFFormat As String = ""
	Private CPFMask As String = ""
	Private CodMnIBGEformat As String = ""
	Private CodMnIBGEmask As String = ""
	''' <summary>
	''' All eight vtVinc arrays hold 13 entries, indices 0 through 12.
	''' </summary>
	Private vtVinc(12) As Short
	Private vtVincDifCod(12) As Short
	Private vtVincDifInscr(12) As String
	Private vtVincCodGRPS(12) As Short
	Private vtVincSind(12) As String
	Private vtVincHor(12) As String
	Private vtVincHorDia(12) As Double
	Private vtVincTpSal(12) As String
	Private sVincAnt As String = ""
	Private DDDTelefoneGrp As String = ""
	Private NroTelefoneGrp As String = ""
	Private grpNatJurid As String = ""
	Private grpAtivEcon As String = ""
	Private grpNroProp As String = ""
	Private grpMesDtBase As String = ""
	Private grpPag13Sal As String = ""
	Private grpPartPAT As String = ""
	Private grpVinc5SM As String = ""
	Private grpVincAc5SM As String = ""
	Private grpPorcServProp As String = ""
	Private grpPorcAdmCozinha As String = ""
	Private grpPorcRefConv As String = ""
	Private grpPorcRefTransp As String = ""
	Private grpPorcCestaAlim As String = ""
	Private grpPorcAlimConv As String = ""
	Private grpIndEncer As String = ""
	Private grpDtEncerr As String = ""
	Private grpCNPJSindPatrContrAssoc As String = ""
	Private gprValorSindPatrContrAssoc As String = ""
	Private gprCNPJSindPatrContrSind As String = ""
	Private gprValorSindPatrContrSind As String = ""
	Private gprCNPJSindPatrContrAssist As String = ""
	Private gprValorSindPatrContrAssist As String = ""
	Private gprCNPJSindPatrContrConfed As String = ""
	Private gprValorSindPatrContrConfed As String = ""
	Private gprAtividade As String = ""
	Private sListaEmp As String = ""
	Private sCodEmp As String = ""
	''' <summary>
	''' 2 by 32 entries, indices 0 to 1 and 0 to 31.
	''' </summary>
	Private iVetor(1, 31) As Short

	''' <summary>
	''' These two option buttons are declared WithEvents so Handles clauses can bind to them;
	''' InitializeComponents also groups them, opProjAvP_001 first, into the opProjAvP control
	''' array.
	''' </summary>
	Public WithEvents opProjAvP_001 As VBLibrary.VB6OptionButton
	Public WithEvents opProjAvP_000 As VBLibrary.VB6OptionButton

	''' <summary>
	''' New only calls InitializeComponents, which keeps ObjectIsInitializing True while
	''' InitializeComponent runs and the eleven control arrays are built, then sets it back to
	''' False. The arrays are built after InitializeComponent, so the control fields they hold are
	''' already set. Each array lists its buttons in the order written, which is not always by
	''' suffix; for example, opTpPess starts with opTpPess_002 and cmdPLst starts with cmdPLst_004.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		InitializeComponents()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub InitializeComponents()
		MyBase.ObjectIsInitializing = True
		InitializeComponent()
		cmdPLst = New VB6ControlArray(Of VB6CommandButton)(New VB6CommandButton() {cmdPLst_004, cmdPLst_000, cmdPLst_001})
		opGrupo = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opGrupo_001, opGrupo_000})
		opSindical = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opSindical_001, opSindical_000})
		opTpProc = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opTpProc_001, opTpProc_000})
		opAgrupColab = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opAgrupColab_001, opAgrupColab_000})
		opPartPAT = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opPartPAT_001, opPartPAT_000})
		opTpPess = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opTpPess_002, opTpPess_000, opTpPess_001})
		opMgDest = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opMgDest_000, opMgDest_001, opMgDest_002})
		opRaisRetif = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opRaisRetif_000, opRaisRetif_001})
		opSitEst = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opSitEst_000, opSitEst_001})
		opProjAvP = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {opProjAvP_001, opProjAvP_000})
		MyBase.ObjectIsInitializing = False
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Finally makes the base Dispose run even if disposing the components throws.
		Try
			' components stays Nothing when the form holds no designer components; it is released
			' only on an explicit dispose, not from finalization.
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			' The disposing flag is passed on unchanged, so the base class sees the same case,
			' explicit dispose or finalization, that guarded the release of components.
			MyBase.Dispose(disposing)
		End Try
	End Sub
End Class
