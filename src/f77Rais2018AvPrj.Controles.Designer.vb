Partial Class f77Rais2018AvPrj
    Inherits VBLibrary.VB6Form

#Region "Código gerado pelo Windows Form Designer"

    Public WithEvents SSTab1 As VBLibrary.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Frame14 As VBLibrary.VB6Frame
    Public WithEvents opIndTeletrabalho_001 As VBLibrary.VB6OptionButton
    Public WithEvents opIndTeletrabalho_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame13 As VBLibrary.VB6Frame
    Public WithEvents opIndTrabParcial_001 As VBLibrary.VB6OptionButton
    Public WithEvents opIndTrabParcial_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame12 As VBLibrary.VB6Frame
    Public WithEvents txDenomGrupo As VBLibrary.VB6TextBox
    Public WithEvents cmdPLst_004 As VBLibrary.VB6CommandButton
    Public WithEvents opGrupo_001 As VBLibrary.VB6OptionButton
    Public WithEvents opGrupo_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame9 As VBLibrary.VB6Frame
    Public WithEvents opTpProc_001 As VBLibrary.VB6OptionButton
    Public WithEvents opTpProc_000 As VBLibrary.VB6OptionButton
    Public WithEvents chkGlobal As VBLibrary.VB6CheckBox
    Public WithEvents Frame7 As VBLibrary.VB6Frame
    Public WithEvents txVal As VBLibrary.VB6TextBox
    Public WithEvents Label22 As VBLibrary.VB6Label
    Public WithEvents Label21 As VBLibrary.VB6Label
    Public WithEvents Frame6 As VBLibrary.VB6Frame
    Public WithEvents opPartPAT_001 As VBLibrary.VB6OptionButton
    Public WithEvents opPartPAT_000 As VBLibrary.VB6OptionButton
    Public WithEvents Label23 As VBLibrary.VB6Label
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents txCreaRetif As VBLibrary.VB6TextBox
    Public WithEvents opRaisRetif_000 As VBLibrary.VB6OptionButton
    Public WithEvents opRaisRetif_001 As VBLibrary.VB6OptionButton
    Public WithEvents txeDtRetif As VBLibrary.VB6MaskEdBox
    Public WithEvents Label25 As VBLibrary.VB6Label
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Frame5 As VBLibrary.VB6Frame
    Public WithEvents opSitEst_000 As VBLibrary.VB6OptionButton
    Public WithEvents opSitEst_001 As VBLibrary.VB6OptionButton
    Public WithEvents chkProcUnif As VBLibrary.VB6CheckBox
    Public WithEvents txeAnoRef As VBLibrary.VB6MaskEdBox
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label6 As VBLibrary.VB6Label
    Public WithEvents lblRacaCor As VBLibrary.VB6Label
    Public WithEvents Label12 As VBLibrary.VB6Label
    Public WithEvents Label8 As VBLibrary.VB6Label
    Public WithEvents Label24 As VBLibrary.VB6Label
    Public WithEvents txeDtGeracao As VBLibrary.VB6MaskEdBox
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents lstTpPes As VBLibrary.VB6ListBox
    Public WithEvents Frame3 As VBLibrary.VB6Frame
    Public WithEvents opMgDest_000 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_001 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_002 As VBLibrary.VB6OptionButton
    Public WithEvents txRacaCor As VBLibrary.VB6TextBox
    Public WithEvents cmdPLst_000 As VBLibrary.VB6CommandButton
    Public WithEvents Frame8 As VBLibrary.VB6Frame
    Public WithEvents opAgrupColab_001 As VBLibrary.VB6OptionButton
    Public WithEvents opAgrupColab_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame10 As VBLibrary.VB6Frame
    Public WithEvents opSindical_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSindical_000 As VBLibrary.VB6OptionButton
    Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Label7 As VBLibrary.VB6Label
    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents Label13 As VBLibrary.VB6Label
    Public WithEvents Label16 As VBLibrary.VB6Label
    Public WithEvents Label17 As VBLibrary.VB6Label
    Public WithEvents Label10 As VBLibrary.VB6Label
#End Region
End Class
