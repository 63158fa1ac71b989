' Loads, looks up, saves and deletes rows of SAU_LOTACAO_CARGO identified by company code, branch
' number, lotação code and cargo code, exchanging each column with a property through ADO SQL
' strings. MontaSet runs a joined query into a recordset the class keeps open, sMoveDados copies
' the current row into the fields, and LeProximo advances through the rest. BuscaChave records
' whether the current key exists, and Salva combines that record with its pModo argument to choose
' INSERT or UPDATE, while Exclui deletes by the same four-part key. Outcomes are reported through
' Retorno rather than exceptions. MontaSet, ProximoRegistro and both key searches refuse to run
' while TipoBanco is still -1.
Imports VBLibrary

Friend Class o76SauLotacCargo
    Implements IDisposable

    ''' <summary>
    ''' Set only by BuscaChave, and it is the sole input Salva uses to decide whether the key is
    ''' already stored.
    ''' </summary>
    Dim mvarChaveExiste As Boolean

    ''' <summary>
    ''' Becomes True after a successful BuscaChave and is never cleared afterwards, so Salva keeps
    ''' trusting the earlier lookup even if the key properties change later; call BuscaChave again
    ''' after changing the key.
    ''' </summary>
    Dim mvarBuscaChave As Boolean
    Dim mvarCn As ADODB.Connection
    ''' <summary>
    ''' Open recordset from the latest MontaSet, held across calls so LeProximo can keep walking it;
    ''' it is closed by the next MontaSet or by Dispose.
    ''' </summary>
    Dim mvarDset As ADODB.Recordset
    ''' <summary>
    ''' Status read through Retorno: 0 after a successful load, save or delete; 1 when no row or no
    ''' more rows; 2 on a missing prerequisite or a trapped error; 15 or 45 from the insert/update
    ''' checks in Salva.
    ''' </summary>
    Dim mvarRetorno As Short
    ''' <summary>
    ''' When True, MontaSet returns every row for the company in key order; when False, it returns
    ''' only the row matching the current key.
    ''' </summary>
    Dim mvarTotalSet As Boolean
    Dim mvarOrdemSet As Short
    ''' <summary>
    ''' -1 marks "not informed"; the shown code only compares it against -1, so any other value
    ''' passes the checks.
    ''' </summary>
    Dim mvarTipoBanco As Short = -1
    Dim mslcCodEmpresa As String = ""
    Dim mslcNroFilial As Short
    Dim mslcCodLotacao As String = ""
    Dim mslcCodCargo As String = ""
    Dim mslcCodFuncao As Short
    Dim mslcDenominacaoFuncao As String = ""
    Dim mslcDescricaoAtividade As String = ""
    Dim mslcDescricaoLocal As String = ""
    Dim mslcNivelHierarquico As Short
    Dim mslcCodPessoaResp As Integer
    Dim mslcObservacao As String = ""

    ''' <summary>
    ''' Filled only by sMoveDados from the joined LOTACAO and cargo columns, hence exposed through
    ''' read-only properties.
    ''' </summary>
    Dim mlotLDenominacao As String = ""
    Dim mcrgCDenominacao As String = ""
    Dim mslcDescricaoAtividade1 As String = ""
    Dim mslcDescricaoAtividade2 As String = ""
    Dim mslcDescricaoAtividade3 As String = ""

    Public Property DescricaoAtividade1() As String
        Get
            DescricaoAtividade1 = mslcDescricaoAtividade1
        End Get
        Set(ByVal Value As String)
            mslcDescricaoAtividade1 = Value
        End Set
    End Property
    Public Property DescricaoAtividade2() As String
        Get
            DescricaoAtividade2 = mslcDescricaoAtividade2
        End Get
        Set(ByVal Value As String)
            mslcDescricaoAtividade2 = Value
        End Set
    End Property
    Public Property DescricaoAtividade3() As String
        Get
            DescricaoAtividade3 = mslcDescricaoAtividade3
        End Get
        Set(ByVal Value As String)
            mslcDescricaoAtividade3 = Value
        End Set
    End Property
    
    Public Property CodEmpresa() As String
        Get
            CodEmpresa = mslcCodEmpresa
        End Get
        Set(ByVal Value As String)
            mslcCodEmpresa = Value
        End Set
    End Property
    Public Property NroFilial() As Short
        Get
            NroFilial = mslcNroFilial
        End Get
        Set(ByVal Value As Short)
            mslcNroFilial = Value
        End Set
    End Property
    Public Property CodLotacao() As String
        Get
            CodLotacao = mslcCodLotacao
        End Get
        Set(ByVal Value As String)
            mslcCodLotacao = Value
        End Set
    End Property
    Public Property CodCargo() As String
        Get
            CodCargo = mslcCodCargo
        End Get
        Set(ByVal Value As String)
            mslcCodCargo = Value
        End Set
    End Property
    Public Property CodFuncao() As Short
        Get
            CodFuncao = mslcCodFuncao
        End Get
        Set(ByVal Value As Short)
            mslcCodFuncao = Value
        End Set
    End Property
    Public Property DenominacaoFuncao() As String
        Get
            DenominacaoFuncao = mslcDenominacaoFuncao
        End Get
        Set(ByVal Value As String)
            mslcDenominacaoFuncao = Value
        End Set
    End Property
    Public ReadOnly Property LDenominacao() As String
        Get
            LDenominacao = mlotLDenominacao
        End Get
    End Property
    Public ReadOnly Property CDenominacao() As String
        Get
            CDenominacao = mcrgCDenominacao
        End Get
    End Property
    Public Property DescricaoAtividade() As String
        Get
            DescricaoAtividade = mslcDescricaoAtividade
        End Get
        Set(ByVal Value As String)
            mslcDescricaoAtividade = Value
        End Set
    End Property
    Public Property DescricaoLocal() As String
        Get
            DescricaoLocal = mslcDescricaoLocal
        End Get
        Set(ByVal Value As String)
            mslcDescricaoLocal = Value
        End Set
    End Property
    Public Property NivelHierarquico() As Short
        Get
            NivelHierarquico = mslcNivelHierarquico
        End Get
        Set(ByVal Value As Short)
            mslcNivelHierarquico = Value
        End Set
    End Property
    Public Property CodPessoaResp() As Integer
        Get
            CodPessoaResp = mslcCodPessoaResp
        End Get
        Set(ByVal Value As Integer)
            mslcCodPessoaResp = Value
        End Set
    End Property
    Public Property Observacao() As String
        Get
            Observacao = mslcObservacao
        End Get
        Set(ByVal Value As String)
            mslcObservacao = Value
        End Set
    End Property

    ''' <summary>
    ''' Its getter returns the stored connection, but MontaSet and the other queries here execute
    ''' through CR77LibLogin.HSIS.BDConexao; this connection only has to be non-Nothing for MontaSet
    ''' to proceed.
    ''' </summary>
    Public Property BD() As ADODB.Connection
        Get
            BD = mvarCn
        End Get

        Set(ByVal Value As ADODB.Connection)
            ' Assigning a connection also forces full-set mode, so TotalSet = False must be set
            ' after BD, not before, to get a single-key query.
            mvarCn = Value
            mvarTotalSet = True
        End Set

    End Property

    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property

    ''' <summary>
    ''' Only MontaSet reads this flag; see the note on BD for the order of assignment.
    ''' </summary>
    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            mvarTotalSet = Value
        End Set
    End Property

    Public WriteOnly Property TipoBanco() As Short
        Set(ByVal Value As Short)
            mvarTipoBanco = Value
        End Set
    End Property
    Public WriteOnly Property OrdemSet() As Short
        Set(ByVal Value As Short)
            mvarOrdemSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each apostrophe so the text stays inside a quoted SQL literal, e.g. O'Brien becomes
    ''' O''Brien; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function fSqlTexto(ByVal pTexto As String) As String
        ' Duplica os apóstrofos para uso em literais SQL
        If pTexto Is Nothing Then
            Return ""
        End If
        Return pTexto.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Neither parameter enters the SQL; the company code, full-set flag and key properties decide
    ''' what is selected.
    ''' </summary>
    Public Sub MontaSet(ByVal pEmpLotac As String, ByVal pEmpCargo As String)

        ' Monta o set de registros
        Dim mSQL As String
        mSQL = ""
        ' Both prerequisites are checked before On Error is armed, so they report through a
        ' message box and Retorno = 2 instead of oErr.
        If mvarCn Is Nothing Then
            VB6Methods.MsgBox6("oSauLotacCargo:Banco de Dados não informado!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If
        If mvarTipoBanco = -1 Then
            VB6Methods.MsgBox6("oSauLotacCargo:Tipo do Banco de Dados não informado!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        On Error GoTo MontaSet_Error

        ' Closing the earlier recordset first means repeated calls never leave a previous cursor
        ' open behind the new one.
        If Not mvarDset Is Nothing Then
            mvarDset.Close()
            mvarDset = Nothing
        End If
        ' The EMPRESA_DESCRITOR row for slcCodEmpresa supplies dcrCodEmpLotac and dcrCodEmpCargo,
        ' which choose the company whose lotação and cargo rows are joined; lotações with
        ' lotHabilitado other than 0 are excluded.
        mSQL = "SELECT * FROM SAU_LOTACAO_CARGO, LOTACAO, CES_CARGO, EMPRESA_DESCRITOR"
        mSQL = mSQL & " WHERE "
        mSQL = mSQL & " slcCodEmpresa ='" & fSqlTexto(mslcCodEmpresa) & "'"
        mSQL = mSQL & " AND dcrCodEmpresa = slcCodEmpresa"
        mSQL = mSQL & " AND slcCodLotacao = lotCodLotacao AND lotHabilitado=0"
        mSQL = mSQL & " AND lotCodEmpresa = dcrCodEmpLotac"
        mSQL = mSQL & " AND slcCodCargo = CodCargo"
        mSQL = mSQL & " AND CodEmpresa = dcrCodEmpCargo"

        ' Key filters and ORDER BY are exclusive: a single-key query is unordered, a full-set
        ' query is sorted by branch, lotação and cargo for LeProximo.
        If Not mvarTotalSet Then
            mSQL = mSQL & " AND slcNroFilial = " & CStr(mslcNroFilial)
            mSQL = mSQL & " AND slcCodLotacao ='" & fSqlTexto(mslcCodLotacao) & "'"
            mSQL = mSQL & " AND slcCodCargo = '" & fSqlTexto(mslcCodCargo) & "'"
        Else
            mSQL = mSQL & " ORDER BY slcNroFilial, slcCodLotacao, slcCodCargo ASC"
        End If

        mvarDset = CR77LibLogin.HSIS.BDConexao.Execute(mSQL, , 0)

        ' Retorno is not cleared beforehand, so on success its value comes from sMoveDados.
        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' Copies the first row into the properties; LeProximo then moves through the remaining
        ' rows.
        sMoveDados()

        Exit Sub

        ' Trata o erro
MontaSet_Error:
        ' Retorno = 2 here; mvarDset may already be assigned, so a later LeProximo may still see
        ' it.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2

    End Sub
    ''' <summary>
    ''' Returns the next free slcCodFuncao for the company, independent of branch, lotação or cargo.
    ''' </summary>
    Public Function ProximoRegistro() As Integer

        ' Retorna o próximo registro da tabela
        Dim rs As ADODB.Recordset
        Dim mSQL As String
        mSQL = ""
        ' Leaving here without assigning the result makes the function return 0, the Integer
        ' default, which differs from the -1 error value.
        If mvarTipoBanco = -1 Then
            VB6Methods.MsgBox6("oSauMedico:Tipo do Banco de Dados não informado!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Método: ProximoRegistro")
            Exit Function
        End If

        On Error GoTo ProximoRegistro_Error

        mSQL = "SELECT Max(slcCodFuncao) as M "
        mSQL = mSQL & " FROM SAU_LOTACAO_CARGO"
        mSQL = mSQL & " WHERE "
        mSQL = mSQL & " slcCodEmpresa = '" & fSqlTexto(mslcCodEmpresa) & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL, , 0)
        ' No rows or a NULL maximum (no function codes yet for the company) both start numbering
        ' at 1.
        If rs.EOF Then
            ProximoRegistro = 1
        Else
            If IsDBNull(rs.Fields("M").Value) Then
                ProximoRegistro = 1
            Else
                ' E.g. the highest stored slcCodFuncao is 7, so 8 is returned.
                ProximoRegistro = rs.Fields("M").Value + 1
            End If
        End If

