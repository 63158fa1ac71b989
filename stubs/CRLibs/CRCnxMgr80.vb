' Stand-in for the company library CRCnxMgr80 (connection manager): opens the ADODB connection the
' settings file CRCfg80.ini names (PostgreSQL on this machine) and describes it. The other
' stand-ins read their tables through the connection opened here.
Imports CRCfgMgr80

Namespace CRCnxMgr80

    Public Structure TD_ConexaoAtiva
        Public FonteDados As String
        Public Conexao As ADODB.Connection

        Public Shared Widening Operator CType(ByVal c As TD_ConexaoAtiva) As ADODB.Connection
            Return c.Conexao
        End Operator
    End Structure

    Friend Module Cnx

        Friend Conexao As ADODB.Connection

        ' Runs a statement with its values as "?" parameters, on cn or else on the open connection.
        Friend Function Abre(ByVal cn As ADODB.Connection, ByVal SQL As String, ByVal ParamArray Valores() As Object) As ADODB.Recordset
            Dim cmd As New ADODB.Command With {.ActiveConnection = If(cn, Conexao), .CommandText = SQL, .CommandType = ADODB.CommandTypeEnum.adCmdText}
            For Each v As Object In Valores
                cmd.Parameters.Append(cmd.CreateParameter("", If(TypeOf v Is String, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adInteger), ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(v)), v))
            Next
            Return cmd.Execute()
        End Function

        ' The first column of the first row as text ("" when there is none or it is NULL).
        Friend Function Le(ByVal cn As ADODB.Connection, ByVal SQL As String, ByVal ParamArray Valores() As Object) As String
            Dim rs As ADODB.Recordset = Abre(cn, SQL, Valores)
            Le = If(rs.EOF, "", Convert.ToString(rs.Fields(0).Value, Globalization.CultureInfo.InvariantCulture))
            rs.Close()
        End Function

    End Module

    Public Class CRGerenciadorConexao

        Public Property CR_Versao As String = ""
        Public Property CR_NroDSNSilencioso As Short
        Public ReadOnly Property CR_BDConexao As ADODB.Connection
        Public ReadOnly Property CR_BDCnxString As String = ""
        Public ReadOnly Property CR_BDCnxStrRelats As String = ""
        Public ReadOnly Property CR_BDRegConexao As CRRegConexao

        ' Opens the connection of the settings file; CR_BDRegConexao stays Nothing when it fails.
        ' The settings hold one data source, so there is nothing to choose from.
        Public Function CR_AbreConexao(ByVal TipoCursor As Short, ByVal LoginSilencioso As Boolean, ByRef ConexaoAtiva As TD_ConexaoAtiva, Optional ByVal DirSistema As String = "", Optional ByVal DSNRelatorios As String = "", Optional ByVal AddonB1 As Boolean = False) As TD_ConexaoAtiva
            _CR_BDRegConexao = Nothing
            Dim cnx As String = Valor("Conexao")
            If cnx Is Nothing Then Err.Raise(1005, "CRCnxMgr80", "Arquivo de configuração CRCfg80.ini não encontrado")
            Dim cn As New ADODB.Connection
            cn.Open(cnx)
            Dim b As New Data.Common.DbConnectionStringBuilder With {.ConnectionString = cnx}
            _CR_BDConexao = cn
            _CR_BDCnxString = cnx
            _CR_BDCnxStrRelats = cnx
            _CR_BDRegConexao = New CRRegConexao With {.FonteDados = Valor("FonteDados"), .TipoBD = Val(Valor("TipoBD")), .Metodo = Val(Valor("Metodo")),
                .UserID = If(b.ContainsKey("Username"), b("Username"), ""), .UserPWD = If(b.ContainsKey("Password"), b("Password"), "")}
            Conexao = cn
            Return New TD_ConexaoAtiva With {.FonteDados = If(ConexaoAtiva.FonteDados, Valor("FonteDados")), .Conexao = cn}
        End Function

    End Class

End Namespace
