' Maps rows of the LINHA_PRECO_ATUAL table to four properties and writes them back with SQL built
' as strings. A caller sets BD, which is only tested for Nothing. For the filtered query it also
' sets TipoBanco and the key properties. It then calls MontaSet or MontaSet_13017 to open a
' recordset kept in mvarDset; sMoveDados copies the current row into the fields and LeProximo
' advances to the next row. Salva inserts a row and Exclui deletes rows, both from the current
' property values. Most operations report through Retorno: 0 for success, 1 when no row is
' available, and 2 for an error.
Option Strict Off
Option Explicit On

Class oLinhaPrcAtu
    Implements IDisposable

	Private mvarCn As ADODB.Connection
	Private mvarDset As ADODB.Recordset
	''' <summary>
	''' Status read through Retorno: 0 after success, 1 when there is no recordset or it is at EOF,
	''' and 2 after a handled error.
	''' </summary>
	Private mvarRetorno As Short
	''' <summary>
	''' Used to format the date in Salva. MontaSet_13017 refuses to run when this is -1, but the
	''' constructor leaves it at 0, so that check fires only if a caller assigns -1.
	''' </summary>
	Private mvarTipoBanco As Short
	''' <summary>
	''' When True, MontaSet_13017 drops the line-code condition and filters by company only.
	''' </summary>
	Private mTotalSet As Boolean
	Private mOrdemSet As Short
	
	'Declaração do Propriedades: Table:LINHA_PRECO_ATUAL - BD SQLSERVER

	Private mlpaCodEmpresa As String
	Private mlpaCodLinha As String
	Private mlpaDataPreco As String
	Private mlpaValorPassagem As Double
	

	Public Property CodEmpresa() As String
		Get
			CodEmpresa = mlpaCodEmpresa
		End Get
		Set(ByVal Value As String)
			mlpaCodEmpresa = Value
		End Set
	End Property
	Public Property CodLinha() As String
		Get
			CodLinha = mlpaCodLinha
		End Get
		Set(ByVal Value As String)
			mlpaCodLinha = Value
		End Set
	End Property
	Public Property DataPreco() As String
		Get
			DataPreco = mlpaDataPreco
		End Get
		Set(ByVal Value As String)
			mlpaDataPreco = Value
		End Set
	End Property
	Public Property ValorPassagem() As Double
		Get
			ValorPassagem = mlpaValorPassagem
		End Get
		Set(ByVal Value As Double)
			mlpaValorPassagem = Value
		End Set
	End Property

	Public Property BD() As ADODB.Connection
		Get
			BD = mvarCn
		End Get
		Set(ByVal Value As ADODB.Connection)
			mvarCn = Value
		End Set
	End Property

	Public ReadOnly Property Retorno() As Short
		Get
			Retorno = mvarRetorno
		End Get
	End Property

	Public WriteOnly Property TipoBanco() As Short
		Set(ByVal Value As Short)
			mvarTipoBanco = Value
		End Set
	End Property

	''' <summary>
	''' Opens every row of the table on CR77LibLogin.HSIS.BDConexao. BD is only tested for Nothing,
	''' and the query does not run on it. The properties are not filled from the recordset here.
	''' </summary>
	Public Sub MontaSet()
		
		Dim sSql As String
		
		sSql = ""
		
		'Verificando o objeto Connection
		If mvarCn Is Nothing Then
			Call VBLibrary.VB6Methods.MsgBox6("oLinhaPrcAtu:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		On Error GoTo MontaSet_err
		
		'Preparando o Recordset do banco
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
			mvarDset = Nothing
		End If
		
		sSql = "SELECT * FROM LINHA_PRECO_ATUAL"
		
		mvarDset = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
		
		mvarRetorno = 0
		Exit Sub
		
' Errors from Close or Execute land here: they are reported through CR_TrataErros and Retorno
' becomes 2.
MontaSet_err: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
		mvarRetorno = 2
		Exit Sub
	End Sub
	
	
	''' <summary>
	''' Builds the query from pOpcao: 0 reads all rows, and any other value filters by CodEmpresa
	''' and, unless TotalSet is True, also by CodLinha. For example, pOpcao = 1 with TotalSet False
	''' yields a WHERE on both columns. When a row comes back, it is loaded into the properties at
	''' once.
	''' </summary>
	Public Sub MontaSet_13017(ByVal pOpcao As Short)
		
		On Error GoTo MontaSet_13017_Err
		
		
		Dim sSql As String
		
		sSql = ""
		
		
		'Verificando o objeto Connection
		If mvarCn Is Nothing Then
			Call CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: MontaSetMontaSet_13017", 1)
			mvarRetorno = 2
			Exit Sub
		End If
		
		'Verificando o tipo de Banco
		If mvarTipoBanco = -1 Then
			Call CR77Lib.oErr.CR_ExibeErros(1020, "", 16, "Método: MontaSetMontaSet_13017", 1)
			mvarRetorno = 2
			Exit Sub
		End If
		
		sSql = "SELECT *"
		sSql = sSql & " FROM "
		sSql = sSql & "LINHA_PRECO_ATUAL"
		
		If pOpcao <> 0 Then
			sSql = sSql & " WHERE "
			' Values are wrapped in $[...] markers for CR_Traduz below instead of being quoted and
			' passed through fSqlTexto as Salva does.
			sSql = sSql & "LINHA_PRECO_ATUAL.lpaCodEmpresa = $[" & mlpaCodEmpresa & "]"
			If Not mTotalSet Then
				sSql = sSql & " AND "
				sSql = sSql & "LINHA_PRECO_ATUAL.lpaCodLinha = $[" & mlpaCodLinha & "]"
			End If
		End If
		
		'Preparando o Recordset do banco
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
			mvarDset = Nothing
		End If
		
		With CR77Lib.oSQL
			' CR_SQLGerado is executed only when CR_Traduz returns True. On False, the message and
			' the generated text are shown, Retorno becomes 2 and no recordset is open.
			If .CR_Traduz(sSql, False) Then
				mvarDset = CR77LibLogin.HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)
			Else
				Call CR77Lib.oErr.CR_ExibeErros(1019, .CR_MsgErro & vbNewLine & .CR_SQLGerado, 16, "Método: MontaSet", 0)
				mvarRetorno = 2
				Exit Sub
			End If
		End With
		
		' EOF right after opening means no match: Retorno becomes 1 and the properties keep their
		' previous values.
		If mvarDset.EOF Then
			mvarRetorno = 1
		Else
			Call sMoveDados()
		End If
		
MontaSet_13017_Sai: 
		Exit Sub
		
MontaSet_13017_Err: 
		Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MontaSetMontaSet_13017", 0)
		mvarRetorno = 2
		Resume MontaSet_13017_Sai
	End Sub
	
	
	''' <summary>
	''' There is no error handler here, so a failed INSERT raises to the caller and Retorno keeps
	''' its old value.
	''' </summary>
	Public Sub Salva()
		
		Dim sSql As String
		
		sSql = ""
		
		'Montando a SQL
		sSql = "INSERT INTO LINHA_PRECO_ATUAL("
		sSql = sSql & " lpaCodEmpresa,"
		sSql = sSql & " lpaCodLinha,"
		sSql = sSql & " lpaDataPreco,"
		sSql = sSql & "lpaValorPassagem)"
		
		sSql = sSql & " VALUES ("
		sSql = sSql & "'" & fSqlTexto(mlpaCodEmpresa) & "',"
		sSql = sSql & "'" & fSqlTexto(mlpaCodLinha) & "',"
		' A blank or whitespace-only DataPreco, such as "  ", trims to "" and is stored as NULL.
		' Otherwise CR_FormatDataEdit renders it for the database type held in mvarTipoBanco.
		If Trim(mlpaDataPreco) = "" Then
			sSql = sSql & "NULL,"
		Else
			sSql = sSql & CR77Lib.oLib.CR_FormatDataEdit(mlpaDataPreco, mvarTipoBanco, "") & ","
		End If
		' The value goes in unquoted, after the Double is converted to text and passed through
		' CR_DesformatVlr.
		sSql = sSql & CR77Lib.oLib.CR_DesformatVlr(CStr(mlpaValorPassagem)) & ")"
		
		CR77LibLogin.HSIS.BDConexao.Execute(sSql)
		
		mvarRetorno = 0
	End Sub
	
	''' <summary>
	''' Copies the current row into the fields, turning database NULL into "" for the text columns
	''' and 0 for the value. Retorno is 1 when there is no recordset or it is at EOF.
	''' </summary>
	Private Sub sMoveDados()
		On Error GoTo MoveDados_Err
		'Verificando se há banco
		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		ElseIf mvarDset.EOF Then 
			mvarRetorno = 1
			Exit Sub
		End If
		
		If IsDBNull(mvarDset.Fields("lpaCodEmpresa").Value) = True Then
			mlpaCodEmpresa = ""
		Else
			mlpaCodEmpresa = CStr(mvarDset.Fields("lpaCodEmpresa").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("lpaCodLinha").Value) = True Then
			mlpaCodLinha = ""
		Else
			mlpaCodLinha = CStr(mvarDset.Fields("lpaCodLinha").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("lpaDataPreco").Value) = True Then
			mlpaDataPreco = ""
		Else
			mlpaDataPreco = CStr(mvarDset.Fields("lpaDataPreco").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("lpaValorPassagem").Value) = True Then
			mlpaValorPassagem = 0
		Else
			mlpaValorPassagem = CDbl(CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("lpaValorPassagem").Value))
		End If
		
		mvarRetorno = 0
		Exit Sub
		
MoveDados_Err: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
		mvarRetorno = 2
		Exit Sub
	End Sub
	
	''' <summary>
	''' Deletes every row whose lpaCodEmpresa equals CodEmpresa, across all line codes, because
	''' CodLinha and DataPreco are not part of the condition.
	''' </summary>
	Public Sub Exclui()
		
		Dim sSql As String
		
		sSql = ""
		
		On Error GoTo Exclui_Err
		
		'Excluindo do Banco
		sSql = "DELETE FROM LINHA_PRECO_ATUAL" & " WHERE " & "lpaCodEmpresa = '" & fSqlTexto(mlpaCodEmpresa) & "'"
		
		CR77LibLogin.HSIS.BDConexao.Execute(sSql)
		mvarRetorno = 0
		Exit Sub
		
Exclui_Err: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
		mvarRetorno = 2
	End Sub
	
	
	''' <summary>
	''' With On Error Resume Next, a failing MoveNext is ignored and the EOF test decides the
	''' outcome; Retorno 1 signals the end of the set.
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
			Call sMoveDados()
		End If
	End Sub

	Public WriteOnly Property OrdemSet() As Short
		Set(ByVal Value As Short)
			mOrdemSet = Value
		End Set
	End Property

	Public WriteOnly Property TotalSet() As Boolean
		Set(ByVal Value As Boolean)
			mTotalSet = Value
		End Set
	End Property

	''' <summary>
	''' Doubles each single quote so the value stays inside its SQL literal; for example, a'b
	''' becomes a''b.
	''' </summary>
	Private Function fSqlTexto(ByVal pTexto As String) As String
		fSqlTexto = Replace(pTexto, "'", "''")
	End Function

	Private Sub Class_Initialize_VB6()
		mvarCn = Nothing
		mvarDset = Nothing
	End Sub

	''' <summary>
	''' Errors during Close are ignored, so teardown always drops the recordset reference.
	''' </summary>
	Private Sub Class_Terminate_VB6()
		On Error Resume Next
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
		End If
		mvarDset = Nothing
	End Sub
	Public Sub New()
		MyBase.New()
	 mlpaCodEmpresa = ""
	 mlpaCodLinha = ""
	 Class_Initialize_VB6()
	End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
	 ' Both Dispose paths end in Class_Terminate_VB6, which closes the open recordset; the
	 ' connection in BD is not closed here.
	 Dispose(False)
	 GC.SuppressFinalize(Me)
    End Sub
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
	 Class_Terminate_VB6()
    End Sub
End Class