ProximoRegistro_Fechar:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

        ' Trata o erro
ProximoRegistro_Error:
        ' Any query failure yields -1, and Resume still reaches the cleanup block to close the
        ' recordset.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ProximoRegistro")
        ProximoRegistro = -1

        Resume ProximoRegistro_Fechar

    End Function
    ''' <summary>
    ''' Tells whether any row of the company already uses the current CodFuncao, across every
    ''' branch, lotação and cargo; unlike BuscaChave it leaves the flags read by Salva unchanged.
    ''' </summary>
    Public Function BuscaChaveFuncao() As Boolean

        ' Atribui a variável Busca se achou a chave primária
        Dim rs As ADODB.Recordset
        Dim mSQL As String
        mSQL = ""
        ' Returns False when TipoBanco is unset, the same as "not found", so callers cannot tell
        ' the two apart from the result.
        If mvarTipoBanco = -1 Then
            VB6Methods.MsgBox6("oSauLotacCargo:Tipo do Banco de Dados não informado!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Método: BuscaChave")
            Exit Function
        End If

        On Error GoTo BuscaChave_Error

        mSQL = "SELECT * FROM SAU_LOTACAO_CARGO"
        mSQL = mSQL & " WHERE "
        mSQL = mSQL & " slcCodEmpresa ='" & fSqlTexto(mslcCodEmpresa) & "'"
        mSQL = mSQL & " AND slcCodFuncao =" & CStr(mslcCodFuncao)
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL, , 0)
        If rs.EOF Then
            BuscaChaveFuncao = False
        Else
            BuscaChaveFuncao = True
        End If

