' The payroll library module (o77CRLib).
Public Class FolhaBibliotecaTests

    Public Sub New()
        Sessao.Inicia()
    End Sub

    ' Simple3Des: the same text under the same key encrypts differently each time (its own salt and IV), and
    ' reads back with that key, through the instance and through Decifrar(texto, chave).
    <Fact>
    Public Sub CifraDaMesmaSenhaMudaACadaVezELeDeVolta()
        Dim c As New Simple3Des("chave")
        Dim a = c.Cifrar("senha"), b = c.Cifrar("senha")
        Assert.NotEqual(a, b)
        Assert.Equal({"senha", "senha"}, {c.Decifrar(b), New Simple3Des("outra").Decifrar(a, "chave")})
    End Sub

End Class
