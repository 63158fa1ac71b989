<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fPrNrArqMgFol
    Inherits VBLibrary.VB6Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opEnqFol = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opEnqFol_000, opEnqFol_001})
        opRegEmp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opRegEmp_001, opRegEmp_000})
        cmdPlst = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)(New VBLibrary.VB6CommandButton() {cmdPlst_000, cmdPlst_001})
        opMgDest = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opMgDest_001, opMgDest_000})
        opAbrang = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAbrang_000, opAbrang_001})
        opCrIdent = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opCrIdent_000, opCrIdent_001})
        MyBase.ObjectIsInitializing = False
    End Sub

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

    Public opEnqFol As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opRegEmp As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public cmdPlst As VBLibrary.VB6ControlArray(Of VBLibrary.VB6CommandButton)
    Public opMgDest As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opAbrang As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    Public opCrIdent As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fPrNrArqMgFol))
        Me.Picture1 = New VBLibrary.VB6PictureBox()
        Me.lblTitulo = New VBLibrary.VB6Label()
        Me.Label96 = New VBLibrary.VB6Label()
        Me.frEnqFol = New VBLibrary.VB6Frame()
        Me.opEnqFol_000 = New VBLibrary.VB6OptionButton()
        Me.opEnqFol_001 = New VBLibrary.VB6OptionButton()
        Me.chkInclAux = New VBLibrary.VB6CheckBox()
        Me.chkProcRub650 = New VBLibrary.VB6CheckBox()
        Me.Frame7 = New VBLibrary.VB6Frame()
        Me.opRegEmp_001 = New VBLibrary.VB6OptionButton()
        Me.opRegEmp_000 = New VBLibrary.VB6OptionButton()
        Me.frRub650 = New VBLibrary.VB6Frame()
        Me.txProv = New VBLibrary.VB6TextBox()
        Me.cmdPlst_000 = New VBLibrary.VB6CommandButton()
        Me.txDesc = New VBLibrary.VB6TextBox()
        Me.cmdPlst_001 = New VBLibrary.VB6CommandButton()
        Me.Label4 = New VBLibrary.VB6Label()
        Me.Label2 = New VBLibrary.VB6Label()
        Me.Frame5 = New VBLibrary.VB6Frame()
        Me.lstTpFol = New VBLibrary.VB6ListBox()
        Me.cmdSelTodos = New VBLibrary.VB6CommandButton()
        Me.cmdDesmTodos = New VBLibrary.VB6CommandButton()
        Me.Frame3 = New VBLibrary.VB6Frame()
        Me.opMgDest_001 = New VBLibrary.VB6OptionButton()
        Me.opMgDest_000 = New VBLibrary.VB6OptionButton()
        Me.Frame2 = New VBLibrary.VB6Frame()
        Me.opAbrang_000 = New VBLibrary.VB6OptionButton()
        Me.opAbrang_001 = New VBLibrary.VB6OptionButton()
        Me.cbFilial = New VBLibrary.VB6ComboBox()
        Me.Frame4 = New VBLibrary.VB6Frame()
        Me.opCrIdent_000 = New VBLibrary.VB6OptionButton()
        Me.opCrIdent_001 = New VBLibrary.VB6OptionButton()
        Me.Frame1 = New VBLibrary.VB6Frame()
        Me.txeDataInicio = New VBLibrary.VB6MaskEdBox()
        Me.txeDataFinal = New VBLibrary.VB6MaskEdBox()
        Me.Label3 = New VBLibrary.VB6Label()
        Me.Label1 = New VBLibrary.VB6Label()
        Me.CMDialog1_old = New VBLibrary.VB6CommonDialog()
        Me.cmdGeraAMFol = New VBLibrary.VB6CommandButton()
        Me.PL1 = New CRPLst80.PL()
        Me.CRTBAR1 = New CRToolBar80.CRTBAR()
        Me.Label5 = New VBLibrary.VB6Label()
        Me.Shape1 = New VBLibrary.VB6Shape()
        Me.Label10 = New VBLibrary.VB6Label()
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
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.vbFixedSingle
        Me.Picture1.Controls.Add(Me.lblTitulo)
        Me.Picture1.Controls.Add(Me.Label96)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(595, 41)
        Me.Picture1.TabIndex = 37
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
        Me.lblTitulo.Size = New System.Drawing.Size(175, 13)
        Me.lblTitulo.TabIndex = 38
        Me.lblTitulo.Text = "Geração Folha de Pagamento"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.BackColor = System.Drawing.SystemColors.Control
        Me.Label96.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label96.Location = New System.Drawing.Point(28, 20)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(337, 13)
        Me.Label96.TabIndex = 39
        Me.Label96.Text = "Geração do arquivo folha de pagamento referente à Portaria INSS 42."
        '
        'frEnqFol
        '
        Me.frEnqFol.BackColor = System.Drawing.SystemColors.Control
        Me.frEnqFol.Controls.Add(Me.opEnqFol_000)
        Me.frEnqFol.Controls.Add(Me.opEnqFol_001)
        Me.frEnqFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frEnqFol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frEnqFol.Location = New System.Drawing.Point(8, 172)
        Me.frEnqFol.Name = "frEnqFol"
        Me.frEnqFol.Size = New System.Drawing.Size(293, 41)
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
        Me.opEnqFol_000.Location = New System.Drawing.Point(20, 19)
        Me.opEnqFol_000.Name = "opEnqFol_000"
        Me.opEnqFol_000.Size = New System.Drawing.Size(118, 17)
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
        Me.opEnqFol_001.Location = New System.Drawing.Point(152, 19)
        Me.opEnqFol_001.Name = "opEnqFol_001"
        Me.opEnqFol_001.Size = New System.Drawing.Size(138, 17)
        Me.opEnqFol_001.TabIndex = 35
        Me.opEnqFol_001.TabStop = True
        Me.opEnqFol_001.Text = "Data de Competência"
        Me.ToolTip1.SetToolTip(Me.opEnqFol_001, "As folhas são enquadradas no intervalo acima a partir da data de competência.")
        Me.opEnqFol_001.UseVisualStyleBackColor = False
        '
        'chkInclAux
        '
        Me.chkInclAux.BackColor = System.Drawing.SystemColors.Control
        Me.chkInclAux.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInclAux.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInclAux.Location = New System.Drawing.Point(308, 316)
        Me.chkInclAux.Name = "chkInclAux"
        Me.chkInclAux.Size = New System.Drawing.Size(279, 17)
        Me.chkInclAux.TabIndex = 33
        Me.chkInclAux.Text = "Inclui Rubricas Auxiliares Incidentes nas Bases"
        Me.ToolTip1.SetToolTip(Me.chkInclAux, "Inclui no arquivo gerado as rubricas auxiliares que fazem parte das bases de cálc" & _
        "ulo para IRRF e INSS como tipo ""A"".")
        Me.chkInclAux.UseVisualStyleBackColor = False
        '
        'chkProcRub650
        '
        Me.chkProcRub650.BackColor = System.Drawing.SystemColors.Control
        Me.chkProcRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProcRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkProcRub650.Location = New System.Drawing.Point(8, 443)
        Me.chkProcRub650.Name = "chkProcRub650"
        Me.chkProcRub650.Size = New System.Drawing.Size(133, 17)
        Me.chkProcRub650.TabIndex = 32
        Me.chkProcRub650.Text = "Processa rubrica 650"
        Me.chkProcRub650.UseVisualStyleBackColor = False
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.opRegEmp_001)
        Me.Frame7.Controls.Add(Me.opRegEmp_000)
        Me.Frame7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(336, 448)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Size = New System.Drawing.Size(249, 61)
        Me.Frame7.TabIndex = 28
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
        Me.opRegEmp_001.Size = New System.Drawing.Size(91, 17)
        Me.opRegEmp_001.TabIndex = 30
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
        Me.opRegEmp_000.Size = New System.Drawing.Size(167, 17)
        Me.opRegEmp_000.TabIndex = 29
        Me.opRegEmp_000.TabStop = True
        Me.opRegEmp_000.Text = "Código Interno do Sistema"
        Me.opRegEmp_000.UseVisualStyleBackColor = False
        '
        'frRub650
        '
        Me.frRub650.BackColor = System.Drawing.SystemColors.Control
        Me.frRub650.Controls.Add(Me.txProv)
        Me.frRub650.Controls.Add(Me.cmdPlst_000)
        Me.frRub650.Controls.Add(Me.txDesc)
        Me.frRub650.Controls.Add(Me.cmdPlst_001)
        Me.frRub650.Controls.Add(Me.Label4)
        Me.frRub650.Controls.Add(Me.Label2)
        Me.frRub650.Enabled = False
        Me.frRub650.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frRub650.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frRub650.Location = New System.Drawing.Point(8, 464)
        Me.frRub650.Name = "frRub650"
        Me.frRub650.Size = New System.Drawing.Size(321, 45)
        Me.frRub650.TabIndex = 21
        Me.frRub650.TabStop = False
        Me.frRub650.Text = "Informe as rubricas para a demonstração da rubrica 650"
        '
        'txProv
        '
        Me.txProv.Enabled = False
        Me.txProv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txProv.Location = New System.Drawing.Point(64, 20)
        Me.txProv.Name = "txProv"
        Me.txProv.Size = New System.Drawing.Size(57, 20)
        Me.txProv.TabIndex = 26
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
        'txDesc
        '
        Me.txDesc.Enabled = False
        Me.txDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDesc.Location = New System.Drawing.Point(224, 20)
        Me.txDesc.Name = "txDesc"
        Me.txDesc.Size = New System.Drawing.Size(57, 20)
        Me.txDesc.TabIndex = 23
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
        Me.cmdPlst_001.TabIndex = 22
        Me.cmdPlst_001.Text = "..."
        Me.cmdPlst_001.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(11, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Provento"
        '
        'Label2
        '
        Me.Label2.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(168, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Desconto"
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
        Me.Frame5.Size = New System.Drawing.Size(277, 225)
        Me.Frame5.TabIndex = 16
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
        Me.lstTpFol.TabIndex = 19
        '
        'cmdSelTodos
        '
        Me.cmdSelTodos.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelTodos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelTodos.Location = New System.Drawing.Point(25, 196)
        Me.cmdSelTodos.Name = "cmdSelTodos"
        Me.cmdSelTodos.Size = New System.Drawing.Size(109, 22)
        Me.cmdSelTodos.TabIndex = 18
        Me.cmdSelTodos.Text = "&Seleciona Todos"
        Me.cmdSelTodos.UseVisualStyleBackColor = False
        '
        'cmdDesmTodos
        '
        Me.cmdDesmTodos.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDesmTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDesmTodos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDesmTodos.Location = New System.Drawing.Point(146, 196)
        Me.cmdDesmTodos.Name = "cmdDesmTodos"
        Me.cmdDesmTodos.Size = New System.Drawing.Size(109, 22)
        Me.cmdDesmTodos.TabIndex = 17
        Me.cmdDesmTodos.Text = "&Desmarca Todos"
        Me.cmdDesmTodos.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.opMgDest_001)
        Me.Frame3.Controls.Add(Me.opMgDest_000)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(8, 260)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(293, 73)
        Me.Frame3.TabIndex = 13
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Assinale o meio magnético para geração"
        '
        'opMgDest_001
        '
        Me.opMgDest_001.BackColor = System.Drawing.SystemColors.Control
        Me.opMgDest_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMgDest_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMgDest_001.Location = New System.Drawing.Point(5, 48)
        Me.opMgDest_001.Name = "opMgDest_001"
        Me.opMgDest_001.Size = New System.Drawing.Size(283, 18)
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
        Me.opMgDest_000.Location = New System.Drawing.Point(5, 24)
        Me.opMgDest_000.Name = "opMgDest_000"
        Me.opMgDest_000.Size = New System.Drawing.Size(167, 18)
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
        Me.Frame2.Location = New System.Drawing.Point(8, 216)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(293, 41)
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
        Me.opAbrang_000.Location = New System.Drawing.Point(24, 16)
        Me.opAbrang_000.Name = "opAbrang_000"
        Me.opAbrang_000.Size = New System.Drawing.Size(72, 17)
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
        Me.opAbrang_001.Location = New System.Drawing.Point(136, 16)
        Me.opAbrang_001.Name = "opAbrang_001"
        Me.opAbrang_001.Size = New System.Drawing.Size(54, 17)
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
        Me.cbFilial.Location = New System.Drawing.Point(192, 13)
        Me.cbFilial.Name = "cbFilial"
        Me.cbFilial.Size = New System.Drawing.Size(85, 21)
        Me.cbFilial.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbFilial.TabIndex = 10
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.opCrIdent_000)
        Me.Frame4.Controls.Add(Me.opCrIdent_001)
        Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(8, 128)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(293, 41)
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
        Me.opCrIdent_000.Location = New System.Drawing.Point(20, 19)
        Me.opCrIdent_000.Name = "opCrIdent_000"
        Me.opCrIdent_000.Size = New System.Drawing.Size(94, 17)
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
        Me.opCrIdent_001.Location = New System.Drawing.Point(176, 19)
        Me.opCrIdent_001.Name = "opCrIdent_001"
        Me.opCrIdent_001.Size = New System.Drawing.Size(58, 17)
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
        Me.txeDataInicio.ClipMode = VBLibrary.MSMask.ClipModeConstants.mskExcludeLiterals
        Me.txeDataInicio.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.txeDataInicio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txeDataInicio.HidePromptOnLeave = True
        Me.txeDataInicio.Location = New System.Drawing.Point(49, 20)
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
        Me.Label3.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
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
        Me.Label1.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(12, 23)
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
        Me.cmdGeraAMFol.Location = New System.Drawing.Point(381, 516)
        Me.cmdGeraAMFol.Name = "cmdGeraAMFol"
        Me.cmdGeraAMFol.Size = New System.Drawing.Size(205, 22)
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
        Me.PL1.Location = New System.Drawing.Point(344, 520)
        Me.PL1.Name = "PL1"
        Me.PL1.Size = New System.Drawing.Size(22, 22)
        Me.PL1.TabIndex = 38
        '
        'CRTBAR1
        '
        Me.CRTBAR1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.CRTBAR1.BackColor = System.Drawing.SystemColors.Control
        Me.CRTBAR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CRTBAR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRTBAR1.Location = New System.Drawing.Point(0, 41)
        Me.CRTBAR1.Name = "CRTBAR1"
        Me.CRTBAR1.Size = New System.Drawing.Size(595, 39)
        Me.CRTBAR1.TabIndex = 40
        '
        'Label5
        '
        Me.Label5.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(8, 512)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(357, 59)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Shape1
        '
        Me.Shape1.Container = Me
        Me.Shape1.Height = 1515.0!
        Me.Shape1.Left = 120.0!
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Name6 = "Shape1"
        Me.Shape1.ParentForm = Me
        Me.Shape1.Top = 5100.0!
        Me.Shape1.Width = 8655.0!
        '
        'Label10
        '
        Me.Label10.Appearance = VBLibrary.VB6AppearanceConstants.vbFlat
        Me.Label10.BackColor = System.Drawing.SystemColors.Window
        Me.Label10.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(11, 344)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(571, 97)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'fPrNrArqMgFol
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(595, 571)
        Me.Controls.Add(Me.CRTBAR1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.frEnqFol)
        Me.Controls.Add(Me.chkInclAux)
        Me.Controls.Add(Me.chkProcRub650)
        Me.Controls.Add(Me.Frame7)
        Me.Controls.Add(Me.frRub650)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdGeraAMFol)
        Me.Controls.Add(Me.PL1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label10)
        Me.HelpContextID = 680000
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(16, 65)
        Me.MaxButton = False
        Me.MDIChild = True
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "fPrNrArqMgFol"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Portaria INSS 42"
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
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents Label96 As VBLibrary.VB6Label
    Public WithEvents lblTitulo As VBLibrary.VB6Label
    Public WithEvents frEnqFol As VBLibrary.VB6Frame
    Public WithEvents opEnqFol_000 As VBLibrary.VB6OptionButton
    Public WithEvents opEnqFol_001 As VBLibrary.VB6OptionButton
    Public WithEvents chkInclAux As VBLibrary.VB6CheckBox
    Public WithEvents chkProcRub650 As VBLibrary.VB6CheckBox
    Public WithEvents Frame7 As VBLibrary.VB6Frame
    Public WithEvents opRegEmp_001 As VBLibrary.VB6OptionButton
    Public WithEvents opRegEmp_000 As VBLibrary.VB6OptionButton
    Public WithEvents frRub650 As VBLibrary.VB6Frame
    Public WithEvents txProv As VBLibrary.VB6TextBox
    Public WithEvents cmdPlst_000 As VBLibrary.VB6CommandButton
    Public WithEvents txDesc As VBLibrary.VB6TextBox
    Public WithEvents cmdPlst_001 As VBLibrary.VB6CommandButton
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Frame5 As VBLibrary.VB6Frame
    Public WithEvents lstTpFol As VBLibrary.VB6ListBox
    Public WithEvents cmdSelTodos As VBLibrary.VB6CommandButton
    Public WithEvents cmdDesmTodos As VBLibrary.VB6CommandButton
    Public WithEvents Frame3 As VBLibrary.VB6Frame
    Public WithEvents opMgDest_001 As VBLibrary.VB6OptionButton
    Public WithEvents opMgDest_000 As VBLibrary.VB6OptionButton
    Public WithEvents Frame2 As VBLibrary.VB6Frame
    Public WithEvents opAbrang_000 As VBLibrary.VB6OptionButton
    Public WithEvents opAbrang_001 As VBLibrary.VB6OptionButton
    Public WithEvents cbFilial As VBLibrary.VB6ComboBox
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents opCrIdent_000 As VBLibrary.VB6OptionButton
    Public WithEvents opCrIdent_001 As VBLibrary.VB6OptionButton
    Public WithEvents Frame1 As VBLibrary.VB6Frame
    Public WithEvents txeDataInicio As VBLibrary.VB6MaskEdBox
    Public WithEvents txeDataFinal As VBLibrary.VB6MaskEdBox
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdGeraAMFol As VBLibrary.VB6CommandButton
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents Shape1 As VBLibrary.VB6Shape
    Public WithEvents Label10 As VBLibrary.VB6Label
End Class