BuscaChaveFuncao_Fechar:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

        ' Trata o erro
BuscaChave_Error:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaChave")
        BuscaChaveFuncao = False

        Resume BuscaChaveFuncao_Fechar

    End Function

    ''' <summary>
    ''' Must run after the four key properties are set and before Salva, because Salva depends on
    ''' the flags it leaves.
    ''' </summary>
    Public Function BuscaChave() As Boolean

        ' Atribui a variável Busca se achou a chave primária
        Dim rs As ADODB.Recordset
        Dim mSQL As String
        mSQL = ""
        If mvarTipoBanco = -1 Then
            VB6Methods.MsgBox6("oSauLotacCargo:Tipo do Banco de Dados não informado!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Método: BuscaChave")
            Exit Function
        End If

        On Error GoTo BuscaChave_Error

        mSQL = "SELECT * FROM SAU_LOTACAO_CARGO"
        mSQL = mSQL & " WHERE "
        mSQL = mSQL & " slcCodEmpresa ='" & fSqlTexto(mslcCodEmpresa) & "'"
        mSQL = mSQL & " AND slcNroFilial = " & CStr(mslcNroFilial)
        mSQL = mSQL & " AND slcCodLotacao ='" & fSqlTexto(mslcCodLotacao) & "'"
        mSQL = mSQL & " AND slcCodCargo ='" & fSqlTexto(mslcCodCargo) & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL, , 0)
        If rs.EOF Then
            ' The existence result is stored as well as returned so Salva can act on it without
            ' another query.
            mvarChaveExiste = False
            BuscaChave = False
        Else
            mvarChaveExiste = True
            BuscaChave = True
        End If

        ' Set only on a completed query; the error path below clears it so Salva refuses to
        ' proceed.
        mvarBuscaChave = True

