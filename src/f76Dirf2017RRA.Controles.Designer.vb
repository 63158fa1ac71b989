Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Friend Class f76Dirf2017RRA
	Inherits VBLibrary.VB6Form
	
    ''' <summary>
    ''' Each field is WithEvents, so a Handles clause naming it attaches its handler whenever the
    ''' field is assigned. Assigning another control to the field moves those handlers to the new
    ''' control.
    ''' </summary>
    Public WithEvents txNRegistros As VBLibrary.VB6TextBox
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents Label96 As VBLibrary.VB6Label
    Public WithEvents lblTitulo As VBLibrary.VB6Label
    Public WithEvents chkExigSusp As VBLibrary.VB6CheckBox
    Public WithEvents SSTab1 As VBLibrary.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Frame10 As VBLibrary.VB6Frame
    Public WithEvents txValAnualMinimo As VBLibrary.VB6TextBox
    Public WithEvents Label17 As VBLibrary.VB6Label
    Public WithEvents Frame7 As VBLibrary.VB6Frame
    Public WithEvents txVal As VBLibrary.VB6TextBox
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Label16 As VBLibrary.VB6Label
    Public WithEvents Frame8 As VBLibrary.VB6Frame
    Public WithEvents txeAnoRef As VBLibrary.VB6MaskEdBox
    Public WithEvents Frame2 As VBLibrary.VB6Frame
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents chkEntContrlUniao As VBLibrary.VB6CheckBox
    Public WithEvents chkIdPagtosRefOlimpiada As VBLibrary.VB6CheckBox
    Public WithEvents chkDeclPlanoSaudeGeral As VBLibrary.VB6CheckBox
    Public WithEvents chkTratamAbono As VBLibrary.VB6CheckBox
    Public WithEvents chkIdSocioOstensivo As VBLibrary.VB6CheckBox
    Public WithEvents chkIdTitServNotasRegistros As VBLibrary.VB6CheckBox
    Public WithEvents chkIdPlanoPrivAssistSaude As VBLibrary.VB6CheckBox
    Public WithEvents Frame5 As VBLibrary.VB6Frame
    Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents Frame12 As VBLibrary.VB6Frame
    Public WithEvents txDenomGrupo As VBLibrary.VB6TextBox
    Public WithEvents Frame9 As VBLibrary.VB6Frame
    Public WithEvents txNroRecibo As VBLibrary.VB6TextBox
    Public WithEvents Label12 As VBLibrary.VB6Label
    Public WithEvents Label13 As VBLibrary.VB6Label
    Public WithEvents Frame3 As VBLibrary.VB6Frame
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
End Class
