Partial Class f77ComprovRendimentosRRA2013
    Inherits VBLibrary.VB6Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(f77ComprovRendimentosRRA2013))
        Me.chkIdPlanoPrivAssistSaude = New VBLibrary.VB6CheckBox()
        Me.Frame9 = New VBLibrary.VB6Frame()
        Me.txDenomGrupo = New VBLibrary.VB6TextBox()
        Me.opGrupo_000 = New VBLibrary.VB6OptionButton()
        Me.opGrupo_001 = New VBLibrary.VB6OptionButton()
        Me.cmdPLst_004 = New VBLibrary.VB6CommandButton()
        Me.Frame7 = New VBLibrary.VB6Frame()
        Me.opOrdem_000 = New VBLibrary.VB6OptionButton()
        Me.opOrdem_001 = New VBLibrary.VB6OptionButton()
        Me.opOrdem_002 = New VBLibrary.VB6OptionButton()
        Me.opOrdem_003 = New VBLibrary.VB6OptionButton()
        Me.opOrdem_004 = New VBLibrary.VB6OptionButton()
        Me.Picture1 = New VBLibrary.VB6PictureBox()
        Me.lblTitulo = New VBLibrary.VB6Label()
        Me.Label96 = New VBLibrary.VB6Label()
        Me.Frame6 = New VBLibrary.VB6Frame()
        Me.chkSoDesligados = New VBLibrary.VB6CheckBox()
        Me.Frame5 = New VBLibrary.VB6Frame()
        Me.chkLimDed = New VBLibrary.VB6CheckBox()
        Me.chkSubDD = New VBLibrary.VB6CheckBox()
        Me.Label15 = New VBLibrary.VB6Label()
        Me.PL1 = New CRPLst80.PL()
        Me.Frame8 = New VBLibrary.VB6Frame()
        Me.opTpProc_001 = New VBLibrary.VB6OptionButton()
        Me.opTpProc_000 = New VBLibrary.VB6OptionButton()
        Me.Frame4 = New VBLibrary.VB6Frame()
        Me.chkUnifCompr = New VBLibrary.VB6CheckBox()
        Me.opIdFilial_002 = New VBLibrary.VB6OptionButton()
        Me.cbFilialC = New VBLibrary.VB6ComboBox()
        Me.opIdFilial_001 = New VBLibrary.VB6OptionButton()
        Me.opIdFilial_000 = New VBLibrary.VB6OptionButton()
        Me.Label13 = New VBLibrary.VB6Label()
        Me.cmdPLst_001 = New VBLibrary.VB6CommandButton()
        Me.Frame3 = New VBLibrary.VB6Frame()
        Me.opIndRet_001 = New VBLibrary.VB6OptionButton()
        Me.opIndRet_000 = New VBLibrary.VB6OptionButton()
        Me.txCdRetIR = New VBLibrary.VB6TextBox()
        Me.Frame2 = New VBLibrary.VB6Frame()
        Me.opBenImp_001 = New VBLibrary.VB6OptionButton()
        Me.opBenImp_000 = New VBLibrary.VB6OptionButton()
        Me.Frame1 = New VBLibrary.VB6Frame()
        Me.opAbrang_003 = New VBLibrary.VB6OptionButton()
        Me.cmdPLst_000 = New VBLibrary.VB6CommandButton()
        Me.txNroMatric = New VBLibrary.VB6TextBox()
        Me.opAbrang_002 = New VBLibrary.VB6OptionButton()
        Me.opAbrang_001 = New VBLibrary.VB6OptionButton()
        Me.opAbrang_000 = New VBLibrary.VB6OptionButton()
        Me.lblNomeColab = New VBLibrary.VB6Label()
        Me.txeDtEmissao = New VBLibrary.VB6MaskEdBox()
        Me.txeAnoRef = New VBLibrary.VB6MaskEdBox()
        Me.txNomFuncResp = New VBLibrary.VB6TextBox()
        Me.cbFilial = New VBLibrary.VB6ComboBox()
        Me.CRTBAR1 = New CRToolBar80.CRTBAR()
        Me.Shape3 = New VBLibrary.VB6Shape()
        Me.Shape2 = New VBLibrary.VB6Shape()
        Me.Shape1 = New VBLibrary.VB6Shape()
        Me.Label1 = New VBLibrary.VB6Label()
        Me.lblCdRet = New VBLibrary.VB6Label()
        Me.Label11 = New VBLibrary.VB6Label()
        Me.Label4 = New VBLibrary.VB6Label()
        Me.Label2 = New VBLibrary.VB6Label()
        Me.Label3 = New VBLibrary.VB6Label()
        Me.Frame9.SuspendLayout()
        Me.Frame7.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.Frame5.SuspendLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame8.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Shape3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Shape2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Shape1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkIdPlanoPrivAssistSaude
        '
        Me.chkIdPlanoPrivAssistSaude.BackColor = System.Drawing.SystemColors.Control
        Me.chkIdPlanoPrivAssistSaude.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIdPlanoPrivAssistSaude.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIdPlanoPrivAssistSaude.Location = New System.Drawing.Point(8, 260)
        Me.chkIdPlanoPrivAssistSaude.Name = "chkIdPlanoPrivAssistSaude"
        Me.chkIdPlanoPrivAssistSaude.Size = New System.Drawing.Size(513, 17)
        Me.chkIdPlanoPrivAssistSaude.TabIndex = 57
        Me.chkIdPlanoPrivAssistSaude.Text = "Indicador de Plano Privado de Assistência à Saúde - Coletivo Empresarial (PF/PJ)"
        Me.chkIdPlanoPrivAssistSaude.UseVisualStyleBackColor = False
        '
        'Frame9
        '
        Me.Frame9.BackColor = System.Drawing.SystemColors.Control
        Me.Frame9.Controls.Add(Me.txDenomGrupo)
        Me.Frame9.Controls.Add(Me.opGrupo_000)
        Me.Frame9.Controls.Add(Me.opGrupo_001)
        Me.Frame9.Controls.Add(Me.cmdPLst_004)
        Me.Frame9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame9.Location = New System.Drawing.Point(238, 516)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.Size = New System.Drawing.Size(317, 83)
        Me.Frame9.TabIndex = 52
        Me.Frame9.TabStop = False
        Me.Frame9.Text = "Grupo de Rubricas Base do Comprovante de Rendimentos"
        '
        'txDenomGrupo
        '
        Me.txDenomGrupo.Enabled = False
        Me.txDenomGrupo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDenomGrupo.Location = New System.Drawing.Point(12, 53)
        Me.txDenomGrupo.MaxLength = 50
        Me.txDenomGrupo.Name = "txDenomGrupo"
        Me.txDenomGrupo.Size = New System.Drawing.Size(253, 20)
        Me.txDenomGrupo.TabIndex = 53
        Me.txDenomGrupo.TabStop = False
        Me.txDenomGrupo.Text = " "
        '
        'opGrupo_000
        '
        Me.opGrupo_000.BackColor = System.Drawing.SystemColors.Control
        Me.opGrupo_000.Checked = True
        Me.opGrupo_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opGrupo_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opGrupo_000.Location = New System.Drawing.Point(12, 16)
        Me.opGrupo_000.Name = "opGrupo_000"
        Me.opGrupo_000.Size = New System.Drawing.Size(231, 17)
        Me.opGrupo_000.TabIndex = 56
        Me.opGrupo_000.TabStop = True
        Me.opGrupo_000.Text = "Grupo Padrão do Comprovante (Grupo 6)"
        Me.opGrupo_000.UseVisualStyleBackColor = False
        '
        'opGrupo_001
        '
        Me.opGrupo_001.BackColor = System.Drawing.SystemColors.Control
        Me.opGrupo_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opGrupo_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opGrupo_001.Location = New System.Drawing.Point(12, 35)
        Me.opGrupo_001.Name = "opGrupo_001"
        Me.opGrupo_001.Size = New System.Drawing.Size(233, 16)
        Me.opGrupo_001.TabIndex = 55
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
        Me.cmdPLst_004.Location = New System.Drawing.Point(269, 52)
        Me.cmdPLst_004.Name = "cmdPLst_004"
        Me.cmdPLst_004.Picture = CType(resources.GetObject("cmdPLst_004.Picture"), System.Drawing.Image)
        Me.cmdPLst_004.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_004.TabIndex = 54
        Me.cmdPLst_004.Text = "..."
        Me.cmdPLst_004.UseVisualStyleBackColor = False
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.opOrdem_000)
        Me.Frame7.Controls.Add(Me.opOrdem_001)
        Me.Frame7.Controls.Add(Me.opOrdem_002)
        Me.Frame7.Controls.Add(Me.opOrdem_003)
        Me.Frame7.Controls.Add(Me.opOrdem_004)
        Me.Frame7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(8, 376)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Size = New System.Drawing.Size(546, 37)
        Me.Frame7.TabIndex = 46
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "Ordem de Impressão"
        '
        'opOrdem_000
        '
        Me.opOrdem_000.BackColor = System.Drawing.SystemColors.Control
        Me.opOrdem_000.Checked = True
        Me.opOrdem_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opOrdem_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opOrdem_000.Location = New System.Drawing.Point(12, 17)
        Me.opOrdem_000.Name = "opOrdem_000"
        Me.opOrdem_000.Size = New System.Drawing.Size(86, 17)
        Me.opOrdem_000.TabIndex = 51
        Me.opOrdem_000.TabStop = True
        Me.opOrdem_000.Text = "Filial, Nome"
        Me.opOrdem_000.UseVisualStyleBackColor = False
        '
        'opOrdem_001
        '
        Me.opOrdem_001.BackColor = System.Drawing.SystemColors.Control
        Me.opOrdem_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opOrdem_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opOrdem_001.Location = New System.Drawing.Point(100, 17)
        Me.opOrdem_001.Name = "opOrdem_001"
        Me.opOrdem_001.Size = New System.Drawing.Size(125, 17)
        Me.opOrdem_001.TabIndex = 50
        Me.opOrdem_001.TabStop = True
        Me.opOrdem_001.Text = "Filial, Lotação, Nome"
        Me.opOrdem_001.UseVisualStyleBackColor = False
        '
        'opOrdem_002
        '
        Me.opOrdem_002.BackColor = System.Drawing.SystemColors.Control
        Me.opOrdem_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opOrdem_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opOrdem_002.Location = New System.Drawing.Point(228, 17)
        Me.opOrdem_002.Name = "opOrdem_002"
        Me.opOrdem_002.Size = New System.Drawing.Size(86, 17)
        Me.opOrdem_002.TabIndex = 49
        Me.opOrdem_002.TabStop = True
        Me.opOrdem_002.Text = "GPS, Nome"
        Me.opOrdem_002.UseVisualStyleBackColor = False
        '
        'opOrdem_003
        '
        Me.opOrdem_003.BackColor = System.Drawing.SystemColors.Control
        Me.opOrdem_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opOrdem_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opOrdem_003.Location = New System.Drawing.Point(316, 17)
        Me.opOrdem_003.Name = "opOrdem_003"
        Me.opOrdem_003.Size = New System.Drawing.Size(78, 17)
        Me.opOrdem_003.TabIndex = 48
        Me.opOrdem_003.TabStop = True
        Me.opOrdem_003.Text = "Filial, CPF"
        Me.opOrdem_003.UseVisualStyleBackColor = False
        '
        'opOrdem_004
        '
        Me.opOrdem_004.BackColor = System.Drawing.SystemColors.Control
        Me.opOrdem_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opOrdem_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opOrdem_004.Location = New System.Drawing.Point(396, 17)
        Me.opOrdem_004.Name = "opOrdem_004"
        Me.opOrdem_004.Size = New System.Drawing.Size(120, 17)
        Me.opOrdem_004.TabIndex = 47
        Me.opOrdem_004.TabStop = True
        Me.opOrdem_004.Text = "Filial Centraliz., CPF"
        Me.opOrdem_004.UseVisualStyleBackColor = False
        '
        'Picture1
        '
        Me.Picture1.AutoSize = True
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.vb6BSFixedSingle
        Me.Picture1.Controls.Add(Me.lblTitulo)
        Me.Picture1.Controls.Add(Me.Label96)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(563, 41)
        Me.Picture1.TabIndex = 42
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitulo.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitulo.Location = New System.Drawing.Point(8, 4)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(64, 13)
        Me.lblTitulo.TabIndex = 44
        Me.lblTitulo.Text = "Impressão"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.BackColor = System.Drawing.SystemColors.Control
        Me.Label96.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label96.Location = New System.Drawing.Point(28, 20)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(450, 13)
        Me.Label96.TabIndex = 43
        Me.Label96.Text = "Emissão dos Comprovante de Rendimentos Pagos e de Retenção de IRRF (Contempla RRA" & _
            ")."
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me.chkSoDesligados)
        Me.Frame6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(8, 561)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Size = New System.Drawing.Size(225, 37)
        Me.Frame6.TabIndex = 39
        Me.Frame6.TabStop = False
        '
        'chkSoDesligados
        '
        Me.chkSoDesligados.BackColor = System.Drawing.SystemColors.Control
        Me.chkSoDesligados.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSoDesligados.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSoDesligados.Location = New System.Drawing.Point(12, 12)
        Me.chkSoDesligados.Name = "chkSoDesligados"
        Me.chkSoDesligados.Size = New System.Drawing.Size(208, 17)
        Me.chkSoDesligados.TabIndex = 40
        Me.chkSoDesligados.Text = "Somente Colaboradores  Desligados"
        Me.ToolTip1.SetToolTip(Me.chkSoDesligados, "Emite o Comprovante de Rendimentos somente para colaboradores desligados.")
        Me.chkSoDesligados.UseVisualStyleBackColor = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.chkLimDed)
        Me.Frame5.Controls.Add(Me.chkSubDD)
        Me.Frame5.Controls.Add(Me.Label15)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(8, 420)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(547, 93)
        Me.Frame5.TabIndex = 35
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "AS INFORMAÇÕES ABAIXO SÓ DEVEM SER PRESTADAS PARA O ANO BASE 2004"
        '
        'chkLimDed
        '
        Me.chkLimDed.BackColor = System.Drawing.SystemColors.Control
        Me.chkLimDed.Enabled = False
        Me.chkLimDed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLimDed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLimDed.Location = New System.Drawing.Point(6, 36)
        Me.chkLimDed.Name = "chkLimDed"
        Me.chkLimDed.Size = New System.Drawing.Size(538, 16)
        Me.chkLimDed.TabIndex = 38
        Me.chkLimDed.Text = "Subtrai redutor dos rend. trib. e adiciona aos rend. isentos até o limite do rendi" & _
            "mento. Exige subgrupo 107."
        Me.ToolTip1.SetToolTip(Me.chkLimDed, "O uso desta opção exige a criação do subgrupo 107 no grupo do Comprovante de Ren" & _
                "dimentos onde são assinaladas com sinal positivo as rubricas de dedução que comp" & _
                "ões o subgrupo 601 (13º Salário).")
        Me.chkLimDed.UseVisualStyleBackColor = False
        '
        'chkSubDD
        '
        Me.chkSubDD.BackColor = System.Drawing.SystemColors.Control
        Me.chkSubDD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubDD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSubDD.Location = New System.Drawing.Point(6, 16)
        Me.chkSubDD.Name = "chkSubDD"
        Me.chkSubDD.Size = New System.Drawing.Size(533, 17)
        Me.chkSubDD.TabIndex = 37
        Me.chkSubDD.Text = "Subtrai as parcelas de R$ 100,00 deduzidas das bases de cálculo de IRRF de agosto " & _
            "a dezembro."
        Me.chkSubDD.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.Appearance = VBLibrary.VB6AppearanceConstants.vb6APFlat
        Me.Label15.BackColor = System.Drawing.SystemColors.Window
        Me.Label15.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Blue
        Me.Label15.Location = New System.Drawing.Point(16, 58)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(525, 26)
        Me.Label15.TabIndex = 36
        Me.Label15.Text = "Processo executado para pessoas físicas e rendimentos do trabalho assalariado (có" & _
            "digo 0561) quando o ano base for igual a 2004, para os demais anos o assinalamen" & _
            "to acima não é considerado."
        '
        'PL1
        '
        Me.PL1.BackColor = System.Drawing.SystemColors.Control
        Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PL1.InvisibleAtRuntime = True
        Me.PL1.KeyPreview = True
        Me.PL1.Location = New System.Drawing.Point(104, 328)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 58
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me.opTpProc_001)
        Me.Frame8.Controls.Add(Me.opTpProc_000)
        Me.Frame8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame8.Location = New System.Drawing.Point(8, 516)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Size = New System.Drawing.Size(225, 42)
        Me.Frame8.TabIndex = 32
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "Processamento"
        '
        'opTpProc_001
        '
        Me.opTpProc_001.BackColor = System.Drawing.SystemColors.Control
        Me.opTpProc_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpProc_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpProc_001.Location = New System.Drawing.Point(108, 18)
        Me.opTpProc_001.Name = "opTpProc_001"
        Me.opTpProc_001.Size = New System.Drawing.Size(104, 17)
        Me.opTpProc_001.TabIndex = 34
        Me.opTpProc_001.TabStop = True
        Me.opTpProc_001.Text = "Filial Empresa"
        Me.ToolTip1.SetToolTip(Me.opTpProc_001, "Cada filial é tratada como se fosse uma empresa.")
        Me.opTpProc_001.UseVisualStyleBackColor = False
        '
        'opTpProc_000
        '
        Me.opTpProc_000.BackColor = System.Drawing.SystemColors.Control
        Me.opTpProc_000.Checked = True
        Me.opTpProc_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpProc_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpProc_000.Location = New System.Drawing.Point(12, 18)
        Me.opTpProc_000.Name = "opTpProc_000"
        Me.opTpProc_000.Size = New System.Drawing.Size(78, 17)
        Me.opTpProc_000.TabIndex = 33
        Me.opTpProc_000.TabStop = True
        Me.opTpProc_000.Text = "Empresa"
        Me.ToolTip1.SetToolTip(Me.opTpProc_000, "Procedimento padrão")
        Me.opTpProc_000.UseVisualStyleBackColor = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.chkUnifCompr)
        Me.Frame4.Controls.Add(Me.opIdFilial_002)
        Me.Frame4.Controls.Add(Me.cbFilialC)
        Me.Frame4.Controls.Add(Me.opIdFilial_001)
        Me.Frame4.Controls.Add(Me.opIdFilial_000)
        Me.Frame4.Controls.Add(Me.Label13)
        Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(303, 278)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(251, 97)
        Me.Frame4.TabIndex = 24
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Identificação do CNPJ no Comprovante"
        '
        'chkUnifCompr
        '
        Me.chkUnifCompr.BackColor = System.Drawing.SystemColors.Control
        Me.chkUnifCompr.Checked = True
        Me.chkUnifCompr.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUnifCompr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUnifCompr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUnifCompr.Location = New System.Drawing.Point(8, 72)
        Me.chkUnifCompr.Name = "chkUnifCompr"
        Me.chkUnifCompr.Size = New System.Drawing.Size(228, 16)
        Me.chkUnifCompr.TabIndex = 41
        Me.chkUnifCompr.Text = "Unifica Comprovantes de filiais diferentes."
        Me.ToolTip1.SetToolTip(Me.chkUnifCompr, "A unificação gera um único comprovante consolidado nas situações em que o colabor" & _
                "ador trabalhou em mais de uma filial, ao invés de gerar um comprovante para cada" & _
                " filial.")
        Me.chkUnifCompr.UseVisualStyleBackColor = False
        '
        'opIdFilial_002
        '
        Me.opIdFilial_002.BackColor = System.Drawing.SystemColors.Control
        Me.opIdFilial_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opIdFilial_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opIdFilial_002.Location = New System.Drawing.Point(8, 52)
        Me.opIdFilial_002.Name = "opIdFilial_002"
        Me.opIdFilial_002.Size = New System.Drawing.Size(89, 16)
        Me.opIdFilial_002.TabIndex = 30
        Me.opIdFilial_002.TabStop = True
        Me.opIdFilial_002.Text = "Centralizadora"
        Me.ToolTip1.SetToolTip(Me.opIdFilial_002, "O CNPJ centralizador é obtido a partir do parâmetro de filial 14.")
        Me.opIdFilial_002.UseVisualStyleBackColor = False
        '
        'cbFilialC
        '
        Me.cbFilialC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilialC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilialC.Location = New System.Drawing.Point(112, 28)
        Me.cbFilialC.Name = "cbFilialC"
        Me.cbFilialC.Size = New System.Drawing.Size(65, 21)
        Me.cbFilialC.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbFilialC.TabIndex = 27
        '
        'opIdFilial_001
        '
        Me.opIdFilial_001.BackColor = System.Drawing.SystemColors.Control
        Me.opIdFilial_001.Checked = True
        Me.opIdFilial_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opIdFilial_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opIdFilial_001.Location = New System.Drawing.Point(8, 34)
        Me.opIdFilial_001.Name = "opIdFilial_001"
        Me.opIdFilial_001.Size = New System.Drawing.Size(97, 16)
        Me.opIdFilial_001.TabIndex = 26
        Me.opIdFilial_001.TabStop = True
        Me.opIdFilial_001.Text = "Centralizadora"
        Me.ToolTip1.SetToolTip(Me.opIdFilial_001, "Escolha o CNPJ centralizador do Comprovante de Rendimentos.")
        Me.opIdFilial_001.UseVisualStyleBackColor = False
        '
        'opIdFilial_000
        '
        Me.opIdFilial_000.BackColor = System.Drawing.SystemColors.Control
        Me.opIdFilial_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opIdFilial_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opIdFilial_000.Location = New System.Drawing.Point(8, 16)
        Me.opIdFilial_000.Name = "opIdFilial_000"
        Me.opIdFilial_000.Size = New System.Drawing.Size(85, 17)
        Me.opIdFilial_000.TabIndex = 25
        Me.opIdFilial_000.TabStop = True
        Me.opIdFilial_000.Text = "Original"
        Me.opIdFilial_000.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(104, 52)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(114, 13)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "(Parâmetro de Filial 14)"
        '
        'cmdPLst_001
        '
        Me.cmdPLst_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_001.DisabledPicture = CType(resources.GetObject("cmdPLst_001.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_001.Location = New System.Drawing.Point(84, 163)
        Me.cmdPLst_001.Name = "cmdPLst_001"
        Me.cmdPLst_001.Picture = CType(resources.GetObject("cmdPLst_001.Picture"), System.Drawing.Image)
        Me.cmdPLst_001.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_001.TabIndex = 23
        Me.cmdPLst_001.Text = "..."
        Me.cmdPLst_001.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.opIndRet_001)
        Me.Frame3.Controls.Add(Me.opIndRet_000)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(8, 204)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(281, 49)
        Me.Frame3.TabIndex = 19
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Condição de Emisssão"
        '
        'opIndRet_001
        '
        Me.opIndRet_001.BackColor = System.Drawing.SystemColors.Control
        Me.opIndRet_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opIndRet_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opIndRet_001.Location = New System.Drawing.Point(12, 29)
        Me.opIndRet_001.Name = "opIndRet_001"
        Me.opIndRet_001.Size = New System.Drawing.Size(260, 17)
        Me.opIndRet_001.TabIndex = 21
        Me.opIndRet_001.TabStop = True
        Me.opIndRet_001.Text = "Emite somente para quem teve retenção"
        Me.opIndRet_001.UseVisualStyleBackColor = False
        '
        'opIndRet_000
        '
        Me.opIndRet_000.BackColor = System.Drawing.SystemColors.Control
        Me.opIndRet_000.Checked = True
        Me.opIndRet_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opIndRet_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opIndRet_000.Location = New System.Drawing.Point(12, 13)
        Me.opIndRet_000.Name = "opIndRet_000"
        Me.opIndRet_000.Size = New System.Drawing.Size(265, 17)
        Me.opIndRet_000.TabIndex = 20
        Me.opIndRet_000.TabStop = True
        Me.opIndRet_000.Text = "Emite para todos, independente de retenção"
        Me.opIndRet_000.UseVisualStyleBackColor = False
        '
        'txCdRetIR
        '
        Me.txCdRetIR.Enabled = False
        Me.txCdRetIR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCdRetIR.HelpContextID = 622140
        Me.txCdRetIR.Location = New System.Drawing.Point(20, 164)
        Me.txCdRetIR.Name = "txCdRetIR"
        Me.txCdRetIR.Size = New System.Drawing.Size(61, 20)
        Me.txCdRetIR.TabIndex = 16
        Me.txCdRetIR.TabStop = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.opBenImp_001)
        Me.Frame2.Controls.Add(Me.opBenImp_000)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(273, 80)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(281, 57)
        Me.Frame2.TabIndex = 13
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Beneficiários Impressos"
        '
        'opBenImp_001
        '
        Me.opBenImp_001.BackColor = System.Drawing.SystemColors.Control
        Me.opBenImp_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opBenImp_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opBenImp_001.Location = New System.Drawing.Point(12, 33)
        Me.opBenImp_001.Name = "opBenImp_001"
        Me.opBenImp_001.Size = New System.Drawing.Size(166, 16)
        Me.opBenImp_001.TabIndex = 15
        Me.opBenImp_001.TabStop = True
        Me.opBenImp_001.Text = "Beneficiários Externos"
        Me.opBenImp_001.UseVisualStyleBackColor = False
        '
        'opBenImp_000
        '
        Me.opBenImp_000.BackColor = System.Drawing.SystemColors.Control
        Me.opBenImp_000.Checked = True
        Me.opBenImp_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opBenImp_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opBenImp_000.Location = New System.Drawing.Point(12, 16)
        Me.opBenImp_000.Name = "opBenImp_000"
        Me.opBenImp_000.Size = New System.Drawing.Size(126, 16)
        Me.opBenImp_000.TabIndex = 14
        Me.opBenImp_000.TabStop = True
        Me.opBenImp_000.Text = "Colaboradores"
        Me.opBenImp_000.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.opAbrang_003)
        Me.Frame1.Controls.Add(Me.cmdPLst_000)
        Me.Frame1.Controls.Add(Me.txNroMatric)
        Me.Frame1.Controls.Add(Me.opAbrang_002)
        Me.Frame1.Controls.Add(Me.opAbrang_001)
        Me.Frame1.Controls.Add(Me.opAbrang_000)
        Me.Frame1.Controls.Add(Me.lblNomeColab)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(302, 137)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(252, 121)
        Me.Frame1.TabIndex = 8
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Abrangência"
        '
        'opAbrang_003
        '
        Me.opAbrang_003.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_003.Location = New System.Drawing.Point(12, 14)
        Me.opAbrang_003.Name = "opAbrang_003"
        Me.opAbrang_003.Size = New System.Drawing.Size(71, 17)
        Me.opAbrang_003.TabIndex = 29
        Me.opAbrang_003.TabStop = True
        Me.opAbrang_003.Text = "Global"
        Me.opAbrang_003.UseVisualStyleBackColor = False
        '
        'cmdPLst_000
        '
        Me.cmdPLst_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_000.DisabledPicture = CType(resources.GetObject("cmdPLst_000.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_000.Location = New System.Drawing.Point(128, 82)
        Me.cmdPLst_000.Name = "cmdPLst_000"
        Me.cmdPLst_000.Picture = CType(resources.GetObject("cmdPLst_000.Picture"), System.Drawing.Image)
        Me.cmdPLst_000.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_000.TabIndex = 22
        Me.cmdPLst_000.Text = "..."
        Me.cmdPLst_000.UseVisualStyleBackColor = False
        '
        'txNroMatric
        '
        Me.txNroMatric.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNroMatric.Location = New System.Drawing.Point(28, 83)
        Me.txNroMatric.MaxLength = 10
        Me.txNroMatric.Name = "txNroMatric"
        Me.txNroMatric.Size = New System.Drawing.Size(97, 20)
        Me.txNroMatric.TabIndex = 12
        '
        'opAbrang_002
        '
        Me.opAbrang_002.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_002.Location = New System.Drawing.Point(12, 66)
        Me.opAbrang_002.Name = "opAbrang_002"
        Me.opAbrang_002.Size = New System.Drawing.Size(161, 16)
        Me.opAbrang_002.TabIndex = 11
        Me.opAbrang_002.TabStop = True
        Me.opAbrang_002.Text = "Matrícula Específica"
        Me.opAbrang_002.UseVisualStyleBackColor = False
        '
        'opAbrang_001
        '
        Me.opAbrang_001.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_001.Location = New System.Drawing.Point(12, 48)
        Me.opAbrang_001.Name = "opAbrang_001"
        Me.opAbrang_001.Size = New System.Drawing.Size(149, 17)
        Me.opAbrang_001.TabIndex = 10
        Me.opAbrang_001.TabStop = True
        Me.opAbrang_001.Text = "Filial Selecionada"
        Me.opAbrang_001.UseVisualStyleBackColor = False
        '
        'opAbrang_000
        '
        Me.opAbrang_000.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_000.Checked = True
        Me.opAbrang_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_000.Location = New System.Drawing.Point(12, 31)
        Me.opAbrang_000.Name = "opAbrang_000"
        Me.opAbrang_000.Size = New System.Drawing.Size(101, 17)
        Me.opAbrang_000.TabIndex = 9
        Me.opAbrang_000.TabStop = True
        Me.opAbrang_000.Text = "Empresa"
        Me.opAbrang_000.UseVisualStyleBackColor = False
        '
        'lblNomeColab
        '
        Me.lblNomeColab.AutoSize = True
        Me.lblNomeColab.BackColor = System.Drawing.SystemColors.Control
        Me.lblNomeColab.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.lblNomeColab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNomeColab.ForeColor = System.Drawing.Color.Blue
        Me.lblNomeColab.Location = New System.Drawing.Point(16, 103)
        Me.lblNomeColab.Name = "lblNomeColab"
        Me.lblNomeColab.Size = New System.Drawing.Size(72, 13)
        Me.lblNomeColab.TabIndex = 28
        Me.lblNomeColab.Text = "lblNomeColab"
        '
        'txeDtEmissao
        '
        Me.txeDtEmissao.AllowPromptAsInput = False
        Me.txeDtEmissao.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDtEmissao.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDtEmissao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDtEmissao.HidePromptOnLeave = True
        Me.txeDtEmissao.Location = New System.Drawing.Point(16, 344)
        Me.txeDtEmissao.Name = "txeDtEmissao"
        Me.txeDtEmissao.ResetOnPrompt = False
        Me.txeDtEmissao.ResetOnSpace = False
        Me.txeDtEmissao.Size = New System.Drawing.Size(82, 20)
        Me.txeDtEmissao.TabIndex = 7
        Me.txeDtEmissao.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txeAnoRef
        '
        Me.txeAnoRef.AllowPromptAsInput = False
        Me.txeAnoRef.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeAnoRef.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeAnoRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeAnoRef.Format = "####"
        Me.txeAnoRef.HidePromptOnLeave = True
        Me.txeAnoRef.Location = New System.Drawing.Point(20, 104)
        Me.txeAnoRef.Name = "txeAnoRef"
        Me.txeAnoRef.ResetOnPrompt = False
        Me.txeAnoRef.ResetOnSpace = False
        Me.txeAnoRef.Size = New System.Drawing.Size(49, 20)
        Me.txeAnoRef.TabIndex = 0
        Me.txeAnoRef.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txNomFuncResp
        '
        Me.txNomFuncResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNomFuncResp.Location = New System.Drawing.Point(16, 304)
        Me.txNomFuncResp.MaxLength = 50
        Me.txNomFuncResp.Name = "txNomFuncResp"
        Me.txNomFuncResp.Size = New System.Drawing.Size(261, 20)
        Me.txNomFuncResp.TabIndex = 2
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(128, 104)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(73, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbFilial.TabIndex = 1
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 41)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(563, 39)
        Me.CRTBAR1.TabIndex = 45
        '
        'Shape3
        '
        Me.Shape3.Container = Me
        Me.Shape3.Height = 735.0!
        Me.Shape3.Left = 120.0!
        Me.Shape3.Name = "Shape3"
        Me.Shape3.Name6 = "Shape3"
        Me.Shape3.ParentForm = Me
        Me.Shape3.Top = 1260.0!
        Me.Shape3.Width = 3435.0!
        '
        'Shape2
        '
        Me.Shape2.Container = Me
        Me.Shape2.Height = 855.0!
        Me.Shape2.Left = 120.0!
        Me.Shape2.Name = "Shape2"
        Me.Shape2.Name6 = "Shape2"
        Me.Shape2.ParentForm = Me
        Me.Shape2.Top = 2160.0!
        Me.Shape2.Width = 4215.0!
        '
        'Shape1
        '
        Me.Shape1.Container = Me
        Me.Shape1.Height = 1335.0!
        Me.Shape1.Left = 120.0!
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Name6 = "Shape1"
        Me.Shape1.ParentForm = Me
        Me.Shape1.Top = 4260.0!
        Me.Shape1.Width = 4215.0!
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(17, 148)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(178, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Código de Retenção do IR impresso"
        '
        'lblCdRet
        '
        Me.lblCdRet.AutoSize = True
        Me.lblCdRet.BackColor = System.Drawing.SystemColors.Control
        Me.lblCdRet.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.lblCdRet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCdRet.ForeColor = System.Drawing.Color.Blue
        Me.lblCdRet.Location = New System.Drawing.Point(20, 186)
        Me.lblCdRet.Name = "lblCdRet"
        Me.lblCdRet.Size = New System.Drawing.Size(79, 13)
        Me.lblCdRet.TabIndex = 17
        Me.lblCdRet.Text = "Cód. Retenção"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(14, 288)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(127, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Funcionário Responsável"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(13, 328)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Data de Emissão"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(125, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Filial do CNPJ"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.vb6BSTransparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(17, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Ano Base"
        '
        'f77ComprovRendimentosRRA2013
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(563, 608)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.chkIdPlanoPrivAssistSaude)
        Me.Controls.Add(Me.Frame9)
        Me.Controls.Add(Me.Frame7)
        Me.Controls.Add(Me.Frame6)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.PL1)
        Me.Controls.Add(Me.Frame8)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.cmdPLst_001)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.txCdRetIR)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.txeDtEmissao)
        Me.Controls.Add(Me.txeAnoRef)
        Me.Controls.Add(Me.txNomFuncResp)
        Me.Controls.Add(Me.cbFilial)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblCdRet)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.HelpContextID = 130103000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(30, 67)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "f77ComprovRendimentosRRA2013"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Comprovante de Rendimentos Pagos e de Retenção de IRRF"
        Me.Frame9.ResumeLayout(False)
        Me.Frame9.PerformLayout()
        Me.Frame7.ResumeLayout(False)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        Me.Frame6.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame8.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Shape3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Shape2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Shape1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
