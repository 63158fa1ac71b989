' Reads and writes MANAD rows identified by a seven-part key (company, main key, sequence number
' and four auxiliary keys), plus two text payload columns. Callers set BD and TipoBanco, which the
' constructor leaves at -1 and the query methods reject, and optionally BDEsquema. They then fill
' the key properties and call MontaSet to load the matching row or BuscaChave to test whether it
' exists. Salva depends on that order: it reads the flag BuscaChave leaves in mvarChaveExiste to
' choose between INSERT and UPDATE. Results go to Retorno: 0 for success, 1 for no row, 2 for an
' error, and 15 or 45 from Salva's mode checks.
Option Strict Off
Option Explicit On

Class oManad
    Implements IDisposable

	
	''' <summary>
	''' Set only by BuscaChave. Salva uses it to accept or refuse the requested mode, so its value
	''' carries over from the last lookup until BuscaChave runs again.
	''' </summary>
	Private mvarChaveExiste As Boolean
	''' <summary>
	''' Becomes True after BuscaChave completes a lookup and False when that lookup ends in an
	''' error.
	''' </summary>
	Private mvarBuscaChave As Boolean
	Private mvarCn As ADODB.Connection
	Private mvarDset As ADODB.Recordset
	Private mvarRetorno As Short
	Private mvarTotalSet As Boolean
	Private mvarOrdemSet As Short
	Private mvarTipoBanco As Short
	''' <summary>
	''' Prefix placed before MANAD in every statement. It is either empty or ends in a dot, as
	''' enforced by the BDEsquema setter.
	''' </summary>
	Private mvarBDEsquema As String
	
	Private mmanCodEmpresa As String
	Private mmanChavePrincipal As String
	Private mmanNroSequencia As Integer
	Private mmanChaveAux1 As String
	Private mmanChaveAux2 As String
	Private mmanChaveAux3 As String
	Private mmanChaveAux4 As String
	Private mmanRegParte1 As String
	Private mmanRegParte2 As String
	
	Public Property CodEmpresa() As String
		Get
			CodEmpresa = mmanCodEmpresa
		End Get
		Set(ByVal Value As String)
			mmanCodEmpresa = Value
		End Set
	End Property
	Public Property ChavePrincipal() As String
		Get
			ChavePrincipal = mmanChavePrincipal
		End Get
		Set(ByVal Value As String)
			mmanChavePrincipal = Value
		End Set
	End Property
	Public Property NroSequencia() As Integer
		Get
			NroSequencia = mmanNroSequencia
		End Get
		Set(ByVal Value As Integer)
			mmanNroSequencia = Value
		End Set
	End Property
	Public Property ChaveAux1() As String
		Get
			ChaveAux1 = mmanChaveAux1
		End Get
		Set(ByVal Value As String)
			mmanChaveAux1 = Value
		End Set
	End Property
	Public Property ChaveAux2() As String
		Get
			ChaveAux2 = mmanChaveAux2
		End Get
		Set(ByVal Value As String)
			mmanChaveAux2 = Value
		End Set
	End Property
	Public Property ChaveAux3() As String
		Get
			ChaveAux3 = mmanChaveAux3
		End Get
		Set(ByVal Value As String)
			mmanChaveAux3 = Value
		End Set
	End Property
	Public Property ChaveAux4() As String
		Get
			ChaveAux4 = mmanChaveAux4
		End Get
		Set(ByVal Value As String)
			mmanChaveAux4 = Value
		End Set
	End Property
	Public Property RegParte1() As String
		Get
			RegParte1 = mmanRegParte1
		End Get
		Set(ByVal Value As String)
			mmanRegParte1 = Value
		End Set
	End Property
	Public Property RegParte2() As String
		Get
			RegParte2 = mmanRegParte2
		End Get
		Set(ByVal Value As String)
			mmanRegParte2 = Value
		End Set
	End Property
	
	Public Property BD() As ADODB.Connection
		Get
			BD = mvarCn
		End Get
		Set(ByVal Value As ADODB.Connection)
			mvarCn = Value
			' Assigning a connection also turns TotalSet on; a TotalSet write made after BD
			' replaces that value.
			mvarTotalSet = True
		End Set
	End Property
	
	Public ReadOnly Property Retorno() As Short
		Get
			Retorno = mvarRetorno
		End Get
	End Property
	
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
	
	Public WriteOnly Property BDEsquema() As String
		Set(ByVal Value As String)
			mvarBDEsquema = Value
			' Appends the dot only when it is missing: "x" becomes "x.", "x." is kept, and ""
			' stays empty so the table name remains unqualified.
			If Not mvarBDEsquema = "" Then
				If Not Right(mvarBDEsquema, 1) = "." Then
					mvarBDEsquema = mvarBDEsquema & "."
				End If
			End If
		End Set
	End Property
	
	''' <summary>
	''' Unlike BuscaChave and BuscaLotac, this checks both BD and TipoBanco before querying. It
	''' keeps the recordset open in mvarDset so that LeProximo can walk further matches.
	''' </summary>
	Public Sub MontaSet()
		
		Dim sSql As String
		
		sSql = ""
		
		'Verificando o objeto Connection
		If mvarCn Is Nothing Then
			Call VBLibrary.VB6Methods.MsgBox6("oManad:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		'Verificando o tipo de Banco
		If mvarTipoBanco = -1 Then
			Call VBLibrary.VB6Methods.MsgBox6("oManad:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		On Error GoTo MontaSet_err
		
		'Preparando o Recordset do banco
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
			mvarDset = Nothing
		End If
		
		' Every key column, including manNroSequencia, must equal its property. Text values are
		' quote-escaped with fSqlTexto, while the sequence number is appended as a bare number.
		sSql = "SELECT * FROM " & mvarBDEsquema & "MANAD"
		sSql = sSql & " WHERE "
		sSql = sSql & " manCodEmpresa ='" & fSqlTexto(mmanCodEmpresa) & "'"
		sSql = sSql & " AND manChavePrincipal ='" & fSqlTexto(mmanChavePrincipal) & "'"
		sSql = sSql & " AND manNroSequencia = " & mmanNroSequencia
		sSql = sSql & " AND manChaveAux1 ='" & fSqlTexto(mmanChaveAux1) & "'"
		sSql = sSql & " AND manChaveAux2 ='" & fSqlTexto(mmanChaveAux2) & "'"
		sSql = sSql & " AND manChaveAux3 ='" & fSqlTexto(mmanChaveAux3) & "'"
		sSql = sSql & " AND manChaveAux4 ='" & fSqlTexto(mmanChaveAux4) & "'"
		
		mvarDset = mvarCn.Execute(sSql, , 0)
		
		' No match gives Retorno 1 and leaves the properties as set; a match copies the first row,
		' and sMoveDados sets Retorno.
		If mvarDset.EOF Then
			mvarRetorno = 1
		Else
			Call sMoveDados()
		End If
		
		Exit Sub
		
MontaSet_err: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
		mvarRetorno = 2
		Exit Sub
	End Sub
	
	
	'------------------------------------------------------------------
	'Nome: BuscaChave
	'Parametros: Nenhum
	'Retorno:    Boolean : True se encontrar, False se não encontrar
	'------------------------------------------------------------------
	Public Function BuscaChave() As Boolean
		
		' Runs the same seven-column match as MontaSet on a temporary recordset that is closed
		' before returning. Only the two flags and the result change, never the properties.
		Dim sSql As String
		Dim vDset As ADODB.Recordset
		
		sSql = ""
		
		'Verificando o tipo de Banco
		If mvarTipoBanco = -1 Then
			Call VBLibrary.VB6Methods.MsgBox6("oManad:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: BuscaChave")
			Exit Function
		End If
		
		On Error GoTo BuscaChave_err
		'Preenchendo o Recordset do banco
		sSql = "SELECT * FROM " & mvarBDEsquema & "MANAD"
		sSql = sSql & " WHERE "
		sSql = sSql & " manCodEmpresa ='" & fSqlTexto(mmanCodEmpresa) & "'"
		sSql = sSql & " AND manChavePrincipal ='" & fSqlTexto(mmanChavePrincipal) & "'"
		sSql = sSql & " AND manNroSequencia = " & mmanNroSequencia
		sSql = sSql & " AND manChaveAux1 ='" & fSqlTexto(mmanChaveAux1) & "'"
		sSql = sSql & " AND manChaveAux2 ='" & fSqlTexto(mmanChaveAux2) & "'"
		sSql = sSql & " AND manChaveAux3 ='" & fSqlTexto(mmanChaveAux3) & "'"
		sSql = sSql & " AND manChaveAux4 ='" & fSqlTexto(mmanChaveAux4) & "'"
		
		vDset = mvarCn.Execute(sSql, , 0)
		
		If vDset.EOF Then
			mvarChaveExiste = False
			BuscaChave = False
		Else
			mvarChaveExiste = True
			BuscaChave = True
		End If
		mvarBuscaChave = True
		
' Reached both on success and through Resume from the handler, so the temporary recordset is
' closed on either path. If Execute failed, vDset is Nothing and Close is skipped.
BuscaChave_Sai: 
		If Not vDset Is Nothing Then
			vDset.Close()
		End If
		vDset = Nothing
		
		Exit Function
		
BuscaChave_err: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaChave")
		mvarBuscaChave = False
		BuscaChave = False
		Resume BuscaChave_Sai
	End Function
	
	
	''' <summary>
	''' pModo 1 requests an insert and any other value requests an update, checked against the flag
	''' from the last BuscaChave. Mode 1 with an existing key gives Retorno 15, and an update for a
	''' missing key gives 45; neither runs any SQL. For example, BuscaChave returning True followed
	''' by Salva(0) builds the UPDATE.
	''' </summary>
	Public Sub Salva(ByVal pModo As Short)
		
		Dim Modo As Short
		Dim sSql As String
		
		sSql = ""
		
		On Error GoTo Salva_err
		
		If mvarChaveExiste = False Then
			If pModo = 1 Then
				Modo = 1
			Else
				mvarRetorno = 45
				Exit Sub
			End If
		Else
			If pModo = 1 Then
				mvarRetorno = 15
				Exit Sub
			Else
				Modo = 0
			End If
		End If
		
Salva_Monta: 
		If Modo = 1 Then
			sSql = "INSERT INTO " & mvarBDEsquema & "MANAD("
			sSql = sSql & "manCodEmpresa,"
			sSql = sSql & "manChavePrincipal,"
			sSql = sSql & "manNroSequencia,"
			sSql = sSql & "manChaveAux1,"
			sSql = sSql & "manChaveAux2,"
			sSql = sSql & "manChaveAux3,"
			sSql = sSql & "manChaveAux4,"
			sSql = sSql & "manRegParte1,"
			sSql = sSql & "manRegParte2)"
			sSql = sSql & " VALUES ("
			sSql = sSql & "'" & fSqlTexto(mmanCodEmpresa) & "',"
			sSql = sSql & "'" & fSqlTexto(mmanChavePrincipal) & "',"
			sSql = sSql & mmanNroSequencia & ","
			sSql = sSql & "'" & fSqlTexto(mmanChaveAux1) & "',"
			sSql = sSql & "'" & fSqlTexto(mmanChaveAux2) & "',"
			sSql = sSql & "'" & fSqlTexto(mmanChaveAux3) & "',"
			sSql = sSql & "'" & fSqlTexto(mmanChaveAux4) & "',"
			' The payload columns go through CR_fCheckTexto instead of fSqlTexto before being
			' quoted.
			sSql = sSql & "'" & CR77Lib.oLib.CR_fCheckTexto(mmanRegParte1) & "',"
			sSql = sSql & "'" & CR77Lib.oLib.CR_fCheckTexto(mmanRegParte2) & "')"
		Else
			' The UPDATE changes only the two payload columns; the seven key columns only select
			' the row.
			sSql = "UPDATE " & mvarBDEsquema & "MANAD SET "
			sSql = sSql & "manRegParte1 ='" & CR77Lib.oLib.CR_fCheckTexto(mmanRegParte1) & "',"
			sSql = sSql & "manRegParte2 ='" & CR77Lib.oLib.CR_fCheckTexto(mmanRegParte2) & "'"
			sSql = sSql & " WHERE "
			sSql = sSql & " manCodEmpresa ='" & fSqlTexto(mmanCodEmpresa) & "'"
			sSql = sSql & " AND manChavePrincipal ='" & fSqlTexto(mmanChavePrincipal) & "'"
			sSql = sSql & " AND manNroSequencia = " & mmanNroSequencia
			sSql = sSql & " AND manChaveAux1 ='" & fSqlTexto(mmanChaveAux1) & "'"
			sSql = sSql & " AND manChaveAux2 ='" & fSqlTexto(mmanChaveAux2) & "'"
			sSql = sSql & " AND manChaveAux3 ='" & fSqlTexto(mmanChaveAux3) & "'"
			sSql = sSql & " AND manChaveAux4 ='" & fSqlTexto(mmanChaveAux4) & "'"
		End If
		
		mvarCn.Execute(sSql)
		mvarRetorno = 0
		
Salva_sai: 
		Exit Sub
		
Salva_err: 
		' When CR_TrataErros returns 4, control goes back to Salva_Monta and the same statement is
		' rebuilt and run again with the same Modo. Any other result sets Retorno to 2.
		If CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva") = 4 Then
			Resume Salva_Monta
		End If
		mvarRetorno = 2
		Resume Salva_sai
	End Sub
	
	''' <summary>
	''' Performs the same lookup as BuscaChave but without manNroSequencia, so it returns True when
	''' any sequence number exists for the other six key values. It changes no field, not even
	''' mvarChaveExiste.
	''' </summary>
	Public Function BuscaLotac() As Boolean
		
		Dim sSql As String
		Dim vDset As ADODB.Recordset
		sSql = ""
		
		'Verificando o tipo de Banco
		If mvarTipoBanco = -1 Then
			Call VBLibrary.VB6Methods.MsgBox6("oManad:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: BuscaLotac")
			Exit Function
		End If
		
		On Error GoTo BuscaLotac_err
		'Preenchendo o Recordset do banco
		sSql = "SELECT * FROM " & mvarBDEsquema & "MANAD"
		sSql = sSql & " WHERE "
		sSql = sSql & " manCodEmpresa ='" & fSqlTexto(mmanCodEmpresa) & "'"
		sSql = sSql & " AND manChavePrincipal ='" & fSqlTexto(mmanChavePrincipal) & "'"
		sSql = sSql & " AND manChaveAux1 ='" & fSqlTexto(mmanChaveAux1) & "'"
		sSql = sSql & " AND manChaveAux2 ='" & fSqlTexto(mmanChaveAux2) & "'"
		sSql = sSql & " AND manChaveAux3 ='" & fSqlTexto(mmanChaveAux3) & "'"
		sSql = sSql & " AND manChaveAux4 ='" & fSqlTexto(mmanChaveAux4) & "'"
		
		vDset = mvarCn.Execute(sSql, , 0)
		
		If vDset.EOF Then
			BuscaLotac = False
		Else
			BuscaLotac = True
		End If
		
BuscaLotac_Sai: 
		If Not vDset Is Nothing Then
			vDset.Close()
		End If
		vDset = Nothing
		
		Exit Function
		
BuscaLotac_err: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaLotac")
		BuscaLotac = False
		Resume BuscaLotac_Sai
	End Function
	
	
	''' <summary>
	''' Copies the current row into all nine key and payload fields, turning NULL into "" for text
	''' and 0 for the sequence number.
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
		
		If IsDBNull(mvarDset.Fields("manCodEmpresa").Value) = True Then
			mmanCodEmpresa = ""
		Else
			mmanCodEmpresa = CStr(mvarDset.Fields("manCodEmpresa").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("manChavePrincipal").Value) = True Then
			mmanChavePrincipal = ""
		Else
			mmanChavePrincipal = CStr(mvarDset.Fields("manChavePrincipal").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("manNroSequencia").Value) = True Then
			mmanNroSequencia = 0
		Else
			mmanNroSequencia = CInt(mvarDset.Fields("manNroSequencia").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("manChaveAux1").Value) = True Then
			mmanChaveAux1 = ""
		Else
			mmanChaveAux1 = CStr(mvarDset.Fields("manChaveAux1").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("manChaveAux2").Value) = True Then
			mmanChaveAux2 = ""
		Else
			mmanChaveAux2 = CStr(mvarDset.Fields("manChaveAux2").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("manChaveAux3").Value) = True Then
			mmanChaveAux3 = ""
		Else
			mmanChaveAux3 = CStr(mvarDset.Fields("manChaveAux3").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("manChaveAux4").Value) = True Then
			mmanChaveAux4 = ""
		Else
			mmanChaveAux4 = CStr(mvarDset.Fields("manChaveAux4").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("manRegParte1").Value) = True Then
			mmanRegParte1 = ""
		Else
			mmanRegParte1 = CStr(mvarDset.Fields("manRegParte1").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("manRegParte2").Value) = True Then
			mmanRegParte2 = ""
		Else
			mmanRegParte2 = CStr(mvarDset.Fields("manRegParte2").Value)
		End If
		
		mvarRetorno = 0
		Exit Sub
		
MoveDados_Err: 
		' A result of 5 from CR_TrataErros resumes at the statement after the failing one, so the
		' remaining columns still load. Otherwise Retorno becomes 2 and the sub ends with only the
		' fields read so far.
		If CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados") = 5 Then
			Resume Next
		End If
		mvarRetorno = 2
	End Sub
	
	
	''' <summary>
	''' Deletes all MANAD rows for CodEmpresa, whatever the other key columns hold.
	''' </summary>
	Public Sub Exclui()
		
		Dim sSql As String
		
		sSql = ""
		
		On Error GoTo Exclui_Err
		
		'Excluindo do Banco
		sSql = "DELETE FROM " & mvarBDEsquema & "MANAD"
		sSql = sSql & " WHERE "
		sSql = sSql & " manCodEmpresa ='" & fSqlTexto(mmanCodEmpresa) & "'"
		
		mvarCn.Execute(sSql)
		mvarRetorno = 0
		Exit Sub
		
Exclui_Err: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
		mvarRetorno = 2
	End Sub
	
	
	''' <summary>
	''' Errors are ignored here, so after a failed MoveNext the EOF test decides the outcome;
	''' Retorno 1 marks the end of the set.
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
	
	''' <summary>
	''' Doubles single quotes so that text keys stay inside their literals; for example, a'b becomes
	''' a''b.
	''' </summary>
	Private Function fSqlTexto(ByVal pTexto As String) As String
		fSqlTexto = Replace(pTexto, "'", "''")
	End Function
	
	Private Sub Class_Initialize_VB6()
	End Sub
	''' <summary>
	''' Errors during Close are ignored so the recordset reference is always released; the
	''' connection is left open.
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
	 mvarChaveExiste = False
	 mvarBuscaChave = False
	 mvarCn = Nothing
	 mvarDset = Nothing
	 ' -1 marks an unset database type; MontaSet, BuscaChave and BuscaLotac stop early until
	 ' TipoBanco is assigned.
	 mvarTipoBanco = -1
	 mvarBDEsquema = ""
	 mmanCodEmpresa = ""
	 mmanChavePrincipal = ""
	 mmanChaveAux1 = ""
	 mmanChaveAux2 = ""
	 mmanChaveAux3 = ""
	 mmanChaveAux4 = ""
	 mmanRegParte1 = ""
	 mmanRegParte2 = ""
	 Class_Initialize_VB6()
	End Sub
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
	 Dispose(True)
	 GC.SuppressFinalize(Me)
	End Sub
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
	 Class_Terminate_VB6()
	End Sub
End Class
