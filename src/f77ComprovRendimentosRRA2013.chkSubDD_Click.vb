' Declares the form's controls and makes chkLimDed depend on chkSubDD. Unchecking chkSubDD clears
' and locks chkLimDed. Checking it again only unlocks chkLimDed, so chkLimDed stays unchecked
' until the user ticks it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Class f77ComprovRendimentosRRA2013
    Inherits VBLibrary.VB6Form

    Public WithEvents chkIdPlanoPrivAssistSaude As VB6CheckBox
    Public WithEvents Frame9 As VB6Frame
    Public WithEvents txDenomGrupo As VB6TextBox
    Public WithEvents Frame7 As VB6Frame
    Public WithEvents Picture1 As VB6PictureBox
    Public WithEvents lblTitulo As VB6Label
    Public WithEvents Label96 As VB6Label
    Public WithEvents Frame6 As VB6Frame
    Public WithEvents chkSoDesligados As VB6CheckBox
    Public WithEvents Frame5 As VB6Frame
    ''' <summary>
    ''' Usable only while chkSubDD is checked; chkSubDD_Click below sets its Enabled state and may
    ''' clear its Value.
    ''' </summary>
    Public WithEvents chkLimDed As VB6CheckBox
    ''' <summary>
    ''' WithEvents is required so the Handles clause on chkSubDD_Click can bind to this control's
    ''' Click event.
    ''' </summary>
    Public WithEvents chkSubDD As VB6CheckBox
    Public WithEvents Label15 As VB6Label
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents Frame8 As VB6Frame
    Public WithEvents Frame4 As VB6Frame
    Public WithEvents chkUnifCompr As VB6CheckBox
    Public WithEvents cbFilialC As VB6ComboBox
    Public WithEvents Label13 As VB6Label
    Public WithEvents Frame3 As VB6Frame
    Public WithEvents txCdRetIR As VB6TextBox
    Public WithEvents Frame2 As VB6Frame
    Public WithEvents Frame1 As VB6Frame
    Public WithEvents txNroMatric As VB6TextBox
    Public WithEvents lblNomeColab As VB6Label
    Public WithEvents txeDtEmissao As VB6MaskEdBox
    Public WithEvents txeAnoRef As VB6MaskEdBox
    Public WithEvents txNomFuncResp As VB6TextBox
    Public WithEvents cbFilial As VB6ComboBox
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents Shape3 As VB6Shape
    Public WithEvents Shape2 As VB6Shape
    Public WithEvents Shape1 As VB6Shape
    Public WithEvents Label1 As VB6Label
    Public WithEvents lblCdRet As VB6Label
    Public WithEvents Label11 As VB6Label
    Public WithEvents Label4 As VB6Label
    Public WithEvents Label2 As VB6Label
    Public WithEvents Label3 As VB6Label

    Private Sub chkSubDD_Click() Handles chkSubDD.Click
        If chkSubDD.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Clearing comes before disabling so chkLimDed is never left checked while the user
            ' cannot change it.
            chkLimDed.Value = VBRUN.CheckBoxConstants.vbUnchecked
            chkLimDed.Enabled = False
        Else
            ' Re-enabling leaves Value untouched, so after an earlier uncheck the user must tick
            ' chkLimDed again.
            chkLimDed.Enabled = True
        End If
    End Sub
End Class