BuscaChave_Fechar:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        Exit Function

        ' Trata o erro
BuscaChave_Error:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaChave")
        ' mvarChaveExiste keeps its value from any earlier lookup, but Salva is blocked anyway
        ' because this flag is False.
        mvarBuscaChave = False
        BuscaChave = False

        Resume BuscaChave_Fechar

    End Function
    ''' <summary>
    ''' pModo 1 asks for an insert; any other value asks for an update of an existing key.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)

        ' Salva a classe no banco de dados
        Dim mSQL As String
        mSQL = ""
        ' Without a prior BuscaChave there is no existence result, so nothing is written and
        ' Retorno = 2.
        If Not mvarBuscaChave Then
            VB6Methods.MsgBox6("oSauLotacCargo:Método BuscaChave não executado!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Método: Salva")
            mvarRetorno = 2
            Exit Sub
        End If

        On Error GoTo Salva_Error

        Dim lngAutomatico As Short
        ' Four cases: key absent with pModo 1 inserts; key absent with another mode gives 45; key
        ' present with pModo 1 gives 15; key present with another mode updates.
        If Not mvarChaveExiste Then
            If pModo = 1 Then
                lngAutomatico = 1
            Else
                mvarRetorno = 45
                Exit Sub
            End If
        Else
            If pModo = 1 Then
                mvarRetorno = 15
                Exit Sub
            Else
                lngAutomatico = 0
            End If
        End If
        ' The insert writes the key, the function code and the text columns; DescricaoLocal,
        ' NivelHierarquico and CodPessoaResp are not among them.
        If lngAutomatico = 1 Then
            ' Insert
            mSQL = "INSERT INTO SAU_LOTACAO_CARGO("
            mSQL = mSQL & "slcCodEmpresa,"
            mSQL = mSQL & "slcNroFilial,"
            mSQL = mSQL & "slcCodLotacao,"
            mSQL = mSQL & "slcCodCargo,"
            mSQL = mSQL & "slcCodFuncao,"
            mSQL = mSQL & "slcDenominacaoFuncao,"
            mSQL = mSQL & "slcDescricaoAtividade,"
            mSQL = mSQL & "slcObservacao,"
            mSQL = mSQL & "slcDescricaoAtividade1,"
            mSQL = mSQL & "slcDescricaoAtividade2,"
            mSQL = mSQL & "slcDescricaoAtividade3)"
            mSQL = mSQL & " VALUES ("
            ' Here only the company code passes through fSqlTexto, while lotação and cargo go
            ' through oLib.CR_fCheckTexto; the UPDATE WHERE clause below uses fSqlTexto for all
            ' three text key parts.
            mSQL = mSQL & "'" & fSqlTexto(mslcCodEmpresa) & "',"
            mSQL = mSQL & "" & CStr(mslcNroFilial) & ","
            mSQL = mSQL & "'" & oLib.CR_fCheckTexto(mslcCodLotacao) & "',"
            mSQL = mSQL & "'" & oLib.CR_fCheckTexto(mslcCodCargo) & "',"
            mSQL = mSQL & "" & CStr(mslcCodFuncao) & ","
            mSQL = mSQL & "'" & oLib.CR_fCheckTexto(mslcDenominacaoFuncao) & "',"
            mSQL = mSQL & "'" & oLib.CR_fCheckTexto(mslcDescricaoAtividade) & "',"
            mSQL = mSQL & "'" & oLib.CR_fCheckTexto(mslcObservacao) & "',"
            mSQL = mSQL & "'" & oLib.CR_fCheckTexto(mslcDescricaoAtividade1) & "',"
            mSQL = mSQL & "'" & oLib.CR_fCheckTexto(mslcDescricaoAtividade2) & "',"
            mSQL = mSQL & "'" & oLib.CR_fCheckTexto(mslcDescricaoAtividade3) & "')"

        Else
            ' Update
            mSQL = "UPDATE SAU_LOTACAO_CARGO SET "
            mSQL = mSQL & "slcCodFuncao = " & CStr(mslcCodFuncao) & ","
            mSQL = mSQL & "slcDenominacaoFuncao ='" & oLib.CR_fCheckTexto(mslcDenominacaoFuncao) & "',"
            mSQL = mSQL & "slcDescricaoAtividade ='" & oLib.CR_fCheckTexto(mslcDescricaoAtividade) & "',"
            mSQL = mSQL & "slcObservacao ='" & oLib.CR_fCheckTexto(mslcObservacao) & "',"
            mSQL = mSQL & "slcDescricaoAtividade1 ='" & oLib.CR_fCheckTexto(mslcDescricaoAtividade1) & "',"
            mSQL = mSQL & "slcDescricaoAtividade2 ='" & oLib.CR_fCheckTexto(mslcDescricaoAtividade2) & "',"
            mSQL = mSQL & "slcDescricaoAtividade3 ='" & oLib.CR_fCheckTexto(mslcDescricaoAtividade3) & "'"
            ' Matches on all four key parts, the same key BuscaChave tested.
            mSQL = mSQL & " WHERE "
            mSQL = mSQL & " slcCodEmpresa ='" & fSqlTexto(mslcCodEmpresa) & "'"
            mSQL = mSQL & " AND slcNroFilial = " & CStr(mslcNroFilial)
            mSQL = mSQL & " AND slcCodLotacao ='" & fSqlTexto(mslcCodLotacao) & "'"
            mSQL = mSQL & " AND slcCodCargo ='" & fSqlTexto(mslcCodCargo) & "'"
        End If

        CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
        ' Reached only when Execute raised no error; the number of affected rows is not checked.
        mvarRetorno = 0

