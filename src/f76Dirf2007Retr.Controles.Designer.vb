Partial Friend Class f76Dirf2007Retr
    Inherits VBLibrary.VB6Form

#Region "Métodos gerados pelo Windows Form Designer"

    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents lblTitulo As VBLibrary.VB6Label
    Public WithEvents Label96 As VBLibrary.VB6Label
    Public WithEvents SSTab1 As VBLibrary.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Frame10 As VBLibrary.VB6Frame
    Public WithEvents chkLimDed As VBLibrary.VB6CheckBox
    Public WithEvents chkSubDD As VBLibrary.VB6CheckBox
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents Frame8 As VBLibrary.VB6Frame
    Public WithEvents opTpProc_000 As VBLibrary.VB6OptionButton
    Public WithEvents opTpProc_001 As VBLibrary.VB6OptionButton
    Public WithEvents chkGlobal As VBLibrary.VB6CheckBox
    Public WithEvents chkProcUnif As VBLibrary.VB6CheckBox
    Public WithEvents txeAnoRef As VBLibrary.VB6MaskEdBox
    Public WithEvents Frame2 As VBLibrary.VB6Frame
    Public WithEvents opSitEst_003 As VBLibrary.VB6OptionButton
    Public WithEvents opSitEst_002 As VBLibrary.VB6OptionButton
    Public WithEvents opSitEst_001 As VBLibrary.VB6OptionButton
    Public WithEvents opSitEst_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents opRegRec_001 As VBLibrary.VB6OptionButton
    Public WithEvents opRegRec_000 As VBLibrary.VB6OptionButton
    Public WithEvents Shape2 As VBLibrary.VB6Shape
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Frame11 As VBLibrary.VB6Frame
    Public WithEvents chkIdSocioOstensivo As VBLibrary.VB6CheckBox
    Public WithEvents Frame5 As VBLibrary.VB6Frame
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
    Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents Frame12 As VBLibrary.VB6Frame
    Public WithEvents txDenomGrupo As VBLibrary.VB6TextBox
    Public WithEvents cmdPLst_004 As VBLibrary.VB6CommandButton
    Public WithEvents opGrupo_001 As VBLibrary.VB6OptionButton
    Public WithEvents opGrupo_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame9 As VBLibrary.VB6Frame
    Public WithEvents txNroRecibo As VBLibrary.VB6TextBox
    Public WithEvents Label12 As VBLibrary.VB6Label
    Public WithEvents Label13 As VBLibrary.VB6Label
    Public WithEvents Frame3 As VBLibrary.VB6Frame
    Public WithEvents opMgDest_002 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_001 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_000 As VBLibrary.VB6OptionButton
    Public WithEvents SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents txNomeResp As VBLibrary.VB6TextBox
    Public WithEvents txTel As VBLibrary.VB6TextBox
    Public WithEvents txRamalResp As VBLibrary.VB6TextBox
    Public WithEvents txFax As VBLibrary.VB6TextBox
    Public WithEvents txEmailResp As VBLibrary.VB6TextBox
    Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents Label7 As VBLibrary.VB6Label
    Public WithEvents Label6 As VBLibrary.VB6Label
    Public WithEvents Label8 As VBLibrary.VB6Label
    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
    Public WithEvents Frame7 As VBLibrary.VB6Frame
    Public WithEvents txVal As VBLibrary.VB6TextBox
#End Region

End Class
