<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fBenefExt
    Inherits VBLibrary.VB6Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public cmdPLst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opTpPess As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fBenefExt))
        Me.Picture1 = New VBLibrary.VB6PictureBox
        Me.Label8 = New VBLibrary.VB6Label
        Me.Label9 = New VBLibrary.VB6Label
        Me.cmdPLst_001 = New VBLibrary.VB6CommandButton
        Me.cmdPLst_000 = New VBLibrary.VB6CommandButton
        Me.PL1 = New CRPLst80.PL
        Me.frBenefDet = New VBLibrary.VB6Frame
        Me.grCot = New VBLibrary.VB6MSFlexGrid
        Me.cmdPLst_002 = New VBLibrary.VB6CommandButton
        Me.txMesRef = New VBLibrary.VB6TextBox
        Me.txRub = New VBLibrary.VB6TextBox
        Me.txVal = New VBLibrary.VB6TextBox
        Me.cmdGrava = New VBLibrary.VB6CommandButton
        Me.cmdExclui = New VBLibrary.VB6CommandButton
        Me.Label1 = New VBLibrary.VB6Label
        Me.Label5 = New VBLibrary.VB6Label
        Me.Label6 = New VBLibrary.VB6Label
        Me.frTpPess = New VBLibrary.VB6Frame
        Me.opTpPess_001 = New VBLibrary.VB6OptionButton
        Me.opTpPess_000 = New VBLibrary.VB6OptionButton
        Me.txeCPF = New VBLibrary.VB6MaskEdBox
        Me.txeCGC = New VBLibrary.VB6MaskEdBox
        Me.lbCGC = New VBLibrary.VB6Label
        Me.lbCPF = New VBLibrary.VB6Label
        Me.txeAnoRef = New VBLibrary.VB6MaskEdBox
        Me.txCdRetIR = New VBLibrary.VB6TextBox
        Me.txNomeBenef = New VBLibrary.VB6TextBox
        Me.cbFilial = New VBLibrary.VB6ComboBox
        Me.cmdMostra = New VBLibrary.VB6CommandButton
        Me.txNroMatric = New VBLibrary.VB6TextBox
        Me.CRTBAR1 = New CRToolBar80.CRTBAR
        Me.lblCdRet = New VBLibrary.VB6Label
        Me.Label7 = New VBLibrary.VB6Label
        Me.Label4 = New VBLibrary.VB6Label
        Me.Label3 = New VBLibrary.VB6Label
        Me.Label2 = New VBLibrary.VB6Label
        Me.Label23 = New VBLibrary.VB6Label
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frBenefDet.SuspendLayout()
        CType(Me.grCot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frTpPess.SuspendLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.AutoRedraw = True
        Me.Picture1.AutoSize = True
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.FixedSingle
        Me.Picture1.Controls.Add(Me.Label8)
        Me.Picture1.Controls.Add(Me.Label9)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(594, 49)
        Me.Picture1.TabIndex = 32
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(8, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(133, 13)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Beneficiários Externos"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(24, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(243, 13)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Rotina de manutenção dos beneficiários externos."
        '
        'cmdPLst_001
        '
        Me.cmdPLst_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_001.DisabledPicture = CType(resources.GetObject("cmdPLst_001.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_001.Location = New System.Drawing.Point(93, 155)
        Me.cmdPLst_001.Name = "cmdPLst_001"
        Me.cmdPLst_001.Picture = CType(resources.GetObject("cmdPLst_001.Picture"), System.Drawing.Image)
        Me.cmdPLst_001.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_001.TabIndex = 4
        Me.cmdPLst_001.Text = "..."
        Me.cmdPLst_001.UseVisualStyleBackColor = False
        '
        'cmdPLst_000
        '
        Me.cmdPLst_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_000.DisabledPicture = CType(resources.GetObject("cmdPLst_000.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_000.Location = New System.Drawing.Point(224, 111)
        Me.cmdPLst_000.Name = "cmdPLst_000"
        Me.cmdPLst_000.Picture = CType(resources.GetObject("cmdPLst_000.Picture"), System.Drawing.Image)
        Me.cmdPLst_000.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_000.TabIndex = 2
        Me.cmdPLst_000.Text = "..."
        Me.cmdPLst_000.UseVisualStyleBackColor = False
        '
        'PL1
        '
        Me.PL1.BackColor = System.Drawing.SystemColors.Control
        Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PL1.InvisibleAtRuntime = True
        Me.PL1.KeyPreview = True
        Me.PL1.Location = New System.Drawing.Point(556, 148)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 33
        '
        'frBenefDet
        '
        Me.frBenefDet.BackColor = System.Drawing.SystemColors.Control
        Me.frBenefDet.Controls.Add(Me.grCot)
        Me.frBenefDet.Controls.Add(Me.cmdPLst_002)
        Me.frBenefDet.Controls.Add(Me.txMesRef)
        Me.frBenefDet.Controls.Add(Me.txRub)
        Me.frBenefDet.Controls.Add(Me.txVal)
        Me.frBenefDet.Controls.Add(Me.cmdGrava)
        Me.frBenefDet.Controls.Add(Me.cmdExclui)
        Me.frBenefDet.Controls.Add(Me.Label1)
        Me.frBenefDet.Controls.Add(Me.Label5)
        Me.frBenefDet.Controls.Add(Me.Label6)
        Me.frBenefDet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frBenefDet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frBenefDet.Location = New System.Drawing.Point(8, 260)
        Me.frBenefDet.Name = "frBenefDet"
        Me.frBenefDet.Size = New System.Drawing.Size(577, 205)
        Me.frBenefDet.TabIndex = 23
        Me.frBenefDet.TabStop = False
        Me.frBenefDet.Text = "Valores"
        '
        'grCot
        '
        Me.grCot.AllowBigSelection = False
        Me.grCot.AllowUserResizing = VBLibrary.MSFlexGridLib.AllowUserResizeSettings.flexResizeColumns
        Me.grCot.Appearance = VBLibrary.MSFlexGridLib.AppearanceSettings.flexFlat
        Me.grCot.BackColorBkg = System.Drawing.Color.Empty
        Me.grCot.BackColorFixed = System.Drawing.Color.Empty
        Me.grCot.BackColorSel = System.Drawing.Color.Empty
        Me.grCot.BorderStyle = VBLibrary.MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.grCot.FixedCols = 0
        Me.grCot.FocusRect = VBLibrary.MSFlexGridLib.FocusRectSettings.flexFocusNone
        Me.grCot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grCot.ForeColorFixed = System.Drawing.Color.Empty
        Me.grCot.ForeColorSel = System.Drawing.Color.Empty
        Me.grCot.FormatString = Nothing
        Me.grCot.GridColor = System.Drawing.Color.Empty
        Me.grCot.GridColorFixed = System.Drawing.Color.Empty
        Me.grCot.GridLines = VBLibrary.MSFlexGridLib.GridLineSettings.flexGridNone
        Me.grCot.GridLinesFixed = VBLibrary.MSFlexGridLib.GridLineSettings.flexGridNone
        Me.grCot.GridLineWidth = CType(0, Short)
        Me.grCot.HighLight = VBLibrary.MSFlexGridLib.HighLightSettings.flexHighlightNever
        Me.grCot.Location = New System.Drawing.Point(8, 56)
        Me.grCot.Name = "grCot"
        Me.grCot.Redraw = False
        Me.grCot.ScrollBars = VBLibrary.MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.grCot.SelectionMode = VBLibrary.MSFlexGridLib.SelectionModeSettings.flexSelectionByRow
        Me.grCot.Size = New System.Drawing.Size(561, 141)
        Me.grCot.TabIndex = 31
        '
        'cmdPLst_002
        '
        Me.cmdPLst_002.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPLst_002.DisabledPicture = CType(resources.GetObject("cmdPLst_002.DisabledPicture"), System.Drawing.Image)
        Me.cmdPLst_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPLst_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPLst_002.Location = New System.Drawing.Point(152, 31)
        Me.cmdPLst_002.Name = "cmdPLst_002"
        Me.cmdPLst_002.Picture = CType(resources.GetObject("cmdPLst_002.Picture"), System.Drawing.Image)
        Me.cmdPLst_002.Size = New System.Drawing.Size(24, 22)
        Me.cmdPLst_002.TabIndex = 29
        Me.cmdPLst_002.Text = "..."
        Me.cmdPLst_002.UseVisualStyleBackColor = False
        '
        'txMesRef
        '
        Me.txMesRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txMesRef.Location = New System.Drawing.Point(9, 32)
        Me.txMesRef.MaxLength = 2
        Me.txMesRef.Name = "txMesRef"
        Me.txMesRef.Size = New System.Drawing.Size(65, 20)
        Me.txMesRef.TabIndex = 11
        Me.txMesRef.Text = " "
        '
        'txRub
        '
        Me.txRub.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txRub.Location = New System.Drawing.Point(96, 32)
        Me.txRub.MaxLength = 4
        Me.txRub.Name = "txRub"
        Me.txRub.Size = New System.Drawing.Size(53, 20)
        Me.txRub.TabIndex = 12
        Me.txRub.Text = " "
        '
        'txVal
        '
        Me.txVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txVal.Location = New System.Drawing.Point(192, 32)
        Me.txVal.MaxLength = 18
        Me.txVal.Name = "txVal"
        Me.txVal.Size = New System.Drawing.Size(169, 20)
        Me.txVal.TabIndex = 13
        Me.txVal.Text = " "
        '
        'cmdGrava
        '
        Me.cmdGrava.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGrava.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGrava.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGrava.Location = New System.Drawing.Point(420, 28)
        Me.cmdGrava.Name = "cmdGrava"
        Me.cmdGrava.Size = New System.Drawing.Size(73, 22)
        Me.cmdGrava.TabIndex = 14
        Me.cmdGrava.Text = "&Grava"
        Me.cmdGrava.UseVisualStyleBackColor = False
        '
        'cmdExclui
        '
        Me.cmdExclui.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExclui.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExclui.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExclui.Location = New System.Drawing.Point(496, 28)
        Me.cmdExclui.Name = "cmdExclui"
        Me.cmdExclui.Size = New System.Drawing.Size(73, 22)
        Me.cmdExclui.TabIndex = 15
        Me.cmdExclui.Text = "E&xclui"
        Me.cmdExclui.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Mês de Ref."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(93, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Rubrica"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(190, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Valor"
        '
        'frTpPess
        '
        Me.frTpPess.BackColor = System.Drawing.SystemColors.Control
        Me.frTpPess.Controls.Add(Me.opTpPess_001)
        Me.frTpPess.Controls.Add(Me.opTpPess_000)
        Me.frTpPess.Controls.Add(Me.txeCPF)
        Me.frTpPess.Controls.Add(Me.txeCGC)
        Me.frTpPess.Controls.Add(Me.lbCGC)
        Me.frTpPess.Controls.Add(Me.lbCPF)
        Me.frTpPess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frTpPess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frTpPess.Location = New System.Drawing.Point(8, 184)
        Me.frTpPess.Name = "frTpPess"
        Me.frTpPess.Size = New System.Drawing.Size(577, 69)
        Me.frTpPess.TabIndex = 22
        Me.frTpPess.TabStop = False
        Me.frTpPess.Text = "Tipo de Pessoa"
        '
        'opTpPess_001
        '
        Me.opTpPess_001.BackColor = System.Drawing.SystemColors.Control
        Me.opTpPess_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpPess_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpPess_001.Location = New System.Drawing.Point(12, 44)
        Me.opTpPess_001.Name = "opTpPess_001"
        Me.opTpPess_001.Size = New System.Drawing.Size(69, 16)
        Me.opTpPess_001.TabIndex = 9
        Me.opTpPess_001.TabStop = True
        Me.opTpPess_001.Text = "Jurídica"
        Me.opTpPess_001.UseVisualStyleBackColor = False
        '
        'opTpPess_000
        '
        Me.opTpPess_000.BackColor = System.Drawing.SystemColors.Control
        Me.opTpPess_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTpPess_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opTpPess_000.Location = New System.Drawing.Point(12, 20)
        Me.opTpPess_000.Name = "opTpPess_000"
        Me.opTpPess_000.Size = New System.Drawing.Size(57, 16)
        Me.opTpPess_000.TabIndex = 7
        Me.opTpPess_000.TabStop = True
        Me.opTpPess_000.Text = "Física"
        Me.opTpPess_000.UseVisualStyleBackColor = False
        '
        'txeCPF
        '
        Me.txeCPF.AllowPromptAsInput = False
        Me.txeCPF.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeCPF.CutCopyMaskFormat = Global.System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeCPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeCPF.HidePromptOnLeave = True
        Me.txeCPF.Location = New System.Drawing.Point(115, 16)
        Me.txeCPF.Name = "txeCPF"
        Me.txeCPF.ResetOnPrompt = False
        Me.txeCPF.ResetOnSpace = False
        Me.txeCPF.Size = New System.Drawing.Size(155, 20)
        Me.txeCPF.TabIndex = 8
        Me.txeCPF.TextMaskFormat = Global.System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'txeCGC
        '
        Me.txeCGC.AllowPromptAsInput = False
        Me.txeCGC.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeCGC.CutCopyMaskFormat = Global.System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeCGC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeCGC.HidePromptOnLeave = True
        Me.txeCGC.Location = New System.Drawing.Point(115, 40)
        Me.txeCGC.Name = "txeCGC"
        Me.txeCGC.ResetOnPrompt = False
        Me.txeCGC.ResetOnSpace = False
        Me.txeCGC.Size = New System.Drawing.Size(155, 20)
        Me.txeCGC.TabIndex = 10
        Me.txeCGC.TextMaskFormat = Global.System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'lbCGC
        '
        Me.lbCGC.AutoSize = True
        Me.lbCGC.BackColor = System.Drawing.SystemColors.Control
        Me.lbCGC.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.lbCGC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCGC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCGC.Location = New System.Drawing.Point(83, 43)
        Me.lbCGC.Name = "lbCGC"
        Me.lbCGC.Size = New System.Drawing.Size(29, 13)
        Me.lbCGC.TabIndex = 28
        Me.lbCGC.Text = "CGC"
        '
        'lbCPF
        '
        Me.lbCPF.Appearance = VBLibrary.VB6AppearanceConstants.Flat
        Me.lbCPF.AutoSize = True
        Me.lbCPF.BackColor = System.Drawing.SystemColors.Window
        Me.lbCPF.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.lbCPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCPF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbCPF.Location = New System.Drawing.Point(85, 19)
        Me.lbCPF.Name = "lbCPF"
        Me.lbCPF.Size = New System.Drawing.Size(27, 13)
        Me.lbCPF.TabIndex = 27
        Me.lbCPF.Text = "CPF"
        '
        'txeAnoRef
        '
        Me.txeAnoRef.AllowPromptAsInput = False
        Me.txeAnoRef.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeAnoRef.CutCopyMaskFormat = Global.System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeAnoRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeAnoRef.Format = "####"
        Me.txeAnoRef.HidePromptOnLeave = True
        Me.txeAnoRef.Location = New System.Drawing.Point(8, 112)
        Me.txeAnoRef.Name = "txeAnoRef"
        Me.txeAnoRef.ResetOnPrompt = False
        Me.txeAnoRef.ResetOnSpace = False
        Me.txeAnoRef.Size = New System.Drawing.Size(53, 20)
        Me.txeAnoRef.TabIndex = 0
        Me.txeAnoRef.TextMaskFormat = Global.System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txCdRetIR
        '
        Me.txCdRetIR.Enabled = False
        Me.txCdRetIR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCdRetIR.HelpContextID = 622140
        Me.txCdRetIR.Location = New System.Drawing.Point(156, 112)
        Me.txCdRetIR.MaxLength = 10
        Me.txCdRetIR.Name = "txCdRetIR"
        Me.txCdRetIR.Size = New System.Drawing.Size(65, 20)
        Me.txCdRetIR.TabIndex = 20
        Me.txCdRetIR.TabStop = False
        '
        'txNomeBenef
        '
        Me.txNomeBenef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNomeBenef.Location = New System.Drawing.Point(124, 156)
        Me.txNomeBenef.MaxLength = 40
        Me.txNomeBenef.Name = "txNomeBenef"
        Me.txNomeBenef.Size = New System.Drawing.Size(321, 20)
        Me.txNomeBenef.TabIndex = 5
        Me.txNomeBenef.Text = " "
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(72, 112)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(73, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbFilial.TabIndex = 1
        '
        'cmdMostra
        '
        Me.cmdMostra.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMostra.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMostra.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMostra.Location = New System.Drawing.Point(452, 155)
        Me.cmdMostra.Name = "cmdMostra"
        Me.cmdMostra.Size = New System.Drawing.Size(61, 23)
        Me.cmdMostra.TabIndex = 6
        Me.cmdMostra.Text = "&Mostra"
        Me.cmdMostra.UseVisualStyleBackColor = False
        '
        'txNroMatric
        '
        Me.txNroMatric.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNroMatric.Location = New System.Drawing.Point(8, 156)
        Me.txNroMatric.MaxLength = 10
        Me.txNroMatric.Name = "txNroMatric"
        Me.txNroMatric.Size = New System.Drawing.Size(81, 20)
        Me.txNroMatric.TabIndex = 3
        Me.txNroMatric.Text = " "
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 49)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(594, 39)
        Me.CRTBAR1.TabIndex = 35
        '
        'lblCdRet
        '
        Me.lblCdRet.BackColor = System.Drawing.SystemColors.Control
        Me.lblCdRet.BorderStyle = VBLibrary.VB6BorderStyleConstants.FixedSingle
        Me.lblCdRet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCdRet.ForeColor = System.Drawing.Color.Blue
        Me.lblCdRet.Location = New System.Drawing.Point(252, 114)
        Me.lblCdRet.Name = "lblCdRet"
        Me.lblCdRet.Size = New System.Drawing.Size(332, 17)
        Me.lblCdRet.TabIndex = 30
        Me.lblCdRet.Text = "CodRet"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(153, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 13)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Cód. Ret. IRRF"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(121, 140)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Nome Beneficiário"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(5, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Ano Base"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(69, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Filial do CNPJ"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(5, 140)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(85, 13)
        Me.Label23.TabIndex = 16
        Me.Label23.Text = "Nro. Beneficiário"
        '
        'fBenefExt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(594, 474)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.cmdPLst_001)
        Me.Controls.Add(Me.cmdPLst_000)
        Me.Controls.Add(Me.PL1)
        Me.Controls.Add(Me.frBenefDet)
        Me.Controls.Add(Me.frTpPess)
        Me.Controls.Add(Me.txeAnoRef)
        Me.Controls.Add(Me.txCdRetIR)
        Me.Controls.Add(Me.txNomeBenef)
        Me.Controls.Add(Me.cbFilial)
        Me.Controls.Add(Me.cmdMostra)
        Me.Controls.Add(Me.txNroMatric)
        Me.Controls.Add(Me.lblCdRet)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label23)
        Me.HelpContextID = 130101000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(13, 69)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.Name = "fBenefExt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Beneficiários Externos"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frBenefDet.ResumeLayout(False)
        Me.frBenefDet.PerformLayout()
        CType(Me.grCot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frTpPess.ResumeLayout(False)
        Me.frTpPess.PerformLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents Label8 As VBLibrary.VB6Label
    Public WithEvents cmdPLst_001 As VBLibrary.VB6CommandButton
    Public WithEvents cmdPLst_000 As VBLibrary.VB6CommandButton
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents frBenefDet As VBLibrary.VB6Frame
    Public WithEvents grCot As VBLibrary.VB6MSFlexGrid
    Public WithEvents cmdPLst_002 As VBLibrary.VB6CommandButton
    Public WithEvents txMesRef As VBLibrary.VB6TextBox
    Public WithEvents txRub As VBLibrary.VB6TextBox
    Public WithEvents txVal As VBLibrary.VB6TextBox
    Public WithEvents cmdGrava As VBLibrary.VB6CommandButton
    Public WithEvents cmdExclui As VBLibrary.VB6CommandButton
    Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents Label6 As VBLibrary.VB6Label
    Public WithEvents frTpPess As VBLibrary.VB6Frame
    Public WithEvents opTpPess_001 As VBLibrary.VB6OptionButton
    Public WithEvents opTpPess_000 As VBLibrary.VB6OptionButton
    Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCGC As VBLibrary.VB6MaskEdBox
    Public WithEvents lbCGC As VBLibrary.VB6Label
    Public WithEvents lbCPF As VBLibrary.VB6Label
    Public WithEvents txeAnoRef As VBLibrary.VB6MaskEdBox
    Public WithEvents txCdRetIR As VBLibrary.VB6TextBox
    Public WithEvents txNomeBenef As VBLibrary.VB6TextBox
    Public WithEvents cbFilial As VBLibrary.VB6ComboBox
    Public WithEvents cmdMostra As VBLibrary.VB6CommandButton
    Public WithEvents txNroMatric As VBLibrary.VB6TextBox
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents lblCdRet As VBLibrary.VB6Label
    Public WithEvents Label7 As VBLibrary.VB6Label
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Label23 As VBLibrary.VB6Label
End Class
