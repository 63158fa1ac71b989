Partial Class f77Rais2015
	Inherits VBLibrary.VB6Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
    	Dim resources As System.ComponentModel.ComponentResourceManager
	    resources = New System.ComponentModel.ComponentResourceManager(GetType(f77Rais2015))
		Me.Picture1 = New VBLibrary.VB6PictureBox
		Me.lblTitulo = New VBLibrary.VB6Label
		Me.Label96 = New VBLibrary.VB6Label
		Me.PL1 = New CRPLst80.PL
		Me.cmdRelEsp = New VBLibrary.VB6CommandButton
		Me.CMDialog1_old = New VBLibrary.VB6CommonDialog
		Me.cmdGeraRAIS = New VBLibrary.VB6CommandButton
		Me.SSTab1 = New VBLibrary.VB6SSTab
		Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.Frame12 = New VBLibrary.VB6Frame
		Me.txDenomGrupo = New VBLibrary.VB6TextBox
		Me.cmdPLst_004 = New VBLibrary.VB6CommandButton
		Me.opGrupo_001 = New VBLibrary.VB6OptionButton
		Me.opGrupo_000 = New VBLibrary.VB6OptionButton
		Me.Frame9 = New VBLibrary.VB6Frame
		Me.opTpProc_001 = New VBLibrary.VB6OptionButton
		Me.opTpProc_000 = New VBLibrary.VB6OptionButton
		Me.chkGlobal = New VBLibrary.VB6CheckBox
		Me.Frame7 = New VBLibrary.VB6Frame
		Me.txVal = New VBLibrary.VB6TextBox
		Me.Label22 = New VBLibrary.VB6Label
		Me.Label21 = New VBLibrary.VB6Label
		Me.Frame6 = New VBLibrary.VB6Frame
		Me.opPartPAT_001 = New VBLibrary.VB6OptionButton
		Me.opPartPAT_000 = New VBLibrary.VB6OptionButton
		Me.Label23 = New VBLibrary.VB6Label
		Me.Frame4 = New VBLibrary.VB6Frame
		Me.txCreaRetif = New VBLibrary.VB6TextBox
		Me.opRaisRetif_000 = New VBLibrary.VB6OptionButton
		Me.opRaisRetif_001 = New VBLibrary.VB6OptionButton
		Me.txeDtRetif = New VBLibrary.VB6MaskEdBox
		Me.Label25 = New VBLibrary.VB6Label
		Me.Label4 = New VBLibrary.VB6Label
		Me.Frame5 = New VBLibrary.VB6Frame
		Me.opSitEst_000 = New VBLibrary.VB6OptionButton
		Me.opSitEst_001 = New VBLibrary.VB6OptionButton
		Me.chkProcUnif = New VBLibrary.VB6CheckBox
		Me.txeAnoRef = New VBLibrary.VB6MaskEdBox
		Me.Label3 = New VBLibrary.VB6Label
		Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage
		Me.Frame10 = New VBLibrary.VB6Frame
		Me.opSindical_001 = New VBLibrary.VB6OptionButton
		Me.opSindical_000 = New VBLibrary.VB6OptionButton
		Me.Frame8 = New VBLibrary.VB6Frame
		Me.opAgrupColab_001 = New VBLibrary.VB6OptionButton
		Me.opAgrupColab_000 = New VBLibrary.VB6OptionButton
		Me.cmdPLst_000 = New VBLibrary.VB6CommandButton
		Me.txRacaCor = New VBLibrary.VB6TextBox
		Me.Frame3 = New VBLibrary.VB6Frame
		Me.opMgDest_000 = New VBLibrary.VB6OptionButton
		Me.opMgDest_001 = New VBLibrary.VB6OptionButton
		Me.opMgDest_002 = New VBLibrary.VB6OptionButton
		Me.Frame1 = New VBLibrary.VB6Frame
		Me.lstTpPes = New VBLibrary.VB6ListBox
		Me.txeDtGeracao = New VBLibrary.VB6MaskEdBox
		Me.Label24 = New VBLibrary.VB6Label
		Me.Label8 = New VBLibrary.VB6Label
		Me.Label12 = New VBLibrary.VB6Label
		Me.lblRacaCor = New VBLibrary.VB6Label
		Me.Label6 = New VBLibrary.VB6Label
		Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage
		Me.txTelefone = New VBLibrary.VB6TextBox
		Me.txEndEstado = New VBLibrary.VB6TextBox
		Me.txEndCidade = New VBLibrary.VB6TextBox
		Me.txEndBairro = New VBLibrary.VB6TextBox
		Me.txEndComplem = New VBLibrary.VB6TextBox
		Me.txEndNumero = New VBLibrary.VB6TextBox
		Me.txEndRua = New VBLibrary.VB6TextBox
		Me.cmdPLst_001 = New VBLibrary.VB6CommandButton
		Me.frTpPess = New VBLibrary.VB6Frame
		Me.opTpPess_002 = New VBLibrary.VB6OptionButton
		Me.opTpPess_000 = New VBLibrary.VB6OptionButton
		Me.opTpPess_001 = New VBLibrary.VB6OptionButton
		Me.txEmailResp = New VBLibrary.VB6TextBox
		Me.txNomeResp = New VBLibrary.VB6TextBox
		Me.txeCodMunIBGE = New VBLibrary.VB6MaskEdBox
		Me.txeEndCep = New VBLibrary.VB6MaskEdBox
		Me.frCNPJ = New VBLibrary.VB6Frame
		Me.txeCGC = New VBLibrary.VB6MaskEdBox
		Me.lbCGC = New VBLibrary.VB6Label
		Me.frCei = New VBLibrary.VB6Frame
		Me.txeCEI = New VBLibrary.VB6MaskEdBox
		Me.Label18 = New VBLibrary.VB6Label
		Me.frCPF = New VBLibrary.VB6Frame
		Me.txeCPF = New VBLibrary.VB6MaskEdBox
		Me.Label5 = New VBLibrary.VB6Label
		Me.txeCpfRespEntrega = New VBLibrary.VB6MaskEdBox
		Me.txeDtNascResp = New VBLibrary.VB6MaskEdBox
		Me.Label28 = New VBLibrary.VB6Label
		Me.Label26 = New VBLibrary.VB6Label
		Me.Label20 = New VBLibrary.VB6Label
		Me.Label19 = New VBLibrary.VB6Label
		Me.Label10 = New VBLibrary.VB6Label
		Me.Label17 = New VBLibrary.VB6Label
		Me.Label16 = New VBLibrary.VB6Label
		Me.Label15 = New VBLibrary.VB6Label
		Me.Label14 = New VBLibrary.VB6Label
		Me.Label13 = New VBLibrary.VB6Label
		Me.Label9 = New VBLibrary.VB6Label
		Me.Label7 = New VBLibrary.VB6Label
		Me.Label2 = New VBLibrary.VB6Label
		Me.Label1 = New VBLibrary.VB6Label
		Me.Label11 = New VBLibrary.VB6Label
		Me.Shape1 = New VBLibrary.VB6Shape
		Me.Shape4 = New VBLibrary.VB6Shape
		Me.CRTBAR1 = New CRToolBar80.CRTBAR
		Me.lblEspelho = New VBLibrary.VB6Label
		Me.ShpEspelho = New VBLibrary.VB6Shape
		Me.Shape3 = New VBLibrary.VB6Shape
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Picture1.SuspendLayout()
		CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SSTab1.SuspendLayout()
		Me.SSTab1_TabPage0.SuspendLayout()
		Me.Frame12.SuspendLayout()
		Me.Frame9.SuspendLayout()
		Me.Frame7.SuspendLayout()
		Me.Frame6.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame5.SuspendLayout()
		Me.SSTab1_TabPage1.SuspendLayout()
		Me.Frame10.SuspendLayout()
		Me.Frame8.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SSTab1_TabPage2.SuspendLayout()
		Me.frTpPess.SuspendLayout()
		Me.frCNPJ.SuspendLayout()
		Me.frCei.SuspendLayout()
		Me.frCPF.SuspendLayout()
		CType(Me.Shape1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Shape4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ShpEspelho, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Shape3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Picture1
		'
		Me.Picture1.AutoSize = True
		Me.Picture1.BackColor = System.Drawing.SystemColors.Window
		Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.vbBSSingle
		Me.Picture1.Controls.Add (Me.lblTitulo)
		Me.Picture1.Controls.Add (Me.Label96)
		Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture1.Location = New System.Drawing.Point(0, 0)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.Size = New System.Drawing.Size(600, 49)
		Me.Picture1.TabIndex = 89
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
		Me.lblTitulo.Size = New System.Drawing.Size(267, 13)
		Me.lblTitulo.TabIndex = 91
		Me.lblTitulo.Text = "Relação Anual de Informações Sociais - RAIS"
		'
		'Label96
		'
		Me.Label96.AutoSize = True
		Me.Label96.BackColor = System.Drawing.SystemColors.Control
		Me.Label96.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label96.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label96.Location = New System.Drawing.Point(28, 24)
		Me.Label96.Name = "Label96"
		Me.Label96.Size = New System.Drawing.Size(440, 13)
		Me.Label96.TabIndex = 90
		Me.Label96.Text = "Rotina de geração da Relação Anual de Informações Sociais (RAIS) para o ano-base " &
    "2015."
		'
		'PL1
		'
		Me.PL1.BackColor = System.Drawing.SystemColors.Control
		Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PL1.InvisibleAtRuntime = True
		Me.PL1.KeyPreview = True
		Me.PL1.Location = New System.Drawing.Point(239, 389)
		Me.PL1.Name = "PL1"
		Me.PL1.Size = New System.Drawing.Size(22, 22)
		Me.PL1.TabIndex = 90
		'
		'cmdRelEsp
		'
		Me.cmdRelEsp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRelEsp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRelEsp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRelEsp.Location = New System.Drawing.Point(362, 384)
		Me.cmdRelEsp.Name = "cmdRelEsp"
		Me.cmdRelEsp.Size = New System.Drawing.Size(109, 22)
		Me.cmdRelEsp.TabIndex = 75
		Me.cmdRelEsp.Text = "E&spelho RAIS"
		Me.cmdRelEsp.UseVisualStyleBackColor = False
		Me.cmdRelEsp.Visible = false
		'
		'CMDialog1_old
		'
		Me.CMDialog1_old.ColorDialog = Nothing
		Me.CMDialog1_old.FontDialog = Nothing
		Me.CMDialog1_old.FontSize = 8!
		Me.CMDialog1_old.Name = "CMDialog1"
		Me.CMDialog1_old.Name6 = "CMDialog1"
		Me.CMDialog1_old.OpenFileDialog = Nothing
		Me.CMDialog1_old.ParentForm = Me
		Me.CMDialog1_old.PrintDialog = Nothing
		Me.CMDialog1_old.SaveFileDialog = Nothing
		'
		'cmdGeraRAIS
		'
		Me.cmdGeraRAIS.BackColor = System.Drawing.SystemColors.Control
		Me.cmdGeraRAIS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdGeraRAIS.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGeraRAIS.Location = New System.Drawing.Point(477, 384)
		Me.cmdGeraRAIS.Name = "cmdGeraRAIS"
		Me.cmdGeraRAIS.Size = New System.Drawing.Size(109, 22)
		Me.cmdGeraRAIS.TabIndex = 1
		Me.cmdGeraRAIS.Text = "&Geração RAIS"
		Me.cmdGeraRAIS.UseVisualStyleBackColor = False
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add (Me.SSTab1_TabPage0)
		Me.SSTab1.Controls.Add (Me.SSTab1_TabPage1)
		Me.SSTab1.Controls.Add (Me.SSTab1_TabPage2)
		Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(62, 20)
		Me.SSTab1.Location = New System.Drawing.Point(12, 95)
		Me.SSTab1.Multiline = True
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.ShowToolTips = True
		Me.SSTab1.Size = New System.Drawing.Size(577, 281)
		Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
		Me.SSTab1.Tab = 0
		Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
		Me.SSTab1.TabIndex = 2
		Me.SSTab1.TabMaxWidth = 0!
		'
		'SSTab1_TabPage0
		'
		Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage0.Controls.Add (Me.Frame12)
		Me.SSTab1_TabPage0.Controls.Add (Me.Frame9)
		Me.SSTab1_TabPage0.Controls.Add (Me.chkGlobal)
		Me.SSTab1_TabPage0.Controls.Add (Me.Frame7)
		Me.SSTab1_TabPage0.Controls.Add (Me.Frame6)
		Me.SSTab1_TabPage0.Controls.Add (Me.Frame4)
		Me.SSTab1_TabPage0.Controls.Add (Me.Frame5)
		Me.SSTab1_TabPage0.Controls.Add (Me.chkProcUnif)
		Me.SSTab1_TabPage0.Controls.Add (Me.txeAnoRef)
		Me.SSTab1_TabPage0.Controls.Add (Me.Label3)
		Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 24)
		Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
		Me.SSTab1_TabPage0.Size = New System.Drawing.Size(569, 253)
		Me.SSTab1_TabPage0.TabIndex = 0
		Me.SSTab1_TabPage0.Text = "Informações Gerais"
		'
		'Frame12
		'
		Me.Frame12.BackColor = System.Drawing.SystemColors.Control
		Me.Frame12.Controls.Add (Me.txDenomGrupo)
		Me.Frame12.Controls.Add (Me.cmdPLst_004)
		Me.Frame12.Controls.Add (Me.opGrupo_001)
		Me.Frame12.Controls.Add (Me.opGrupo_000)
		Me.Frame12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame12.Location = New System.Drawing.Point(324, 172)
		Me.Frame12.Name = "Frame12"
		Me.Frame12.Size = New System.Drawing.Size(241, 77)
		Me.Frame12.TabIndex = 95
		Me.Frame12.TabStop = False
		Me.Frame12.Text = "Grupo de Rubricas Base da RAIS"
		'
		'txDenomGrupo
		'
		Me.txDenomGrupo.Enabled = false
		Me.txDenomGrupo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txDenomGrupo.Location = New System.Drawing.Point(32, 51)
		Me.txDenomGrupo.MaxLength = 50
		Me.txDenomGrupo.Name = "txDenomGrupo"
		Me.txDenomGrupo.Size = New System.Drawing.Size(177, 20)
		Me.txDenomGrupo.TabIndex = 99
		Me.txDenomGrupo.TabStop = false
		Me.txDenomGrupo.Text = " "
		'
		'cmdPLst_004
		'
		Me.cmdPLst_004.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPLst_004.DisabledPicture = CType(resources.GetObject("cmdPLst_004.DisabledPicture"),System.Drawing.Image)
		Me.cmdPLst_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPLst_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPLst_004.Location = New System.Drawing.Point(212, 50)
		Me.cmdPLst_004.Name = "cmdPLst_004"
		Me.cmdPLst_004.Picture = CType(resources.GetObject("cmdPLst_004.Picture"),System.Drawing.Image)
		Me.cmdPLst_004.Size = New System.Drawing.Size(24, 22)
		Me.cmdPLst_004.TabIndex = 98
		Me.cmdPLst_004.Text = "..."
		Me.cmdPLst_004.UseVisualStyleBackColor = False
		'
		'opGrupo_001
		'
		Me.opGrupo_001.BackColor = System.Drawing.SystemColors.Control
		Me.opGrupo_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opGrupo_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opGrupo_001.Location = New System.Drawing.Point(12, 33)
		Me.opGrupo_001.Name = "opGrupo_001"
		Me.opGrupo_001.Size = New System.Drawing.Size(133, 16)
		Me.opGrupo_001.TabIndex = 97
		Me.opGrupo_001.TabStop = True
		Me.opGrupo_001.Text = "Grupo Selecionado"
		Me.opGrupo_001.UseVisualStyleBackColor = False
		'
		'opGrupo_000
		'
		Me.opGrupo_000.BackColor = System.Drawing.SystemColors.Control
		Me.opGrupo_000.Checked = True
		Me.opGrupo_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opGrupo_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opGrupo_000.Location = New System.Drawing.Point(12, 16)
		Me.opGrupo_000.Name = "opGrupo_000"
		Me.opGrupo_000.Size = New System.Drawing.Size(193, 16)
		Me.opGrupo_000.TabIndex = 96
		Me.opGrupo_000.TabStop = True
		Me.opGrupo_000.Text = "Grupo RAIS Padrão (Grupo 8)"
		Me.opGrupo_000.UseVisualStyleBackColor = False
		'
		'Frame9
		'
		Me.Frame9.BackColor = System.Drawing.SystemColors.Control
		Me.Frame9.Controls.Add (Me.opTpProc_001)
		Me.Frame9.Controls.Add (Me.opTpProc_000)
		Me.Frame9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame9.Location = New System.Drawing.Point(188, 8)
		Me.Frame9.Name = "Frame9"
		Me.Frame9.Size = New System.Drawing.Size(101, 69)
		Me.Frame9.TabIndex = 78
		Me.Frame9.TabStop = False
		Me.Frame9.Text = "Processamento"
		'
		'opTpProc_001
		'
		Me.opTpProc_001.BackColor = System.Drawing.SystemColors.Control
		Me.opTpProc_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opTpProc_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opTpProc_001.Location = New System.Drawing.Point(8, 44)
		Me.opTpProc_001.Name = "opTpProc_001"
		Me.opTpProc_001.Size = New System.Drawing.Size(90, 17)
		Me.opTpProc_001.TabIndex = 80
		Me.opTpProc_001.TabStop = True
		Me.opTpProc_001.Text = "Filial Empresa"
		Me.ToolTip1.SetToolTip(Me.opTpProc_001, "Cada filial é tratada como se fosse uma empresa.")
		Me.opTpProc_001.UseVisualStyleBackColor = False
		'
		'opTpProc_000
		'
		Me.opTpProc_000.BackColor = System.Drawing.SystemColors.Control
		Me.opTpProc_000.Checked = True
		Me.opTpProc_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opTpProc_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opTpProc_000.Location = New System.Drawing.Point(8, 20)
		Me.opTpProc_000.Name = "opTpProc_000"
		Me.opTpProc_000.Size = New System.Drawing.Size(67, 17)
		Me.opTpProc_000.TabIndex = 79
		Me.opTpProc_000.TabStop = True
		Me.opTpProc_000.Text = "Empresa"
		Me.ToolTip1.SetToolTip(Me.opTpProc_000, "Procedimento padrão")
		Me.opTpProc_000.UseVisualStyleBackColor = False
		'
		'chkGlobal
		'
		Me.chkGlobal.BackColor = System.Drawing.SystemColors.Control
		Me.chkGlobal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkGlobal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkGlobal.Location = New System.Drawing.Point(12, 41)
		Me.chkGlobal.Name = "chkGlobal"
		Me.chkGlobal.Size = New System.Drawing.Size(137, 15)
		Me.chkGlobal.TabIndex = 77
		Me.chkGlobal.Text = "Processamento Global"
		Me.ToolTip1.SetToolTip(Me.chkGlobal, "Esta opção gera a RAIS para todas as empresas do Cadastro de Empresas.")
		Me.chkGlobal.UseVisualStyleBackColor = False
		'
		'Frame7
		'
		Me.Frame7.BackColor = System.Drawing.SystemColors.Control
		Me.Frame7.Controls.Add (Me.txVal)
		Me.Frame7.Controls.Add (Me.Label22)
		Me.Frame7.Controls.Add (Me.Label21)
		Me.Frame7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame7.Location = New System.Drawing.Point(12, 172)
		Me.Frame7.Name = "Frame7"
		Me.Frame7.Size = New System.Drawing.Size(305, 77)
		Me.Frame7.TabIndex = 67
		Me.Frame7.TabStop = False
		Me.Frame7.Text = "Salário Mínimo"
		'
		'txVal
		'
		Me.txVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txVal.Location = New System.Drawing.Point(16, 36)
		Me.txVal.MaxLength = 18
		Me.txVal.Name = "txVal"
		Me.txVal.Size = New System.Drawing.Size(113, 20)
		Me.txVal.TabIndex = 68
		Me.txVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label22
		'
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label22.ForeColor = System.Drawing.Color.Blue
		Me.Label22.Location = New System.Drawing.Point(135, 17)
		Me.Label22.Name = "Label22"
		Me.Label22.Size = New System.Drawing.Size(163, 51)
		Me.Label22.TabIndex = 70
		Me.Label22.Text = "(Valor utilizado para determinar o número de colaboradores com participação no PA"& _ 
    "T com salário até e acima de 5 S.M.)"
		'
		'Label21
		'
		Me.Label21.AutoSize = True
		Me.Label21.BackColor = System.Drawing.SystemColors.Control
		Me.Label21.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label21.Location = New System.Drawing.Point(14, 20)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(117, 13)
		Me.Label21.TabIndex = 69
		Me.Label21.Text = "Valor do Salário Minimo"
		'
		'Frame6
		'
		Me.Frame6.BackColor = System.Drawing.SystemColors.Control
		Me.Frame6.Controls.Add (Me.opPartPAT_001)
		Me.Frame6.Controls.Add (Me.opPartPAT_000)
		Me.Frame6.Controls.Add (Me.Label23)
		Me.Frame6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame6.Location = New System.Drawing.Point(244, 84)
		Me.Frame6.Name = "Frame6"
		Me.Frame6.Size = New System.Drawing.Size(321, 85)
		Me.Frame6.TabIndex = 64
		Me.Frame6.TabStop = False
		Me.Frame6.Text = "Participação dos Colaboradores no PAT"
		'
		'opPartPAT_001
		'
		Me.opPartPAT_001.BackColor = System.Drawing.SystemColors.Control
		Me.opPartPAT_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opPartPAT_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opPartPAT_001.Location = New System.Drawing.Point(12, 44)
		Me.opPartPAT_001.Name = "opPartPAT_001"
		Me.opPartPAT_001.Size = New System.Drawing.Size(305, 16)
		Me.opPartPAT_001.TabIndex = 66
		Me.opPartPAT_001.TabStop = True
		Me.opPartPAT_001.Text = "Conforme assinalamento em campo de usuário específico"
		Me.opPartPAT_001.UseVisualStyleBackColor = False
		'
		'opPartPAT_000
		'
		Me.opPartPAT_000.BackColor = System.Drawing.SystemColors.Control
		Me.opPartPAT_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opPartPAT_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opPartPAT_000.Location = New System.Drawing.Point(12, 24)
		Me.opPartPAT_000.Name = "opPartPAT_000"
		Me.opPartPAT_000.Size = New System.Drawing.Size(205, 16)
		Me.opPartPAT_000.TabIndex = 65
		Me.opPartPAT_000.TabStop = True
		Me.opPartPAT_000.Text = "Todos os colaboradores participam"
		Me.opPartPAT_000.UseVisualStyleBackColor = False
		'
		'Label23
		'
		Me.Label23.AutoSize = True
		Me.Label23.BackColor = System.Drawing.SystemColors.Control
		Me.Label23.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label23.ForeColor = System.Drawing.Color.Blue
		Me.Label23.Location = New System.Drawing.Point(12, 65)
		Me.Label23.Name = "Label23"
		Me.Label23.Size = New System.Drawing.Size(248, 13)
		Me.Label23.TabIndex = 74
		Me.Label23.Text = "(Assinalamento vinculado ao parâmetro de filial 29.)"
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add (Me.txCreaRetif)
		Me.Frame4.Controls.Add (Me.opRaisRetif_000)
		Me.Frame4.Controls.Add (Me.opRaisRetif_001)
		Me.Frame4.Controls.Add (Me.txeDtRetif)
		Me.Frame4.Controls.Add (Me.Label25)
		Me.Frame4.Controls.Add (Me.Label4)
		Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(12, 84)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Size = New System.Drawing.Size(221, 85)
		Me.Frame4.TabIndex = 8
		Me.Frame4.TabStop = False
		Me.Frame4.Text = "RAIS Retificação"
		'
		'txCreaRetif
		'
		Me.txCreaRetif.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txCreaRetif.Location = New System.Drawing.Point(101, 60)
		Me.txCreaRetif.MaxLength = 12
		Me.txCreaRetif.Name = "txCreaRetif"
		Me.txCreaRetif.Size = New System.Drawing.Size(109, 20)
		Me.txCreaRetif.TabIndex = 85
		'
		'opRaisRetif_000
		'
		Me.opRaisRetif_000.BackColor = System.Drawing.SystemColors.Control
		Me.opRaisRetif_000.Checked = True
		Me.opRaisRetif_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opRaisRetif_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opRaisRetif_000.Location = New System.Drawing.Point(13, 15)
		Me.opRaisRetif_000.Name = "opRaisRetif_000"
		Me.opRaisRetif_000.Size = New System.Drawing.Size(57, 17)
		Me.opRaisRetif_000.TabIndex = 10
		Me.opRaisRetif_000.TabStop = True
		Me.opRaisRetif_000.Text = "Não"
		Me.opRaisRetif_000.UseVisualStyleBackColor = False
		'
		'opRaisRetif_001
		'
		Me.opRaisRetif_001.BackColor = System.Drawing.SystemColors.Control
		Me.opRaisRetif_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opRaisRetif_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opRaisRetif_001.Location = New System.Drawing.Point(73, 15)
		Me.opRaisRetif_001.Name = "opRaisRetif_001"
		Me.opRaisRetif_001.Size = New System.Drawing.Size(45, 17)
		Me.opRaisRetif_001.TabIndex = 9
		Me.opRaisRetif_001.TabStop = True
		Me.opRaisRetif_001.Text = "Sim"
		Me.opRaisRetif_001.UseVisualStyleBackColor = False
		'
		'txeDtRetif
		'
		Me.txeDtRetif.AllowPromptAsInput = false
		Me.txeDtRetif.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeDtRetif.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeDtRetif.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeDtRetif.HidePromptOnLeave = true
		Me.txeDtRetif.Location = New System.Drawing.Point(128, 36)
		Me.txeDtRetif.Name = "txeDtRetif"
		Me.txeDtRetif.ResetOnPrompt = false
		Me.txeDtRetif.ResetOnSpace = false
		Me.txeDtRetif.Size = New System.Drawing.Size(82, 20)
		Me.txeDtRetif.TabIndex = 11
		Me.txeDtRetif.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		'
		'Label25
		'
		Me.Label25.AutoSize = True
		Me.Label25.BackColor = System.Drawing.SystemColors.Control
		Me.Label25.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label25.Location = New System.Drawing.Point(11, 63)
		Me.Label25.Name = "Label25"
		Me.Label25.Size = New System.Drawing.Size(87, 13)
		Me.Label25.TabIndex = 86
		Me.Label25.Text = "CREA a Retificar"
		'
		'Label4
		'
		Me.Label4.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Window
		Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label4.Location = New System.Drawing.Point(38, 39)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(87, 13)
		Me.Label4.TabIndex = 12
		Me.Label4.Text = "Data Retificação"
		'
		'Frame5
		'
		Me.Frame5.BackColor = System.Drawing.SystemColors.Control
		Me.Frame5.Controls.Add (Me.opSitEst_000)
		Me.Frame5.Controls.Add (Me.opSitEst_001)
		Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame5.Location = New System.Drawing.Point(300, 8)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.Size = New System.Drawing.Size(265, 69)
		Me.Frame5.TabIndex = 5
		Me.Frame5.TabStop = False
		Me.Frame5.Text = "Processamento das Filiais"
		'
		'opSitEst_000
		'
		Me.opSitEst_000.BackColor = System.Drawing.SystemColors.Control
		Me.opSitEst_000.Checked = True
		Me.opSitEst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitEst_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitEst_000.Location = New System.Drawing.Point(12, 24)
		Me.opSitEst_000.Name = "opSitEst_000"
		Me.opSitEst_000.Size = New System.Drawing.Size(180, 17)
		Me.opSitEst_000.TabIndex = 7
		Me.opSitEst_000.TabStop = True
		Me.opSitEst_000.Text = "Participação de todas as Filiais"
		Me.opSitEst_000.UseVisualStyleBackColor = False
		'
		'opSitEst_001
		'
		Me.opSitEst_001.BackColor = System.Drawing.SystemColors.Control
		Me.opSitEst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitEst_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitEst_001.Location = New System.Drawing.Point(12, 44)
		Me.opSitEst_001.Name = "opSitEst_001"
		Me.opSitEst_001.Size = New System.Drawing.Size(244, 17)
		Me.opSitEst_001.TabIndex = 6
		Me.opSitEst_001.TabStop = True
		Me.opSitEst_001.Text = "Situação Diferenciada (Parâmetro de filial 28)"
		Me.opSitEst_001.UseVisualStyleBackColor = False
		'
		'chkProcUnif
		'
		Me.chkProcUnif.BackColor = System.Drawing.SystemColors.Control
		Me.chkProcUnif.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkProcUnif.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkProcUnif.Location = New System.Drawing.Point(12, 58)
		Me.chkProcUnif.Name = "chkProcUnif"
		Me.chkProcUnif.Size = New System.Drawing.Size(171, 17)
		Me.chkProcUnif.TabIndex = 4
		Me.chkProcUnif.Text = "Processo Unificação Empresa"
		Me.ToolTip1.SetToolTip(Me.chkProcUnif, "Esta opção unifica a empresa que eventualmente esteja separada em mais de um cód"& _ 
    "igo de empresa.")
		Me.chkProcUnif.UseVisualStyleBackColor = False
		'
		'txeAnoRef
		'
		Me.txeAnoRef.AllowPromptAsInput = false
		Me.txeAnoRef.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeAnoRef.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeAnoRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeAnoRef.Format = "####"
		Me.txeAnoRef.HidePromptOnLeave = true
		Me.txeAnoRef.Location = New System.Drawing.Point(80, 18)
		Me.txeAnoRef.Name = "txeAnoRef"
		Me.txeAnoRef.ResetOnPrompt = false
		Me.txeAnoRef.ResetOnSpace = false
		Me.txeAnoRef.Size = New System.Drawing.Size(53, 20)
		Me.txeAnoRef.TabIndex = 0
		Me.txeAnoRef.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		'
		'Label3
		'
		Me.Label3.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Window
		Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label3.Location = New System.Drawing.Point(24, 21)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(53, 13)
		Me.Label3.TabIndex = 3
		Me.Label3.Text = "Ano Base"
		'
		'SSTab1_TabPage1
		'
		Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage1.Controls.Add (Me.Frame10)
		Me.SSTab1_TabPage1.Controls.Add (Me.Frame8)
		Me.SSTab1_TabPage1.Controls.Add (Me.cmdPLst_000)
		Me.SSTab1_TabPage1.Controls.Add (Me.txRacaCor)
		Me.SSTab1_TabPage1.Controls.Add (Me.Frame3)
		Me.SSTab1_TabPage1.Controls.Add (Me.Frame1)
		Me.SSTab1_TabPage1.Controls.Add (Me.txeDtGeracao)
		Me.SSTab1_TabPage1.Controls.Add (Me.Label24)
		Me.SSTab1_TabPage1.Controls.Add (Me.Label8)
		Me.SSTab1_TabPage1.Controls.Add (Me.Label12)
		Me.SSTab1_TabPage1.Controls.Add (Me.lblRacaCor)
		Me.SSTab1_TabPage1.Controls.Add (Me.Label6)
		Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 24)
		Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
		Me.SSTab1_TabPage1.Size = New System.Drawing.Size(569, 253)
		Me.SSTab1_TabPage1.TabIndex = 1
		Me.SSTab1_TabPage1.Text = "Informações Complementares"
		'
		'Frame10
		'
		Me.Frame10.BackColor = System.Drawing.SystemColors.Control
		Me.Frame10.Controls.Add (Me.opSindical_001)
		Me.Frame10.Controls.Add (Me.opSindical_000)
		Me.Frame10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame10.Location = New System.Drawing.Point(12, 168)
		Me.Frame10.Name = "Frame10"
		Me.Frame10.Size = New System.Drawing.Size(217, 61)
		Me.Frame10.TabIndex = 81
		Me.Frame10.TabStop = False
		Me.Frame10.Text = "Sindicalização dos colaboradores"
		'
		'opSindical_001
		'
		Me.opSindical_001.BackColor = System.Drawing.SystemColors.Control
		Me.opSindical_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSindical_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSindical_001.Location = New System.Drawing.Point(12, 38)
		Me.opSindical_001.Name = "opSindical_001"
		Me.opSindical_001.Size = New System.Drawing.Size(193, 17)
		Me.opSindical_001.TabIndex = 83
		Me.opSindical_001.TabStop = True
		Me.opSindical_001.Text = "Nenhum sindicalizados por padrão"
		Me.opSindical_001.UseVisualStyleBackColor = False
		'
		'opSindical_000
		'
		Me.opSindical_000.BackColor = System.Drawing.SystemColors.Control
		Me.opSindical_000.Checked = True
		Me.opSindical_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSindical_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSindical_000.Location = New System.Drawing.Point(12, 18)
		Me.opSindical_000.Name = "opSindical_000"
		Me.opSindical_000.Size = New System.Drawing.Size(189, 17)
		Me.opSindical_000.TabIndex = 82
		Me.opSindical_000.TabStop = True
		Me.opSindical_000.Text = "Todos sindicalizados por padrão"
		Me.opSindical_000.UseVisualStyleBackColor = False
		'
		'Frame8
		'
		Me.Frame8.BackColor = System.Drawing.SystemColors.Control
		Me.Frame8.Controls.Add (Me.opAgrupColab_001)
		Me.Frame8.Controls.Add (Me.opAgrupColab_000)
		Me.Frame8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame8.Location = New System.Drawing.Point(240, 8)
		Me.Frame8.Name = "Frame8"
		Me.Frame8.Size = New System.Drawing.Size(321, 55)
		Me.Frame8.TabIndex = 71
		Me.Frame8.TabStop = False
		Me.Frame8.Text = "Agrupamento dos Colaboradores"
		'
		'opAgrupColab_001
		'
		Me.opAgrupColab_001.BackColor = System.Drawing.SystemColors.Control
		Me.opAgrupColab_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opAgrupColab_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opAgrupColab_001.Location = New System.Drawing.Point(16, 34)
		Me.opAgrupColab_001.Name = "opAgrupColab_001"
		Me.opAgrupColab_001.Size = New System.Drawing.Size(299, 16)
		Me.opAgrupColab_001.TabIndex = 73
		Me.opAgrupColab_001.TabStop = True
		Me.opAgrupColab_001.Text = "CEI Vinculado a CNPJ (Empresa de Construção Civil)"
		Me.ToolTip1.SetToolTip(Me.opAgrupColab_001, "Empresa de construção civil com empregados em obras específicas.")
		Me.opAgrupColab_001.UseVisualStyleBackColor = False
		'
		'opAgrupColab_000
		'
		Me.opAgrupColab_000.BackColor = System.Drawing.SystemColors.Control
		Me.opAgrupColab_000.Checked = True
		Me.opAgrupColab_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opAgrupColab_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opAgrupColab_000.Location = New System.Drawing.Point(16, 16)
		Me.opAgrupColab_000.Name = "opAgrupColab_000"
		Me.opAgrupColab_000.Size = New System.Drawing.Size(171, 16)
		Me.opAgrupColab_000.TabIndex = 72
		Me.opAgrupColab_000.TabStop = True
		Me.opAgrupColab_000.Text = "Inscrição do Estabelecimento"
		Me.opAgrupColab_000.UseVisualStyleBackColor = False
		'
		'cmdPLst_000
		'
		Me.cmdPLst_000.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPLst_000.DisabledPicture = CType(resources.GetObject("cmdPLst_000.DisabledPicture"),System.Drawing.Image)
		Me.cmdPLst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPLst_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPLst_000.Location = New System.Drawing.Point(380, 187)
		Me.cmdPLst_000.Name = "cmdPLst_000"
		Me.cmdPLst_000.Picture = CType(resources.GetObject("cmdPLst_000.Picture"),System.Drawing.Image)
		Me.cmdPLst_000.Size = New System.Drawing.Size(24, 22)
		Me.cmdPLst_000.TabIndex = 58
		Me.cmdPLst_000.Text = "..."
		Me.cmdPLst_000.UseVisualStyleBackColor = False
		'
		'txRacaCor
		'
		Me.txRacaCor.Enabled = false
		Me.txRacaCor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txRacaCor.Location = New System.Drawing.Point(336, 188)
		Me.txRacaCor.MaxLength = 3
		Me.txRacaCor.Name = "txRacaCor"
		Me.txRacaCor.Size = New System.Drawing.Size(41, 20)
		Me.txRacaCor.TabIndex = 57
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add (Me.opMgDest_000)
		Me.Frame3.Controls.Add (Me.opMgDest_001)
		Me.Frame3.Controls.Add (Me.opMgDest_002)
		Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(240, 68)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Size = New System.Drawing.Size(321, 73)
		Me.Frame3.TabIndex = 15
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Assinale o meio magnético para geração"
		'
		'opMgDest_000
		'
		Me.opMgDest_000.BackColor = System.Drawing.SystemColors.Control
		Me.opMgDest_000.Checked = True
		Me.opMgDest_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opMgDest_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opMgDest_000.Location = New System.Drawing.Point(12, 16)
		Me.opMgDest_000.Name = "opMgDest_000"
		Me.opMgDest_000.Size = New System.Drawing.Size(169, 17)
		Me.opMgDest_000.TabIndex = 18
		Me.opMgDest_000.TabStop = True
		Me.opMgDest_000.Text = "Disco Rígido (Arquivo único)"
		Me.opMgDest_000.UseVisualStyleBackColor = False
		'
		'opMgDest_001
		'
		Me.opMgDest_001.BackColor = System.Drawing.SystemColors.Control
		Me.opMgDest_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opMgDest_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opMgDest_001.Location = New System.Drawing.Point(12, 34)
		Me.opMgDest_001.Name = "opMgDest_001"
		Me.opMgDest_001.Size = New System.Drawing.Size(305, 17)
		Me.opMgDest_001.TabIndex = 17
		Me.opMgDest_001.TabStop = True
		Me.opMgDest_001.Text = "Disco Rígido (Arquivo conforme Disquete 3 1/2 - 1,44 Mb)"
		Me.opMgDest_001.UseVisualStyleBackColor = False
		'
		'opMgDest_002
		'
		Me.opMgDest_002.BackColor = System.Drawing.SystemColors.Control
		Me.opMgDest_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opMgDest_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opMgDest_002.Location = New System.Drawing.Point(12, 52)
		Me.opMgDest_002.Name = "opMgDest_002"
		Me.opMgDest_002.Size = New System.Drawing.Size(265, 17)
		Me.opMgDest_002.TabIndex = 16
		Me.opMgDest_002.TabStop = True
		Me.opMgDest_002.Text = "Disco Removível (Disquetes de 3 1/2 - 1,44 Mb)"
		Me.opMgDest_002.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add (Me.lstTpPes)
		Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(12, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(217, 153)
		Me.Frame1.TabIndex = 13
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Seleção de Tipos de Pessoa"
		'
		'lstTpPes
		'
		Me.lstTpPes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstTpPes.Location = New System.Drawing.Point(12, 20)
		Me.lstTpPes.Name = "lstTpPes"
		Me.lstTpPes.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
		Me.lstTpPes.Size = New System.Drawing.Size(193, 121)
		Me.lstTpPes.Sorted = True
		Me.lstTpPes.TabIndex = 14
		'
		'txeDtGeracao
		'
		Me.txeDtGeracao.AllowPromptAsInput = false
		Me.txeDtGeracao.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeDtGeracao.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeDtGeracao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeDtGeracao.HidePromptOnLeave = true
		Me.txeDtGeracao.Location = New System.Drawing.Point(336, 156)
		Me.txeDtGeracao.Name = "txeDtGeracao"
		Me.txeDtGeracao.ResetOnPrompt = false
		Me.txeDtGeracao.ResetOnSpace = false
		Me.txeDtGeracao.Size = New System.Drawing.Size(82, 20)
		Me.txeDtGeracao.TabIndex = 62
		Me.txeDtGeracao.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		'
		'Label24
		'
		Me.Label24.AutoSize = True
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label24.ForeColor = System.Drawing.Color.Blue
		Me.Label24.Location = New System.Drawing.Point(12, 237)
		Me.Label24.Name = "Label24"
		Me.Label24.Size = New System.Drawing.Size(535, 13)
		Me.Label24.TabIndex = 84
		Me.Label24.Text = "O assinalamento da sindicalização pode ser substituído pelo campo de usuário indi"& _ 
    "cado no parâmetro global 47."
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(259, 159)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(74, 13)
		Me.Label8.TabIndex = 63
		Me.Label8.Text = "Data Geração"
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.ForeColor = System.Drawing.Color.Blue
		Me.Label12.Location = New System.Drawing.Point(248, 212)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(296, 13)
		Me.Label12.TabIndex = 61
		Me.Label12.Text = "(Informação utilizada quando inexistir a informação cadastral.)"
		'
		'lblRacaCor
		'
		Me.lblRacaCor.AutoSize = True
		Me.lblRacaCor.BackColor = System.Drawing.SystemColors.Control
		Me.lblRacaCor.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.lblRacaCor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRacaCor.ForeColor = System.Drawing.Color.Blue
		Me.lblRacaCor.Location = New System.Drawing.Point(408, 192)
		Me.lblRacaCor.Name = "lblRacaCor"
		Me.lblRacaCor.Size = New System.Drawing.Size(59, 13)
		Me.lblRacaCor.TabIndex = 60
		Me.lblRacaCor.Text = "lblRacaCor"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(241, 181)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(93, 29)
		Me.Label6.TabIndex = 59
		Me.Label6.Text = "Conteúdo Padrão para Raça/Cor"
		'
		'SSTab1_TabPage2
		'
		Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage2.Controls.Add (Me.txTelefone)
		Me.SSTab1_TabPage2.Controls.Add (Me.txEndEstado)
		Me.SSTab1_TabPage2.Controls.Add (Me.txEndCidade)
		Me.SSTab1_TabPage2.Controls.Add (Me.txEndBairro)
		Me.SSTab1_TabPage2.Controls.Add (Me.txEndComplem)
		Me.SSTab1_TabPage2.Controls.Add (Me.txEndNumero)
		Me.SSTab1_TabPage2.Controls.Add (Me.txEndRua)
		Me.SSTab1_TabPage2.Controls.Add (Me.cmdPLst_001)
		Me.SSTab1_TabPage2.Controls.Add (Me.frTpPess)
		Me.SSTab1_TabPage2.Controls.Add (Me.txEmailResp)
		Me.SSTab1_TabPage2.Controls.Add (Me.txNomeResp)
		Me.SSTab1_TabPage2.Controls.Add (Me.txeCodMunIBGE)
		Me.SSTab1_TabPage2.Controls.Add (Me.txeEndCep)
		Me.SSTab1_TabPage2.Controls.Add (Me.frCNPJ)
		Me.SSTab1_TabPage2.Controls.Add (Me.frCei)
		Me.SSTab1_TabPage2.Controls.Add (Me.frCPF)
		Me.SSTab1_TabPage2.Controls.Add (Me.txeCpfRespEntrega)
		Me.SSTab1_TabPage2.Controls.Add (Me.txeDtNascResp)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label28)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label26)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label20)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label19)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label10)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label17)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label16)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label15)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label14)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label13)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label9)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label7)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label2)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label1)
		Me.SSTab1_TabPage2.Controls.Add (Me.Label11)
		Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 24)
		Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
		Me.SSTab1_TabPage2.Size = New System.Drawing.Size(569, 253)
		Me.SSTab1_TabPage2.TabIndex = 2
		Me.SSTab1_TabPage2.Text = "Responsável pelas Informações"
		'
		'txTelefone
		'
		Me.txTelefone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txTelefone.Location = New System.Drawing.Point(460, 156)
		Me.txTelefone.MaxLength = 15
		Me.txTelefone.Name = "txTelefone"
		Me.txTelefone.Size = New System.Drawing.Size(105, 20)
		Me.txTelefone.TabIndex = 45
		'
		'txEndEstado
		'
		Me.txEndEstado.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txEndEstado.Location = New System.Drawing.Point(48, 156)
		Me.txEndEstado.MaxLength = 2
		Me.txEndEstado.Name = "txEndEstado"
		Me.txEndEstado.Size = New System.Drawing.Size(33, 20)
		Me.txEndEstado.TabIndex = 44
		'
		'txEndCidade
		'
		Me.txEndCidade.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txEndCidade.Location = New System.Drawing.Point(348, 128)
		Me.txEndCidade.MaxLength = 30
		Me.txEndCidade.Name = "txEndCidade"
		Me.txEndCidade.Size = New System.Drawing.Size(217, 20)
		Me.txEndCidade.TabIndex = 43
		'
		'txEndBairro
		'
		Me.txEndBairro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txEndBairro.Location = New System.Drawing.Point(48, 128)
		Me.txEndBairro.MaxLength = 19
		Me.txEndBairro.Name = "txEndBairro"
		Me.txEndBairro.Size = New System.Drawing.Size(250, 20)
		Me.txEndBairro.TabIndex = 42
		'
		'txEndComplem
		'
		Me.txEndComplem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txEndComplem.Location = New System.Drawing.Point(480, 100)
		Me.txEndComplem.MaxLength = 21
		Me.txEndComplem.Name = "txEndComplem"
		Me.txEndComplem.Size = New System.Drawing.Size(85, 20)
		Me.txEndComplem.TabIndex = 41
		'
		'txEndNumero
		'
		Me.txEndNumero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txEndNumero.Location = New System.Drawing.Point(348, 100)
		Me.txEndNumero.MaxLength = 6
		Me.txEndNumero.Name = "txEndNumero"
		Me.txEndNumero.Size = New System.Drawing.Size(71, 20)
		Me.txEndNumero.TabIndex = 40
		'
		'txEndRua
		'
		Me.txEndRua.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txEndRua.Location = New System.Drawing.Point(48, 100)
		Me.txEndRua.MaxLength = 40
		Me.txEndRua.Name = "txEndRua"
		Me.txEndRua.Size = New System.Drawing.Size(250, 20)
		Me.txEndRua.TabIndex = 39
		'
		'cmdPLst_001
		'
		Me.cmdPLst_001.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPLst_001.DisabledPicture = CType(resources.GetObject("cmdPLst_001.DisabledPicture"),System.Drawing.Image)
		Me.cmdPLst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPLst_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPLst_001.Location = New System.Drawing.Point(84, 155)
		Me.cmdPLst_001.Name = "cmdPLst_001"
		Me.cmdPLst_001.Picture = CType(resources.GetObject("cmdPLst_001.Picture"),System.Drawing.Image)
		Me.cmdPLst_001.Size = New System.Drawing.Size(24, 22)
		Me.cmdPLst_001.TabIndex = 36
		Me.cmdPLst_001.Text = "..."
		Me.cmdPLst_001.UseVisualStyleBackColor = False
		'
		'frTpPess
		'
		Me.frTpPess.BackColor = System.Drawing.SystemColors.Control
		Me.frTpPess.Controls.Add (Me.opTpPess_002)
		Me.frTpPess.Controls.Add (Me.opTpPess_000)
		Me.frTpPess.Controls.Add (Me.opTpPess_001)
		Me.frTpPess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frTpPess.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frTpPess.Location = New System.Drawing.Point(12, 12)
		Me.frTpPess.Name = "frTpPess"
		Me.frTpPess.Size = New System.Drawing.Size(185, 45)
		Me.frTpPess.TabIndex = 23
		Me.frTpPess.TabStop = False
		Me.frTpPess.Text = "Tipo de Inscrição do Responsável"
		Me.ToolTip1.SetToolTip(Me.frTpPess, "Inscrição do escritório responsável pela entrega ou estabelecimento responsável.")
		'
		'opTpPess_002
		'
		Me.opTpPess_002.BackColor = System.Drawing.SystemColors.Control
		Me.opTpPess_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opTpPess_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opTpPess_002.Location = New System.Drawing.Point(127, 21)
		Me.opTpPess_002.Name = "opTpPess_002"
		Me.opTpPess_002.Size = New System.Drawing.Size(47, 16)
		Me.opTpPess_002.TabIndex = 26
		Me.opTpPess_002.TabStop = True
		Me.opTpPess_002.Text = "CPF"
		Me.opTpPess_002.UseVisualStyleBackColor = False
		'
		'opTpPess_000
		'
		Me.opTpPess_000.BackColor = System.Drawing.SystemColors.Control
		Me.opTpPess_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opTpPess_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opTpPess_000.Location = New System.Drawing.Point(11, 21)
		Me.opTpPess_000.Name = "opTpPess_000"
		Me.opTpPess_000.Size = New System.Drawing.Size(55, 16)
		Me.opTpPess_000.TabIndex = 25
		Me.opTpPess_000.TabStop = True
		Me.opTpPess_000.Text = "CNPJ"
		Me.opTpPess_000.UseVisualStyleBackColor = False
		'
		'opTpPess_001
		'
		Me.opTpPess_001.BackColor = System.Drawing.SystemColors.Control
		Me.opTpPess_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opTpPess_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opTpPess_001.Location = New System.Drawing.Point(71, 21)
		Me.opTpPess_001.Name = "opTpPess_001"
		Me.opTpPess_001.Size = New System.Drawing.Size(43, 16)
		Me.opTpPess_001.TabIndex = 24
		Me.opTpPess_001.TabStop = True
		Me.opTpPess_001.Text = "CEI"
		Me.opTpPess_001.UseVisualStyleBackColor = False
		'
		'txEmailResp
		'
		Me.txEmailResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txEmailResp.Location = New System.Drawing.Point(48, 184)
		Me.txEmailResp.MaxLength = 39
		Me.txEmailResp.Name = "txEmailResp"
		Me.txEmailResp.Size = New System.Drawing.Size(517, 20)
		Me.txEmailResp.TabIndex = 22
		'
		'txNomeResp
		'
		Me.txNomeResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txNomeResp.Location = New System.Drawing.Point(152, 72)
		Me.txNomeResp.MaxLength = 52
		Me.txNomeResp.Name = "txNomeResp"
		Me.txNomeResp.Size = New System.Drawing.Size(413, 20)
		Me.txNomeResp.TabIndex = 19
		'
		'txeCodMunIBGE
		'
		Me.txeCodMunIBGE.AllowPromptAsInput = false
		Me.txeCodMunIBGE.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeCodMunIBGE.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeCodMunIBGE.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeCodMunIBGE.HidePromptOnLeave = true
		Me.txeCodMunIBGE.Location = New System.Drawing.Point(304, 156)
		Me.txeCodMunIBGE.Name = "txeCodMunIBGE"
		Me.txeCodMunIBGE.ResetOnPrompt = false
		Me.txeCodMunIBGE.ResetOnSpace = false
		Me.txeCodMunIBGE.Size = New System.Drawing.Size(77, 20)
		Me.txeCodMunIBGE.TabIndex = 37
		Me.txeCodMunIBGE.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		'
		'txeEndCep
		'
		Me.txeEndCep.AllowPromptAsInput = false
		Me.txeEndCep.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeEndCep.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeEndCep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeEndCep.HidePromptOnLeave = true
		Me.txeEndCep.Location = New System.Drawing.Point(140, 156)
		Me.txeEndCep.Name = "txeEndCep"
		Me.txeEndCep.ResetOnPrompt = false
		Me.txeEndCep.ResetOnSpace = false
		Me.txeEndCep.Size = New System.Drawing.Size(77, 20)
		Me.txeEndCep.TabIndex = 38
		Me.txeEndCep.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		'
		'frCNPJ
		'
		Me.frCNPJ.BackColor = System.Drawing.SystemColors.Control
		Me.frCNPJ.Controls.Add (Me.txeCGC)
		Me.frCNPJ.Controls.Add (Me.lbCGC)
		Me.frCNPJ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frCNPJ.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frCNPJ.Location = New System.Drawing.Point(208, 12)
		Me.frCNPJ.Name = "frCNPJ"
		Me.frCNPJ.Size = New System.Drawing.Size(225, 45)
		Me.frCNPJ.TabIndex = 27
		Me.frCNPJ.TabStop = False
		'
		'txeCGC
		'
		Me.txeCGC.AllowPromptAsInput = false
		Me.txeCGC.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeCGC.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeCGC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeCGC.HidePromptOnLeave = true
		Me.txeCGC.Location = New System.Drawing.Point(46, 16)
		Me.txeCGC.Name = "txeCGC"
		Me.txeCGC.ResetOnPrompt = false
		Me.txeCGC.ResetOnSpace = false
		Me.txeCGC.Size = New System.Drawing.Size(163, 20)
		Me.txeCGC.TabIndex = 28
		Me.txeCGC.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		'
		'lbCGC
		'
		Me.lbCGC.AutoSize = True
		Me.lbCGC.BackColor = System.Drawing.SystemColors.Control
		Me.lbCGC.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.lbCGC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbCGC.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbCGC.Location = New System.Drawing.Point(9, 19)
		Me.lbCGC.Name = "lbCGC"
		Me.lbCGC.Size = New System.Drawing.Size(34, 13)
		Me.lbCGC.TabIndex = 29
		Me.lbCGC.Text = "CNPJ"
		'
		'frCei
		'
		Me.frCei.BackColor = System.Drawing.SystemColors.Control
		Me.frCei.Controls.Add (Me.txeCEI)
		Me.frCei.Controls.Add (Me.Label18)
		Me.frCei.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frCei.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frCei.Location = New System.Drawing.Point(208, 12)
		Me.frCei.Name = "frCei"
		Me.frCei.Size = New System.Drawing.Size(225, 45)
		Me.frCei.TabIndex = 33
		Me.frCei.TabStop = False
		'
		'txeCEI
		'
		Me.txeCEI.AllowPromptAsInput = false
		Me.txeCEI.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeCEI.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeCEI.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeCEI.HidePromptOnLeave = true
		Me.txeCEI.Location = New System.Drawing.Point(48, 16)
		Me.txeCEI.Name = "txeCEI"
		Me.txeCEI.ResetOnPrompt = false
		Me.txeCEI.ResetOnSpace = false
		Me.txeCEI.Size = New System.Drawing.Size(161, 20)
		Me.txeCEI.TabIndex = 34
		Me.txeCEI.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		'
		'Label18
		'
		Me.Label18.AutoSize = True
		Me.Label18.BackColor = System.Drawing.SystemColors.Control
		Me.Label18.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label18.Location = New System.Drawing.Point(24, 16)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(24, 13)
		Me.Label18.TabIndex = 35
		Me.Label18.Text = "CEI"
		'
		'frCPF
		'
		Me.frCPF.BackColor = System.Drawing.SystemColors.Control
		Me.frCPF.Controls.Add (Me.txeCPF)
		Me.frCPF.Controls.Add (Me.Label5)
		Me.frCPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frCPF.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frCPF.Location = New System.Drawing.Point(208, 12)
		Me.frCPF.Name = "frCPF"
		Me.frCPF.Size = New System.Drawing.Size(225, 45)
		Me.frCPF.TabIndex = 30
		Me.frCPF.TabStop = False
		'
		'txeCPF
		'
		Me.txeCPF.AllowPromptAsInput = false
		Me.txeCPF.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeCPF.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeCPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeCPF.HidePromptOnLeave = true
		Me.txeCPF.Location = New System.Drawing.Point(48, 16)
		Me.txeCPF.Name = "txeCPF"
		Me.txeCPF.ResetOnPrompt = false
		Me.txeCPF.ResetOnSpace = false
		Me.txeCPF.Size = New System.Drawing.Size(161, 20)
		Me.txeCPF.TabIndex = 31
		Me.txeCPF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(24, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(27, 13)
		Me.Label5.TabIndex = 32
		Me.Label5.Text = "CPF"
		'
		'txeCpfRespEntrega
		'
		Me.txeCpfRespEntrega.AllowPromptAsInput = false
		Me.txeCpfRespEntrega.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeCpfRespEntrega.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeCpfRespEntrega.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeCpfRespEntrega.HidePromptOnLeave = true
		Me.txeCpfRespEntrega.Location = New System.Drawing.Point(48, 212)
		Me.txeCpfRespEntrega.Name = "txeCpfRespEntrega"
		Me.txeCpfRespEntrega.ResetOnPrompt = false
		Me.txeCpfRespEntrega.ResetOnSpace = false
		Me.txeCpfRespEntrega.Size = New System.Drawing.Size(129, 20)
		Me.txeCpfRespEntrega.TabIndex = 87
		Me.txeCpfRespEntrega.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		'
		'txeDtNascResp
		'
		Me.txeDtNascResp.AllowPromptAsInput = false
		Me.txeDtNascResp.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeDtNascResp.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeDtNascResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeDtNascResp.HidePromptOnLeave = true
		Me.txeDtNascResp.Location = New System.Drawing.Point(483, 212)
		Me.txeDtNascResp.Mask = "##/##/####"
		Me.txeDtNascResp.Name = "txeDtNascResp"
		Me.txeDtNascResp.ResetOnPrompt = false
		Me.txeDtNascResp.ResetOnSpace = false
		Me.txeDtNascResp.Size = New System.Drawing.Size(82, 20)
		Me.txeDtNascResp.TabIndex = 93
		Me.txeDtNascResp.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		'
		'Label28
		'
		Me.Label28.AutoSize = True
		Me.Label28.BackColor = System.Drawing.SystemColors.Control
		Me.Label28.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label28.Location = New System.Drawing.Point(326, 215)
		Me.Label28.Name = "Label28"
		Me.Label28.Size = New System.Drawing.Size(154, 13)
		Me.Label28.TabIndex = 94
		Me.Label28.Text = "Data Nascimento Responsável"
		'
		'Label26
		'
		Me.Label26.AutoSize = True
		Me.Label26.BackColor = System.Drawing.SystemColors.Control
		Me.Label26.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label26.Location = New System.Drawing.Point(18, 215)
		Me.Label26.Name = "Label26"
		Me.Label26.Size = New System.Drawing.Size(27, 13)
		Me.Label26.TabIndex = 88
		Me.Label26.Text = "CPF"
		'
		'Label20
		'
		Me.Label20.AutoSize = True
		Me.Label20.BackColor = System.Drawing.SystemColors.Control
		Me.Label20.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label20.Location = New System.Drawing.Point(111, 159)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(26, 13)
		Me.Label20.TabIndex = 56
		Me.Label20.Text = "Cep"
		'
		'Label19
		'
		Me.Label19.AutoSize = True
		Me.Label19.BackColor = System.Drawing.SystemColors.Control
		Me.Label19.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label19.Location = New System.Drawing.Point(5, 159)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(40, 13)
		Me.Label19.TabIndex = 55
		Me.Label19.Text = "Estado"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(11, 131)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(34, 13)
		Me.Label10.TabIndex = 54
		Me.Label10.Text = "Bairro"
		'
		'Label17
		'
		Me.Label17.AutoSize = True
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label17.Location = New System.Drawing.Point(222, 159)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(79, 13)
		Me.Label17.TabIndex = 53
		Me.Label17.Text = "Cód. Município"
		'
		'Label16
		'
		Me.Label16.AutoSize = True
		Me.Label16.BackColor = System.Drawing.SystemColors.Control
		Me.Label16.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label16.Location = New System.Drawing.Point(386, 159)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(71, 13)
		Me.Label16.TabIndex = 52
		Me.Label16.Text = "Telefone/Fax"
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(412, 28)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(26, 13)
		Me.Label15.TabIndex = 51
		Me.Label15.Text = "Cep"
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14.Location = New System.Drawing.Point(300, 28)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(40, 13)
		Me.Label14.TabIndex = 50
		Me.Label14.Text = "Estado"
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(305, 131)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(40, 13)
		Me.Label13.TabIndex = 49
		Me.Label13.Text = "Cidade"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(424, 103)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(53, 13)
		Me.Label9.TabIndex = 48
		Me.Label9.Text = "Complem."
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(301, 103)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(44, 13)
		Me.Label7.TabIndex = 47
		Me.Label7.Text = "Número"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(18, 103)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(27, 13)
		Me.Label2.TabIndex = 46
		Me.Label2.Text = "Rua"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 75)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(133, 13)
		Me.Label1.TabIndex = 21
		Me.Label1.Text = "Nome/Firma/Razão Social"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(10, 187)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(35, 13)
		Me.Label11.TabIndex = 20
		Me.Label11.Text = "E-mail"
		'
		'Shape1
		'
		Me.Shape1.Container = Me.SSTab1_TabPage0
		Me.Shape1.Height = 435!
		Me.Shape1.Left = 180!
		Me.Shape1.Name = "Shape1"
		Me.Shape1.Name6 = "Shape1"
		Me.Shape1.ParentForm = Me
		Me.Shape1.Top = 184.5454!
		Me.Shape1.Width = 1995!
		'
		'Shape4
		'
		Me.Shape4.Container = Me.SSTab1_TabPage1
		Me.Shape4.Height = 1215!
		Me.Shape4.Left = 3600!
		Me.Shape4.Name = "Shape4"
		Me.Shape4.Name6 = "Shape4"
		Me.Shape4.ParentForm = Me
		Me.Shape4.Top = 2224.545!
		Me.Shape4.Width = 4815!
		'
		'CRTBAR1
		'
		Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
		Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
		Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
		Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CRTBAR1.Location = New System.Drawing.Point(0, 49)
		Me.CRTBAR1.Name = "CRTBAR1"
		Me.CRTBAR1.Size = New System.Drawing.Size(600, 39)
		Me.CRTBAR1.TabIndex = 92
		'
		'lblEspelho
		'
		Me.lblEspelho.AutoSize = True
		Me.lblEspelho.BackColor = System.Drawing.SystemColors.Control
		Me.lblEspelho.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.lblEspelho.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEspelho.ForeColor = System.Drawing.Color.Blue
		Me.lblEspelho.Location = New System.Drawing.Point(16, 379)
		Me.lblEspelho.Name = "lblEspelho"
		Me.lblEspelho.Size = New System.Drawing.Size(269, 13)
		Me.lblEspelho.TabIndex = 76
		Me.lblEspelho.Text = "A emissão do espelho reflete a última geração da RAIS."
		'
		'ShpEspelho
		'
		Me.ShpEspelho.Container = Me
		Me.ShpEspelho.Height = 555!
		Me.ShpEspelho.Left = 4920!
		Me.ShpEspelho.Name = "ShpEspelho"
		Me.ShpEspelho.Name6 = "ShpEspelho"
		Me.ShpEspelho.ParentForm = Me
		Me.ShpEspelho.Top = 5640!
		Me.ShpEspelho.Visible = False
		Me.ShpEspelho.Width = 1875!
		'
		'Shape3
		'
		Me.Shape3.Container = Me
		Me.Shape3.Height = 555!
		Me.Shape3.Left = 6900!
		Me.Shape3.Name = "Shape3"
		Me.Shape3.Name6 = "Shape3"
		Me.Shape3.ParentForm = Me
		Me.Shape3.Top = 5640!
		Me.Shape3.Width = 1935!
		'
		'f77Rais2015
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
		Me.ClientSize = New System.Drawing.Size(600, 423)
		Me.Controls.Add (Me.CRTBAR1)
		Me.Controls.Add (Me.Picture1)
		Me.Controls.Add (Me.PL1)
		Me.Controls.Add (Me.cmdRelEsp)
		Me.Controls.Add (Me.cmdGeraRAIS)
		Me.Controls.Add (Me.SSTab1)
		Me.Controls.Add (Me.lblEspelho)
		Me.HelpContextID = 130104000
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(32, 83)
		Me.MaxButton = false
		Me.MDIChild = true
		Me.MinButton = false
		Me.MinimizeBox = false
		Me.Name = "f77Rais2015"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "RAIS em Meio Magnético"
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit
		Me.Picture1.ResumeLayout(false)
		Me.Picture1.PerformLayout
		CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit
		Me.SSTab1.ResumeLayout(false)
		Me.SSTab1_TabPage0.ResumeLayout(false)
		Me.SSTab1_TabPage0.PerformLayout
		Me.Frame12.ResumeLayout(false)
		Me.Frame12.PerformLayout
		Me.Frame9.ResumeLayout(false)
		Me.Frame7.ResumeLayout(false)
		Me.Frame7.PerformLayout
		Me.Frame6.ResumeLayout(false)
		Me.Frame6.PerformLayout
		Me.Frame4.ResumeLayout(false)
		Me.Frame4.PerformLayout
		Me.Frame5.ResumeLayout(false)
		Me.SSTab1_TabPage1.ResumeLayout(false)
		Me.SSTab1_TabPage1.PerformLayout
		Me.Frame10.ResumeLayout(false)
		Me.Frame8.ResumeLayout(false)
		Me.Frame3.ResumeLayout(false)
		Me.Frame1.ResumeLayout(false)
		Me.SSTab1_TabPage2.ResumeLayout(false)
		Me.SSTab1_TabPage2.PerformLayout
		Me.frTpPess.ResumeLayout(false)
		Me.frCNPJ.ResumeLayout(false)
		Me.frCNPJ.PerformLayout
		Me.frCei.ResumeLayout(false)
		Me.frCei.PerformLayout
		Me.frCPF.ResumeLayout(false)
		Me.frCPF.PerformLayout
		CType(Me.Shape1, System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.Shape4, System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.ShpEspelho, System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.Shape3, System.ComponentModel.ISupportInitialize).EndInit
		Me.ResumeLayout(false)
		Me.PerformLayout

End Sub
#End Region 
End Class
