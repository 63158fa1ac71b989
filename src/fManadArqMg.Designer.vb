Partial Class fManadArqMg
    Inherits VBLibrary.VB6Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fManadArqMg))
        Me.Picture1 = New VBLibrary.VB6PictureBox()
        Me.lblTitulo = New VBLibrary.VB6Label()
        Me.Label96 = New VBLibrary.VB6Label()
        Me.SSTab1 = New VBLibrary.VB6SSTab()
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Frame8 = New VBLibrary.VB6Frame()
        Me.opFinArq_000 = New VBLibrary.VB6OptionButton()
        Me.opFinArq_001 = New VBLibrary.VB6OptionButton()
        Me.opFinArq_002 = New VBLibrary.VB6OptionButton()
        Me.Frame6 = New VBLibrary.VB6Frame()
        Me.opTpEmpresa_001 = New VBLibrary.VB6OptionButton()
        Me.opTpEmpresa_000 = New VBLibrary.VB6OptionButton()
        Me.Frame1 = New VBLibrary.VB6Frame()
        Me.txeDataInicio = New VBLibrary.VB6MaskEdBox()
        Me.txeDataFinal = New VBLibrary.VB6MaskEdBox()
        Me.Label4 = New VBLibrary.VB6Label()
        Me.Label3 = New VBLibrary.VB6Label()
        Me.Frame4 = New VBLibrary.VB6Frame()
        Me.opCrIdent_001 = New VBLibrary.VB6OptionButton()
        Me.opCrIdent_000 = New VBLibrary.VB6OptionButton()
        Me.Frame2 = New VBLibrary.VB6Frame()
        Me.cbFilial = New VBLibrary.VB6ComboBox()
        Me.opAbrang_001 = New VBLibrary.VB6OptionButton()
        Me.opAbrang_000 = New VBLibrary.VB6OptionButton()
        Me.Frame5 = New VBLibrary.VB6Frame()
        Me.cmdDesmTodos = New VBLibrary.VB6CommandButton()
        Me.cmdSelTodos = New VBLibrary.VB6CommandButton()
        Me.lstTpFol = New VBLibrary.VB6ListBox()
        Me.frEnqFol = New VBLibrary.VB6Frame()
        Me.opEnqFol_001 = New VBLibrary.VB6OptionButton()
        Me.opEnqFol_000 = New VBLibrary.VB6OptionButton()
        Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.txTpPlano = New VBLibrary.VB6TextBox()
        Me.txGrpCtb = New VBLibrary.VB6TextBox()
        Me.cmdPLst_004 = New VBLibrary.VB6CommandButton()
        Me.cmdPLst_003 = New VBLibrary.VB6CommandButton()
        Me.txDenomGrupo = New VBLibrary.VB6TextBox()
        Me.cmdPLst_002 = New VBLibrary.VB6CommandButton()
        Me.Frame9 = New VBLibrary.VB6Frame()
        Me.Label12 = New VBLibrary.VB6Label()
        Me.Frame3 = New VBLibrary.VB6Frame()
        Me.Label21 = New VBLibrary.VB6Label()
        Me.chkInclAux = New VBLibrary.VB6CheckBox()
        Me.frRub650 = New VBLibrary.VB6Frame()
        Me.cmdPLst_001 = New VBLibrary.VB6CommandButton()
        Me.txDesc = New VBLibrary.VB6TextBox()
        Me.cmdPLst_000 = New VBLibrary.VB6CommandButton()
        Me.txProv = New VBLibrary.VB6TextBox()
        Me.Label8 = New VBLibrary.VB6Label()
        Me.Label6 = New VBLibrary.VB6Label()
        Me.Frame7 = New VBLibrary.VB6Frame()
        Me.opRegEmp_000 = New VBLibrary.VB6OptionButton()
        Me.opRegEmp_001 = New VBLibrary.VB6OptionButton()
        Me.chkProcRub650 = New VBLibrary.VB6CheckBox()
        Me.Label10 = New VBLibrary.VB6Label()
        Me.Label9 = New VBLibrary.VB6Label()
        Me.Label7 = New VBLibrary.VB6Label()
        Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label16 = New VBLibrary.VB6Label()
        Me.Label1 = New VBLibrary.VB6Label()
        Me.Label11 = New VBLibrary.VB6Label()
        Me.Label14 = New VBLibrary.VB6Label()
        Me.lbCGC = New VBLibrary.VB6Label()
        Me.Label5 = New VBLibrary.VB6Label()
        Me.Label2 = New VBLibrary.VB6Label()
        Me.txeCPF = New VBLibrary.VB6MaskEdBox()
        Me.txeCGC = New VBLibrary.VB6MaskEdBox()
        Me.txTelefone = New VBLibrary.VB6TextBox()
        Me.txEmailResp = New VBLibrary.VB6TextBox()
        Me.txNomeResp = New VBLibrary.VB6TextBox()
        Me.txCargo = New VBLibrary.VB6TextBox()
        Me.Frame10 = New VBLibrary.VB6Frame()
        Me.txeDtIniServ = New VBLibrary.VB6MaskEdBox()
        Me.txeDtFimServ = New VBLibrary.VB6MaskEdBox()
        Me.Label22 = New VBLibrary.VB6Label()
        Me.Label15 = New VBLibrary.VB6Label()
        Me.txFax = New VBLibrary.VB6TextBox()
        Me.CMDialog1_old = New VBLibrary.VB6CommonDialog()
        Me.cmdGeraArquivo = New VBLibrary.VB6CommandButton()
        Me.PL1 = New CRPLst80.PL()
        Me.CRTBAR1 = New CRToolBar80.CRTBAR()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.frEnqFol.SuspendLayout()
        Me.SSTab1_TabPage1.SuspendLayout()
        Me.Frame9.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.frRub650.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.SSTab1_TabPage2.SuspendLayout()
        Me.Frame10.SuspendLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.AutoSize = True
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.FixedSingle
        Me.Picture1.Controls.Add(Me.lblTitulo)
        Me.Picture1.Controls.Add(Me.Label96)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(622, 49)
        Me.Picture1.TabIndex = 72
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
        Me.lblTitulo.Size = New System.Drawing.Size(262, 13)
        Me.lblTitulo.TabIndex = 73
        Me.lblTitulo.Text = "Geração Arquivo Digital - MANAD (V.1.0.0.1)"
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
        Me.Label96.Size = New System.Drawing.Size(177, 13)
        Me.Label96.TabIndex = 74
        Me.Label96.Text = "Geração MANAD versão (V.1.0.0.1)"
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
        Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 20)
        Me.SSTab1.Location = New System.Drawing.Point(8, 92)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(605, 357)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = 0
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 0
        Me.SSTab1.TabMaxWidth = 0.0!
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame8)
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame6)
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame1)
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame4)
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame2)
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame5)
        Me.SSTab1_TabPage0.Controls.Add(Me.frEnqFol)
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(597, 329)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "Informações Gerais"
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me.opFinArq_000)
        Me.Frame8.Controls.Add(Me.opFinArq_001)
        Me.Frame8.Controls.Add(Me.opFinArq_002)
        Me.Frame8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame8.Location = New System.Drawing.Point(16, 240)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Size = New System.Drawing.Size(577, 81)
        Me.Frame8.TabIndex = 48
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "Finalidade do Arquivo"
        '
        'opFinArq_000
        '
        Me.opFinArq_000.BackColor = System.Drawing.SystemColors.Control
        Me.opFinArq_000.Checked = True
        Me.opFinArq_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opFinArq_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opFinArq_000.Location = New System.Drawing.Point(20, 20)
        Me.opFinArq_000.Name = "opFinArq_000"
        Me.opFinArq_000.Size = New System.Drawing.Size(451, 17)
        Me.opFinArq_000.TabIndex = 51
        Me.opFinArq_000.TabStop = True
        Me.opFinArq_000.Text = "Solicitação de Auditor Fiscal da Secretaria da Receita Previdenciária através de " & _
            "MPF"
        Me.opFinArq_000.UseVisualStyleBackColor = False
        '
        'opFinArq_001
        '
        Me.opFinArq_001.BackColor = System.Drawing.SystemColors.Control
        Me.opFinArq_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opFinArq_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opFinArq_001.Location = New System.Drawing.Point(20, 40)
        Me.opFinArq_001.Name = "opFinArq_001"
        Me.opFinArq_001.Size = New System.Drawing.Size(551, 17)
        Me.opFinArq_001.TabIndex = 50
        Me.opFinArq_001.TabStop = True
        Me.opFinArq_001.Text = "Entrega na Secretaria da Receita Previdenciária - Movimento anual de órgão público" & _
            ", conforme intimação"
        Me.opFinArq_001.UseVisualStyleBackColor = False
        '
        'opFinArq_002
        '
        Me.opFinArq_002.BackColor = System.Drawing.SystemColors.Control
        Me.opFinArq_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opFinArq_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opFinArq_002.Location = New System.Drawing.Point(20, 60)
        Me.opFinArq_002.Name = "opFinArq_002"
        Me.opFinArq_002.Size = New System.Drawing.Size(153, 17)
        Me.opFinArq_002.TabIndex = 49
        Me.opFinArq_002.TabStop = True
        Me.opFinArq_002.Text = "Dados Internos UF"
        Me.opFinArq_002.UseVisualStyleBackColor = False
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me.opTpEmpresa_001)
        Me.Frame6.Controls.Add(Me.opTpEmpresa_000)
        Me.Frame6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(16, 16)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Size = New System.Drawing.Size(293, 41)
        Me.Frame6.TabIndex = 45
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Tipo de Empresa"
        '
        'opTpEmpresa_001
        '
        Me.opTpEmpresa_001.BackColor = System.Drawing.SystemColors.Control
        Me.opTpEmpresa_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpEmpresa_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpEmpresa_001.Location = New System.Drawing.Point(172, 18)
        Me.opTpEmpresa_001.Name = "opTpEmpresa_001"
        Me.opTpEmpresa_001.Size = New System.Drawing.Size(97, 17)
        Me.opTpEmpresa_001.TabIndex = 47
        Me.opTpEmpresa_001.TabStop = True
        Me.opTpEmpresa_001.Text = "Direito Público"
        Me.opTpEmpresa_001.UseVisualStyleBackColor = False
        '
        'opTpEmpresa_000
        '
        Me.opTpEmpresa_000.BackColor = System.Drawing.SystemColors.Control
        Me.opTpEmpresa_000.Checked = True
        Me.opTpEmpresa_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpEmpresa_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpEmpresa_000.Location = New System.Drawing.Point(20, 18)
        Me.opTpEmpresa_000.Name = "opTpEmpresa_000"
        Me.opTpEmpresa_000.Size = New System.Drawing.Size(97, 17)
        Me.opTpEmpresa_000.TabIndex = 46
        Me.opTpEmpresa_000.TabStop = True
        Me.opTpEmpresa_000.Text = "Direito Privado"
        Me.opTpEmpresa_000.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txeDataInicio)
        Me.Frame1.Controls.Add(Me.txeDataFinal)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(16, 60)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(293, 45)
        Me.Frame1.TabIndex = 27
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Período de geração do arquivo"
        '
        'txeDataInicio
        '
        Me.txeDataInicio.AllowPromptAsInput = False
        Me.txeDataInicio.ClipMode = VBLibrary.MSMask.ClipModeConstants.ExcludeLiteral
        Me.txeDataInicio.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDataInicio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDataInicio.HidePromptOnLeave = True
        Me.txeDataInicio.Location = New System.Drawing.Point(44, 20)
        Me.txeDataInicio.Name = "txeDataInicio"
        Me.txeDataInicio.ResetOnPrompt = False
        Me.txeDataInicio.ResetOnSpace = False
        Me.txeDataInicio.Size = New System.Drawing.Size(82, 20)
        Me.txeDataInicio.TabIndex = 28
        Me.txeDataInicio.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txeDataFinal
        '
        Me.txeDataFinal.AllowPromptAsInput = False
        Me.txeDataFinal.ClipMode = VBLibrary.MSMask.ClipModeConstants.ExcludeLiteral
        Me.txeDataFinal.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDataFinal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDataFinal.HidePromptOnLeave = True
        Me.txeDataFinal.Location = New System.Drawing.Point(196, 20)
        Me.txeDataFinal.Name = "txeDataFinal"
        Me.txeDataFinal.ResetOnPrompt = False
        Me.txeDataFinal.ResetOnSpace = False
        Me.txeDataFinal.Size = New System.Drawing.Size(82, 20)
        Me.txeDataFinal.TabIndex = 29
        Me.txeDataFinal.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'Label4
        '
        Me.Label4.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(7, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Inicial"
        '
        'Label3
        '
        Me.Label3.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(164, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Final"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.opCrIdent_001)
        Me.Frame4.Controls.Add(Me.opCrIdent_000)
        Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(16, 108)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(293, 41)
        Me.Frame4.TabIndex = 24
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Critério de identificação do Período"
        '
        'opCrIdent_001
        '
        Me.opCrIdent_001.BackColor = System.Drawing.SystemColors.Control
        Me.opCrIdent_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCrIdent_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCrIdent_001.Location = New System.Drawing.Point(172, 19)
        Me.opCrIdent_001.Name = "opCrIdent_001"
        Me.opCrIdent_001.Size = New System.Drawing.Size(58, 16)
        Me.opCrIdent_001.TabIndex = 26
        Me.opCrIdent_001.TabStop = True
        Me.opCrIdent_001.Text = "Caixa"
        Me.opCrIdent_001.UseVisualStyleBackColor = False
        '
        'opCrIdent_000
        '
        Me.opCrIdent_000.BackColor = System.Drawing.SystemColors.Control
        Me.opCrIdent_000.Checked = True
        Me.opCrIdent_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCrIdent_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCrIdent_000.Location = New System.Drawing.Point(20, 19)
        Me.opCrIdent_000.Name = "opCrIdent_000"
        Me.opCrIdent_000.Size = New System.Drawing.Size(94, 16)
        Me.opCrIdent_000.TabIndex = 25
        Me.opCrIdent_000.TabStop = True
        Me.opCrIdent_000.Text = "Competência"
        Me.opCrIdent_000.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cbFilial)
        Me.Frame2.Controls.Add(Me.opAbrang_001)
        Me.Frame2.Controls.Add(Me.opAbrang_000)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(16, 196)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(293, 41)
        Me.Frame2.TabIndex = 20
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Abrangência"
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(192, 14)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(85, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.DropDownList
        Me.cbFilial.TabIndex = 23
        '
        'opAbrang_001
        '
        Me.opAbrang_001.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_001.Location = New System.Drawing.Point(136, 18)
        Me.opAbrang_001.Name = "opAbrang_001"
        Me.opAbrang_001.Size = New System.Drawing.Size(49, 16)
        Me.opAbrang_001.TabIndex = 22
        Me.opAbrang_001.TabStop = True
        Me.opAbrang_001.Text = "Filial"
        Me.opAbrang_001.UseVisualStyleBackColor = False
        '
        'opAbrang_000
        '
        Me.opAbrang_000.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_000.Checked = True
        Me.opAbrang_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_000.Location = New System.Drawing.Point(24, 18)
        Me.opAbrang_000.Name = "opAbrang_000"
        Me.opAbrang_000.Size = New System.Drawing.Size(76, 16)
        Me.opAbrang_000.TabIndex = 21
        Me.opAbrang_000.TabStop = True
        Me.opAbrang_000.Text = "Empresa"
        Me.opAbrang_000.UseVisualStyleBackColor = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.cmdDesmTodos)
        Me.Frame5.Controls.Add(Me.cmdSelTodos)
        Me.Frame5.Controls.Add(Me.lstTpFol)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(316, 16)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(277, 221)
        Me.Frame5.TabIndex = 16
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Seleção de Tipos de Folha de Pagamento"
        '
        'cmdDesmTodos
        '
        Me.cmdDesmTodos.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDesmTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDesmTodos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDesmTodos.Location = New System.Drawing.Point(146, 196)
        Me.cmdDesmTodos.Name = "cmdDesmTodos"
        Me.cmdDesmTodos.Size = New System.Drawing.Size(109, 22)
        Me.cmdDesmTodos.TabIndex = 19
        Me.cmdDesmTodos.Text = "&Desmarca Todos"
        Me.cmdDesmTodos.UseVisualStyleBackColor = False
        '
        'cmdSelTodos
        '
        Me.cmdSelTodos.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelTodos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelTodos.Location = New System.Drawing.Point(28, 196)
        Me.cmdSelTodos.Name = "cmdSelTodos"
        Me.cmdSelTodos.Size = New System.Drawing.Size(109, 22)
        Me.cmdSelTodos.TabIndex = 18
        Me.cmdSelTodos.Text = "&Seleciona Todos"
        Me.cmdSelTodos.UseVisualStyleBackColor = False
        '
        'lstTpFol
        '
        Me.lstTpFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTpFol.Location = New System.Drawing.Point(8, 16)
        Me.lstTpFol.Name = "lstTpFol"
        Me.lstTpFol.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstTpFol.Size = New System.Drawing.Size(261, 173)
        Me.lstTpFol.Sorted = True
        Me.lstTpFol.TabIndex = 17
        '
        'frEnqFol
        '
        Me.frEnqFol.BackColor = System.Drawing.SystemColors.Control
        Me.frEnqFol.Controls.Add(Me.opEnqFol_001)
        Me.frEnqFol.Controls.Add(Me.opEnqFol_000)
        Me.frEnqFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frEnqFol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frEnqFol.Location = New System.Drawing.Point(16, 152)
        Me.frEnqFol.Name = "frEnqFol"
        Me.frEnqFol.Size = New System.Drawing.Size(293, 41)
        Me.frEnqFol.TabIndex = 13
        Me.frEnqFol.TabStop = False
        Me.frEnqFol.Text = "Critério de enquadramento da folhas selecionadas"
        '
        'opEnqFol_001
        '
        Me.opEnqFol_001.BackColor = System.Drawing.SystemColors.Control
        Me.opEnqFol_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opEnqFol_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opEnqFol_001.Location = New System.Drawing.Point(152, 19)
        Me.opEnqFol_001.Name = "opEnqFol_001"
        Me.opEnqFol_001.Size = New System.Drawing.Size(129, 17)
        Me.opEnqFol_001.TabIndex = 15
        Me.opEnqFol_001.TabStop = True
        Me.opEnqFol_001.Text = "Data de Competência"
        Me.ToolTip1.SetToolTip(Me.opEnqFol_001, "As folhas são enquadradas no intervalo acima a partir da data de competência.")
        Me.opEnqFol_001.UseVisualStyleBackColor = False
        '
        'opEnqFol_000
        '
        Me.opEnqFol_000.BackColor = System.Drawing.SystemColors.Control
        Me.opEnqFol_000.Checked = True
        Me.opEnqFol_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opEnqFol_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opEnqFol_000.Location = New System.Drawing.Point(20, 19)
        Me.opEnqFol_000.Name = "opEnqFol_000"
        Me.opEnqFol_000.Size = New System.Drawing.Size(109, 17)
        Me.opEnqFol_000.TabIndex = 14
        Me.opEnqFol_000.TabStop = True
        Me.opEnqFol_000.Text = "Data de Vigência"
        Me.ToolTip1.SetToolTip(Me.opEnqFol_000, "As folhas são enquadradas no intervalo acima a partir da data de vigência.")
        Me.opEnqFol_000.UseVisualStyleBackColor = False
        '
        'SSTab1_TabPage1
        '
        Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage1.Controls.Add(Me.txTpPlano)
        Me.SSTab1_TabPage1.Controls.Add(Me.txGrpCtb)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdPLst_004)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdPLst_003)
        Me.SSTab1_TabPage1.Controls.Add(Me.txDenomGrupo)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdPLst_002)
        Me.SSTab1_TabPage1.Controls.Add(Me.Frame9)
        Me.SSTab1_TabPage1.Controls.Add(Me.Frame3)
        Me.SSTab1_TabPage1.Controls.Add(Me.chkInclAux)
        Me.SSTab1_TabPage1.Controls.Add(Me.frRub650)
        Me.SSTab1_TabPage1.Controls.Add(Me.Frame7)
        Me.SSTab1_TabPage1.Controls.Add(Me.chkProcRub650)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label10)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label9)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label7)
        Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
        Me.SSTab1_TabPage1.Size = New System.Drawing.Size(597, 329)
        Me.SSTab1_TabPage1.TabIndex = 1
        Me.SSTab1_TabPage1.Text = "Informações Complementares"
        '
        'txTpPlano
        '
        Me.txTpPlano.Enabled = False
        Me.txTpPlano.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTpPlano.Location = New System.Drawing.Point(206, 304)
        Me.txTpPlano.Name = "txTpPlano"
        Me.txTpPlano.Size = New System.Drawing.Size(164, 20)
        Me.txTpPlano.TabIndex = 69
        Me.txTpPlano.TabStop = False
        Me.txTpPlano.Text = " "
        '
        'txGrpCtb
        '
        Me.txGrpCtb.Enabled = False
        Me.txGrpCtb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txGrpCtb.Location = New System.Drawing.Point(405, 304)
        Me.txGrpCtb.MaxLength = 17
        Me.txGrpCtb.Name = "txGrpCtb"
        Me.txGrpCtb.Size = New System.Drawing.Size(160, 20)
        Me.txGrpCtb.TabIndex = 68
        Me.txGrpCtb.TabStop = False
        Me.txGrpCtb.Text = " "
        '
        'cmdPLst_004
        '
        Me.cmdPLst_004.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_004.DisabledPicture = CType(resources.GetObject("cmdPLst_004.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_004.Location = New System.Drawing.Point(373, 303)
        Me.cmdPLst_004.Name = "cmdPLst_004"
        Me.cmdPLst_004.Picture = CType(resources.GetObject("cmdPLst_004.Picture"), System.Drawing.Image)
        Me.cmdPLst_004.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_004.TabIndex = 67
        Me.cmdPLst_004.Text = "..."
        Me.cmdPLst_004.UseVisualStyleBackColor = False
        '
        'cmdPLst_003
        '
        Me.cmdPLst_003.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_003.DisabledPicture = CType(resources.GetObject("cmdPLst_003.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_003.Location = New System.Drawing.Point(568, 303)
        Me.cmdPLst_003.Name = "cmdPLst_003"
        Me.cmdPLst_003.Picture = CType(resources.GetObject("cmdPLst_003.Picture"), System.Drawing.Image)
        Me.cmdPLst_003.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_003.TabIndex = 66
        Me.cmdPLst_003.Text = "..."
        Me.cmdPLst_003.UseVisualStyleBackColor = False
        '
        'txDenomGrupo
        '
        Me.txDenomGrupo.Enabled = False
        Me.txDenomGrupo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDenomGrupo.Location = New System.Drawing.Point(12, 304)
        Me.txDenomGrupo.MaxLength = 17
        Me.txDenomGrupo.Name = "txDenomGrupo"
        Me.txDenomGrupo.Size = New System.Drawing.Size(160, 20)
        Me.txDenomGrupo.TabIndex = 64
        Me.txDenomGrupo.TabStop = False
        Me.txDenomGrupo.Text = " "
        '
        'cmdPLst_002
        '
        Me.cmdPLst_002.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_002.DisabledPicture = CType(resources.GetObject("cmdPLst_002.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_002.Location = New System.Drawing.Point(175, 303)
        Me.cmdPLst_002.Name = "cmdPLst_002"
        Me.cmdPLst_002.Picture = CType(resources.GetObject("cmdPLst_002.Picture"), System.Drawing.Image)
        Me.cmdPLst_002.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_002.TabIndex = 63
        Me.cmdPLst_002.Text = "..."
        Me.cmdPLst_002.UseVisualStyleBackColor = False
        '
        'Frame9
        '
        Me.Frame9.BackColor = System.Drawing.SystemColors.Control
        Me.Frame9.Controls.Add(Me.Label12)
        Me.Frame9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame9.Location = New System.Drawing.Point(13, 216)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.Size = New System.Drawing.Size(577, 65)
        Me.Frame9.TabIndex = 54
        Me.Frame9.TabStop = False
        '
        'Label12
        '
        Me.Label12.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label12.BackColor = System.Drawing.SystemColors.Window
        Me.Label12.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(8, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(563, 46)
        Me.Label12.TabIndex = 55
        Me.Label12.Text = resources.GetString("Label12.Text")
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Label21)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(13, 32)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(577, 113)
        Me.Frame3.TabIndex = 52
        Me.Frame3.TabStop = False
        '
        'Label21
        '
        Me.Label21.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label21.BackColor = System.Drawing.SystemColors.Window
        Me.Label21.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Blue
        Me.Label21.Location = New System.Drawing.Point(8, 12)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(567, 98)
        Me.Label21.TabIndex = 53
        Me.Label21.Text = resources.GetString("Label21.Text")
        '
        'chkInclAux
        '
        Me.chkInclAux.BackColor = System.Drawing.SystemColors.Control
        Me.chkInclAux.Checked = True
        Me.chkInclAux.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInclAux.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInclAux.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInclAux.Location = New System.Drawing.Point(13, 12)
        Me.chkInclAux.Name = "chkInclAux"
        Me.chkInclAux.Size = New System.Drawing.Size(308, 17)
        Me.chkInclAux.TabIndex = 43
        Me.chkInclAux.Text = "Inclui Rubricas Auxiliares Incidentes nas Bases"
        Me.ToolTip1.SetToolTip(Me.chkInclAux, "Inclui no arquivo gerado as rubricas auxiliares que fazem parte das bases de cálc" & _
                "ulo para IRRF e INSS como tipo ""A"".")
        Me.chkInclAux.UseVisualStyleBackColor = False
        '
        'frRub650
        '
        Me.frRub650.BackColor = System.Drawing.SystemColors.Control
        Me.frRub650.Controls.Add(Me.cmdPLst_001)
        Me.frRub650.Controls.Add(Me.txDesc)
        Me.frRub650.Controls.Add(Me.cmdPLst_000)
        Me.frRub650.Controls.Add(Me.txProv)
        Me.frRub650.Controls.Add(Me.Label8)
        Me.frRub650.Controls.Add(Me.Label6)
        Me.frRub650.Enabled = False
        Me.frRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frRub650.Location = New System.Drawing.Point(13, 168)
        Me.frRub650.Name = "frRub650"
        Me.frRub650.Size = New System.Drawing.Size(321, 47)
        Me.frRub650.TabIndex = 36
        Me.frRub650.TabStop = False
        Me.frRub650.Text = "Informe as rubricas para a demonstração da rubrica 650"
        '
        'cmdPLst_001
        '
        Me.cmdPLst_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_001.Location = New System.Drawing.Point(284, 19)
        Me.cmdPLst_001.Name = "cmdPLst_001"
        Me.cmdPLst_001.Picture = CType(resources.GetObject("cmdPLst_001.Picture"), System.Drawing.Image)
        Me.cmdPLst_001.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_001.TabIndex = 40
        Me.cmdPLst_001.Text = "..."
        Me.cmdPLst_001.UseVisualStyleBackColor = False
        '
        'txDesc
        '
        Me.txDesc.Enabled = False
        Me.txDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDesc.Location = New System.Drawing.Point(224, 20)
        Me.txDesc.Name = "txDesc"
        Me.txDesc.Size = New System.Drawing.Size(57, 20)
        Me.txDesc.TabIndex = 39
        '
        'cmdPLst_000
        '
        Me.cmdPLst_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_000.Location = New System.Drawing.Point(124, 19)
        Me.cmdPLst_000.Name = "cmdPLst_000"
        Me.cmdPLst_000.Picture = CType(resources.GetObject("cmdPLst_000.Picture"), System.Drawing.Image)
        Me.cmdPLst_000.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_000.TabIndex = 38
        Me.cmdPLst_000.Text = "..."
        Me.cmdPLst_000.UseVisualStyleBackColor = False
        '
        'txProv
        '
        Me.txProv.Enabled = False
        Me.txProv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txProv.Location = New System.Drawing.Point(64, 20)
        Me.txProv.Name = "txProv"
        Me.txProv.Size = New System.Drawing.Size(57, 20)
        Me.txProv.TabIndex = 37
        '
        'Label8
        '
        Me.Label8.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Window
        Me.Label8.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(164, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 13)
        Me.Label8.TabIndex = 42
        Me.Label8.Text = "Desconto"
        '
        'Label6
        '
        Me.Label6.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(12, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "Provento"
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.opRegEmp_000)
        Me.Frame7.Controls.Add(Me.opRegEmp_001)
        Me.Frame7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(344, 152)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Size = New System.Drawing.Size(249, 61)
        Me.Frame7.TabIndex = 33
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "Número de Registro do Empregado"
        '
        'opRegEmp_000
        '
        Me.opRegEmp_000.BackColor = System.Drawing.SystemColors.Control
        Me.opRegEmp_000.Checked = True
        Me.opRegEmp_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opRegEmp_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opRegEmp_000.Location = New System.Drawing.Point(12, 20)
        Me.opRegEmp_000.Name = "opRegEmp_000"
        Me.opRegEmp_000.Size = New System.Drawing.Size(174, 17)
        Me.opRegEmp_000.TabIndex = 35
        Me.opRegEmp_000.TabStop = True
        Me.opRegEmp_000.Text = "Código Interno do Sistema"
        Me.opRegEmp_000.UseVisualStyleBackColor = False
        '
        'opRegEmp_001
        '
        Me.opRegEmp_001.BackColor = System.Drawing.SystemColors.Control
        Me.opRegEmp_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opRegEmp_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opRegEmp_001.Location = New System.Drawing.Point(12, 40)
        Me.opRegEmp_001.Name = "opRegEmp_001"
        Me.opRegEmp_001.Size = New System.Drawing.Size(98, 17)
        Me.opRegEmp_001.TabIndex = 34
        Me.opRegEmp_001.TabStop = True
        Me.opRegEmp_001.Text = "Matrícula"
        Me.opRegEmp_001.UseVisualStyleBackColor = False
        '
        'chkProcRub650
        '
        Me.chkProcRub650.BackColor = System.Drawing.SystemColors.Control
        Me.chkProcRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProcRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkProcRub650.Location = New System.Drawing.Point(13, 150)
        Me.chkProcRub650.Name = "chkProcRub650"
        Me.chkProcRub650.Size = New System.Drawing.Size(140, 16)
        Me.chkProcRub650.TabIndex = 32
        Me.chkProcRub650.Text = "Processa rubrica 650"
        Me.chkProcRub650.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(203, 287)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 71
        Me.Label10.Text = "Plano de Contas"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(402, 287)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(146, 13)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Grupo de Rubricas Contábeis"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(9, 287)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(138, 13)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "Grupo de Rubricas MANAD"
        '
        'SSTab1_TabPage2
        '
        Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage2.Controls.Add(Me.Label16)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label1)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label11)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label14)
        Me.SSTab1_TabPage2.Controls.Add(Me.lbCGC)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label5)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label2)
        Me.SSTab1_TabPage2.Controls.Add(Me.txeCPF)
        Me.SSTab1_TabPage2.Controls.Add(Me.txeCGC)
        Me.SSTab1_TabPage2.Controls.Add(Me.txTelefone)
        Me.SSTab1_TabPage2.Controls.Add(Me.txEmailResp)
        Me.SSTab1_TabPage2.Controls.Add(Me.txNomeResp)
        Me.SSTab1_TabPage2.Controls.Add(Me.txCargo)
        Me.SSTab1_TabPage2.Controls.Add(Me.Frame10)
        Me.SSTab1_TabPage2.Controls.Add(Me.txFax)
        Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
        Me.SSTab1_TabPage2.Size = New System.Drawing.Size(597, 329)
        Me.SSTab1_TabPage2.TabIndex = 2
        Me.SSTab1_TabPage2.Text = "Responsável"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(16, 205)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Telefone"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(14, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Nome da Empresa/Técnico"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(30, 238)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(35, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "E-mail"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(14, 59)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(115, 13)
        Me.Label14.TabIndex = 56
        Me.Label14.Text = "Cargo do Responsável"
        '
        'lbCGC
        '
        Me.lbCGC.AutoSize = True
        Me.lbCGC.BackColor = System.Drawing.SystemColors.Control
        Me.lbCGC.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.lbCGC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCGC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCGC.Location = New System.Drawing.Point(31, 171)
        Me.lbCGC.Name = "lbCGC"
        Me.lbCGC.Size = New System.Drawing.Size(34, 13)
        Me.lbCGC.TabIndex = 60
        Me.lbCGC.Text = "CNPJ"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(278, 171)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "CPF"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(281, 205)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 13)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "Fax"
        '
        'txeCPF
        '
        Me.txeCPF.AllowPromptAsInput = False
        Me.txeCPF.ClipMode = VBLibrary.MSMask.ClipModeConstants.ExcludeLiteral
        Me.txeCPF.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeCPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeCPF.HidePromptOnLeave = True
        Me.txeCPF.Location = New System.Drawing.Point(308, 168)
        Me.txeCPF.Name = "txeCPF"
        Me.txeCPF.ResetOnPrompt = False
        Me.txeCPF.ResetOnSpace = False
        Me.txeCPF.Size = New System.Drawing.Size(161, 20)
        Me.txeCPF.TabIndex = 6
        Me.txeCPF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txeCGC
        '
        Me.txeCGC.AllowPromptAsInput = False
        Me.txeCGC.ClipMode = VBLibrary.MSMask.ClipModeConstants.ExcludeLiteral
        Me.txeCGC.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeCGC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeCGC.HidePromptOnLeave = True
        Me.txeCGC.Location = New System.Drawing.Point(68, 168)
        Me.txeCGC.Name = "txeCGC"
        Me.txeCGC.ResetOnPrompt = False
        Me.txeCGC.ResetOnSpace = False
        Me.txeCGC.Size = New System.Drawing.Size(163, 20)
        Me.txeCGC.TabIndex = 5
        Me.txeCGC.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'txTelefone
        '
        Me.txTelefone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTelefone.Location = New System.Drawing.Point(68, 202)
        Me.txTelefone.MaxLength = 15
        Me.txTelefone.Name = "txTelefone"
        Me.txTelefone.Size = New System.Drawing.Size(105, 20)
        Me.txTelefone.TabIndex = 8
        '
        'txEmailResp
        '
        Me.txEmailResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEmailResp.Location = New System.Drawing.Point(68, 235)
        Me.txEmailResp.MaxLength = 70
        Me.txEmailResp.Name = "txEmailResp"
        Me.txEmailResp.Size = New System.Drawing.Size(473, 20)
        Me.txEmailResp.TabIndex = 11
        '
        'txNomeResp
        '
        Me.txNomeResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNomeResp.Location = New System.Drawing.Point(16, 36)
        Me.txNomeResp.MaxLength = 70
        Me.txNomeResp.Name = "txNomeResp"
        Me.txNomeResp.Size = New System.Drawing.Size(561, 20)
        Me.txNomeResp.TabIndex = 1
        '
        'txCargo
        '
        Me.txCargo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCargo.Location = New System.Drawing.Point(16, 76)
        Me.txCargo.MaxLength = 70
        Me.txCargo.Name = "txCargo"
        Me.txCargo.Size = New System.Drawing.Size(561, 20)
        Me.txCargo.TabIndex = 2
        '
        'Frame10
        '
        Me.Frame10.BackColor = System.Drawing.SystemColors.Control
        Me.Frame10.Controls.Add(Me.txeDtIniServ)
        Me.Frame10.Controls.Add(Me.txeDtFimServ)
        Me.Frame10.Controls.Add(Me.Label22)
        Me.Frame10.Controls.Add(Me.Label15)
        Me.Frame10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame10.Location = New System.Drawing.Point(16, 104)
        Me.Frame10.Name = "Frame10"
        Me.Frame10.Size = New System.Drawing.Size(561, 49)
        Me.Frame10.TabIndex = 57
        Me.Frame10.TabStop = False
        Me.Frame10.Text = "Período da Prestação do Serviço de Informática (Fornecimento do sistema de geraçã" & _
            "o dos arquivos digitais)"
        '
        'txeDtIniServ
        '
        Me.txeDtIniServ.AllowPromptAsInput = False
        Me.txeDtIniServ.ClipMode = VBLibrary.MSMask.ClipModeConstants.ExcludeLiteral
        Me.txeDtIniServ.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDtIniServ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDtIniServ.HidePromptOnLeave = True
        Me.txeDtIniServ.Location = New System.Drawing.Point(108, 20)
        Me.txeDtIniServ.Name = "txeDtIniServ"
        Me.txeDtIniServ.ResetOnPrompt = False
        Me.txeDtIniServ.ResetOnSpace = False
        Me.txeDtIniServ.Size = New System.Drawing.Size(82, 20)
        Me.txeDtIniServ.TabIndex = 3
        Me.txeDtIniServ.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txeDtFimServ
        '
        Me.txeDtFimServ.AllowPromptAsInput = False
        Me.txeDtFimServ.ClipMode = VBLibrary.MSMask.ClipModeConstants.ExcludeLiteral
        Me.txeDtFimServ.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDtFimServ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDtFimServ.HidePromptOnLeave = True
        Me.txeDtFimServ.Location = New System.Drawing.Point(360, 20)
        Me.txeDtFimServ.Name = "txeDtFimServ"
        Me.txeDtFimServ.ResetOnPrompt = False
        Me.txeDtFimServ.ResetOnSpace = False
        Me.txeDtFimServ.Size = New System.Drawing.Size(82, 20)
        Me.txeDtFimServ.TabIndex = 4
        Me.txeDtFimServ.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'Label22
        '
        Me.Label22.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.SystemColors.Window
        Me.Label22.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label22.Location = New System.Drawing.Point(271, 23)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(86, 13)
        Me.Label22.TabIndex = 59
        Me.Label22.Text = "Data de Término"
        '
        'Label15
        '
        Me.Label15.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Window
        Me.Label15.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label15.Location = New System.Drawing.Point(30, 23)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(75, 13)
        Me.Label15.TabIndex = 58
        Me.Label15.Text = "Data de Início"
        '
        'txFax
        '
        Me.txFax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFax.Location = New System.Drawing.Point(308, 202)
        Me.txFax.MaxLength = 15
        Me.txFax.Name = "txFax"
        Me.txFax.Size = New System.Drawing.Size(105, 20)
        Me.txFax.TabIndex = 9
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
        'cmdGeraArquivo
        '
        Me.cmdGeraArquivo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGeraArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGeraArquivo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGeraArquivo.Location = New System.Drawing.Point(406, 454)
        Me.cmdGeraArquivo.Name = "cmdGeraArquivo"
        Me.cmdGeraArquivo.Size = New System.Drawing.Size(205, 22)
        Me.cmdGeraArquivo.TabIndex = 44
        Me.cmdGeraArquivo.Text = "&Geração do Arquivo"
        Me.cmdGeraArquivo.UseVisualStyleBackColor = False
        '
        'PL1
        '
        Me.PL1.BackColor = System.Drawing.SystemColors.Control
        Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PL1.InvisibleAtRuntime = True
        Me.PL1.KeyPreview = True
        Me.PL1.Location = New System.Drawing.Point(144, 456)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 73
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 49)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(622, 39)
        Me.CRTBAR1.TabIndex = 75
        '
        'fManadArqMg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.FixedSingle
        Me.ClientSize = New System.Drawing.Size(622, 486)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.cmdGeraArquivo)
        Me.Controls.Add(Me.PL1)
        Me.HelpContextID = 680000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(16, 65)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "fManadArqMg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MANAD"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.SSTab1_TabPage0.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame6.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.frEnqFol.ResumeLayout(False)
        Me.SSTab1_TabPage1.ResumeLayout(False)
        Me.SSTab1_TabPage1.PerformLayout()
        Me.Frame9.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.frRub650.ResumeLayout(False)
        Me.frRub650.PerformLayout()
        Me.Frame7.ResumeLayout(False)
        Me.SSTab1_TabPage2.ResumeLayout(False)
        Me.SSTab1_TabPage2.PerformLayout()
        Me.Frame10.ResumeLayout(False)
        Me.Frame10.PerformLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
