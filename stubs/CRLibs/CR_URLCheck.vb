' Stand-in for the company library CR_URLCheck: the licence server's host is reported unreachable,
' without any network call.
Namespace CR_URLCheck.NS_CR_URLCheck

    Public Class CR_URLCheck
        Public Function ICR_URLCheck_ConnectionToHost(ByVal Host As String) As Boolean
            Return False
        End Function
    End Class

End Namespace
