' Stand-in for the company library CRLibFAD80 (CRFncAccessoDados): reads module options
' (SIS_OPCAO_MODULO), the global, company and branch parameters (PARAMETRO_GLOBAL/EMPRESA/FILIAL)
' and value bands (SIS_TABELA_FAIXA). A failed read returns False and fills CR_CodErro/CR_MsgErro.
Imports CRCnxMgr80

Namespace CRLibFAD80

    Public Enum crEnumFAD_TipoGEF
        crFAD_TGEF_EMPRESA = 1
    End Enum

    Public Class CRFncAccessoDados

        Public Property CR_ClasseBD As Short
        Public Property CR_StrConexao As String = ""
        Public ReadOnly Property CR_CodErro As Integer
        Public ReadOnly Property CR_MsgErro As String = ""
        Public ReadOnly Property CR_TipoErro As Integer
        Public ReadOnly Property CR_OndeOcorreu As String = ""

        ' Valor takes the first column of the first row ("" when none); False when the read fails.
        Private Function Le(ByVal Onde As String, ByRef Valor As String, ByVal SQL As String, ByVal ParamArray Valores() As Object) As Boolean
            Try
                Valor = Cnx.Le(Nothing, SQL, Valores)
                Return True
            Catch ex As Exception
                _CR_CodErro = Err.Number
                _CR_MsgErro = ex.Message
                _CR_OndeOcorreu = Onde
                Valor = ""
                Return False
            End Try
        End Function

        Public Function CR_fGetOpcaoModulo(ByVal NroModulo As Integer, ByVal NroOpcao As Integer, ByRef Valor As String) As Boolean
            Return Le("Opção de módulo", Valor, "SELECT cfgValorString FROM SIS_OPCAO_MODULO WHERE cfgNroModulo = ? AND cfgNroOpcao = ? ORDER BY cfgTipo", NroModulo, NroOpcao)
        End Function

        ' Tipo 0 global, 1 company, 2 branch. A company parameter asked without a company is read
        ' at the global level.
        Public Function CR_fGetParametrosSistema(ByVal Tipo As crEnumFAD_TipoGEF, ByVal CodEmpresa As String, ByVal NroFilial As Integer, ByVal NroParam As Integer, ByRef Valor As String) As Boolean
            Select Case If(CodEmpresa = "", 0, CInt(Tipo))
                Case 0 : Return Le("Parâmetro global", Valor, "SELECT parGloConteudoParam FROM PARAMETRO_GLOBAL WHERE parGloNroSequencial = ?", NroParam)
                Case 1 : Return Le("Parâmetro de empresa", Valor, "SELECT parEmpConteudoParam FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = ? AND parEmpNroSequencial = ?", CodEmpresa, NroParam)
                Case Else : Return Le("Parâmetro de filial", Valor, "SELECT parFilConteudoParam FROM PARAMETRO_FILIAL WHERE parFilCodEmpresa = ? AND parFilNroFilial = ? AND parFilNroSequencial = ?", CodEmpresa, NroFilial, NroParam)
            End Select
        End Function

        ' 0 when the parameter was read.
        Public Function CR_fGetParamGEF(ByVal Tipo As Integer, ByVal CodEmpresa As String, ByVal NroFilial As Integer, ByVal NroParam As Integer, ByRef Valor As String) As Short
            Return If(CR_fGetParametrosSistema(Tipo, CodEmpresa, NroFilial, NroParam, Valor), 0, -1)
        End Function

        ' The value of the band of table CodTabela, in force at DtVigencia, that holds Valor1 to
        ' Valor2.
        Public Function CR_fEnquadraValor(ByVal Valor1 As Object, ByVal Valor2 As Object, ByVal Modo As Integer, ByVal DtVigencia As String, ByVal CodTabela As String, ByRef Resultado As Double) As Boolean
            Dim v As String = ""
            Dim bib As New CRLib80.CRBiblioteca
            If Not Le("Enquadramento em faixa", v, "SELECT Valor FROM SIS_TABELA_FAIXA F WHERE CodTabela = ? AND ValorInicial <= ? AND ValorFinal >= ?" &
                " AND DataVigencia = (SELECT MAX(DataVigencia) FROM SIS_TABELA_FAIXA WHERE CodTabela = F.CodTabela AND DataVigencia <= ?)",
                CodTabela, bib.CR_fDesformatVlr(Valor1), bib.CR_fDesformatVlr(Valor2), CRLib80.CRBiblioteca.DataISO(DtVigencia)) Then Return False
            If v = "" Then
                _CR_CodErro = 45
                _CR_TipoErro = 1
                _CR_MsgErro = "Faixa de " & CodTabela & " para " & CStr(Valor1)
                _CR_OndeOcorreu = "Enquadramento em faixa"
                Return False
            End If
            Resultado = Val(v)
            Return True
        End Function

    End Class

End Namespace
