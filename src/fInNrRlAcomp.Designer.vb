<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class fInNrRlAcomp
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fInNrRlAcomp))
        Me.Picture1 = New VBLibrary.VB6PictureBox
        Me.lblTitulo = New VBLibrary.VB6Label
        Me.Label96 = New VBLibrary.VB6Label
        Me.SSTab1 = New VBLibrary.VB6SSTab
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.cbFilial = New VBLibrary.VB6ComboBox
        Me.Frame1 = New VBLibrary.VB6Frame
        Me.opTpAcomp_002 = New VBLibrary.VB6OptionButton
        Me.opTpAcomp_001 = New VBLibrary.VB6OptionButton
        Me.opTpAcomp_000 = New VBLibrary.VB6OptionButton
        Me.txeDtGeracao = New VBLibrary.VB6MaskEdBox
        Me.txeDtEntrega = New VBLibrary.VB6MaskEdBox
        Me.Label2 = New VBLibrary.VB6Label
        Me.Label1 = New VBLibrary.VB6Label
        Me.Label7 = New VBLibrary.VB6Label
        Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.Frame2 = New VBLibrary.VB6Frame
        Me.opTpMagto_004 = New VBLibrary.VB6OptionButton
        Me.opTpMagto_003 = New VBLibrary.VB6OptionButton
        Me.opTpMagto_002 = New VBLibrary.VB6OptionButton
        Me.opTpMagto_001 = New VBLibrary.VB6OptionButton
        Me.opTpMagto_000 = New VBLibrary.VB6OptionButton
        Me.txOutrMagto = New VBLibrary.VB6TextBox
        Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage
        Me.txTamArq = New VBLibrary.VB6TextBox
        Me.txOutrPar = New VBLibrary.VB6TextBox
        Me.Label3 = New VBLibrary.VB6Label
        Me.Label4 = New VBLibrary.VB6Label
        Me.Label5 = New VBLibrary.VB6Label
        Me.SSTab1_TabPage3 = New System.Windows.Forms.TabPage
        Me.txEmailAnalistResp = New VBLibrary.VB6TextBox
        Me.txEmailContrib = New VBLibrary.VB6TextBox
        Me.txNomAnalistResp = New VBLibrary.VB6TextBox
        Me.txTelefAnalistResp = New VBLibrary.VB6TextBox
        Me.txFaxAnalistResp = New VBLibrary.VB6TextBox
        Me.txNomFuncResp = New VBLibrary.VB6TextBox
        Me.txTelefFuncResp = New VBLibrary.VB6TextBox
        Me.txFaxFuncResp = New VBLibrary.VB6TextBox
        Me.txeCPF = New VBLibrary.VB6MaskEdBox
        Me.txeCPFAnalistResp = New VBLibrary.VB6MaskEdBox
        Me.Label8 = New VBLibrary.VB6Label
        Me.Label9 = New VBLibrary.VB6Label
        Me.Label6 = New VBLibrary.VB6Label
        Me.Label15 = New VBLibrary.VB6Label
        Me.Label16 = New VBLibrary.VB6Label
        Me.Label17 = New VBLibrary.VB6Label
        Me.Label11 = New VBLibrary.VB6Label
        Me.Label12 = New VBLibrary.VB6Label
        Me.Label13 = New VBLibrary.VB6Label
        Me.Label14 = New VBLibrary.VB6Label
        Me.CRTBAR1 = New CRToolBar80.CRTBAR
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SSTab1_TabPage1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SSTab1_TabPage2.SuspendLayout()
        Me.SSTab1_TabPage3.SuspendLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.AutoSize = True
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants._Single
        Me.Picture1.Controls.Add(Me.lblTitulo)
        Me.Picture1.Controls.Add(Me.Label96)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(552, 49)
        Me.Picture1.TabIndex = 43
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitulo.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitulo.Location = New System.Drawing.Point(8, 4)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(180, 13)
        Me.lblTitulo.TabIndex = 45
        Me.lblTitulo.Text = "Relatório de Acompanhamento"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.BackColor = System.Drawing.SystemColors.Control
        Me.Label96.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label96.Location = New System.Drawing.Point(28, 24)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(207, 13)
        Me.Label96.TabIndex = 44
        Me.Label96.Text = "Emissão do relatório de acompanhamento."
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage3)
        Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 20)
        Me.SSTab1.Location = New System.Drawing.Point(12, 88)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(529, 214)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = 0
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 16
        Me.SSTab1.TabMaxWidth = 0
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.cbFilial)
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame1)
        Me.SSTab1_TabPage0.Controls.Add(Me.txeDtGeracao)
        Me.SSTab1_TabPage0.Controls.Add(Me.txeDtEntrega)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label2)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label1)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label7)
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(521, 186)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "Geral"
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(20, 28)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(101, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbFilial.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.opTpAcomp_002)
        Me.Frame1.Controls.Add(Me.opTpAcomp_001)
        Me.Frame1.Controls.Add(Me.opTpAcomp_000)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(16, 60)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(421, 101)
        Me.Frame1.TabIndex = 25
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Assinale o arquivo para o qual será gerado o relatório"
        '
        'opTpAcomp_002
        '
        Me.opTpAcomp_002.BackColor = System.Drawing.SystemColors.Control
        Me.opTpAcomp_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpAcomp_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpAcomp_002.Location = New System.Drawing.Point(16, 76)
        Me.opTpAcomp_002.Name = "opTpAcomp_002"
        Me.opTpAcomp_002.Size = New System.Drawing.Size(113, 17)
        Me.opTpAcomp_002.TabIndex = 15
        Me.opTpAcomp_002.TabStop = True
        Me.opTpAcomp_002.Text = "Tabelas (Códigos)"
        Me.opTpAcomp_002.UseVisualStyleBackColor = False
        '
        'opTpAcomp_001
        '
        Me.opTpAcomp_001.BackColor = System.Drawing.SystemColors.Control
        Me.opTpAcomp_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpAcomp_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpAcomp_001.Location = New System.Drawing.Point(16, 48)
        Me.opTpAcomp_001.Name = "opTpAcomp_001"
        Me.opTpAcomp_001.Size = New System.Drawing.Size(125, 17)
        Me.opTpAcomp_001.TabIndex = 14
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
        Me.opTpAcomp_000.Location = New System.Drawing.Point(16, 24)
        Me.opTpAcomp_000.Name = "opTpAcomp_000"
        Me.opTpAcomp_000.Size = New System.Drawing.Size(153, 17)
        Me.opTpAcomp_000.TabIndex = 3
        Me.opTpAcomp_000.TabStop = True
        Me.opTpAcomp_000.Text = "Cadastro de Colaboradores"
        Me.opTpAcomp_000.UseVisualStyleBackColor = False
        '
        'txeDtGeracao
        '
        Me.txeDtGeracao.AllowPromptAsInput = False
        Me.txeDtGeracao.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDtGeracao.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDtGeracao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDtGeracao.HidePromptOnLeave = True
        Me.txeDtGeracao.Location = New System.Drawing.Point(152, 28)
        Me.txeDtGeracao.Name = "txeDtGeracao"
        Me.txeDtGeracao.ResetOnPrompt = False
        Me.txeDtGeracao.ResetOnSpace = False
        Me.txeDtGeracao.Size = New System.Drawing.Size(82, 20)
        Me.txeDtGeracao.TabIndex = 1
        Me.txeDtGeracao.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txeDtEntrega
        '
        Me.txeDtEntrega.AllowPromptAsInput = False
        Me.txeDtEntrega.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDtEntrega.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDtEntrega.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDtEntrega.HidePromptOnLeave = True
        Me.txeDtEntrega.Location = New System.Drawing.Point(256, 28)
        Me.txeDtEntrega.Name = "txeDtEntrega"
        Me.txeDtEntrega.ResetOnPrompt = False
        Me.txeDtEntrega.ResetOnSpace = False
        Me.txeDtEntrega.Size = New System.Drawing.Size(82, 20)
        Me.txeDtEntrega.TabIndex = 2
        Me.txeDtEntrega.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(253, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Data de Entrega"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(149, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Data da Geração"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(17, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 13)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Filial Responsável"
        '
        'SSTab1_TabPage1
        '
        Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage1.Controls.Add(Me.Frame2)
        Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
        Me.SSTab1_TabPage1.Size = New System.Drawing.Size(521, 186)
        Me.SSTab1_TabPage1.TabIndex = 1
        Me.SSTab1_TabPage1.Text = "Meio Magnético"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.opTpMagto_004)
        Me.Frame2.Controls.Add(Me.opTpMagto_003)
        Me.Frame2.Controls.Add(Me.opTpMagto_002)
        Me.Frame2.Controls.Add(Me.opTpMagto_001)
        Me.Frame2.Controls.Add(Me.opTpMagto_000)
        Me.Frame2.Controls.Add(Me.txOutrMagto)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(12, 16)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(461, 149)
        Me.Frame2.TabIndex = 18
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Meio Magnético de armazenamento"
        '
        'opTpMagto_004
        '
        Me.opTpMagto_004.BackColor = System.Drawing.SystemColors.Control
        Me.opTpMagto_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpMagto_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpMagto_004.Location = New System.Drawing.Point(24, 102)
        Me.opTpMagto_004.Name = "opTpMagto_004"
        Me.opTpMagto_004.Size = New System.Drawing.Size(61, 17)
        Me.opTpMagto_004.TabIndex = 24
        Me.opTpMagto_004.TabStop = True
        Me.opTpMagto_004.Text = "Outro"
        Me.opTpMagto_004.UseVisualStyleBackColor = False
        '
        'opTpMagto_003
        '
        Me.opTpMagto_003.BackColor = System.Drawing.SystemColors.Control
        Me.opTpMagto_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpMagto_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpMagto_003.Location = New System.Drawing.Point(24, 82)
        Me.opTpMagto_003.Name = "opTpMagto_003"
        Me.opTpMagto_003.Size = New System.Drawing.Size(225, 17)
        Me.opTpMagto_003.TabIndex = 23
        Me.opTpMagto_003.TabStop = True
        Me.opTpMagto_003.Text = "Transmissão Direta"
        Me.opTpMagto_003.UseVisualStyleBackColor = False
        '
        'opTpMagto_002
        '
        Me.opTpMagto_002.BackColor = System.Drawing.SystemColors.Control
        Me.opTpMagto_002.Checked = True
        Me.opTpMagto_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpMagto_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpMagto_002.Location = New System.Drawing.Point(24, 62)
        Me.opTpMagto_002.Name = "opTpMagto_002"
        Me.opTpMagto_002.Size = New System.Drawing.Size(181, 17)
        Me.opTpMagto_002.TabIndex = 22
        Me.opTpMagto_002.TabStop = True
        Me.opTpMagto_002.Text = "Conexão em rede local (LAN)"
        Me.opTpMagto_002.UseVisualStyleBackColor = False
        '
        'opTpMagto_001
        '
        Me.opTpMagto_001.BackColor = System.Drawing.SystemColors.Control
        Me.opTpMagto_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpMagto_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpMagto_001.Location = New System.Drawing.Point(24, 42)
        Me.opTpMagto_001.Name = "opTpMagto_001"
        Me.opTpMagto_001.Size = New System.Drawing.Size(173, 17)
        Me.opTpMagto_001.TabIndex = 21
        Me.opTpMagto_001.TabStop = True
        Me.opTpMagto_001.Text = "Disquete"
        Me.opTpMagto_001.UseVisualStyleBackColor = False
        '
        'opTpMagto_000
        '
        Me.opTpMagto_000.BackColor = System.Drawing.SystemColors.Control
        Me.opTpMagto_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpMagto_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpMagto_000.Location = New System.Drawing.Point(24, 22)
        Me.opTpMagto_000.Name = "opTpMagto_000"
        Me.opTpMagto_000.Size = New System.Drawing.Size(165, 17)
        Me.opTpMagto_000.TabIndex = 20
        Me.opTpMagto_000.TabStop = True
        Me.opTpMagto_000.Text = "CD"
        Me.opTpMagto_000.UseVisualStyleBackColor = False
        '
        'txOutrMagto
        '
        Me.txOutrMagto.Enabled = False
        Me.txOutrMagto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txOutrMagto.Location = New System.Drawing.Point(44, 122)
        Me.txOutrMagto.MaxLength = 20
        Me.txOutrMagto.Name = "txOutrMagto"
        Me.txOutrMagto.Size = New System.Drawing.Size(157, 20)
        Me.txOutrMagto.TabIndex = 19
        '
        'SSTab1_TabPage2
        '
        Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage2.Controls.Add(Me.txTamArq)
        Me.SSTab1_TabPage2.Controls.Add(Me.txOutrPar)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label3)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label4)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label5)
        Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
        Me.SSTab1_TabPage2.Size = New System.Drawing.Size(521, 186)
        Me.SSTab1_TabPage2.TabIndex = 2
        Me.SSTab1_TabPage2.Text = "Arquivo"
        '
        'txTamArq
        '
        Me.txTamArq.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTamArq.Location = New System.Drawing.Point(16, 28)
        Me.txTamArq.MaxLength = 20
        Me.txTamArq.Name = "txTamArq"
        Me.txTamArq.Size = New System.Drawing.Size(101, 20)
        Me.txTamArq.TabIndex = 36
        '
        'txOutrPar
        '
        Me.txOutrPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txOutrPar.Location = New System.Drawing.Point(16, 72)
        Me.txOutrPar.MaxLength = 245
        Me.txOutrPar.Multiline = True
        Me.txOutrPar.Name = "txOutrPar"
        Me.txOutrPar.Size = New System.Drawing.Size(497, 79)
        Me.txOutrPar.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(13, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Tamanho do Arquivo"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(121, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "(Em bytes)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(14, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Outros Parâmetros"
        '
        'SSTab1_TabPage3
        '
        Me.SSTab1_TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage3.Controls.Add(Me.txEmailAnalistResp)
        Me.SSTab1_TabPage3.Controls.Add(Me.txEmailContrib)
        Me.SSTab1_TabPage3.Controls.Add(Me.txNomAnalistResp)
        Me.SSTab1_TabPage3.Controls.Add(Me.txTelefAnalistResp)
        Me.SSTab1_TabPage3.Controls.Add(Me.txFaxAnalistResp)
        Me.SSTab1_TabPage3.Controls.Add(Me.txNomFuncResp)
        Me.SSTab1_TabPage3.Controls.Add(Me.txTelefFuncResp)
        Me.SSTab1_TabPage3.Controls.Add(Me.txFaxFuncResp)
        Me.SSTab1_TabPage3.Controls.Add(Me.txeCPF)
        Me.SSTab1_TabPage3.Controls.Add(Me.txeCPFAnalistResp)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label8)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label9)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label6)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label15)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label16)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label17)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label11)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label12)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label13)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label14)
        Me.SSTab1_TabPage3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage3.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage3.Name = "SSTab1_TabPage3"
        Me.SSTab1_TabPage3.Size = New System.Drawing.Size(521, 186)
        Me.SSTab1_TabPage3.TabIndex = 3
        Me.SSTab1_TabPage3.Text = "Responsáveis"
        '
        'txEmailAnalistResp
        '
        Me.txEmailAnalistResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEmailAnalistResp.Location = New System.Drawing.Point(68, 160)
        Me.txEmailAnalistResp.MaxLength = 50
        Me.txEmailAnalistResp.Name = "txEmailAnalistResp"
        Me.txEmailAnalistResp.Size = New System.Drawing.Size(441, 20)
        Me.txEmailAnalistResp.TabIndex = 13
        '
        'txEmailContrib
        '
        Me.txEmailContrib.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEmailContrib.Location = New System.Drawing.Point(68, 72)
        Me.txEmailContrib.MaxLength = 50
        Me.txEmailContrib.Name = "txEmailContrib"
        Me.txEmailContrib.Size = New System.Drawing.Size(441, 20)
        Me.txEmailContrib.TabIndex = 8
        '
        'txNomAnalistResp
        '
        Me.txNomAnalistResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNomAnalistResp.Location = New System.Drawing.Point(16, 112)
        Me.txNomAnalistResp.MaxLength = 20
        Me.txNomAnalistResp.Name = "txNomAnalistResp"
        Me.txNomAnalistResp.Size = New System.Drawing.Size(281, 20)
        Me.txNomAnalistResp.TabIndex = 9
        '
        'txTelefAnalistResp
        '
        Me.txTelefAnalistResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTelefAnalistResp.Location = New System.Drawing.Point(68, 136)
        Me.txTelefAnalistResp.MaxLength = 20
        Me.txTelefAnalistResp.Name = "txTelefAnalistResp"
        Me.txTelefAnalistResp.Size = New System.Drawing.Size(141, 20)
        Me.txTelefAnalistResp.TabIndex = 11
        '
        'txFaxAnalistResp
        '
        Me.txFaxAnalistResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFaxAnalistResp.Location = New System.Drawing.Point(264, 136)
        Me.txFaxAnalistResp.MaxLength = 20
        Me.txFaxAnalistResp.Name = "txFaxAnalistResp"
        Me.txFaxAnalistResp.Size = New System.Drawing.Size(149, 20)
        Me.txFaxAnalistResp.TabIndex = 12
        '
        'txNomFuncResp
        '
        Me.txNomFuncResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNomFuncResp.Location = New System.Drawing.Point(16, 24)
        Me.txNomFuncResp.MaxLength = 20
        Me.txNomFuncResp.Name = "txNomFuncResp"
        Me.txNomFuncResp.Size = New System.Drawing.Size(333, 20)
        Me.txNomFuncResp.TabIndex = 4
        '
        'txTelefFuncResp
        '
        Me.txTelefFuncResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTelefFuncResp.Location = New System.Drawing.Point(68, 48)
        Me.txTelefFuncResp.MaxLength = 20
        Me.txTelefFuncResp.Name = "txTelefFuncResp"
        Me.txTelefFuncResp.Size = New System.Drawing.Size(145, 20)
        Me.txTelefFuncResp.TabIndex = 6
        '
        'txFaxFuncResp
        '
        Me.txFaxFuncResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFaxFuncResp.Location = New System.Drawing.Point(264, 48)
        Me.txFaxFuncResp.MaxLength = 20
        Me.txFaxFuncResp.Name = "txFaxFuncResp"
        Me.txFaxFuncResp.Size = New System.Drawing.Size(149, 20)
        Me.txFaxFuncResp.TabIndex = 7
        '
        'txeCPF
        '
        Me.txeCPF.AllowPromptAsInput = False
        Me.txeCPF.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeCPF.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeCPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeCPF.HidePromptOnLeave = True
        Me.txeCPF.Location = New System.Drawing.Point(360, 24)
        Me.txeCPF.Name = "txeCPF"
        Me.txeCPF.ResetOnPrompt = False
        Me.txeCPF.ResetOnSpace = False
        Me.txeCPF.Size = New System.Drawing.Size(149, 20)
        Me.txeCPF.TabIndex = 5
        Me.txeCPF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txeCPFAnalistResp
        '
        Me.txeCPFAnalistResp.AllowPromptAsInput = False
        Me.txeCPFAnalistResp.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeCPFAnalistResp.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeCPFAnalistResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeCPFAnalistResp.HidePromptOnLeave = True
        Me.txeCPFAnalistResp.Location = New System.Drawing.Point(360, 112)
        Me.txeCPFAnalistResp.Name = "txeCPFAnalistResp"
        Me.txeCPFAnalistResp.ResetOnPrompt = False
        Me.txeCPFAnalistResp.ResetOnSpace = False
        Me.txeCPFAnalistResp.Size = New System.Drawing.Size(149, 20)
        Me.txeCPFAnalistResp.TabIndex = 10
        Me.txeCPFAnalistResp.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(357, 96)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(27, 13)
        Me.Label8.TabIndex = 42
        Me.Label8.Text = "CPF"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(25, 163)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(35, 13)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "E-mail"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(30, 75)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "E-mail"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(14, 96)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(109, 13)
        Me.Label15.TabIndex = 35
        Me.Label15.Text = "Analista Responsável"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(16, 139)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 34
        Me.Label16.Text = "Telefone"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(237, 139)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(24, 13)
        Me.Label17.TabIndex = 33
        Me.Label17.Text = "Fax"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(13, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(190, 13)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "Contribuinte/Responsável ou Preposto"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(361, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(27, 13)
        Me.Label12.TabIndex = 31
        Me.Label12.Text = "CPF"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(16, 51)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(49, 13)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Telefone"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(237, 51)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 13)
        Me.Label14.TabIndex = 29
        Me.Label14.Text = "Fax"
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 49)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(552, 39)
        Me.CRTBAR1.TabIndex = 46
        '
        'fInNrRlAcomp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(552, 311)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.SSTab1)
        Me.HelpContextID = 130200000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(6, 60)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.Name = "fInNrRlAcomp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "IN SRF 086/Portaria INSS 42"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.SSTab1_TabPage0.ResumeLayout(False)
        Me.SSTab1_TabPage0.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.SSTab1_TabPage1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.SSTab1_TabPage2.ResumeLayout(False)
        Me.SSTab1_TabPage2.PerformLayout()
        Me.SSTab1_TabPage3.ResumeLayout(False)
        Me.SSTab1_TabPage3.PerformLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents lblTitulo As VBLibrary.VB6Label
    Public WithEvents Label96 As VBLibrary.VB6Label
    Public WithEvents SSTab1 As VBLibrary.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents cbFilial As VBLibrary.VB6ComboBox
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents opTpAcomp_002 As VBLibrary.VB6OptionButton
    Public WithEvents opTpAcomp_001 As VBLibrary.VB6OptionButton
    Public WithEvents opTpAcomp_000 As VBLibrary.VB6OptionButton
    Public WithEvents txeDtGeracao As VBLibrary.VB6MaskEdBox
    Public WithEvents txeDtEntrega As VBLibrary.VB6MaskEdBox
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents Label7 As VBLibrary.VB6Label
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Frame2 As VBLibrary.VB6Frame
    Public WithEvents opTpMagto_004 As VBLibrary.VB6OptionButton
    Public WithEvents opTpMagto_003 As VBLibrary.VB6OptionButton
    Public WithEvents opTpMagto_002 As VBLibrary.VB6OptionButton
    Public WithEvents opTpMagto_001 As VBLibrary.VB6OptionButton
    Public WithEvents opTpMagto_000 As VBLibrary.VB6OptionButton
    Public WithEvents txOutrMagto As VBLibrary.VB6TextBox
    Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents txTamArq As VBLibrary.VB6TextBox
    Public WithEvents txOutrPar As VBLibrary.VB6TextBox
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents txEmailAnalistResp As VBLibrary.VB6TextBox
    Public WithEvents txEmailContrib As VBLibrary.VB6TextBox
    Public WithEvents txNomAnalistResp As VBLibrary.VB6TextBox
    Public WithEvents txTelefAnalistResp As VBLibrary.VB6TextBox
    Public WithEvents txFaxAnalistResp As VBLibrary.VB6TextBox
    Public WithEvents txNomFuncResp As VBLibrary.VB6TextBox
    Public WithEvents txTelefFuncResp As VBLibrary.VB6TextBox
    Public WithEvents txFaxFuncResp As VBLibrary.VB6TextBox
    Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCPFAnalistResp As VBLibrary.VB6MaskEdBox
    Public WithEvents Label8 As VBLibrary.VB6Label
    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents Label6 As VBLibrary.VB6Label
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents Label16 As VBLibrary.VB6Label
    Public WithEvents Label17 As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Label12 As VBLibrary.VB6Label
    Public WithEvents Label13 As VBLibrary.VB6Label
    Public WithEvents Label14 As VBLibrary.VB6Label
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
End Class
