Imports RotAnu.CR77LibLogin

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The start chain of RAMain.Main, up to where a test may go (the licence check refuses).
Public Class InicioTests

    <Fact>
    Public Sub BuscaConfiguracaoAchaOArquivoDeSegurancaNaPastaDoPrograma()
        HSIS.VERSAO = "8.0"
        Assert.True(CR77LibConfig.CR_f77BuscaConfiguracao())
        Assert.Equal(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c), HSIS.DiretorioRoot.TrimEnd("/"c, "\"c))
    End Sub

End Class
