Imports RotAnu.CR77LibLogin

' The start chain of RAMain.Main, up to where a test may go (the licence check refuses).
Public Class InicioTests

    <Fact>
    Public Sub BuscaConfiguracaoAchaOArquivoDeSegurancaNaPastaDoPrograma()
        Using d As New Dialogos
            HSIS.VERSAO = "8.0"
            Dim ok = CR77LibConfig.CR_f77BuscaConfiguracao()
            Assert.Empty(d.Vistas)
            Assert.True(ok)
        End Using
        Assert.Equal(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c), HSIS.DiretorioRoot.TrimEnd("/"c, "\"c))
    End Sub

    <Fact>
    Public Sub MainParaNaVerificacaoDaLicenca()
        Dim obj = CR77Lib.oModObj
        Using d As New Dialogos
            RAMain.Main()
            Assert.Equal({"Licença de Uso: Módulo não liberado pela licença de uso."}, d.Vistas)
        End Using
        Assert.Same(obj, CR77Lib.oModObj)
    End Sub

End Class
