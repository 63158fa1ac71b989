' Stands in for the module functions of the VB6 migration run-time VBLibrary (VB6Methods,
' VB6ArrayMethods, VB6FileMethods, VB6VariantMethods, VB6SpecialMethods, VB6Globals) and for
' VisualBasic6_Support (App6, Screen6), written from the program's callers: VB6 semantics with
' pt-BR regional settings, on top of Microsoft.VisualBasic and WinForms.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text

Namespace VBLibrary

    Public Module VB6Methods
        Friend ReadOnly PtBR As CultureInfo = CultureInfo.GetCultureInfo("pt-BR")

        ' VB6 Format: numbers by the .NET custom pattern (same placeholders), dates with VB6 letters
        ' (m = month, n = minute, m after h = minute, hh = 24-hour), text that reads as a number or a
        ' date is converted first, all in pt-BR.
        Public Function Format6(ByVal expr As Object, Optional ByVal fmt As String = "", Optional ByVal dow As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional ByVal woy As FirstWeekOfYear = FirstWeekOfYear.Jan1) As String
            If expr Is Nothing OrElse IsDBNull(expr) Then Return ""
            If fmt Is Nothing Then fmt = ""
            Dim isDateFmt As Boolean = fmt.IndexOfAny("dmyhnsDMYHNS".ToCharArray()) >= 0
            If TypeOf expr Is String Then
                If fmt = "" Then Return CStr(expr)
                Dim d As Double, dt As Date
                If Not isDateFmt AndAlso Double.TryParse(CStr(expr), NumberStyles.Any, PtBR, d) Then
                    expr = d
                ElseIf Date.TryParse(CStr(expr), PtBR, DateTimeStyles.None, dt) Then
                    expr = dt
                ElseIf Double.TryParse(CStr(expr), NumberStyles.Any, PtBR, d) Then
                    expr = d
                Else
                    Return CStr(expr)
                End If
            End If
            If TypeOf expr Is Date Then
                Dim dt As Date = CDate(expr)
                If fmt = "" Then fmt = If(dt.TimeOfDay.Ticks = 0, "dd/mm/yyyy", If(dt.Date = #12/30/1899#, "hh:mm:ss", "dd/mm/yyyy hh:mm:ss"))
                Return dt.ToString(DateFormat(fmt), PtBR)
            End If
            If TypeOf expr Is Boolean Then Return CStr(expr)
            If TypeOf expr Is Decimal Then Return CDec(expr).ToString(fmt, PtBR)
            Return CDbl(expr).ToString(fmt, PtBR)
        End Function

        ''' <summary>
        ''' Unlike VB6, hours stay 24-hour even with AM/PM, q and w are copied as literal text, and
        ''' y gives the year, not the day of the year.
        ''' </summary>
        Private Function DateFormat(ByVal fmt As String) As String
            Dim sb As New StringBuilder, i As Integer = 0, afterH As Boolean = False
            While i < fmt.Length
                Dim c As Char = Char.ToLower(fmt(i)), j As Integer = i
                Do While j < fmt.Length AndAlso Char.ToLower(fmt(j)) = c : j += 1 : Loop
                Dim n As Integer = j - i
                Select Case c
                    Case "m"c : sb.Append(New String(If(afterH AndAlso n <= 2, "m"c, "M"c), n)) : afterH = False
                    Case "n"c : sb.Append(New String("m"c, n))
                    Case "h"c : sb.Append(New String("H"c, n)) : afterH = True
                    Case "d"c, "y"c : sb.Append(New String(c, n)) : afterH = False
                    Case "s"c, "/"c, ":"c : sb.Append(New String(c, n))
                    Case "\"c : If i + 1 < fmt.Length Then sb.Append("\" & fmt(i + 1))
                        j = i + 2
                    Case Else : For k As Integer = i To j - 1 : sb.Append("\" & fmt(k)) : Next
                End Select
                i = j
            End While
            Return If(sb.Length = 1, "%" & sb.ToString(), sb.ToString())
        End Function

        Public Function MsgBox6(ByVal prompt As Object, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As Object = Nothing) As MsgBoxResult
            Return Interaction.MsgBox(prompt, buttons, title)
        End Function

        Public Function IsNumeric6(ByVal expr As Object) As Boolean
            If expr Is Nothing OrElse IsDBNull(expr) OrElse TypeOf expr Is Date Then Return False
            If Not TypeOf expr Is String AndAlso Not TypeOf expr Is Char Then Return Information.IsNumeric(expr)
            Dim d As Double
            Return CStr(expr).Trim() <> "" AndAlso Double.TryParse(CStr(expr), NumberStyles.Any, PtBR, d)
        End Function

        Public Function IsDate6(ByVal expr As Object) As Boolean
            If TypeOf expr Is Date Then Return True
            Dim dt As Date
            Return TypeOf expr Is String AndAlso Date.TryParse(CStr(expr), PtBR, DateTimeStyles.None, dt)
        End Function

        Public Function CDate6(ByVal expr As Object) As Date
            If TypeOf expr Is String Then Return Date.Parse(CStr(expr), PtBR)
            Return CDate(expr)
        End Function

        ' A structure (a VB6 user-defined type) gives its size in bytes, as VB6's Len does.
        Public Function Len6(ByVal expr As Object) As Integer
            If expr Is Nothing OrElse IsDBNull(expr) Then Return 0
            If expr.GetType().IsValueType AndAlso Type.GetTypeCode(expr.GetType()) = TypeCode.Object Then Return Runtime.InteropServices.Marshal.SizeOf(expr)
            Return CStr(expr).Length
        End Function

        ''' <summary>
        ''' A number in ch is read as text, so String6(3, 65) gives "666"; VB6 takes 65 as a
        ''' character code and gives "AAA".
        ''' </summary>
        Public Function String6(ByVal count As Integer, ByVal ch As Object) As String
            Return StrDup(count, CStr(ch))
        End Function

        ''' <summary>
        ''' Always gives 0, where VB6's DoEvents returns the number of open forms.
        ''' </summary>
        Public Function DoEvents6() As Integer
            Application.DoEvents()
            Return 0
        End Function

        ' File names come from Windows-style paths ("\"): they are read with this system's separator.
        Friend Function LocalPath(ByVal path As String) As String
            Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        Public Function Dir6(Optional ByVal path As String = "", Optional ByVal attr As FileAttribute = FileAttribute.Normal) As String
            ' Only an exact existing path matches. VB6's Dir also takes wildcards and gives the
            ' next match on a call without a path; neither works here.
            path = LocalPath(path)
            If File.Exists(path) OrElse ((attr And FileAttribute.Directory) <> 0 AndAlso Directory.Exists(path)) Then Return IO.Path.GetFileName(path.TrimEnd(IO.Path.DirectorySeparatorChar))
            Return ""
        End Function

        Public Function Split6(ByVal expr As String, Optional ByVal delim As String = " ", Optional ByVal limit As Integer = -1, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As String()
            Return Strings.Split(expr, delim, limit, compare)
        End Function

        Public Function Str6(ByVal expr As Object) As String
            Return Conversion.Str(expr)
        End Function

        Public Function Mid6(ByVal str As String, ByVal start As Integer, ByVal length As Integer) As String
            Return Mid(str, start, length)
        End Function

        Public Function Weekday6(ByVal expr As Object, Optional ByVal firstDay As FirstDayOfWeek = FirstDayOfWeek.Sunday) As Integer
            Return Weekday(CDate6(expr), firstDay)
        End Function

        Public Function Abs6(ByVal expr As Object) As Object
            If expr Is Nothing OrElse IsDBNull(expr) Then Return expr
            If TypeOf expr Is Decimal Then Return Math.Abs(CDec(expr))
            ' An Integer or Long comes back as a Double, unlike VB6, whose Abs keeps the
            ' argument's type.
            Return Math.Abs(CDbl(expr))
        End Function

        ' Makes the loaded class whose full name or ProgId is progId; VB6 error 429 when none is.
        Public Function CreateObject6(ByVal progId As String, Optional ByVal server As String = "") As Object
            ' The server argument is ignored, and registered COM classes aren't looked up, unlike
            ' VB6's CreateObject.
            For Each a As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                If a.IsDynamic Then Continue For
                Dim types As Type()
                Try
                    types = a.GetTypes()
                Catch ex As ReflectionTypeLoadException
                    types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                End Try
                For Each t As Type In types
                    Dim pid = CType(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
                    If t.IsClass AndAlso Not t.IsAbstract AndAlso (String.Equals(t.FullName, progId, StringComparison.OrdinalIgnoreCase) OrElse (pid IsNot Nothing AndAlso String.Equals(pid.Value, progId, StringComparison.OrdinalIgnoreCase))) Then Return Activator.CreateInstance(t)
                Next
            Next
            Err.Raise(429, , "ActiveX component can't create object")
            Return Nothing
        End Function

        Public Function LoadPicture6(Optional ByVal path As String = "", Optional ByVal size As Object = Nothing, Optional ByVal colorDepth As Object = Nothing, Optional ByVal x As Object = Nothing, Optional ByVal y As Object = Nothing) As Image
            ' The size, colorDepth, x and y arguments are ignored; VB6 uses them to choose an
            ' image inside an icon or cursor file.
            If String.IsNullOrEmpty(path) Then Return Nothing
            Return Image.FromFile(LocalPath(path))
        End Function

        ' VB6 Load: the form's Load runs once, without showing it. Started from Sub Main, the message
        ' loop then runs for as long as the form stays open, as VB6 does after Main ends.
        Public Sub Load6(ByVal form As Form)
            Dim f As VB6Form = TryCast(form, VB6Form)
            If f IsNot Nothing Then f.LoadForm() Else form.CreateControl()
            If Not Application.MessageLoop AndAlso Not form.IsDisposed AndAlso form.Visible Then Application.Run(form)
        End Sub

        ' VB6 Unload: QueryUnload and Unload (either can cancel), then the form is closed and disposed;
        ' a default instance is made afresh on its next use.
        Public Sub Unload6(ByVal form As Form)
            If form Is Nothing OrElse form.IsDisposed Then Return
            Dim f As VB6Form = TryCast(form, VB6Form)
            If f IsNot Nothing Then f.UnloadForm(1) Else form.Close()
        End Sub

        Public Sub ApplicationExit6()
            Application.Exit()
        End Sub
    End Module

    Public Module VB6StringMethods
    End Module

    Public Module VB6Globals
        Private ReadOnly mApp As New VisualBasic6_Support.App6
        Private ReadOnly mScreen As New VisualBasic6_Support.Screen6

        Public ReadOnly Property App6 As VisualBasic6_Support.App6
            Get
                Return mApp
            End Get
        End Property

        Public ReadOnly Property Screen6 As VisualBasic6_Support.Screen6
            Get
                Return mScreen
            End Get
        End Property

        ' The loaded VB6 forms.
        Public ReadOnly Property Forms6 As IEnumerable
            Get
                Return VB6Form.Loaded.ToArray()
            End Get
        End Property
    End Module

    Public Module VB6ArrayMethods
        Public Function UBound6(ByVal arr As Array, Optional ByVal rank As Integer = 1) As Integer
            If arr Is Nothing Then Err.Raise(9)
            Return arr.GetUpperBound(rank - 1)
        End Function

        ' bounds: (lower, upper) per dimension; arrays are zero-based.
        Public Sub Redim6(ByRef arr As Object, ByVal bounds As Integer())
            arr = NewArray(arr, bounds)
        End Sub

        ' Keeps the data; only the last dimension may change, as in VB6.
        Public Sub RedimPreserve6(ByRef arr As Object, ByVal bounds As Integer())
            Dim old As Array = TryCast(arr, Array), res As Array = NewArray(arr, bounds)
            If old IsNot Nothing Then
                Dim last As Integer = res.Rank - 1, idx(last) As Integer
                For n As Integer = 0 To old.Length - 1
                    Dim r As Integer = n
                    For k As Integer = last To 0 Step -1
                        idx(k) = r Mod old.GetLength(k) : r \= old.GetLength(k)
                    Next
                    If idx(last) < res.GetLength(last) Then res.SetValue(old.GetValue(idx), idx)
                Next
            End If
            arr = res
        End Sub

        Private Function NewArray(ByVal arr As Object, ByVal bounds As Integer()) As Array
            Dim lengths(bounds.Length \ 2 - 1) As Integer
            For k As Integer = 0 To lengths.Length - 1
                lengths(k) = bounds(2 * k + 1) + 1
            Next
            Return Array.CreateInstance(If(TypeOf arr Is Array, arr.GetType().GetElementType(), GetType(Object)), lengths)
        End Function

        Public Sub Erase6(ByRef a0 As Object, Optional ByRef a1 As Object = Nothing, Optional ByRef a2 As Object = Nothing, Optional ByRef a3 As Object = Nothing, Optional ByRef a4 As Object = Nothing, Optional ByRef a5 As Object = Nothing, Optional ByRef a6 As Object = Nothing, Optional ByRef a7 As Object = Nothing, Optional ByRef a8 As Object = Nothing, Optional ByRef a9 As Object = Nothing)
            ' Every argument becomes Nothing. VB6's Erase keeps a fixed-size array and only resets
            ' its elements.
            a0 = Nothing : a1 = Nothing : a2 = Nothing : a3 = Nothing : a4 = Nothing
            a5 = Nothing : a6 = Nothing : a7 = Nothing : a8 = Nothing : a9 = Nothing
        End Sub
    End Module

    ' VB6 file numbers: sequential text files in the ANSI code page (1252), lines ending in CRLF.
    Public Module VB6FileMethods
        Private ReadOnly Files As New Dictionary(Of Integer, Object)
        Private ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)

        Public Function FreeFile6(Optional ByVal range As Integer = 0) As Integer
            ' The range argument is ignored and numbers start at 1, where VB6's FreeFile(1) gives
            ' numbers from 256 on.
            Dim n As Integer = 1
            While Files.ContainsKey(n) : n += 1 : End While
            Return n
        End Function

        Public Sub FileOpen6(ByVal num As Integer, ByVal path As String, ByVal mode As OpenMode, Optional ByVal access As OpenAccess = OpenAccess.Default, Optional ByVal share As OpenShare = OpenShare.Default, Optional ByVal recLen As Integer = -1)
            If Files.ContainsKey(num) Then Err.Raise(55)
            path = LocalPath(path)
            ' The access, share and recLen arguments are ignored. Every mode but Input opens a
            ' text writer that empties the file, so Append doesn't add to the end as in VB6.
            If mode = OpenMode.Input Then
                Files(num) = New StreamReader(path, Ansi)
            Else
                Files(num) = New StreamWriter(path, False, Ansi) With {.NewLine = vbCrLf}
            End If
        End Sub

        Public Sub FileClose6(ByVal ParamArray nums As Integer())
            For Each n As Integer In If(nums.Length = 0, Files.Keys.ToArray(), nums)
                If Files.ContainsKey(n) Then CType(Files(n), IDisposable).Dispose() : Files.Remove(n)
            Next
        End Sub

        Public Sub FilePrintLine6(ByVal num As Integer, ByVal ParamArray output As Object())
            Writer(num).WriteLine(String.Concat(output))
        End Sub

        Public Function FileLineInput6(ByVal num As Integer) As String
            Dim s As String = Reader(num).ReadLine()
            If s Is Nothing Then Err.Raise(62)
            Return s
        End Function

        Public Function EOF6(ByVal num As Integer) As Boolean
            Return Reader(num).Peek() < 0
        End Function

        Public Function FileDateTime6(ByVal path As String) As Date
            ' A file that doesn't exist gives .NET's placeholder time instead of VB6's error 53.
            Return File.GetLastWriteTime(LocalPath(path))
        End Function

        Private Function Writer(ByVal num As Integer) As StreamWriter
            Dim o As Object = Nothing
            If Not Files.TryGetValue(num, o) OrElse Not TypeOf o Is StreamWriter Then Err.Raise(52)
            Return CType(o, StreamWriter)
        End Function

        Private Function Reader(ByVal num As Integer) As StreamReader
            Dim o As Object = Nothing
            If Not Files.TryGetValue(num, o) OrElse Not TypeOf o Is StreamReader Then Err.Raise(52)
            Return CType(o, StreamReader)
        End Function
    End Module

    Public Module VB6VariantMethods
        Public Function DateAdd6(ByVal interval As String, ByVal number As Double, ByVal [date] As Object) As Date
            Return DateAndTime.DateAdd(interval, number, CDate6([date]))
        End Function

        Public Function DateDiff6(ByVal interval As String, ByVal date1 As Object, ByVal date2 As Object, Optional ByVal dow As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional ByVal woy As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Long
            Return DateAndTime.DateDiff(interval, CDate6(date1), CDate6(date2), dow, woy)
        End Function

        Public Function IsMissing6(ByVal expr As Object) As Boolean
            Return expr Is Nothing OrElse TypeOf expr Is Missing
        End Function

        Public ReadOnly Property Empty6 As Object
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property Null6 As Object
            Get
                Return DBNull.Value
            End Get
        End Property
    End Module

    Public Module VB6SpecialMethods
        Public Function ByVal6(Of T)(ByVal value As T) As T
            Return value
        End Function

        ' The program was written for pt-BR regional settings: dates, numbers and VB conversions
        ' follow them.
        Public Sub InitializeLibrary()
            Threading.Thread.CurrentThread.CurrentCulture = PtBR
            Threading.Thread.CurrentThread.CurrentUICulture = PtBR
        End Sub
    End Module

End Namespace

Namespace VisualBasic6_Support

    Public Module VB6SupportModule
        Public Sub EnsureVB6LibraryInitialization()
            VBLibrary.VB6SpecialMethods.InitializeLibrary()
        End Sub
    End Module

    ' VB6 App: read from the program's assembly (the loaded one with an entry point that uses this
    ' library).
    Public Class App6
        Private Shared ReadOnly Asm As Assembly = If(AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) Not a.IsDynamic AndAlso a.EntryPoint IsNot Nothing AndAlso a.GetReferencedAssemblies().Any(Function(r) r.Name = "VBLibrary")), Assembly.GetEntryAssembly())

        Public Shared Property HelpFile As String = ""

        Public Shared ReadOnly Property Path As String
            Get
                Return IO.Path.GetDirectoryName(Asm.Location)
            End Get
        End Property

        Public Shared ReadOnly Property EXEName As String
            Get
                Return Asm.GetName().Name
            End Get
        End Property

        Public Shared ReadOnly Property Major As Integer
            Get
                Return Asm.GetName().Version.Major
            End Get
        End Property

        Public Shared ReadOnly Property Minor As Integer
            Get
                Return Asm.GetName().Version.Minor
            End Get
        End Property

        Public Shared ReadOnly Property Revision As Integer
            Get
                Return Asm.GetName().Version.Revision
            End Get
        End Property

        Public Shared ReadOnly Property LegalCopyright As String
            Get
                Dim c = Asm.GetCustomAttribute(Of AssemblyCopyrightAttribute)()
                Return If(c Is Nothing, "", c.Copyright)
            End Get
        End Property

        Public Shared ReadOnly Property PrevInstance As Boolean
            Get
                Return Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length > 1
            End Get
        End Property
    End Class

    ' VB6 Screen. Width and Height are in pixels, the unit of the forms' sizes they are used with.
    Public Class Screen6
        Private Shared mPointer As VBLibrary.VBRUN.MousePointerConstants

        Public Shared Property MousePointer As VBLibrary.VBRUN.MousePointerConstants
            Get
                Return mPointer
            End Get
            Set(ByVal value As VBLibrary.VBRUN.MousePointerConstants)
                mPointer = value
                ' Only vbHourglass changes the cursor and every other value shows the default one,
                ' where VB6 shows the pointer each value names.
                Application.UseWaitCursor = (value = VBLibrary.VBRUN.MousePointerConstants.vbHourglass)
                Cursor.Current = If(Application.UseWaitCursor, Cursors.WaitCursor, Cursors.Default)
            End Set
        End Property

        ''' <summary>
        ''' Both ratios are fixed at 15, which VB6 gives only at 96 DPI.
        ''' </summary>
        Public Shared ReadOnly Property TwipsPerPixelX As Single
            Get
                Return 15
            End Get
        End Property

        Public Shared ReadOnly Property TwipsPerPixelY As Single
            Get
                Return 15
            End Get
        End Property

        Public Shared ReadOnly Property Width As Single
            Get
                Return Screen.PrimaryScreen.Bounds.Width
            End Get
        End Property

        Public Shared ReadOnly Property Height As Single
            Get
                Return Screen.PrimaryScreen.Bounds.Height
            End Get
        End Property
    End Class

End Namespace
