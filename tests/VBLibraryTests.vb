Imports System.Reflection
Imports System.Windows.Forms
Imports RotAnu.CR77LibView

' Issue 3: the VB6 run-time stand-in as the program's own forms use it: control arrays and key events (the forms'
' life cycle is in MDIRotAnualTests, through the main window's menus).
Public Class VBLibraryTests
    Implements IDisposable

    Public Sub New()
        Sessao.Inicia()
        Executa("INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '@@.@@@.@@@/@@@@-@@', '##.###.###/####-##'), (6, 'global', '@@@.@@@.@@@-@@', '###.###.###-##')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        FechaTelas()
        Executa("DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global' AND masNroCampo IN (4, 6)")
    End Sub

    ' f77ComprovRendimentos2013 lists its option array out of order (opIdFilial_002, _001, _000): each element is the
    ' array's item of its name's index, and its Click reaches opIdFilial_Click with that index.
    <Fact>
    Public Sub ArrayDeOpcoesChamaOClickComOIndiceDoNome()
        Dim f = Abre(Of f77ComprovRendimentos2013)(FMDI.mnuRAOpc(5))
        Assert.Equal({f.opIdFilial_000, f.opIdFilial_001, f.opIdFilial_002}, {f.opIdFilial(0), f.opIdFilial(1), f.opIdFilial(2)})
        f.opIdFilial_000.PerformClick()
        Assert.Equal({False, False}, {f.chkUnifCompr.Enabled, f.chkUnifCompr.Value = 1})
        f.opIdFilial_002.PerformClick()
        Assert.Equal({True, True}, {f.chkUnifCompr.Enabled, f.chkUnifCompr.Value = 1})
    End Sub

    ' Typed keys reach the form's own KeyPress handler (f76Dirf2018ES formats the limit amount on Enter); another
    ' handler that sets KeyAscii = 0 for letters swallows them.
    <Fact>
    Public Sub KeyPressComKeyAsciiZeroEngoleATecla()
        Using d As New Dialogos
            Dim f = Abre(Of f76Dirf2018ES)(FMDI.mnuRAOpc(2))
            AddHandler f.txVal.KeyPress, Sub(ByRef k As Short)
                                             If Char.IsLetter(ChrW(k)) Then k = 0
                                         End Sub
            f.txVal.Text = ""
            Dim wndProc = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
            For Each c In "12a34,5x" & vbCr
                wndProc.Invoke(f.txVal, {Message.Create(f.txVal.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)})
            Next
            Assert.Equal("1.234,50", f.txVal.Text)
            Assert.Empty(d.Vistas)
        End Using
    End Sub
End Class
