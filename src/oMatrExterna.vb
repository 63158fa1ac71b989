Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports VBLibrary.VB6Methods
Imports CR77Lib

''' <summary>
''' Reads, inserts, updates and deletes rows of the MATRICULA_EXTERNA table through ADODB, and keeps
''' one current row in private fields that are exposed as properties. Each query method builds SQL
''' text from those fields, opens a recordset held in mvarDset and copies the first row in with
''' sMoveDados. LeProximo then steps forward through the remaining rows the same way. BD must be
''' assigned before any query, and TipoBanco before MontaSetAlfa or MontaSet_11647, or those methods
''' stop with Retorno 2. Public operations report their outcome through Retorno: 0 when a row was
''' loaded or a write ran, 1 when no row was found, and 2 when a setting is missing or an error was
''' handled.
''' </summary>
Friend Class oMatrExterna
    Implements IDisposable

    Private mvarCn As ADODB.Connection
    Private mvarDset As ADODB.Recordset
    ''' <summary>
    ''' Outcome code read through Retorno: 0 after a row is copied in or a write succeeds, 1 when
    ''' the recordset is empty or exhausted, 2 when the connection or bank type is missing or an
    ''' error was handled.
    ''' </summary>
    Private mvarRetorno As Short
    ''' <summary>
    ''' Chooses the mteUltSituacao filter in MontaSet: 1 keeps rows equal to UltSituacao, 2 keeps
    ''' rows that differ from it, and any other value adds no filter.
    ''' </summary>
    Private mvarUltSit As Short
    ''' <summary>
    ''' When False, MontaSet narrows the result to the single NroMatrExterno. Assigning BD sets it
    ''' back to True, so TotalSet must be set after BD.
    ''' </summary>
    Private mvarTotalSet As Boolean
    ''' <summary>
    ''' A value of 1 orders MontaSetAlfa and MontaSetEsp by name, and any other value orders them by
    ''' external number. MontaSet ignores it and always sorts by name.
    ''' </summary>
    Private mvarOrdemSet As Short
    ''' <summary>
    ''' -1 means the bank type has not been informed yet; MontaSetAlfa and MontaSet_11647 refuse to
    ''' run while it stays at -1.
    ''' </summary>
    Private mvarTipoBanco As Short = -1

    Private mvarBuscaBloco As Boolean

    Private mmteCodEmpresa As String = ""
    Private mmteNroFilialChave As Short
    Private mmteCodAgrupMatr As String = ""
    Private mmteCandidato As Short
    Private mmteNroMatrExterno As Integer
    Private mmteCodPessoa As Integer
    Private mmteNomeExtenso As String = ""
    Private mmteNroFilial As Short
    Private mmteUltSituacao As String = ""

    Private mmteReserva As String = ""
    Private mmteNroMatrExtFinal As Integer
    Private mvarCandColab As Short
    Private mvarSqlApl As String = ""

Public WriteOnly Property SqlApl() As String
    Set(ByVal Value As String)
        mvarSqlApl = Value
    End Set
End Property

Public Property CodEmpresa() As String
    Get
        CodEmpresa = mmteCodEmpresa
    End Get
    Set(ByVal Value As String)
        mmteCodEmpresa = Value
    End Set
End Property
Public WriteOnly Property TipoBanco() As Short
    ' Recebe o tipo de banco (ORACLE ou SQL)
    ' > 0 oracle
    ' = 0 sybase/sql
    Set(ByVal Value As Short)
        mvarTipoBanco = Value
    End Set
End Property
''' <summary>
''' Loads up to pTamBloco rows whose name matches pArg, within the current company, grouping and
''' candidate flag. pModo 0 matches names that start with pArg, and any other value matches names
''' that contain it; for pArg "ana" and pModo 1 the clause ends in like '%ANA%'.
''' </summary>
Public Sub MontaSetAlfa(ByVal pTamBloco As Short, ByVal pArg As String, ByVal pModo As Short)

    Dim wvarSql As String = ""
    Dim wvarAux As String = ""
    Dim wfim As String = ""

    If mvarCn Is Nothing Then
        MsgBox6("oMatrExterna:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub
    End If

    If mvarTipoBanco = -1 Then
        MsgBox6("oMatrExterna: Tipo de Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub
    End If


    On Error GoTo MontaSet_Err

    ' Closes any previous recordset before replacing it, so a set still being read with LeProximo
    ' is discarded.
    sFechaDset()
    mvarDset = Nothing
    mvarDset = New ADODB.Recordset()


    ' The wildcard is % for every bank type, so the TipoBanco test that follows leaves it
    ' unchanged.
    wfim = "%"

    If mvarTipoBanco = 0 Then
        wfim = "%"
    End If

    ' Candidates (Candidato 1) and lookups with restriction type 0 read the table alone; otherwise
    ' the person tables are added to the FROM so the restriction clause can use their columns.
    If mmteCandidato = 1 Then
        wvarSql = "SELECT * FROM MATRICULA_EXTERNA "
    Else
        If oModObj.CR_TipoRestricao = 0 Then
            wvarSql = "SELECT * FROM MATRICULA_EXTERNA "
        Else
            wvarSql = "SELECT MATRICULA_EXTERNA.* FROM MATRICULA_EXTERNA, " _
                & "PESSOA_FUNC, PESSOA_PESS "
        End If
    End If
    wvarSql = wvarSql & " WHERE mteCodEmpresa = '" & fSqlTexto(mmteCodEmpresa) & "'"

    ' These join conditions belong with the extra tables listed in the FROM above, and both depend
    ' on the same test (candidate 0 and a nonzero restriction type), so changing one requires
    ' changing the other. The text returned by CR_GetSqlAplRestricao for the columns mteNroFilial
    ' and pfuCodLotacao is appended as is.
    If mmteCandidato = 0 And oModObj.CR_TipoRestricao Then
        wvarSql = wvarSql & " AND mteCodPessoa = pfuCodPessoa"
        wvarSql = wvarSql & " AND mteCodPessoa = pesCodPessoa"
        wvarAux = CR_GetSqlAplRestricao(mmteCodEmpresa, "mteNroFilial", "pfuCodLotacao", oModObj.CR_TipoRestricao)
        wvarSql = wvarSql & " " & wvarAux
    End If

    ' A NroFilial of 0 or less leaves every filial in the result, unlike MontaSet, which compares
    ' it exactly.
    If mmteNroFilial > 0 Then
        wvarSql = wvarSql & " AND mteNroFilial = " & mmteNroFilial
    End If

    wvarSql = wvarSql & " AND mteCodAgrupMatr = '" & fSqlTexto(mmteCodAgrupMatr) & "'"
    wvarSql = wvarSql & " AND mteCandidato = " & mmteCandidato

    ' Bank type 0 compares the name column directly, while other types wrap it in UPPER. pArg is
    ' uppercased in both cases and its quotes are doubled.
    If mvarTipoBanco = 0 Then
        wvarSql = wvarSql & " AND mteNomeExtenso "
    Else
        wvarSql = wvarSql & " AND UPPER(mteNomeExtenso) "
    End If

    If pModo = 0 Then
        wvarSql = wvarSql & " like '" & Replace(UCase(pArg), "'", "''") & wfim & "'"
    Else
        wvarSql = wvarSql & " like '" & wfim & Replace(UCase(pArg), "'", "''") & wfim & "'"
    End If

    If mvarOrdemSet = 1 Then
        wvarSql = wvarSql & " ORDER BY mteNomeExtenso ASC"
    Else
        wvarSql = wvarSql & " ORDER BY mteNroMatrExterno ASC"
    End If

    With mvarDset
        ' MaxRecords caps the result at pTamBloco rows, and the forward-only cursor lets LeProximo
        ' move only forward through them.
        .MaxRecords = pTamBloco
        .Open(wvarSql, mvarCn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockUnspecified, -1)

        ' An empty result leaves the fields holding the previously loaded row and sets Retorno to
        ' 1.
        If .EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        sMoveDados()
    End With

MontaSet_Exit:
    Exit Sub

MontaSet_Err:
    oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSetAlfa")
    mvarRetorno = 2
    Resume MontaSet_Exit
End Sub

''' <summary>
''' Loads up to pTamBloco rows by external number within the current company, grouping and candidate
''' flag. pModo 2 asks for exactly NroMatrExterno, and any other value asks for that number and
''' every higher one; with NroMatrExterno 150 and pModo 0 the clause is mteNroMatrExterno &gt;= 150.
''' Unlike MontaSetAlfa, this method does not check TipoBanco and opens the recordset read-only.
''' </summary>
Public Sub MontaSetEsp(ByVal pTamBloco As Short, ByVal pModo As Short)

    Dim wvarSql As String = ""
    Dim wvarAux As String = ""

    If mvarCn Is Nothing Then
        MsgBox6("oMatrExterna:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub
    End If


    On Error GoTo MontaSet_Err

    sFechaDset()
    mvarDset = New ADODB.Recordset()

    If mmteCandidato = 1 Then
        wvarSql = "SELECT * FROM MATRICULA_EXTERNA "
    Else
        If oModObj.CR_TipoRestricao = 0 Then
            wvarSql = "SELECT * FROM MATRICULA_EXTERNA "
        Else
            wvarSql = "SELECT MATRICULA_EXTERNA.* FROM MATRICULA_EXTERNA, " _
                & "PESSOA_FUNC, PESSOA_PESS "
        End If
    End If


    wvarSql = wvarSql & " WHERE mteCodEmpresa = '" & fSqlTexto(mmteCodEmpresa) & "'"

    ' Uses the same candidate and restriction test as MontaSetAlfa, paired in the same way with
    ' the tables added to the FROM.
    If mmteCandidato = 0 And oModObj.CR_TipoRestricao Then
        wvarSql = wvarSql & " AND mteCodPessoa = pfuCodPessoa"
        wvarSql = wvarSql & " AND mteCodPessoa = pesCodPessoa"
        wvarAux = CR_GetSqlAplRestricao(mmteCodEmpresa, "mteNroFilial", "pfuCodLotacao", oModObj.CR_TipoRestricao)
        wvarSql = wvarSql & wvarAux
    End If

    If mmteNroFilial > 0 Then
        wvarSql = wvarSql & " AND mteNroFilial = " & mmteNroFilial
    End If

    wvarSql = wvarSql & " AND mteCodAgrupMatr = '" & fSqlTexto(mmteCodAgrupMatr) & "'"
    wvarSql = wvarSql & " AND mteCandidato = " & mmteCandidato
    If pModo = 2 Then
        wvarSql = wvarSql & " AND mteNroMatrExterno = " & mmteNroMatrExterno
    Else
        wvarSql = wvarSql & " AND mteNroMatrExterno >= " & mmteNroMatrExterno
    End If

    If mvarOrdemSet = 1 Then
        wvarSql = wvarSql & " ORDER BY mteNomeExtenso ASC"
    Else
        wvarSql = wvarSql & " ORDER BY mteNroMatrExterno ASC"
    End If

    With mvarDset
        .MaxRecords = pTamBloco
        .Open(wvarSql, mvarCn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, -1)

        If .EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        sMoveDados()
    End With

MontaSet_Exit:
    Exit Sub

MontaSet_Err:
    oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
    mvarRetorno = 2
    Resume MontaSet_Exit
End Sub

Public Property NroFilialChave() As Short
    Get
        NroFilialChave = mmteNroFilialChave
    End Get
    Set(ByVal Value As Short)
        mmteNroFilialChave = Value
    End Set
End Property
Public Property CodAgrupMatr() As String
    Get
        CodAgrupMatr = mmteCodAgrupMatr
    End Get
    Set(ByVal Value As String)
        mmteCodAgrupMatr = Value
    End Set
End Property
Public Property Candidato() As Short
    Get
        Candidato = mmteCandidato
    End Get
    Set(ByVal Value As Short)
        mmteCandidato = Value
    End Set
End Property

Public Property NroMatrExterno() As Integer
    Get
        NroMatrExterno = mmteNroMatrExterno
    End Get
    Set(ByVal Value As Integer)
        mmteNroMatrExterno = Value
    End Set
End Property
Public WriteOnly Property NroMatrExtFinal() As Integer
    Set(ByVal Value As Integer)
        mmteNroMatrExtFinal = Value
    End Set
End Property

Public Property CodPessoa() As Integer
    Get
        CodPessoa = mmteCodPessoa
    End Get
    Set(ByVal Value As Integer)
        mmteCodPessoa = Value
    End Set
End Property
Public Property NomeExtenso() As String
    Get
        NomeExtenso = mmteNomeExtenso
    End Get
    Set(ByVal Value As String)
        mmteNomeExtenso = Value
    End Set
End Property
Public Property NroFilial() As Short
    Get
        NroFilial = mmteNroFilial
    End Get
    Set(ByVal Value As Short)
        mmteNroFilial = Value
    End Set
End Property
Public Property UltSituacao() As String
    Get
        UltSituacao = mmteUltSituacao
    End Get
    Set(ByVal Value As String)
        mmteUltSituacao = Value
    End Set
End Property
Public Property Reserva() As String
    Get
        Reserva = mmteReserva
    End Get
    Set(ByVal Value As String)
        mmteReserva = Value
    End Set
End Property
Public Property BD() As ADODB.Connection
    Get
        BD = mvarCn
    End Get
    Set(ByVal Value As ADODB.Connection)
        mvarCn = Value
        mvarTotalSet = True
        mvarBuscaBloco = False
    End Set
End Property
Public ReadOnly Property Retorno() As Short
    Get
        Retorno = mvarRetorno
    End Get
End Property
Public WriteOnly Property SetUltSit() As Short
    Set(ByVal Value As Short)
        mvarUltSit = Value
    End Set
End Property

Public WriteOnly Property BuscaBloco() As Boolean
    Set(ByVal Value As Boolean)
        mvarBuscaBloco = Value
    End Set
End Property
Public WriteOnly Property TotalSet() As Boolean
    Set(ByVal Value As Boolean)
        mvarTotalSet = Value
    End Set
End Property
Public WriteOnly Property OrdemSet() As Short
    Set(ByVal Value As Short)
        mvarOrdemSet = Value
    End Set
End Property

''' <summary>
''' Loads the rows for CodPessoa alone, with no company or grouping filter. BD only has to be
''' assigned, because the query itself runs on CR77LibLogin.HSIS.BDConexao.
''' </summary>
Public Sub BuscaPessoa()

    Dim wvarSql As String = ""

    If mvarCn Is Nothing Then
        MsgBox6("oMatrExterna:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: BuscaPessoa")
        mvarRetorno = 2
        Exit Sub
    End If


    On Error GoTo BuscaPessoa_Err

    sFechaDset()
    mvarDset = Nothing

    wvarSql = "SELECT * FROM MATRICULA_EXTERNA "
    wvarSql = wvarSql & " WHERE mteCodPessoa =" & mmteCodPessoa

    ' The recordset returned by Execute replaces mvarDset, so LeProximo steps through these rows.
    mvarDset = CR77LibLogin.HSIS.BDConexao.Execute(wvarSql, , 0)

    With mvarDset
        If .EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        sMoveDados()
    End With

BuscaPessoa_Exit:
    Exit Sub

BuscaPessoa_Err:
    oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaPessoa")
    mvarRetorno = 2
    Resume BuscaPessoa_Exit
End Sub

''' <summary>
''' Loads the rows of one company, filial, grouping and candidate flag, sorted by name. The filial
''' is always compared for equality, even when it is 0.
''' </summary>
Public Sub MontaSet()

    Dim wvarSql As String = ""

    If mvarCn Is Nothing Then
        MsgBox6("oMatrExterna:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub
    End If


    On Error GoTo MontaSet_Err

    sFechaDset()
    mvarDset = Nothing

    wvarSql = "SELECT * FROM MATRICULA_EXTERNA "
    wvarSql = wvarSql & " WHERE mteCodEmpresa = '" & fSqlTexto(mmteCodEmpresa) & "'"
    wvarSql = wvarSql & " AND mteNroFilial = " & mmteNroFilial
    wvarSql = wvarSql & " AND mteCodAgrupMatr = '" & fSqlTexto(mmteCodAgrupMatr) & "'"
    wvarSql = wvarSql & " AND mteCandidato = " & mmteCandidato
    If mvarUltSit = 1 Then
        wvarSql = wvarSql & " AND mteUltSituacao = '" & fSqlTexto(mmteUltSituacao) & "'"
    ElseIf mvarUltSit = 2 Then
        wvarSql = wvarSql & " AND mteUltSituacao <> '" & fSqlTexto(mmteUltSituacao) & "'"
    End If
    ' With TotalSet True, which is the state after assigning BD, the whole set is loaded; False
    ' limits it to NroMatrExterno.
    If Not mvarTotalSet Then
        wvarSql = wvarSql & " AND mteNroMatrExterno = " & mmteNroMatrExterno
    End If
    wvarSql = wvarSql & " ORDER BY mteNomeExtenso ASC"

    mvarDset = CR77LibLogin.HSIS.BDConexao.Execute(wvarSql, , 0)

    With mvarDset
        If .EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        sMoveDados()
    End With

MontaSet_Exit:
    Exit Sub

MontaSet_Err:
    oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
    mvarRetorno = 2
    Resume MontaSet_Exit
End Sub

''' <summary>
''' Joins MATRICULA_EXTERNA with PESSOA_CANDIDATO, PESSOA_FUNC and PESSOA_PESS on the person code.
''' It runs a count first and then the full select, both with the same FROM and pFiltro, and loads
''' the first row. pFiltro is appended directly after the joins, so it must carry its own leading
''' space and its WHERE or ORDER BY keywords.
''' </summary>
Public Sub MontaSet_11647(ByVal pFiltro As String, Optional ByRef pRetCount As Integer = 0)

    On Error GoTo MontaSet_Err

    Dim wvarSql As String
    Dim wvarSqlFrom As String

    wvarSql = ""
    wvarSqlFrom = ""

    If mvarCn Is Nothing Then
        MsgBox6("oPessCandidato:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub
    End If

    If mvarTipoBanco = -1 Then
        MsgBox6("oPessCandidato:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub
    End If

    If Not mvarDset Is Nothing Then
        sFechaDset()
        mvarDset = Nothing
    End If
    
    ' The nested, parenthesised joins are built once and shared by both queries, so the count and
    ' the rows describe the same set.
    wvarSqlFrom = " FROM "

    wvarSqlFrom = wvarSqlFrom & "("
    wvarSqlFrom = wvarSqlFrom & "("
    wvarSqlFrom = wvarSqlFrom & "MATRICULA_EXTERNA INNER JOIN PESSOA_CANDIDATO ON "
    wvarSqlFrom = wvarSqlFrom & "MATRICULA_EXTERNA.mteCodPessoa = PESSOA_CANDIDATO.pcaCodPessoa"
    wvarSqlFrom = wvarSqlFrom & ") "
    wvarSqlFrom = wvarSqlFrom & "INNER JOIN PESSOA_FUNC ON "
    wvarSqlFrom = wvarSqlFrom & "PESSOA_CANDIDATO.pcaCodPessoa = PESSOA_FUNC.pfuCodPessoa"
    wvarSqlFrom = wvarSqlFrom & ") "
    wvarSqlFrom = wvarSqlFrom & "INNER JOIN PESSOA_PESS ON PESSOA_FUNC.pfuCodPessoa = PESSOA_PESS.pesCodPessoa"
    
    ' Monta comando para pegar total de registros retornados pela consulta
    wvarSql = "SELECT COUNT(*) AS TotReg"
    wvarSql = wvarSql & wvarSqlFrom
    wvarSql = wvarSql & pFiltro

    mvarDset = CR77LibLogin.HSIS.BDConexao.Execute(wvarSql, , 0)
    ' Prefixing "0" turns a Null count into 0 and leaves a number intact: a count of 12 becomes
    ' "012", which converts to 12 in pRetCount.
    pRetCount = 0 & mvarDset.Fields("TotReg").Value
    ' The count recordset is closed before mvarDset is reassigned to the row query.
    sFechaDset()

    ' Complementa o comando para pegar todos os campos retornados pela consulta
    wvarSql = "SELECT *"
    wvarSql = wvarSql & wvarSqlFrom
    wvarSql = wvarSql & pFiltro

    mvarDset = CR77LibLogin.HSIS.BDConexao.Execute(wvarSql, , 0)
    With mvarDset
        If .EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        sMoveDados()
    End With

MontaSet_Exit:
    Exit Sub

MontaSet_Err:
    oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
    mvarRetorno = 2
    Resume MontaSet_Exit

End Sub

''' <summary>
''' Writes the current fields keyed by CodPessoa. It runs an INSERT when no row exists for that
''' person; otherwise it runs an UPDATE that changes only the name, filial and last situation and
''' leaves company, grouping, numbers and Reserva as stored. The UPDATE affects every row with that
''' CodPessoa.
''' </summary>
Public Sub Salva()

    Dim wrsMat As ADODB.Recordset
    Dim wvarSql As String = ""
    Dim wTipoOp As Short

    On Error GoTo Salva_Err


    wvarSql = "SELECT * FROM MATRICULA_EXTERNA "
    wvarSql = wvarSql & " WHERE mteCodPessoa = " & mmteCodPessoa
    wrsMat = (CR77LibLogin.HSIS.BDConexao.Execute(wvarSql, , 0))
    With wrsMat
        If .EOF Then
            wTipoOp = 1
        Else
            wTipoOp = 0
        End If
    End With
    'Se ultima situação estiver em branco, inicializá-la
    If Trim(mmteUltSituacao) = "" Then
        ' The field itself is changed, so UltSituacao returns "1" after Salva even if the write
        ' fails.
        mmteUltSituacao = "1"
    End If

    If wTipoOp = 1 Then
        wvarSql = "INSERT INTO MATRICULA_EXTERNA "
        wvarSql = wvarSql & "(mteCodEmpresa,mteNroFilialChave,mteCodAgrupMatr,"
        wvarSql = wvarSql & "mteCandidato,mteNroMatrExterno,mteCodPessoa,"
        wvarSql = wvarSql & "mteNomeExtenso,mteNroFilial,mteUltSituacao,"
        wvarSql = wvarSql & "mteReserva) VALUES ("
        wvarSql = wvarSql & "'" & fSqlTexto(mmteCodEmpresa) & "',"
        wvarSql = wvarSql & mmteNroFilialChave & ","
        wvarSql = wvarSql & "'" & fSqlTexto(mmteCodAgrupMatr) & "',"
        wvarSql = wvarSql & mmteCandidato & ","
        wvarSql = wvarSql & mmteNroMatrExterno & ","
        wvarSql = wvarSql & mmteCodPessoa & ","
        ' The name is passed through oLib.CR_fCheckTexto, while the other text values use
        ' fSqlTexto.
        wvarSql = wvarSql & "'" & oLib.CR_fCheckTexto(mmteNomeExtenso) & "',"
        wvarSql = wvarSql & mmteNroFilial & ","
        ' Reserva is always inserted as NULL, whatever the property holds; sMoveDados turns that
        ' NULL back into an empty string.
        wvarSql = wvarSql & "'" & fSqlTexto(mmteUltSituacao) & "', NULL)"
    Else
        wvarSql = "UPDATE MATRICULA_EXTERNA "
        wvarSql = wvarSql & "SET mteNomeExtenso ='" & oLib.CR_fCheckTexto(mmteNomeExtenso) & "',"
        wvarSql = wvarSql & "mteNroFilial = " & mmteNroFilial & ","
        wvarSql = wvarSql & "mteUltSituacao ='" & fSqlTexto(mmteUltSituacao) & "'"
        wvarSql = wvarSql & " WHERE mteCodPessoa = " & mmteCodPessoa
    End If
    CR77LibLogin.HSIS.BDConexao.Execute(wvarSql, , -1)
    mvarRetorno = 0

Salva_Exit:
    ' Closing at the exit label covers both the normal path and the error path. If the lookup
    ' itself failed, wrsMat is still Nothing and is skipped.
    If Not wrsMat Is Nothing Then wrsMat.Close()
    wrsMat = Nothing
    Exit Sub

Salva_Err:
    oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
    mvarRetorno = 2
    Resume Salva_Exit

End Sub
''' <summary>
''' Doubles single quotes so the text can sit inside a quoted SQL literal: it's becomes it''s.
''' </summary>
Private Function fSqlTexto(ByVal pValor As String) As String
    fSqlTexto = Replace(pValor, "'", "''")
End Function

''' <summary>
''' Closes the recordset only when it is open, so it can be called on a new, closed or already
''' closed recordset. The object itself is kept.
''' </summary>
Private Sub sFechaDset()
    If Not mvarDset Is Nothing Then
        If mvarDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mvarDset.Close()
    End If
End Sub

''' <summary>
''' Copies the current row of mvarDset into the private fields. Reserva is the only column guarded
''' against Null, by concatenating it with an empty string; a Null in any other column raises an
''' error that is handled below.
''' </summary>
Private Sub sMoveDados()

    On Error GoTo MoveDados_Err


    If mvarDset Is Nothing Then
        mvarRetorno = 1
        Exit Sub
    End If

    If mvarDset.EOF Then
        mvarRetorno = 1
        Exit Sub
    End If


    mmteCodEmpresa = mvarDset.Fields("mteCodEmpresa").Value
    mmteNroFilialChave = mvarDset.Fields("mteNroFilialChave").Value
    mmteCodAgrupMatr = mvarDset.Fields("mteCodAgrupMatr").Value
    mmteCandidato = mvarDset.Fields("mteCandidato").Value
    mmteNroMatrExterno = mvarDset.Fields("mteNroMatrExterno").Value
    mmteCodPessoa = mvarDset.Fields("mteCodPessoa").Value
    mmteNomeExtenso = mvarDset.Fields("mteNomeExtenso").Value
    mmteNroFilial = mvarDset.Fields("mteNroFilial").Value
    mmteUltSituacao = mvarDset.Fields("mteUltSituacao").Value

    mmteReserva = "" & mvarDset.Fields("mteReserva").Value

    mvarRetorno = 0

MoveDados_Exit:
    Exit Sub

' On error Retorno becomes 2. When CR_TrataErros returns 5, execution resumes at the assignment
' after the failing one, and reaching the end sets Retorno back to 0 while the failed field keeps
' its previous value.
MoveDados_Err:
    mvarRetorno = 2
    Select Case oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        Case 5 : Resume Next
        Case Else : Resume MoveDados_Exit
    End Select
End Sub

''' <summary>
''' Deletes every row with CodPessoa, whatever the company or grouping. Retorno 0 means the command
''' ran, not that a row existed.
''' </summary>
Public Sub Exclui()

    Dim wvarSql As String = ""

    On Error GoTo Exclui_Err


    wvarSql = "DELETE FROM MATRICULA_EXTERNA "
    wvarSql = wvarSql & " WHERE mteCodPessoa = " & mmteCodPessoa
    CR77LibLogin.HSIS.BDConexao.Execute(wvarSql, , -1)
    mvarRetorno = 0

Exclui_Exit:
    Exit Sub

Exclui_Err:
    oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
    mvarRetorno = 2
    Resume Exclui_Exit

End Sub
''' <summary>
''' Advances the recordset opened by the last query and loads that row, with Retorno 1 marking the
''' end. Errors here are ignored rather than sent to CR_TrataErros, though sMoveDados still handles
''' its own.
''' </summary>
Public Sub LeProximo()

    On Error Resume Next

    If mvarDset Is Nothing Then
        mvarRetorno = 1
        Exit Sub
    End If

    mvarDset.MoveNext()
    If mvarDset.EOF Then
        mvarRetorno = 1
        Exit Sub
    Else
        sMoveDados()
    End If

End Sub

    Public Sub New()
        Class_Initialize_VB6()
    End Sub

    ''' <summary>
    ''' Starts with no connection, an unopened recordset and TipoBanco at -1, so callers must assign
    ''' BD and TipoBanco before querying.
    ''' </summary>
    Private Sub Class_Initialize_VB6()
        mvarCn = Nothing
        mvarDset = New ADODB.Recordset
        mvarTipoBanco = -1
    End Sub
    Private Sub Class_Terminate_VB6()
        On Error Resume Next
        sFechaDset()
        mvarDset = Nothing
    End Sub

    ''' <summary>
    ''' Dispose closes the recordset through Class_Terminate_VB6. The disposing flag is never read,
    ''' so passing False changes nothing.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(False)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub
End Class
