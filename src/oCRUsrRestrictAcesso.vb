' Loads one user's access restrictions from profile tables into arrays and answers questions
' against them: whether a branch or lotação may be accessed, SQL WHERE fragments, report selection
' fragments and comma-separated lists. The caller sets BD, CR_iUsrCodigo, CR_iUsrNivel and
' optionally CR_sTipoSql, then calls CR_Inicializa; every query method first checks mInicializado
' and shows message 555 if initialization has not succeeded. Companies, branches and lotações are
' kept in flat arrays linked by index fields (LinkFil, LinkLot, Rlink), and each query walks those
' chains. Errors are passed to oErr.CR_TrataErros, and the function then returns whatever result
' it had built so far.
Option Strict Off
Option Explicit On

Friend Class oCRUsrRestrictAcesso
	''' <summary>
	''' Connection that CR_Inicializa runs all of its queries on, so it must be assigned through BD
	''' before initialization.
	''' </summary>
	Private mvarCn As ADODB.Connection


	' Vetor de Restrições
	Friend Structure TD_vetEmpresa
		Dim Codigo As String
		''' <summary>
		''' Index in m_vFilial of this company's first branch, or -1 if the company has no branch
		''' rows.
		''' </summary>
		Dim LinkFil As Short
	End Structure
	''' <summary>
	''' Each branch entry belongs to one company; the branches of a company sit one after another in
	''' m_vFilial and are chained through Rlink.
	''' </summary>
	Friend Structure TD_vetFilial
		Dim CodEmp As String
		Dim numero As Short
		''' <summary>
		''' Index in m_vLotacao of this branch's first lotação, or -1 if the branch has none, which
		''' means no lotação restriction on it.
		''' </summary>
		Dim LinkLot As Short
		''' <summary>
		''' Index of the next branch of the same company, or -1 at the end of the chain.
		''' </summary>
		Dim Rlink As Short
	End Structure
	Friend Structure TD_vetLotacao
		Dim Codigo As String
		''' <summary>
		''' Index of the next lotação of the same branch, or -1 at the end of the chain.
		''' </summary>
		Dim Rlink As Short
	End Structure
	Friend Structure TD_vetTipoPessoa
		Dim Codigo As String
		''' <summary>
		''' Set only to -1 in CR_Inicializa; the person-type list is read by position and this link
		''' is never followed.
		''' </summary>
		Dim Rlink As Short
	End Structure

	' Registra dados do acesso desse Usuário
	Private mvarDset As ADODB.Recordset
	''' <summary>
	''' Must be non-empty before CR_Inicializa. Queries use it uppercased, with single quotes
	''' doubled.
	''' </summary>
	Private mUsrCodigo As String = ""

	''' <summary>
	''' Both the default -1 and the value 0 mean an unrestricted user; all companies are loaded and
	''' no profile tables are read.
	''' </summary>
	Private mUsrNivel As Short = -1

	' Restrição de acesso de cada usuário
	Private m_vEmpresa() As TD_vetEmpresa
	''' <summary>
	''' One array for all companies. Ccod keeps growing across companies during loading, so the link
	''' indexes are positions in this whole array.
	''' </summary>
	Private m_vFilial() As TD_vetFilial
	Private m_vLotacao() As TD_vetLotacao
	Private m_vTipoPessoa() As TD_vetTipoPessoa

	''' <summary>
	''' Global restriction level computed by CR_Inicializa, from 0 to 3 as listed in CR_oRestricao.
	''' </summary>
	Private mRestrEmpresa As Short

	''' <summary>
	''' Set to True only at the end of a successful CR_Inicializa; the query methods refuse to work
	''' while it is False.
	''' </summary>
	Private mInicializado As Boolean = False

	' Sql Text Formats
    Dim mvarTipoSql As String = ""

    ''' <summary>
    ''' User code whose profiles define the restrictions; set it before calling CR_Inicializa.
    ''' </summary>
    Public WriteOnly Property CR_iUsrCodigo() As String
        Set(ByVal Value As String)
            mUsrCodigo = Value
        End Set
    End Property
    ''' <summary>
    ''' Access level; 0 or -1 bypasses every profile-based restriction.
    ''' </summary>
    Public WriteOnly Property CR_iUsrNivel() As Short
        Set(ByVal Value As Short)
            mUsrNivel = Value
        End Set
    End Property

    ''' <summary>
    ''' When the trimmed value is "9", SQL fragments write numbers with a "%" prefix and strings as
    ''' $[code] instead of 'code'.
    ''' </summary>
    Public WriteOnly Property CR_sTipoSql() As String
        Set(ByVal Value As String)
            mvarTipoSql = Value
        End Set
    End Property
    ''' <summary>
    ''' Valid only after CR_Inicializa; until then it holds the default value 0.
    ''' </summary>
    Public ReadOnly Property CR_oRestricao() As Short
        Get
            ' Tipo restrição Global para o Usuário:
            ' 0-Nenhuma
            ' 1-Por empresa
            ' 2-Por empresa e filial
            ' 3-Por empresa, filial e lotação
            CR_oRestricao = mRestrEmpresa
        End Get
    End Property

    ''' <summary>
    ''' pTipo 2 checks that branch pFil of company pEmp is in the user's branch list. pTipo 3 also
    ''' checks that pCodLotacao is in that branch's lotação chain. Any other pTipo returns True.
    ''' </summary>
    Public Function CR_GetAcessoLotacao(ByVal pEmp As String, ByVal pFil As Short, ByVal pCodLotacao As String, ByVal pTipo As Short) As Boolean
        On Error GoTo Trata_Erro
        Dim nEMP, nFIL, LinkLOT As Short

        ' True is set before the initialization check, so an uninitialized object and any pTipo
        ' other than 2 or 3 both return True.
        CR_GetAcessoLotacao = True

        ' Verificar se a Classe foi Inicializada
        If Not mInicializado Then
            oErr.CR_Msg(555, vbCritical, "BuscaRestricoes")
            Exit Function
        End If

        ' Retorna a lotação a ser listada na combo de Empresa
        If pTipo = 2 Then
            CR_GetAcessoLotacao = False
            ' Linear scan over every branch entry. The result stays False if the company/branch
            ' pair was never loaded.
            For nFIL = 0 To UBound(m_vFilial)
                If m_vFilial(nFIL).CodEmp = pEmp And m_vFilial(nFIL).numero = pFil Then
                    CR_GetAcessoLotacao = True
                    Exit Function
                End If
            Next nFIL
        Else
            ' Retorna a lotação a ser listada na combo de Empresa
            If pTipo = 3 Then
                CR_GetAcessoLotacao = False
                For nFIL = 0 To UBound(m_vFilial)
                    If m_vFilial(nFIL).CodEmp = pEmp And m_vFilial(nFIL).numero = pFil Then
                        LinkLOT = m_vFilial(nFIL).LinkLot
                        ' Follows the lotação chain of the matching branch until the -1
                        ' terminator.
                        While LinkLOT <> -1
                            If m_vLotacao(LinkLOT).Codigo = pCodLotacao Then
                                CR_GetAcessoLotacao = True
                                Exit Function
                            End If
                            LinkLOT = m_vLotacao(LinkLOT).Rlink
                        End While
                        ' The branch was found but pCodLotacao is not in its chain, so the result
                        ' stays False without scanning further branches.
                        Exit Function
                    End If
                Next nFIL
            End If
        End If

