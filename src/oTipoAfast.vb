' Maps one row of TIPO_AFASTAMENTO to private fields exposed as properties, and reads, inserts,
' updates and deletes rows by the tafTipoAfastamento key, building each SQL statement as text.
' MontaSet opens a recordset, either for one key or for the whole table ordered by key, and copies
' the current row into the fields through sMoveDados. LeProximo then advances that recordset row
' by row. Salva and Exclui write back the field values currently held. Each public operation
' reports its outcome in Retorno instead of raising, so callers must check Retorno after every
' call; Dispose closes any recordset still open.
Option Strict Off
Option Explicit On

Imports VBLibrary.VB6Methods

Friend Class oTipoAfast
    Implements System.IDisposable
    '-> Variáveis de Trabalho.
    Private mvarCn As ADODB.Connection
    ''' <summary>
    ''' Recordset opened by MontaSet and kept open so LeProximo can walk it. It is closed by the
    ''' next MontaSet or by Dispose.
    ''' </summary>
    Private mvarDset As ADODB.Recordset
    ''' <summary>
    ''' Outcome of the last operation: 0 success, 1 no row or end of data, 2 error. Salva also uses
    ''' 15 and 45.
    ''' </summary>
    Private mvarRetorno As Short
    ''' <summary>
    ''' True makes MontaSet read the whole table; False reads only the row whose key is in
    ''' mtafTipoAfastamento. The BD setter also sets it to True.
    ''' </summary>
    Private mvarTotalSet As Boolean
    Private mvarTipoBanco As Short

    '-> Campos da Tabela
    Private mtafTipoAfastamento As String
    Private mtafDenominacao As String
    Private mtafReserva As String
    ''' <summary>
    ''' The Short fields are written into SQL as bare numbers, without quotes, so they need no
    ''' escaping.
    ''' </summary>
    Private mtafAfetaFerias As Short
    Private mtafAfetaRais As Short
    Private mtafCodFGTS As String
    Private mtafCodRAIS As String
    Private mtafCodCAGED As String
    Private mtafRetCodFGTS As String
    Private mtafRetCodRAIS As String
    Private mtafRetCodCAGED As String
    Private mtafESIntegraESocial As Short
    Private mtafESCodESocial As String
    Private mtafESContemplaCAT As Short
    Private mtafIndEstabilidade As Short

    '-> Retorna os valores passados para a classe.
    Public Property AfetaRais() As Short
        Get
            AfetaRais = mtafAfetaRais
        End Get
        Set(ByVal Value As Short)
            mtafAfetaRais = Value
        End Set
    End Property
    Public Property TipoAfastamento() As String
        Get
            TipoAfastamento = mtafTipoAfastamento
        End Get
        Set(ByVal Value As String)
            mtafTipoAfastamento = Value
        End Set
    End Property
    Public Property Denominacao() As String
        Get
            Denominacao = mtafDenominacao
        End Get
        Set(ByVal Value As String)
            mtafDenominacao = Value
        End Set
    End Property
    Public Property CodFGTS() As String
        Get
            CodFGTS = mtafCodFGTS
        End Get
        Set(ByVal Value As String)
            mtafCodFGTS = Value
        End Set
    End Property
    Public Property RetCodFGTS() As String
        Get
            RetCodFGTS = mtafRetCodFGTS
        End Get
        Set(ByVal Value As String)
            mtafRetCodFGTS = Value
        End Set
    End Property
    Public Property CodRAIS() As String
        Get
            CodRAIS = mtafCodRAIS
        End Get
        Set(ByVal Value As String)
            mtafCodRAIS = Value
        End Set
    End Property
    Public Property RetCodRAIS() As String
        Get
            RetCodRAIS = mtafRetCodRAIS
        End Get
        Set(ByVal Value As String)
            mtafRetCodRAIS = Value
        End Set
    End Property
    Public Property CodCAGED() As String
        Get
            CodCAGED = mtafCodCAGED
        End Get
        Set(ByVal Value As String)
            mtafCodCAGED = Value
        End Set
    End Property
    Public Property ESCodESocial() As String
        Get
            ESCodESocial = mtafESCodESocial
        End Get
        Set(ByVal Value As String)
            mtafESCodESocial = Value
        End Set
    End Property
    Public Property RetCodCAGED() As String
        Get
            RetCodCAGED = mtafRetCodCAGED
        End Get
        Set(ByVal Value As String)
            mtafRetCodCAGED = Value
        End Set
    End Property
    Public Property Reserva() As String
        Get
            Reserva = mtafReserva
        End Get
        Set(ByVal Value As String)
            mtafReserva = Value
        End Set
    End Property
    Public Property AfetaFerias() As Short
        Get
            AfetaFerias = mtafAfetaFerias
        End Get
        Set(ByVal Value As Short)
            mtafAfetaFerias = Value
        End Set
    End Property
    Public Property ESIntegraESocial() As Short
        Get
            ESIntegraESocial = mtafESIntegraESocial
        End Get
        Set(ByVal Value As Short)
            mtafESIntegraESocial = Value
        End Set
    End Property
    Public Property ESContemplaCAT() As Short
        Get
            ESContemplaCAT = mtafESContemplaCAT
        End Get
        Set(ByVal Value As Short)
            mtafESContemplaCAT = Value
        End Set
    End Property
    Public Property IndEstabilidade() As Short
        Get
            IndEstabilidade = mtafIndEstabilidade
        End Get
        Set(ByVal Value As Short)
            mtafIndEstabilidade = Value
        End Set
    End Property

    '-> Propriedades de conexão da tabela
    Public Property BD() As ADODB.Connection
        Get
            BD = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            ' Assigning BD turns on whole-table mode as a side effect. To look up a single key,
            ' set TotalSet = False after BD, not before.
            mvarCn = Value
            mvarTotalSet = True
        End Set
    End Property

    '-> Código de retorno		G - Comando GET
    '-> 0 - OK.					S - Comando SET
    '-> 1 - Fim de arquivo.
    '-> 2 - Erro de Banco de Dados.
    '-> 3 - BD não definido.
    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property

    '-> Define se o Get monta o Dset com toda a tabela
    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            mvarTotalSet = Value
        End Set
    End Property

    '-> Tipo de Banco de Dados
    Public WriteOnly Property TipoBanco() As Short
        Set(ByVal Value As Short)
            mvarTipoBanco = Value
        End Set
    End Property

    '*-> Duplica os apóstrofos de um texto usado no SQL
    Private Function fSqlTexto(ByVal pTexto As String) As String
        ' Doubles each apostrophe so the text stays inside its quoted SQL literal, e.g. D'AGUA
        ' becomes D''AGUA.
        fSqlTexto = Replace(pTexto, "'", "''")
    End Function

    Public Sub MontaSet()
        '*-> Monta DataSet
        Dim sSQL As String
        sSQL = ""

        '-> Verifica se foram definidos os objetos necessarios
        If mvarCn Is Nothing Then
            ' mvarCn is only tested for Nothing here. The query itself runs on
            ' CR77LibLogin.ZENTATRA.BDConexao.
            MsgBox6("oTipoAfast:Banco de Dados não informado!", vbCritical, "Método: MontaSet")
            ' A missing connection is reported as 2, the same code as a database error.
            mvarRetorno = 2
            Exit Sub
        End If

        On Error GoTo TrataErro

        ' Closes the recordset from the previous call before a new one replaces it.
        If Not mvarDset Is Nothing Then
            Call mvarDset.Close()
            mvarDset = Nothing
        End If

        sSQL = "SELECT * FROM TIPO_AFASTAMENTO"

        ' In single-key mode the WHERE clause can match at most the one row that has that key
        ' value.
        If mvarTotalSet = False Then
            sSQL = sSQL & " WHERE tafTipoAfastamento = '" & fSqlTexto(mtafTipoAfastamento) & "'"
        Else
            sSQL = sSQL & " ORDER BY tafTipoAfastamento"
        End If

        ' Executes on the shared connection and returns an open recordset positioned on its first
        ' row, if there is one.
        mvarDset = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        ' On an empty result Retorno becomes 1 and the fields keep the values from any earlier
        ' read, so they must not be trusted when Retorno is 1.
        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' sMoveDados copies the first row and sets Retorno to 0, so MontaSet itself never assigns
        ' success.
        sMoveDados()
        Exit Sub

TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2
    End Sub

    ''' <summary>
    ''' pModo 1 means insert; any other value means update. The key for both is mtafTipoAfastamento.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)

        '*-> Inclui ou Altera um registro
        Dim sSQL As String
        Dim Incluir As Short
        Dim dset As ADODB.Recordset

        sSQL = ""
        On Error GoTo TrataErro

        sSQL = "SELECT * FROM TIPO_AFASTAMENTO"
        sSQL = sSQL & " WHERE "
        sSQL = sSQL & " tafTipoAfastamento ='" & fSqlTexto(mtafTipoAfastamento) & "'"

        ' Reads by key first, so the choice between INSERT and UPDATE rests on whether the row
        ' already exists.
        dset = CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL, , 0)

        '*******************************************************************
        '*-> VERIFICA O MODO DE INCLUSAO
        '*******************************************************************
        If dset.EOF Then
            Select Case pModo
                Case 1
                    Incluir = 1
                Case Else
                    ' Update requested but the row is missing: Retorno 45 and nothing is written.
                    mvarRetorno = 45
                    GoTo Fim
            End Select
        Else
            Select Case pModo
                Case 1
                    ' Insert requested but the key already exists: Retorno 15 and nothing is
                    ' written.
                    mvarRetorno = 15
                    GoTo Fim
                Case Else
                    Incluir = 0
            End Select
        End If

        '*******************************************************************************
        '*-> INCLUI REGISTRO
        '*******************************************************************************
        If Incluir = 1 Then
            ' The column list and the VALUES list below must keep the same order and count, 15
            ' each.
            sSQL = "INSERT INTO TIPO_AFASTAMENTO("
            sSQL = sSQL & " tafTipoAfastamento,"
            sSQL = sSQL & " tafDenominacao,"
            sSQL = sSQL & "tafReserva,"
            sSQL = sSQL & "tafAfetaFerias,"
            sSQL = sSQL & "tafAfetaRais,"
            sSQL = sSQL & "tafCodFGTS,"
            sSQL = sSQL & "tafCodRAIS,"
            sSQL = sSQL & "tafCodCAGED,"
            sSQL = sSQL & "tafRetCodFGTS,"
            sSQL = sSQL & "tafRetCodRAIS,"
            sSQL = sSQL & "tafRetCodCAGED, tafESIntegraESocial,tafESCodESocial, tafESContemplaCAT, tafIndEstabilidade)"
            sSQL = sSQL & " VALUES ("
            sSQL = sSQL & "'" & fSqlTexto(mtafTipoAfastamento) & "',"
            ' Denominacao and Reserva pass through CR_fCheckTexto, while the code fields go
            ' through fSqlTexto.
            sSQL = sSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(mtafDenominacao) & "',"
            sSQL = sSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(mtafReserva) & "',"
            sSQL = sSQL & mtafAfetaFerias & ","
            sSQL = sSQL & mtafAfetaRais & ","
            sSQL = sSQL & "'" & fSqlTexto(mtafCodFGTS) & "',"
            sSQL = sSQL & "'" & fSqlTexto(mtafCodRAIS) & "',"
            sSQL = sSQL & "'" & fSqlTexto(mtafCodCAGED) & "',"
            sSQL = sSQL & "'" & fSqlTexto(mtafRetCodFGTS) & "',"
            sSQL = sSQL & "'" & fSqlTexto(mtafRetCodRAIS) & "',"
            sSQL = sSQL & "'" & fSqlTexto(mtafRetCodCAGED) & "',"
            sSQL = sSQL & mtafESIntegraESocial & ","
            sSQL = sSQL & "'" & fSqlTexto(mtafESCodESocial) & "',"
            sSQL = sSQL & mtafESContemplaCAT & ","
            sSQL = sSQL & mtafIndEstabilidade & ")"
            '*******************************************************************************
            '*-> ALTERA REGISTRO
            '*******************************************************************************
        Else
            ' The SET list leaves out tafTipoAfastamento, because the key only selects the row in
            ' WHERE and cannot be changed through Salva.
            sSQL = "UPDATE TIPO_AFASTAMENTO SET "

            sSQL = sSQL & "tafDenominacao ='" & CR77Lib.oLib.CR_fCheckTexto(mtafDenominacao) & "',"
            sSQL = sSQL & "tafReserva ='" & CR77Lib.oLib.CR_fCheckTexto(mtafReserva) & "',"
            sSQL = sSQL & "tafAfetaFerias =" & mtafAfetaFerias & ","
            sSQL = sSQL & "tafAfetaRais =" & mtafAfetaRais & ","
            sSQL = sSQL & "tafCodFGTS ='" & fSqlTexto(mtafCodFGTS) & "',"
            sSQL = sSQL & "tafCodRAIS ='" & fSqlTexto(mtafCodRAIS) & "',"
            sSQL = sSQL & "tafCodCAGED ='" & fSqlTexto(mtafCodCAGED) & "',"
            sSQL = sSQL & "tafRetCodFGTS ='" & fSqlTexto(mtafRetCodFGTS) & "',"
            sSQL = sSQL & "tafRetCodRAIS ='" & fSqlTexto(mtafRetCodRAIS) & "',"
            sSQL = sSQL & "tafRetCodCAGED ='" & fSqlTexto(mtafRetCodCAGED) & "',"
            sSQL = sSQL & "tafESIntegraESocial =" & mtafESIntegraESocial & ","
            sSQL = sSQL & "tafESCodESocial ='" & fSqlTexto(mtafESCodESocial) & "',"
            sSQL = sSQL & "tafESContemplaCAT =" & mtafESContemplaCAT & ","
            sSQL = sSQL & "tafIndEstabilidade =" & mtafIndEstabilidade

            sSQL = sSQL & " WHERE "
            sSQL = sSQL & " tafTipoAfastamento ='" & fSqlTexto(mtafTipoAfastamento) & "'"
        End If

        ' Success is set only after the write returns. Any error jumps to TrataErro, which sets
        ' Retorno to 2.
        Call CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL)
        mvarRetorno = 0

