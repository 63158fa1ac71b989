' Stand-in for the company library CRChkVer80 (CRVerificadorVersao): the program sets the
' version-check settings and calls no check.
Namespace CRChkVer80

    Public Class CRVerificadorVersao
        Public Property CR_DirRepositorio As String = ""
        Public Property CR_DirRootEstacao As String = ""
        Public Property CR_Versao As String = ""
        Public Property CR_MostraMensagem As Boolean
    End Class

End Namespace
