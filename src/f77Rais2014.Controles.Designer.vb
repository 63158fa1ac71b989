Partial Class f77Rais2014
	Inherits VBLibrary.VB6Form
#Region "Windows Form Designer generated code "
	Public WithEvents Picture1 As VBLibrary.VB6PictureBox
	Public WithEvents lblTitulo As VBLibrary.VB6Label
	Public WithEvents Label96 As VBLibrary.VB6Label
	Public WithEvents PL1 As CRPLst80.PL
	Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
	Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
	Public WithEvents cmdGeraRAIS As VBLibrary.VB6CommandButton
	Public WithEvents SSTab1 As VBLibrary.VB6SSTab
	Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Frame12 As VBLibrary.VB6Frame
	Public WithEvents txDenomGrupo As VBLibrary.VB6TextBox
	Public WithEvents Frame9 As VBLibrary.VB6Frame
	Public WithEvents chkGlobal As VBLibrary.VB6CheckBox
	Public WithEvents Frame7 As VBLibrary.VB6Frame
	Public WithEvents txVal As VBLibrary.VB6TextBox
	Public WithEvents Label22 As VBLibrary.VB6Label
	Public WithEvents Label21 As VBLibrary.VB6Label
	Public WithEvents Frame6 As VBLibrary.VB6Frame
	Public WithEvents Label23 As VBLibrary.VB6Label
	Public WithEvents Frame4 As VBLibrary.VB6Frame
	Public WithEvents txCreaRetif As VBLibrary.VB6TextBox
	Public WithEvents txeDtRetif As VBLibrary.VB6MaskEdBox
	Public WithEvents Label25 As VBLibrary.VB6Label
	Public WithEvents Label4 As VBLibrary.VB6Label
	Public WithEvents Frame5 As VBLibrary.VB6Frame
	Public WithEvents chkProcUnif As VBLibrary.VB6CheckBox
	Public WithEvents txeAnoRef As VBLibrary.VB6MaskEdBox
	Public WithEvents Label3 As VBLibrary.VB6Label
	Public WithEvents Shape1 As VBLibrary.VB6Shape
	Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Frame10 As VBLibrary.VB6Frame
	Public WithEvents Frame8 As VBLibrary.VB6Frame
	Public WithEvents txRacaCor As VBLibrary.VB6TextBox
	Public WithEvents Frame3 As VBLibrary.VB6Frame
	Public WithEvents Frame1 As VBLibrary.VB6Frame
	Public WithEvents lstTpPes As VBLibrary.VB6ListBox
	Public WithEvents txeDtGeracao As VBLibrary.VB6MaskEdBox
	Public WithEvents Label24 As VBLibrary.VB6Label
	Public WithEvents Shape4 As VBLibrary.VB6Shape
	Public WithEvents Label8 As VBLibrary.VB6Label
	Public WithEvents Label12 As VBLibrary.VB6Label
	Public WithEvents lblRacaCor As VBLibrary.VB6Label
	Public WithEvents Label6 As VBLibrary.VB6Label
	Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents txTelefone As VBLibrary.VB6TextBox
	Public WithEvents txEndEstado As VBLibrary.VB6TextBox
#End Region 
End Class
