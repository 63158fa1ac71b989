<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class f76RaisEspImp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(f76RaisEspImp))
        Me.PL1 = New CRPLst80.PL()
        Me.Frame1 = New VBLibrary.VB6Frame()
        Me.cmdPLst = New VBLibrary.VB6CommandButton()
        Me.opAbrang_000 = New VBLibrary.VB6OptionButton()
        Me.opAbrang_001 = New VBLibrary.VB6OptionButton()
        Me.opAbrang_002 = New VBLibrary.VB6OptionButton()
        Me.txNroMatric = New VBLibrary.VB6TextBox()
        Me.lblNomeColab = New VBLibrary.VB6Label()
        Me.Frame4 = New VBLibrary.VB6Frame()
        Me.OptOrdem_001 = New VBLibrary.VB6OptionButton()
        Me.OptOrdem_000 = New VBLibrary.VB6OptionButton()
        Me.cbFilial = New VBLibrary.VB6ComboBox()
        Me.cmdImprime = New VBLibrary.VB6CommandButton()
        Me.cmdTelaOK = New VBLibrary.VB6CommandButton()
        Me.Label2 = New VBLibrary.VB6Label()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PL1
        '
        Me.PL1.BackColor = System.Drawing.SystemColors.Control
        Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PL1.InvisibleAtRuntime = True
        Me.PL1.KeyPreview = True
        Me.PL1.Location = New System.Drawing.Point(4, 216)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmdPLst)
        Me.Frame1.Controls.Add(Me.opAbrang_000)
        Me.Frame1.Controls.Add(Me.opAbrang_001)
        Me.Frame1.Controls.Add(Me.opAbrang_002)
        Me.Frame1.Controls.Add(Me.txNroMatric)
        Me.Frame1.Controls.Add(Me.lblNomeColab)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(12, 40)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(177, 117)
        Me.Frame1.TabIndex = 7
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Abrangência"
        '
        'cmdPLst
        '
        Me.cmdPLst.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst.DisabledPicture = CType(resources.GetObject("cmdPLst.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst.Location = New System.Drawing.Point(128, 78)
        Me.cmdPLst.Name = "cmdPLst"
        Me.cmdPLst.Picture = CType(resources.GetObject("cmdPLst.Picture"), System.Drawing.Image)
        Me.cmdPLst.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst.TabIndex = 13
        Me.cmdPLst.Text = "..."
        Me.cmdPLst.UseVisualStyleBackColor = False
        '
        'opAbrang_000
        '
        Me.opAbrang_000.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_000.Location = New System.Drawing.Point(12, 20)
        Me.opAbrang_000.Name = "opAbrang_000"
        Me.opAbrang_000.Size = New System.Drawing.Size(86, 16)
        Me.opAbrang_000.TabIndex = 11
        Me.opAbrang_000.TabStop = True
        Me.opAbrang_000.Text = "Empresa"
        Me.opAbrang_000.UseVisualStyleBackColor = False
        '
        'opAbrang_001
        '
        Me.opAbrang_001.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_001.Checked = True
        Me.opAbrang_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_001.Location = New System.Drawing.Point(12, 40)
        Me.opAbrang_001.Name = "opAbrang_001"
        Me.opAbrang_001.Size = New System.Drawing.Size(120, 16)
        Me.opAbrang_001.TabIndex = 10
        Me.opAbrang_001.TabStop = True
        Me.opAbrang_001.Text = "Filial Selecionada"
        Me.opAbrang_001.UseVisualStyleBackColor = False
        '
        'opAbrang_002
        '
        Me.opAbrang_002.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_002.Location = New System.Drawing.Point(12, 59)
        Me.opAbrang_002.Name = "opAbrang_002"
        Me.opAbrang_002.Size = New System.Drawing.Size(126, 16)
        Me.opAbrang_002.TabIndex = 9
        Me.opAbrang_002.TabStop = True
        Me.opAbrang_002.Text = "Matrícula Específica"
        Me.opAbrang_002.UseVisualStyleBackColor = False
        '
        'txNroMatric
        '
        Me.txNroMatric.Enabled = False
        Me.txNroMatric.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNroMatric.Location = New System.Drawing.Point(28, 79)
        Me.txNroMatric.MaxLength = 10
        Me.txNroMatric.Name = "txNroMatric"
        Me.txNroMatric.Size = New System.Drawing.Size(97, 20)
        Me.txNroMatric.TabIndex = 8
        '
        'lblNomeColab
        '
        Me.lblNomeColab.AutoSize = True
        Me.lblNomeColab.BackColor = System.Drawing.SystemColors.Control
        Me.lblNomeColab.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.lblNomeColab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNomeColab.ForeColor = System.Drawing.Color.Blue
        Me.lblNomeColab.Location = New System.Drawing.Point(16, 100)
        Me.lblNomeColab.Name = "lblNomeColab"
        Me.lblNomeColab.Size = New System.Drawing.Size(0, 13)
        Me.lblNomeColab.TabIndex = 12
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.OptOrdem_001)
        Me.Frame4.Controls.Add(Me.OptOrdem_000)
        Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(12, 160)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(177, 41)
        Me.Frame4.TabIndex = 4
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Ordem de Emissão"
        '
        'OptOrdem_001
        '
        Me.OptOrdem_001.BackColor = System.Drawing.SystemColors.Control
        Me.OptOrdem_001.Checked = True
        Me.OptOrdem_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptOrdem_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptOrdem_001.Location = New System.Drawing.Point(96, 16)
        Me.OptOrdem_001.Name = "OptOrdem_001"
        Me.OptOrdem_001.Size = New System.Drawing.Size(73, 17)
        Me.OptOrdem_001.TabIndex = 6
        Me.OptOrdem_001.TabStop = True
        Me.OptOrdem_001.Text = "Numérica"
        Me.OptOrdem_001.UseVisualStyleBackColor = False
        '
        'OptOrdem_000
        '
        Me.OptOrdem_000.BackColor = System.Drawing.SystemColors.Control
        Me.OptOrdem_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptOrdem_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptOrdem_000.Location = New System.Drawing.Point(16, 16)
        Me.OptOrdem_000.Name = "OptOrdem_000"
        Me.OptOrdem_000.Size = New System.Drawing.Size(73, 17)
        Me.OptOrdem_000.TabIndex = 5
        Me.OptOrdem_000.TabStop = True
        Me.OptOrdem_000.Text = "Alfabética"
        Me.OptOrdem_000.UseVisualStyleBackColor = False
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(84, 16)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(73, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbFilial.TabIndex = 2
        '
        'cmdImprime
        '
        Me.cmdImprime.BackColor = System.Drawing.SystemColors.Control
        Me.cmdImprime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImprime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdImprime.Location = New System.Drawing.Point(117, 216)
        Me.cmdImprime.Name = "cmdImprime"
        Me.cmdImprime.Size = New System.Drawing.Size(73, 22)
        Me.cmdImprime.TabIndex = 0
        Me.cmdImprime.Text = "&Imprime"
        Me.cmdImprime.UseVisualStyleBackColor = False
        '
        'cmdTelaOK
        '
        Me.cmdTelaOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTelaOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTelaOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTelaOK.Location = New System.Drawing.Point(39, 216)
        Me.cmdTelaOK.Name = "cmdTelaOK"
        Me.cmdTelaOK.Size = New System.Drawing.Size(73, 22)
        Me.cmdTelaOK.TabIndex = 1
        Me.cmdTelaOK.Text = "&Sai"
        Me.cmdTelaOK.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(14, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Filial do CGC"
        '
        'f76RaisEspImp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(202, 253)
        Me.Controls.Add(Me.PL1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.cbFilial)
        Me.Controls.Add(Me.cmdImprime)
        Me.Controls.Add(Me.cmdTelaOK)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(200, 79)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "f76RaisEspImp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Espelho RAIS"
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents cmdPLst As VBLibrary.VB6CommandButton
    Public WithEvents opAbrang_000 As VBLibrary.VB6OptionButton
    Public WithEvents opAbrang_001 As VBLibrary.VB6OptionButton
    Public WithEvents opAbrang_002 As VBLibrary.VB6OptionButton
    Public WithEvents txNroMatric As VBLibrary.VB6TextBox
    Public WithEvents lblNomeColab As VBLibrary.VB6Label
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents OptOrdem_001 As VBLibrary.VB6OptionButton
    Public WithEvents OptOrdem_000 As VBLibrary.VB6OptionButton
    Public WithEvents cbFilial As VBLibrary.VB6ComboBox
    Public WithEvents cmdImprime As VBLibrary.VB6CommandButton
    Public WithEvents cmdTelaOK As VBLibrary.VB6CommandButton
    Public WithEvents Label2 As VBLibrary.VB6Label
End Class
