' Stand-in for the company library CREmpMgr80 (CRGerenciadorEmpresas): the company's data from
' EMPRESA. The stand-in knows no activation keys: CR_ChaveAtivacao is 0.
Imports CRCnxMgr80

Namespace CREmpMgr80

    Public Class CRGerenciadorEmpresas

        Public Property CR_BDClasse As Short
        Public Property CR_BDConexao As ADODB.Connection
        Public Property CR_CodEmpresa As String = ""
        Public Property CR_TotalSet As Boolean
        Public ReadOnly Property CR_Retorno As Integer = 2
        Public ReadOnly Property CR_RazaoSocial As String = ""
        Public ReadOnly Property CR_ChaveAtivacao As Integer

        ' The company CR_CodEmpresa (the first of all of them with CR_TotalSet); CR_Retorno 0 when
        ' found, 2 when not.
        Public Sub CR_BuscaEmpresas()
            Dim rs As ADODB.Recordset = If(CR_TotalSet, Abre(CR_BDConexao, "SELECT empRazaoSocial FROM EMPRESA ORDER BY empCodEmpresa"),
                Abre(CR_BDConexao, "SELECT empRazaoSocial FROM EMPRESA WHERE empCodEmpresa = ?", CR_CodEmpresa))
            _CR_Retorno = If(rs.EOF, 2, 0)
            _CR_RazaoSocial = If(rs.EOF, "", Trim("" & rs.Fields("empRazaoSocial").Value))
            rs.Close()
        End Sub

    End Class

End Namespace