Fim:
        ' dset is still Nothing if the first Execute failed, hence the check before Close.
        If Not dset Is Nothing Then Call dset.Close()
        dset = Nothing
        Exit Sub

TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        mvarRetorno = 2
        ' Resuming at Fim makes the error path also close the lookup recordset.
        Resume Fim
    End Sub

    '*-> Move os dados do Dset para as variaveis da classe
    Private Sub sMoveDados()
        On Error GoTo TrataErro

        ' Called from MontaSet and LeProximo. With no recordset, or with one at end of data, it
        ' reports 1 and leaves the fields untouched.
        If (mvarDset Is Nothing) Then
            mvarRetorno = 1
            Exit Sub
        End If
        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        Else
            ' A database Null becomes an empty string, so string fields are never left as Nothing
            ' after a read.
            If IsDBNull(mvarDset.Fields("tafTipoAfastamento").Value) Then mtafTipoAfastamento = "" Else mtafTipoAfastamento = CStr(mvarDset.Fields("tafTipoAfastamento").Value)
            If IsDBNull(mvarDset.Fields("tafDenominacao").Value) Then mtafDenominacao = "" Else mtafDenominacao = CStr(mvarDset.Fields("tafDenominacao").Value)
            If IsDBNull(mvarDset.Fields("tafReserva").Value) Then mtafReserva = "" Else mtafReserva = CStr(mvarDset.Fields("tafReserva").Value)

            ' Prefixes the text "0" and relies on implicit conversion under Option Strict Off,
            ' e.g. a value of 1 gives "01", which converts to 1.
            mtafAfetaFerias = 0 & mvarDset.Fields("tafAfetaFerias").Value
            mtafAfetaRais = 0 & mvarDset.Fields("tafAfetaRais").Value

            If IsDBNull(mvarDset.Fields("tafCodFGTS").Value) Then mtafCodFGTS = "" Else mtafCodFGTS = CStr(mvarDset.Fields("tafCodFGTS").Value)

            If IsDBNull(mvarDset.Fields("tafCodRAIS").Value) Then mtafCodRAIS = "" Else mtafCodRAIS = CStr(mvarDset.Fields("tafCodRAIS").Value)

            If IsDBNull(mvarDset.Fields("tafCodCAGED").Value) Then mtafCodCAGED = "" Else mtafCodCAGED = CStr(mvarDset.Fields("tafCodCAGED").Value)

            If IsDBNull(mvarDset.Fields("tafRetCodFGTS").Value) Then mtafRetCodFGTS = "" Else mtafRetCodFGTS = CStr(mvarDset.Fields("tafRetCodFGTS").Value)

            If IsDBNull(mvarDset.Fields("tafRetCodRAIS").Value) Then mtafRetCodRAIS = "" Else mtafRetCodRAIS = CStr(mvarDset.Fields("tafRetCodRAIS").Value)

            If IsDBNull(mvarDset.Fields("tafRetCodCAGED").Value) Then mtafRetCodCAGED = "" Else mtafRetCodCAGED = CStr(mvarDset.Fields("tafRetCodCAGED").Value)

            ' Null becomes 0; otherwise CShort converts the value, and an out-of-range value
            ' raises an error that leads to Retorno 2.
            If IsDBNull(mvarDset.Fields("tafESIntegraESocial").Value) Then mtafESIntegraESocial = 0 Else mtafESIntegraESocial = CShort(mvarDset.Fields("tafESIntegraESocial").Value)

            If IsDBNull(mvarDset.Fields("tafESCodESocial").Value) Then mtafESCodESocial = "" Else mtafESCodESocial = CStr(mvarDset.Fields("tafESCodESocial").Value)

            If IsDBNull(mvarDset.Fields("tafESContemplaCAT").Value) Then mtafESContemplaCAT = 0 Else mtafESContemplaCAT = CShort(mvarDset.Fields("tafESContemplaCAT").Value)

            If IsDBNull(mvarDset.Fields("tafIndEstabilidade").Value) Then mtafIndEstabilidade = 0 Else mtafIndEstabilidade = CShort(mvarDset.Fields("tafIndEstabilidade").Value)

            ' This is the only place a read sets Retorno to 0.
            mvarRetorno = 0
        End If

        Exit Sub
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        mvarRetorno = 2
    End Sub

    Public Sub Exclui()
        Dim sSQL As String
        sSQL = ""

        On Error GoTo TrataErro
        sSQL = "DELETE FROM TIPO_AFASTAMENTO"
        sSQL = sSQL & " WHERE tafTipoAfastamento = '" & fSqlTexto(mtafTipoAfastamento) & "'"

        ' Retorno becomes 0 when the statement runs, whether or not a row matched the key.
        Call CR77LibLogin.ZENTATRA.BDConexao.Execute(sSQL)
        mvarRetorno = 0
        Exit Sub

TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        mvarRetorno = 2
    End Sub

    Public Sub LeProximo()
        '*-> Movimenta o DSet em um registro
        On Error Resume Next

        If mvarDset Is Nothing Then
            mvarRetorno = 1
        Else
            ' Typical loop: MontaSet with TotalSet True, then call LeProximo until Retorno is 1,
            ' reading the properties after each call that returns 0.
            Call mvarDset.MoveNext()
            If mvarDset.EOF Then
                mvarRetorno = 1
            Else
                sMoveDados()
            End If
        End If
    End Sub

    Private Sub Class_Initialize_VB6()
        mvarCn = Nothing
        mvarDset = Nothing
    End Sub

    Private Sub Class_Terminate_VB6()
        On Error Resume Next
        If Not mvarDset Is Nothing Then Call mvarDset.Close()
        mvarDset = Nothing
    End Sub

    Public Sub New()
        MyBase.New()
        ' Strings start as empty text so Salva or Exclui called before any assignment still build
        ' valid '' literals. The Short fields already default to 0.
        mtafTipoAfastamento = ""
        mtafDenominacao = ""
        mtafReserva = ""
        mtafCodFGTS = ""
        mtafCodRAIS = ""
        mtafCodCAGED = ""
        mtafRetCodFGTS = ""
        mtafRetCodRAIS = ""
        mtafRetCodCAGED = ""
        mtafESCodESocial = ""
        Class_Initialize_VB6()
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Both overloads end in Class_Terminate_VB6, which closes the held recordset. Errors
        ' during that close are ignored.
        Dispose(False)
        System.GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub
End Class
