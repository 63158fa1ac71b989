Option Explicit
Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Dirf2007
	Inherits VBLibrary.VB6Form
	''' <summary>
	''' Every control is declared WithEvents so that handlers can bind to it with a Handles clause.
	''' Renaming or removing a field breaks those handlers at compile time. Assigning a different
	''' control to a field moves its handlers to the new control, and setting it to Nothing detaches
	''' them.
	''' </summary>
	Public WithEvents Picture1 As VBLibrary.VB6PictureBox
	Public WithEvents lblTitulo As VBLibrary.VB6Label
	Public WithEvents Label96 As VBLibrary.VB6Label
	''' <summary>
	''' The five tab pages are separate fields from SSTab1, each declared WithEvents on its own. A
	''' handler on SSTab1 does not receive events raised by a page or by the controls on it.
	''' </summary>
	Public WithEvents SSTab1 As VBLibrary.VB6SSTab
	Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Frame10 As VBLibrary.VB6Frame
	Public WithEvents chkLimDed As VBLibrary.VB6CheckBox
	Public WithEvents chkSubDD As VBLibrary.VB6CheckBox
	Public WithEvents Label15 As VBLibrary.VB6Label
	Public WithEvents Frame8 As VBLibrary.VB6Frame
	Public WithEvents chkGlobal As VBLibrary.VB6CheckBox
	Public WithEvents chkProcUnif As VBLibrary.VB6CheckBox
	Public WithEvents Frame2 As VBLibrary.VB6Frame
	Public WithEvents Frame1 As VBLibrary.VB6Frame
	Public WithEvents Shape2 As VBLibrary.VB6Shape
	Public WithEvents Label3 As VBLibrary.VB6Label
	Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Frame11 As VBLibrary.VB6Frame
	Public WithEvents Frame5 As VBLibrary.VB6Frame
	Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents Frame9 As VBLibrary.VB6Frame
	Public WithEvents Label12 As VBLibrary.VB6Label
	Public WithEvents Label13 As VBLibrary.VB6Label
	Public WithEvents Frame3 As VBLibrary.VB6Frame
	Public WithEvents SSTab1_TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents txTel As VBLibrary.VB6TextBox
	Public WithEvents txFax As VBLibrary.VB6TextBox
	Public WithEvents Label4 As VBLibrary.VB6Label
	Public WithEvents Label5 As VBLibrary.VB6Label
	Public WithEvents Label7 As VBLibrary.VB6Label
	Public WithEvents Label6 As VBLibrary.VB6Label
	Public WithEvents Label8 As VBLibrary.VB6Label
	Public WithEvents Label9 As VBLibrary.VB6Label
	Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents Frame7 As VBLibrary.VB6Frame
	Public WithEvents txVal As VBLibrary.VB6TextBox
	Public WithEvents Label16 As VBLibrary.VB6Label
	Public WithEvents Label2 As VBLibrary.VB6Label
	Public WithEvents Frame6 As VBLibrary.VB6Frame
End Class