Fim:
        Exit Function
Trata_Erro:
        ' The error is reported and the function returns the value it held when the error
        ' occurred.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: CR_GetAcessoLotacao")
        Resume Fim
    End Function

    ''' <summary>
    ''' Builds a WHERE fragment that starts with " AND ": pTipo 2 restricts the pTxFilial column to
    ''' the user's branches of pEmp, and pTipo 3 restricts it to branch/lotação pairs. It then
    ''' appends a person-type condition. Any other pTipo returns an empty string.
    ''' </summary>
    Public Function CR_GetSqlAplRestricao(ByVal pEmp As String, ByVal pTxFilial As String, ByVal pTxLotacao As String, ByVal pTipo As Short) As String
        On Error GoTo Trata_Erro
        Dim nEMP, nFIL, LinkLOT, LinkFIL As Short
        Dim Sql, LngAdaptSQL, TpPessoa As String


        ' Verificar se a Classe foi Inicializada
        If Not mInicializado Then
            ' Exits before Sql is assigned, so the caller gets no fragment.
            oErr.CR_Msg(555, vbCritical, "BuscaRestricoes")
            Exit Function
        End If

        Sql = ""
        ' Retorna Filrestdo globalmente
        If pTipo = 2 Then
            Sql = ""
            For nEMP = 0 To UBound(m_vEmpresa)
                If m_vEmpresa(nEMP).Codigo = pEmp Then
                    ' Walks pEmp's branch chain and ORs one equality per branch.
                    LinkFIL = m_vEmpresa(nEMP).LinkFil
                    While LinkFIL <> -1
                        If Sql = "" Then
                            Sql = " AND ("
                        Else
                            Sql = Sql & " OR "
                        End If
                        Sql = Sql & pTxFilial & " = "
                        If Trim(mvarTipoSql) = "9" Then
                            ' LngAdaptSQL has not been assigned in this branch, so it adds nothing
                            ' to the string.
                            Sql = Sql & LngAdaptSQL & "%" & m_vFilial(LinkFIL).numero
                        Else
                            Sql = Sql & LngAdaptSQL & m_vFilial(LinkFIL).numero
                        End If
                        LinkFIL = m_vFilial(LinkFIL).Rlink
                    End While
                    ' Example: pTxFilial "FIHNROFILIAL" with branches 1 and 3 gives " AND
                    ' (FIHNROFILIAL = 1 OR FIHNROFILIAL = 3)".
                    Sql = Sql & ")"
                    Exit For
                End If
            Next nEMP
        Else
            ' Retorna a restrição a empresa e filial e suas lotação permitida para o Usuário
            If pTipo = 3 Then
                LngAdaptSQL = ""
                Sql = ""
                For nFIL = 0 To UBound(m_vFilial)
                    ' Only branches that have lotações contribute. A branch with no lotação chain
                    ' is left out of the OR list entirely.
                    If m_vFilial(nFIL).CodEmp = pEmp And m_vFilial(nFIL).LinkLot <> -1 Then
                        LinkLOT = m_vFilial(nFIL).LinkLot
                        While LinkLOT <> -1
                            If Sql = "" Then
                                Sql = " AND ("
                            Else
                                Sql = Sql & " OR "
                            End If
                            If Trim(mvarTipoSql) = "9" Then
                                ' Format "9", for branch 2 and lotação X: "(col = %2 AND lotcol =
                                ' $[X])"; otherwise "(col = 2 AND lotcol = 'X')".
                                Sql = Sql & "(" & pTxFilial & " = %" & m_vFilial(nFIL).numero
                                Sql = Sql & " AND " & pTxLotacao & " = "
                                Sql = Sql & "$" & "[" & m_vLotacao(LinkLOT).Codigo & "])"
                            Else
                                Sql = Sql & "(" & pTxFilial & " = " & m_vFilial(nFIL).numero
                                Sql = Sql & " AND " & pTxLotacao & " = "
                                Sql = Sql & "'" & m_vLotacao(LinkLOT).Codigo & "')"
                            End If
                            LinkLOT = m_vLotacao(LinkLOT).Rlink
                        End While
                    End If
                Next nFIL
                Sql = Sql & ")"
            End If
        End If

        If pTipo = 2 Or pTipo = 3 Then
            ' Saves the branch/lotação fragment so it can be restored if no person-type codes
            ' exist.
            LngAdaptSQL = Sql
            ' The person-type column is FIHTIPOPESSOA when the branch column is FIHNROFILIAL
            ' (compared case-insensitively), and PESTIPOPESSOA otherwise.
            If UCase(pTxFilial) = "FIHNROFILIAL" Then
                Sql = Sql & " AND (FIHTIPOPESSOA = "
            Else
                Sql = Sql & " AND (PESTIPOPESSOA = "
            End If
            TpPessoa = ""
            For nEMP = 0 To UBound(m_vTipoPessoa)
                ' Empty codes are skipped. This includes the placeholder slot 0 left when no
                ' person types were loaded.
                If m_vTipoPessoa(nEMP).Codigo <> "" Then
                    If Trim(mvarTipoSql) = "9" Then
                        Sql = Sql & TpPessoa & "$" & "[" & m_vTipoPessoa(nEMP).Codigo & "]"
                    Else
                        Sql = Sql & TpPessoa & "'" & m_vTipoPessoa(nEMP).Codigo & "'"
                    End If
                    ' After the first code is written, the separator becomes " OR <column> = ", so
                    ' later codes are ORed.
                    If UCase(pTxFilial) = "FIHNROFILIAL" Then
                        TpPessoa = " OR FIHTIPOPESSOA = "
                    Else
                        TpPessoa = " OR PESTIPOPESSOA = "
                    End If
                End If
            Next nEMP
            ' No code was written, so the dangling " AND (column = " is dropped by restoring the
            ' saved fragment.
            If TpPessoa = "" Then
                Sql = LngAdaptSQL
            Else
                Sql = Sql & ")"
            End If
        End If
        CR_GetSqlAplRestricao = Sql

Fim:
        Exit Function
Trata_Erro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: CR_GetSqlAplRestricao")
        Resume Fim
    End Function

    ''' <summary>
    ''' Same restrictions as CR_GetSqlAplRestricao, but written with bracketed field names and IN [
    ''' ] lists. Example for pTipo 2 with branches 1 and 3: " AND col IN [1,3]".
    ''' </summary>
    Public Function CR_GetSqlRelRestricao(ByVal pEmp As String, ByVal pTxFilial As String, ByVal pTxLotacao As String, ByVal pTipo As Short) As String
        On Error GoTo Trata_Erro
        Dim nEMP, nFIL, LinkLOT, LinkFIL As Short
        Dim Sql, LngAdaptSQL, Separador As String


        ' Verificar se a Classe foi Inicializada
        If Not mInicializado Then
            oErr.CR_Msg(555, vbCritical, "BuscaRestricoes")
            Exit Function
        End If

        Sql = ""
        ' Retorna Filrestdo globalmente
        If pTipo = 2 Then
            Sql = ""
            For nEMP = 0 To UBound(m_vEmpresa)
                If m_vEmpresa(nEMP).Codigo = pEmp Then
                    LngAdaptSQL = ""
                    ' If pEmp is not among the loaded companies, Sql stays empty for pTipo 2.
                    Sql = " AND " & pTxFilial & " IN ["
                    LinkFIL = m_vEmpresa(nEMP).LinkFil
                    While LinkFIL <> -1
                        Sql = Sql & LngAdaptSQL & m_vFilial(LinkFIL).numero
                        LngAdaptSQL = ","
                        LinkFIL = m_vFilial(LinkFIL).Rlink
                    End While
                    Sql = Sql & "]"
                    Exit For
                End If
            Next nEMP
            CR_GetSqlRelRestricao = Sql
        Else
            ' Retorna a restrição a empresa e filial e suas lotação permitida para o Usuário
            If pTipo = 3 Then
                LngAdaptSQL = ""
                For nFIL = 0 To UBound(m_vFilial)
                    If m_vFilial(nFIL).CodEmp = pEmp And m_vFilial(nFIL).LinkLot <> -1 Then
                        ' LngAdaptSQL also serves as a first-branch flag: it is "" only before the
                        ' first branch. For later branches it is reset after " OR " is added, so
                        ' that each lotação list starts without a comma.
                        If LngAdaptSQL = "" Then
                            Sql = " AND ("
                        Else
                            Sql = Sql & " OR "
                            LngAdaptSQL = ""
                        End If
                        Sql = Sql & "(" & pTxFilial & " = "
                        Sql = Sql & m_vFilial(nFIL).numero
                        Sql = Sql & " AND " & pTxLotacao & " IN ["
                        LinkLOT = m_vFilial(nFIL).LinkLot
                        While LinkLOT <> -1
                            Sql = Sql & LngAdaptSQL & "'" & m_vLotacao(LinkLOT).Codigo & "'"
                            LngAdaptSQL = ","
                            LinkLOT = m_vLotacao(LinkLOT).Rlink
                        End While
                        ' Each branch yields "(col = n AND lotcol IN ['A','B'])". The branches are
                        ' ORed inside the outer " AND (...)".
                        Sql = Sql & "])"
                    End If
                Next nFIL
                Sql = Sql & ")"
                CR_GetSqlRelRestricao = Sql
            End If
        End If

        If pTipo = 2 Or pTipo = 3 Then
            ' The comparison is case-insensitive and uses the full bracketed field name to pick
            ' which person-type field to filter on.
            If UCase(pTxFilial) = "{FICHAFINANC_HEADER.FIHNROFILIAL}" Then
                Sql = Sql & " AND {FICHAFINANC_HEADER.FIHTIPOPESSOA} IN ["
            Else
                Sql = Sql & " AND {PESSOA_PESS.PESTIPOPESSOA} IN ["
            End If
            Separador = ""
            For nEMP = 0 To UBound(m_vTipoPessoa)
                If m_vTipoPessoa(nEMP).Codigo <> "" Then
                    Sql = Sql & Separador & "'" & m_vTipoPessoa(nEMP).Codigo & "'"
                    Separador = ","
                End If
            Next nEMP
            ' Unlike the SQL variant, no fallback exists here; with no non-empty codes the list is
            ' written as IN [].
            Sql = Sql & "]"
        End If
        CR_GetSqlRelRestricao = Sql

Fim:
        Exit Function
Trata_Erro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: CR_GetSqlRelRestricao")
        Resume Fim
    End Function

    ''' <summary>
    ''' Connection used by CR_Inicializa; assign it before initializing.
    ''' </summary>
    Public Property BD() As ADODB.Connection
        Get
            BD = mvarCn
        End Get
        Set(ByVal value As ADODB.Connection)
            mvarCn = value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds every restriction array from the database and sets mRestrEmpresa. Returns True only
    ''' when it reaches the end without error. Step counters (ctEMP) and row counters (cteE, cteF,
    ''' cteL) exist only to make the error message pinpoint where a failure happened.
    ''' </summary>
    Public Function CR_Inicializa() As Boolean
        On Error GoTo Trata_Erro
        Dim RsAux As ADODB.Recordset
        Dim Sql As String
        Dim nEMP, Ccod, nFIL, nLOT As Short
        Dim cteE, cteF, cteL, ctTP, ctEMP As Integer

        CR_Inicializa = False

        ' Inicializar contadores:
        cteE = 0
        cteF = 0
        cteL = 0
        ctTP = 0
        ctEMP = 0

        ' Without a user code nothing is loaded, mInicializado keeps its previous value, and the
        ' function returns False.
        If mUsrCodigo = "" Then
            oErr.CR_Msg(517, vbCritical, "Inicialização")
            Exit Function
        End If

        ctEMP = 1
        ' Shrinks the arrays to one slot each, discarding any earlier load, so the query loops
        ' that run up to UBound always have a slot 0 to read.
        ReDim m_vEmpresa(0)
        ReDim m_vFilial(0)
        ReDim m_vLotacao(0)

        ctEMP = 2
        ReDim m_vTipoPessoa(0)


        ' Placeholder company used when the user's profiles return no companies.
        m_vEmpresa(0).Codigo = ""
        m_vEmpresa(0).LinkFil = -1

        ctEMP = 3
        ' Unrestricted users load all companies except those flagged empReserva = '1', and get
        ' level 0 with no branch, lotação or person-type data.
        If mUsrNivel = 0 Or mUsrNivel = -1 Then
            Sql = "SELECT empCodEmpresa FROM EMPRESA "
            Sql = Sql & " WHERE (empReserva Is Null Or empReserva <> '1')"
            Sql = Sql & " ORDER BY empCodEmpresa"
            RsAux = mvarCn.Execute(Sql)

            Ccod = 0
            While Not RsAux.EOF
                ReDim Preserve m_vEmpresa(Ccod)
                m_vEmpresa(Ccod).Codigo = RsAux.Fields("EmpCodEmpresa").Value
                m_vEmpresa(Ccod).LinkFil = -1
                Ccod = Ccod + 1
                RsAux.MoveNext()
            End While

            mInicializado = True
            mRestrEmpresa = 0 ' Nenhuma
            CR_Inicializa = True
            GoTo Fim
        End If

        ctEMP = 4
        ' Verificar se o Usuário tem acesso a Todo o Grupo de Empresas
        Sql = "SELECT DISTINCT PE.CodEmpresa FROM SIS_PERFIL_EMPRESA PE"
        Sql = Sql & " WHERE PE.CodPerfil IN "
        Sql = Sql & " (SELECT UP.CodPerfil FROM SIS_USUARIO_PERFIL UP"
        ' The user code is uppercased and its quotes are doubled before it is placed in the string
        ' literal.
        Sql = Sql & " WHERE UP.CodUsuario='" & Replace(UCase(mUsrCodigo), "'", "''") & "')"
        Sql = Sql & " ORDER BY PE.CodEmpresa ASC"


        ctEMP = 5
        RsAux = mvarCn.Execute(Sql)

        ctEMP = 6
        Ccod = 0
        While Not RsAux.EOF
            ctEMP = 7
            ReDim Preserve m_vEmpresa(Ccod)
            ctEMP = 8
            m_vEmpresa(Ccod).Codigo = RsAux.Fields("CodEmpresa").Value
            m_vEmpresa(Ccod).LinkFil = -1
            ctEMP = 9
            Ccod = Ccod + 1
            cteE = cteE + 1
            RsAux.MoveNext()
        End While

        ' Ccod now counts branch entries across all companies, which gives each branch a global
        ' index in m_vFilial.
        Ccod = 0
        ' Verificar se o Usuário tem acesso a Todo o Grupo de Empresas
        ctEMP = 10
        ' Runs for the placeholder empty-code company too when the user had no company rows.
        For nEMP = 0 To UBound(m_vEmpresa)
            ctEMP = 11
            Sql = "SELECT DISTINCT PF.NroFilial FROM SIS_PERFIL_FILIAL PF"
            Sql = Sql & " WHERE PF.CodEmpresa = '" & Replace(m_vEmpresa(nEMP).Codigo, "'", "''") & "'"
            Sql = Sql & " AND PF.CodPerfil IN "
            Sql = Sql & " (SELECT UP.CodPerfil FROM SIS_USUARIO_PERFIL UP"
            Sql = Sql & " WHERE UP.CodUsuario='" & Replace(UCase(mUsrCodigo), "'", "''") & "')"

            Sql = Sql & " ORDER BY PF.NroFilial ASC"

            ctEMP = 12
            ' Closes the previous recordset before the next query reuses the variable.
            If Not RsAux Is Nothing Then RsAux.Close()
            RsAux = Nothing
            RsAux = mvarCn.Execute(Sql)

            ctEMP = 13
            If Not RsAux.EOF Then
                ctEMP = 14
                ' Example: company A with branches 1 and 2, then B with branch 5, gives entries
                ' 0:A/1 (Rlink 1), 1:A/2 (Rlink -1) and 2:B/5 (Rlink -1), with A.LinkFil = 0 and
                ' B.LinkFil = 2.
                m_vEmpresa(nEMP).LinkFil = Ccod
                ctEMP = 15
                nFIL = -1
                While Not RsAux.EOF
                    ctEMP = 16
                    ReDim Preserve m_vFilial(Ccod)
                    ctEMP = 17
                    m_vFilial(Ccod).CodEmp = m_vEmpresa(nEMP).Codigo
                    ctEMP = 18
                    m_vFilial(Ccod).numero = RsAux.Fields("NroFilial").Value
                    ctEMP = 19
                    m_vFilial(Ccod).LinkLot = -1
                    ctEMP = 20
                    m_vFilial(Ccod).Rlink = -1
                    ctEMP = 21
                    ' nFIL holds the previous entry of this company, and is -1 for the first one.
                    ' The previous entry's Rlink is pointed at the new one so the chain stays in
                    ' query order.
                    If nFIL > -1 Then
                        m_vFilial(nFIL).Rlink = Ccod
                    End If
                    ctEMP = 22
                    nFIL = Ccod
                    Ccod = Ccod + 1
                    cteF = cteF + 1
                    RsAux.MoveNext()
                End While
            End If
        Next nEMP

        ' Ccod is restarted to index m_vLotacao globally across all branches.
        Ccod = 0
        ' Filtra as FILIAIS que ele pode acessar
        ctEMP = 23
        For nFIL = 0 To UBound(m_vFilial)
            ctEMP = 24
            Sql = "SELECT DISTINCT PL.CodLotacao FROM SIS_PERFIL_LOTACAO PL"
            Sql = Sql & " WHERE PL.CodEmpresa = '" & Replace(m_vFilial(nFIL).CodEmp, "'", "''") & "'"
            Sql = Sql & " AND PL.NroFilial = " & m_vFilial(nFIL).numero
            Sql = Sql & " AND PL.CodPerfil IN "
            Sql = Sql & " (SELECT UP.CodPerfil FROM SIS_USUARIO_PERFIL UP"
            Sql = Sql & " WHERE UP.CodUsuario='" & Replace(UCase(mUsrCodigo), "'", "''") & "')"

            Sql = Sql & " ORDER BY PL.CodLotacao ASC"

            ctEMP = 25
            If Not RsAux Is Nothing Then RsAux.Close()
            RsAux = Nothing
            RsAux = mvarCn.Execute(Sql)

            ctEMP = 26
            If Not RsAux.EOF Then
                ctEMP = 27
                ' Same chaining as for branches: the branch points to its first lotação, and each
                ' lotação points to the next through Rlink.
                m_vFilial(nFIL).LinkLot = Ccod
                nLOT = -1
                ctEMP = 28
                While Not RsAux.EOF
                    ctEMP = 29
                    ReDim Preserve m_vLotacao(Ccod)
                    ctEMP = 30
                    m_vLotacao(Ccod).Codigo = RsAux.Fields("CodLotacao").Value
                    m_vLotacao(Ccod).Rlink = -1
                    ctEMP = 31
                    If nLOT > -1 Then
                        m_vLotacao(nLOT).Rlink = Ccod
                    End If
                    ctEMP = 32
                    nLOT = Ccod
                    Ccod = Ccod + 1
                    ctEMP = 33
                    cteL = cteL + 1
                    RsAux.MoveNext()
                End While
            End If
        Next nFIL

        ctEMP = 34
        ' Verificar qual é o tipo de restrição de uso das Empresas:
        ' NENHUMA, Todas as Empresas /Filiais /Lotações
        Sql = " SELECT COUNT(empCodEmpresa) as C FROM EMPRESA E"
        Sql = Sql & " WHERE (E.empReserva Is Null Or E.empReserva <> '1')"

        ctEMP = 35
        If Not RsAux Is Nothing Then RsAux.Close()
        RsAux = Nothing
        RsAux = mvarCn.Execute(Sql)

        ctEMP = 36
        ' Concatenating "0" makes a Null count read as 0. A count of 7 becomes "07", which
        ' converts to 7.
        nEMP = 0 & RsAux.Fields("c").Value

        ctEMP = 37
        ' If the user's profiles cover as many companies as there are non-reserved companies, the
        ' level is 0; otherwise it is 1.
        If nEMP = UBound(m_vEmpresa) + 1 Then
            mRestrEmpresa = 0 ' Nenhuma
        Else
            mRestrEmpresa = 1 ' Por empresa
        End If

        ctEMP = 38
        ' Verificar se o Usuário tem restrição a mais de uma empresa
        If m_vFilial(0).numero <> 0 Then
            mRestrEmpresa = 2 ' Por empresa e filial
        End If

        ctEMP = 39
        ' Verificar se o Usuário tem restrição a alguma lotação
        If m_vLotacao(0).Codigo <> "" Then
            mRestrEmpresa = 3 ' Por empresa, filial e lotação
        End If

        ctEMP = 40
        ' Verificar se o Usuário tem acesso aos vários tipos de pessoa
        If mRestrEmpresa = 2 Or mRestrEmpresa = 3 Then
            Sql = "SELECT DISTINCT PTP.CodTipoPessoa  "
            Sql = Sql & " FROM SIS_PERFIL_TIPOPESSOA PTP"
            Sql = Sql & " WHERE PTP.CodPerfil IN"
            Sql = Sql & " (SELECT UP.CodPerfil "
            Sql = Sql & " FROM  SIS_USUARIO_PERFIL UP"
            Sql = Sql & " WHERE UP.CodUsuario='" & Replace(UCase(mUsrCodigo), "'", "''") & "')"

            Sql = Sql & " ORDER BY PTP.CodTipoPessoa"

            ctEMP = 41
            If Not RsAux Is Nothing Then RsAux.Close()
            RsAux = Nothing
            RsAux = mvarCn.Execute(Sql)

            ctEMP = 42
            Ccod = 0
            While Not RsAux.EOF
                ctEMP = 43
                ReDim Preserve m_vTipoPessoa(Ccod)
                ctEMP = 44
                m_vTipoPessoa(Ccod).Codigo = RsAux.Fields("CodTipoPessoa").Value
                ctEMP = 45
                m_vTipoPessoa(Ccod).Rlink = -1
                Ccod = Ccod + 1
                ctEMP = 46
                ctTP = ctTP + 1
                RsAux.MoveNext()
                ' Lets the UI process pending messages while the rows are read.
                System.Windows.Forms.Application.DoEvents()
            End While
        End If

        ctEMP = 47
        mInicializado = True
        CR_Inicializa = True

        GoTo Fim
Trata_Erro:
        ' The message carries the step reached and the company, branch and lotação counts loaded,
        ' which locates the failing query.
        oErr.CR_TrataErros(Err.Number, Err.Description & " Lin.: " & ctEMP & " CTE: " & cteE & " CTF: " & cteF & " CTL: " & cteL, 0, "Método: CR_BuscaRestricoes")
        Resume Fim
        Resume
Fim:
        ' Reached on both success and error, so the last recordset is closed in either case.
        If RsAux Is Nothing = False Then
            RsAux.Close()
        End If
        RsAux = Nothing
        Exit Function

    End Function

    ''' <summary>
    ''' Returns -1 when uninitialized and 0 for unrestricted users. For a restricted user it returns
    ''' 0 if pEmp has no branch chain, 3 if any of its branches has lotações, and 2 otherwise. It
    ''' never returns 1.
    ''' </summary>
    Public Function CR_TipoRestricao(ByVal pEmp As String) As Short
        On Error GoTo Trata_Erro
        Dim TipoRestricao, Cod, nFIL As Short


        ' Verificar se a Classe foi Inicializada
        If Not mInicializado Then
            oErr.CR_Msg(555, vbCritical, "TipoRestrição")
            CR_TipoRestricao = -1
            Exit Function
        End If

        ' Tipo de restrição da empresa:
        ' 0-Nenhuma
        ' 1-Por empresa
        ' 2-Por empresa e filial
        ' 3-Por empresa, filial e lotação

        TipoRestricao = 0 'NENHUMA

        ' Levels 0 and -1 return 0 before the company lookup.
        If mUsrNivel = 0 Or mUsrNivel = -1 Then
            CR_TipoRestricao = 0
            Exit Function
        End If

        ' Verifica qual é o tipo de Restrição da Empresa
        For Cod = 0 To UBound(m_vEmpresa)
            If m_vEmpresa(Cod).Codigo = pEmp Then
                ' A company with no branch rows counts as having no restriction.
                If m_vEmpresa(Cod).LinkFil = -1 Then
                    CR_TipoRestricao = TipoRestricao
                    Exit Function
                End If
                TipoRestricao = 2 ' POR EMPRESA E FILIAL
                For nFIL = 0 To UBound(m_vFilial)
                    If m_vFilial(nFIL).CodEmp = pEmp Then
                        ' Scans every branch entry of pEmp, not just its chain. The first branch
                        ' with a lotação chain decides level 3.
                        If m_vFilial(nFIL).LinkLot <> -1 Then
                            CR_TipoRestricao = 3
                            'POR EMPRESA, FILIAL E LOTAÇÃO
                            Exit Function
                        End If
                    End If
                Next nFIL
                CR_TipoRestricao = TipoRestricao
                Exit Function
            End If 'Do IF (Empresa selecionada x Empresa com restrição)...
        Next Cod

