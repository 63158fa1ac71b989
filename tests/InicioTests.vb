Imports RotAnu.CR77LibLogin

' The start chain of RAMain.Main, up to where a test may go (the licence check refuses).
Public Class InicioTests

    ' The settings leave the program's folder as the system folder, where the security file is found.
    <Fact>
    Public Sub MainParaNaVerificacaoDaLicenca()
        Dim obj = CR77Lib.oModObj
        Using d As New Dialogos
            RAMain.Main()
            Assert.Equal({"Licença de Uso: Módulo não liberado pela licença de uso."}, d.Vistas)
        End Using
        Assert.Same(obj, CR77Lib.oModObj)
        Assert.Equal(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c), HSIS.DiretorioRoot.TrimEnd("/"c, "\"c))
    End Sub

End Class
