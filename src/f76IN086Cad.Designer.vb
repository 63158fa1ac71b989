<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class f76IN086Cad
    Inherits VBLibrary.VB6Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public opRegEmp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opCrIdent As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opAbrang As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        ObjectIsInitializing = True
        InitializeComponent()
        '
        'InitializeControlArrays
        '
        opRegEmp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {Me.opRegEmp_001, Me.opRegEmp_000})
        opCrIdent = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {Me.opCrIdent_001, Me.opCrIdent_000})
        opAbrang = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {Me.opAbrang_001, Me.opAbrang_000})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {Me.opMgDest_000, Me.opMgDest_001, Me.opMgDest_002})
        ObjectIsInitializing = False
    End Sub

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
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(f76IN086Cad))
        Me.Picture1 = New VBLibrary.VB6PictureBox
        Me.Label2 = New VBLibrary.VB6Label
        Me.Label4 = New VBLibrary.VB6Label
        Me.Frame7 = New VBLibrary.VB6Frame
        Me.opRegEmp_001 = New VBLibrary.VB6OptionButton
        Me.opRegEmp_000 = New VBLibrary.VB6OptionButton
        Me.Label5 = New VBLibrary.VB6Label
        Me.Frame4 = New VBLibrary.VB6Frame
        Me.opCrIdent_001 = New VBLibrary.VB6OptionButton
        Me.opCrIdent_000 = New VBLibrary.VB6OptionButton
        Me.CMDialog1_old = New VBLibrary.VB6CommonDialog
        Me.Frame2 = New VBLibrary.VB6Frame
        Me.cbFilial = New VBLibrary.VB6ComboBox
        Me.opAbrang_001 = New VBLibrary.VB6OptionButton
        Me.opAbrang_000 = New VBLibrary.VB6OptionButton
        Me.Frame3 = New VBLibrary.VB6Frame
        Me.opMgDest_000 = New VBLibrary.VB6OptionButton
        Me.opMgDest_001 = New VBLibrary.VB6OptionButton
        Me.opMgDest_002 = New VBLibrary.VB6OptionButton
        Me.Frame1 = New VBLibrary.VB6Frame
        Me.txeDataInicio = New VBLibrary.VB6MaskEdBox
        Me.txeDataFinal = New VBLibrary.VB6MaskEdBox
        Me.Label1 = New VBLibrary.VB6Label
        Me.Label3 = New VBLibrary.VB6Label
        Me.cmdGeraAMCad = New VBLibrary.VB6CommandButton
        Me.CRTBAR1 = New CRToolBar80.CRTBAR
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.FixedSingle
        Me.Picture1.Controls.Add(Me.Label2)
        Me.Picture1.Controls.Add(Me.Label4)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(537, 49)
        Me.Picture1.TabIndex = 20
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(212, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Geração Cadastro de Colaboradores"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(24, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(319, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Gera em meio magnético os dados do Cadastro de Colaboradores."
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.opRegEmp_001)
        Me.Frame7.Controls.Add(Me.opRegEmp_000)
        Me.Frame7.Controls.Add(Me.Label5)
        Me.Frame7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(8, 264)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Size = New System.Drawing.Size(519, 77)
        Me.Frame7.TabIndex = 17
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "Número de Registro do Empregado"
        '
        'opRegEmp_001
        '
        Me.opRegEmp_001.BackColor = System.Drawing.SystemColors.Control
        Me.opRegEmp_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opRegEmp_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opRegEmp_001.Location = New System.Drawing.Point(12, 40)
        Me.opRegEmp_001.Name = "opRegEmp_001"
        Me.opRegEmp_001.Size = New System.Drawing.Size(92, 17)
        Me.opRegEmp_001.TabIndex = 19
        Me.opRegEmp_001.TabStop = True
        Me.opRegEmp_001.Text = "Matrícula"
        Me.opRegEmp_001.UseVisualStyleBackColor = False
        '
        'opRegEmp_000
        '
        Me.opRegEmp_000.BackColor = System.Drawing.SystemColors.Control
        Me.opRegEmp_000.Checked = True
        Me.opRegEmp_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opRegEmp_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opRegEmp_000.Location = New System.Drawing.Point(12, 20)
        Me.opRegEmp_000.Name = "opRegEmp_000"
        Me.opRegEmp_000.Size = New System.Drawing.Size(159, 17)
        Me.opRegEmp_000.TabIndex = 18
        Me.opRegEmp_000.TabStop = True
        Me.opRegEmp_000.Text = "Código Interno do Sistema"
        Me.opRegEmp_000.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.Appearance = VBLibrary.VB6AppearanceConstants.FLAT
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(183, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(325, 62)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.opCrIdent_001)
        Me.Frame4.Controls.Add(Me.opCrIdent_000)
        Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(328, 88)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(199, 61)
        Me.Frame4.TabIndex = 14
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Critério de identificação do Período"
        '
        'opCrIdent_001
        '
        Me.opCrIdent_001.BackColor = System.Drawing.SystemColors.Control
        Me.opCrIdent_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCrIdent_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCrIdent_001.Location = New System.Drawing.Point(12, 40)
        Me.opCrIdent_001.Name = "opCrIdent_001"
        Me.opCrIdent_001.Size = New System.Drawing.Size(77, 16)
        Me.opCrIdent_001.TabIndex = 16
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
        Me.opCrIdent_000.Location = New System.Drawing.Point(12, 20)
        Me.opCrIdent_000.Name = "opCrIdent_000"
        Me.opCrIdent_000.Size = New System.Drawing.Size(98, 16)
        Me.opCrIdent_000.TabIndex = 15
        Me.opCrIdent_000.TabStop = True
        Me.opCrIdent_000.Text = "Competência"
        Me.opCrIdent_000.UseVisualStyleBackColor = False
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
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cbFilial)
        Me.Frame2.Controls.Add(Me.opAbrang_001)
        Me.Frame2.Controls.Add(Me.opAbrang_000)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(328, 156)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(199, 101)
        Me.Frame2.TabIndex = 10
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Abrangência"
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(64, 56)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(108, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.DROPDOWN_LIST
        Me.cbFilial.TabIndex = 13
        '
        'opAbrang_001
        '
        Me.opAbrang_001.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_001.Location = New System.Drawing.Point(16, 57)
        Me.opAbrang_001.Name = "opAbrang_001"
        Me.opAbrang_001.Size = New System.Drawing.Size(46, 17)
        Me.opAbrang_001.TabIndex = 12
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
        Me.opAbrang_000.Location = New System.Drawing.Point(16, 24)
        Me.opAbrang_000.Name = "opAbrang_000"
        Me.opAbrang_000.Size = New System.Drawing.Size(89, 18)
        Me.opAbrang_000.TabIndex = 11
        Me.opAbrang_000.TabStop = True
        Me.opAbrang_000.Text = "Empresa"
        Me.opAbrang_000.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.opMgDest_000)
        Me.Frame3.Controls.Add(Me.opMgDest_001)
        Me.Frame3.Controls.Add(Me.opMgDest_002)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(8, 156)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(314, 101)
        Me.Frame3.TabIndex = 6
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Assinale o meio magnético para geração"
        '
        'opMgDest_000
        '
        Me.opMgDest_000.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_000.Checked = True
        Me.opMgDest_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_000.Location = New System.Drawing.Point(5, 20)
        Me.opMgDest_000.Name = "opMgDest_000"
        Me.opMgDest_000.Size = New System.Drawing.Size(161, 17)
        Me.opMgDest_000.TabIndex = 9
        Me.opMgDest_000.TabStop = True
        Me.opMgDest_000.Text = "Disco Rígido (Arquivo único)"
        Me.opMgDest_000.UseVisualStyleBackColor = False
        '
        'opMgDest_001
        '
        Me.opMgDest_001.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_001.Location = New System.Drawing.Point(5, 44)
        Me.opMgDest_001.Name = "opMgDest_001"
        Me.opMgDest_001.Size = New System.Drawing.Size(302, 17)
        Me.opMgDest_001.TabIndex = 8
        Me.opMgDest_001.TabStop = True
        Me.opMgDest_001.Text = "Disco Rígido (Arquivo conforme Disquete 3 1/2 - 1,44 Mb)"
        Me.opMgDest_001.UseVisualStyleBackColor = False
        '
        'opMgDest_002
        '
        Me.opMgDest_002.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_002.Location = New System.Drawing.Point(5, 68)
        Me.opMgDest_002.Name = "opMgDest_002"
        Me.opMgDest_002.Size = New System.Drawing.Size(257, 17)
        Me.opMgDest_002.TabIndex = 7
        Me.opMgDest_002.TabStop = True
        Me.opMgDest_002.Text = "Disco Removível (Disquetes de 3 1/2 - 1,44 Mb)"
        Me.opMgDest_002.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txeDataInicio)
        Me.Frame1.Controls.Add(Me.txeDataFinal)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 88)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(314, 61)
        Me.Frame1.TabIndex = 3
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
        Me.txeDataInicio.Location = New System.Drawing.Point(46, 28)
        Me.txeDataInicio.Name = "txeDataInicio"
        Me.txeDataInicio.ResetOnPrompt = False
        Me.txeDataInicio.ResetOnSpace = False
        Me.txeDataInicio.Size = New System.Drawing.Size(82, 20)
        Me.txeDataInicio.TabIndex = 0
        Me.txeDataInicio.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'txeDataFinal
        '
        Me.txeDataFinal.AllowPromptAsInput = False
        Me.txeDataFinal.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDataFinal.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDataFinal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDataFinal.HidePromptOnLeave = True
        Me.txeDataFinal.Location = New System.Drawing.Point(196, 28)
        Me.txeDataFinal.Name = "txeDataFinal"
        Me.txeDataFinal.ResetOnPrompt = False
        Me.txeDataFinal.ResetOnSpace = False
        Me.txeDataFinal.Size = New System.Drawing.Size(82, 20)
        Me.txeDataFinal.TabIndex = 1
        Me.txeDataFinal.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'Label1
        '
        Me.Label1.Appearance = VBLibrary.VB6AppearanceConstants.FLAT
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(9, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Inicial"
        '
        'Label3
        '
        Me.Label3.Appearance = VBLibrary.VB6AppearanceConstants.FLAT
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(164, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Final"
        '
        'cmdGeraAMCad
        '
        Me.cmdGeraAMCad.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGeraAMCad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGeraAMCad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGeraAMCad.Location = New System.Drawing.Point(327, 352)
        Me.cmdGeraAMCad.Name = "cmdGeraAMCad"
        Me.cmdGeraAMCad.Size = New System.Drawing.Size(201, 22)
        Me.cmdGeraAMCad.TabIndex = 2
        Me.cmdGeraAMCad.Text = "&Geração Cadastro de Colaboradores "
        Me.cmdGeraAMCad.UseVisualStyleBackColor = False
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 49)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(537, 39)
        Me.CRTBAR1.TabIndex = 24
        '
        'f76IN086Cad
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.FixedSingle
        Me.ClientSize = New System.Drawing.Size(537, 386)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.Frame7)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdGeraAMCad)
        Me.HelpContextID = 130200000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(29, 65)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "f76IN086Cad"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "IN SRF 086"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        Me.Frame7.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Frame7 As VBLibrary.VB6Frame
    Public WithEvents opRegEmp_001 As VBLibrary.VB6OptionButton
    Public WithEvents opRegEmp_000 As VBLibrary.VB6OptionButton
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents opCrIdent_001 As VBLibrary.VB6OptionButton
    Public WithEvents opCrIdent_000 As VBLibrary.VB6OptionButton
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents Frame2 As VBLibrary.VB6Frame
    Public WithEvents cbFilial As VBLibrary.VB6ComboBox
    Public WithEvents opAbrang_001 As VBLibrary.VB6OptionButton
    Public WithEvents opAbrang_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame3 As VBLibrary.VB6Frame
    Public WithEvents opMgDest_000 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_001 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_002 As VBLibrary.VB6OptionButton
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents txeDataInicio As VBLibrary.VB6MaskEdBox
    Public WithEvents txeDataFinal As VBLibrary.VB6MaskEdBox
    Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents cmdGeraAMCad As VBLibrary.VB6CommandButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
End Class