Salva_Sair:
        Exit Sub

        ' Trata o erro
Salva_Error:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        mvarRetorno = 2

        Resume Salva_Sair

    End Sub
    ''' <summary>
    ''' Every column falls back to "" or 0 when NULL, so properties never hold DBNull after a load.
    ''' </summary>
    Private Sub sMoveDados()

        ' Preenche as propriedades da classe com os dados do set de registro
        On Error GoTo MoveDados_Error

        ' Nothing or EOF leaves every property at its previous value and only sets Retorno = 1.
        If mvarDset Is Nothing Then
            mvarRetorno = 1
        ElseIf mvarDset.EOF Then
            mvarRetorno = 1
        Else
            If IsDBNull(mvarDset.Fields("slcCodEmpresa").Value) Then
                mslcCodEmpresa = ""
            Else
                mslcCodEmpresa = mvarDset.Fields("slcCodEmpresa").Value
            End If
            If IsDBNull(mvarDset.Fields("slcNroFilial").Value) Then
                mslcNroFilial = 0
            Else
                ' The field value is converted to Short; a number outside -32768 to 32767 raises
                ' an error that ends here with Retorno = 2, and fields already copied keep their
                ' new values.
                mslcNroFilial = mvarDset.Fields("slcNroFilial").Value
            End If
            If IsDBNull(mvarDset.Fields("slcCodLotacao").Value) Then
                mslcCodLotacao = ""
            Else
                mslcCodLotacao = mvarDset.Fields("slcCodLotacao").Value
            End If
            If IsDBNull(mvarDset.Fields("slcCodCargo").Value) Then
                mslcCodCargo = ""
            Else
                mslcCodCargo = mvarDset.Fields("slcCodCargo").Value
            End If
            If IsDBNull(mvarDset.Fields("slcCodFuncao").Value) Then
                mslcCodFuncao = 0
            Else
                mslcCodFuncao = mvarDset.Fields("slcCodFuncao").Value
            End If
            If IsDBNull(mvarDset.Fields("slcDenominacaoFuncao").Value) Then
                mslcDenominacaoFuncao = ""
            Else
                mslcDenominacaoFuncao = mvarDset.Fields("slcDenominacaoFuncao").Value
            End If
            If IsDBNull(mvarDset.Fields("slcDescricaoAtividade").Value) Then
                mslcDescricaoAtividade = ""
            Else
                mslcDescricaoAtividade = mvarDset.Fields("slcDescricaoAtividade").Value
            End If
            If IsDBNull(mvarDset.Fields("slcObservacao").Value) Then
                mslcObservacao = ""
            Else
                mslcObservacao = mvarDset.Fields("slcObservacao").Value
            End If
            If IsDBNull(mvarDset.Fields("lotDenominacao").Value) Then
                mlotLDenominacao = ""
            Else
                mlotLDenominacao = mvarDset.Fields("lotDenominacao").Value
            End If
            ' The unprefixed Denominacao column from the join becomes CDenominacao, while
            ' lotDenominacao becomes LDenominacao.
            If IsDBNull(mvarDset.Fields("Denominacao").Value) Then
                mcrgCDenominacao = ""
            Else
                mcrgCDenominacao = mvarDset.Fields("Denominacao").Value
            End If
            If IsDBNull(mvarDset.Fields("slcDescricaoAtividade1").Value) Then
                mslcDescricaoAtividade1 = ""
            Else
                mslcDescricaoAtividade1 = mvarDset.Fields("slcDescricaoAtividade1").Value
            End If
            If IsDBNull(mvarDset.Fields("slcDescricaoAtividade2").Value) Then
                mslcDescricaoAtividade2 = ""
            Else
                mslcDescricaoAtividade2 = mvarDset.Fields("slcDescricaoAtividade2").Value
            End If
            If IsDBNull(mvarDset.Fields("slcDescricaoAtividade3").Value) Then
                mslcDescricaoAtividade3 = ""
            Else
                mslcDescricaoAtividade3 = mvarDset.Fields("slcDescricaoAtividade3").Value
            End If

            ' Zero is set only after every column copied, which MontaSet and LeProximo rely on to
            ' report success.
            mvarRetorno = 0
        End If

        Exit Sub

        ' Trata o erro
MoveDados_Error:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        mvarRetorno = 2

    End Sub
    ''' <summary>
    ''' Fills the given combo with the distinct branch numbers of SAU_LOTACAO_LOCAL for a company;
    ''' existing items are not cleared first, so repeated calls append again.
    ''' </summary>
    Public Sub sCarregaFiliais(ByVal pCodEmpresa As String, ByRef pCbFil As VB6ComboBox)

        ' Monta o set do combo de Filiais
        Dim rs As ADODB.Recordset
        Dim mSQL As String
        mSQL = ""

        ' Failures are neither reported through oErr nor through Retorno; this method leaves
        ' Retorno unchanged.
        On Error Resume Next

        mSQL = "SELECT DISTINCT sllNroFilial"
        mSQL = mSQL & " FROM SAU_LOTACAO_LOCAL"
        mSQL = mSQL & " WHERE sllCodEmpresa = '" & fSqlTexto(pCodEmpresa) & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(mSQL, , 0)

        ' An empty result shows message 603 and leaves the combo as it was.
        If rs.EOF Then
            oErr.CR_Msg(603, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Filiais")
            GoTo sCarregaFiliais_Fechar
        End If

        Do While Not rs.EOF

            ' Branch 0 is listed as "TODAS"; other numbers go through oLib.CR_fAjustaDireita with
            ' width 4 and fill character "0".
            If rs.Fields("sllNroFilial").Value = 0 Then
                pCbFil.AddItem("TODAS", -1)
            Else
                pCbFil.AddItem(oLib.CR_fAjustaDireita(rs.Fields("sllNroFilial").Value, 4, "0"), -1)
            End If
            rs.MoveNext()
        Loop

sCarregaFiliais_Fechar:

        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Deletes by the four key properties without needing BuscaChave first.
    ''' </summary>
    Public Sub Exclui()

        ' Apaga o registro do banco de dados
        Dim mSQL As String
        mSQL = ""

        On Error GoTo Exclui_Error

        mSQL = "DELETE FROM SAU_LOTACAO_CARGO"
        mSQL = mSQL & " WHERE "
        mSQL = mSQL & " slcCodEmpresa ='" & fSqlTexto(mslcCodEmpresa) & "'"
        mSQL = mSQL & " AND slcNroFilial = " & CStr(mslcNroFilial)
        mSQL = mSQL & " AND slcCodLotacao ='" & fSqlTexto(mslcCodLotacao) & "'"
        mSQL = mSQL & " AND slcCodCargo = '" & fSqlTexto(mslcCodCargo) & "'"
        CR77LibLogin.HSIS.BDConexao.Execute(mSQL)
        ' Set even when no row matched the key, since the affected row count is not checked.
        mvarRetorno = 0

        Exit Sub

        ' Trata o erro
