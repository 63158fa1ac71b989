<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fPrNrArqMgTab
    Inherits VBLibrary.VB6Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fPrNrArqMgTab))
        Me.Picture1 = New VBLibrary.VB6PictureBox()
        Me.Label5 = New VBLibrary.VB6Label()
        Me.Label3 = New VBLibrary.VB6Label()
        Me.chkInclAux = New VBLibrary.VB6CheckBox()
        Me.chkProcRub650 = New VBLibrary.VB6CheckBox()
        Me.frRub650 = New VBLibrary.VB6Frame()
        Me.cmdPlst_001 = New VBLibrary.VB6CommandButton()
        Me.txDesc = New VBLibrary.VB6TextBox()
        Me.cmdPlst_000 = New VBLibrary.VB6CommandButton()
        Me.txProv = New VBLibrary.VB6TextBox()
        Me.Label2 = New VBLibrary.VB6Label()
        Me.Label4 = New VBLibrary.VB6Label()
        Me.Frame3 = New VBLibrary.VB6Frame()
        Me.opMgDest_001 = New VBLibrary.VB6OptionButton()
        Me.opMgDest_000 = New VBLibrary.VB6OptionButton()
        Me.txeDtGeracao = New VBLibrary.VB6MaskEdBox()
        Me.CMDialog1_old = New VBLibrary.VB6CommonDialog()
        Me.cmdGeraAMTab = New VBLibrary.VB6CommandButton()
        Me.PL1 = New CRPLst80.PL()
        Me.CRTBAR1 = New CRToolBar80.CRTBAR()
        Me.Label1 = New VBLibrary.VB6Label()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        Me.frRub650.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.VB6FixedSingle
        Me.Picture1.Controls.Add(Me.Label5)
        Me.Picture1.Controls.Add(Me.Label3)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(362, 49)
        Me.Picture1.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BackStyle = VBLibrary.vb6BackStyleConstants.VB6BackStyleTransparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(12, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(175, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Geração Tabelas de Códigos "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BackStyle = VBLibrary.vb6BackStyleConstants.VB6BackStyleTransparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(24, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(283, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Meio magnético os dados das tabelas e códigos utilizados."
        '
        'chkInclAux
        '
        Me.chkInclAux.BackColor = System.Drawing.SystemColors.Control
        Me.chkInclAux.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInclAux.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInclAux.Location = New System.Drawing.Point(192, 179)
        Me.chkInclAux.Name = "chkInclAux"
        Me.chkInclAux.Size = New System.Drawing.Size(149, 18)
        Me.chkInclAux.TabIndex = 14
        Me.chkInclAux.Text = "Inclui Rubricas Auxiliares"
        Me.ToolTip1.SetToolTip(Me.chkInclAux, "Inclui no arquivo gerado as rubricas auxiliares que fazem parte das bases de cálc" & _
                "ulo para IRRF e INSS como tipo ""A"".")
        Me.chkInclAux.UseVisualStyleBackColor = False
        '
        'chkProcRub650
        '
        Me.chkProcRub650.BackColor = System.Drawing.SystemColors.Control
        Me.chkProcRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProcRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkProcRub650.Location = New System.Drawing.Point(8, 179)
        Me.chkProcRub650.Name = "chkProcRub650"
        Me.chkProcRub650.Size = New System.Drawing.Size(133, 17)
        Me.chkProcRub650.TabIndex = 13
        Me.chkProcRub650.Text = "Processa rubrica 650"
        Me.chkProcRub650.UseVisualStyleBackColor = False
        '
        'frRub650
        '
        Me.frRub650.BackColor = System.Drawing.SystemColors.Control
        Me.frRub650.Controls.Add(Me.cmdPlst_001)
        Me.frRub650.Controls.Add(Me.txDesc)
        Me.frRub650.Controls.Add(Me.cmdPlst_000)
        Me.frRub650.Controls.Add(Me.txProv)
        Me.frRub650.Controls.Add(Me.Label2)
        Me.frRub650.Controls.Add(Me.Label4)
        Me.frRub650.Enabled = False
        Me.frRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frRub650.Location = New System.Drawing.Point(8, 200)
        Me.frRub650.Name = "frRub650"
        Me.frRub650.Size = New System.Drawing.Size(347, 45)
        Me.frRub650.TabIndex = 6
        Me.frRub650.TabStop = False
        Me.frRub650.Text = "Informe as rubricas utilizadas para a demonstração da rubrica 650"
        '
        'cmdPlst_001
        '
        Me.cmdPlst_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPlst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlst_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPlst_001.Location = New System.Drawing.Point(297, 19)
        Me.cmdPlst_001.Name = "cmdPlst_001"
        Me.cmdPlst_001.Picture = CType(resources.GetObject("cmdPlst_001.Picture"), System.Drawing.Image)
        Me.cmdPlst_001.Size = New System.Drawing.Size(24, 22)
        Me.cmdPlst_001.TabIndex = 10
        Me.cmdPlst_001.Text = "..."
        Me.cmdPlst_001.UseVisualStyleBackColor = False
        '
        'txDesc
        '
        Me.txDesc.Enabled = False
        Me.txDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDesc.Location = New System.Drawing.Point(236, 20)
        Me.txDesc.Name = "txDesc"
        Me.txDesc.Size = New System.Drawing.Size(57, 20)
        Me.txDesc.TabIndex = 9
        '
        'cmdPlst_000
        '
        Me.cmdPlst_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPlst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlst_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPlst_000.Location = New System.Drawing.Point(121, 19)
        Me.cmdPlst_000.Name = "cmdPlst_000"
        Me.cmdPlst_000.Picture = CType(resources.GetObject("cmdPlst_000.Picture"), System.Drawing.Image)
        Me.cmdPlst_000.Size = New System.Drawing.Size(24, 22)
        Me.cmdPlst_000.TabIndex = 8
        Me.cmdPlst_000.Text = "..."
        Me.cmdPlst_000.UseVisualStyleBackColor = False
        '
        'txProv
        '
        Me.txProv.Enabled = False
        Me.txProv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txProv.Location = New System.Drawing.Point(60, 20)
        Me.txProv.Name = "txProv"
        Me.txProv.Size = New System.Drawing.Size(57, 20)
        Me.txProv.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.Appearance = VBLibrary.VB6AppearanceConstants.VB6ControlFlat
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.BackStyle = VBLibrary.vb6BackStyleConstants.VB6BackStyleTransparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(180, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Desconto"
        '
        'Label4
        '
        Me.Label4.Appearance = VBLibrary.VB6AppearanceConstants.VB6ControlFlat
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.BackStyle = VBLibrary.vb6BackStyleConstants.VB6BackStyleTransparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(7, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Provento"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.opMgDest_001)
        Me.Frame3.Controls.Add(Me.opMgDest_000)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(8, 96)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(347, 73)
        Me.Frame3.TabIndex = 3
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Assinale o meio magnético para geração"
        '
        'opMgDest_001
        '
        Me.opMgDest_001.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_001.Location = New System.Drawing.Point(6, 46)
        Me.opMgDest_001.Name = "opMgDest_001"
        Me.opMgDest_001.Size = New System.Drawing.Size(324, 17)
        Me.opMgDest_001.TabIndex = 5
        Me.opMgDest_001.TabStop = True
        Me.opMgDest_001.Text = "Disco Rígido (Arquivo conforme Disquete 3 1/2 - 1,44 Mb)"
        Me.opMgDest_001.UseVisualStyleBackColor = False
        '
        'opMgDest_000
        '
        Me.opMgDest_000.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_000.Checked = True
        Me.opMgDest_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_000.Location = New System.Drawing.Point(6, 24)
        Me.opMgDest_000.Name = "opMgDest_000"
        Me.opMgDest_000.Size = New System.Drawing.Size(188, 17)
        Me.opMgDest_000.TabIndex = 4
        Me.opMgDest_000.TabStop = True
        Me.opMgDest_000.Text = "Disco Rígido (Arquivo único)"
        Me.opMgDest_000.UseVisualStyleBackColor = False
        '
        'txeDtGeracao
        '
        Me.txeDtGeracao.AllowPromptAsInput = False
        Me.txeDtGeracao.ClipMode = VBLibrary.MSMask.ClipModeConstants.VB6MaskClipLiteral
        Me.txeDtGeracao.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDtGeracao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDtGeracao.HidePromptOnLeave = True
        Me.txeDtGeracao.Location = New System.Drawing.Point(8, 268)
        Me.txeDtGeracao.Name = "txeDtGeracao"
        Me.txeDtGeracao.ResetOnPrompt = False
        Me.txeDtGeracao.ResetOnSpace = False
        Me.txeDtGeracao.Size = New System.Drawing.Size(82, 20)
        Me.txeDtGeracao.TabIndex = 0
        Me.txeDtGeracao.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'CMDialog1_old
        '
        Me.CMDialog1_old.ColorDialog = Nothing
        Me.CMDialog1_old.FontDialog = Nothing
        Me.CMDialog1_old.FontSize = 8.0!
        Me.CMDialog1_old.Name = "CMDialog1"
        Me.CMDialog1_old.Name6 = "CMDialog1"
        Me.CMDialog1_old.OpenFileDialog = Nothing
        Me.CMDialog1_old.ParentForm = Me
        Me.CMDialog1_old.PrintDialog = Nothing
        Me.CMDialog1_old.SaveFileDialog = Nothing
        '
        'cmdGeraAMTab
        '
        Me.cmdGeraAMTab.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGeraAMTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGeraAMTab.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGeraAMTab.Location = New System.Drawing.Point(203, 264)
        Me.cmdGeraAMTab.Name = "cmdGeraAMTab"
        Me.cmdGeraAMTab.Size = New System.Drawing.Size(153, 22)
        Me.cmdGeraAMTab.TabIndex = 1
        Me.cmdGeraAMTab.Text = "&Geração Tabelas de Códigos"
        Me.cmdGeraAMTab.UseVisualStyleBackColor = False
        '
        'PL1
        '
        Me.PL1.BackColor = System.Drawing.SystemColors.Control
        Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PL1.InvisibleAtRuntime = True
        Me.PL1.KeyPreview = True
        Me.PL1.Location = New System.Drawing.Point(108, 260)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 16
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 49)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(362, 39)
        Me.CRTBAR1.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = VBLibrary.vb6BackStyleConstants.VB6BackStyleTransparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(5, 252)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Data da Geração"
        '
        'fPrNrArqMgTab
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(362, 299)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.chkInclAux)
        Me.Controls.Add(Me.chkProcRub650)
        Me.Controls.Add(Me.frRub650)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.txeDtGeracao)
        Me.Controls.Add(Me.cmdGeraAMTab)
        Me.Controls.Add(Me.PL1)
        Me.Controls.Add(Me.Label1)
        Me.HelpContextID = 680000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(135, 84)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "fPrNrArqMgTab"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Portaria INSS 42"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        Me.frRub650.ResumeLayout(False)
        Me.frRub650.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public cmdPlst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents chkInclAux As VBLibrary.VB6CheckBox
    Public WithEvents chkProcRub650 As VBLibrary.VB6CheckBox
    Public WithEvents frRub650 As VBLibrary.VB6Frame
    Public WithEvents cmdPlst_001 As VBLibrary.VB6CommandButton
    Public WithEvents txDesc As VBLibrary.VB6TextBox
    Public WithEvents cmdPlst_000 As VBLibrary.VB6CommandButton
    Public WithEvents txProv As VBLibrary.VB6TextBox
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Frame3 As VBLibrary.VB6Frame
    Public WithEvents opMgDest_001 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_000 As VBLibrary.VB6OptionButton
    Public WithEvents txeDtGeracao As VBLibrary.VB6MaskEdBox
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdGeraAMTab As VBLibrary.VB6CommandButton
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents Label1 As VBLibrary.VB6Label
End Class
