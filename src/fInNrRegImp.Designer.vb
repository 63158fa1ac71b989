<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fInNrRegImp
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
        InitializeComponents()
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opRegImp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegImp_001, opRegImp_000})
        opTpAcomp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpAcomp_002, opTpAcomp_001, opTpAcomp_000})
        MyBase.ObjectIsInitializing = False
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	Public opRegImp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
	Public opTpAcomp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fInNrRegImp))
        Me.Picture1 = New VBLibrary.VB6PictureBox
        Me.lblTitulo = New VBLibrary.VB6Label
        Me.Label12 = New VBLibrary.VB6Label
        Me.Frame2 = New VBLibrary.VB6Frame
        Me.opRegImp_001 = New VBLibrary.VB6OptionButton
        Me.opRegImp_000 = New VBLibrary.VB6OptionButton
        Me.Frame1 = New VBLibrary.VB6Frame
        Me.opTpAcomp_002 = New VBLibrary.VB6OptionButton
        Me.opTpAcomp_001 = New VBLibrary.VB6OptionButton
        Me.opTpAcomp_000 = New VBLibrary.VB6OptionButton
        Me.Label2 = New VBLibrary.VB6Label
        Me.CRTBAR1 = New CRToolBar80.CRTBAR
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.Color.White
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.vbFixedSingle
        Me.Picture1.Controls.Add(Me.lblTitulo)
        Me.Picture1.Controls.Add(Me.Label12)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(298, 45)
        Me.Picture1.TabIndex = 8
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitulo.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitulo.Location = New System.Drawing.Point(12, 4)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(205, 13)
        Me.lblTitulo.TabIndex = 10
        Me.lblTitulo.Text = "Impressão 30 Reg. Iniciais e Finais"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(28, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(184, 13)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "Emissão dos 30 Reg. Iniciais e Finais."
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.opRegImp_001)
        Me.Frame2.Controls.Add(Me.opRegImp_000)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(16, 192)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(265, 61)
        Me.Frame2.TabIndex = 5
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Registros a srem impressos"
        '
        'opRegImp_001
        '
        Me.opRegImp_001.BackColor = System.Drawing.SystemColors.Control
        Me.opRegImp_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opRegImp_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opRegImp_001.Location = New System.Drawing.Point(12, 40)
        Me.opRegImp_001.Name = "opRegImp_001"
        Me.opRegImp_001.Size = New System.Drawing.Size(212, 17)
        Me.opRegImp_001.TabIndex = 7
        Me.opRegImp_001.TabStop = True
        Me.opRegImp_001.Text = "Últimos 30 registros"
        Me.opRegImp_001.UseVisualStyleBackColor = False
        '
        'opRegImp_000
        '
        Me.opRegImp_000.BackColor = System.Drawing.SystemColors.Control
        Me.opRegImp_000.Checked = True
        Me.opRegImp_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opRegImp_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opRegImp_000.Location = New System.Drawing.Point(12, 20)
        Me.opRegImp_000.Name = "opRegImp_000"
        Me.opRegImp_000.Size = New System.Drawing.Size(231, 17)
        Me.opRegImp_000.TabIndex = 6
        Me.opRegImp_000.TabStop = True
        Me.opRegImp_000.Text = "Primeiros 30 registros"
        Me.opRegImp_000.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.opTpAcomp_002)
        Me.Frame1.Controls.Add(Me.opTpAcomp_001)
        Me.Frame1.Controls.Add(Me.opTpAcomp_000)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(16, 88)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(265, 97)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'opTpAcomp_002
        '
        Me.opTpAcomp_002.BackColor = System.Drawing.SystemColors.Control
        Me.opTpAcomp_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpAcomp_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpAcomp_002.Location = New System.Drawing.Point(12, 72)
        Me.opTpAcomp_002.Name = "opTpAcomp_002"
        Me.opTpAcomp_002.Size = New System.Drawing.Size(222, 17)
        Me.opTpAcomp_002.TabIndex = 3
        Me.opTpAcomp_002.TabStop = True
        Me.opTpAcomp_002.Text = "Tabelas (Códigos)"
        Me.opTpAcomp_002.UseVisualStyleBackColor = False
        '
        'opTpAcomp_001
        '
        Me.opTpAcomp_001.BackColor = System.Drawing.SystemColors.Control
        Me.opTpAcomp_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpAcomp_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpAcomp_001.Location = New System.Drawing.Point(12, 52)
        Me.opTpAcomp_001.Name = "opTpAcomp_001"
        Me.opTpAcomp_001.Size = New System.Drawing.Size(209, 17)
        Me.opTpAcomp_001.TabIndex = 2
        Me.opTpAcomp_001.TabStop = True
        Me.opTpAcomp_001.Text = "Folha de Pagamento"
        Me.opTpAcomp_001.UseVisualStyleBackColor = False
        '
        'opTpAcomp_000
        '
        Me.opTpAcomp_000.BackColor = System.Drawing.SystemColors.Control
        Me.opTpAcomp_000.Checked = True
        Me.opTpAcomp_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpAcomp_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpAcomp_000.Location = New System.Drawing.Point(12, 32)
        Me.opTpAcomp_000.Name = "opTpAcomp_000"
        Me.opTpAcomp_000.Size = New System.Drawing.Size(218, 17)
        Me.opTpAcomp_000.TabIndex = 1
        Me.opTpAcomp_000.TabStop = True
        Me.opTpAcomp_000.Text = "Cadastro de Colaboradores"
        Me.opTpAcomp_000.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(4, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(244, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Assinale o arquivo cujos registros serão  impressos"
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 45)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(298, 39)
        Me.CRTBAR1.TabIndex = 11
        '
        'fInNrRegImp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.FixedSingle
        Me.ClientSize = New System.Drawing.Size(298, 266)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.HelpContextID = 130200000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(151, 78)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.Name = "fInNrRegImp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "IN SRF 086"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
	Public WithEvents lblTitulo As VBLibrary.VB6Label
	Public WithEvents Label12 As VBLibrary.VB6Label
	Public WithEvents Frame2 As VBLibrary.VB6Frame
	Public WithEvents opRegImp_001 As VBLibrary.VB6OptionButton
	Public WithEvents opRegImp_000 As VBLibrary.VB6OptionButton
	Public WithEvents Frame1 As VBLibrary.VB6Frame
	Public WithEvents opTpAcomp_002 As VBLibrary.VB6OptionButton
	Public WithEvents opTpAcomp_001 As VBLibrary.VB6OptionButton
	Public WithEvents opTpAcomp_000 As VBLibrary.VB6OptionButton
	Public WithEvents Label2 As VBLibrary.VB6Label
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
#End Region
End Class
