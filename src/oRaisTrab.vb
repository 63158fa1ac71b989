' Reads, inserts and deletes rows of the RAIS_TRAB table through an ADO connection, one row at a
' time, keyed by company code, branch number and person code. The caller sets the key properties,
' BD and TipoBanco first. MontaSet then runs a SELECT, keeps the recordset open and copies the
' first row into the properties through sMoveDados, and LeProximo moves on to later rows. Salva
' inserts only when RegJaExiste finds no row with the same key, and Exclui deletes by company or
' clears the table. Each method reports its outcome in Retorno instead of raising, and Dispose
' closes the open recordset.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class oRaisTrab
	Implements IDisposable
	
	'------------------------------------------------------------
	' Função: Classe que manipula a tabela RAIS_TRAB          +
	'------------------------------------------------------------
	'------------------------------------------------------------
	' Declara objeto para tratando dos dados                   +
	'------------------------------------------------------------
	
	Private mvarCn As ADODB.Connection = Nothing 'local copy
	''' <summary>
	''' Recordset opened by MontaSet and kept open so LeProximo and sMoveDados can walk it, until
	''' the next MontaSet or Dispose closes it.
	''' </summary>
	Private mvarDset As ADODB.Recordset = Nothing 'local copy
	''' <summary>
	''' Outcome code read by callers: 0 success, 1 no row found or end of data, 2 error or missing
	''' setup.
	''' </summary>
	Private mvarRetorno As Short
	Private mvarTotalSet As Boolean
	Private mvarOrdemSet As Short
	''' <summary>
	''' The value -1 means the database type was not given. MontaSet and RegJaExiste refuse to run
	''' while it stays -1.
	''' </summary>
	Private mvarTipoBanco As Short = -1
	
	'------------------------------------------------------------
	' Declaracao das variáveis dos campos da tabela            +
	'------------------------------------------------------------
	Private mratCodEmpresa As String = ""
	Private mratNroFilial As Short
	Private mratCodPessoa As Integer
	Private mratOrigem As String = ""
	
	Public Property CodEmpresa() As String
		Get
			CodEmpresa = mratCodEmpresa
		End Get
		
		Set(ByVal Value As String)
			mratCodEmpresa = Value
		End Set
	End Property
	
	Public Property NroFilial() As Short
		Get
			NroFilial = mratNroFilial
		End Get
		
		Set(ByVal Value As Short)
			mratNroFilial = Value
		End Set
	End Property
	
	Public Property CodPessoa() As Integer
		Get
			CodPessoa = mratCodPessoa
		End Get
		
		Set(ByVal Value As Integer)
			mratCodPessoa = Value
		End Set
	End Property
	
	Public Property Origem() As String
		Get
			Origem = mratOrigem
		End Get
		
		Set(ByVal Value As String)
			mratOrigem = Value
		End Set
	End Property
	
	Public Property BD() As ADODB.Connection
		Get
			BD = mvarCn
		End Get
		
		Set(ByVal Value As ADODB.Connection)
			mvarCn = Value
			' Assigning a connection also turns on mvarTotalSet.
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
	
	Public Sub MontaSet()
		
		On Error GoTo Trata_Erro
		Dim odbcSQL As String
		
		' These checks run before any SQL is built. A missing connection or database type sets
		' Retorno to 2 and leaves the old recordset untouched.
		If mvarCn Is Nothing Then
			VBLibrary.VB6Methods.MsgBox6("oRaisTrab:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		If mvarTipoBanco = -1 Then
			VBLibrary.VB6Methods.MsgBox6("oRaisTrab:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		' Closing the previous recordset before replacing it stops a second MontaSet from leaving
		' a cursor open on the connection.
		If Not mvarDset Is Nothing Then
			If mvarDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mvarDset.Close()
		End If
		mvarDset = Nothing
		mvarDset = New ADODB.Recordset
		
		'------------------------------------------
		' Montando SQL                            +
		'------------------------------------------
		odbcSQL = "SELECT * FROM RAIS_TRAB"
		odbcSQL = odbcSQL & " WHERE "
		' Doubling single quotes keeps the literal valid. For example, CodEmpresa A'B, NroFilial 3
		' and CodPessoa 42 give WHERE ratCodEmpresa ='A''B' AND ratNroFilial = 3 AND ratCodPessoa
		' = 42.
		odbcSQL = odbcSQL & " ratCodEmpresa =" & "'" & Replace(mratCodEmpresa, "'", "''") & "'"
		odbcSQL = odbcSQL & " AND ratNroFilial = " & CStr(mratNroFilial)
		odbcSQL = odbcSQL & " AND ratCodPessoa = " & CStr(mratCodPessoa)
		
		mvarDset = mvarCn.Execute(odbcSQL, , 0)
		
		' se a instrução SQL produzir erros, então sai
		If mvarDset.EOF Then
			' não existem dados
			mvarRetorno = 1
			' An empty result leaves the properties holding the key the caller set, with Retorno
			' 1.
			Exit Sub
		End If
		
		' Only the first matching row is copied here. Later rows are reached through LeProximo.
		Call sMoveDados()
		
		Exit Sub
		
Trata_Erro: 
		CR77Lib.oErr.CR_TrataErros(VB.Err.Number, VB.Err.Description, 0, "Método: MontaSet")
		mvarRetorno = 2
		Exit Sub
	End Sub
	
	''' <summary>
	''' Uses the same key filter as MontaSet but a local recordset, so the recordset MontaSet keeps
	''' open for LeProximo is left as it is.
	''' </summary>
	Public Function RegJaExiste() As Boolean
		
		On Error GoTo Trata_Erro
		Dim odbcSQL As String
		Dim dset As ADODB.Recordset
		
		If mvarTipoBanco = -1 Then
			VBLibrary.VB6Methods.MsgBox6("oRaisTrab:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: RegJaExiste")
			' Leaving here without an assignment returns the default value False.
			Exit Function
		End If
		
		'------------------------------------------
		' montando instrução SQL                          +
		'------------------------------------------
		odbcSQL = "SELECT * FROM RAIS_TRAB"
		odbcSQL = odbcSQL & " WHERE "
		odbcSQL = odbcSQL & " ratCodEmpresa =" & "'" & Replace(mratCodEmpresa, "'", "''") & "'"
		odbcSQL = odbcSQL & " AND ratNroFilial = " & CStr(mratNroFilial)
		odbcSQL = odbcSQL & " AND ratCodPessoa = " & CStr(mratCodPessoa)
		
		dset = mvarCn.Execute(odbcSQL, , 0)
		
		' se a instrução SQL produzir erros, então sai
		If dset.EOF Then
			' não existem dados
			RegJaExiste = False
			dset.Close()
			Exit Function
		Else
			RegJaExiste = True
		End If
		dset.Close()
		
		Exit Function
		
Trata_Erro: 
		CR77Lib.oErr.CR_TrataErros(VB.Err.Number, VB.Err.Description, 0, "Método: RegJaExiste")
		RegJaExiste = False
		' Any failure, including a call made with no connection, is reported as False after the
		' error is shown.
		Resume Trata_Sai
Trata_Sai: 
		Exit Function
		
	End Function
	
	Public Sub Salva()
		
		On Error GoTo Trata_Erro
		Dim odbcSQL As String
		
		' When a row with the same key already exists, nothing is written and Retorno keeps the
		' value it had before.
		If RegJaExiste() Then Exit Sub
		
		' montando SQL
		odbcSQL = "INSERT INTO RAIS_TRAB("
		odbcSQL = odbcSQL & "ratCodEmpresa,"
		odbcSQL = odbcSQL & "ratNroFilial,"
		odbcSQL = odbcSQL & "ratCodPessoa,"
		odbcSQL = odbcSQL & "ratOrigem)"
		'------------------------------------------
		' VALUES
		'------------------------------------------
		odbcSQL = odbcSQL & " VALUES ("
		odbcSQL = odbcSQL & "'" & Replace(mratCodEmpresa, "'", "''") & "',"
		odbcSQL = odbcSQL & CStr(mratNroFilial) & ","
		odbcSQL = odbcSQL & CStr(mratCodPessoa) & ","
		' Origem is stored only on insert. No method here updates an existing row.
		odbcSQL = odbcSQL & "'" & Replace(mratOrigem, "'", "''") & "')"
		
		mvarCn.Execute(odbcSQL)
		mvarRetorno = 0
		
		Exit Sub
		
Trata_Erro: 
		CR77Lib.oErr.CR_TrataErros(VB.Err.Number, VB.Err.Description, 0, "Método: Salva")
		mvarRetorno = 2
		Resume Trata_Sai
Trata_Sai: 
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Copies the current row of mvarDset into the fields, mapping database nulls to an empty
	''' string or zero.
	''' </summary>
	Private Sub sMoveDados()
		
		On Error GoTo Trata_Erro
		
		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		End If
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		If VB.IsDBNull(mvarDset.Fields("ratCodEmpresa").Value) = True Then
			mratCodEmpresa = ""
		Else 
			mratCodEmpresa = mvarDset.Fields("ratCodEmpresa").Value
		End If
		
		If VB.IsDBNull(mvarDset.Fields("ratNroFilial").Value) = True Then
			mratNroFilial = 0
		Else 
			' Option Strict Off makes the field value convert implicitly. A value outside the
			' Short range raises an error, which sets Retorno to 2.
			mratNroFilial = mvarDset.Fields("ratNroFilial").Value
		End If
		
		If VB.IsDBNull(mvarDset.Fields("ratCodPessoa").Value) = True Then
			mratCodPessoa = 0
		Else 
			mratCodPessoa = mvarDset.Fields("ratCodPessoa").Value
		End If
		
		If VB.IsDBNull(mvarDset.Fields("ratOrigem").Value) = True Then
			mratOrigem = ""
		Else 
			mratOrigem = mvarDset.Fields("ratOrigem").Value
		End If
		
		' Only a complete copy of all four columns reaches this line, so Retorno 0 means the
		' properties match the current row.
		mvarRetorno = 0
		Exit Sub
		
Trata_Erro: 
		'retorna codigo de erro
		CR77Lib.oErr.CR_TrataErros(VB.Err.Number, VB.Err.Description, 0, "Método: MoveDados")
		mvarRetorno = 2
		Exit Sub
	End Sub
	
	''' <summary>
	''' A pModo of 0 deletes every row of the current company across all branches and persons. Any
	''' other value deletes every row in RAIS_TRAB.
	''' </summary>
	Public Sub Exclui(ByVal pModo As Short)

        On Error GoTo Trata_Erro
        Dim odbcSQL As String

        ' montando instrução SQL
        odbcSQL = "DELETE FROM RAIS_TRAB"
        If pModo = 0 Then
            odbcSQL = odbcSQL & " WHERE ratCodEmpresa =" & "'" & Replace(mratCodEmpresa, "'", "''") & "'"
        End If

        mvarCn.Execute(odbcSQL)
        mvarRetorno = 0

        Exit Sub

Trata_Erro:
        CR77Lib.oErr.CR_TrataErros(VB.Err.Number, VB.Err.Description, 0, "Método: Exclui")
        mvarRetorno = 2
        Exit Sub

    End Sub

    ''' <summary>
    ''' Must follow a successful MontaSet. Each call advances one row and refreshes the properties,
    ''' until Retorno becomes 1 at end of data.
    ''' </summary>
    Public Sub LeProximo()

        ' Errors here are suppressed rather than reported, so a failure while moving can leave
        ' Retorno unchanged.
        On Error Resume Next

        If mvarDset Is Nothing Then
            mvarRetorno = 1
        Else
            mvarDset.MoveNext()
            If mvarDset.EOF Then
                mvarRetorno = 1
            Else
                Call sMoveDados()
            End If
        End If

        Exit Sub

    End Sub

    Private Sub Class_Initialize_VB6()

    End Sub
	
	''' <summary>
	''' Errors are ignored during cleanup so that disposal always reaches the release of the
	''' recordset reference.
	''' </summary>
	Private Sub Class_Terminate_VB6()
		
		On Error Resume Next
		If Not mvarDset Is Nothing Then
			If mvarDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mvarDset.Close()
		End If
		mvarDset = Nothing
		
		Exit Sub
	End Sub
	
	Public Sub New()
    MyBase.New()
    Class_Initialize_VB6()
  End Sub

  Public Overloads Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    ' The disposing flag is not examined; both Dispose paths run the same recordset cleanup.
    Class_Terminate_VB6()
  End Sub
End Class
