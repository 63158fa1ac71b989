' Stand-in for the company library CRSegMgr80 (security manager) for the signed-in user of the
' session: access to a module and the privileges of the user's profiles (SIS_PERFIL_MODULO),
' individual privileges per resource (SIS_USUARIO_RECURSO), and the companies, branches, work units
' and person types the profiles allow (SIS_PERFIL_EMPRESA/FILIAL/LOTACAO/TIPOPESSOA). Level 0 has
' no restriction. A privilege string has one "1"/"0" per operation: consult, include, alter, delete.
Imports CRCnxMgr80
Imports CRLgnMgr80

Namespace CRSegMgr80

    Public Enum crEnumPrivilegios
        PRIV_ALTERACAO = 3
        PRIV_EXCLUSAO = 4
    End Enum

    ' Every name the forms use asks for the list of companies.
    Public Enum crEnumTipoRestricao
        crRestricaoEmpresa = 0
        CR_EMP = 0
        CREmpresa = 0
        crEnumTipoEmpresa = 0
        ctrOutros = 0
        CR_ACC_EMPRESAS = 0
        CR_CSREmpresa = 0
        crpEmpresa = 0
        crRestEmpresa = 0
        crRestrEmpresa = 0
        crSegIdEmpresa = 0
        crSegRestrEmpresa = 0
        crSGRestricaoDePaginaOuRotina = 0
        CRTRAcessoLogico = 0
        crTRestEmpresa = 0
        ESPECIFICOS = 0
        PAY77_Empresa = 0
        pcrTodosDados = 0
        rsAcesso = 0
    End Enum

    Friend Module Privilegio

        ' The union of the privileges the user's profiles hold in the module.
        Friend Function DosPerfis(ByVal Usuario As String, ByVal NroModulo As Short) As String
            Dim rs As ADODB.Recordset = Abre(Nothing, "SELECT PM.Privilegio FROM SIS_PERFIL_MODULO PM, SIS_USUARIO_PERFIL UP" &
                " WHERE UP.CodUsuario = ? AND PM.CodPerfil = UP.CodPerfil AND PM.NroModulo = ?", UCase(Usuario), CInt(NroModulo))
            Dim r As String = ""
            Do While Not rs.EOF
                Dim p As String = "" & rs.Fields(0).Value
                r = New String(Enumerable.Range(0, Math.Max(r.Length, p.Length)).Select(Function(i) If(Mid(r, i + 1, 1) = "1" OrElse Mid(p, i + 1, 1) = "1", "1"c, "0"c)).ToArray)
                rs.MoveNext()
            Loop
            rs.Close()
            Return r
        End Function

    End Module

    Public Class Usuario
        ' The user's individual privilege string for a resource of the module ("" when none).
        Public Function TemAcesso(ByVal Usuario As String, ByVal CodRecurso As String) As String
            Return Le(Nothing, "SELECT Privilegio FROM SIS_USUARIO_RECURSO WHERE CodUsuario = ? AND NroModulo = ? AND CodRecurso = ?", UCase(Usuario), CInt(Sessao.NroModulo), CodRecurso)
        End Function
    End Class

    ' The resources of a module with an individual privilege for the user, one at a time.
    ' The argument of BuscaRecurso/BuscaProximo (the kind of resource) does not narrow the list.
    Public Class RecursoSistema
        Private mRs As ADODB.Recordset
        Public Property NroModulo As Short
        Public Property CodUsuario As String = ""

        Public Sub BuscaRecurso(ByVal Tipo As Integer)
            mRs = Abre(Nothing, "SELECT CodRecurso, Privilegio FROM SIS_USUARIO_RECURSO WHERE CodUsuario = ? AND NroModulo = ? ORDER BY CodRecurso", UCase(CodUsuario), CInt(NroModulo))
        End Sub

        Public Sub BuscaProximo(ByVal Tipo As Integer)
            mRs.MoveNext()
        End Sub

        ' 0 while a resource is current, 2 when there is none (left).
        Public ReadOnly Property Retorno As Integer
            Get
                Return If(mRs Is Nothing OrElse mRs.EOF, 2, 0)
            End Get
        End Property

        Public ReadOnly Property ItemID As String
            Get
                Return "" & mRs.Fields("CodRecurso").Value
            End Get
        End Property

        Public ReadOnly Property PrivilegioIndividual As String
            Get
                Return "" & mRs.Fields("Privilegio").Value
            End Get
        End Property
    End Class

    Public Class CRGerenciadorSeguranca

        Private mUsuario As String
        Private mEmp, mTpp As List(Of String)
        Private mFil, mLot As List(Of String())
        Private mRestr As Integer

        ' Loads, once per signed-in user, what the user's profiles allow, and the user's
        ' restriction type: 0 none, 1 companies, 2 branches, 3 work units.
        Private Sub Carrega()
            If mUsuario = Sessao.UserID AndAlso mEmp IsNot Nothing Then Exit Sub
            Const Perfis As String = " WHERE CodPerfil IN (SELECT CodPerfil FROM SIS_USUARIO_PERFIL WHERE CodUsuario = ?) ORDER BY 1"
            Const Ativas As String = " FROM EMPRESA WHERE empReserva IS NULL OR empReserva <> '1'"
            mUsuario = Sessao.UserID
            If Sessao.Nivel = 0 Then
                mEmp = Lista(1, "SELECT empCodEmpresa" & Ativas & " ORDER BY 1").Select(Function(r) r(0)).ToList
                mFil = New List(Of String())
                mLot = New List(Of String())
                mTpp = New List(Of String)
                mRestr = 0
                Exit Sub
            End If
            mEmp = Lista(1, "SELECT DISTINCT CodEmpresa FROM SIS_PERFIL_EMPRESA" & Perfis, mUsuario).Select(Function(r) r(0)).ToList
            mFil = Lista(2, "SELECT DISTINCT CodEmpresa, NroFilial FROM SIS_PERFIL_FILIAL" & Perfis & ", 2", mUsuario)
            mLot = Lista(3, "SELECT DISTINCT CodEmpresa, NroFilial, CodLotacao FROM SIS_PERFIL_LOTACAO" & Perfis & ", 2, 3", mUsuario)
            mTpp = Lista(1, "SELECT DISTINCT CodTipoPessoa FROM SIS_PERFIL_TIPOPESSOA" & Perfis, mUsuario).Select(Function(r) r(0)).ToList
            mRestr = If(mLot.Count > 0, 3, If(mFil.Count > 0, 2, If(mEmp.Count = Val(Le(Nothing, "SELECT COUNT(*)" & Ativas)), 0, 1)))
        End Sub

        ' The rows of a query as text of its first n columns.
        Private Shared Function Lista(ByVal n As Integer, ByVal SQL As String, ByVal ParamArray Valores() As Object) As List(Of String())
            Dim rs As ADODB.Recordset = Abre(Nothing, SQL, Valores)
            Lista = New List(Of String())
            Do While Not rs.EOF
                Lista.Add(Enumerable.Range(0, n).Select(Function(i) Trim("" & rs.Fields(i).Value)).ToArray)
                rs.MoveNext()
            Loop
            rs.Close()
        End Function

        Private Function Filiais(ByVal Emp As String) As IEnumerable(Of String)
            Return mFil.Where(Function(f) f(0) = Emp).Select(Function(f) f(1))
        End Function

        Private Function Lotacoes(ByVal Emp As String, ByVal Fil As String) As IEnumerable(Of String)
            Return mLot.Where(Function(l) l(0) = Emp AndAlso l(1) = Fil).Select(Function(l) l(2))
        End Function

        Public ReadOnly Property CR_Restricao As Integer
            Get
                Carrega()
                Return mRestr
            End Get
        End Property

        ' 1 when the user may enter the module: level 0, or one of its profiles grants the module.
        Public Function CR_UsuarioTemAcesso(ByVal Usuario As String, ByVal NroModulo As Short) As Integer
            Return If(Val(Le(Nothing, "SELECT COUNT(*) FROM SIS_USUARIO U WHERE U.Codigo = ? AND U.Situacao <> 1 AND (COALESCE(U.usrNvlAcesso, 0) = 0" &
                " OR EXISTS (SELECT 1 FROM SIS_USUARIO_PERFIL UP, SIS_PERFIL_MODULO PM WHERE UP.CodUsuario = U.Codigo AND PM.CodPerfil = UP.CodPerfil AND PM.NroModulo = ?))",
                UCase(Usuario), CInt(NroModulo))) > 0, 1, 0)
        End Function

        ' The restriction type of a company: 0 none, 2 by branch, 3 by branch and work unit.
        Public Function CR_TipoRestricao(ByVal CodEmpresa As String) As Short
            Carrega()
            If Not Filiais(CodEmpresa).Any Then Return 0
            Return If(mLot.Any(Function(l) l(0) = CodEmpresa), 3, 2)
        End Function

        ' The allowed codes separated by commas: companies (type 0), branches of a company (1) or
        ' work units of a branch (2).
        Public Function CR_GetStrRestricao(ByVal CodEmp As String, ByVal NroFilial As Integer, ByVal Tipo As crEnumTipoRestricao) As String
            Carrega()
            Select Case CInt(Tipo)
                Case 0 : Return String.Join(",", mEmp)
                Case 1 : Return String.Join(",", Filiais(CodEmp))
                Case 2 : Return String.Join(",", Lotacoes(CodEmp, CStr(NroFilial)))
            End Select
            Return ""
        End Function

        ' 0 when the branch (type 2) or the work unit of the branch (type 3) is allowed.
        Public Function CR_GetAcesso(ByVal Emp As String, ByVal Filial As String, ByVal Lotacao As String, ByVal Tipo As Integer) As Integer
            Carrega()
            Dim fil As String = CStr(Val(Filial))
            If Tipo = 2 AndAlso Not Filiais(Emp).Contains(fil) Then Return 1
            If Tipo = 3 AndAlso Not Lotacoes(Emp, fil).Contains(Lotacao) Then Return 1
            Return 0
        End Function

        ' 0 when the person type is allowed; types matter with restriction by branch or work unit.
        Public Function CR_GetAcessoTipoPessoa(ByVal TipoPessoa As String, ByVal Tipo As Integer) As Integer
            Carrega()
            Return If(mRestr < 2 OrElse mTpp.Contains(TipoPessoa), 0, 1)
        End Function

        ' The restriction of a company as an SQL condition starting with " AND ", for the given
        ' branch and work-unit columns: by branch (type 2) or branch and work unit (3), then by
        ' person type.
        Public Function CR_GetSqlAplRestricao(ByVal Emp As String, ByVal TxFilial As String, ByVal TxLotacao As String, ByVal Tipo As Integer) As String
            Carrega()
            Dim partes As IEnumerable(Of String) = Enumerable.Empty(Of String)()
            If Tipo = 2 Then partes = Filiais(Emp).Select(Function(f) TxFilial & " = " & f)
            If Tipo = 3 Then partes = mLot.Where(Function(l) l(0) = Emp).Select(Function(l) "(" & TxFilial & " = " & l(1) & " AND " & TxLotacao & " = '" & l(2) & "')")
            Dim s As String = If(partes.Any, " AND (" & Join(partes.ToArray, " OR ") & ")", "")
            If (Tipo = 2 Or Tipo = 3) AndAlso mTpp.Count > 0 Then
                Dim col As String = If(UCase(TxFilial) = "FIHNROFILIAL", "FIHTIPOPESSOA", "PESTIPOPESSOA")
                s &= " AND (" & Join(mTpp.Select(Function(t) col & " = '" & t & "'").ToArray, " OR ") & ")"
            End If
            Return s
        End Function

        ' The same restriction as a report selection formula ({TABLE.FIELD} names, [ ] lists).
        Public Function CR_GetSqlRelRestricao(ByVal Emp As String, ByVal TxFilial As String, ByVal TxLotacao As String, ByVal Tipo As Integer) As String
            Carrega()
            Dim s As String = ""
            If Tipo = 2 Then s = " AND " & TxFilial & " IN [" & Join(Filiais(Emp).ToArray, ",") & "]"
            If Tipo = 3 Then s = " AND (" & Join(Filiais(Emp).Where(Function(f) Lotacoes(Emp, f).Any).Select(Function(f) "(" & TxFilial & " = " & f & " AND " & TxLotacao &
                " IN [" & Join(Lotacoes(Emp, f).Select(Function(l) "'" & l & "'").ToArray, ",") & "])").ToArray, " OR ") & ")"
            If Tipo = 2 Or Tipo = 3 Then
                s &= If(UCase(TxFilial) = "{FICHAFINANC_HEADER.FIHNROFILIAL}", " AND {FICHAFINANC_HEADER.FIHTIPOPESSOA}", " AND {PESSOA_PESS.PESTIPOPESSOA}") &
                    " IN [" & Join(mTpp.Select(Function(t) "'" & t & "'").ToArray, ",") & "]"
            End If
            Return s
        End Function

        ' The privileges of a profile in the module of the session.
        Public Function CR_GetPrivilegiosDoPerfil(ByVal CodPerfil As String, ByRef Resultado As String) As Boolean
            Dim rs As ADODB.Recordset = Abre(Nothing, "SELECT Privilegio FROM SIS_PERFIL_MODULO WHERE CodPerfil = ? AND NroModulo = ?", CodPerfil, CInt(Sessao.NroModulo))
            CR_GetPrivilegiosDoPerfil = Not rs.EOF
            If Not rs.EOF Then Resultado = "" & rs.Fields(0).Value
            rs.Close()
        End Function

        ' An empty privilege string (level 0) allows everything.
        Public Function CR_ValidaPrivilegioUsuario(ByVal UsrPriv As String, ByVal Oper As crEnumPrivilegios) As Boolean
            Return UsrPriv = "" OrElse Mid(UsrPriv, Oper, 1) = "1"
        End Function

        Public Function CR_NomePrivilegio(ByVal Oper As crEnumPrivilegios) As String
            Return Split("Consulta Inclusão Alteração Exclusão")(Oper - 1)
        End Function

    End Class

End Namespace
