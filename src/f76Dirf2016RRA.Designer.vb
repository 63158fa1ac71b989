Partial Class f76Dirf2016RRA
	Inherits VBLibrary.VB6Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(f76Dirf2016RRA))
		Me.txNRegistros = New VBLibrary.VB6TextBox
		Me.Picture1 = New VBLibrary.VB6PictureBox
		Me.lblTitulo = New VBLibrary.VB6Label
		Me.Label96 = New VBLibrary.VB6Label
		Me.chkExigSusp = New VBLibrary.VB6CheckBox
		Me.SSTab1 = New VBLibrary.VB6SSTab
		Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.Frame10 = New VBLibrary.VB6Frame
		Me.txValAnualMinimo = New VBLibrary.VB6TextBox
		Me.Label17 = New VBLibrary.VB6Label
		Me.Frame7 = New VBLibrary.VB6Frame
		Me.txVal = New VBLibrary.VB6TextBox
		Me.Label2 = New VBLibrary.VB6Label
		Me.Label16 = New VBLibrary.VB6Label
		Me.Frame8 = New VBLibrary.VB6Frame
		Me.opTpProc_000 = New VBLibrary.VB6OptionButton
		Me.opTpProc_001 = New VBLibrary.VB6OptionButton
		Me.chkGlobal = New VBLibrary.VB6CheckBox
		Me.chkProcUnif = New VBLibrary.VB6CheckBox
		Me.txeAnoRef = New VBLibrary.VB6MaskEdBox
		Me.Frame2 = New VBLibrary.VB6Frame
		Me.opSitEst_003 = New VBLibrary.VB6OptionButton
		Me.opSitEst_001 = New VBLibrary.VB6OptionButton
		Me.opSitEst_000 = New VBLibrary.VB6OptionButton
		Me.Frame1 = New VBLibrary.VB6Frame
		Me.opRegRec_001 = New VBLibrary.VB6OptionButton
		Me.opRegRec_000 = New VBLibrary.VB6OptionButton
		Me.Label3 = New VBLibrary.VB6Label
		Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage
		Me.Frame5 = New VBLibrary.VB6Frame
		Me.opNatDecl_008 = New VBLibrary.VB6OptionButton
		Me.opNatDecl_000 = New VBLibrary.VB6OptionButton
		Me.opNatDecl_001 = New VBLibrary.VB6OptionButton
		Me.opNatDecl_002 = New VBLibrary.VB6OptionButton
		Me.opNatDecl_003 = New VBLibrary.VB6OptionButton
		Me.opNatDecl_004 = New VBLibrary.VB6OptionButton
		Me.chkIdPlanoPrivAssistSaude = New VBLibrary.VB6CheckBox
		Me.chkIdTitServNotasRegistros = New VBLibrary.VB6CheckBox
		Me.chkIdSocioOstensivo = New VBLibrary.VB6CheckBox
		Me.chkTratamAbono = New VBLibrary.VB6CheckBox
		Me.chkDeclPlanoSaudeGeral = New VBLibrary.VB6CheckBox
		Me.chkIdPagtosRefOlimpiada = New VBLibrary.VB6CheckBox
		Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage
		Me.Frame3 = New VBLibrary.VB6Frame
		Me.opMgDest_002 = New VBLibrary.VB6OptionButton
		Me.opMgDest_001 = New VBLibrary.VB6OptionButton
		Me.opMgDest_000 = New VBLibrary.VB6OptionButton
		Me.Frame9 = New VBLibrary.VB6Frame
		Me.txNroRecibo = New VBLibrary.VB6TextBox
		Me.Label12 = New VBLibrary.VB6Label
		Me.Label13 = New VBLibrary.VB6Label
		Me.Frame12 = New VBLibrary.VB6Frame
		Me.opGrupo_000 = New VBLibrary.VB6OptionButton
		Me.opGrupo_001 = New VBLibrary.VB6OptionButton
		Me.cmdPLst_004 = New VBLibrary.VB6CommandButton
		Me.txDenomGrupo = New VBLibrary.VB6TextBox
		Me.SSTab1_TabPage3 = New System.Windows.Forms.TabPage
		Me.Label9 = New VBLibrary.VB6Label
		Me.Label8 = New VBLibrary.VB6Label
		Me.Label6 = New VBLibrary.VB6Label
		Me.Label7 = New VBLibrary.VB6Label
		Me.Label5 = New VBLibrary.VB6Label
		Me.Label4 = New VBLibrary.VB6Label
		Me.txeCPF = New VBLibrary.VB6MaskEdBox
		Me.txEmailResp = New VBLibrary.VB6TextBox
		Me.txFax = New VBLibrary.VB6TextBox
		Me.txRamalResp = New VBLibrary.VB6TextBox
		Me.txTel = New VBLibrary.VB6TextBox
		Me.txNomeResp = New VBLibrary.VB6TextBox
		Me.SSTab1_TabPage4 = New System.Windows.Forms.TabPage
		Me.Frame4 = New VBLibrary.VB6Frame
		Me.opSitDecl_000 = New VBLibrary.VB6OptionButton
		Me.opSitDecl_001 = New VBLibrary.VB6OptionButton
		Me.opSitDecl_002 = New VBLibrary.VB6OptionButton
		Me.opSitDecl_003 = New VBLibrary.VB6OptionButton
		Me.txeDataEvento = New VBLibrary.VB6MaskEdBox
		Me.Label14 = New VBLibrary.VB6Label
		Me.Frame6 = New VBLibrary.VB6Frame
		Me.txeCpfRespEst = New VBLibrary.VB6MaskEdBox
		Me.Label10 = New VBLibrary.VB6Label
		Me.Label11 = New VBLibrary.VB6Label
		Me.CMDialog1_old = New VBLibrary.VB6CommonDialog
		Me.cmdRelEsp = New VBLibrary.VB6CommandButton
		Me.cmdGera = New VBLibrary.VB6CommandButton
		Me.CRTBAR1 = New CRToolBar80.CRTBAR
		Me.PL1 = New CRPLst80.PL
		Me.Label15 = New VBLibrary.VB6Label
		Me.Label1 = New VBLibrary.VB6Label
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Picture1.SuspendLayout()
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SSTab1.SuspendLayout()
		Me.SSTab1_TabPage0.SuspendLayout()
		Me.Frame10.SuspendLayout()
		Me.Frame7.SuspendLayout()
		Me.Frame8.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SSTab1_TabPage1.SuspendLayout()
		Me.Frame5.SuspendLayout()
		Me.SSTab1_TabPage2.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.Frame9.SuspendLayout()
		Me.Frame12.SuspendLayout()
		Me.SSTab1_TabPage3.SuspendLayout()
		Me.SSTab1_TabPage4.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame6.SuspendLayout()
		CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'txNRegistros
		'
		Me.txNRegistros.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txNRegistros.Location = New System.Drawing.Point(8, 417)
		Me.txNRegistros.MaxLength = 18
		Me.txNRegistros.Name = "txNRegistros"
		Me.txNRegistros.Size = New System.Drawing.Size(125, 20)
		Me.txNRegistros.TabIndex = 78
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
		Me.Picture1.Size = New System.Drawing.Size(566, 49)
		Me.Picture1.TabIndex = 57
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
		Me.lblTitulo.Size = New System.Drawing.Size(365, 13)
		Me.lblTitulo.TabIndex = 58
		Me.lblTitulo.Text = "Declaração do Imposto de Renda Retido na Fonte - DIRF/RRA"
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
		Me.Label96.Size = New System.Drawing.Size(333, 13)
		Me.Label96.TabIndex = 59
		Me.Label96.Text = "Rotina de geração da DIRF para o ano-base 2016 (Contempla RRA)."
		'
		'chkExigSusp
		'
		Me.chkExigSusp.BackColor = System.Drawing.SystemColors.Control
		Me.chkExigSusp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkExigSusp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkExigSusp.Location = New System.Drawing.Point(8, 381)
		Me.chkExigSusp.Name = "chkExigSusp"
		Me.chkExigSusp.Size = New System.Drawing.Size(173, 17)
		Me.chkExigSusp.TabIndex = 56
		Me.chkExigSusp.Text = "DIRF Exigibilidade Suspensa"
		Me.ToolTip1.SetToolTip(Me.chkExigSusp, "Esta opção gera a DIRF somente com os redimentos cujo IRRF está com a exigibilida" & _
				"de suspensa, depende de orientações especiais para seu uso.")
		Me.chkExigSusp.UseVisualStyleBackColor = False
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage3)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage4)
		Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(62, 20)
		Me.SSTab1.Location = New System.Drawing.Point(8, 92)
		Me.SSTab1.Multiline = True
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.ShowToolTips = True
		Me.SSTab1.Size = New System.Drawing.Size(549, 286)
		Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
		Me.SSTab1.Tab = 0
		Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
		Me.SSTab1.TabIndex = 4
		Me.SSTab1.TabMaxWidth = 0
		'
		'SSTab1_TabPage0
		'
		Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage0.Controls.Add(Me.Frame10)
		Me.SSTab1_TabPage0.Controls.Add(Me.Frame7)
		Me.SSTab1_TabPage0.Controls.Add(Me.Frame8)
		Me.SSTab1_TabPage0.Controls.Add(Me.chkGlobal)
		Me.SSTab1_TabPage0.Controls.Add(Me.chkProcUnif)
		Me.SSTab1_TabPage0.Controls.Add(Me.txeAnoRef)
		Me.SSTab1_TabPage0.Controls.Add(Me.Frame2)
		Me.SSTab1_TabPage0.Controls.Add(Me.Frame1)
		Me.SSTab1_TabPage0.Controls.Add(Me.Label3)
		Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 24)
		Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
		Me.SSTab1_TabPage0.Size = New System.Drawing.Size(541, 258)
		Me.SSTab1_TabPage0.TabIndex = 0
		Me.SSTab1_TabPage0.Text = "Geral"
		'
		'Frame10
		'
		Me.Frame10.BackColor = System.Drawing.SystemColors.Control
		Me.Frame10.Controls.Add(Me.txValAnualMinimo)
		Me.Frame10.Controls.Add(Me.Label17)
		Me.Frame10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame10.Location = New System.Drawing.Point(12, 204)
		Me.Frame10.Name = "Frame10"
		Me.Frame10.Size = New System.Drawing.Size(525, 49)
		Me.Frame10.TabIndex = 73
		Me.Frame10.TabStop = False
		Me.Frame10.Text = "Valor Anual Mínimo de Rendimentos para Apresentação de Decl. do Imposto sobre a R" & _
			"enda da P. Física."
		'
		'txValAnualMinimo
		'
		Me.txValAnualMinimo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txValAnualMinimo.Location = New System.Drawing.Point(12, 20)
		Me.txValAnualMinimo.MaxLength = 18
		Me.txValAnualMinimo.Name = "txValAnualMinimo"
		Me.txValAnualMinimo.Size = New System.Drawing.Size(89, 20)
		Me.txValAnualMinimo.TabIndex = 74
		'
		'Label17
		'
		Me.Label17.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
		Me.Label17.BackColor = System.Drawing.SystemColors.Window
		Me.Label17.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label17.ForeColor = System.Drawing.Color.Blue
		Me.Label17.Location = New System.Drawing.Point(116, 16)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(404, 26)
		Me.Label17.TabIndex = 75
		Me.Label17.Text = "Valor a partir do qual o beneficiário é informado mesmo sem ter retenção de IR no" & _
			" ano, além de outras verificações envolvendo este valor."
		'
		'Frame7
		'
		Me.Frame7.BackColor = System.Drawing.SystemColors.Control
		Me.Frame7.Controls.Add(Me.txVal)
		Me.Frame7.Controls.Add(Me.Label2)
		Me.Frame7.Controls.Add(Me.Label16)
		Me.Frame7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame7.Location = New System.Drawing.Point(12, 138)
		Me.Frame7.Name = "Frame7"
		Me.Frame7.Size = New System.Drawing.Size(525, 61)
		Me.Frame7.TabIndex = 69
		Me.Frame7.TabStop = False
		Me.Frame7.Text = "Valor Limite para Declaração (Códigos 0588 e 3208)"
		'
		'txVal
		'
		Me.txVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txVal.Location = New System.Drawing.Point(12, 20)
		Me.txVal.MaxLength = 18
		Me.txVal.Name = "txVal"
		Me.txVal.Size = New System.Drawing.Size(89, 20)
		Me.txVal.TabIndex = 70
		'
		'Label2
		'
		Me.Label2.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
		Me.Label2.BackColor = System.Drawing.SystemColors.Window
		Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.Color.Blue
		Me.Label2.Location = New System.Drawing.Point(116, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(401, 13)
		Me.Label2.TabIndex = 72
		Me.Label2.Text = "Trabalho não assalariado (sem vínculo empregatício) , aluguéis e royalties."
		'
		'Label16
		'
		Me.Label16.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
		Me.Label16.BackColor = System.Drawing.SystemColors.Window
		Me.Label16.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label16.ForeColor = System.Drawing.Color.Blue
		Me.Label16.Location = New System.Drawing.Point(116, 32)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(404, 28)
		Me.Label16.TabIndex = 71
		Me.Label16.Text = "Valor acima do qual o beneficiário é informado mesmo sem ter retenção de IR no an" & _
			"o."
		'
		'Frame8
		'
		Me.Frame8.BackColor = System.Drawing.SystemColors.Control
		Me.Frame8.Controls.Add(Me.opTpProc_000)
		Me.Frame8.Controls.Add(Me.opTpProc_001)
		Me.Frame8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame8.Location = New System.Drawing.Point(175, 8)
		Me.Frame8.Name = "Frame8"
		Me.Frame8.Size = New System.Drawing.Size(104, 63)
		Me.Frame8.TabIndex = 31
		Me.Frame8.TabStop = False
		Me.Frame8.Text = "Processamento"
		'
		'opTpProc_000
		'
		Me.opTpProc_000.BackColor = System.Drawing.SystemColors.Control
		Me.opTpProc_000.Checked = True
		Me.opTpProc_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opTpProc_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opTpProc_000.Location = New System.Drawing.Point(8, 20)
		Me.opTpProc_000.Name = "opTpProc_000"
		Me.opTpProc_000.Size = New System.Drawing.Size(82, 18)
		Me.opTpProc_000.TabIndex = 33
		Me.opTpProc_000.TabStop = True
		Me.opTpProc_000.Text = "Empresa"
		Me.ToolTip1.SetToolTip(Me.opTpProc_000, "Procedimento padrão")
		Me.opTpProc_000.UseVisualStyleBackColor = False
		'
		'opTpProc_001
		'
		Me.opTpProc_001.BackColor = System.Drawing.SystemColors.Control
		Me.opTpProc_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opTpProc_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opTpProc_001.Location = New System.Drawing.Point(8, 39)
		Me.opTpProc_001.Name = "opTpProc_001"
		Me.opTpProc_001.Size = New System.Drawing.Size(89, 19)
		Me.opTpProc_001.TabIndex = 32
		Me.opTpProc_001.TabStop = True
		Me.opTpProc_001.Text = "Filial Empresa"
		Me.ToolTip1.SetToolTip(Me.opTpProc_001, "Cada filial é tratada como se fosse uma empresa.")
		Me.opTpProc_001.UseVisualStyleBackColor = False
		'
		'chkGlobal
		'
		Me.chkGlobal.BackColor = System.Drawing.SystemColors.Control
		Me.chkGlobal.Enabled = False
		Me.chkGlobal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkGlobal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkGlobal.Location = New System.Drawing.Point(12, 42)
		Me.chkGlobal.Name = "chkGlobal"
		Me.chkGlobal.Size = New System.Drawing.Size(133, 17)
		Me.chkGlobal.TabIndex = 30
		Me.chkGlobal.Text = "Processamento Global"
		Me.ToolTip1.SetToolTip(Me.chkGlobal, "A opção de geração da DIRF para todas as empresas do Cadastro de Empresas está de" & _
				"sativado uma vez que cada empresa resulta em um arquivo próprio.")
		Me.chkGlobal.UseVisualStyleBackColor = False
		Me.chkGlobal.Visible = False
		'
		'chkProcUnif
		'
		Me.chkProcUnif.BackColor = System.Drawing.SystemColors.Control
		Me.chkProcUnif.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkProcUnif.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkProcUnif.Location = New System.Drawing.Point(12, 58)
		Me.chkProcUnif.Name = "chkProcUnif"
		Me.chkProcUnif.Size = New System.Drawing.Size(165, 17)
		Me.chkProcUnif.TabIndex = 29
		Me.chkProcUnif.Text = "Processo Unificação Empresa"
		Me.ToolTip1.SetToolTip(Me.chkProcUnif, "Esta opção unifica a empresa que eventualmente esteja separada em mais de um códi" & _
				"go de empresa.")
		Me.chkProcUnif.UseVisualStyleBackColor = False
		'
		'txeAnoRef
		'
		Me.txeAnoRef.AllowPromptAsInput = False
		Me.txeAnoRef.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeAnoRef.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeAnoRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeAnoRef.Format = "####"
		Me.txeAnoRef.HidePromptOnLeave = True
		Me.txeAnoRef.Location = New System.Drawing.Point(76, 18)
		Me.txeAnoRef.Name = "txeAnoRef"
		Me.txeAnoRef.ResetOnPrompt = False
		Me.txeAnoRef.ResetOnSpace = False
		Me.txeAnoRef.Size = New System.Drawing.Size(57, 20)
		Me.txeAnoRef.TabIndex = 0
		Me.txeAnoRef.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.opSitEst_003)
		Me.Frame2.Controls.Add(Me.opSitEst_001)
		Me.Frame2.Controls.Add(Me.opSitEst_000)
		Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(12, 77)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Size = New System.Drawing.Size(525, 58)
		Me.Frame2.TabIndex = 8
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Situação dos Estabelecimentos da Empresa"
		'
		'opSitEst_003
		'
		Me.opSitEst_003.BackColor = System.Drawing.SystemColors.Control
		Me.opSitEst_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitEst_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitEst_003.Location = New System.Drawing.Point(12, 36)
		Me.opSitEst_003.Name = "opSitEst_003"
		Me.opSitEst_003.Size = New System.Drawing.Size(469, 17)
		Me.opSitEst_003.TabIndex = 11
		Me.opSitEst_003.TabStop = True
		Me.opSitEst_003.Text = "Estabelecimentos com Situação Diferenciada (Conforme Parâmetro 15 - Parâmetros d" & _
			"a Filial)"
		Me.opSitEst_003.UseVisualStyleBackColor = False
		'
		'opSitEst_001
		'
		Me.opSitEst_001.BackColor = System.Drawing.SystemColors.Control
		Me.opSitEst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitEst_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitEst_001.Location = New System.Drawing.Point(280, 20)
		Me.opSitEst_001.Name = "opSitEst_001"
		Me.opSitEst_001.Size = New System.Drawing.Size(105, 17)
		Me.opSitEst_001.TabIndex = 10
		Me.opSitEst_001.TabStop = True
		Me.opSitEst_001.Text = "- R - Retificadora"
		Me.opSitEst_001.UseVisualStyleBackColor = False
		'
		'opSitEst_000
		'
		Me.opSitEst_000.BackColor = System.Drawing.SystemColors.Control
		Me.opSitEst_000.Checked = True
		Me.opSitEst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitEst_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitEst_000.Location = New System.Drawing.Point(12, 20)
		Me.opSitEst_000.Name = "opSitEst_000"
		Me.opSitEst_000.Size = New System.Drawing.Size(169, 17)
		Me.opSitEst_000.TabIndex = 9
		Me.opSitEst_000.TabStop = True
		Me.opSitEst_000.Text = "- O - Original (Primeira entrega)"
		Me.opSitEst_000.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.opRegRec_001)
		Me.Frame1.Controls.Add(Me.opRegRec_000)
		Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(287, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(249, 63)
		Me.Frame1.TabIndex = 5
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Regime de Recolhimento"
		'
		'opRegRec_001
		'
		Me.opRegRec_001.BackColor = System.Drawing.SystemColors.Control
		Me.opRegRec_001.Checked = True
		Me.opRegRec_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opRegRec_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opRegRec_001.Location = New System.Drawing.Point(12, 39)
		Me.opRegRec_001.Name = "opRegRec_001"
		Me.opRegRec_001.Size = New System.Drawing.Size(237, 17)
		Me.opRegRec_001.TabIndex = 7
		Me.opRegRec_001.TabStop = True
		Me.opRegRec_001.Text = "Centralizado (Conforme parâmetro de filial 14)"
		Me.opRegRec_001.UseVisualStyleBackColor = False
		'
		'opRegRec_000
		'
		Me.opRegRec_000.BackColor = System.Drawing.SystemColors.Control
		Me.opRegRec_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opRegRec_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opRegRec_000.Location = New System.Drawing.Point(12, 20)
		Me.opRegRec_000.Name = "opRegRec_000"
		Me.opRegRec_000.Size = New System.Drawing.Size(221, 17)
		Me.opRegRec_000.TabIndex = 6
		Me.opRegRec_000.TabStop = True
		Me.opRegRec_000.Text = "Descentralizado (Filiais individualizadas)"
		Me.opRegRec_000.UseVisualStyleBackColor = False
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(20, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(53, 13)
		Me.Label3.TabIndex = 28
		Me.Label3.Text = "Ano Base"
		'
		'SSTab1_TabPage1
		'
		Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage1.Controls.Add(Me.Frame5)
		Me.SSTab1_TabPage1.Controls.Add(Me.chkIdPlanoPrivAssistSaude)
		Me.SSTab1_TabPage1.Controls.Add(Me.chkIdTitServNotasRegistros)
		Me.SSTab1_TabPage1.Controls.Add(Me.chkIdSocioOstensivo)
		Me.SSTab1_TabPage1.Controls.Add(Me.chkTratamAbono)
		Me.SSTab1_TabPage1.Controls.Add(Me.chkDeclPlanoSaudeGeral)
		Me.SSTab1_TabPage1.Controls.Add(Me.chkIdPagtosRefOlimpiada)
		Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 24)
		Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
		Me.SSTab1_TabPage1.Size = New System.Drawing.Size(541, 258)
		Me.SSTab1_TabPage1.TabIndex = 1
		Me.SSTab1_TabPage1.Text = "Tipo Declarante"
		'
		'Frame5
		'
		Me.Frame5.BackColor = System.Drawing.SystemColors.Control
		Me.Frame5.Controls.Add(Me.opNatDecl_008)
		Me.Frame5.Controls.Add(Me.opNatDecl_000)
		Me.Frame5.Controls.Add(Me.opNatDecl_001)
		Me.Frame5.Controls.Add(Me.opNatDecl_002)
		Me.Frame5.Controls.Add(Me.opNatDecl_003)
		Me.Frame5.Controls.Add(Me.opNatDecl_004)
		Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame5.Location = New System.Drawing.Point(12, 8)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.Size = New System.Drawing.Size(525, 121)
		Me.Frame5.TabIndex = 34
		Me.Frame5.TabStop = False
		Me.Frame5.Text = "Natureza Declarante"
		'
		'opNatDecl_008
		'
		Me.opNatDecl_008.BackColor = System.Drawing.SystemColors.Control
		Me.opNatDecl_008.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opNatDecl_008.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opNatDecl_008.Location = New System.Drawing.Point(12, 100)
		Me.opNatDecl_008.Name = "opNatDecl_008"
		Me.opNatDecl_008.Size = New System.Drawing.Size(341, 17)
		Me.opNatDecl_008.TabIndex = 55
		Me.opNatDecl_008.TabStop = True
		Me.opNatDecl_008.Text = "Entidade com Alteração de Natureza Jurídica (Uso Restrito)"
		Me.opNatDecl_008.UseVisualStyleBackColor = False
		'
		'opNatDecl_000
		'
		Me.opNatDecl_000.BackColor = System.Drawing.SystemColors.Control
		Me.opNatDecl_000.Checked = True
		Me.opNatDecl_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opNatDecl_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opNatDecl_000.Location = New System.Drawing.Point(12, 20)
		Me.opNatDecl_000.Name = "opNatDecl_000"
		Me.opNatDecl_000.Size = New System.Drawing.Size(485, 17)
		Me.opNatDecl_000.TabIndex = 39
		Me.opNatDecl_000.TabStop = True
		Me.opNatDecl_000.Text = "Pessoa Jurídica de Direito Privado"
		Me.opNatDecl_000.UseVisualStyleBackColor = False
		'
		'opNatDecl_001
		'
		Me.opNatDecl_001.BackColor = System.Drawing.SystemColors.Control
		Me.opNatDecl_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opNatDecl_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opNatDecl_001.Location = New System.Drawing.Point(12, 36)
		Me.opNatDecl_001.Name = "opNatDecl_001"
		Me.opNatDecl_001.Size = New System.Drawing.Size(397, 17)
		Me.opNatDecl_001.TabIndex = 38
		Me.opNatDecl_001.TabStop = True
		Me.opNatDecl_001.Text = "Órgãos, Autarquias e Fundações da Administração Pública Federal"
		Me.opNatDecl_001.UseVisualStyleBackColor = False
		'
		'opNatDecl_002
		'
		Me.opNatDecl_002.BackColor = System.Drawing.SystemColors.Control
		Me.opNatDecl_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opNatDecl_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opNatDecl_002.Location = New System.Drawing.Point(12, 52)
		Me.opNatDecl_002.Name = "opNatDecl_002"
		Me.opNatDecl_002.Size = New System.Drawing.Size(501, 17)
		Me.opNatDecl_002.TabIndex = 37
		Me.opNatDecl_002.TabStop = True
		Me.opNatDecl_002.Text = "Órgãos, Autarquias e Fundações da Administração Pública Estadual, Municipal ou do" & _
			" Distrito Federal"
		Me.opNatDecl_002.UseVisualStyleBackColor = False
		'
		'opNatDecl_003
		'
		Me.opNatDecl_003.BackColor = System.Drawing.SystemColors.Control
		Me.opNatDecl_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opNatDecl_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opNatDecl_003.Location = New System.Drawing.Point(12, 68)
		Me.opNatDecl_003.Name = "opNatDecl_003"
		Me.opNatDecl_003.Size = New System.Drawing.Size(333, 17)
		Me.opNatDecl_003.TabIndex = 36
		Me.opNatDecl_003.TabStop = True
		Me.opNatDecl_003.Text = "Empresa Pública ou Sociedade de Economia Mista Federal"
		Me.opNatDecl_003.UseVisualStyleBackColor = False
		'
		'opNatDecl_004
		'
		Me.opNatDecl_004.BackColor = System.Drawing.SystemColors.Control
		Me.opNatDecl_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opNatDecl_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opNatDecl_004.Location = New System.Drawing.Point(12, 84)
		Me.opNatDecl_004.Name = "opNatDecl_004"
		Me.opNatDecl_004.Size = New System.Drawing.Size(501, 17)
		Me.opNatDecl_004.TabIndex = 35
		Me.opNatDecl_004.TabStop = True
		Me.opNatDecl_004.Text = "Empresa Pública ou Sociedade de Economia Mista Estadual, Municipal ou do Distrito" & _
			" Federal"
		Me.opNatDecl_004.UseVisualStyleBackColor = False
		'
		'chkIdPlanoPrivAssistSaude
		'
		Me.chkIdPlanoPrivAssistSaude.BackColor = System.Drawing.SystemColors.Control
		Me.chkIdPlanoPrivAssistSaude.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkIdPlanoPrivAssistSaude.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkIdPlanoPrivAssistSaude.Location = New System.Drawing.Point(8, 132)
		Me.chkIdPlanoPrivAssistSaude.Name = "chkIdPlanoPrivAssistSaude"
		Me.chkIdPlanoPrivAssistSaude.Size = New System.Drawing.Size(497, 17)
		Me.chkIdPlanoPrivAssistSaude.TabIndex = 66
		Me.chkIdPlanoPrivAssistSaude.Text = "Indicador de Plano Privado de Assistência à Saúde - Coletivo Empresarial"
		Me.chkIdPlanoPrivAssistSaude.UseVisualStyleBackColor = False
		'
		'chkIdTitServNotasRegistros
		'
		Me.chkIdTitServNotasRegistros.BackColor = System.Drawing.SystemColors.Control
		Me.chkIdTitServNotasRegistros.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkIdTitServNotasRegistros.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkIdTitServNotasRegistros.Location = New System.Drawing.Point(8, 192)
		Me.chkIdTitServNotasRegistros.Name = "chkIdTitServNotasRegistros"
		Me.chkIdTitServNotasRegistros.Size = New System.Drawing.Size(393, 17)
		Me.chkIdTitServNotasRegistros.TabIndex = 67
		Me.chkIdTitServNotasRegistros.Text = "Indicador de Titular de Serviços Notariais e de Registros (PF)"
		Me.chkIdTitServNotasRegistros.UseVisualStyleBackColor = False
		'
		'chkIdSocioOstensivo
		'
		Me.chkIdSocioOstensivo.BackColor = System.Drawing.SystemColors.Control
		Me.chkIdSocioOstensivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkIdSocioOstensivo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkIdSocioOstensivo.Location = New System.Drawing.Point(8, 172)
		Me.chkIdSocioOstensivo.Name = "chkIdSocioOstensivo"
		Me.chkIdSocioOstensivo.Size = New System.Drawing.Size(497, 17)
		Me.chkIdSocioOstensivo.TabIndex = 68
		Me.chkIdSocioOstensivo.Text = "Indicador de Sócio Ostensivo Responsável por Sociedade em Conta de Participação -" & _
			" SCP (PJ)"
		Me.chkIdSocioOstensivo.UseVisualStyleBackColor = False
		'
		'chkTratamAbono
		'
		Me.chkTratamAbono.BackColor = System.Drawing.SystemColors.Control
		Me.chkTratamAbono.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTratamAbono.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTratamAbono.Location = New System.Drawing.Point(8, 232)
		Me.chkTratamAbono.Name = "chkTratamAbono"
		Me.chkTratamAbono.Size = New System.Drawing.Size(519, 17)
		Me.chkTratamAbono.TabIndex = 76
		Me.chkTratamAbono.Text = "Declara Abono Pecuniário Somente se o Colaborador se enquadrar nos Limites e Exig" & _
			"ências da DIRF"
		Me.ToolTip1.SetToolTip(Me.chkTratamAbono, resources.GetString("chkTratamAbono.ToolTip"))
		Me.chkTratamAbono.UseVisualStyleBackColor = False
		'
		'chkDeclPlanoSaudeGeral
		'
		Me.chkDeclPlanoSaudeGeral.BackColor = System.Drawing.SystemColors.Control
		Me.chkDeclPlanoSaudeGeral.Checked = True
		Me.chkDeclPlanoSaudeGeral.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkDeclPlanoSaudeGeral.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDeclPlanoSaudeGeral.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDeclPlanoSaudeGeral.Location = New System.Drawing.Point(8, 152)
		Me.chkDeclPlanoSaudeGeral.Name = "chkDeclPlanoSaudeGeral"
		Me.chkDeclPlanoSaudeGeral.Size = New System.Drawing.Size(529, 17)
		Me.chkDeclPlanoSaudeGeral.TabIndex = 77
		Me.chkDeclPlanoSaudeGeral.Text = "Declara Inclusive os Beneficiários de Planos de Saúde cujos Rendimentos não Preci" & _
			"sariam ser Declarados"
		Me.ToolTip1.SetToolTip(Me.chkDeclPlanoSaudeGeral, resources.GetString("chkDeclPlanoSaudeGeral.ToolTip"))
		Me.chkDeclPlanoSaudeGeral.UseVisualStyleBackColor = False
		'
		'chkIdPagtosRefOlimpiada
		'
		Me.chkIdPagtosRefOlimpiada.BackColor = System.Drawing.SystemColors.Control
		Me.chkIdPagtosRefOlimpiada.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkIdPagtosRefOlimpiada.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkIdPagtosRefOlimpiada.Location = New System.Drawing.Point(8, 212)
		Me.chkIdPagtosRefOlimpiada.Name = "chkIdPagtosRefOlimpiada"
		Me.chkIdPagtosRefOlimpiada.Size = New System.Drawing.Size(505, 17)
		Me.chkIdPagtosRefOlimpiada.TabIndex = 80
		Me.chkIdPagtosRefOlimpiada.Text = "Indicador de Pagamentos Referentes aos Jogos Olímpicos e Paralímpicos de 2016"
		Me.chkIdPagtosRefOlimpiada.UseVisualStyleBackColor = False
		'
		'SSTab1_TabPage2
		'
		Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage2.Controls.Add(Me.Frame3)
		Me.SSTab1_TabPage2.Controls.Add(Me.Frame9)
		Me.SSTab1_TabPage2.Controls.Add(Me.Frame12)
		Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 24)
		Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
		Me.SSTab1_TabPage2.Size = New System.Drawing.Size(541, 258)
		Me.SSTab1_TabPage2.TabIndex = 2
		Me.SSTab1_TabPage2.Text = "Meio Magnético Destino"
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.opMgDest_002)
		Me.Frame3.Controls.Add(Me.opMgDest_001)
		Me.Frame3.Controls.Add(Me.opMgDest_000)
		Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(12, 24)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Size = New System.Drawing.Size(321, 101)
		Me.Frame3.TabIndex = 24
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Assinale o meio magnético para geração"
		'
		'opMgDest_002
		'
		Me.opMgDest_002.BackColor = System.Drawing.SystemColors.Control
		Me.opMgDest_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opMgDest_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opMgDest_002.Location = New System.Drawing.Point(12, 72)
		Me.opMgDest_002.Name = "opMgDest_002"
		Me.opMgDest_002.Size = New System.Drawing.Size(257, 17)
		Me.opMgDest_002.TabIndex = 27
		Me.opMgDest_002.TabStop = True
		Me.opMgDest_002.Text = "Disco Removível (Disquetes de 3 1/2 - 1,44 Mb)"
		Me.opMgDest_002.UseVisualStyleBackColor = False
		'
		'opMgDest_001
		'
		Me.opMgDest_001.BackColor = System.Drawing.SystemColors.Control
		Me.opMgDest_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opMgDest_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opMgDest_001.Location = New System.Drawing.Point(12, 48)
		Me.opMgDest_001.Name = "opMgDest_001"
		Me.opMgDest_001.Size = New System.Drawing.Size(301, 17)
		Me.opMgDest_001.TabIndex = 26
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
		Me.opMgDest_000.Location = New System.Drawing.Point(12, 24)
		Me.opMgDest_000.Name = "opMgDest_000"
		Me.opMgDest_000.Size = New System.Drawing.Size(161, 17)
		Me.opMgDest_000.TabIndex = 25
		Me.opMgDest_000.TabStop = True
		Me.opMgDest_000.Text = "Disco Rígido (Arquivo único)"
		Me.opMgDest_000.UseVisualStyleBackColor = False
		'
		'Frame9
		'
		Me.Frame9.BackColor = System.Drawing.SystemColors.Control
		Me.Frame9.Controls.Add(Me.txNroRecibo)
		Me.Frame9.Controls.Add(Me.Label12)
		Me.Frame9.Controls.Add(Me.Label13)
		Me.Frame9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame9.Location = New System.Drawing.Point(340, 24)
		Me.Frame9.Name = "Frame9"
		Me.Frame9.Size = New System.Drawing.Size(197, 101)
		Me.Frame9.TabIndex = 40
		Me.Frame9.TabStop = False
		Me.Frame9.Text = "Nro. do Rec da Última Declaração"
		'
		'txNroRecibo
		'
		Me.txNroRecibo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txNroRecibo.Location = New System.Drawing.Point(16, 36)
		Me.txNroRecibo.MaxLength = 12
		Me.txNroRecibo.Name = "txNroRecibo"
		Me.txNroRecibo.Size = New System.Drawing.Size(133, 20)
		Me.txNroRecibo.TabIndex = 41
		'
		'Label12
		'
		Me.Label12.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
		Me.Label12.BackColor = System.Drawing.SystemColors.Window
		Me.Label12.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.ForeColor = System.Drawing.Color.Blue
		Me.Label12.Location = New System.Drawing.Point(12, 60)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(169, 30)
		Me.Label12.TabIndex = 43
		Me.Label12.Text = "Somente para declaração retificadora a partir de 2002."
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(16, 20)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(64, 13)
		Me.Label13.TabIndex = 42
		Me.Label13.Text = "Nro. Recibo"
		'
		'Frame12
		'
		Me.Frame12.BackColor = System.Drawing.SystemColors.Control
		Me.Frame12.Controls.Add(Me.opGrupo_000)
		Me.Frame12.Controls.Add(Me.opGrupo_001)
		Me.Frame12.Controls.Add(Me.cmdPLst_004)
		Me.Frame12.Controls.Add(Me.txDenomGrupo)
		Me.Frame12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame12.Location = New System.Drawing.Point(12, 136)
		Me.Frame12.Name = "Frame12"
		Me.Frame12.Size = New System.Drawing.Size(257, 94)
		Me.Frame12.TabIndex = 61
		Me.Frame12.TabStop = False
		Me.Frame12.Text = "Grupo de Rubricas Base da DIRF"
		'
		'opGrupo_000
		'
		Me.opGrupo_000.BackColor = System.Drawing.SystemColors.Control
		Me.opGrupo_000.Checked = True
		Me.opGrupo_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opGrupo_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opGrupo_000.Location = New System.Drawing.Point(12, 20)
		Me.opGrupo_000.Name = "opGrupo_000"
		Me.opGrupo_000.Size = New System.Drawing.Size(193, 17)
		Me.opGrupo_000.TabIndex = 65
		Me.opGrupo_000.TabStop = True
		Me.opGrupo_000.Text = "Grupo DIRF Padrão (Grupo 7)"
		Me.opGrupo_000.UseVisualStyleBackColor = False
		'
		'opGrupo_001
		'
		Me.opGrupo_001.BackColor = System.Drawing.SystemColors.Control
		Me.opGrupo_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opGrupo_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opGrupo_001.Location = New System.Drawing.Point(12, 40)
		Me.opGrupo_001.Name = "opGrupo_001"
		Me.opGrupo_001.Size = New System.Drawing.Size(233, 17)
		Me.opGrupo_001.TabIndex = 64
		Me.opGrupo_001.TabStop = True
		Me.opGrupo_001.Text = "Grupo Selecionado"
		Me.opGrupo_001.UseVisualStyleBackColor = False
		'
		'cmdPLst_004
		'
		Me.cmdPLst_004.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPLst_004.DisabledPicture = CType(resources.GetObject("cmdPLst_004.DisabledPicture"), System.Drawing.Image)
		Me.cmdPLst_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPLst_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPLst_004.Location = New System.Drawing.Point(221, 61)
		Me.cmdPLst_004.Name = "cmdPLst_004"
		Me.cmdPLst_004.Picture = CType(resources.GetObject("cmdPLst_004.Picture"), System.Drawing.Image)
		Me.cmdPLst_004.Size = New System.Drawing.Size(25, 22)
		Me.cmdPLst_004.TabIndex = 63
		Me.cmdPLst_004.Text = "..."
		Me.cmdPLst_004.UseVisualStyleBackColor = False
		'
		'txDenomGrupo
		'
		Me.txDenomGrupo.Enabled = False
		Me.txDenomGrupo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txDenomGrupo.Location = New System.Drawing.Point(25, 62)
		Me.txDenomGrupo.MaxLength = 50
		Me.txDenomGrupo.Name = "txDenomGrupo"
		Me.txDenomGrupo.Size = New System.Drawing.Size(193, 20)
		Me.txDenomGrupo.TabIndex = 62
		Me.txDenomGrupo.TabStop = False
		Me.txDenomGrupo.Text = " "
		'
		'SSTab1_TabPage3
		'
		Me.SSTab1_TabPage3.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage3.Controls.Add(Me.Label9)
		Me.SSTab1_TabPage3.Controls.Add(Me.Label8)
		Me.SSTab1_TabPage3.Controls.Add(Me.Label6)
		Me.SSTab1_TabPage3.Controls.Add(Me.Label7)
		Me.SSTab1_TabPage3.Controls.Add(Me.Label5)
		Me.SSTab1_TabPage3.Controls.Add(Me.Label4)
		Me.SSTab1_TabPage3.Controls.Add(Me.txeCPF)
		Me.SSTab1_TabPage3.Controls.Add(Me.txEmailResp)
		Me.SSTab1_TabPage3.Controls.Add(Me.txFax)
		Me.SSTab1_TabPage3.Controls.Add(Me.txRamalResp)
		Me.SSTab1_TabPage3.Controls.Add(Me.txTel)
		Me.SSTab1_TabPage3.Controls.Add(Me.txNomeResp)
		Me.SSTab1_TabPage3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage3.Location = New System.Drawing.Point(4, 24)
		Me.SSTab1_TabPage3.Name = "SSTab1_TabPage3"
		Me.SSTab1_TabPage3.Size = New System.Drawing.Size(541, 258)
		Me.SSTab1_TabPage3.TabIndex = 3
		Me.SSTab1_TabPage3.Text = "Responsável"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(24, 176)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(35, 13)
		Me.Label9.TabIndex = 17
		Me.Label9.Text = "E-mail"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(35, 148)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(24, 13)
		Me.Label8.TabIndex = 18
		Me.Label8.Text = "Fax"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(22, 120)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(37, 13)
		Me.Label6.TabIndex = 19
		Me.Label6.Text = "Ramal"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(10, 92)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(49, 13)
		Me.Label7.TabIndex = 20
		Me.Label7.Text = "Telefone"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(32, 64)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(27, 13)
		Me.Label5.TabIndex = 21
		Me.Label5.Text = "CPF"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(24, 36)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(35, 13)
		Me.Label4.TabIndex = 22
		Me.Label4.Text = "Nome"
		'
		'txeCPF
		'
		Me.txeCPF.AllowPromptAsInput = False
		Me.txeCPF.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeCPF.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeCPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeCPF.HidePromptOnLeave = True
		Me.txeCPF.Location = New System.Drawing.Point(64, 64)
		Me.txeCPF.Name = "txeCPF"
		Me.txeCPF.ResetOnPrompt = False
		Me.txeCPF.ResetOnSpace = False
		Me.txeCPF.Size = New System.Drawing.Size(129, 20)
		Me.txeCPF.TabIndex = 23
		Me.txeCPF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		'
		'txEmailResp
		'
		Me.txEmailResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txEmailResp.Location = New System.Drawing.Point(64, 176)
		Me.txEmailResp.MaxLength = 50
		Me.txEmailResp.Name = "txEmailResp"
		Me.txEmailResp.Size = New System.Drawing.Size(453, 20)
		Me.txEmailResp.TabIndex = 12
		'
		'txFax
		'
		Me.txFax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txFax.Location = New System.Drawing.Point(64, 148)
		Me.txFax.MaxLength = 15
		Me.txFax.Name = "txFax"
		Me.txFax.Size = New System.Drawing.Size(157, 20)
		Me.txFax.TabIndex = 13
		'
		'txRamalResp
		'
		Me.txRamalResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txRamalResp.Location = New System.Drawing.Point(64, 120)
		Me.txRamalResp.MaxLength = 6
		Me.txRamalResp.Name = "txRamalResp"
		Me.txRamalResp.Size = New System.Drawing.Size(64, 20)
		Me.txRamalResp.TabIndex = 14
		'
		'txTel
		'
		Me.txTel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txTel.Location = New System.Drawing.Point(64, 92)
		Me.txTel.MaxLength = 15
		Me.txTel.Name = "txTel"
		Me.txTel.Size = New System.Drawing.Size(133, 20)
		Me.txTel.TabIndex = 15
		'
		'txNomeResp
		'
		Me.txNomeResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txNomeResp.Location = New System.Drawing.Point(64, 36)
		Me.txNomeResp.MaxLength = 40
		Me.txNomeResp.Name = "txNomeResp"
		Me.txNomeResp.Size = New System.Drawing.Size(453, 20)
		Me.txNomeResp.TabIndex = 16
		'
		'SSTab1_TabPage4
		'
		Me.SSTab1_TabPage4.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage4.Controls.Add(Me.Frame4)
		Me.SSTab1_TabPage4.Controls.Add(Me.Frame6)
		Me.SSTab1_TabPage4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage4.Location = New System.Drawing.Point(4, 24)
		Me.SSTab1_TabPage4.Name = "SSTab1_TabPage4"
		Me.SSTab1_TabPage4.Size = New System.Drawing.Size(541, 258)
		Me.SSTab1_TabPage4.TabIndex = 4
		Me.SSTab1_TabPage4.Text = "Declaração"
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.opSitDecl_000)
		Me.Frame4.Controls.Add(Me.opSitDecl_001)
		Me.Frame4.Controls.Add(Me.opSitDecl_002)
		Me.Frame4.Controls.Add(Me.opSitDecl_003)
		Me.Frame4.Controls.Add(Me.txeDataEvento)
		Me.Frame4.Controls.Add(Me.Label14)
		Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(16, 24)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Size = New System.Drawing.Size(213, 149)
		Me.Frame4.TabIndex = 44
		Me.Frame4.TabStop = False
		Me.Frame4.Text = "Situação da Declaração"
		'
		'opSitDecl_000
		'
		Me.opSitDecl_000.BackColor = System.Drawing.SystemColors.Control
		Me.opSitDecl_000.Checked = True
		Me.opSitDecl_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitDecl_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitDecl_000.Location = New System.Drawing.Point(12, 20)
		Me.opSitDecl_000.Name = "opSitDecl_000"
		Me.opSitDecl_000.Size = New System.Drawing.Size(113, 17)
		Me.opSitDecl_000.TabIndex = 48
		Me.opSitDecl_000.TabStop = True
		Me.opSitDecl_000.Text = "Declaração Normal"
		Me.opSitDecl_000.UseVisualStyleBackColor = False
		'
		'opSitDecl_001
		'
		Me.opSitDecl_001.BackColor = System.Drawing.SystemColors.Control
		Me.opSitDecl_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitDecl_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitDecl_001.Location = New System.Drawing.Point(12, 36)
		Me.opSitDecl_001.Name = "opSitDecl_001"
		Me.opSitDecl_001.Size = New System.Drawing.Size(85, 21)
		Me.opSitDecl_001.TabIndex = 47
		Me.opSitDecl_001.TabStop = True
		Me.opSitDecl_001.Text = "Extinção"
		Me.opSitDecl_001.UseVisualStyleBackColor = False
		'
		'opSitDecl_002
		'
		Me.opSitDecl_002.BackColor = System.Drawing.SystemColors.Control
		Me.opSitDecl_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitDecl_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitDecl_002.Location = New System.Drawing.Point(12, 56)
		Me.opSitDecl_002.Name = "opSitDecl_002"
		Me.opSitDecl_002.Size = New System.Drawing.Size(69, 21)
		Me.opSitDecl_002.TabIndex = 46
		Me.opSitDecl_002.TabStop = True
		Me.opSitDecl_002.Text = "Espólio"
		Me.opSitDecl_002.UseVisualStyleBackColor = False
		'
		'opSitDecl_003
		'
		Me.opSitDecl_003.BackColor = System.Drawing.SystemColors.Control
		Me.opSitDecl_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.opSitDecl_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opSitDecl_003.Location = New System.Drawing.Point(12, 76)
		Me.opSitDecl_003.Name = "opSitDecl_003"
		Me.opSitDecl_003.Size = New System.Drawing.Size(153, 21)
		Me.opSitDecl_003.TabIndex = 45
		Me.opSitDecl_003.TabStop = True
		Me.opSitDecl_003.Text = "Saída Definitiva do País"
		Me.opSitDecl_003.UseVisualStyleBackColor = False
		'
		'txeDataEvento
		'
		Me.txeDataEvento.AllowPromptAsInput = False
		Me.txeDataEvento.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeDataEvento.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeDataEvento.Enabled = False
		Me.txeDataEvento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeDataEvento.HidePromptOnLeave = True
		Me.txeDataEvento.Location = New System.Drawing.Point(40, 116)
		Me.txeDataEvento.Mask = "##/##/####"
		Me.txeDataEvento.Name = "txeDataEvento"
		Me.txeDataEvento.ResetOnPrompt = False
		Me.txeDataEvento.ResetOnSpace = False
		Me.txeDataEvento.Size = New System.Drawing.Size(81, 20)
		Me.txeDataEvento.TabIndex = 49
		Me.txeDataEvento.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14.Location = New System.Drawing.Point(40, 100)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(82, 13)
		Me.Label14.TabIndex = 50
		Me.Label14.Text = "Data do Evento"
		'
		'Frame6
		'
		Me.Frame6.BackColor = System.Drawing.SystemColors.Control
		Me.Frame6.Controls.Add(Me.txeCpfRespEst)
		Me.Frame6.Controls.Add(Me.Label10)
		Me.Frame6.Controls.Add(Me.Label11)
		Me.Frame6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame6.Location = New System.Drawing.Point(244, 24)
		Me.Frame6.Name = "Frame6"
		Me.Frame6.Size = New System.Drawing.Size(293, 97)
		Me.Frame6.TabIndex = 51
		Me.Frame6.TabStop = False
		Me.Frame6.Text = "CPF Responsável perante CNPJ"
		'
		'txeCpfRespEst
		'
		Me.txeCpfRespEst.AllowPromptAsInput = False
		Me.txeCpfRespEst.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
		Me.txeCpfRespEst.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
		Me.txeCpfRespEst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txeCpfRespEst.HidePromptOnLeave = True
		Me.txeCpfRespEst.Location = New System.Drawing.Point(44, 20)
		Me.txeCpfRespEst.Name = "txeCpfRespEst"
		Me.txeCpfRespEst.ResetOnPrompt = False
		Me.txeCpfRespEst.ResetOnSpace = False
		Me.txeCpfRespEst.Size = New System.Drawing.Size(129, 20)
		Me.txeCpfRespEst.TabIndex = 52
		Me.txeCpfRespEst.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(16, 20)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(27, 13)
		Me.Label10.TabIndex = 54
		Me.Label10.Text = "CPF"
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.Color.Blue
		Me.Label11.Location = New System.Drawing.Point(16, 44)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(257, 42)
		Me.Label11.TabIndex = 53
		Me.Label11.Text = "Informe o CPF constante do cartão de identificação da pessoa responsável pela empr" & _
			"esa perante o CNPJ."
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
		'cmdRelEsp
		'
		Me.cmdRelEsp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRelEsp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRelEsp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRelEsp.Location = New System.Drawing.Point(364, 401)
		Me.cmdRelEsp.Name = "cmdRelEsp"
		Me.cmdRelEsp.Size = New System.Drawing.Size(185, 22)
		Me.cmdRelEsp.TabIndex = 2
		Me.cmdRelEsp.Text = "&Relatório Espelho DIRF"
		Me.cmdRelEsp.UseVisualStyleBackColor = False
		'
		'cmdGera
		'
		Me.cmdGera.BackColor = System.Drawing.SystemColors.Control
		Me.cmdGera.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdGera.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGera.Location = New System.Drawing.Point(224, 401)
		Me.cmdGera.Name = "cmdGera"
		Me.cmdGera.Size = New System.Drawing.Size(125, 22)
		Me.cmdGera.TabIndex = 1
		Me.cmdGera.Text = "&Geração DIRF"
		Me.cmdGera.UseVisualStyleBackColor = False
		'
		'CRTBAR1
		'
		Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
		Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
		Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
		Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CRTBAR1.Location = New System.Drawing.Point(0, 49)
		Me.CRTBAR1.Name = "CRTBAR1"
		Me.CRTBAR1.Size = New System.Drawing.Size(566, 39)
		Me.CRTBAR1.TabIndex = 60
		'
		'PL1
		'
		Me.PL1.BackColor = System.Drawing.SystemColors.Control
		Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PL1.InvisibleAtRuntime = True
		Me.PL1.KeyPreview = True
		Me.PL1.Location = New System.Drawing.Point(260, 381)
		Me.PL1.Name = "PL1"
		Me.PL1.Size = New System.Drawing.Size(22, 22)
		Me.PL1.TabIndex = 79
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(8, 401)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(134, 13)
		Me.Label15.TabIndex = 79
		Me.Label15.Text = "Monitora a partir n registros"
		'
		'Label1
		'
		Me.Label1.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.Blue
		Me.Label1.Location = New System.Drawing.Point(384, 381)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(142, 13)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Retrata última geração DIRF"
		'
		'f76Dirf2016RRA
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.FixedSingle
		Me.ClientSize = New System.Drawing.Size(566, 442)
		Me.Controls.Add(Me.CRTBAR1)
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.txNRegistros)
		Me.Controls.Add(Me.chkExigSusp)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.cmdRelEsp)
		Me.Controls.Add(Me.cmdGera)
		Me.Controls.Add(Me.PL1)
		Me.Controls.Add(Me.Label15)
		Me.Controls.Add(Me.Label1)
		Me.HelpContextID = 130102000
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(13, 67)
		Me.MaxButton = False
		Me.MDIChild = True
		Me.MinButton = False
		Me.MinimizeBox = False
		Me.Name = "f76Dirf2016RRA"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Declaração do Imposto de Renda Retido na Fonte - DIRF"
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Picture1.ResumeLayout(False)
		Me.Picture1.PerformLayout()
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SSTab1.ResumeLayout(False)
		Me.SSTab1_TabPage0.ResumeLayout(False)
		Me.SSTab1_TabPage0.PerformLayout()
		Me.Frame10.ResumeLayout(False)
		Me.Frame10.PerformLayout()
		Me.Frame7.ResumeLayout(False)
		Me.Frame7.PerformLayout()
		Me.Frame8.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.SSTab1_TabPage1.ResumeLayout(False)
		Me.Frame5.ResumeLayout(False)
		Me.SSTab1_TabPage2.ResumeLayout(False)
		Me.Frame3.ResumeLayout(False)
		Me.Frame9.ResumeLayout(False)
		Me.Frame9.PerformLayout()
		Me.Frame12.ResumeLayout(False)
		Me.Frame12.PerformLayout()
		Me.SSTab1_TabPage3.ResumeLayout(False)
		Me.SSTab1_TabPage3.PerformLayout()
		Me.SSTab1_TabPage4.ResumeLayout(False)
		Me.Frame4.ResumeLayout(False)
		Me.Frame4.PerformLayout()
		Me.Frame6.ResumeLayout(False)
		Me.Frame6.PerformLayout()
		CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
