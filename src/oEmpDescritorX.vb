' Reads and writes one row of the EMPRESA_DESCRITOR table, keyed by dcrCodEmpresa, through an ADO
' connection that the caller supplies. The caller sets BD, optionally DBEsquema, and CodEmpresa.
' It then calls MontaSet to copy the row's columns into the fourteen string properties, or sets
' those properties and calls Salva to insert or update the row. MontaSet, Salva, LeProximo and
' Exclui report their outcome through Retorno and pass errors to CR77Lib.oErr.CR_TrataErros. The
' recordset MontaSet opens stays open for LeProximo until the next MontaSet or Dispose closes it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class oEmpDescritorX
	Implements IDisposable
	
    ''' <summary>
    ''' Connection set through BD. MontaSet checks it for Nothing before use, and Salva calls it
    ''' straight away, so BD has to be set before either.
    ''' </summary>
    Dim mvarCn As ADODB.Connection = Nothing 'local copy
	''' <summary>
	''' Recordset from the last MontaSet. It stays open after loading so LeProximo can advance it,
	''' and the next MontaSet or Dispose closes it.
	''' </summary>
	Dim mvarDset As ADODB.Recordset = Nothing 'local copy
    ''' <summary>
    ''' Outcome code of the last operation: 0 on success, 1 when there is no row or the end of the
    ''' rows is reached, 2 on an error or a missing connection, 15 when Salva refuses an insert
    ''' because the key exists, and 45 when Salva refuses an update because the key is missing.
    ''' </summary>
    Dim mvarRetorno As Short 'local copy
	''' <summary>
	''' Placed directly before EMPRESA_DESCRITOR in every statement, so it must carry its own
	''' separator: "RH." yields RH.EMPRESA_DESCRITOR, and an empty value leaves the table name
	''' unqualified.
	''' </summary>
	Dim mvarEsquema As String = ""
	Dim mvarTotalSet As Boolean 'soh vai necessitar dos dados do historico corrente
	
    'Inicializando Variaveis publicas
    Private mdcrCodEmpresa As String = ""
    ''' <summary>
    ''' Like mdcrCodEmpresa above, each field mirrors the column of the same name with the dcr
    ''' prefix. sMoveDados fills them, reading NULL as an empty string, and Salva writes them back.
    ''' </summary>
    Private mdcrCodEmpLotac As String = ""
    Private mdcrCodEmpCCusto As String = ""
    Private mdcrCodEmpCargo As String = ""
    Private mdcrCodEmpTabSal As String = ""
    Private mdcrCodEmpCurso As String = ""
    Private mdcrCodEmpPrest As String = ""
    Private mdcrCodEmpPlnContbl As String = ""
    Private mdcrCodEmpRubrica As String = ""
    Private mdcrCodEmpTpFolha As String = ""
    Private mdcrCodEmpHorar As String = ""
    Private mdcrCodEmpBenef As String = ""
    Private mdcrCodEmpEquip As String = ""
    Private mdcrCodEmpExMed As String = ""

    ''' <summary>
    ''' Key of the row. MontaSet and Salva both select by it, and the UPDATE never changes it, so
    ''' changing it before Salva makes Salva target a different row.
    ''' </summary>
    Public Property CodEmpresa() As String
        Get
            CodEmpresa = mdcrCodEmpresa
        End Get
        Set(ByVal value As String)
            mdcrCodEmpresa = value
        End Set
    End Property

    Public Property CodEmpLotac() As String
        Get
            CodEmpLotac = mdcrCodEmpLotac
        End Get
        Set(ByVal value As String)
            mdcrCodEmpLotac = value
        End Set
    End Property

    Public Property CodEmpCCusto() As String
        Get
            CodEmpCCusto = mdcrCodEmpCCusto
        End Get
        Set(ByVal value As String)
            mdcrCodEmpCCusto = value
        End Set
    End Property

    Public Property CodEmpCargo() As String
        Get
            CodEmpCargo = mdcrCodEmpCargo
        End Get
        Set(ByVal value As String)
            mdcrCodEmpCargo = value
        End Set
    End Property

    Public Property CodEmpTabSal() As String
        Get
            CodEmpTabSal = mdcrCodEmpTabSal
        End Get
        Set(ByVal value As String)
            mdcrCodEmpTabSal = value
        End Set
    End Property

    Public Property CodEmpCurso() As String
        Get
            CodEmpCurso = mdcrCodEmpCurso
        End Get
        Set(ByVal value As String)
            mdcrCodEmpCurso = value
        End Set
    End Property

    Public Property CodEmpPrest() As String
        Get
            CodEmpPrest = mdcrCodEmpPrest
        End Get
        Set(ByVal value As String)
            mdcrCodEmpPrest = value
        End Set
    End Property

    Public Property CodEmpPlnContbl() As String
        Get
            CodEmpPlnContbl = mdcrCodEmpPlnContbl
        End Get
        Set(ByVal value As String)
            mdcrCodEmpPlnContbl = value
        End Set
    End Property

    Public Property CodEmpRubrica() As String
        Get
            CodEmpRubrica = mdcrCodEmpRubrica
        End Get
        Set(ByVal value As String)
            mdcrCodEmpRubrica = value
        End Set
    End Property

    Public Property CodEmpTpFolha() As String
        Get
            CodEmpTpFolha = mdcrCodEmpTpFolha
        End Get
        Set(ByVal value As String)
            mdcrCodEmpTpFolha = value
        End Set
    End Property

    Public Property CodEmpHorar() As String
        Get
            CodEmpHorar = mdcrCodEmpHorar
        End Get
        Set(ByVal value As String)
            mdcrCodEmpHorar = value
        End Set
    End Property

    Public Property CodEmpBenef() As String
        Get
            CodEmpBenef = mdcrCodEmpBenef
        End Get
        Set(ByVal value As String)
            mdcrCodEmpBenef = value
        End Set
    End Property

    Public Property CodEmpEquip() As String
        Get
            CodEmpEquip = mdcrCodEmpEquip
        End Get
        Set(ByVal value As String)
            mdcrCodEmpEquip = value
        End Set
    End Property

    Public Property CodEmpExMed() As String
        Get
            CodEmpExMed = mdcrCodEmpExMed
        End Get
        Set(ByVal value As String)
            mdcrCodEmpExMed = value
        End Set
    End Property

    ''' <summary>
    ''' The connection is stored as given and never opened or closed here, so the caller keeps
    ''' control of its lifetime.
    ''' </summary>
    Public Property BD() As ADODB.Connection
        Get
            BD = mvarCn
        End Get
        Set(ByVal value As ADODB.Connection)
            mvarCn = value
            mvarTotalSet = True
        End Set
    End Property

    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property
	
	Public WriteOnly Property DBEsquema() As String
		Set(ByVal Value As String)
			mvarEsquema = Value
		End Set
	End Property
	
	Public WriteOnly Property TotalSet() As Boolean
		Set(ByVal Value As Boolean)
			mvarTotalSet = Value
		End Set
	End Property
	
	''' <summary>
	''' Doubles every single quote so a value can sit inside a quoted SQL literal: it's becomes
	''' it''s, which the database reads back as it's.
	''' </summary>
	Private Function fSqlTexto(ByVal pValor As String) As String
		fSqlTexto = Replace(pValor, "'", "''")
	End Function
	
	''' <summary>
	''' Loads the row whose dcrCodEmpresa equals CodEmpresa into the properties via sMoveDados.
	''' Without a connection it shows a message and sets 2. With no matching row it sets 1 and
	''' leaves the properties holding their previous values.
	''' </summary>
	Public Sub MontaSet()
        Dim wSql As String = ""

		If mvarCn Is Nothing Then
			Call VBLibrary.VB6Methods.MsgBox6("oEmpDescritor:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		On Error GoTo Erro_MontaSet
		
		' Closes the recordset from an earlier call before replacing it, so repeated calls do not
		' leave earlier cursors open.
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
			mvarDset = Nothing
		End If
		
		wSql = "SELECT * FROM " & mvarEsquema & "EMPRESA_DESCRITOR"
		wSql = wSql & " WHERE "
		wSql = wSql & " dcrCodEmpresa ='" & fSqlTexto(mdcrCodEmpresa) & "'"
		
		' Kept in mvarDset rather than a local variable so that LeProximo can continue from the
		' same recordset.
		mvarDset = mvarCn.Execute(wSql, , 0)
		
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		' Retorno is not reset earlier in this method, so on success it is sMoveDados that sets it
		' to 0.
		Call sMoveDados()
		
		Exit Sub
		
Erro_MontaSet: 
		
		' On Oracle, an error whose text contains ORA-00942 sets 2 without going through
		' CR_TrataErros. Every other error, and every error on other database classes, is reported
		' there.
		If CR77LibLogin.HSIS.BDClasse = 1 Then  'ORACLE
			If InStr(Err.Description, "ORA-00942") <> 0 Then
				mvarRetorno = 2
				Exit Sub
			End If
		End If
		
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
		mvarRetorno = 2
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Writes the properties to the row keyed by CodEmpresa, choosing INSERT or UPDATE from a prior
	''' SELECT and pModo. A pModo of 1 only inserts and sets 15 if the row exists. A pModo of -1
	''' inserts when the row is missing and updates otherwise. Any other value only updates and sets
	''' 45 when the row is missing. Example: pModo 0 with no row gives 45 and runs no write.
	''' </summary>
	Public Sub Salva(ByVal pModo As Short)
		
        Dim wSql As String = ""
		Dim wInsert As Short 
		Dim wRst As ADODB.Recordset 
		
		On Error GoTo Erro_Salva
		
		wSql = "SELECT * FROM " & mvarEsquema & "EMPRESA_DESCRITOR"
		wSql = wSql & " WHERE "
		wSql = wSql & " dcrCodEmpresa ='" & fSqlTexto(mdcrCodEmpresa) & "'"
		
		' If BD was never set, this call fails and Erro_Salva sets 2.
		wRst = mvarCn.Execute(wSql, , 0)
		
		If wRst.EOF Then
			If pModo = 1 Or pModo = - 1 Then 'incluindo ou sem modo definido
				wInsert = 1
			Else
				mvarRetorno = 45
				GoTo Sai_Sub
			End If
		Else
			If pModo = 1 Then
				mvarRetorno = 15
				GoTo Sai_Sub
			Else
				wInsert = 0
			End If
		End If
		
		If wInsert = 1 Then
			wSql = "INSERT INTO " & mvarEsquema & "EMPRESA_DESCRITOR("
			wSql = wSql & "dcrCodEmpresa,"
			wSql = wSql & "dcrCodEmpLotac,"
			wSql = wSql & "dcrCodEmpCCusto,"
			wSql = wSql & "dcrCodEmpCargo,"
			wSql = wSql & "dcrCodEmpTabSal,"
			wSql = wSql & "dcrCodEmpCurso,"
			wSql = wSql & "dcrCodEmpPrest,"
			wSql = wSql & "dcrCodEmpPlnContbl,"
			wSql = wSql & "dcrCodEmpRubrica,"
			wSql = wSql & "dcrCodEmpTpFolha,"
			wSql = wSql & "dcrCodEmpHorar,"
			wSql = wSql & "dcrCodEmpBenef,"
			wSql = wSql & "dcrCodEmpEquip,"
			wSql = wSql & "dcrCodEmpExMed)"
			wSql = wSql & " VALUES ("
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpresa) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpLotac) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpCCusto) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpCargo) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpTabSal) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpCurso) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpPrest) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpPlnContbl) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpRubrica) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpTpFolha) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpHorar) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpBenef) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpEquip) & "',"
			wSql = wSql & "'" & fSqlTexto(mdcrCodEmpExMed) & "')"
		Else
			' The key column appears only in the WHERE clause, so an update rewrites all thirteen
			' other columns, including any whose property was left empty.
			wSql = "UPDATE " & mvarEsquema & "EMPRESA_DESCRITOR SET "
			wSql = wSql & "dcrCodEmpLotac ='" & fSqlTexto(mdcrCodEmpLotac) & "',"
			wSql = wSql & "dcrCodEmpCCusto ='" & fSqlTexto(mdcrCodEmpCCusto) & "',"
			wSql = wSql & "dcrCodEmpCargo ='" & fSqlTexto(mdcrCodEmpCargo) & "',"
			wSql = wSql & "dcrCodEmpTabSal ='" & fSqlTexto(mdcrCodEmpTabSal) & "',"
			wSql = wSql & "dcrCodEmpCurso ='" & fSqlTexto(mdcrCodEmpCurso) & "',"
			wSql = wSql & "dcrCodEmpPrest ='" & fSqlTexto(mdcrCodEmpPrest) & "',"
			wSql = wSql & "dcrCodEmpPlnContbl ='" & fSqlTexto(mdcrCodEmpPlnContbl) & "',"
			wSql = wSql & "dcrCodEmpRubrica ='" & fSqlTexto(mdcrCodEmpRubrica) & "',"
			wSql = wSql & "dcrCodEmpTpFolha ='" & fSqlTexto(mdcrCodEmpTpFolha) & "',"
			wSql = wSql & "dcrCodEmpHorar ='" & fSqlTexto(mdcrCodEmpHorar) & "',"
			wSql = wSql & "dcrCodEmpBenef ='" & fSqlTexto(mdcrCodEmpBenef) & "',"
			wSql = wSql & "dcrCodEmpEquip ='" & fSqlTexto(mdcrCodEmpEquip) & "',"
			wSql = wSql & "dcrCodEmpExMed ='" & fSqlTexto(mdcrCodEmpExMed) & "'"
			wSql = wSql & " WHERE "
			wSql = wSql & " dcrCodEmpresa ='" & fSqlTexto(mdcrCodEmpresa) & "'"
		End If
		
        ' Retorno becomes 0 only after this statement succeeds. A failure jumps to Erro_Salva,
        ' which sets 2.
        mvarCn.Execute(wSql, , -1)
		
		mvarRetorno = 0
		
' Shared exit for success, the 15 and 45 refusals, and errors. It closes the SELECT recordset
' whenever one was opened.
Sai_Sub: 
		
        If Not wRst Is Nothing Then
			wRst.Close()
		End If
		wRst = Nothing
		
		Exit Sub
		
Erro_Salva: 
		
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
		mvarRetorno = 2
		' Resume clears the error state and continues at Sai_Sub, so the lookup recordset is still
		' closed after a failure.
		Resume Sai_Sub
		
	End Sub
	
	''' <summary>
	''' Copies the current row of mvarDset into the fields and turns each NULL column into an empty
	''' string. Other values are converted to String implicitly under Option Strict Off. It sets 1
	''' when there is no current row and 0 once all fourteen columns are copied.
	''' </summary>
	Private Sub sMoveDados()
		
		On Error GoTo Erro_sMoveDados
		
		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		If IsDBNull(mvarDset.Fields("dcrCodEmpresa").Value) Then
			mdcrCodEmpresa = ""
		Else
			mdcrCodEmpresa = mvarDset.Fields("dcrCodEmpresa").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpLotac").Value) Then
			mdcrCodEmpLotac = ""
		Else
			mdcrCodEmpLotac = mvarDset.Fields("dcrCodEmpLotac").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpCCusto").Value) Then
			mdcrCodEmpCCusto = ""
		Else
			mdcrCodEmpCCusto = mvarDset.Fields("dcrCodEmpCCusto").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpCargo").Value) Then
			mdcrCodEmpCargo = ""
		Else
			mdcrCodEmpCargo = mvarDset.Fields("dcrCodEmpCargo").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpTabSal").Value) Then
			mdcrCodEmpTabSal = ""
		Else
			mdcrCodEmpTabSal = mvarDset.Fields("dcrCodEmpTabSal").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpCurso").Value) Then
			mdcrCodEmpCurso = ""
		Else
			mdcrCodEmpCurso = mvarDset.Fields("dcrCodEmpCurso").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpPrest").Value) Then
			mdcrCodEmpPrest = ""
		Else
			mdcrCodEmpPrest = mvarDset.Fields("dcrCodEmpPrest").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpPlnContbl").Value) Then
			mdcrCodEmpPlnContbl = ""
		Else
			mdcrCodEmpPlnContbl = mvarDset.Fields("dcrCodEmpPlnContbl").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpRubrica").Value) Then
			mdcrCodEmpRubrica = ""
		Else
			mdcrCodEmpRubrica = mvarDset.Fields("dcrCodEmpRubrica").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpTpFolha").Value) Then
			mdcrCodEmpTpFolha = ""
		Else
			mdcrCodEmpTpFolha = mvarDset.Fields("dcrCodEmpTpFolha").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpHorar").Value) Then
			mdcrCodEmpHorar = ""
		Else
			mdcrCodEmpHorar = mvarDset.Fields("dcrCodEmpHorar").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpBenef").Value) Then
			mdcrCodEmpBenef = ""
		Else
			mdcrCodEmpBenef = mvarDset.Fields("dcrCodEmpBenef").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpEquip").Value) Then
			mdcrCodEmpEquip = ""
		Else
			mdcrCodEmpEquip = mvarDset.Fields("dcrCodEmpEquip").Value
		End If
		If IsDBNull(mvarDset.Fields("dcrCodEmpExMed").Value) Then
			mdcrCodEmpExMed = ""
		Else
			mdcrCodEmpExMed = mvarDset.Fields("dcrCodEmpExMed").Value
		End If
		mvarRetorno = 0
		
		Exit Sub
		
