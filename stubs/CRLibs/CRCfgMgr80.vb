' Stand-in for the company library CRCfgMgr80 (configuration manager): the application and
' connection settings come from CRCfg80.ini, shipped next to the program ("key=value" lines).
Imports System.IO

Namespace CRCfgMgr80

    Friend Module Configuracao

        Private mValores As Dictionary(Of String, String)

        ' The "key=value" lines of a file shipped next to the program (";" starts a comment line);
        ' Nothing when the file is missing.
        Friend Function LeArquivo(ByVal Nome As String) As Dictionary(Of String, String)
            Dim arq As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Nome)
            If Not File.Exists(arq) Then Return Nothing
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each l As String In File.ReadAllLines(arq)
                Dim p As Integer = l.IndexOf("="c)
                If p > 0 AndAlso Not l.StartsWith(";") Then d(l.Substring(0, p).Trim) = l.Substring(p + 1).Trim
            Next
            Return d
        End Function

        ' The value of a key of CRCfg80.ini ("" when absent); Nothing when the file is missing.
        Friend Function Valor(ByVal Chave As String) As String
            If mValores Is Nothing Then mValores = LeArquivo("CRCfg80.ini")
            If mValores Is Nothing Then Return Nothing
            Return If(mValores.ContainsKey(Chave), mValores(Chave), "")
        End Function

    End Module

    Public Class CRCfgAplicativo
        Public Property CR_DirSistema As String = ""
        Public Property CR_DirTemp As String = ""
        Public Property CR_TipoPessoaDefault As String = ""
        Public Property CR_ConfEncerraModulo As Short
        Public Property CR_MostraTituloToolbar As String = ""
    End Class

    Public Class CRCfgConexao
        Public Property CR_DefaultUserID As String = ""
    End Class

    ' A registered connection: data source, database kind and access method, and the user and
    ' password of its connection string.
    Public Class CRRegConexao
        Public Property FonteDados As String = ""
        Public Property UserID As String = ""
        Public Property UserPWD As String = ""
        Public Property TipoBD As Short
        Public Property Metodo As Short
    End Class

    Public Class CRGerenciadorConfiguracao

        ' Nothing when the settings file is missing. An empty system directory is left to the program
        ' (its own folder); an empty temporary directory is the system's.
        Public Function CR_CarregaCfgAplicativo(ByVal Versao As String) As CRCfgAplicativo
            If Valor("DirSistema") Is Nothing Then Return Nothing
            Return New CRCfgAplicativo With {
                .CR_DirSistema = Valor("DirSistema"),
                .CR_DirTemp = If(Valor("DirTemp") = "", Path.GetTempPath, Valor("DirTemp")),
                .CR_TipoPessoaDefault = Valor("TipoPessoaDefault"),
                .CR_ConfEncerraModulo = Val(Valor("ConfEncerraModulo")),
                .CR_MostraTituloToolbar = Valor("MostraTituloToolbar")}
        End Function

        Public Function CR_CarregaCfgConexao(ByVal Versao As String) As CRCfgConexao
            If Valor("UsuarioPadrao") Is Nothing Then Return Nothing
            Return New CRCfgConexao With {.CR_DefaultUserID = Valor("UsuarioPadrao")}
        End Function

    End Class

End Namespace
