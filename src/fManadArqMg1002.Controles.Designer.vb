Partial Friend Class fManadArqMg1002
    Inherits VBLibrary.VB6Form
#Region "Windows Form Designer generated code "
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents Label96 As VBLibrary.VB6Label
    Public WithEvents lblTitulo As VBLibrary.VB6Label
    Public WithEvents SSTab1 As VBLibrary.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Frame13 As VBLibrary.VB6Frame
	Public WithEvents Frame11 As VBLibrary.VB6Frame
	Public WithEvents lstTpPes As VBLibrary.VB6ListBox
	Public WithEvents Frame8 As VBLibrary.VB6Frame
	Public WithEvents Frame6 As VBLibrary.VB6Frame
	Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents txeDataFinal As VBLibrary.VB6MaskEdBox
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Label3 As VBLibrary.VB6Label
	Public WithEvents Frame4 As VBLibrary.VB6Frame
	Public WithEvents Frame2 As VBLibrary.VB6Frame
	Public WithEvents txCodGRPS As VBLibrary.VB6TextBox
    Public WithEvents cbFilial As VBLibrary.VB6ComboBox
	Public WithEvents Frame5 As VBLibrary.VB6Frame
	Public WithEvents txFolha As VBLibrary.VB6TextBox
    Public WithEvents txCodManad As VBLibrary.VB6TextBox
    Public WithEvents cmdDesmTodos As VBLibrary.VB6CommandButton
    Public WithEvents cmdSelTodos As VBLibrary.VB6CommandButton
    Public WithEvents lstTpFol As VBLibrary.VB6ListBox
    Public WithEvents Label17 As VBLibrary.VB6Label
    Public WithEvents frEnqFol As VBLibrary.VB6Frame
    Public WithEvents chkPagtoPosterior As VBLibrary.VB6CheckBox
    Public WithEvents chkPagtoAnterior As VBLibrary.VB6CheckBox
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label7 As VBLibrary.VB6Label
    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents chkProcRub650 As VBLibrary.VB6CheckBox
    Public WithEvents Frame7 As VBLibrary.VB6Frame
    Public WithEvents frRub650 As VBLibrary.VB6Frame
    Public WithEvents txDesc As VBLibrary.VB6TextBox
    Public WithEvents txProv As VBLibrary.VB6TextBox
    Public WithEvents Label8 As VBLibrary.VB6Label
    Public WithEvents Label6 As VBLibrary.VB6Label
    Public WithEvents chkInclAux As VBLibrary.VB6CheckBox
    Public WithEvents Frame3 As VBLibrary.VB6Frame
    Public WithEvents Label21 As VBLibrary.VB6Label
    Public WithEvents Frame9 As VBLibrary.VB6Frame
    Public WithEvents Label12 As VBLibrary.VB6Label
    Public WithEvents txDenomGrupo As VBLibrary.VB6TextBox
#End Region 
End Class