Exclui_Error:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        mvarRetorno = 2

    End Sub
    ''' <summary>
    ''' Meant for the full-set mode of MontaSet: a loop keeps calling it while Retorno stays 0.
    ''' </summary>
    Public Sub LeProximo()

        ' Pula para o próximo registro do set de registros
        On Error Resume Next

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        mvarDset.MoveNext()

        ' Reaching the end sets Retorno = 1 and leaves the properties holding the last row.
        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' With On Error Resume Next here, errors inside sMoveDados are still handled by its own
        ' handler, which sets Retorno = 2.
        sMoveDados()

    End Sub

    ''' <summary>
    ''' Resets the connection, recordset and lookup flags; mvarTotalSet keeps its default False
    ''' until BD is assigned.
    ''' </summary>
    Private Sub Class_Initialize_VB6()
        mvarCn = Nothing
        mvarDset = Nothing
        mvarTipoBanco = -1
        mvarChaveExiste = False
        mvarBuscaChave = False
    End Sub
    ''' <summary>
    ''' Closing the cursor releases the recordset kept open for LeProximo; close errors are ignored.
    ''' </summary>
    Private Sub Class_Terminate_VB6()
        ' Elimina o recordset da memória
        On Error Resume Next
        If Not mvarDset Is Nothing Then
            mvarDset.Close()
        End If
        mvarDset = Nothing
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_VB6()
    End Sub

    ''' <summary>
    ''' Passes False, but the overload below ignores the flag and always runs the terminate routine.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(False)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Closes the recordset whatever value disposing has.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub

End Class
