' Declares the form's controls as WithEvents fields and ties chkLimDed to chkSubDD. When chkSubDD
' is cleared, chkLimDed is cleared and locked; when chkSubDD is checked, chkLimDed is unlocked but
' stays unchecked until the user ticks it again.
Partial Friend Class f77ComprovRendimentos2013
    Inherits VBLibrary.VB6Form

    Public WithEvents chkIdPlanoPrivAssistSaude As VBLibrary.VB6CheckBox
    Public WithEvents Frame9 As VBLibrary.VB6Frame
    Public WithEvents txDenomGrupo As VBLibrary.VB6TextBox
    Public WithEvents Frame7 As VBLibrary.VB6Frame
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents lblTitulo As VBLibrary.VB6Label
    Public WithEvents Label96 As VBLibrary.VB6Label
    Public WithEvents Frame6 As VBLibrary.VB6Frame
    Public WithEvents chkSoDesligados As VBLibrary.VB6CheckBox
    Public WithEvents Frame5 As VBLibrary.VB6Frame
    ''' <summary>
    ''' Whenever chkSubDD_Click finds chkSubDD unchecked, it clears this box and sets it read-only.
    ''' </summary>
    Public WithEvents chkLimDed As VBLibrary.VB6CheckBox
    ''' <summary>
    ''' Each click on this box runs chkSubDD_Click, which sets whether chkLimDed can be used.
    ''' </summary>
    Public WithEvents chkSubDD As VBLibrary.VB6CheckBox
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents Frame8 As VBLibrary.VB6Frame
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents chkUnifCompr As VBLibrary.VB6CheckBox
    Public WithEvents cbFilialC As VBLibrary.VB6ComboBox
    Public WithEvents Label13 As VBLibrary.VB6Label
    Public WithEvents Frame3 As VBLibrary.VB6Frame
    Public WithEvents txCdRetIR As VBLibrary.VB6TextBox
    Public WithEvents Frame2 As VBLibrary.VB6Frame
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents txNroMatric As VBLibrary.VB6TextBox
    Public WithEvents lblNomeColab As VBLibrary.VB6Label
    Public WithEvents txeDtEmissao As VBLibrary.VB6MaskEdBox
    Public WithEvents txeAnoRef As VBLibrary.VB6MaskEdBox
    Public WithEvents txNomFuncResp As VBLibrary.VB6TextBox
    Public WithEvents cbFilial As VBLibrary.VB6ComboBox
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents Shape3 As VBLibrary.VB6Shape
    Public WithEvents Shape2 As VBLibrary.VB6Shape
    Public WithEvents Shape1 As VBLibrary.VB6Shape
    Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents lblCdRet As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Label3 As VBLibrary.VB6Label

    ''' <summary>
    ''' Reads chkSubDD.Value after the click has changed it, so the branch follows the box's new
    ''' state. Any value other than vbUnchecked, such as a grayed state, takes the enabling branch.
    ''' </summary>
    Private Sub chkSubDD_Click() Handles chkSubDD.Click

        If chkSubDD.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Clears the value before disabling, so this handler never leaves chkLimDed checked
            ' while the user cannot change it.
            chkLimDed.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked
            chkLimDed.Enabled = False
        Else
            ' Only unlocks the box. The value cleared earlier is not restored, so after unchecking
            ' and rechecking chkSubDD, chkLimDed stays unchecked.
            chkLimDed.Enabled = True
        End If

    End Sub
End Class