' Reached when pEmp is not among the loaded companies, which leaves the default result 0.
Fim:
        Exit Function
Trata_Erro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: TipoRestrição")
        Resume Fim
    End Function

    ''' <summary>
    ''' Returns comma-separated values: all company codes for unrestricted users or pTipo 0, the
    ''' branch numbers of pEmp for the branch type, or the lotação codes of branch pFil of pEmp for
    ''' the lotação type. Any other type returns "".
    ''' </summary>
    Public Function CR_GetStrRestricao(ByVal pEmp As String, ByVal pFil As Short, ByVal pTipo As crEnumTipoRestricao) As String
        On Error GoTo Trata_Erro
        Dim nEMP, nFIL, LinkLOT, LinkFIL As Short
        Dim Sql, LngAdaptSQL As String

        ' Verificar se a Classe foi Inicializada
        If Not mInicializado Then
            oErr.CR_Msg(555, vbCritical, "BuscaRestricoes")
            Exit Function
        End If

        Sql = ""
        ' Verifica se o Usuário tem restrição de acesso a alguma Empresa / Filial / Lotação
        ' 0- Se não tiver restrição, retornar todas as EMPRESAS
        If mUsrNivel = 0 Or mUsrNivel = -1 Then
            Sql = ""
            LngAdaptSQL = ""
            For nEMP = 0 To UBound(m_vEmpresa)
                Sql = Sql & LngAdaptSQL & m_vEmpresa(nEMP).Codigo
                LngAdaptSQL = ","
            Next nEMP
            CR_GetStrRestricao = Sql
            Exit Function
        End If


        ' 0- Se não tiver restrição, retornar todas as EMPRESAS
        If pTipo = 0 Then
            Sql = ""
            LngAdaptSQL = ""
            For nEMP = 0 To UBound(m_vEmpresa)
                Sql = Sql & LngAdaptSQL & m_vEmpresa(nEMP).Codigo
                LngAdaptSQL = ","
            Next nEMP
            CR_GetStrRestricao = Sql
            Exit Function
        End If

        ' 1- Retorna Filrestdo globalmente
        If pTipo = crEnumTipoRestricao.cr1RestricaoFilial Then
            Sql = ""
            For nEMP = 0 To UBound(m_vEmpresa)
                If m_vEmpresa(nEMP).Codigo = pEmp Then
                    LngAdaptSQL = ""
                    LinkFIL = m_vEmpresa(nEMP).LinkFil
                    While LinkFIL <> -1
                        Sql = Sql & LngAdaptSQL & m_vFilial(LinkFIL).numero
                        LngAdaptSQL = ","
                        LinkFIL = m_vFilial(LinkFIL).Rlink
                    End While
                    Exit For
                End If
            Next nEMP
            CR_GetStrRestricao = Sql
        Else
            ' Retorna a restrição a empresa e filial e suas lotação permitida para o Usuário
            If pTipo = crEnumTipoRestricao.cr2RestricaoLotacao Then
                Sql = ""
                For nFIL = 0 To UBound(m_vFilial)
                    If m_vFilial(nFIL).CodEmp = pEmp And m_vFilial(nFIL).numero = pFil Then
                        LngAdaptSQL = ""
                        LinkLOT = m_vFilial(nFIL).LinkLot
                        While LinkLOT <> -1
                            Sql = Sql & LngAdaptSQL & m_vLotacao(LinkLOT).Codigo
                            LngAdaptSQL = ","
                            LinkLOT = m_vLotacao(LinkLOT).Rlink
                        End While
                        Exit For
                    End If
                Next nFIL
                CR_GetStrRestricao = Sql
            Else
                CR_GetStrRestricao = ""
            End If
        End If

Fim:
        Exit Function
Trata_Erro:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: GetStrRestrição")
        Resume Fim
    End Function

    Private Sub Class_Initialize_VB6()
    End Sub

    ''' <summary>
    ''' Construction only runs the empty initialization routine; the restriction data is loaded
    ''' later by CR_Inicializa.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_VB6()
    End Sub

End Class
