Imports System.Reflection
Imports System.Windows.Forms
Imports RotAnu.CR77LibView

' Issue 3: the VB6 run-time stand-in as the program's own forms use it: control arrays, key events, fixed-length
' strings and Format6 (the forms' life cycle is in MDIRotAnualTests, through the main window's menus).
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

    ' A record of the Portaria 42 payroll file (TD_PrNorFlDet) filled as fPrNrArqMgFol fills it: fixed-length fields
    ' pad and cut, and the clone keeps its own values; Format6 with the formats the files and screens use, in pt-BR.
    <Fact>
    Public Sub FixedStringEFormat6ComOsFormatosDosArquivos()
        Dim r As New TD_PrNorFlDet(True)
        Dim valor = VBLibrary.VB6Methods.Format6(1234.5, "000000000000000.00")
        r.PrNorFlValor.Value = Left(valor, 15) & Right(valor, 2)
        r.PrNorFlCodPessoa.Value = "90101"
        r.PrNorFlTpFol.Value = "12"
        Dim c = r.Clone()
        r.PrNorFlCodPessoa.Value = ""
        Assert.Equal({"00000000000123450", "90101       ", "1", New String(" "c, 12)},
                     {c.PrNorFlValor.Value, c.PrNorFlCodPessoa.Value, c.PrNorFlTpFol.Value, r.PrNorFlCodPessoa.Value})
        Dim d = #10/5/2018 14:07:09#
        Assert.Equal({"2018/10/05", "05/10/2018", "14:07:09", "07", "010", "1.234,50", "11.222.333/0001-81", "01.01", "012,5", "R91"},
                     {Format6(d, "yyyy/mm/dd"), Format6(d.Date, "dd/mm/yyyy"), Format6(d, "hh:mm:ss"), Format6(7, "0#"), Format6("10", "00#"),
                      Format6("1234,5", "#,##0.00"), Format6("11222333000181", "00\.000\.###\/####\-##"), Format6("101", "00\.00"),
                      Format6(12.5, "000.0"), Format6("R91", "00\.00")})
    End Sub

    Private Shared Function Format6(v As Object, f As String) As String
        Return VBLibrary.VB6Methods.Format6(v, f, 0, 0)
    End Function

End Class
