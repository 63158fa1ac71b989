' Stand-in for the company library CRAudit80 (CRTrilhaAuditoria): each registration writes an
' audit row (SIS_AUDITORIA) with the time, user, company, module and station of the session.
Imports CRCnxMgr80
Imports CRLgnMgr80

Namespace CRAudit80

    Public Class CRTrilhaAuditoria

        Private mUserID, mCodEmpresa As String

        ' The user and company to record; the session's while none is set.
        Public WriteOnly Property CR_aUserID As String
            Set(ByVal value As String)
                mUserID = value
            End Set
        End Property

        Public WriteOnly Property CR_aCodEmpresa As String
            Set(ByVal value As String)
                mCodEmpresa = value
            End Set
        End Property

        Public Sub CR_Registra(ByVal Texto As String)
            Abre(Nothing, "INSERT INTO SIS_AUDITORIA (DataHora, CodUsuario, CodEmpresa, NroModulo, NroEstacao, Texto) VALUES (CURRENT_TIMESTAMP, ?, ?, ?, ?, ?)",
                 If(mUserID, Sessao.UserID), If(mCodEmpresa, Sessao.CodEmpresa), CInt(Sessao.NroModulo), CInt(Sessao.NroEstacao), Texto).Close()
        End Sub

    End Class

End Namespace
