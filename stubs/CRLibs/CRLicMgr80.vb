' Stand-in for the company library CRLicMgr80 (licence manager): it holds no licence. The licence
' it returns grants nothing (no modules, no people, no users) and every licence check refuses.
Imports CRCnxMgr80

Namespace CRLicMgr80

    Public Class CRLicencaUso
        Public ReadOnly Property CR_Licenca As String = ""
        Public ReadOnly Property CR_Modo As Short
        Public ReadOnly Property CR_NroColaboradores As Integer
        Public ReadOnly Property CR_NroUsuarios As Integer

        ' An empty licence has nothing to decode.
        Public Sub CR_Decodifica(ByVal Licenca As String)
        End Sub
    End Class

    Public Class CRGerenciadorLicenca

        Public Property CR_BDClasse As Short
        Public Property CR_BDConexao As ADODB.Connection

        Public Function CR_BuscaLicenca() As CRLicencaUso
            Return New CRLicencaUso
        End Function

        ' 0: the module is not licensed.
        Public Function CR_ModuloLiberado(ByVal NroModulo As Integer) As Integer
            Return 0
        End Function

        ' The people registered (employees that are neither candidates nor dismissed).
        Public Function CR_PessoasCadastradas() As Integer
            Return Val(Le(CR_BDConexao, "SELECT COUNT(mteCodPessoa) FROM MATRICULA_EXTERNA WHERE mteCandidato = 0 AND mteUltSituacao <> '3'"))
        End Function

        ' Refuses, telling the user that the module is not licensed.
        Public Function CR_VerificaLicenca(ByVal NroPessoas As Integer, ByVal NroEstacao As Short, ByRef Licenca As CRLicencaUso) As Boolean
            Call New CRErro80.CRGerenciadorDeErros().CR_Msg(1039, MsgBoxStyle.Critical, "Licença de Uso")
            Return False
        End Function

        ' No station holds a licensed seat, so there is none to free.
        Public Sub LogOutEstacao(ByVal NroEstacao As Short)
        End Sub

    End Class

End Namespace
