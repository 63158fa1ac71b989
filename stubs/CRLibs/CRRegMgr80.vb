' Stand-in for the company library CRRegMgr80 (CRRegistry): writes registry values through
' Microsoft.Win32.Registry (Mono keeps the registry in files). A hive that cannot be written (the
' machine's, without rights) falls back to the current user's, where the program reads them back.
Imports Microsoft.Win32

Namespace CRRegMgr80

    Public Enum crEnumTipoHKEY
        crHKEY_LOCAL_MACHINE = 2
    End Enum

    Public Class CRRegistry

        Public Property CR_HKEY As crEnumTipoHKEY
        Public Property CR_PermanentKey As String = ""
        Public Property CR_SubKey As String = ""

        ' Writes value Chave = Valor under HKEY\PermanentKey\SubKey\Secao; True when written.
        Public Function CR_GravaValor(ByVal Secao As String, ByVal Chave As String, ByVal Valor As String) As Boolean
            Dim caminho As String = CR_PermanentKey & "\" & CR_SubKey & "\" & Secao
            For Each raiz As RegistryKey In {If(CR_HKEY = crEnumTipoHKEY.crHKEY_LOCAL_MACHINE, Registry.LocalMachine, Registry.CurrentUser), Registry.CurrentUser}
                Try
                    Using k As RegistryKey = raiz.CreateSubKey(caminho)
                        k.SetValue(Chave, Valor)
                    End Using
                    Return True
                Catch
                End Try
            Next
            Return False
        End Function

    End Class

End Namespace
