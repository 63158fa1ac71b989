' Stands in for the forms of the VB6 migration run-time VBLibrary (VB6Form, VB6MdiForm), its
' control arrays and its Controls collection, written from the program's callers: VB6 form
' events and life cycle on WinForms.
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Reflection

Namespace VBLibrary

    Public Class VB6Form
        Inherits Form

        Friend Shared ReadOnly Loaded As New List(Of VB6Form)
        Private Shared mActive As VB6Form
        Public Shadows Event Activate()
        Public Event QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short)
        Public Event Unload(ByRef Cancel As Short)

        Private mInitializing, mLoaded, mInLoad, mUnloaded, mByCode As Boolean
        Private mQueried As Integer
        Private mPointer As VBRUN.MousePointerConstants
        Private mToolTip As ToolTip
        Private ReadOnly mLines As New List(Of Single())

        Public Property MDIChild As Boolean
        ''' <summary>
        ''' Only stored in this stub; nothing reads it, while VB6 opens the help topic with this
        ''' context ID when F1 is pressed on the form.
        ''' </summary>
        Public Property HelpContextID As Integer

        Protected Overridable Sub InitializeComponents()
        End Sub

        ' Set False after the designer code: the control arrays' events are joined then.
        Public Property ObjectIsInitializing As Boolean
            Get
                Return mInitializing
            End Get
            Set(ByVal value As Boolean)
                mInitializing = value
                If Not value Then JoinControlArrays()
            End Set
        End Property

        ' Each element's event goes to the method <array>_<Event>(Index As Short), Index being the
        ' element's VB6 index.
        Private Sub JoinControlArrays()
            Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
            Dim methods As MethodInfo() = Me.GetType().GetMethods(flags)
            For Each fld As FieldInfo In Me.GetType().GetFields(flags)
                Dim arr As IVB6ControlArray = TryCast(fld.GetValue(Me), IVB6ControlArray)
                If arr Is Nothing Then Continue For
                For Each m As MethodInfo In methods
                    Dim ps As ParameterInfo() = m.GetParameters()
                    If m.Name.StartsWith(fld.Name & "_", StringComparison.OrdinalIgnoreCase) AndAlso ps.Length = 1 AndAlso ps(0).ParameterType.IsByRef AndAlso ps(0).ParameterType.GetElementType() Is GetType(Short) Then
                        Dim target As MethodInfo = m
                        arr.Join(m.Name.Substring(fld.Name.Length + 1), Sub(i As Short) target.Invoke(Me, New Object() {i}))
                    End If
                Next
            Next
        End Sub

        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        Public Property MousePointer As VBRUN.MousePointerConstants
            Get
                Return mPointer
            End Get
            Set(ByVal value As VBRUN.MousePointerConstants)
                mPointer = value
                ' In this stub only vbHourglass changes the cursor and any other value gives the
                ' default cursor, while VB6 shows a distinct cursor for each MousePointer value.
                UseWaitCursor = (value = VBRUN.MousePointerConstants.vbHourglass)
                Cursor = If(UseWaitCursor, Cursors.WaitCursor, Cursors.Default)
            End Set
        End Property

        Public Shadows Property BorderStyle As VBRUN.FormBorderStyleConstants
            Get
                Return CType(Array.IndexOf(BorderStyles, FormBorderStyle), VBRUN.FormBorderStyleConstants)
            End Get
            Set(ByVal value As VBRUN.FormBorderStyleConstants)
                FormBorderStyle = BorderStyles(value)
            End Set
        End Property

        Private Shared ReadOnly BorderStyles As FormBorderStyle() = {FormBorderStyle.None, FormBorderStyle.FixedSingle, FormBorderStyle.Sizable, FormBorderStyle.FixedDialog, FormBorderStyle.FixedToolWindow, FormBorderStyle.SizableToolWindow}

        Public Property MaxButton As Boolean
            Get
                Return MaximizeBox
            End Get
            Set(ByVal value As Boolean)
                MaximizeBox = value
            End Set
        End Property

        Public Property MinButton As Boolean
            Get
                Return MinimizeBox
            End Get
            Set(ByVal value As Boolean)
                MinimizeBox = value
            End Set
        End Property

        Public ReadOnly Property hWnd As Integer
            Get
                Return Handle.ToInt32()
            End Get
        End Property

        Public ReadOnly Property ToolTip1 As ToolTip
            Get
                If mToolTip Is Nothing Then mToolTip = New ToolTip()
                Return mToolTip
            End Get
        End Property

        Public ReadOnly Property Controls6 As VB6ControlCollection
            Get
                Return New VB6ControlCollection(Me)
            End Get
        End Property

        ' VB6 Show: 1 is modal; 0 is modeless, inside the open MDI form when MDIChild is set.
        Public Overloads Sub Show(ByVal modal As Integer, Optional ByVal owner As Object = Nothing)
            If IsDisposed Then Return
            If modal = 1 Then
                ShowDialog(TryCast(owner, IWin32Window))
                If mUnloaded Then Dispose()
                Return
            End If
            If MDIChild AndAlso MdiParent Is Nothing AndAlso VB6MdiForm.Current IsNot Nothing AndAlso Not VB6MdiForm.Current.IsDisposed Then MdiParent = VB6MdiForm.Current
            MyBase.Show()
            If IsDisposed Then Return
            MyBase.Activate()
            RaiseActivate()
        End Sub

        ' Draws a line in twips, kept like AutoRedraw output.
        Public Sub Line(Optional ByVal [step] As Boolean = False, Optional ByVal x1 As Single = 0, Optional ByVal y1 As Single = 0, Optional ByVal x2 As Single = 0, Optional ByVal y2 As Single = 0, Optional ByVal color As Integer = 0)
            ' The step argument is ignored here, while in VB6 Step makes the coordinates relative
            ' to CurrentX and CurrentY. Twips always become pixels at 15 per pixel, while VB6 uses
            ' the screen's actual twips per pixel. An omitted color draws black (0), while VB6
            ' uses the form's ForeColor.
            mLines.Add(New Single() {x1 / 15, y1 / 15, x2 / 15, y2 / 15, color})
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each l As Single() In mLines
                Using p As New Pen(ColorTranslator.FromOle(CInt(l(4))))
                    e.Graphics.DrawLine(p, l(0), l(1), l(2), l(3))
                End Using
            Next
        End Sub

        Friend Sub LoadForm()
            If Not mLoaded Then OnLoad(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            If mLoaded Then Return
            mLoaded = True : mInLoad = True
            Loaded.Add(Me)
            Try
                MyBase.OnLoad(e)
            Finally
                mInLoad = False
            End Try
            If mUnloaded Then
                If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Close)) Else Dispose()
            End If
        End Sub

        ' VB6 Activate: when the form becomes the active one of the program (an MDI form passes it
        ' to its active child). Raised on show too, as no window manager may report activation.
        Protected Overrides Sub OnActivated(ByVal e As EventArgs)
            MyBase.OnActivated(e)
            If IsMdiChild Then Return
            Dim c As VB6Form = TryCast(ActiveMdiChild, VB6Form)
            If c IsNot Nothing Then c.RaiseActivate() Else RaiseActivate()
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            RaiseActivate()
        End Sub

        Friend Sub RaiseActivate()
            If mActive Is Me Then Return
            mActive = Me
            RaiseEvent Activate()
        End Sub

        ' QueryUnload (asked once per closing), then Unload; False when either cancels.
        Private Function RaiseQueryUnload(ByVal mode As Short) As Boolean
            If mQueried = 0 Then
                Dim cancel As Short = 0
                RaiseEvent QueryUnload(cancel, mode)
                mQueried = If(cancel = 0, 1, 2)
            End If
            Return mQueried = 1
        End Function

        Private Function RaiseUnload(ByVal mode As Short) As Boolean
            Dim ok As Boolean = RaiseQueryUnload(mode)
            mQueried = 0
            If Not ok Then Return False
            Dim cancel As Short = 0
            RaiseEvent Unload(cancel)
            mUnloaded = (cancel = 0)
            Return mUnloaded
        End Function

        ' VB6 Unload from code (UnloadMode 1).
        Friend Sub UnloadForm(ByVal mode As Short)
            If mUnloaded Then Return
            If Not mLoaded Then
                Dispose()
            ElseIf mInLoad Then
                RaiseUnload(mode)
            ElseIf Visible Then
                mByCode = True
                Try
                    Close()
                Finally
                    mByCode = False
                End Try
                If mUnloaded AndAlso Not Modal Then Dispose()
            ElseIf RaiseUnload(mode) Then
                Dispose()
            End If
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            ' As in VB6, the MDI form's QueryUnload comes before its children's.
            Dim p As VB6Form = TryCast(MdiParent, VB6Form)
            If e.CloseReason = CloseReason.MdiFormClosing AndAlso p IsNot Nothing AndAlso Not p.RaiseQueryUnload(If(p.mByCode, 1S, 0S)) Then e.Cancel = True
            If e.Cancel OrElse mUnloaded Then mQueried = 0 : Return
            Dim mode As Short
            Select Case e.CloseReason
                Case CloseReason.WindowsShutDown : mode = 2
                Case CloseReason.TaskManagerClosing : mode = 3
                Case CloseReason.MdiFormClosing : mode = 4
                Case CloseReason.FormOwnerClosing : mode = 5
                Case Else : mode = If(mByCode, 1S, 0S)
            End Select
            e.Cancel = Not RaiseUnload(mode)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Loaded.Remove(Me)
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class VB6MdiForm
        Inherits VB6Form

        Friend Shared Current As VB6MdiForm

        Public Sub New()
            IsMdiContainer = True
            Current = Me
        End Sub

        ' VB6 MDIForm.ActiveForm: the active child.
        Public Shadows ReadOnly Property ActiveForm As Form
            Get
                Return ActiveMdiChild
            End Get
        End Property

        Protected Overrides Sub OnMdiChildActivate(ByVal e As EventArgs)
            MyBase.OnMdiChildActivate(e)
            Dim f As VB6Form = TryCast(ActiveMdiChild, VB6Form)
            If f IsNot Nothing Then f.RaiseActivate()
        End Sub
    End Class

    Friend Interface IVB6ControlArray
        Sub Join(ByVal eventName As String, ByVal handler As Action(Of Short))
    End Interface

    ' A VB6 control array: elements are indexed by their VB6 Index, the _NNN suffix of their names.
    Public Class VB6ControlArray(Of T)
        Implements IVB6ControlArray, IEnumerable(Of T)

        Private ReadOnly mItems As New SortedDictionary(Of Integer, T)
        Private ReadOnly mJoins As New List(Of KeyValuePair(Of String, Action(Of Short)))

        Public Sub New(ByVal items As T())
            For Each c As T In items
                mItems(IndexOf(c)) = c
            Next
        End Sub

        Private Shared Function IndexOf(ByVal c As Object) As Integer
            Dim name As String = c.Name
            Return CInt(name.Substring(name.LastIndexOf("_"c) + 1))
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                If Not mItems.ContainsKey(index) Then Err.Raise(340)
                Return mItems(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        ' VB6 Load (the program loads menu items only): a new item after the last one, like it.
        Public Sub Load(ByVal index As Integer)
            If mItems.ContainsKey(index) Then Err.Raise(360)
            Dim last As ToolStripItem = CObj(mItems.Values.Last())
            Dim c As ToolStripItem = Activator.CreateInstance(last.GetType())
            c.Name = last.Name.Substring(0, last.Name.LastIndexOf("_"c) + 1) & index.ToString("000")
            c.Font = last.Font
            last.Owner.Items.Insert(last.Owner.Items.IndexOf(last) + 1, c)
            mItems(index) = CObj(c)
            For Each j As KeyValuePair(Of String, Action(Of Short)) In mJoins
                JoinOne(index, j.Key, j.Value)
            Next
        End Sub

        Private Sub Join(ByVal eventName As String, ByVal handler As Action(Of Short)) Implements IVB6ControlArray.Join
            mJoins.Add(New KeyValuePair(Of String, Action(Of Short))(eventName, handler))
            For Each i As Integer In mItems.Keys
                JoinOne(i, eventName, handler)
            Next
        End Sub

        ' Subscribes handler(index) to the element's event (the most derived one of that name).
        Private Sub JoinOne(ByVal index As Integer, ByVal eventName As String, ByVal handler As Action(Of Short))
            Dim c As Object = mItems(index), ev As EventInfo = Nothing, t As Type = c.GetType()
            Do While ev Is Nothing AndAlso t IsNot Nothing
                ev = t.GetEvent(eventName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase Or BindingFlags.DeclaredOnly)
                t = t.BaseType
            Loop
            If ev Is Nothing Then Return
            Dim ps As ParameterExpression() = ev.EventHandlerType.GetMethod("Invoke").GetParameters().Select(Function(p) Expression.Parameter(p.ParameterType, p.Name)).ToArray()
            Dim body As Expression = Expression.Invoke(Expression.Constant(handler), Expression.Constant(CShort(index)))
            ev.AddEventHandler(c, Expression.Lambda(ev.EventHandlerType, body, ps).Compile())
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return mItems.Values.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ' VB6 Controls: every named control, menu and component of the form, nested ones included.
    Public Class VB6ControlCollection
        Implements IEnumerable

        Private ReadOnly mItems As New List(Of Object)

        Friend Sub New(ByVal form As Form)
            AddControls(form)
            For Each f As FieldInfo In form.GetType().GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                Dim v As Object = f.GetValue(form)
                If TypeOf v Is Component AndAlso Not mItems.Contains(v) AndAlso v.GetType().GetProperty("Name") IsNot Nothing Then mItems.Add(v)
            Next
        End Sub

        Private Sub AddControls(ByVal parent As Control)
            For Each c As Control In parent.Controls
                mItems.Add(c)
                AddControls(c)
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal key As String) As Object
            Get
                Return mItems.First(Function(c) String.Equals(CStr(c.Name), key, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

End Namespace
