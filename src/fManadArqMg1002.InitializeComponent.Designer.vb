Partial Class fManadArqMg1002
    Inherits VBLibrary.VB6Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fManadArqMg1002))
        Me.PL1 = New CRPLst80.PL
        Me.CMDialog1_old = New VBLibrary.VB6CommonDialog
        Me.Picture1 = New VBLibrary.VB6PictureBox
        Me.lblTitulo = New VBLibrary.VB6Label
        Me.Label96 = New VBLibrary.VB6Label
        Me.SSTab1 = New VBLibrary.VB6SSTab
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.Frame13 = New VBLibrary.VB6Frame
        Me.opCodFolManad_002 = New VBLibrary.VB6OptionButton
        Me.opCodFolManad_001 = New VBLibrary.VB6OptionButton
        Me.opCodFolManad_000 = New VBLibrary.VB6OptionButton
        Me.Frame11 = New VBLibrary.VB6Frame
        Me.lstTpPes = New VBLibrary.VB6ListBox
        Me.Frame8 = New VBLibrary.VB6Frame
        Me.opFinArq_000 = New VBLibrary.VB6OptionButton
        Me.opFinArq_001 = New VBLibrary.VB6OptionButton
        Me.opFinArq_002 = New VBLibrary.VB6OptionButton
        Me.Frame6 = New VBLibrary.VB6Frame
        Me.opTpEmpresa_001 = New VBLibrary.VB6OptionButton
        Me.opTpEmpresa_000 = New VBLibrary.VB6OptionButton
        Me.Frame1 = New VBLibrary.VB6Frame
        Me.txeDataInicio = New VBLibrary.VB6MaskEdBox
        Me.txeDataFinal = New VBLibrary.VB6MaskEdBox
        Me.Label4 = New VBLibrary.VB6Label
        Me.Label3 = New VBLibrary.VB6Label
        Me.Frame4 = New VBLibrary.VB6Frame
        Me.opCrIdent_001 = New VBLibrary.VB6OptionButton
        Me.opCrIdent_000 = New VBLibrary.VB6OptionButton
        Me.Frame2 = New VBLibrary.VB6Frame
        Me.cmdPLst_005 = New VBLibrary.VB6CommandButton
        Me.txCodGRPS = New VBLibrary.VB6TextBox
        Me.opAbrang_002 = New VBLibrary.VB6OptionButton
        Me.cbFilial = New VBLibrary.VB6ComboBox
        Me.opAbrang_001 = New VBLibrary.VB6OptionButton
        Me.opAbrang_000 = New VBLibrary.VB6OptionButton
        Me.Frame5 = New VBLibrary.VB6Frame
        Me.txFolha = New VBLibrary.VB6TextBox
        Me.txCodManad = New VBLibrary.VB6TextBox
        Me.cmdDesmTodos = New VBLibrary.VB6CommandButton
        Me.cmdSelTodos = New VBLibrary.VB6CommandButton
        Me.lstTpFol = New VBLibrary.VB6ListBox
        Me.Label17 = New VBLibrary.VB6Label
        Me.frEnqFol = New VBLibrary.VB6Frame
        Me.chkPagtoPosterior = New VBLibrary.VB6CheckBox
        Me.chkPagtoAnterior = New VBLibrary.VB6CheckBox
        Me.opEnqFol_001 = New VBLibrary.VB6OptionButton
        Me.opEnqFol_000 = New VBLibrary.VB6OptionButton
        Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.Label7 = New VBLibrary.VB6Label
        Me.Label9 = New VBLibrary.VB6Label
        Me.Label10 = New VBLibrary.VB6Label
        Me.chkProcRub650 = New VBLibrary.VB6CheckBox
        Me.Frame7 = New VBLibrary.VB6Frame
        Me.opRegEmp_000 = New VBLibrary.VB6OptionButton
        Me.opRegEmp_001 = New VBLibrary.VB6OptionButton
        Me.frRub650 = New VBLibrary.VB6Frame
        Me.cmdPLst_001 = New VBLibrary.VB6CommandButton
        Me.txDesc = New VBLibrary.VB6TextBox
        Me.cmdPLst_000 = New VBLibrary.VB6CommandButton
        Me.txProv = New VBLibrary.VB6TextBox
        Me.Label8 = New VBLibrary.VB6Label
        Me.Label6 = New VBLibrary.VB6Label
        Me.chkInclAux = New VBLibrary.VB6CheckBox
        Me.Frame3 = New VBLibrary.VB6Frame
        Me.Label21 = New VBLibrary.VB6Label
        Me.Frame9 = New VBLibrary.VB6Frame
        Me.Label12 = New VBLibrary.VB6Label
        Me.cmdPLst_002 = New VBLibrary.VB6CommandButton
        Me.txDenomGrupo = New VBLibrary.VB6TextBox
        Me.cmdPLst_003 = New VBLibrary.VB6CommandButton
        Me.cmdPLst_004 = New VBLibrary.VB6CommandButton
        Me.txGrpCtb = New VBLibrary.VB6TextBox
        Me.txTpPlano = New VBLibrary.VB6TextBox
        Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage
        Me.txNroResp = New VBLibrary.VB6TextBox
        Me.cmdInicResp = New VBLibrary.VB6CommandButton
        Me.cmdInclResp = New VBLibrary.VB6CommandButton
        Me.cmdProximo = New VBLibrary.VB6CommandButton
        Me.cmdAnterior = New VBLibrary.VB6CommandButton
        Me.txFax = New VBLibrary.VB6TextBox
        Me.Frame10 = New VBLibrary.VB6Frame
        Me.txeDtFimServ = New VBLibrary.VB6MaskEdBox
        Me.txeDtIniServ = New VBLibrary.VB6MaskEdBox
        Me.Label22 = New VBLibrary.VB6Label
        Me.Label15 = New VBLibrary.VB6Label
        Me.txCargo = New VBLibrary.VB6TextBox
        Me.txNomeResp = New VBLibrary.VB6TextBox
        Me.txEmailResp = New VBLibrary.VB6TextBox
        Me.txTelefone = New VBLibrary.VB6TextBox
        Me.txeCGC = New VBLibrary.VB6MaskEdBox
        Me.txeCPF = New VBLibrary.VB6MaskEdBox
        Me.Label13 = New VBLibrary.VB6Label
        Me.Label2 = New VBLibrary.VB6Label
        Me.Label5 = New VBLibrary.VB6Label
        Me.lbCGC = New VBLibrary.VB6Label
        Me.Label14 = New VBLibrary.VB6Label
        Me.Label11 = New VBLibrary.VB6Label
        Me.Label1 = New VBLibrary.VB6Label
        Me.Label16 = New VBLibrary.VB6Label
        Me.SSTab1_TabPage3 = New System.Windows.Forms.TabPage
        Me.fraOpt = New VBLibrary.VB6Frame
        Me.optConta_001 = New VBLibrary.VB6OptionButton
        Me.optConta_000 = New VBLibrary.VB6OptionButton
        Me.Frame14 = New VBLibrary.VB6Frame
        Me.chkAlternativa = New VBLibrary.VB6CheckBox
        Me.chkRubricaTpPessoa = New VBLibrary.VB6CheckBox
        Me.chkCtaCtblK300 = New VBLibrary.VB6CheckBox
        Me.chkSelTipoPessoa = New VBLibrary.VB6CheckBox
        Me.chkRubricaCodReceb = New VBLibrary.VB6CheckBox
        Me.chkRubricaMDO = New VBLibrary.VB6CheckBox
        Me.chkLotacTomador = New VBLibrary.VB6CheckBox
        Me.Frame12 = New VBLibrary.VB6Frame
        Me.Label27 = New VBLibrary.VB6Label
        Me.Label26 = New VBLibrary.VB6Label
        Me.Label25 = New VBLibrary.VB6Label
        Me.Label24 = New VBLibrary.VB6Label
        Me.Label23 = New VBLibrary.VB6Label
        Me.Label20 = New VBLibrary.VB6Label
        Me.Label18 = New VBLibrary.VB6Label
        Me.Label19 = New VBLibrary.VB6Label
        Me.cmdGeraArquivo = New VBLibrary.VB6CommandButton
        Me.CRTBAR1 = New CRToolBar80.CRTBAR
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        Me.Frame13.SuspendLayout()
        Me.Frame11.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.frEnqFol.SuspendLayout()
        Me.SSTab1_TabPage1.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.frRub650.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame9.SuspendLayout()
        Me.SSTab1_TabPage2.SuspendLayout()
        Me.Frame10.SuspendLayout()
        Me.SSTab1_TabPage3.SuspendLayout()
        Me.fraOpt.SuspendLayout()
        Me.Frame14.SuspendLayout()
        Me.Frame12.SuspendLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PL1
        '
        Me.PL1.BackColor = System.Drawing.SystemColors.Control
        Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PL1.InvisibleAtRuntime = True
        Me.PL1.KeyPreview = True
        Me.PL1.Location = New System.Drawing.Point(60, 532)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 0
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
        'Picture1
        '
        Me.Picture1.AutoSize = True
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.VB6FixedSingle
        Me.Picture1.Controls.Add(Me.lblTitulo)
        Me.Picture1.Controls.Add(Me.Label96)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(622, 49)
        Me.Picture1.TabIndex = 103
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitulo.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitulo.Location = New System.Drawing.Point(8, 4)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(334, 13)
        Me.lblTitulo.TabIndex = 104
        Me.lblTitulo.Text = "Geração Arquivo Digital - MANAD (V.1.0.0.2  -  V.1.0.0.3)"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.BackColor = System.Drawing.SystemColors.Control
        Me.Label96.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label96.Location = New System.Drawing.Point(28, 24)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(241, 13)
        Me.Label96.TabIndex = 105
        Me.Label96.Text = "Geração MANAD versão (V.1.0.0.22  -  V.1.0.0.3)"
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage3)
        Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 20)
        Me.SSTab1.Location = New System.Drawing.Point(8, 97)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(605, 429)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = 0
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 0
        Me.SSTab1.TabMaxWidth = 0.0!
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame13)
        Me.SSTab1_TabPage0.Controls.Add(Me.Frame11)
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
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(597, 401)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "Informações Gerais"
        '
        'Frame13
        '
        Me.Frame13.BackColor = System.Drawing.SystemColors.Control
        Me.Frame13.Controls.Add(Me.opCodFolManad_002)
        Me.Frame13.Controls.Add(Me.opCodFolManad_001)
        Me.Frame13.Controls.Add(Me.opCodFolManad_000)
        Me.Frame13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame13.Location = New System.Drawing.Point(16, 361)
        Me.Frame13.Name = "Frame13"
        Me.Frame13.Size = New System.Drawing.Size(577, 39)
        Me.Frame13.TabIndex = 92
        Me.Frame13.TabStop = False
        Me.Frame13.Text = "Geração dos Códigos de Folha MANAD"
        '
        'opCodFolManad_002
        '
        Me.opCodFolManad_002.BackColor = System.Drawing.SystemColors.Control
        Me.opCodFolManad_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCodFolManad_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCodFolManad_002.Location = New System.Drawing.Point(304, 15)
        Me.opCodFolManad_002.Name = "opCodFolManad_002"
        Me.opCodFolManad_002.Size = New System.Drawing.Size(270, 17)
        Me.opCodFolManad_002.TabIndex = 108
        Me.opCodFolManad_002.TabStop = True
        Me.opCodFolManad_002.Text = "A partir do Cadastro de Folhas e Procedimentos"
        Me.opCodFolManad_002.UseVisualStyleBackColor = False
        '
        'opCodFolManad_001
        '
        Me.opCodFolManad_001.BackColor = System.Drawing.SystemColors.Control
        Me.opCodFolManad_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCodFolManad_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCodFolManad_001.Location = New System.Drawing.Point(108, 15)
        Me.opCodFolManad_001.Name = "opCodFolManad_001"
        Me.opCodFolManad_001.Size = New System.Drawing.Size(187, 17)
        Me.opCodFolManad_001.TabIndex = 94
        Me.opCodFolManad_001.TabStop = True
        Me.opCodFolManad_001.Text = "Manual (Especificação ao lado)"
        Me.opCodFolManad_001.UseVisualStyleBackColor = False
        '
        'opCodFolManad_000
        '
        Me.opCodFolManad_000.BackColor = System.Drawing.SystemColors.Control
        Me.opCodFolManad_000.Checked = True
        Me.opCodFolManad_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCodFolManad_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCodFolManad_000.Location = New System.Drawing.Point(10, 15)
        Me.opCodFolManad_000.Name = "opCodFolManad_000"
        Me.opCodFolManad_000.Size = New System.Drawing.Size(89, 17)
        Me.opCodFolManad_000.TabIndex = 93
        Me.opCodFolManad_000.TabStop = True
        Me.opCodFolManad_000.Text = "Automatico"
        Me.opCodFolManad_000.UseVisualStyleBackColor = False
        '
        'Frame11
        '
        Me.Frame11.BackColor = System.Drawing.SystemColors.Control
        Me.Frame11.Controls.Add(Me.lstTpPes)
        Me.Frame11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame11.Location = New System.Drawing.Point(332, 220)
        Me.Frame11.Name = "Frame11"
        Me.Frame11.Size = New System.Drawing.Size(261, 137)
        Me.Frame11.TabIndex = 78
        Me.Frame11.TabStop = False
        Me.Frame11.Text = "Seleção de Tipos de Pessoa"
        '
        'lstTpPes
        '
        Me.lstTpPes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTpPes.Location = New System.Drawing.Point(12, 16)
        Me.lstTpPes.Name = "lstTpPes"
        Me.lstTpPes.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstTpPes.Size = New System.Drawing.Size(237, 108)
        Me.lstTpPes.Sorted = True
        Me.lstTpPes.TabIndex = 79
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me.opFinArq_000)
        Me.Frame8.Controls.Add(Me.opFinArq_001)
        Me.Frame8.Controls.Add(Me.opFinArq_002)
        Me.Frame8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame8.Location = New System.Drawing.Point(16, 276)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Size = New System.Drawing.Size(309, 81)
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
        Me.opFinArq_000.Location = New System.Drawing.Point(11, 17)
        Me.opFinArq_000.Name = "opFinArq_000"
        Me.opFinArq_000.Size = New System.Drawing.Size(294, 17)
        Me.opFinArq_000.TabIndex = 51
        Me.opFinArq_000.TabStop = True
        Me.opFinArq_000.Text = "Solicitação de Auditor Fiscal da SRP através de MPF"
        Me.ToolTip1.SetToolTip(Me.opFinArq_000, "Solicitação de Auditor Fiscal da Secretaria da Receita Previdenciária através de " & _
                "MPF")
        Me.opFinArq_000.UseVisualStyleBackColor = False
        '
        'opFinArq_001
        '
        Me.opFinArq_001.BackColor = System.Drawing.SystemColors.Control
        Me.opFinArq_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opFinArq_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opFinArq_001.Location = New System.Drawing.Point(11, 37)
        Me.opFinArq_001.Name = "opFinArq_001"
        Me.opFinArq_001.Size = New System.Drawing.Size(283, 17)
        Me.opFinArq_001.TabIndex = 50
        Me.opFinArq_001.TabStop = True
        Me.opFinArq_001.Text = "Entrega na Secretaria da Receita Previdenciária"
        Me.ToolTip1.SetToolTip(Me.opFinArq_001, "Entrega na Secretaria da Receita Previdenciária - Movimento anual de órgão públic" & _
                "o, conforme intimação")
        Me.opFinArq_001.UseVisualStyleBackColor = False
        '
        'opFinArq_002
        '
        Me.opFinArq_002.BackColor = System.Drawing.SystemColors.Control
        Me.opFinArq_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opFinArq_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opFinArq_002.Location = New System.Drawing.Point(11, 57)
        Me.opFinArq_002.Name = "opFinArq_002"
        Me.opFinArq_002.Size = New System.Drawing.Size(141, 17)
        Me.opFinArq_002.TabIndex = 49
        Me.opFinArq_002.TabStop = True
        Me.opFinArq_002.Text = "Dados Internos UF"
        Me.ToolTip1.SetToolTip(Me.opFinArq_002, "Dados Internos UF")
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
        Me.Frame6.Size = New System.Drawing.Size(309, 41)
        Me.Frame6.TabIndex = 45
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Tipo de Empresa"
        '
        'opTpEmpresa_001
        '
        Me.opTpEmpresa_001.BackColor = System.Drawing.SystemColors.Control
        Me.opTpEmpresa_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpEmpresa_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpEmpresa_001.Location = New System.Drawing.Point(172, 20)
        Me.opTpEmpresa_001.Name = "opTpEmpresa_001"
        Me.opTpEmpresa_001.Size = New System.Drawing.Size(114, 16)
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
        Me.opTpEmpresa_000.Location = New System.Drawing.Point(20, 20)
        Me.opTpEmpresa_000.Name = "opTpEmpresa_000"
        Me.opTpEmpresa_000.Size = New System.Drawing.Size(114, 16)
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
        Me.Frame1.Size = New System.Drawing.Size(309, 45)
        Me.Frame1.TabIndex = 27
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Período de geração do arquivo"
        '
        'txeDataInicio
        '
        Me.txeDataInicio.AllowPromptAsInput = False
        Me.txeDataInicio.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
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
        Me.txeDataFinal.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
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
        Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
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
        Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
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
        Me.Frame4.Size = New System.Drawing.Size(309, 41)
        Me.Frame4.TabIndex = 24
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Critério de identificação do Período"
        '
        'opCrIdent_001
        '
        Me.opCrIdent_001.BackColor = System.Drawing.SystemColors.Control
        Me.opCrIdent_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCrIdent_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCrIdent_001.Location = New System.Drawing.Point(173, 17)
        Me.opCrIdent_001.Name = "opCrIdent_001"
        Me.opCrIdent_001.Size = New System.Drawing.Size(59, 16)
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
        Me.opCrIdent_000.Location = New System.Drawing.Point(20, 16)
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
        Me.Frame2.Controls.Add(Me.cmdPLst_005)
        Me.Frame2.Controls.Add(Me.txCodGRPS)
        Me.Frame2.Controls.Add(Me.opAbrang_002)
        Me.Frame2.Controls.Add(Me.cbFilial)
        Me.Frame2.Controls.Add(Me.opAbrang_001)
        Me.Frame2.Controls.Add(Me.opAbrang_000)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(16, 224)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(309, 45)
        Me.Frame2.TabIndex = 20
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Abrangência"
        '
        'cmdPLst_005
        '
        Me.cmdPLst_005.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_005.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_005.Location = New System.Drawing.Point(280, 19)
        Me.cmdPLst_005.Name = "cmdPLst_005"
        Me.cmdPLst_005.Picture = CType(resources.GetObject("cmdPLst_005.Picture"), System.Drawing.Image)
        Me.cmdPLst_005.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_005.TabIndex = 114
        Me.cmdPLst_005.Text = "..."
        Me.cmdPLst_005.UseVisualStyleBackColor = False
        '
        'txCodGRPS
        '
        Me.txCodGRPS.Enabled = False
        Me.txCodGRPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCodGRPS.Location = New System.Drawing.Point(240, 20)
        Me.txCodGRPS.MaxLength = 4
        Me.txCodGRPS.Name = "txCodGRPS"
        Me.txCodGRPS.Size = New System.Drawing.Size(37, 20)
        Me.txCodGRPS.TabIndex = 113
        Me.txCodGRPS.TabStop = False
        Me.txCodGRPS.Text = " "
        '
        'opAbrang_002
        '
        Me.opAbrang_002.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_002.Location = New System.Drawing.Point(192, 21)
        Me.opAbrang_002.Name = "opAbrang_002"
        Me.opAbrang_002.Size = New System.Drawing.Size(48, 17)
        Me.opAbrang_002.TabIndex = 112
        Me.opAbrang_002.TabStop = True
        Me.opAbrang_002.Text = "GPS"
        Me.opAbrang_002.UseVisualStyleBackColor = False
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(125, 17)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(61, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cbFilial.TabIndex = 23
        '
        'opAbrang_001
        '
        Me.opAbrang_001.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_001.Location = New System.Drawing.Point(77, 20)
        Me.opAbrang_001.Name = "opAbrang_001"
        Me.opAbrang_001.Size = New System.Drawing.Size(46, 16)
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
        Me.opAbrang_000.Location = New System.Drawing.Point(7, 20)
        Me.opAbrang_000.Name = "opAbrang_000"
        Me.opAbrang_000.Size = New System.Drawing.Size(68, 16)
        Me.opAbrang_000.TabIndex = 21
        Me.opAbrang_000.TabStop = True
        Me.opAbrang_000.Text = "Empresa"
        Me.opAbrang_000.UseVisualStyleBackColor = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.txFolha)
        Me.Frame5.Controls.Add(Me.txCodManad)
        Me.Frame5.Controls.Add(Me.cmdDesmTodos)
        Me.Frame5.Controls.Add(Me.cmdSelTodos)
        Me.Frame5.Controls.Add(Me.lstTpFol)
        Me.Frame5.Controls.Add(Me.Label17)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(332, 16)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(261, 197)
        Me.Frame5.TabIndex = 16
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Seleção de Tipos de Folha de Pagamento"
        '
        'txFolha
        '
        Me.txFolha.Enabled = False
        Me.txFolha.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFolha.Location = New System.Drawing.Point(8, 169)
        Me.txFolha.Name = "txFolha"
        Me.txFolha.Size = New System.Drawing.Size(209, 20)
        Me.txFolha.TabIndex = 83
        '
        'txCodManad
        '
        Me.txCodManad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCodManad.Location = New System.Drawing.Point(224, 169)
        Me.txCodManad.MaxLength = 2
        Me.txCodManad.Name = "txCodManad"
        Me.txCodManad.Size = New System.Drawing.Size(29, 20)
        Me.txCodManad.TabIndex = 82
        '
        'cmdDesmTodos
        '
        Me.cmdDesmTodos.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDesmTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDesmTodos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDesmTodos.Location = New System.Drawing.Point(141, 127)
        Me.cmdDesmTodos.Name = "cmdDesmTodos"
        Me.cmdDesmTodos.Size = New System.Drawing.Size(109, 23)
        Me.cmdDesmTodos.TabIndex = 19
        Me.cmdDesmTodos.Text = "&Desmarca Todos"
        Me.cmdDesmTodos.UseVisualStyleBackColor = False
        '
        'cmdSelTodos
        '
        Me.cmdSelTodos.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelTodos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelTodos.Location = New System.Drawing.Point(27, 127)
        Me.cmdSelTodos.Name = "cmdSelTodos"
        Me.cmdSelTodos.Size = New System.Drawing.Size(109, 23)
        Me.cmdSelTodos.TabIndex = 18
        Me.cmdSelTodos.Text = "&Seleciona Todos"
        Me.cmdSelTodos.UseVisualStyleBackColor = False
        '
        'lstTpFol
        '
        Me.lstTpFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTpFol.Location = New System.Drawing.Point(12, 16)
        Me.lstTpFol.Name = "lstTpFol"
        Me.lstTpFol.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstTpFol.Size = New System.Drawing.Size(237, 108)
        Me.lstTpFol.Sorted = True
        Me.lstTpFol.TabIndex = 17
        '
        'Label17
        '
        Me.Label17.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Window
        Me.Label17.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label17.Location = New System.Drawing.Point(6, 152)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(229, 13)
        Me.Label17.TabIndex = 84
        Me.Label17.Text = "Informe o código MANAD da folha selecionada"
        '
        'frEnqFol
        '
        Me.frEnqFol.BackColor = System.Drawing.SystemColors.Control
        Me.frEnqFol.Controls.Add(Me.chkPagtoPosterior)
        Me.frEnqFol.Controls.Add(Me.chkPagtoAnterior)
        Me.frEnqFol.Controls.Add(Me.opEnqFol_001)
        Me.frEnqFol.Controls.Add(Me.opEnqFol_000)
        Me.frEnqFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frEnqFol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frEnqFol.Location = New System.Drawing.Point(16, 152)
        Me.frEnqFol.Name = "frEnqFol"
        Me.frEnqFol.Size = New System.Drawing.Size(309, 69)
        Me.frEnqFol.TabIndex = 13
        Me.frEnqFol.TabStop = False
        Me.frEnqFol.Text = "Critério de enquadramento da folhas selecionadas"
        '
        'chkPagtoPosterior
        '
        Me.chkPagtoPosterior.BackColor = System.Drawing.SystemColors.Control
        Me.chkPagtoPosterior.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPagtoPosterior.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPagtoPosterior.Location = New System.Drawing.Point(168, 44)
        Me.chkPagtoPosterior.Name = "chkPagtoPosterior"
        Me.chkPagtoPosterior.Size = New System.Drawing.Size(122, 17)
        Me.chkPagtoPosterior.TabIndex = 81
        Me.chkPagtoPosterior.Text = "Pagtos. Posteriores"
        Me.ToolTip1.SetToolTip(Me.chkPagtoPosterior, "Deve ser marcado caso tenham havido pagamentos da competência final em mês poster" & _
                "ior. Ex.: rescisão.")
        Me.chkPagtoPosterior.UseVisualStyleBackColor = False
        '
        'chkPagtoAnterior
        '
        Me.chkPagtoAnterior.BackColor = System.Drawing.SystemColors.Control
        Me.chkPagtoAnterior.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPagtoAnterior.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPagtoAnterior.Location = New System.Drawing.Point(40, 44)
        Me.chkPagtoAnterior.Name = "chkPagtoAnterior"
        Me.chkPagtoAnterior.Size = New System.Drawing.Size(115, 17)
        Me.chkPagtoAnterior.TabIndex = 80
        Me.chkPagtoAnterior.Text = "Pagtos. anteriores"
        Me.ToolTip1.SetToolTip(Me.chkPagtoAnterior, "Deve ser marcado caso tenham havido pagamentos da competência inicial em mês ante" & _
                "rior. Ex.: férias.")
        Me.chkPagtoAnterior.UseVisualStyleBackColor = False
        '
        'opEnqFol_001
        '
        Me.opEnqFol_001.BackColor = System.Drawing.SystemColors.Control
        Me.opEnqFol_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opEnqFol_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opEnqFol_001.Location = New System.Drawing.Point(152, 24)
        Me.opEnqFol_001.Name = "opEnqFol_001"
        Me.opEnqFol_001.Size = New System.Drawing.Size(134, 17)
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
        Me.opEnqFol_000.Location = New System.Drawing.Point(20, 24)
        Me.opEnqFol_000.Name = "opEnqFol_000"
        Me.opEnqFol_000.Size = New System.Drawing.Size(114, 17)
        Me.opEnqFol_000.TabIndex = 14
        Me.opEnqFol_000.TabStop = True
        Me.opEnqFol_000.Text = "Data de Vigência"
        Me.ToolTip1.SetToolTip(Me.opEnqFol_000, "As folhas são enquadradas no intervalo acima a partir da data de vigência.")
        Me.opEnqFol_000.UseVisualStyleBackColor = False
        '
        'SSTab1_TabPage1
        '
        Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage1.Controls.Add(Me.Label7)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label9)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label10)
        Me.SSTab1_TabPage1.Controls.Add(Me.chkProcRub650)
        Me.SSTab1_TabPage1.Controls.Add(Me.Frame7)
        Me.SSTab1_TabPage1.Controls.Add(Me.frRub650)
        Me.SSTab1_TabPage1.Controls.Add(Me.chkInclAux)
        Me.SSTab1_TabPage1.Controls.Add(Me.Frame3)
        Me.SSTab1_TabPage1.Controls.Add(Me.Frame9)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdPLst_002)
        Me.SSTab1_TabPage1.Controls.Add(Me.txDenomGrupo)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdPLst_003)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdPLst_004)
        Me.SSTab1_TabPage1.Controls.Add(Me.txGrpCtb)
        Me.SSTab1_TabPage1.Controls.Add(Me.txTpPlano)
        Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
        Me.SSTab1_TabPage1.Size = New System.Drawing.Size(597, 401)
        Me.SSTab1_TabPage1.TabIndex = 1
        Me.SSTab1_TabPage1.Text = "Informações Complementares"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(13, 335)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(138, 13)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "Grupo de Rubricas MANAD"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(405, 335)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(146, 13)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Grupo de Rubricas Contábeis"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(205, 335)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 71
        Me.Label10.Text = "Plano de Contas"
        '
        'chkProcRub650
        '
        Me.chkProcRub650.BackColor = System.Drawing.SystemColors.Control
        Me.chkProcRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProcRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkProcRub650.Location = New System.Drawing.Point(16, 184)
        Me.chkProcRub650.Name = "chkProcRub650"
        Me.chkProcRub650.Size = New System.Drawing.Size(144, 17)
        Me.chkProcRub650.TabIndex = 32
        Me.chkProcRub650.Text = "Processa rubrica 650"
        Me.chkProcRub650.UseVisualStyleBackColor = False
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.opRegEmp_000)
        Me.Frame7.Controls.Add(Me.opRegEmp_001)
        Me.Frame7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(344, 192)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Size = New System.Drawing.Size(249, 64)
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
        Me.opRegEmp_000.Size = New System.Drawing.Size(157, 17)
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
        Me.opRegEmp_001.Size = New System.Drawing.Size(81, 17)
        Me.opRegEmp_001.TabIndex = 34
        Me.opRegEmp_001.TabStop = True
        Me.opRegEmp_001.Text = "Matrícula"
        Me.opRegEmp_001.UseVisualStyleBackColor = False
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
        Me.frRub650.Location = New System.Drawing.Point(16, 208)
        Me.frRub650.Name = "frRub650"
        Me.frRub650.Size = New System.Drawing.Size(321, 48)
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
        Me.Label8.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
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
        Me.Label6.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(12, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "Provento"
        '
        'chkInclAux
        '
        Me.chkInclAux.BackColor = System.Drawing.SystemColors.Control
        Me.chkInclAux.Checked = True
        Me.chkInclAux.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInclAux.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInclAux.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInclAux.Location = New System.Drawing.Point(16, 36)
        Me.chkInclAux.Name = "chkInclAux"
        Me.chkInclAux.Size = New System.Drawing.Size(277, 17)
        Me.chkInclAux.TabIndex = 43
        Me.chkInclAux.Text = "Inclui Rubricas Auxiliares Incidentes nas Bases"
        Me.ToolTip1.SetToolTip(Me.chkInclAux, "Inclui no arquivo gerado as rubricas auxiliares que fazem parte das bases de cálc" & _
                "ulo para IRRF e INSS como tipo ""A"".")
        Me.chkInclAux.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Label21)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(16, 56)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(577, 113)
        Me.Frame3.TabIndex = 52
        Me.Frame3.TabStop = False
        '
        'Label21
        '
        Me.Label21.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label21.BackColor = System.Drawing.SystemColors.Window
        Me.Label21.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Blue
        Me.Label21.Location = New System.Drawing.Point(8, 12)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(563, 98)
        Me.Label21.TabIndex = 53
        Me.Label21.Text = resources.GetString("Label21.Text")
        '
        'Frame9
        '
        Me.Frame9.BackColor = System.Drawing.SystemColors.Control
        Me.Frame9.Controls.Add(Me.Label12)
        Me.Frame9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame9.Location = New System.Drawing.Point(16, 260)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.Size = New System.Drawing.Size(577, 65)
        Me.Frame9.TabIndex = 54
        Me.Frame9.TabStop = False
        '
        'Label12
        '
        Me.Label12.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label12.BackColor = System.Drawing.SystemColors.Window
        Me.Label12.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(8, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(563, 46)
        Me.Label12.TabIndex = 55
        Me.Label12.Text = resources.GetString("Label12.Text")
        '
        'cmdPLst_002
        '
        Me.cmdPLst_002.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_002.DisabledPicture = CType(resources.GetObject("cmdPLst_002.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_002.Location = New System.Drawing.Point(176, 351)
        Me.cmdPLst_002.Name = "cmdPLst_002"
        Me.cmdPLst_002.Picture = CType(resources.GetObject("cmdPLst_002.Picture"), System.Drawing.Image)
        Me.cmdPLst_002.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_002.TabIndex = 63
        Me.cmdPLst_002.Text = "..."
        Me.cmdPLst_002.UseVisualStyleBackColor = False
        '
        'txDenomGrupo
        '
        Me.txDenomGrupo.Enabled = False
        Me.txDenomGrupo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDenomGrupo.Location = New System.Drawing.Point(16, 352)
        Me.txDenomGrupo.MaxLength = 17
        Me.txDenomGrupo.Name = "txDenomGrupo"
        Me.txDenomGrupo.Size = New System.Drawing.Size(156, 20)
        Me.txDenomGrupo.TabIndex = 64
        Me.txDenomGrupo.TabStop = False
        Me.txDenomGrupo.Text = " "
        '
        'cmdPLst_003
        '
        Me.cmdPLst_003.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_003.DisabledPicture = CType(resources.GetObject("cmdPLst_003.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_003.Location = New System.Drawing.Point(572, 351)
        Me.cmdPLst_003.Name = "cmdPLst_003"
        Me.cmdPLst_003.Picture = CType(resources.GetObject("cmdPLst_003.Picture"), System.Drawing.Image)
        Me.cmdPLst_003.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_003.TabIndex = 66
        Me.cmdPLst_003.Text = "..."
        Me.cmdPLst_003.UseVisualStyleBackColor = False
        '
        'cmdPLst_004
        '
        Me.cmdPLst_004.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_004.DisabledPicture = CType(resources.GetObject("cmdPLst_004.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_004.Location = New System.Drawing.Point(376, 351)
        Me.cmdPLst_004.Name = "cmdPLst_004"
        Me.cmdPLst_004.Picture = CType(resources.GetObject("cmdPLst_004.Picture"), System.Drawing.Image)
        Me.cmdPLst_004.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_004.TabIndex = 67
        Me.cmdPLst_004.Text = "..."
        Me.cmdPLst_004.UseVisualStyleBackColor = False
        '
        'txGrpCtb
        '
        Me.txGrpCtb.Enabled = False
        Me.txGrpCtb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txGrpCtb.Location = New System.Drawing.Point(408, 352)
        Me.txGrpCtb.MaxLength = 17
        Me.txGrpCtb.Name = "txGrpCtb"
        Me.txGrpCtb.Size = New System.Drawing.Size(160, 20)
        Me.txGrpCtb.TabIndex = 68
        Me.txGrpCtb.TabStop = False
        Me.txGrpCtb.Text = " "
        '
        'txTpPlano
        '
        Me.txTpPlano.Enabled = False
        Me.txTpPlano.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTpPlano.Location = New System.Drawing.Point(208, 352)
        Me.txTpPlano.Name = "txTpPlano"
        Me.txTpPlano.Size = New System.Drawing.Size(164, 20)
        Me.txTpPlano.TabIndex = 69
        Me.txTpPlano.TabStop = False
        Me.txTpPlano.Text = " "
        '
        'SSTab1_TabPage2
        '
        Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage2.Controls.Add(Me.txNroResp)
        Me.SSTab1_TabPage2.Controls.Add(Me.cmdInicResp)
        Me.SSTab1_TabPage2.Controls.Add(Me.cmdInclResp)
        Me.SSTab1_TabPage2.Controls.Add(Me.cmdProximo)
        Me.SSTab1_TabPage2.Controls.Add(Me.cmdAnterior)
        Me.SSTab1_TabPage2.Controls.Add(Me.txFax)
        Me.SSTab1_TabPage2.Controls.Add(Me.Frame10)
        Me.SSTab1_TabPage2.Controls.Add(Me.txCargo)
        Me.SSTab1_TabPage2.Controls.Add(Me.txNomeResp)
        Me.SSTab1_TabPage2.Controls.Add(Me.txEmailResp)
        Me.SSTab1_TabPage2.Controls.Add(Me.txTelefone)
        Me.SSTab1_TabPage2.Controls.Add(Me.txeCGC)
        Me.SSTab1_TabPage2.Controls.Add(Me.txeCPF)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label13)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label2)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label5)
        Me.SSTab1_TabPage2.Controls.Add(Me.lbCGC)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label14)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label11)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label1)
        Me.SSTab1_TabPage2.Controls.Add(Me.Label16)
        Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
        Me.SSTab1_TabPage2.Size = New System.Drawing.Size(597, 401)
        Me.SSTab1_TabPage2.TabIndex = 2
        Me.SSTab1_TabPage2.Text = "Responsável"
        '
        'txNroResp
        '
        Me.txNroResp.Enabled = False
        Me.txNroResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNroResp.Location = New System.Drawing.Point(544, 20)
        Me.txNroResp.Name = "txNroResp"
        Me.txNroResp.Size = New System.Drawing.Size(33, 20)
        Me.txNroResp.TabIndex = 77
        '
        'cmdInicResp
        '
        Me.cmdInicResp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInicResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInicResp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInicResp.Location = New System.Drawing.Point(20, 368)
        Me.cmdInicResp.Name = "cmdInicResp"
        Me.cmdInicResp.Size = New System.Drawing.Size(117, 22)
        Me.cmdInicResp.TabIndex = 75
        Me.cmdInicResp.Text = "Limpa Responsáveis"
        Me.cmdInicResp.UseVisualStyleBackColor = False
        '
        'cmdInclResp
        '
        Me.cmdInclResp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInclResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInclResp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInclResp.Location = New System.Drawing.Point(160, 368)
        Me.cmdInclResp.Name = "cmdInclResp"
        Me.cmdInclResp.Size = New System.Drawing.Size(153, 22)
        Me.cmdInclResp.TabIndex = 74
        Me.cmdInclResp.Text = "Inclui Próximo Responsável"
        Me.cmdInclResp.UseVisualStyleBackColor = False
        '
        'cmdProximo
        '
        Me.cmdProximo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdProximo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProximo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdProximo.Location = New System.Drawing.Point(460, 368)
        Me.cmdProximo.Name = "cmdProximo"
        Me.cmdProximo.Size = New System.Drawing.Size(117, 22)
        Me.cmdProximo.TabIndex = 73
        Me.cmdProximo.Text = "Próximo"
        Me.cmdProximo.UseVisualStyleBackColor = False
        '
        'cmdAnterior
        '
        Me.cmdAnterior.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAnterior.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnterior.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAnterior.Location = New System.Drawing.Point(338, 368)
        Me.cmdAnterior.Name = "cmdAnterior"
        Me.cmdAnterior.Size = New System.Drawing.Size(117, 22)
        Me.cmdAnterior.TabIndex = 72
        Me.cmdAnterior.Text = "Anterior"
        Me.cmdAnterior.UseVisualStyleBackColor = False
        '
        'txFax
        '
        Me.txFax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFax.Location = New System.Drawing.Point(292, 268)
        Me.txFax.MaxLength = 15
        Me.txFax.Name = "txFax"
        Me.txFax.Size = New System.Drawing.Size(161, 20)
        Me.txFax.TabIndex = 9
        '
        'Frame10
        '
        Me.Frame10.BackColor = System.Drawing.SystemColors.Control
        Me.Frame10.Controls.Add(Me.txeDtFimServ)
        Me.Frame10.Controls.Add(Me.txeDtIniServ)
        Me.Frame10.Controls.Add(Me.Label22)
        Me.Frame10.Controls.Add(Me.Label15)
        Me.Frame10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame10.Location = New System.Drawing.Point(16, 136)
        Me.Frame10.Name = "Frame10"
        Me.Frame10.Size = New System.Drawing.Size(561, 49)
        Me.Frame10.TabIndex = 57
        Me.Frame10.TabStop = False
        Me.Frame10.Text = "Período da Prestação do Serviço de Informática (Fornecimento do sistema de geraçã" & _
            "o dos arquivos digitais)"
        '
        'txeDtFimServ
        '
        Me.txeDtFimServ.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDtFimServ.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDtFimServ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDtFimServ.HidePromptOnLeave = True
        Me.txeDtFimServ.Location = New System.Drawing.Point(363, 20)
        Me.txeDtFimServ.Mask = "##/##/####"
        Me.txeDtFimServ.Name = "txeDtFimServ"
        Me.txeDtFimServ.ResetOnPrompt = False
        Me.txeDtFimServ.ResetOnSpace = False
        Me.txeDtFimServ.Size = New System.Drawing.Size(77, 20)
        Me.txeDtFimServ.TabIndex = 96
        Me.txeDtFimServ.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'txeDtIniServ
        '
        Me.txeDtIniServ.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDtIniServ.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDtIniServ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDtIniServ.HidePromptOnLeave = True
        Me.txeDtIniServ.Location = New System.Drawing.Point(113, 20)
        Me.txeDtIniServ.Mask = "##/##/####"
        Me.txeDtIniServ.Name = "txeDtIniServ"
        Me.txeDtIniServ.ResetOnPrompt = False
        Me.txeDtIniServ.ResetOnSpace = False
        Me.txeDtIniServ.Size = New System.Drawing.Size(77, 20)
        Me.txeDtIniServ.TabIndex = 95
        Me.txeDtIniServ.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'Label22
        '
        Me.Label22.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.SystemColors.Window
        Me.Label22.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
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
        Me.Label15.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label15.Location = New System.Drawing.Point(30, 23)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(75, 13)
        Me.Label15.TabIndex = 58
        Me.Label15.Text = "Data de Início"
        '
        'txCargo
        '
        Me.txCargo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCargo.Location = New System.Drawing.Point(16, 100)
        Me.txCargo.MaxLength = 70
        Me.txCargo.Name = "txCargo"
        Me.txCargo.Size = New System.Drawing.Size(561, 20)
        Me.txCargo.TabIndex = 2
        '
        'txNomeResp
        '
        Me.txNomeResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNomeResp.Location = New System.Drawing.Point(16, 60)
        Me.txNomeResp.MaxLength = 70
        Me.txNomeResp.Name = "txNomeResp"
        Me.txNomeResp.Size = New System.Drawing.Size(561, 20)
        Me.txNomeResp.TabIndex = 1
        '
        'txEmailResp
        '
        Me.txEmailResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEmailResp.Location = New System.Drawing.Point(20, 314)
        Me.txEmailResp.MaxLength = 70
        Me.txEmailResp.Name = "txEmailResp"
        Me.txEmailResp.Size = New System.Drawing.Size(557, 20)
        Me.txEmailResp.TabIndex = 11
        '
        'txTelefone
        '
        Me.txTelefone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTelefone.Location = New System.Drawing.Point(20, 264)
        Me.txTelefone.MaxLength = 15
        Me.txTelefone.Name = "txTelefone"
        Me.txTelefone.Size = New System.Drawing.Size(186, 20)
        Me.txTelefone.TabIndex = 8
        '
        'txeCGC
        '
        Me.txeCGC.AllowPromptAsInput = False
        Me.txeCGC.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeCGC.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeCGC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeCGC.HidePromptOnLeave = True
        Me.txeCGC.Location = New System.Drawing.Point(20, 216)
        Me.txeCGC.Name = "txeCGC"
        Me.txeCGC.ResetOnPrompt = False
        Me.txeCGC.ResetOnSpace = False
        Me.txeCGC.Size = New System.Drawing.Size(186, 20)
        Me.txeCGC.TabIndex = 5
        Me.txeCGC.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'txeCPF
        '
        Me.txeCPF.AllowPromptAsInput = False
        Me.txeCPF.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeCPF.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeCPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeCPF.HidePromptOnLeave = True
        Me.txeCPF.Location = New System.Drawing.Point(292, 216)
        Me.txeCPF.Name = "txeCPF"
        Me.txeCPF.ResetOnPrompt = False
        Me.txeCPF.ResetOnSpace = False
        Me.txeCPF.Size = New System.Drawing.Size(161, 20)
        Me.txeCPF.TabIndex = 6
        Me.txeCPF.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(471, 23)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(71, 13)
        Me.Label13.TabIndex = 76
        Me.Label13.Text = "Responsável:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(289, 252)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 13)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "Fax"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(289, 200)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "CPF"
        '
        'lbCGC
        '
        Me.lbCGC.AutoSize = True
        Me.lbCGC.BackColor = System.Drawing.SystemColors.Control
        Me.lbCGC.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.lbCGC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCGC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCGC.Location = New System.Drawing.Point(17, 200)
        Me.lbCGC.Name = "lbCGC"
        Me.lbCGC.Size = New System.Drawing.Size(34, 13)
        Me.lbCGC.TabIndex = 60
        Me.lbCGC.Text = "CNPJ"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(13, 83)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(115, 13)
        Me.Label14.TabIndex = 56
        Me.Label14.Text = "Cargo do Responsável"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(17, 298)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(35, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "E-mail"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(13, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Nome da Empresa/Técnico"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(17, 248)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Telefone"
        '
        'SSTab1_TabPage3
        '
        Me.SSTab1_TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage3.Controls.Add(Me.fraOpt)
        Me.SSTab1_TabPage3.Controls.Add(Me.Frame14)
        Me.SSTab1_TabPage3.Controls.Add(Me.Frame12)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label19)
        Me.SSTab1_TabPage3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage3.Location = New System.Drawing.Point(4, 24)
        Me.SSTab1_TabPage3.Name = "SSTab1_TabPage3"
        Me.SSTab1_TabPage3.Size = New System.Drawing.Size(597, 401)
        Me.SSTab1_TabPage3.TabIndex = 3
        Me.SSTab1_TabPage3.Text = "Códigos de Folha Manad"
        '
        'fraOpt
        '
        Me.fraOpt.BackColor = System.Drawing.SystemColors.Control
        Me.fraOpt.Controls.Add(Me.optConta_001)
        Me.fraOpt.Controls.Add(Me.optConta_000)
        Me.fraOpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOpt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOpt.Location = New System.Drawing.Point(16, 204)
        Me.fraOpt.Name = "fraOpt"
        Me.fraOpt.Size = New System.Drawing.Size(577, 41)
        Me.fraOpt.TabIndex = 109
        Me.fraOpt.TabStop = False
        Me.fraOpt.Text = "Código Contábil a ser utilizado para a geração do MANAD"
        '
        'optConta_001
        '
        Me.optConta_001.BackColor = System.Drawing.SystemColors.Control
        Me.optConta_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optConta_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optConta_001.Location = New System.Drawing.Point(272, 16)
        Me.optConta_001.Name = "optConta_001"
        Me.optConta_001.Size = New System.Drawing.Size(173, 17)
        Me.optConta_001.TabIndex = 111
        Me.optConta_001.TabStop = True
        Me.optConta_001.Text = "Conta Especial MANAD"
        Me.optConta_001.UseVisualStyleBackColor = False
        '
        'optConta_000
        '
        Me.optConta_000.BackColor = System.Drawing.SystemColors.Control
        Me.optConta_000.Checked = True
        Me.optConta_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optConta_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optConta_000.Location = New System.Drawing.Point(16, 16)
        Me.optConta_000.Name = "optConta_000"
        Me.optConta_000.Size = New System.Drawing.Size(181, 17)
        Me.optConta_000.TabIndex = 110
        Me.optConta_000.TabStop = True
        Me.optConta_000.Text = "Conta Exportada (Padrão)"
        Me.optConta_000.UseVisualStyleBackColor = False
        '
        'Frame14
        '
        Me.Frame14.BackColor = System.Drawing.SystemColors.Control
        Me.Frame14.Controls.Add(Me.chkAlternativa)
        Me.Frame14.Controls.Add(Me.chkRubricaTpPessoa)
        Me.Frame14.Controls.Add(Me.chkCtaCtblK300)
        Me.Frame14.Controls.Add(Me.chkSelTipoPessoa)
        Me.Frame14.Controls.Add(Me.chkRubricaCodReceb)
        Me.Frame14.Controls.Add(Me.chkRubricaMDO)
        Me.Frame14.Controls.Add(Me.chkLotacTomador)
        Me.Frame14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame14.Location = New System.Drawing.Point(16, 249)
        Me.Frame14.Name = "Frame14"
        Me.Frame14.Size = New System.Drawing.Size(577, 129)
        Me.Frame14.TabIndex = 97
        Me.Frame14.TabStop = False
        Me.Frame14.Text = "Assinalamentos Especiais"
        '
        'chkAlternativa
        '
        Me.chkAlternativa.BackColor = System.Drawing.SystemColors.Control
        Me.chkAlternativa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlternativa.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlternativa.Location = New System.Drawing.Point(8, 128)
        Me.chkAlternativa.Name = "chkAlternativa"
        Me.chkAlternativa.Size = New System.Drawing.Size(426, 17)
        Me.chkAlternativa.TabIndex = 108
        Me.chkAlternativa.Text = "Conecta com o centro de custo alternativo"
        Me.ToolTip1.SetToolTip(Me.chkAlternativa, "Esta opção cria um campo adicional no registro K300 com a conta contábil na qual " & _
                "a rubrica de cada colaborador é contabilizada.")
        Me.chkAlternativa.UseVisualStyleBackColor = False
        '
        'chkRubricaTpPessoa
        '
        Me.chkRubricaTpPessoa.BackColor = System.Drawing.SystemColors.Control
        Me.chkRubricaTpPessoa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRubricaTpPessoa.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRubricaTpPessoa.Location = New System.Drawing.Point(8, 74)
        Me.chkRubricaTpPessoa.Name = "chkRubricaTpPessoa"
        Me.chkRubricaTpPessoa.Size = New System.Drawing.Size(454, 17)
        Me.chkRubricaTpPessoa.TabIndex = 107
        Me.chkRubricaTpPessoa.Text = "Concatena Código da Rubrica com o Código do Tipo de Pessoa"
        Me.ToolTip1.SetToolTip(Me.chkRubricaTpPessoa, "O código de rubrica será concatenado com o código de mão de obra.")
        Me.chkRubricaTpPessoa.UseVisualStyleBackColor = False
        '
        'chkCtaCtblK300
        '
        Me.chkCtaCtblK300.BackColor = System.Drawing.SystemColors.Control
        Me.chkCtaCtblK300.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCtaCtblK300.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCtaCtblK300.Location = New System.Drawing.Point(8, 110)
        Me.chkCtaCtblK300.Name = "chkCtaCtblK300"
        Me.chkCtaCtblK300.Size = New System.Drawing.Size(426, 17)
        Me.chkCtaCtblK300.TabIndex = 102
        Me.chkCtaCtblK300.Text = "Cria campo adicional no registro K300 com a conta contábil"
        Me.ToolTip1.SetToolTip(Me.chkCtaCtblK300, "Esta opção cria um campo adicional no registro K300 com a conta contábil na qual " & _
                "a rubrica de cada colaborador é contabilizada.")
        Me.chkCtaCtblK300.UseVisualStyleBackColor = False
        '
        'chkSelTipoPessoa
        '
        Me.chkSelTipoPessoa.BackColor = System.Drawing.SystemColors.Control
        Me.chkSelTipoPessoa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelTipoPessoa.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSelTipoPessoa.Location = New System.Drawing.Point(8, 92)
        Me.chkSelTipoPessoa.Name = "chkSelTipoPessoa"
        Me.chkSelTipoPessoa.Size = New System.Drawing.Size(546, 17)
        Me.chkSelTipoPessoa.TabIndex = 101
        Me.chkSelTipoPessoa.Text = "Seleção dos Tipos de Pessoa Selecionados Conforme Histórico da Ficha Financeira"
        Me.ToolTip1.SetToolTip(Me.chkSelTipoPessoa, "Informe se esta seleção será sobre o tipo de pessoa histórico (ficha financeira) o" & _
                "u se será sobre o tipo de pessoa atual do colaborador.")
        Me.chkSelTipoPessoa.UseVisualStyleBackColor = False
        '
        'chkRubricaCodReceb
        '
        Me.chkRubricaCodReceb.BackColor = System.Drawing.SystemColors.Control
        Me.chkRubricaCodReceb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRubricaCodReceb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRubricaCodReceb.Location = New System.Drawing.Point(8, 56)
        Me.chkRubricaCodReceb.Name = "chkRubricaCodReceb"
        Me.chkRubricaCodReceb.Size = New System.Drawing.Size(434, 17)
        Me.chkRubricaCodReceb.TabIndex = 100
        Me.chkRubricaCodReceb.Text = "Concatena Código da Rubrica com o Código de Recebimento"
        Me.ToolTip1.SetToolTip(Me.chkRubricaCodReceb, "O código de rubrica será concatenado com o código de mão de obra.")
        Me.chkRubricaCodReceb.UseVisualStyleBackColor = False
        '
        'chkRubricaMDO
        '
        Me.chkRubricaMDO.BackColor = System.Drawing.SystemColors.Control
        Me.chkRubricaMDO.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRubricaMDO.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRubricaMDO.Location = New System.Drawing.Point(8, 38)
        Me.chkRubricaMDO.Name = "chkRubricaMDO"
        Me.chkRubricaMDO.Size = New System.Drawing.Size(406, 17)
        Me.chkRubricaMDO.TabIndex = 99
        Me.chkRubricaMDO.Text = "Concatena Código da Rubrica com o Código de MDO"
        Me.ToolTip1.SetToolTip(Me.chkRubricaMDO, "O código de rubrica será concatenado com o código de mão de obra.")
        Me.chkRubricaMDO.UseVisualStyleBackColor = False
        '
        'chkLotacTomador
        '
        Me.chkLotacTomador.BackColor = System.Drawing.SystemColors.Control
        Me.chkLotacTomador.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLotacTomador.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLotacTomador.Location = New System.Drawing.Point(8, 20)
        Me.chkLotacTomador.Name = "chkLotacTomador"
        Me.chkLotacTomador.Size = New System.Drawing.Size(410, 17)
        Me.chkLotacTomador.TabIndex = 98
        Me.chkLotacTomador.Text = "Concatena Código Lotação com CNPJ/CEI Tomador"
        Me.ToolTip1.SetToolTip(Me.chkLotacTomador, "O código de lotação gerado nos registros K100, K200, K250 e K250 será composto co" & _
                "m o CNPJ/CEI do Tomador de Serviço.")
        Me.chkLotacTomador.UseVisualStyleBackColor = False
        '
        'Frame12
        '
        Me.Frame12.BackColor = System.Drawing.SystemColors.Control
        Me.Frame12.Controls.Add(Me.Label27)
        Me.Frame12.Controls.Add(Me.Label26)
        Me.Frame12.Controls.Add(Me.Label25)
        Me.Frame12.Controls.Add(Me.Label24)
        Me.Frame12.Controls.Add(Me.Label23)
        Me.Frame12.Controls.Add(Me.Label20)
        Me.Frame12.Controls.Add(Me.Label18)
        Me.Frame12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame12.Location = New System.Drawing.Point(16, 40)
        Me.Frame12.Name = "Frame12"
        Me.Frame12.Size = New System.Drawing.Size(577, 158)
        Me.Frame12.TabIndex = 85
        Me.Frame12.TabStop = False
        '
        'Label27
        '
        Me.Label27.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.SystemColors.Window
        Me.Label27.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.Blue
        Me.Label27.Location = New System.Drawing.Point(8, 136)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(288, 13)
        Me.Label27.TabIndex = 96
        Me.Label27.Text = "7 - Folha Rescisão Complementar (Não precisa ser definido)"
        '
        'Label26
        '
        Me.Label26.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.SystemColors.Window
        Me.Label26.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Blue
        Me.Label26.Location = New System.Drawing.Point(8, 116)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(95, 13)
        Me.Label26.TabIndex = 95
        Me.Label26.Text = "6 - Folha Rescisão"
        '
        'Label25
        '
        Me.Label25.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.SystemColors.Window
        Me.Label25.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Blue
        Me.Label25.Location = New System.Drawing.Point(8, 96)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(310, 13)
        Me.Label25.TabIndex = 91
        Me.Label25.Text = "5 - Folha Complementar ao 13º Salário (Não precisa ser definido)"
        '
        'Label24
        '
        Me.Label24.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.SystemColors.Window
        Me.Label24.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Blue
        Me.Label24.Location = New System.Drawing.Point(8, 76)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(286, 13)
        Me.Label24.TabIndex = 90
        Me.Label24.Text = "4 - Folha Complementar à Normal (Não precisa ser definido)"
        '
        'Label23
        '
        Me.Label23.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.SystemColors.Window
        Me.Label23.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.Blue
        Me.Label23.Location = New System.Drawing.Point(8, 56)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(94, 13)
        Me.Label23.TabIndex = 89
        Me.Label23.Text = "3 - Folha de Férias"
        '
        'Label20
        '
        Me.Label20.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.SystemColors.Window
        Me.Label20.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Blue
        Me.Label20.Location = New System.Drawing.Point(8, 36)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(120, 13)
        Me.Label20.TabIndex = 88
        Me.Label20.Text = "2 - Folha de  13º Salário"
        '
        'Label18
        '
        Me.Label18.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.SystemColors.Window
        Me.Label18.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Blue
        Me.Label18.Location = New System.Drawing.Point(8, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(84, 13)
        Me.Label18.TabIndex = 87
        Me.Label18.Text = "1 - Folha Normal"
        '
        'Label19
        '
        Me.Label19.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.Label19.BackColor = System.Drawing.SystemColors.Window
        Me.Label19.BackStyle = VBLibrary.VB6BackStyleConstants.VB6Transparent
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Blue
        Me.Label19.Location = New System.Drawing.Point(16, 12)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(577, 30)
        Me.Label19.TabIndex = 86
        Me.Label19.Text = "Quando o usuário definir os códigos de folha Manad vinculados à cada folha, deverá" & _
            " prever alguns códigos pré-definidos, os demais são livres:"
        '
        'cmdGeraArquivo
        '
        Me.cmdGeraArquivo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGeraArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGeraArquivo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGeraArquivo.Location = New System.Drawing.Point(406, 532)
        Me.cmdGeraArquivo.Name = "cmdGeraArquivo"
        Me.cmdGeraArquivo.Size = New System.Drawing.Size(205, 22)
        Me.cmdGeraArquivo.TabIndex = 44
        Me.cmdGeraArquivo.Text = "&Geração do Arquivo"
        Me.cmdGeraArquivo.UseVisualStyleBackColor = False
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
        Me.CRTBAR1.TabIndex = 106
        '
        'fManadArqMg1002
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(622, 561)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.PL1)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.cmdGeraArquivo)
        Me.HelpContextID = 680000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(16, 65)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "fManadArqMg1002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MANAD"
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.SSTab1_TabPage0.ResumeLayout(False)
        Me.Frame13.ResumeLayout(False)
        Me.Frame11.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame6.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.frEnqFol.ResumeLayout(False)
        Me.SSTab1_TabPage1.ResumeLayout(False)
        Me.SSTab1_TabPage1.PerformLayout()
        Me.Frame7.ResumeLayout(False)
        Me.frRub650.ResumeLayout(False)
        Me.frRub650.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame9.ResumeLayout(False)
        Me.SSTab1_TabPage2.ResumeLayout(False)
        Me.SSTab1_TabPage2.PerformLayout()
        Me.Frame10.ResumeLayout(False)
        Me.Frame10.PerformLayout()
        Me.SSTab1_TabPage3.ResumeLayout(False)
        Me.fraOpt.ResumeLayout(False)
        Me.Frame14.ResumeLayout(False)
        Me.Frame12.ResumeLayout(False)
        Me.Frame12.PerformLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
