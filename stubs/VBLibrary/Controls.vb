' Stands in for the controls and components of the VB6 migration run-time VBLibrary, written
' from the program's callers: WinForms controls with the VB6 members and events the code uses.
Imports System.ComponentModel

Namespace VBLibrary

    Friend Module VB6Events
        ' VB6 raises no Click/Change while the form's designer code sets the initial values.
        Friend Function Quiet(ByVal c As Control) As Boolean
            Dim f As VB6Form = TryCast(c.FindForm(), VB6Form)
            Return f Is Nothing OrElse f.ObjectIsInitializing
        End Function

        Friend Function ShiftOf(ByVal e As KeyEventArgs) As Short
            Return CShort(If(e.Shift, 1, 0) + If(e.Control, 2, 0) + If(e.Alt, 4, 0))
        End Function
    End Module

    Public Class VB6Label
        Inherits Label

        Public Property Appearance As VB6AppearanceConstants
        Public Property BackStyle As VB6BackStyleConstants = CType(1, VB6BackStyleConstants)

        Public Overrides Property BackColor As Color
            Get
                Return If(BackStyle = VB6BackStyleConstants.vbTransparent, Color.Transparent, MyBase.BackColor)
            End Get
            Set(ByVal value As Color)
                MyBase.BackColor = value
            End Set
        End Property

        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class VB6OptionButton
        Inherits RadioButton

        ' VB6 raises Click whenever the button becomes selected, from code too.
        Public Shadows Event Click()

        Public Property Value As Boolean
            Get
                Return Checked
            End Get
            Set(ByVal value As Boolean)
                Checked = value
            End Set
        End Property

        Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
            MyBase.OnCheckedChanged(e)
            If Checked AndAlso Not Quiet(Me) Then RaiseEvent Click()
        End Sub
    End Class

    Public Class VB6CheckBox
        Inherits CheckBox

        ' VB6 raises Click whenever Value changes, from code too.
        Public Shadows Event Click()

        Public Property Value As VBRUN.CheckBoxConstants
            Get
                Return CType(CheckState, VBRUN.CheckBoxConstants)
            End Get
            Set(ByVal value As VBRUN.CheckBoxConstants)
                CheckState = CType(value, CheckState)
            End Set
        End Property

        Protected Overrides Sub OnCheckStateChanged(ByVal e As EventArgs)
            MyBase.OnCheckStateChanged(e)
            If Not Quiet(Me) Then RaiseEvent Click()
        End Sub
    End Class

    Public Class VB6Frame
        Inherits GroupBox
    End Class

    Public Class VB6TextBox
        Inherits TextBox

        Public Event Change()
        Public Shadows Event KeyDown(ByRef KeyCode As Short, ByRef Shift As Short)
        Public Shadows Event KeyPress(ByRef KeyAscii As Short)

        Public Property HelpContextID As Integer

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not Quiet(Me) Then RaiseEvent Change()
        End Sub

        ' A handler that sets the code to 0 swallows the key; another code replaces it.
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim k As Short = CShort(e.KeyCode), s As Short = ShiftOf(e)
            RaiseEvent KeyDown(k, s)
            If k = 0 Then e.SuppressKeyPress = True : e.Handled = True
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            Dim k As Short = CShort(AscW(e.KeyChar))
            RaiseEvent KeyPress(k)
            If k = 0 Then e.Handled = True Else e.KeyChar = ChrW(k)
            MyBase.OnKeyPress(e)
        End Sub

        Public Property SelStart As Integer
            Get
                Return SelectionStart
            End Get
            Set(ByVal value As Integer)
                SelectionStart = value
            End Set
        End Property

        Public Property SelLength As Integer
            Get
                Return SelectionLength
            End Get
            Set(ByVal value As Integer)
                SelectionLength = value
            End Set
        End Property

        Public Sub SetFocus()
            Focus()
        End Sub
    End Class

    Public Class VB6MaskEdBox
        Inherits MaskedTextBox

        Public Event Change()
        Public Shadows Event KeyDown(ByRef KeyCode As Short, ByRef Shift As Short)

        ''' <summary>
        ''' ClipMode is only stored, so copying always follows MaskedTextBox's own settings. In VB6,
        ''' ClipMode decides whether the mask's literals go to the clipboard on cut and copy.
        ''' </summary>
        Public Property ClipMode As MSMask.ClipModeConstants
        ' VB6 display format of FormattedText ("" for none).
        Public Property Format As String = ""

        Private mMascara As Boolean

        ' Mono's MaskedTextBox empties the text and drops the TextMaskFormat when Mask is set; VB6 keeps
        ' the text, and .NET both.
        Public Shadows Property Mask As String
            Get
                Return MyBase.Mask
            End Get
            Set(ByVal value As String)
                Dim s As String = If(MyBase.Mask = "", Text, ClipText), f As MaskFormat = TextMaskFormat
                mMascara = True
                MyBase.Mask = value
                TextMaskFormat = f
                Text = s
                mMascara = False
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not mMascara AndAlso Not Quiet(Me) Then RaiseEvent Change()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim k As Short = CShort(e.KeyCode), s As Short = ShiftOf(e)
            RaiseEvent KeyDown(k, s)
            If k = 0 Then e.SuppressKeyPress = True : e.Handled = True
            MyBase.OnKeyDown(e)
        End Sub

        Private Function MaskText(ByVal prompts As Boolean, ByVal literals As Boolean) As String
            Dim p As MaskedTextProvider = MaskedTextProvider
            Return If(p Is Nothing, Text, p.ToString(prompts, literals))
        End Function

        ' The text as shown: literals and prompts, then the Format.
        Public ReadOnly Property FormattedText As String
            Get
                Dim s As String = MaskText(True, True)
                Return If(String.IsNullOrEmpty(Format), s, VB6Methods.Format6(s, Format))
            End Get
        End Property

        ' The text without the mask's literals.
        Public ReadOnly Property ClipText As String
            Get
                Return MaskText(False, False)
            End Get
        End Property

        Public Sub SetFocus()
            Focus()
        End Sub
    End Class

    Public Class VB6CommandButton
        Inherits Button

        Private mPicture, mDisabledPicture As Image

        Public Property Picture As Image
            Get
                Return mPicture
            End Get
            Set(ByVal value As Image)
                mPicture = value : ShowPicture()
            End Set
        End Property

        Public Property DisabledPicture As Image
            Get
                Return mDisabledPicture
            End Get
            Set(ByVal value As Image)
                mDisabledPicture = value : ShowPicture()
            End Set
        End Property

        Private Sub ShowPicture()
            Image = If(Not Enabled AndAlso mDisabledPicture IsNot Nothing, mDisabledPicture, mPicture)
        End Sub

        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            ShowPicture()
        End Sub

        Public Sub SetFocus()
            Focus()
        End Sub
    End Class

    Public Class VB6PictureBox
        Inherits PictureBox

        Public Property Appearance As VB6AppearanceConstants
        ''' <summary>
        ''' AutoRedraw and Appearance are only stored. In VB6, AutoRedraw keeps drawn graphics
        ''' persistent and Appearance switches between flat and 3D.
        ''' </summary>
        Public Property AutoRedraw As Boolean

        Public Shadows Property BorderStyle As VB6BorderStyleConstants
            Get
                Return If(MyBase.BorderStyle = Windows.Forms.BorderStyle.None, VB6BorderStyleConstants.vbBSNone, VB6BorderStyleConstants.vbFixedSingle)
            End Get
            Set(ByVal value As VB6BorderStyleConstants)
                MyBase.BorderStyle = If(value = VB6BorderStyleConstants.vbBSNone, Windows.Forms.BorderStyle.None, Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Property Picture As Image
            Get
                Return Image
            End Get
            Set(ByVal value As Image)
                Image = value
            End Set
        End Property
    End Class

    ' A VB6 Shape: a rectangle (twips) painted on its container.
    Public Class VB6Shape
        Inherits Component
        Implements ISupportInitialize

        Private mContainer As Control
        Private mLeft, mTop, mWidth, mHeight As Single
        Private mVisible As Boolean = True

        Public Property Name As String
        Public Property Name6 As String
        Public Property ParentForm As Form

        Public Shadows Property Container As Control
            Get
                Return mContainer
            End Get
            Set(ByVal value As Control)
                If mContainer IsNot Nothing Then RemoveHandler mContainer.Paint, AddressOf PaintOn
                mContainer = value
                If value IsNot Nothing Then AddHandler value.Paint, AddressOf PaintOn
                Redraw()
            End Set
        End Property

        Public Property Left As Single
            Get
                Return mLeft
            End Get
            Set(ByVal value As Single)
                mLeft = value : Redraw()
            End Set
        End Property

        Public Property Top As Single
            Get
                Return mTop
            End Get
            Set(ByVal value As Single)
                mTop = value : Redraw()
            End Set
        End Property

        Public Property Width As Single
            Get
                Return mWidth
            End Get
            Set(ByVal value As Single)
                mWidth = value : Redraw()
            End Set
        End Property

        Public Property Height As Single
            Get
                Return mHeight
            End Get
            Set(ByVal value As Single)
                mHeight = value : Redraw()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value : Redraw()
            End Set
        End Property

        Private Sub Redraw()
            If mContainer IsNot Nothing Then mContainer.Invalidate()
        End Sub

        Private Sub PaintOn(ByVal sender As Object, ByVal e As PaintEventArgs)
            If mVisible Then e.Graphics.DrawRectangle(SystemPens.ControlDark, mLeft / 15, mTop / 15, mWidth / 15 - 1, mHeight / 15 - 1)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class VB6SSTab
        Inherits TabControl
        Implements ISupportInitialize

        Private mPrevious As Integer

        Public Shadows Event Click(ByRef PreviousTab As Short)

        ''' <summary>
        ''' Both values are only stored. VB6's SSTab uses them to align captions and limit the width
        ''' of each tab.
        ''' </summary>
        Public Property TabCaptionAlignment As StringAlignment
        Public Property TabMaxWidth As Single

        Public Property Tab As Short
            Get
                Return CShort(SelectedIndex)
            End Get
            Set(ByVal value As Short)
                SelectedIndex = value
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            Dim p As Short = CShort(mPrevious)
            mPrevious = SelectedIndex
            If Not Quiet(Me) Then RaiseEvent Click(p)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class VB6ComboBox
        Inherits ComboBox

        ' VB6 raises Click when the selection changes, from code too.
        Public Shadows Event Click()

        Private ReadOnly mData As New List(Of Integer)
        Public ReadOnly Property NewIndex As Integer

        ''' <summary>
        ''' The index argument is ignored and the item always goes to the end with ItemData 0. In
        ''' VB6, AddItem with an index inserts the item at that position, and NewIndex then reports
        ''' that position.
        ''' </summary>
        Public Sub AddItem(ByVal item As Object, Optional ByVal index As Integer = -1)
            _NewIndex = Items.Add(CStr(item))
            mData.Insert(_NewIndex, 0)
        End Sub

        Public Sub Clear()
            Items.Clear() : mData.Clear()
        End Sub

        Public ReadOnly Property ListCount As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Property ListIndex As Integer
            Get
                Return SelectedIndex
            End Get
            Set(ByVal value As Integer)
                SelectedIndex = value
            End Set
        End Property

        Public Property ItemData(ByVal index As Integer) As Integer
            Get
                Return mData(index)
            End Get
            Set(ByVal value As Integer)
                mData(index) = value
            End Set
        End Property

        Public ReadOnly Property List(ByVal index As Integer) As String
            Get
                Return If(index >= 0 AndAlso index < Items.Count, CStr(Items(index)), "")
            End Get
        End Property

        Public Property Style As VBRUN.ComboBoxConstants
            Get
                Return If(DropDownStyle = ComboBoxStyle.DropDownList, VBRUN.ComboBoxConstants.vbComboDropdownList, 0)
            End Get
            Set(ByVal value As VBRUN.ComboBoxConstants)
                ' Style 1 (vbComboSimple) becomes a drop-down here, and the getter reports it as
                ' 0. In VB6 it is a simple combo whose list is always shown.
                DropDownStyle = If(value = VBRUN.ComboBoxConstants.vbComboDropdownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If Not Quiet(Me) Then RaiseEvent Click()
        End Sub
    End Class

    ' An indexed property (List(i), Selected(i), ColWidth(i) ...) that code both reads and writes.
    Public Class VB6IndexedProperty(Of TValue)
        Private ReadOnly mGet As Func(Of Integer, TValue)
        Private ReadOnly mSet As Action(Of Integer, TValue)

        Friend Sub New(ByVal getter As Func(Of Integer, TValue), ByVal setter As Action(Of Integer, TValue))
            mGet = getter : mSet = setter
        End Sub

        Default Public Property Item(ByVal index As Integer) As TValue
            Get
                Return mGet(index)
            End Get
            Set(ByVal value As TValue)
                mSet(index, value)
            End Set
        End Property
    End Class

    Public Class VB6ListBox
        Inherits ListBox

        ' VB6 raises Click when the selection changes, from code too.
        Public Shadows Event Click()

        ''' <summary>
        ''' The index argument is ignored and the item is always appended, unlike VB6, where AddItem
        ''' with an index inserts the item at that position.
        ''' </summary>
        Public Sub AddItem(ByVal item As Object, Optional ByVal index As Integer = -1)
            Items.Add(CStr(item))
        End Sub

        ' VB6: in a multi-select list, ListIndex (and Text) is the item last clicked, selected or not.
        Private mClicked As Integer = -1

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim i = IndexFromPoint(e.Location)
            If i >= 0 Then mClicked = i
            MyBase.OnMouseDown(e)
        End Sub

        Public Sub Clear()
            Items.Clear()
            mClicked = -1
        End Sub

        Public ReadOnly Property ListCount As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>
        ''' ListIndex can only be read here. VB6 lets code set it to select an item, or to -1 to
        ''' clear the selection.
        ''' </summary>
        Public ReadOnly Property ListIndex As Integer
            Get
                Return If(SelectionMode = SelectionMode.One, SelectedIndex, mClicked)
            End Get
        End Property

        Public ReadOnly Property Selected As VB6IndexedProperty(Of Boolean)
            Get
                Return New VB6IndexedProperty(Of Boolean)(AddressOf GetSelected, AddressOf set_Selected)
            End Get
        End Property

        Public Sub set_Selected(ByVal index As Integer, ByVal value As Boolean)
            SetSelected(index, value)
        End Sub

        Public ReadOnly Property List As VB6IndexedProperty(Of String)
            Get
                Return New VB6IndexedProperty(Of String)(Function(i) If(i >= 0 AndAlso i < Items.Count, CStr(Items(i)), ""), AddressOf set_List)
            End Get
        End Property

        Public Sub set_List(ByVal index As Integer, ByVal value As String)
            Items(index) = value
        End Sub

        Public Overrides Property Text As String
            Get
                Return List(ListIndex)
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If Not Quiet(Me) Then RaiseEvent Click()
        End Sub
    End Class

    ' A VB6 ListBox with check boxes: Selected(i) is the item's check.
    Public Class VB6CheckedListBox
        Inherits CheckedListBox

        Public ReadOnly Property NewIndex As Integer

        ''' <summary>
        ''' The index argument is ignored and the item is always appended. VB6 inserts it at the
        ''' given position.
        ''' </summary>
        Public Sub AddItem(ByVal item As Object, Optional ByVal index As Integer = -1)
            _NewIndex = Items.Add(CStr(item))
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub

        Public ReadOnly Property Selected As VB6IndexedProperty(Of Boolean)
            Get
                Return New VB6IndexedProperty(Of Boolean)(AddressOf GetItemChecked, AddressOf SetItemChecked)
            End Get
        End Property
    End Class

    Public Class VB6Menu
        Inherits ToolStripMenuItem

        Public Property HelpContextID As Integer

        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class VB6MainMenu
        Inherits MenuStrip
    End Class

    Public Class VB6Timer
        Inherits Timer

        Public Event Timer()
        Public Property Name6 As String
        Public Property ParentForm As Form

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub OnTick(ByVal e As EventArgs)
            MyBase.OnTick(e)
            RaiseEvent Timer()
        End Sub
    End Class

    Public Class VB6ImageList
        Inherits Component
        Implements ISupportInitialize

        Public Property ImageList As ImageList
        Public Property MaskColor As Color
        Public Property Name As String
        Public Property Name6 As String
        Public Property ParentForm As Form

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' A toolbar button: its Key comes from the item's Tag ("Key" vbCr <key> vbLf ...).
    Public Class VB6Button
        Private ReadOnly mItem As ToolStripItem

        Public Sub New(ByVal item As ToolStripItem)
            mItem = item
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return TagValue(mItem, "Key")
            End Get
        End Property

        Public Property Enabled As Boolean
            Get
                Return mItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                mItem.Enabled = value
            End Set
        End Property

        Friend Shared Function TagValue(ByVal item As ToolStripItem, ByVal name As String) As String
            For Each pair As String In CStr(item.Tag & "").Split(ChrW(10))
                Dim p As String() = pair.Split(ChrW(13))
                If p.Length = 2 AndAlso p(0) = name Then Return p(1)
            Next
            Return ""
        End Function
    End Class

    Public Class VB6ButtonCollection
        Private ReadOnly mStrip As Func(Of ToolStrip)

        Friend Sub New(ByVal strip As Func(Of ToolStrip))
            mStrip = strip
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mStrip().Items.Count
            End Get
        End Property

        ' 1-based index or key.
        Default Public ReadOnly Property Item(ByVal index As Object) As VB6Button
            Get
                If TypeOf index Is String Then Return New VB6Button(mStrip().Items.Cast(Of ToolStripItem)().First(Function(i) VB6Button.TagValue(i, "Key") = CStr(index)))
                Return New VB6Button(mStrip().Items(CInt(index) - 1))
            End Get
        End Property
    End Class

    ' A VB6 Toolbar placeholder around the real ToolStrip the designer gives it.
    Public Class VB6Toolbar
        Inherits Control
        Implements ISupportInitialize

        Private mStrip As ToolStrip

        Public Event ButtonClick(ByVal Button As VB6Button)

        ''' <summary>
        ''' ImageList, ButtonHeight and ButtonWidth are only stored and do not change the
        ''' ToolStrip's buttons. In VB6 they supply the button images and sizes.
        ''' </summary>
        Public Property ImageList As VB6ImageList
        Public Property ButtonHeight As Single
        Public Property ButtonWidth As Single

        Public Property ToolStrip As ToolStrip
            Get
                Return mStrip
            End Get
            Set(ByVal value As ToolStrip)
                mStrip = value
                AddHandler value.ItemAdded, Sub(s, e) AddHandler e.Item.Click, AddressOf Clicked
                For Each i As ToolStripItem In value.Items
                    AddHandler i.Click, AddressOf Clicked
                Next
            End Set
        End Property

        Public ReadOnly Property Buttons As VB6ButtonCollection
            Get
                Return New VB6ButtonCollection(Function() mStrip)
            End Get
        End Property

        Private Sub Clicked(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent ButtonClick(New VB6Button(CType(sender, ToolStripItem)))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class VB6PanelCollection
        Private ReadOnly mStrip As StatusStrip

        Friend Sub New(ByVal strip As StatusStrip)
            mStrip = strip
        End Sub

        ' 1-based.
        Default Public ReadOnly Property Item(ByVal index As Object) As ToolStripStatusLabel
            Get
                Return CType(mStrip.Items(CInt(index) - 1), ToolStripStatusLabel)
            End Get
        End Property
    End Class

    ' A VB6 StatusBar placeholder around the real StatusStrip the designer gives it.
    Public Class VB6StatusBar
        Inherits Control
        Implements ISupportInitialize

        Public Property StatusStrip As StatusStrip

        Public ReadOnly Property Panels As VB6PanelCollection
            Get
                Return New VB6PanelCollection(StatusStrip)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ' The VB6 panel settings kept in each panel's Tag: AutoSize 1 (spring) takes the free width, MinWidth
        ' (twips) is the least width.
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each p As ToolStripStatusLabel In StatusStrip.Items.OfType(Of ToolStripStatusLabel)()
                p.Spring = (VB6Button.TagValue(p, "AutoSize") = "1")
                p.Width = Math.Max(p.Width, CInt(Val(VB6Button.TagValue(p, "MinWidth")) / 15))
            Next
        End Sub
    End Class

    ' VB6 CommonDialog: setting Action shows the dialog (1 Open, 2 Save As).
    Public Class VB6CommonDialog
        Inherits Component

        Public Property CancelError As Boolean
        Public Property DialogTitle As String = ""
        Public Property FileName As String = ""
        Public Property Filter As String = ""
        Public Property InitDir As String = ""
        Public Property FontSize As Single
        Public Property Name As String
        Public Property Name6 As String
        Public Property ParentForm As Form
        Public Property OpenFileDialog As OpenFileDialog
        Public Property SaveFileDialog As SaveFileDialog
        Public Property PrintDialog As PrintDialog
        Public Property ColorDialog As ColorDialog
        Public Property FontDialog As FontDialog

        Public Property Action As Short
            Get
                Return 0
            End Get
            Set(ByVal value As Short)
                Dim d As FileDialog
                ' As VB6's dialog with no Flags and no DefaultExt: no extension added, no overwrite prompt.
                If value = 1 Then
                    If OpenFileDialog Is Nothing Then OpenFileDialog = New OpenFileDialog()
                    d = OpenFileDialog
                ElseIf value = 2 Then
                    If SaveFileDialog Is Nothing Then SaveFileDialog = New SaveFileDialog() With {.OverwritePrompt = False}
                    d = SaveFileDialog
                Else
                    ' Action values other than 1 and 2 return without showing anything. VB6 opens
                    ' the Color (3), Font (4), Printer (5) or Help (6) dialog for them.
                    Return
                End If
                d.Title = DialogTitle
                d.Filter = If(Filter.Contains("|"), Filter, If(Filter = "", "*.*|*.*", Filter & "|" & Filter))
                d.AddExtension = False
                d.FileName = FileName
                d.InitialDirectory = InitDir
                If d.ShowDialog(ParentForm) = DialogResult.OK Then
                    FileName = d.FileName
                ElseIf CancelError Then
                    Err.Raise(32755, , "Cancel was selected.")
                End If
            End Set
        End Property
    End Class

    ' Base of the grid: Width and Height in twips, as the callers size rows and columns.
    Public Class VB6Control
        Inherits Control

        Public Shadows Property Width As Single
            Get
                Return MyBase.Width * 15
            End Get
            Set(ByVal value As Single)
                MyBase.Width = CInt(value / 15)
            End Set
        End Property

        Public Shadows Property Height As Single
            Get
                Return MyBase.Height * 15
            End Get
            Set(ByVal value As Single)
                MyBase.Height = CInt(value / 15)
            End Set
        End Property
    End Class

    ' VB6 MSFlexGrid over a DataGridView: Row/Col select the cell that Text reads and writes;
    ' fixed rows and columns are grey; widths are in twips.
    Public Class VB6MSFlexGrid
        Inherits VB6Control
        Implements ISupportInitialize

        ''' <summary>
        ''' Index 9, VB6's general alignment, maps to MiddleLeft for every cell. Under general
        ''' alignment VB6 aligns text left and numbers right.
        ''' </summary>
        Private Shared ReadOnly Aligns As DataGridViewContentAlignment() = {DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight, DataGridViewContentAlignment.MiddleLeft}
        Private mFixedRows As Integer = 1, mFixedCols As Integer = 1
        Private mRow, mCol As Integer

        Public ReadOnly Property DataGridView As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .ReadOnly = True, .ColumnHeadersVisible = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .ColumnCount = 2, .RowCount = 2}

        Public Property AllowBigSelection As Boolean
        Public Property AllowUserResizing As MSFlexGridLib.AllowUserResizeSettings
        Public Property Appearance As MSFlexGridLib.AppearanceSettings
        Public Property BorderStyle As MSFlexGridLib.BorderStyleSettings
        Public Property FocusRect As MSFlexGridLib.FocusRectSettings
        Public Property GridLines As MSFlexGridLib.GridLineSettings
        Public Property GridLinesFixed As MSFlexGridLib.GridLineSettings
        Public Property GridLineWidth As Short
        ''' <summary>
        ''' HighLight is read only when Restyle runs, which happens on setting Rows, Cols, FixedRows
        ''' or FixedCols. A later change takes effect only at the next of those, while VB6 applies
        ''' it at once.
        ''' </summary>
        Public Property HighLight As MSFlexGridLib.HighLightSettings
        Public Property SelectionMode As MSFlexGridLib.SelectionModeSettings
        Public Property ScrollBars As MSFlexGridLib.ScrollBarsSettings
        ''' <summary>
        ''' FormatString is only stored. In VB6, setting it fills the fixed row's headings and sets
        ''' column widths and alignments.
        ''' </summary>
        Public Property FormatString As String
        ''' <summary>
        ''' Redraw is only stored, so the grid repaints as usual. In VB6, False suspends repainting
        ''' until it is set back to True.
        ''' </summary>
        Public Property Redraw As Boolean = True
        ''' <summary>
        ''' These colours are only stored: fixed cells are always painted in the system Control
        ''' colour. VB6 paints the grid, fixed cells and selection with them.
        ''' </summary>
        Public Property GridColor As Color
        Public Property GridColorFixed As Color
        Public Property BackColorBkg As Color
        Public Property BackColorFixed As Color
        Public Property BackColorSel As Color
        Public Property ForeColorFixed As Color
        Public Property ForeColorSel As Color
        ''' <summary>
        ''' RowSel and ColSel are only stored and select nothing. In VB6 they extend the selected
        ''' range from Row and Col.
        ''' </summary>
        Public Property RowSel As Integer
        Public Property ColSel As Integer

        Public Sub New()
            Controls.Add(DataGridView)
            AddHandler DataGridView.CellClick, AddressOf CellClicked
        End Sub

        Private Sub CellClicked(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            mRow = e.RowIndex : mCol = e.ColumnIndex
            OnClick(EventArgs.Empty)
        End Sub

        Private Function Cell(ByVal r As Integer, ByVal c As Integer) As DataGridViewCell
            Return DataGridView.Rows(r).Cells(c)
        End Function

        ' Fixed cells, and all cells with HighLight never, show no selection.
        Private Sub Restyle()
            Dim never As Boolean = (HighLight = MSFlexGridLib.HighLightSettings.flexHighlightNever)
            For r As Integer = 0 To DataGridView.RowCount - 1
                For c As Integer = 0 To DataGridView.ColumnCount - 1
                    Dim fixedCell As Boolean = r < mFixedRows OrElse c < mFixedCols
                    With Cell(r, c).Style
                        .BackColor = If(fixedCell, SystemColors.Control, Color.Empty)
                        .SelectionBackColor = If(fixedCell, SystemColors.Control, If(never, SystemColors.Window, Color.Empty))
                        .SelectionForeColor = If(fixedCell OrElse never, SystemColors.ControlText, Color.Empty)
                    End With
                Next
            Next
        End Sub

        Public Property Rows As Integer
            Get
                Return DataGridView.RowCount
            End Get
            Set(ByVal value As Integer)
                DataGridView.RowCount = value : Restyle()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return DataGridView.ColumnCount
            End Get
            Set(ByVal value As Integer)
                DataGridView.ColumnCount = value : Restyle()
            End Set
        End Property

        Public Property FixedRows As Integer
            Get
                Return mFixedRows
            End Get
            Set(ByVal value As Integer)
                mFixedRows = value : Restyle()
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return mFixedCols
            End Get
            Set(ByVal value As Integer)
                mFixedCols = value : Restyle()
            End Set
        End Property

        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= Rows Then Err.Raise(30009, , "Invalid Row value")
                mRow = value
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return mCol
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= Cols Then Err.Raise(30010, , "Invalid Column value")
                mCol = value
            End Set
        End Property

        ' The text of the cell at (Row, Col).
        Public Overrides Property Text As String
            Get
                Return CStr(Cell(mRow, mCol).Value & "")
            End Get
            Set(ByVal value As String)
                Cell(mRow, mCol).Value = value
            End Set
        End Property

        Public Property CellAlignment As Short
            Get
                Return CShort(Array.IndexOf(Aligns, Cell(mRow, mCol).Style.Alignment))
            End Get
            Set(ByVal value As Short)
                Cell(mRow, mCol).Style.Alignment = Aligns(value)
            End Set
        End Property

        Public ReadOnly Property ColWidth As VB6IndexedProperty(Of Integer)
            Get
                Return New VB6IndexedProperty(Of Integer)(Function(i) DataGridView.Columns(i).Width * 15, AddressOf set_ColWidth)
            End Get
        End Property

        ''' <summary>
        ''' A width below 30 twips still leaves a 2-pixel column; for example, 0 gives Math.Max(0,
        ''' 2) = 2. In VB6, ColWidth 0 hides the column and -1 restores the default width.
        ''' </summary>
        Public Sub set_ColWidth(ByVal index As Integer, ByVal value As Integer)
            DataGridView.Columns(index).Width = Math.Max(value \ 15, 2)
        End Sub

        Public ReadOnly Property ColAlignment As VB6IndexedProperty(Of Short)
            Get
                Return New VB6IndexedProperty(Of Short)(Function(i) CShort(Array.IndexOf(Aligns, DataGridView.Columns(i).DefaultCellStyle.Alignment)), AddressOf set_ColAlignment)
            End Get
        End Property

        Public Sub set_ColAlignment(ByVal index As Integer, ByVal value As Short)
            DataGridView.Columns(index).DefaultCellStyle.Alignment = Aligns(value)
        End Sub

        ' Alignment of the column's fixed cells.
        Public Sub set_FixedAlignment(ByVal index As Integer, ByVal value As Short)
            For r As Integer = 0 To Math.Min(mFixedRows, Rows) - 1
                Cell(r, index).Style.Alignment = Aligns(value)
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' VB6 fixed-length string: padded with spaces or cut to its length.
    Public Class VB6FixedString
        Private ReadOnly mLength As Integer
        Private mValue As String

        Public Sub New(ByVal length As Integer)
            mLength = length
            mValue = New String(" "c, length)
        End Sub

        Public Property Value As String
            Get
                Return mValue
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                mValue = If(value.Length >= mLength, value.Substring(0, mLength), value.PadRight(mLength))
            End Set
        End Property

        Public Function Clone() As VB6FixedString
            Return New VB6FixedString(mLength) With {.mValue = mValue}
        End Function

        Public Overrides Function ToString() As String
            Return mValue
        End Function
    End Class

End Namespace
