' Stand-in for the company library CRCustom80 (CRGerenciadorCustomizacao): the customised programs
' of a module (SIS_CUSTOMIZACAO), read one at a time; none is a valid answer. The user's privilege
' on an item is the individual privilege of the resource named by the item's identification.
Imports CRCnxMgr80

Namespace CRCustom80

    Public Class CRGerenciadorCustomizacao

        Private mRs As ADODB.Recordset
        Public Property CR_ClasseBD As Short
        Public Property CR_NroModulo As Short
        Public Property CR_UserID As String = ""
        Private mIdentificacao As String = ""

        ' All the module's items (Todas) or the one of CR_Identificacao.
        Public Sub CR_BuscaCustomizacao(ByVal Todas As Boolean)
            Const SQL As String = "SELECT * FROM SIS_CUSTOMIZACAO WHERE NroModulo = ?"
            mRs = If(Todas, Abre(Nothing, SQL & " ORDER BY Identificacao", CInt(CR_NroModulo)), Abre(Nothing, SQL & " AND Identificacao = ?", CInt(CR_NroModulo), mIdentificacao))
        End Sub

        Public Sub CR_LeProximo()
            mRs.MoveNext()
        End Sub

        ' 0 while an item is current.
        Public ReadOnly Property CR_Retorno As Integer
            Get
                Return If(mRs Is Nothing OrElse mRs.EOF, 1, 0)
            End Get
        End Property

        Private Function Campo(ByVal Nome As String) As String
            Return Trim("" & mRs.Fields(Nome).Value)
        End Function

        Public Property CR_Identificacao As String
            Get
                Return If(CR_Retorno = 0, Campo("Identificacao"), mIdentificacao)
            End Get
            Set(ByVal value As String)
                mIdentificacao = value
            End Set
        End Property

        Public ReadOnly Property CR_Titulo As String
            Get
                Return Campo("Titulo")
            End Get
        End Property

        Public ReadOnly Property CR_Executavel As String
            Get
                Return Campo("Executavel")
            End Get
        End Property

        Public ReadOnly Property CR_LinhaComando As String
            Get
                Return Campo("LinhaComando")
            End Get
        End Property

        Public ReadOnly Property CR_Liberada As Boolean
            Get
                Return Val(Campo("Liberada")) <> 0
            End Get
        End Property

        Public ReadOnly Property CR_PrivilegioUsuario As String
            Get
                Return Le(Nothing, "SELECT Privilegio FROM SIS_USUARIO_RECURSO WHERE CodUsuario = ? AND NroModulo = ? AND CodRecurso = ?", UCase(CR_UserID), CInt(CR_NroModulo), CR_Identificacao)
            End Get
        End Property

    End Class

End Namespace