Erro_sMoveDados: 
		
		' An error partway through leaves the fields before the failing column updated and the
		' rest unchanged.
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
		mvarRetorno = 2
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Sets Retorno to 0 without touching the database.
	''' </summary>
	Public Sub Exclui()
		
		On Error GoTo Erro_Exclui
		
		mvarRetorno = 0
		
		Exit Sub
		
Erro_Exclui: 
		
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
		mvarRetorno = 2
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Advances the recordset left by MontaSet and loads the next row, setting 1 when no recordset
	''' was opened or the end is reached. Because errors are ignored here, a failed MoveNext shows
	''' up only through the EOF test that follows.
	''' </summary>
	Public Sub LeProximo()
		
		On Error Resume Next
		
		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		Else
			mvarDset.MoveNext()
			If mvarDset.EOF Then
				mvarRetorno = 1
				Exit Sub
			Else
				Call sMoveDados()
			End If
		End If
		
	End Sub
	
    Private Sub Class_Initialize_VB6()
    End Sub
	
	''' <summary>
	''' Closes and releases the recordset. Errors, such as closing one that is already closed, are
	''' ignored, so this can run more than once.
	''' </summary>
	Private Sub Class_Terminate_VB6()
		On Error Resume Next
		
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
		End If
		mvarDset = Nothing
	End Sub


    ''' <summary>
    ''' Runs the empty initialization routine, so every field starts with the default from its
    ''' declaration.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_VB6()
    End Sub

    ' IDisposable
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Não altere esse código. Coloque o código de limpeza em Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Runs the same cleanup whether disposing is True or False. The connection from BD is left
    ''' open for its owner.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub

End Class
