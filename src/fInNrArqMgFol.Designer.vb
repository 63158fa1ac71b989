Imports VB6 = VBLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fInNrArqMgFol
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
		Me.ObjectIsInitializing = True
		InitializeComponent()
		opEnqFol = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opEnqFol_000, opEnqFol_001})
		opRegEmp = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opRegEmp_000, opRegEmp_001})
		cmdPlst = New VB6.VB6ControlArray(Of VB6.VB6CommandButton)(New VB6.VB6CommandButton() {cmdPlst_001, cmdPlst_000})
		opMgDest = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opMgDest_002, opMgDest_001, opMgDest_000})
		opAbrang = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opAbrang_000, opAbrang_001})
		opCrIdent = New VB6.VB6ControlArray(Of VB6.VB6OptionButton)(New VB6.VB6OptionButton() {opCrIdent_000, opCrIdent_001})
		Me.ObjectIsInitializing = False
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
	Public opEnqFol As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
	Public opRegEmp As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
	Public cmdPlst As VB6.VB6ControlArray(Of VB6.VB6CommandButton)
	Public opMgDest As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
	Public opAbrang As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
	Public opCrIdent As VB6.VB6ControlArray(Of VB6.VB6OptionButton)
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fInNrArqMgFol))
        Me.Picture1 = New VB6.VB6PictureBox
        Me.lblTitulo = New VB6.VB6Label
        Me.Label96 = New VB6.VB6Label
        Me.chkInclAux = New VB6.VB6CheckBox
        Me.frEnqFol = New VB6.VB6Frame
        Me.opEnqFol_000 = New VB6.VB6OptionButton
        Me.opEnqFol_001 = New VB6.VB6OptionButton
        Me.Frame7 = New VB6.VB6Frame
        Me.opRegEmp_000 = New VB6.VB6OptionButton
        Me.opRegEmp_001 = New VB6.VB6OptionButton
        Me.frRub650 = New VB6.VB6Frame
        Me.cmdPlst_001 = New VB6.VB6CommandButton
        Me.txDesc = New VB6.VB6TextBox
        Me.cmdPlst_000 = New VB6.VB6CommandButton
        Me.txProv = New VB6.VB6TextBox
        Me.Label2 = New VB6.VB6Label
        Me.Label4 = New VB6.VB6Label
        Me.chkProcRub650 = New VB6.VB6CheckBox
        Me.Frame5 = New VB6.VB6Frame
        Me.lstTpFol = New VB6.VB6ListBox
        Me.cmdSelTodos = New VB6.VB6CommandButton
        Me.cmdDesmTodos = New VB6.VB6CommandButton
        Me.Frame3 = New VB6.VB6Frame
        Me.opMgDest_002 = New VB6.VB6OptionButton
        Me.opMgDest_001 = New VB6.VB6OptionButton
        Me.opMgDest_000 = New VB6.VB6OptionButton
        Me.Frame2 = New VB6.VB6Frame
        Me.opAbrang_000 = New VB6.VB6OptionButton
        Me.opAbrang_001 = New VB6.VB6OptionButton
        Me.cbFilial = New VB6.VB6ComboBox
        Me.Frame4 = New VB6.VB6Frame
        Me.opCrIdent_000 = New VB6.VB6OptionButton
        Me.opCrIdent_001 = New VB6.VB6OptionButton
        Me.Frame1 = New VB6.VB6Frame
        Me.txeDataInicio = New VB6.VB6MaskEdBox
        Me.txeDataFinal = New VB6.VB6MaskEdBox
        Me.Label3 = New VB6.VB6Label
        Me.Label1 = New VB6.VB6Label
        Me.CMDialog1_old = New VB6.VB6CommonDialog
        Me.cmdGeraAMFol = New VB6.VB6CommandButton
        Me.PL1 = New CRPLst80.PL
        Me.CRTBAR1 = New CRToolBar80.CRTBAR
        Me.Label5 = New VB6.VB6Label
        Me.Shape1 = New VB6.VB6Shape
        Me.Label10 = New VB6.VB6Label
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        Me.frEnqFol.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.frRub650.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Shape1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.AutoSize = True
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = VB6.VB6BorderStyleConstants.vbFixedSingle
        Me.Picture1.Controls.Add(Me.lblTitulo)
        Me.Picture1.Controls.Add(Me.Label96)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(594, 41)
        Me.Picture1.TabIndex = 38
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitulo.BackStyle = VB6.VB6BackStyleConstants.vbTransparent
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitulo.Location = New System.Drawing.Point(8, 4)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(175, 13)
        Me.lblTitulo.TabIndex = 40
        Me.lblTitulo.Text = "Geração Folha de Pagamento"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.BackColor = System.Drawing.SystemColors.Control
        Me.Label96.BackStyle = VB6.VB6BackStyleConstants.vbTransparent
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label96.Location = New System.Drawing.Point(28, 20)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(314, 13)
        Me.Label96.TabIndex = 39
        Me.Label96.Text = "Geração do arquivo folha de pagamento referente à IN SRF 086."
        '
        'chkInclAux
        '
        Me.chkInclAux.BackColor = System.Drawing.SystemColors.Control
        Me.chkInclAux.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInclAux.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInclAux.Location = New System.Drawing.Point(308, 314)
        Me.chkInclAux.Name = "chkInclAux"
        Me.chkInclAux.Size = New System.Drawing.Size(266, 16)
        Me.chkInclAux.TabIndex = 37
        Me.chkInclAux.Text = "Inclui Rubricas Auxiliares Incidentes nas Bases"
        Me.ToolTip1.SetToolTip(Me.chkInclAux, "Inclui no arquivo gerado as rubricas auxiliares que fazem parte das bases de cálc" & _
                "ulo para IRRF e INSS como tipo ""A"".")
        Me.chkInclAux.UseVisualStyleBackColor = False
        '
        'frEnqFol
        '
        Me.frEnqFol.BackColor = System.Drawing.SystemColors.Control
        Me.frEnqFol.Controls.Add(Me.opEnqFol_000)
        Me.frEnqFol.Controls.Add(Me.opEnqFol_001)
        Me.frEnqFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frEnqFol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frEnqFol.Location = New System.Drawing.Point(8, 164)
        Me.frEnqFol.Name = "frEnqFol"
        Me.frEnqFol.Size = New System.Drawing.Size(293, 42)
        Me.frEnqFol.TabIndex = 34
        Me.frEnqFol.TabStop = False
        Me.frEnqFol.Text = "Critério de enquadramento da folhas selecionadas"
        '
        'opEnqFol_000
        '
        Me.opEnqFol_000.BackColor = System.Drawing.SystemColors.Control
        Me.opEnqFol_000.Checked = True
        Me.opEnqFol_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opEnqFol_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opEnqFol_000.Location = New System.Drawing.Point(20, 20)
        Me.opEnqFol_000.Name = "opEnqFol_000"
        Me.opEnqFol_000.Size = New System.Drawing.Size(109, 17)
        Me.opEnqFol_000.TabIndex = 36
        Me.opEnqFol_000.TabStop = True
        Me.opEnqFol_000.Text = "Data de Vigência"
        Me.ToolTip1.SetToolTip(Me.opEnqFol_000, "As folhas são enquadradas no intervalo acima a partir da data de vigência.")
        Me.opEnqFol_000.UseVisualStyleBackColor = False
        '
        'opEnqFol_001
        '
        Me.opEnqFol_001.BackColor = System.Drawing.SystemColors.Control
        Me.opEnqFol_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opEnqFol_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opEnqFol_001.Location = New System.Drawing.Point(152, 20)
        Me.opEnqFol_001.Name = "opEnqFol_001"
        Me.opEnqFol_001.Size = New System.Drawing.Size(129, 17)
        Me.opEnqFol_001.TabIndex = 35
        Me.opEnqFol_001.TabStop = True
        Me.opEnqFol_001.Text = "Data de Competência"
        Me.ToolTip1.SetToolTip(Me.opEnqFol_001, "As folhas são enquadradas no intervalo acima a partir da data de competência.")
        Me.opEnqFol_001.UseVisualStyleBackColor = False
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.opRegEmp_000)
        Me.Frame7.Controls.Add(Me.opRegEmp_001)
        Me.Frame7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(336, 440)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Size = New System.Drawing.Size(249, 61)
        Me.Frame7.TabIndex = 31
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
        Me.opRegEmp_000.Size = New System.Drawing.Size(161, 17)
        Me.opRegEmp_000.TabIndex = 33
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
        Me.opRegEmp_001.Size = New System.Drawing.Size(85, 17)
        Me.opRegEmp_001.TabIndex = 32
        Me.opRegEmp_001.TabStop = True
        Me.opRegEmp_001.Text = "Matrícula"
        Me.opRegEmp_001.UseVisualStyleBackColor = False
        '
        'frRub650
        '
        Me.frRub650.BackColor = System.Drawing.SystemColors.Control
        Me.frRub650.Controls.Add(Me.cmdPlst_001)
        Me.frRub650.Controls.Add(Me.txDesc)
        Me.frRub650.Controls.Add(Me.cmdPlst_000)
        Me.frRub650.Controls.Add(Me.txProv)
        Me.frRub650.Controls.Add(Me.Label2)
        Me.frRub650.Controls.Add(Me.Label4)
        Me.frRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frRub650.Location = New System.Drawing.Point(8, 456)
        Me.frRub650.Name = "frRub650"
        Me.frRub650.Size = New System.Drawing.Size(321, 45)
        Me.frRub650.TabIndex = 23
        Me.frRub650.TabStop = False
        Me.frRub650.Text = "Informe as rubricas para a demonstração da rubrica 650"
        '
        'cmdPlst_001
        '
        Me.cmdPlst_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPlst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlst_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPlst_001.Location = New System.Drawing.Point(284, 19)
        Me.cmdPlst_001.Name = "cmdPlst_001"
        Me.cmdPlst_001.Picture = CType(resources.GetObject("cmdPlst_001.Picture"), System.Drawing.Image)
        Me.cmdPlst_001.Size = New System.Drawing.Size(24, 22)
        Me.cmdPlst_001.TabIndex = 27
        Me.cmdPlst_001.Text = "..."
        Me.cmdPlst_001.UseVisualStyleBackColor = False
        '
        'txDesc
        '
        Me.txDesc.Enabled = False
        Me.txDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDesc.Location = New System.Drawing.Point(224, 20)
        Me.txDesc.Name = "txDesc"
        Me.txDesc.Size = New System.Drawing.Size(57, 20)
        Me.txDesc.TabIndex = 26
        '
        'cmdPlst_000
        '
        Me.cmdPlst_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPlst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlst_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPlst_000.Location = New System.Drawing.Point(124, 19)
        Me.cmdPlst_000.Name = "cmdPlst_000"
        Me.cmdPlst_000.Picture = CType(resources.GetObject("cmdPlst_000.Picture"), System.Drawing.Image)
        Me.cmdPlst_000.Size = New System.Drawing.Size(24, 22)
        Me.cmdPlst_000.TabIndex = 25
        Me.cmdPlst_000.Text = "..."
        Me.cmdPlst_000.UseVisualStyleBackColor = False
        '
        'txProv
        '
        Me.txProv.Enabled = False
        Me.txProv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txProv.Location = New System.Drawing.Point(64, 20)
        Me.txProv.Name = "txProv"
        Me.txProv.Size = New System.Drawing.Size(57, 20)
        Me.txProv.TabIndex = 24
        '
        'Label2
        '
        Me.Label2.Appearance = VB6.VB6AppearanceConstants.vbAppearFlat
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.BackStyle = VB6.VB6BackStyleConstants.vbTransparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(168, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Desconto"
        '
        'Label4
        '
        Me.Label4.Appearance = VB6.VB6AppearanceConstants.vbAppearFlat
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.BackStyle = VB6.VB6BackStyleConstants.vbTransparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(11, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Provento"
        '
        'chkProcRub650
        '
        Me.chkProcRub650.BackColor = System.Drawing.SystemColors.Control
        Me.chkProcRub650.Checked = True
        Me.chkProcRub650.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkProcRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProcRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkProcRub650.Location = New System.Drawing.Point(8, 436)
        Me.chkProcRub650.Name = "chkProcRub650"
        Me.chkProcRub650.Size = New System.Drawing.Size(141, 16)
        Me.chkProcRub650.TabIndex = 22
        Me.chkProcRub650.Text = "Processa rubrica 650"
        Me.chkProcRub650.UseVisualStyleBackColor = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.lstTpFol)
        Me.Frame5.Controls.Add(Me.cmdSelTodos)
        Me.Frame5.Controls.Add(Me.cmdDesmTodos)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(308, 80)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(277, 229)
        Me.Frame5.TabIndex = 17
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Seleção de Tipos de Folha de Pagamento"
        '
        'lstTpFol
        '
        Me.lstTpFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTpFol.Location = New System.Drawing.Point(8, 16)
        Me.lstTpFol.Name = "lstTpFol"
        Me.lstTpFol.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstTpFol.Size = New System.Drawing.Size(261, 173)
        Me.lstTpFol.Sorted = True
        Me.lstTpFol.TabIndex = 20
        '
        'cmdSelTodos
        '
        Me.cmdSelTodos.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelTodos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelTodos.Location = New System.Drawing.Point(26, 200)
        Me.cmdSelTodos.Name = "cmdSelTodos"
        Me.cmdSelTodos.Size = New System.Drawing.Size(109, 22)
        Me.cmdSelTodos.TabIndex = 19
        Me.cmdSelTodos.Text = "&Seleciona Todos"
        Me.cmdSelTodos.UseVisualStyleBackColor = False
        '
        'cmdDesmTodos
        '
        Me.cmdDesmTodos.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDesmTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDesmTodos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDesmTodos.Location = New System.Drawing.Point(145, 200)
        Me.cmdDesmTodos.Name = "cmdDesmTodos"
        Me.cmdDesmTodos.Size = New System.Drawing.Size(109, 22)
        Me.cmdDesmTodos.TabIndex = 18
        Me.cmdDesmTodos.Text = "&Desmarca Todos"
        Me.cmdDesmTodos.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.opMgDest_002)
        Me.Frame3.Controls.Add(Me.opMgDest_001)
        Me.Frame3.Controls.Add(Me.opMgDest_000)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(8, 253)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(293, 82)
        Me.Frame3.TabIndex = 13
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Assinale o meio magnético para geração"
        '
        'opMgDest_002
        '
        Me.opMgDest_002.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_002.Location = New System.Drawing.Point(8, 60)
        Me.opMgDest_002.Name = "opMgDest_002"
        Me.opMgDest_002.Size = New System.Drawing.Size(263, 17)
        Me.opMgDest_002.TabIndex = 16
        Me.opMgDest_002.TabStop = True
        Me.opMgDest_002.Text = "Disco Removível (Disquetes de 3 1/2 - 1,44 Mb)"
        Me.opMgDest_002.UseVisualStyleBackColor = False
        '
        'opMgDest_001
        '
        Me.opMgDest_001.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_001.Location = New System.Drawing.Point(8, 40)
        Me.opMgDest_001.Name = "opMgDest_001"
        Me.opMgDest_001.Size = New System.Drawing.Size(282, 17)
        Me.opMgDest_001.TabIndex = 15
        Me.opMgDest_001.TabStop = True
        Me.opMgDest_001.Text = "Disco Rígido (Arquivo conf. Disquete 3 1/2 - 1,44 Mb)"
        Me.opMgDest_001.UseVisualStyleBackColor = False
        '
        'opMgDest_000
        '
        Me.opMgDest_000.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_000.Checked = True
        Me.opMgDest_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_000.Location = New System.Drawing.Point(8, 20)
        Me.opMgDest_000.Name = "opMgDest_000"
        Me.opMgDest_000.Size = New System.Drawing.Size(167, 17)
        Me.opMgDest_000.TabIndex = 14
        Me.opMgDest_000.TabStop = True
        Me.opMgDest_000.Text = "Disco Rígido (Arquivo único)"
        Me.opMgDest_000.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.opAbrang_000)
        Me.Frame2.Controls.Add(Me.opAbrang_001)
        Me.Frame2.Controls.Add(Me.cbFilial)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 209)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(293, 42)
        Me.Frame2.TabIndex = 9
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Abrangência"
        '
        'opAbrang_000
        '
        Me.opAbrang_000.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_000.Checked = True
        Me.opAbrang_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_000.Location = New System.Drawing.Point(20, 16)
        Me.opAbrang_000.Name = "opAbrang_000"
        Me.opAbrang_000.Size = New System.Drawing.Size(72, 20)
        Me.opAbrang_000.TabIndex = 12
        Me.opAbrang_000.TabStop = True
        Me.opAbrang_000.Text = "Empresa"
        Me.opAbrang_000.UseVisualStyleBackColor = False
        '
        'opAbrang_001
        '
        Me.opAbrang_001.BackColor = System.Drawing.SystemColors.Control
        Me.opAbrang_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAbrang_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opAbrang_001.Location = New System.Drawing.Point(137, 16)
        Me.opAbrang_001.Name = "opAbrang_001"
        Me.opAbrang_001.Size = New System.Drawing.Size(52, 16)
        Me.opAbrang_001.TabIndex = 11
        Me.opAbrang_001.TabStop = True
        Me.opAbrang_001.Text = "Filial"
        Me.opAbrang_001.UseVisualStyleBackColor = False
        '
        'cbFilial
        '
        Me.cbFilial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbFilial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFilial.Location = New System.Drawing.Point(192, 12)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(85, 21)
        Me.cbFilial.Style = VB6.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbFilial.TabIndex = 10
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.opCrIdent_000)
        Me.Frame4.Controls.Add(Me.opCrIdent_001)
        Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(8, 127)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(293, 35)
        Me.Frame4.TabIndex = 6
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Critério de identificação do Período"
        '
        'opCrIdent_000
        '
        Me.opCrIdent_000.BackColor = System.Drawing.SystemColors.Control
        Me.opCrIdent_000.Checked = True
        Me.opCrIdent_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCrIdent_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCrIdent_000.Location = New System.Drawing.Point(20, 15)
        Me.opCrIdent_000.Name = "opCrIdent_000"
        Me.opCrIdent_000.Size = New System.Drawing.Size(102, 16)
        Me.opCrIdent_000.TabIndex = 8
        Me.opCrIdent_000.TabStop = True
        Me.opCrIdent_000.Text = "Competência"
        Me.opCrIdent_000.UseVisualStyleBackColor = False
        '
        'opCrIdent_001
        '
        Me.opCrIdent_001.BackColor = System.Drawing.SystemColors.Control
        Me.opCrIdent_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opCrIdent_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opCrIdent_001.Location = New System.Drawing.Point(152, 15)
        Me.opCrIdent_001.Name = "opCrIdent_001"
        Me.opCrIdent_001.Size = New System.Drawing.Size(66, 16)
        Me.opCrIdent_001.TabIndex = 7
        Me.opCrIdent_001.TabStop = True
        Me.opCrIdent_001.Text = "Caixa"
        Me.opCrIdent_001.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txeDataInicio)
        Me.Frame1.Controls.Add(Me.txeDataFinal)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 80)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(293, 45)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Período de geração do arquivo"
        '
        'txeDataInicio
        '
        Me.txeDataInicio.AllowPromptAsInput = False
        Me.txeDataInicio.ClipMode = VB6.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDataInicio.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDataInicio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDataInicio.HidePromptOnLeave = True
        Me.txeDataInicio.Location = New System.Drawing.Point(44, 20)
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
        Me.txeDataFinal.ClipMode = VB6.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDataFinal.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDataFinal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDataFinal.HidePromptOnLeave = True
        Me.txeDataFinal.Location = New System.Drawing.Point(196, 20)
        Me.txeDataFinal.Name = "txeDataFinal"
        Me.txeDataFinal.ResetOnPrompt = False
        Me.txeDataFinal.ResetOnSpace = False
        Me.txeDataFinal.Size = New System.Drawing.Size(82, 20)
        Me.txeDataFinal.TabIndex = 1
        Me.txeDataFinal.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'Label3
        '
        Me.Label3.Appearance = VB6.VB6AppearanceConstants.vbAppearFlat
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.BackStyle = VB6.VB6BackStyleConstants.vbTransparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(164, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Final"
        '
        'Label1
        '
        Me.Label1.Appearance = VB6.VB6AppearanceConstants.vbAppearFlat
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.BackStyle = VB6.VB6BackStyleConstants.vbTransparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(7, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Inicial"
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
        'cmdGeraAMFol
        '
        Me.cmdGeraAMFol.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGeraAMFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGeraAMFol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGeraAMFol.Location = New System.Drawing.Point(384, 512)
        Me.cmdGeraAMFol.Name = "cmdGeraAMFol"
        Me.cmdGeraAMFol.Size = New System.Drawing.Size(201, 22)
        Me.cmdGeraAMFol.TabIndex = 2
        Me.cmdGeraAMFol.Text = "&Geração Dados Folha de Pagamento"
        Me.cmdGeraAMFol.UseVisualStyleBackColor = False
        '
        'PL1
        '
        Me.PL1.BackColor = System.Drawing.SystemColors.Control
        Me.PL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PL1.InvisibleAtRuntime = True
        Me.PL1.KeyPreview = True
        Me.PL1.Location = New System.Drawing.Point(212, 428)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 39
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VB6.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 41)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(594, 39)
        Me.CRTBAR1.TabIndex = 41
        '
        'Label5
        '
        Me.Label5.Appearance = VB6.VB6AppearanceConstants.vbAppearFlat
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.BackStyle = VB6.VB6BackStyleConstants.vbTransparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(8, 507)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(370, 59)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Shape1
        '
        Me.Shape1.Container = Me
        Me.Shape1.Height = 1335.0!
        Me.Shape1.Left = 120.0!
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Name6 = "Shape1"
        Me.Shape1.ParentForm = Me
        Me.Shape1.Top = 5100.0!
        Me.Shape1.Width = 8655.0!
        '
        'Label10
        '
        Me.Label10.Appearance = VB6.VB6AppearanceConstants.vbAppearFlat
        Me.Label10.BackColor = System.Drawing.SystemColors.Window
        Me.Label10.BackStyle = VB6.VB6BackStyleConstants.vbTransparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(13, 343)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(569, 94)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'fInNrArqMgFol
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VB6.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(594, 567)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.chkInclAux)
        Me.Controls.Add(Me.frEnqFol)
        Me.Controls.Add(Me.Frame7)
        Me.Controls.Add(Me.frRub650)
        Me.Controls.Add(Me.chkProcRub650)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdGeraAMFol)
        Me.Controls.Add(Me.PL1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label10)
        Me.HelpContextID = 130200000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(16, 65)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "fInNrArqMgFol"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "IN SRF 086"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        Me.frEnqFol.ResumeLayout(False)
        Me.Frame7.ResumeLayout(False)
        Me.frRub650.ResumeLayout(False)
        Me.frRub650.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.PL1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CRTBAR1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Shape1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Public WithEvents Picture1 As VB6.VB6PictureBox
	Public WithEvents lblTitulo As VB6.VB6Label
	Public WithEvents Label96 As VB6.VB6Label
	Public WithEvents chkInclAux As VB6.VB6CheckBox
	Public WithEvents frEnqFol As VB6.VB6Frame
	Public WithEvents opEnqFol_000 As VB6.VB6OptionButton
	Public WithEvents opEnqFol_001 As VB6.VB6OptionButton
	Public WithEvents Frame7 As VB6.VB6Frame
	Public WithEvents opRegEmp_000 As VB6.VB6OptionButton
	Public WithEvents opRegEmp_001 As VB6.VB6OptionButton
	Public WithEvents frRub650 As VB6.VB6Frame
	Public WithEvents cmdPlst_001 As VB6.VB6CommandButton
	Public WithEvents txDesc As VB6.VB6TextBox
	Public WithEvents cmdPlst_000 As VB6.VB6CommandButton
	Public WithEvents txProv As VB6.VB6TextBox
	Public WithEvents Label2 As VB6.VB6Label
	Public WithEvents Label4 As VB6.VB6Label
	Public WithEvents chkProcRub650 As VB6.VB6CheckBox
	Public WithEvents Frame5 As VB6.VB6Frame
	Public WithEvents lstTpFol As VB6.VB6ListBox
	Public WithEvents cmdSelTodos As VB6.VB6CommandButton
	Public WithEvents cmdDesmTodos As VB6.VB6CommandButton
	Public WithEvents Frame3 As VB6.VB6Frame
	Public WithEvents opMgDest_002 As VB6.VB6OptionButton
	Public WithEvents opMgDest_001 As VB6.VB6OptionButton
	Public WithEvents opMgDest_000 As VB6.VB6OptionButton
	Public WithEvents Frame2 As VB6.VB6Frame
	Public WithEvents opAbrang_000 As VB6.VB6OptionButton
	Public WithEvents opAbrang_001 As VB6.VB6OptionButton
	Public WithEvents cbFilial As VB6.VB6ComboBox
	Public WithEvents Frame4 As VB6.VB6Frame
	Public WithEvents opCrIdent_000 As VB6.VB6OptionButton
	Public WithEvents opCrIdent_001 As VB6.VB6OptionButton
	Public WithEvents Frame1 As VB6.VB6Frame
	Public WithEvents txeDataInicio As VB6.VB6MaskEdBox
	Public WithEvents txeDataFinal As VB6.VB6MaskEdBox
	Public WithEvents Label3 As VB6.VB6Label
	Public WithEvents Label1 As VB6.VB6Label
	Public WithEvents CMDialog1_old As VB6.VB6CommonDialog
	Public WithEvents cmdGeraAMFol As VB6.VB6CommandButton
	Public WithEvents PL1 As CRPLst80.PL
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents Label5 As VB6.VB6Label
    Public WithEvents Shape1 As VB6.VB6Shape
    Public WithEvents Label10 As VB6.VB6Label
#End Region 
End Class
