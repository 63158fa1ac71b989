<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class f76DirfEspRRAImp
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
    Public optRel As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public OptOrdem As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opTpPessoa As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public optOpc As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opCodImp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    'Required by the Visual Basic Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Visual Basic Form Designer
    'It can be modified using the Visual Basic Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(f76DirfEspRRAImp))
        Me.Frame5 = New VBLibrary.VB6Frame
        Me.cbFilial = New VBLibrary.VB6ComboBox
        Me.Label2 = New VBLibrary.VB6Label
        Me.Frame4 = New VBLibrary.VB6Frame
        Me.optRel_001 = New VBLibrary.VB6OptionButton
        Me.optRel_000 = New VBLibrary.VB6OptionButton
        Me.Picture1 = New VBLibrary.VB6PictureBox
        Me.lblTitulo = New VBLibrary.VB6Label
        Me.Label96 = New VBLibrary.VB6Label
        Me.PL1 = New CRPLst80.PL
        Me.FrmOrdemEmissão = New VBLibrary.VB6Frame
        Me.OptOrdem_001 = New VBLibrary.VB6OptionButton
        Me.OptOrdem_000 = New VBLibrary.VB6OptionButton
        Me.Frame2 = New VBLibrary.VB6Frame
        Me.Frame3 = New VBLibrary.VB6Frame
        Me.txeIdentificacao = New VBLibrary.VB6MaskEdBox
        Me.opTpPessoa_001 = New VBLibrary.VB6OptionButton
        Me.opTpPessoa_000 = New VBLibrary.VB6OptionButton
        Me.optOpc_002 = New VBLibrary.VB6OptionButton
        Me.optOpc_001 = New VBLibrary.VB6OptionButton
        Me.optOpc_000 = New VBLibrary.VB6OptionButton
        Me.Frame1 = New VBLibrary.VB6Frame
        Me.opCodImp_000 = New VBLibrary.VB6OptionButton
        Me.cmdPLst = New VBLibrary.VB6CommandButton
        Me.txCdRetIR = New VBLibrary.VB6TextBox
        Me.opCodImp_001 = New VBLibrary.VB6OptionButton
        Me.CRTBAR1 = New CRToolBar80.CRTBAR
        Me.Frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrmOrdemEmissão.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.cbFilial)
        Me.Frame5.Controls.Add(Me.Label2)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(8, 92)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(169, 45)
        Me.Frame5.TabIndex = 23
        Me.Frame5.TabStop = False
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(44, 16)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(93, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbFilial.TabIndex = 24
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(7, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "CNPJ"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.optRel_001)
        Me.Frame4.Controls.Add(Me.optRel_000)
        Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(188, 92)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(241, 41)
        Me.Frame4.TabIndex = 19
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Relatório de Rendimentos"
        '
        'optRel_001
        '
        Me.optRel_001.BackColor = System.Drawing.SystemColors.Control
        Me.optRel_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRel_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRel_001.Location = New System.Drawing.Point(136, 18)
        Me.optRel_001.Name = "optRel_001"
        Me.optRel_001.Size = New System.Drawing.Size(66, 16)
        Me.optRel_001.TabIndex = 21
        Me.optRel_001.TabStop = True
        Me.optRel_001.Text = "Isentos"
        Me.optRel_001.UseVisualStyleBackColor = False
        '
        'optRel_000
        '
        Me.optRel_000.BackColor = System.Drawing.SystemColors.Control
        Me.optRel_000.Checked = True
        Me.optRel_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRel_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRel_000.Location = New System.Drawing.Point(28, 18)
        Me.optRel_000.Name = "optRel_000"
        Me.optRel_000.Size = New System.Drawing.Size(90, 16)
        Me.optRel_000.TabIndex = 20
        Me.optRel_000.TabStop = True
        Me.optRel_000.Text = "Tributáveis"
        Me.optRel_000.UseVisualStyleBackColor = False
        '
        'Picture1
        '
        Me.Picture1.AutoSize = True
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.vbFixedSingle
        Me.Picture1.Controls.Add(Me.lblTitulo)
        Me.Picture1.Controls.Add(Me.Label96)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(439, 49)
        Me.Picture1.TabIndex = 15
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitulo.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitulo.Location = New System.Drawing.Point(8, 4)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(76, 13)
        Me.lblTitulo.TabIndex = 17
        Me.lblTitulo.Text = "Espelho Dirf"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.BackColor = System.Drawing.SystemColors.Control
        Me.Label96.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label96.Location = New System.Drawing.Point(28, 24)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(147, 13)
        Me.Label96.TabIndex = 16
        Me.Label96.Text = "Emissão do espelho da DIRF."
        '
        'PL1
        '
        Me.PL1.BackColor = System.Drawing.SystemColors.Control
        Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PL1.InvisibleAtRuntime = True
        Me.PL1.KeyPreview = True
        Me.PL1.Location = New System.Drawing.Point(184, 220)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 24
        '
        'FrmOrdemEmissão
        '
        Me.FrmOrdemEmissão.BackColor = System.Drawing.SystemColors.Control
        Me.FrmOrdemEmissão.Controls.Add(Me.OptOrdem_001)
        Me.FrmOrdemEmissão.Controls.Add(Me.OptOrdem_000)
        Me.FrmOrdemEmissão.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrmOrdemEmissão.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrmOrdemEmissão.Location = New System.Drawing.Point(8, 232)
        Me.FrmOrdemEmissão.Name = "FrmOrdemEmissão"
        Me.FrmOrdemEmissão.Size = New System.Drawing.Size(169, 41)
        Me.FrmOrdemEmissão.TabIndex = 12
        Me.FrmOrdemEmissão.TabStop = False
        Me.FrmOrdemEmissão.Text = "Ordem de Emissão"
        '
        'OptOrdem_001
        '
        Me.OptOrdem_001.BackColor = System.Drawing.SystemColors.Control
        Me.OptOrdem_001.Checked = True
        Me.OptOrdem_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptOrdem_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptOrdem_001.Location = New System.Drawing.Point(87, 19)
        Me.OptOrdem_001.Name = "OptOrdem_001"
        Me.OptOrdem_001.Size = New System.Drawing.Size(78, 17)
        Me.OptOrdem_001.TabIndex = 14
        Me.OptOrdem_001.TabStop = True
        Me.OptOrdem_001.Text = "CPF/CNPJ"
        Me.OptOrdem_001.UseVisualStyleBackColor = False
        '
        'OptOrdem_000
        '
        Me.OptOrdem_000.BackColor = System.Drawing.SystemColors.Control
        Me.OptOrdem_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptOrdem_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptOrdem_000.Location = New System.Drawing.Point(8, 19)
        Me.OptOrdem_000.Name = "OptOrdem_000"
        Me.OptOrdem_000.Size = New System.Drawing.Size(74, 17)
        Me.OptOrdem_000.TabIndex = 13
        Me.OptOrdem_000.TabStop = True
        Me.OptOrdem_000.Text = "Alfabética"
        Me.OptOrdem_000.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Frame3)
        Me.Frame2.Controls.Add(Me.optOpc_002)
        Me.Frame2.Controls.Add(Me.optOpc_001)
        Me.Frame2.Controls.Add(Me.optOpc_000)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(188, 140)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(241, 133)
        Me.Frame2.TabIndex = 3
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Opções"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.txeIdentificacao)
        Me.Frame3.Controls.Add(Me.opTpPessoa_001)
        Me.Frame3.Controls.Add(Me.opTpPessoa_000)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(36, 68)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(185, 61)
        Me.Frame3.TabIndex = 7
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Tipo de Pessoa"
        '
        'txeIdentificacao
        '
        Me.txeIdentificacao.AllowPromptAsInput = False
        Me.txeIdentificacao.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeIdentificacao.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeIdentificacao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeIdentificacao.HidePromptOnLeave = True
        Me.txeIdentificacao.Location = New System.Drawing.Point(12, 35)
        Me.txeIdentificacao.Name = "txeIdentificacao"
        Me.txeIdentificacao.ResetOnPrompt = False
        Me.txeIdentificacao.ResetOnSpace = False
        Me.txeIdentificacao.Size = New System.Drawing.Size(161, 20)
        Me.txeIdentificacao.TabIndex = 10
        Me.txeIdentificacao.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'opTpPessoa_001
        '
        Me.opTpPessoa_001.BackColor = System.Drawing.SystemColors.Control
        Me.opTpPessoa_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpPessoa_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpPessoa_001.Location = New System.Drawing.Point(96, 16)
        Me.opTpPessoa_001.Name = "opTpPessoa_001"
        Me.opTpPessoa_001.Size = New System.Drawing.Size(76, 16)
        Me.opTpPessoa_001.TabIndex = 9
        Me.opTpPessoa_001.TabStop = True
        Me.opTpPessoa_001.Text = "Jurídica"
        Me.opTpPessoa_001.UseVisualStyleBackColor = False
        '
        'opTpPessoa_000
        '
        Me.opTpPessoa_000.BackColor = System.Drawing.SystemColors.Control
        Me.opTpPessoa_000.Checked = True
        Me.opTpPessoa_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpPessoa_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpPessoa_000.Location = New System.Drawing.Point(16, 16)
        Me.opTpPessoa_000.Name = "opTpPessoa_000"
        Me.opTpPessoa_000.Size = New System.Drawing.Size(71, 16)
        Me.opTpPessoa_000.TabIndex = 8
        Me.opTpPessoa_000.TabStop = True
        Me.opTpPessoa_000.Text = "Física"
        Me.opTpPessoa_000.UseVisualStyleBackColor = False
        '
        'optOpc_002
        '
        Me.optOpc_002.BackColor = System.Drawing.SystemColors.Control
        Me.optOpc_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOpc_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOpc_002.Location = New System.Drawing.Point(16, 50)
        Me.optOpc_002.Name = "optOpc_002"
        Me.optOpc_002.Size = New System.Drawing.Size(145, 17)
        Me.optOpc_002.TabIndex = 6
        Me.optOpc_002.TabStop = True
        Me.optOpc_002.Text = "Beneficiário Específico"
        Me.optOpc_002.UseVisualStyleBackColor = False
        '
        'optOpc_001
        '
        Me.optOpc_001.BackColor = System.Drawing.SystemColors.Control
        Me.optOpc_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOpc_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOpc_001.Location = New System.Drawing.Point(16, 34)
        Me.optOpc_001.Name = "optOpc_001"
        Me.optOpc_001.Size = New System.Drawing.Size(126, 16)
        Me.optOpc_001.TabIndex = 5
        Me.optOpc_001.TabStop = True
        Me.optOpc_001.Text = "Filial Selecionada"
        Me.optOpc_001.UseVisualStyleBackColor = False
        '
        'optOpc_000
        '
        Me.optOpc_000.BackColor = System.Drawing.SystemColors.Control
        Me.optOpc_000.Checked = True
        Me.optOpc_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOpc_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOpc_000.Location = New System.Drawing.Point(16, 17)
        Me.optOpc_000.Name = "optOpc_000"
        Me.optOpc_000.Size = New System.Drawing.Size(75, 16)
        Me.optOpc_000.TabIndex = 4
        Me.optOpc_000.TabStop = True
        Me.optOpc_000.Text = "Empresa"
        Me.optOpc_000.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.opCodImp_000)
        Me.Frame1.Controls.Add(Me.cmdPLst)
        Me.Frame1.Controls.Add(Me.txCdRetIR)
        Me.Frame1.Controls.Add(Me.opCodImp_001)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 140)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(169, 89)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Código de Retenção"
        '
        'opCodImp_000
        '
        Me.opCodImp_000.BackColor = System.Drawing.SystemColors.Control
        Me.opCodImp_000.Checked = True
        Me.opCodImp_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCodImp_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCodImp_000.Location = New System.Drawing.Point(12, 20)
        Me.opCodImp_000.Name = "opCodImp_000"
        Me.opCodImp_000.Size = New System.Drawing.Size(60, 17)
        Me.opCodImp_000.TabIndex = 22
        Me.opCodImp_000.TabStop = True
        Me.opCodImp_000.Text = "Todos"
        Me.opCodImp_000.UseVisualStyleBackColor = False
        '
        'cmdPLst
        '
        Me.cmdPLst.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst.DisabledPicture = CType(resources.GetObject("cmdPLst.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst.Location = New System.Drawing.Point(132, 59)
        Me.cmdPLst.Name = "cmdPLst"
        Me.cmdPLst.Picture = CType(resources.GetObject("cmdPLst.Picture"), System.Drawing.Image)
        Me.cmdPLst.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst.TabIndex = 11
        Me.cmdPLst.Text = "..."
        Me.cmdPLst.UseVisualStyleBackColor = False
        '
        'txCdRetIR
        '
        Me.txCdRetIR.Enabled = False
        Me.txCdRetIR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCdRetIR.HelpContextID = 622140
        Me.txCdRetIR.Location = New System.Drawing.Point(32, 60)
        Me.txCdRetIR.Name = "txCdRetIR"
        Me.txCdRetIR.Size = New System.Drawing.Size(97, 20)
        Me.txCdRetIR.TabIndex = 2
        Me.txCdRetIR.TabStop = False
        '
        'opCodImp_001
        '
        Me.opCodImp_001.BackColor = System.Drawing.SystemColors.Control
        Me.opCodImp_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCodImp_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCodImp_001.Location = New System.Drawing.Point(12, 40)
        Me.opCodImp_001.Name = "opCodImp_001"
        Me.opCodImp_001.Size = New System.Drawing.Size(116, 17)
        Me.opCodImp_001.TabIndex = 1
        Me.opCodImp_001.TabStop = True
        Me.opCodImp_001.Text = "Código Específico"
        Me.opCodImp_001.UseVisualStyleBackColor = False
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 49)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(439, 39)
        Me.CRTBAR1.TabIndex = 18
        '
        'f76DirfEspRRAImp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(439, 284)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.PL1)
        Me.Controls.Add(Me.FrmOrdemEmissão)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(101, 79)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "f76DirfEspRRAImp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Espelho Dirf"
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmOrdemEmissão.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Frame5 As VBLibrary.VB6Frame
    Public WithEvents cbFilial As VBLibrary.VB6ComboBox
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents optRel_001 As VBLibrary.VB6OptionButton
    Public WithEvents optRel_000 As VBLibrary.VB6OptionButton
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents lblTitulo As VBLibrary.VB6Label
    Public WithEvents Label96 As VBLibrary.VB6Label
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents FrmOrdemEmissão As VBLibrary.VB6Frame
    Public WithEvents OptOrdem_001 As VBLibrary.VB6OptionButton
    Public WithEvents OptOrdem_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame2 As VBLibrary.VB6Frame
    Public WithEvents Frame3 As VBLibrary.VB6Frame
    Public WithEvents txeIdentificacao As VBLibrary.VB6MaskEdBox
    Public WithEvents opTpPessoa_001 As VBLibrary.VB6OptionButton
    Public WithEvents opTpPessoa_000 As VBLibrary.VB6OptionButton
    Public WithEvents optOpc_002 As VBLibrary.VB6OptionButton
    Public WithEvents optOpc_001 As VBLibrary.VB6OptionButton
    Public WithEvents optOpc_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents opCodImp_000 As VBLibrary.VB6OptionButton
    Public WithEvents cmdPLst As VBLibrary.VB6CommandButton
    Public WithEvents txCdRetIR As VBLibrary.VB6TextBox
    Public WithEvents opCodImp_001 As VBLibrary.VB6OptionButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
End Class
