Imports VBLibrary

Partial Class f76Dirf2007ES
	Inherits VBLibrary.VB6Form
	#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' These fields are declared WithEvents, so any Handles clause in the other parts of this
    ''' partial class binds to them by name. Renaming or removing one breaks those handlers at
    ''' compile time. Assigning a different control to a field moves its handlers to the new control
    ''' and detaches them from the old one.
    ''' </summary>
    Public WithEvents Picture1 As VB6PictureBox
    Public WithEvents Label96 As VB6Label
    Public WithEvents lblTitulo As VB6Label
    Public WithEvents chkExigSusp As VB6CheckBox
	''' <summary>
	''' The tab pages are separate fields from SSTab1 itself. A control only shows on a page it has
	''' been added to, so declaring it here does not place it.
	''' </summary>
	Public WithEvents SSTab1 As VB6SSTab
	Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Frame10 As VB6Frame
	Public WithEvents chkLimDed As VB6CheckBox
	Public WithEvents chkSubDD As VB6CheckBox
	Public WithEvents Label15 As VB6Label
	Public WithEvents Frame8 As VB6Frame
	Public WithEvents chkGlobal As VB6CheckBox
	Public WithEvents chkProcUnif As VB6CheckBox
	Public WithEvents txeAnoRef As VB6MaskEdBox
	Public WithEvents Frame2 As VB6Frame
	Public WithEvents Frame1 As VB6Frame
	Public WithEvents Shape2 As VB6Shape
	Public WithEvents Label3 As VB6Label
	Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Frame5 As VB6Frame
	Public WithEvents Frame11 As VB6Frame
	Public WithEvents chkIdSocioOstensivo As VB6CheckBox
	Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents Frame3 As VB6Frame
	Public WithEvents Frame9 As VB6Frame
	Public WithEvents txNroRecibo As VB6TextBox
	Public WithEvents Label12 As VB6Label
	Public WithEvents Label13 As VB6Label
	Public WithEvents Frame12 As VB6Frame
	Public WithEvents txDenomGrupo As VB6TextBox
	Public WithEvents SSTab1_TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents Label9 As VB6Label
	Public WithEvents Label8 As VB6Label
	Public WithEvents Label6 As VB6Label
	Public WithEvents Label7 As VB6Label
	Public WithEvents Label5 As VB6Label
	Public WithEvents Label4 As VB6Label
	Public WithEvents txeCPF As VB6MaskEdBox
	Public WithEvents txEmailResp As VB6TextBox
	Public WithEvents txFax As VB6TextBox
	Public WithEvents txRamalResp As VB6TextBox
	Public WithEvents txTel As VB6TextBox
	Public WithEvents txNomeResp As VB6TextBox
	Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents Frame4 As VB6Frame
	#End Region 
End Class
