' Stand-in for the company library CRLgnMgr80 (sign-in service). It asks for no password and holds
' no password scheme: a login returns the profile of the user named on the command line, or of the
' default user, when SIS_USUARIO holds that user active (Situacao <> 1). The signed-in user is the
' session the other stand-ins (security, audit) work for.
Imports CRCnxMgr80

Namespace CRLgnMgr80

    Friend Module Sessao
        Friend UserID As String = ""
        Friend Nivel As Short
        Friend NroModulo As Short
        Friend NroEstacao As Short
        Friend CodEmpresa As String = ""
    End Module

    Public Class CRPerfil
        Public ReadOnly Property CR_UserID As String
        Public ReadOnly Property CR_UserNivel As Short
        Public ReadOnly Property CR_UserNomeNivel As String
        Public ReadOnly Property CR_UserPrivilegioNivel As String
        Public ReadOnly Property CR_SysAdmin As Boolean

        Friend Sub New(ByVal Usuario As String, ByVal Nivel As Short, ByVal Privilegio As String, ByVal SysAdmin As Boolean)
            CR_UserID = Usuario
            CR_UserNivel = Nivel
            CR_UserNomeNivel = If(Nivel = 0, "Supervisor", "Operador")
            CR_UserPrivilegioNivel = Privilegio
            CR_SysAdmin = SysAdmin
        End Sub
    End Class

    Public Class CRGerenciadorLogin

        Public Structure TD_ConexLoginAtivo
            Dim CodEmpresa As String
            Dim FonteDados As String
            Dim NroEstacao As Short
            Dim UserID As String
            Dim UsrNivel As Short
        End Structure

        Public Property CR_BDClasse As Short
        Public Property CR_BDCnxStr As String = ""
        Public Property CR_NomeEstacao As String = ""
        Public Property CR_NroModulo As Short
        Public Property CR_DefUserID As String = ""
        Public ReadOnly Property CR_NroEstacao As Short
        ' The stand-in keeps no record of earlier logins, so every login is a first one.
        Public ReadOnly Property CR_PrimeiroLogin As Boolean = True

        Public Property CR_CodEmpresa As String
            Get
                Return Sessao.CodEmpresa
            End Get
            Set(ByVal value As String)
                Sessao.CodEmpresa = value
            End Set
        End Property

        Public Function CR_LoginOperador() As CRPerfil
            Return CR_BuscaPrivPerfil(CR_DefUserID)
        End Function

        ' The login handed over on the command line: its user and station.
        Public Function CR_LoginOperador(ByRef ConexLogin As TD_ConexLoginAtivo) As CRPerfil
            If ConexLogin.NroEstacao > 0 Then _CR_NroEstacao = ConexLogin.NroEstacao
            Return CR_BuscaPrivPerfil(If(ConexLogin.UserID = "", CR_DefUserID, ConexLogin.UserID))
        End Function

        Public Function CR_LoginGerenciador() As CRPerfil
            Return CR_BuscaPrivPerfil(CR_DefUserID)
        End Function

        Public Function CR_LoginInterno(ByVal Usuario As String) As CRPerfil
            Return CR_BuscaPrivPerfil(Usuario)
        End Function

        Public Function CR_LoginInternoFlexivel(ByVal Usuario As String) As CRPerfil
            Return CR_BuscaPrivPerfil(Usuario)
        End Function

        ' The profile of an active user (Nothing when there is none): level (usrNvlAcesso, level 0
        ' when null), the union of the privileges its profiles have in the module (all for level
        ' 0) and whether it is a system administrator (SIS_ADMIN).
        Public Function CR_BuscaPrivPerfil(ByVal UserID As String) As CRPerfil
            Dim rs As ADODB.Recordset = Abre(Nothing, "SELECT U.Codigo, U.usrNvlAcesso, (SELECT COUNT(*) FROM SIS_ADMIN A WHERE A.UserID = U.Codigo) AS Adm" &
                " FROM SIS_USUARIO U WHERE U.Codigo = ? AND U.Situacao <> 1", UCase(UserID))
            If rs.EOF Then Return Nothing
            Dim usuario As String = rs.Fields("Codigo").Value
            Dim nivel As Short = Val("" & rs.Fields("usrNvlAcesso").Value)
            Dim adm As Boolean = CInt(rs.Fields("Adm").Value) > 0
            rs.Close()
            Dim perfil As New CRPerfil(usuario, nivel, If(nivel = 0, "1111", CRSegMgr80.Privilegio.DosPerfis(usuario, CR_NroModulo)), adm)
            If CR_NroEstacao = 0 Then _CR_NroEstacao = Val(Le(Nothing, "SELECT NroEstacao FROM SIS_ESTACAO_TRABALHO WHERE NomeEstacao = ?", CR_NomeEstacao))
            Sessao.UserID = usuario
            Sessao.Nivel = nivel
            Sessao.NroModulo = CR_NroModulo
            Sessao.NroEstacao = CR_NroEstacao
            Return perfil
        End Function

        ' The stand-in keeps no passwords to change.
        Public Function CR_TrocaSenha(ByVal Usuario As String) As Boolean
            Return False
        End Function

        Public Function CR_ComparaSenhas(ByVal Senha1 As String, ByVal Senha2 As String) As Boolean
            Return Senha1 = Senha2
        End Function

        Public Sub CR_EfetuaLogout()
            Sessao.UserID = ""
        End Sub

    End Class

End Namespace
