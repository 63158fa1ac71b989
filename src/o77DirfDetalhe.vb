' Keeps one row of the DIRF_DETALHE table in private fields, exposes each column as a property,
' and reads, inserts, updates and deletes rows through an ADODB connection supplied by the caller.
' Read and save statements are written with typed markers and passed to CR77Lib.oSQL.CR_Traduz,
' and the text in CR_SQLGerado is what gets executed; delete statements are sent as plain SQL.
' Callers set BDConexao and BDClasse first. To walk rows they then call MontaSet followed by
' repeated LeProximo calls; to write one row they call BuscaChave followed by Salva. Most outcomes
' are reported through Retorno: 0 for success, 1 when no row is available, 2 on error.
Option Strict Off
Option Explicit On
Class o77DirfDetalhe
	Implements System.IDisposable

	Const ctObj As String = "o77DirfDetalhe"
	
	''' <summary>
	''' Set by BuscaChave to whether a row with the full key exists; Salva uses it to choose between
	''' INSERT and UPDATE.
	''' </summary>
	Private mChaveExiste As Boolean = False
	''' <summary>
	''' True only after BuscaChave completes a lookup, and Salva refuses to run while it is False,
	''' so BuscaChave must be called first. It is cleared at the start of each BuscaChave call but
	''' never by Salva.
	''' </summary>
	Private mBuscaChave As Boolean = False
	Private mCnx As ADODB.Connection = Nothing
	''' <summary>
	''' Recordset from the last MontaSet, kept open so LeProximo can advance through it; sMoveDados
	''' copies its current row into the fields.
	''' </summary>
	Private mDset As ADODB.Recordset = Nothing
	''' <summary>
	''' Outcome code read through Retorno: 0 success, 1 no row (empty result or end of recordset), 2
	''' error. Each early exit sets it itself, while BuscaChave leaves it unchanged.
	''' </summary>
	Private mRetorno As Short
	''' <summary>
	''' When True, MontaSet fetches every row matching the four leading key columns, ordered by
	''' dependent; when False, it fetches only the row matching the full seven-column key. Setting
	''' BDConexao turns it on, so TotalSet must be assigned after BDConexao to get the single-row
	''' form.
	''' </summary>
	Private mTotalSet As Boolean
	Private mOrdemSet As Short
	''' <summary>
	''' -1 means no value has been given through BDClasse; MontaSet and BuscaChave stop with error
	''' 1020 while it stays -1. Its other values are not read here.
	''' </summary>
	Private mTipoBanco As Short = -1
	
	'--- database field holders - un-encrypted
	
	Private mdrfCodEmpresa As String = "" 'String(5)
	Private mdrfNroFilial As Short 'SmallInt
	Private mdrfCodRetencao As String = "" 'String(3)
	Private mdrfTipoPessoa As Short 'SmallInt
	Private mdrfIdentificacao As String = "" 'String(12)
	Private mdrfCodPessoa As Integer 'Integer
	Private mdrfNroMatrExterno As Integer 'Integer
	Private mdrfNomeBenef As String = "" 'String(40)
	Private mdrfTpDet As Short 'SmallInt
	Private mdrfNrRRA As Short 'SmallInt
	Private mdrfNrOcr As Short 'SmallInt
	Private mdrfDepCPF As String = "" 'String(14)
	''' <summary>
	''' Holds either a date from the database or the empty string that sMoveDados stores for a NULL
	''' column; Salva turns blank (insert) or non-date (update) values into SQL NULL.
	''' </summary>
	Private mdrfDepDtNascto As Object 'DateTime
	Private mdrfDepNome As String = "" 'String(40)
	Private mdrfDepRelacao As String = "" 'String(40)
	Private mdrfRTPA01 As Double 'Money
	Private mdrfRTPA02 As Double 'Money
	Private mdrfRTPA03 As Double 'Money
	Private mdrfRTPA04 As Double 'Money
	Private mdrfRTPA05 As Double 'Money
	Private mdrfRTPA06 As Double 'Money
	Private mdrfRTPA07 As Double 'Money
	Private mdrfRTPA08 As Double 'Money
	Private mdrfRTPA09 As Double 'Money
	Private mdrfRTPA10 As Double 'Money
	Private mdrfRTPA11 As Double 'Money
	Private mdrfRTPA12 As Double 'Money
	Private mdrfRTPA13 As Double 'Money
	Private mdrfRTPA14 As Double 'Money
	
	''' <summary>
	''' When 1, MontaSet also filters on drfNrRRA in the total-set form; any other value leaves that
	''' filter out.
	''' </summary>
	Private mFltrNrRRA As Short
	
	Public Property CodEmpresa() As String
		Get
			CodEmpresa = mdrfCodEmpresa
		End Get
		Set(ByVal Value As String)
			mdrfCodEmpresa = Value
		End Set
	End Property
	
	
	Public Property NroFilial() As Short
		Get
			NroFilial = mdrfNroFilial
		End Get
		Set(ByVal Value As Short)
			mdrfNroFilial = Value
		End Set
	End Property
	
	
	Public Property CodRetencao() As String
		Get
			CodRetencao = mdrfCodRetencao
		End Get
		Set(ByVal Value As String)
			mdrfCodRetencao = Value
		End Set
	End Property
	
	
	Public Property TipoPessoa() As Short
		Get
			TipoPessoa = mdrfTipoPessoa
		End Get
		Set(ByVal Value As Short)
			mdrfTipoPessoa = Value
		End Set
	End Property
	
	
	Public Property Identificacao() As String
		Get
			Identificacao = mdrfIdentificacao
		End Get
		Set(ByVal Value As String)
			mdrfIdentificacao = Value
		End Set
	End Property
	
	
	''' <summary>
	''' The Integer input is stored in a Short field, so a value outside the Short range raises an
	''' overflow error on assignment.
	''' </summary>
	Public WriteOnly Property FltrNrRRA() As Integer
		Set(ByVal Value As Integer)
			mFltrNrRRA = Value
		End Set
	End Property
	
	
	'--- Atributos de tabela
	
	Public Property CodPessoa() As Integer
		Get
			CodPessoa = mdrfCodPessoa
		End Get
		Set(ByVal Value As Integer)
			mdrfCodPessoa = Value
		End Set
	End Property
	
	
	Public Property NroMatrExterno() As Integer
		Get
			NroMatrExterno = mdrfNroMatrExterno
		End Get
		Set(ByVal Value As Integer)
			mdrfNroMatrExterno = Value
		End Set
	End Property
	
	
	Public Property NomeBenef() As String
		Get
			NomeBenef = mdrfNomeBenef
		End Get
		Set(ByVal Value As String)
			mdrfNomeBenef = Value
		End Set
	End Property
	
	
	Public Property TpDet() As Short
		Get
			TpDet = mdrfTpDet
		End Get
		Set(ByVal Value As Short)
			mdrfTpDet = Value
		End Set
	End Property
	
	
	Public Property NrRRA() As Short
		Get
			NrRRA = mdrfNrRRA
		End Get
		Set(ByVal Value As Short)
			mdrfNrRRA = Value
		End Set
	End Property
	
	
	Public Property NrOcr() As Short
		Get
			NrOcr = mdrfNrOcr
		End Get
		Set(ByVal Value As Short)
			mdrfNrOcr = Value
		End Set
	End Property
	
	
	Public Property DepCPF() As String
		Get
			DepCPF = mdrfDepCPF
		End Get
		Set(ByVal Value As String)
			mdrfDepCPF = Value
		End Set
	End Property
	
	
	Public Property DepDtNascto() As Object
		Get
			DepDtNascto = mdrfDepDtNascto
		End Get
		Set(ByVal Value As Object)
			mdrfDepDtNascto = Value
		End Set
	End Property
	
	
	Public Property DepNome() As String
		Get
			DepNome = mdrfDepNome
		End Get
		Set(ByVal Value As String)
			mdrfDepNome = Value
		End Set
	End Property
	
	
	Public Property DepRelacao() As String
		Get
			DepRelacao = mdrfDepRelacao
		End Get
		Set(ByVal Value As String)
			mdrfDepRelacao = Value
		End Set
	End Property
	
	
	Public Property RTPA01() As Double
		Get
			RTPA01 = mdrfRTPA01
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA01 = Value
		End Set
	End Property
	
	
	Public Property RTPA02() As Double
		Get
			RTPA02 = mdrfRTPA02
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA02 = Value
		End Set
	End Property
	
	
	Public Property RTPA03() As Double
		Get
			RTPA03 = mdrfRTPA03
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA03 = Value
		End Set
	End Property
	
	
	Public Property RTPA04() As Double
		Get
			RTPA04 = mdrfRTPA04
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA04 = Value
		End Set
	End Property
	
	
	Public Property RTPA05() As Double
		Get
			RTPA05 = mdrfRTPA05
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA05 = Value
		End Set
	End Property
	
	
	Public Property RTPA06() As Double
		Get
			RTPA06 = mdrfRTPA06
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA06 = Value
		End Set
	End Property
	
	
	Public Property RTPA07() As Double
		Get
			RTPA07 = mdrfRTPA07
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA07 = Value
		End Set
	End Property
	
	
	Public Property RTPA08() As Double
		Get
			RTPA08 = mdrfRTPA08
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA08 = Value
		End Set
	End Property
	
	
	Public Property RTPA09() As Double
		Get
			RTPA09 = mdrfRTPA09
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA09 = Value
		End Set
	End Property
	
	
	Public Property RTPA10() As Double
		Get
			RTPA10 = mdrfRTPA10
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA10 = Value
		End Set
	End Property
	
	
	Public Property RTPA11() As Double
		Get
			RTPA11 = mdrfRTPA11
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA11 = Value
		End Set
	End Property
	
	
	Public Property RTPA12() As Double
		Get
			RTPA12 = mdrfRTPA12
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA12 = Value
		End Set
	End Property
	
	
	Public Property RTPA13() As Double
		Get
			RTPA13 = mdrfRTPA13
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA13 = Value
		End Set
	End Property
	
	
	Public Property RTPA14() As Double
		Get
			RTPA14 = mdrfRTPA14
		End Get
		Set(ByVal Value As Double)
			mdrfRTPA14 = Value
		End Set
	End Property
	
	
	'-- Propriedades
	
	Public Property BDConexao() As ADODB.Connection
		Get
			BDConexao = mCnx
		End Get
		Set(ByVal Value As ADODB.Connection)
			' The field ends up referencing the caller's connection object. This setter also sets
			' mTotalSet to True, overriding any earlier TotalSet.
			mCnx = New ADODB.Connection
			mCnx = Value
			mTotalSet = True
		End Set
	End Property
	Public ReadOnly Property Retorno() As Short
		Get
			Retorno = mRetorno
		End Get
	End Property
	''' <summary>
	''' Only MontaSet reads this flag; assign it after BDConexao, whose setter forces it back to
	''' True.
	''' </summary>
	Public WriteOnly Property TotalSet() As Boolean
		Set(ByVal Value As Boolean)
			mTotalSet = Value
		End Set
	End Property
	
	
	''' <summary>
	''' Any value other than -1 satisfies the precondition checked by MontaSet and BuscaChave.
	''' </summary>
	Public WriteOnly Property BDClasse() As Short
		Set(ByVal Value As Short)
			mTipoBanco = Value
		End Set
	End Property
	
	Public WriteOnly Property OrdemSet() As Short
		Set(ByVal Value As Short)
			mOrdemSet = Value
		End Set
	End Property
	
	''' <summary>
	''' Runs a SELECT on DIRF_DETALHE built from the current key fields, keeps the recordset in
	''' mDset and loads its first row into the fields. Retorno becomes 0 when a row was loaded and 1
	''' when none matched. It becomes 2 on a missing connection, a missing BDClasse, a translation
	''' failure or a runtime error.
	''' </summary>
	Public Sub MontaSet()
		On Error GoTo ErrorHandler
		
		Dim wSQL As String
		Dim oSQL As CRSql80.CRSql
		wSQL = ""
		
		If mCnx Is Nothing Then
			CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: MontaSet", 1)
			mRetorno = 2
			Exit Sub
		End If
		
		If mTipoBanco = -1 Then
			CR77Lib.oErr.CR_ExibeErros(1020, "", 16, "Método: MontaSet", 1)
			mRetorno = 2
			Exit Sub
		End If
		
		' Drops the reference to any earlier recordset before the new query runs, so LeProximo
		' always walks the latest result.
		mDset = Nothing
		mDset = New ADODB.Recordset
		wSQL = "SELECT * FROM DIRF_DETALHE"
		
		wSQL = wSQL & " WHERE "
		
		' Text values go inside $[...], small integers after %, money after # and dates after @.
		' CR_Traduz receives this marked text, and CR_SQLGerado supplies the statement actually
		' executed.
		wSQL = wSQL & " drfCodEmpresa =$[" & mdrfCodEmpresa & "]"
		wSQL = wSQL & " AND drfNroFilial = %" & mdrfNroFilial
		wSQL = wSQL & " AND drfCodRetencao =$[" & mdrfCodRetencao & "]"
		wSQL = wSQL & " AND drfIdentificacao =$[" & mdrfIdentificacao & "]"
		' With FltrNrRRA = 1 and mTotalSet False, the drfNrRRA condition appears twice with the
		' same value, which does not change the result.
		If mFltrNrRRA = 1 Then
			wSQL = wSQL & " AND drfNrRRA = %" & mdrfNrRRA
		End If
		
		' Example: after BDConexao with TotalSet left True, the WHERE keeps only the
		' drfCodEmpresa, drfNroFilial, drfCodRetencao and drfIdentificacao tests and appends ORDER
		' BY drfDepCPF, drfDepDtNascto. With TotalSet False it instead adds drfTpDet, drfNrRRA and
		' drfNrOcr, the same full key used by BuscaChave and Salva.
		If Not mTotalSet Then
			wSQL = wSQL & " AND drfTpDet = %" & mdrfTpDet
			wSQL = wSQL & " AND drfNrRRA = %" & mdrfNrRRA
			wSQL = wSQL & " AND drfNrOcr = %" & mdrfNrOcr
		Else
			wSQL = wSQL & " ORDER BY drfDepCPF, drfDepDtNascto ASC"
		End If
		
		oSQL = CR77Lib.oSQL
		
		' When translation fails, the error shows the message plus the generated text, and nothing
		' is executed.
		If oSQL.CR_Traduz(wSQL, False) Then
			mDset = mCnx.Execute(oSQL.CR_SQLGerado, , 0)
		Else
			CR77Lib.oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
			mRetorno = 2
			Exit Sub
		End If
		oSQL = Nothing
		
		' An empty result leaves the fields as they were before the call, so the caller must check
		' Retorno for 1 before reading properties.
		If mDset.EOF Then
			mRetorno = 1
			Exit Sub
		End If
		
		' sMoveDados sets Retorno to 0 when the copy succeeds.
		Call sMoveDados()
		
		Exit Sub
		
ErrorHandler: 
		CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MontaSet", 0)
		mRetorno = 2
		
	End Sub
	
	''' <summary>
	''' Checks whether a row with the full seven-column key held in the fields exists, storing the
	''' answer in mChaveExiste and setting mBuscaChave so Salva may run. It returns False both when
	''' the row is absent and on any failure; only mBuscaChave tells the two apart, and Retorno is
	''' not touched. The found row's values are not copied into the fields.
	''' </summary>
	Public Function BuscaChave() As Boolean
		On Error GoTo ErrorHandler
		
		Dim wSQL As String
		Dim wRset As ADODB.Recordset
		Dim oSQL As CRSql80.CRSql
		
		wSQL = ""
		mBuscaChave = False
		BuscaChave = False
		
		If mCnx Is Nothing Then
			CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: BuscaChave", 1)
			BuscaChave = False
			Exit Function
		End If
		
		If mTipoBanco = -1 Then
			CR77Lib.oErr.CR_ExibeErros(1020, "", 16, "Método: BuscaChave", 1)
			BuscaChave = False
			Exit Function
		End If
		
		wSQL = "SELECT * FROM DIRF_DETALHE"
		
		wSQL = wSQL & " WHERE "
		
		wSQL = wSQL & " drfCodEmpresa =$[" & mdrfCodEmpresa & "]"
		wSQL = wSQL & " AND drfNroFilial = %" & mdrfNroFilial
		wSQL = wSQL & " AND drfCodRetencao =$[" & mdrfCodRetencao & "]"
		wSQL = wSQL & " AND drfIdentificacao =$[" & mdrfIdentificacao & "]"
		
		wSQL = wSQL & " AND drfTpDet = %" & mdrfTpDet
		wSQL = wSQL & " AND drfNrRRA = %" & mdrfNrRRA
		wSQL = wSQL & " AND drfNrOcr = %" & mdrfNrOcr
		
		oSQL = CR77Lib.oSQL
		
		If oSQL.CR_Traduz(wSQL, False) Then
			wRset = mCnx.Execute(oSQL.CR_SQLGerado, , 0)
		Else
			CR77Lib.oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: BuscaChave", 0)
			' Jumping to ExitProc leaves mBuscaChave False, so a following Salva is refused.
			GoTo ExitProc
		End If
		oSQL = Nothing
		
		If wRset.EOF Then
			mChaveExiste = False
			BuscaChave = False
		Else
			mChaveExiste = True
			BuscaChave = True
		End If
		
		mBuscaChave = True
		
ExitProc: 
		' Releases the lookup recordset on every exit path, including after the error handler
		' resumes here.
		wRset = Nothing
		Exit Function
		
ErrorHandler: 
		CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: BuscaChave", 0)
		mBuscaChave = False
		BuscaChave = False
		Resume ExitProc
		
	End Function
	
	''' <summary>
	''' Writes the fields to DIRF_DETALHE. pModo 1 inserts and requires BuscaChave to have found no
	''' row; any other pModo updates and requires the row to exist. A mismatch reports error 45
	''' (update of a missing row) or 15 (insert of an existing row) and sets Retorno to 2; success
	''' sets Retorno to 0.
	''' </summary>
	Public Sub Salva(ByVal pModo As Short)
		
		On Error GoTo ErrorHandler
		
		Dim wSQL As String
		Dim oSQL As CRSql80.CRSql
		
		wSQL = ""
		
		' mBuscaChave and mChaveExiste are not changed by this method, so after an insert they
		' still describe what the last BuscaChave saw.
		If Not mBuscaChave Then
			CR77Lib.oErr.CR_ExibeErros(1024, "", 16, "Método: Salva", 1)
			mRetorno = 2
			Exit Sub
		End If
		
		Dim SqlInsert As Short ' 1 = Insert em SQL, 0 = Update em SQL
		
		If Not mChaveExiste Then
			If pModo = 1 Then
				SqlInsert = 1
			Else
				CR77Lib.oErr.CR_ExibeErros(45, "", 16, "Método: Salva", 0)
				mRetorno = 2
				Exit Sub
			End If
		Else
			If pModo = 1 Then
				CR77Lib.oErr.CR_ExibeErros(15, "", 16, "Método: Salva", 0)
				mRetorno = 2
				Exit Sub
			Else
				SqlInsert = 0
			End If
		End If
		
' Reached both from the checks above and from the error handler when a retry is chosen, so the
' statement is rebuilt from the current fields before it runs again.
ProseguirSalvar: 
		If SqlInsert = 1 Then
			wSQL = "INSERT INTO DIRF_DETALHE("
			wSQL = wSQL & "drfCodEmpresa,"
			wSQL = wSQL & "drfNroFilial,"
			wSQL = wSQL & "drfCodRetencao,"
			wSQL = wSQL & "drfTipoPessoa,"
			wSQL = wSQL & "drfIdentificacao,"
			wSQL = wSQL & "drfCodPessoa,"
			wSQL = wSQL & "drfNroMatrExterno,"
			wSQL = wSQL & "drfNomeBenef,"
			wSQL = wSQL & "drfTpDet,"
			wSQL = wSQL & "drfNrRRA,"
			wSQL = wSQL & "drfNrOcr,"
			wSQL = wSQL & "drfDepCPF,"
			wSQL = wSQL & "drfDepDtNascto,"
			wSQL = wSQL & "drfDepNome,"
			wSQL = wSQL & "drfDepRelacao,"
			wSQL = wSQL & "drfRTPA01,"
			wSQL = wSQL & "drfRTPA02,"
			wSQL = wSQL & "drfRTPA03,"
			wSQL = wSQL & "drfRTPA04,"
			wSQL = wSQL & "drfRTPA05,"
			wSQL = wSQL & "drfRTPA06,"
			wSQL = wSQL & "drfRTPA07,"
			wSQL = wSQL & "drfRTPA08,"
			wSQL = wSQL & "drfRTPA09,"
			wSQL = wSQL & "drfRTPA10,"
			wSQL = wSQL & "drfRTPA11,"
			wSQL = wSQL & "drfRTPA12,"
			wSQL = wSQL & "drfRTPA13,"
			wSQL = wSQL & "drfRTPA14)"
			wSQL = wSQL & " VALUES ("
			'-- CHAVE
			wSQL = wSQL & "$[" & mdrfCodEmpresa & "],"
			wSQL = wSQL & "%" & mdrfNroFilial & ","
			wSQL = wSQL & "$[" & mdrfCodRetencao & "],"
			wSQL = wSQL & "%" & mdrfTipoPessoa & ","
			wSQL = wSQL & "$[" & mdrfIdentificacao & "],"
			wSQL = wSQL & "%" & mdrfCodPessoa & ","
			wSQL = wSQL & "%" & mdrfNroMatrExterno & ","
			wSQL = wSQL & "$[" & mdrfNomeBenef & "],"
			wSQL = wSQL & "%" & mdrfTpDet & ","
			wSQL = wSQL & "%" & mdrfNrRRA & ","
			wSQL = wSQL & "%" & mdrfNrOcr & ","
			wSQL = wSQL & "$[" & mdrfDepCPF & "],"
			' A blank DepDtNascto, such as the "" that sMoveDados stores for NULL, is inserted as
			' SQL NULL. Any other value is sent after @ without a date check.
			If Trim(mdrfDepDtNascto) = "" Then
				wSQL = wSQL & "NULL,"
			Else
				wSQL = wSQL & ("@" & mdrfDepDtNascto & ",")
			End If
			wSQL = wSQL & "$[" & mdrfDepNome & "],"
			wSQL = wSQL & "$[" & mdrfDepRelacao & "],"
			wSQL = wSQL & "#" & mdrfRTPA01 & ","
			wSQL = wSQL & "#" & mdrfRTPA02 & ","
			wSQL = wSQL & "#" & mdrfRTPA03 & ","
			wSQL = wSQL & "#" & mdrfRTPA04 & ","
			wSQL = wSQL & "#" & mdrfRTPA05 & ","
			wSQL = wSQL & "#" & mdrfRTPA06 & ","
			wSQL = wSQL & "#" & mdrfRTPA07 & ","
			wSQL = wSQL & "#" & mdrfRTPA08 & ","
			wSQL = wSQL & "#" & mdrfRTPA09 & ","
			wSQL = wSQL & "#" & mdrfRTPA10 & ","
			wSQL = wSQL & "#" & mdrfRTPA11 & ","
			wSQL = wSQL & "#" & mdrfRTPA12 & ","
			wSQL = wSQL & "#" & mdrfRTPA13 & ","
			wSQL = wSQL & "#" & mdrfRTPA14 & ")"
		Else
			' The seven key columns appear only in the WHERE and never in the SET list, so an
			' update cannot change a row's key.
			wSQL = "UPDATE DIRF_DETALHE SET "
			wSQL = wSQL & "drfTipoPessoa = %" & mdrfTipoPessoa & ","
			wSQL = wSQL & "drfCodPessoa = %" & mdrfCodPessoa & ","
			wSQL = wSQL & "drfNroMatrExterno = %" & mdrfNroMatrExterno & ","
			wSQL = wSQL & "drfNomeBenef =$[" & mdrfNomeBenef & "],"
			wSQL = wSQL & "drfDepCPF =$[" & mdrfDepCPF & "],"
			' Unlike the insert branch, the update writes NULL for any value that IsDate6 rejects.
			' Example: "" becomes NULL in both branches, but "abc" is sent after @ by an insert
			' and becomes NULL on update.
			If Not VBLibrary.VB6Methods.IsDate6((mdrfDepDtNascto)) Then
				wSQL = wSQL & "drfDepDtNascto = NULL,"
			Else
				wSQL = wSQL & ("drfDepDtNascto = @" & mdrfDepDtNascto & ",")
			End If
			wSQL = wSQL & "drfDepNome =$[" & mdrfDepNome & "],"
			wSQL = wSQL & "drfDepRelacao =$[" & mdrfDepRelacao & "],"
			wSQL = wSQL & "drfRTPA01 = #" & mdrfRTPA01 & ","
			wSQL = wSQL & "drfRTPA02 = #" & mdrfRTPA02 & ","
			wSQL = wSQL & "drfRTPA03 = #" & mdrfRTPA03 & ","
			wSQL = wSQL & "drfRTPA04 = #" & mdrfRTPA04 & ","
			wSQL = wSQL & "drfRTPA05 = #" & mdrfRTPA05 & ","
			wSQL = wSQL & "drfRTPA06 = #" & mdrfRTPA06 & ","
			wSQL = wSQL & "drfRTPA07 = #" & mdrfRTPA07 & ","
			wSQL = wSQL & "drfRTPA08 = #" & mdrfRTPA08 & ","
			wSQL = wSQL & "drfRTPA09 = #" & mdrfRTPA09 & ","
			wSQL = wSQL & "drfRTPA10 = #" & mdrfRTPA10 & ","
			wSQL = wSQL & "drfRTPA11 = #" & mdrfRTPA11 & ","
			wSQL = wSQL & "drfRTPA12 = #" & mdrfRTPA12 & ","
			wSQL = wSQL & "drfRTPA13 = #" & mdrfRTPA13 & ","
			wSQL = wSQL & "drfRTPA14 = #" & mdrfRTPA14
			
			wSQL = wSQL & " WHERE "
			wSQL = wSQL & " drfCodEmpresa =$[" & mdrfCodEmpresa & "]"
			wSQL = wSQL & " AND drfNroFilial = %" & mdrfNroFilial
			wSQL = wSQL & " AND drfCodRetencao =$[" & mdrfCodRetencao & "]"
			wSQL = wSQL & " AND drfIdentificacao =$[" & mdrfIdentificacao & "]"
			
			wSQL = wSQL & " AND drfTpDet = %" & mdrfTpDet
			wSQL = wSQL & " AND drfNrRRA = %" & mdrfNrRRA
			wSQL = wSQL & " AND drfNrOcr = %" & mdrfNrOcr
		End If
		
		oSQL = CR77Lib.oSQL
		
		If oSQL.CR_Traduz(wSQL, False) Then
			mCnx.Execute(oSQL.CR_SQLGerado)
		Else
			CR77Lib.oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Método: Salva", 0)
			mRetorno = 2
			Exit Sub
		End If
		oSQL = Nothing
		
		mRetorno = 0
		
ExitProc: 
		Exit Sub
		
ErrorHandler: 
		Dim tmpShort5 As Short
		' The value returned by CR_ExibeErros decides the path. A return of 4 resumes at
		' ProseguirSalvar to rebuild and retry the whole statement; anything else sets Retorno to
		' 2 and leaves.
		tmpShort5 = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: Salva", 0)
		If tmpShort5 = 4 Then
			Resume ProseguirSalvar
		End If
		mRetorno = 2
		Resume ExitProc
		
	End Sub
	
	''' <summary>
	''' Copies the current row of mDset into the fields, turning NULL text columns into "" and NULL
	''' numeric columns into 0. Retorno is 1 when there is no recordset or it is at its end, 0 after
	''' a full copy and 2 on error. An error partway leaves the fields copied before it already
	''' overwritten.
	''' </summary>
	Private Sub sMoveDados()
		
		On Error GoTo ErrorHandler
		
		If mDset Is Nothing Then
			mRetorno = 1
			Exit Sub
		End If
		
		If mDset.EOF Then
			mRetorno = 1
			Exit Sub
		End If
		
		If IsDBNull(mDset.Fields("drfCodEmpresa").Value) Then
			mdrfCodEmpresa = ""
		Else
			mdrfCodEmpresa = mDset.Fields("drfCodEmpresa").Value
		End If
		
		If IsDBNull(mDset.Fields("drfNroFilial").Value) Then
			mdrfNroFilial = 0
		Else
			mdrfNroFilial = mDset.Fields("drfNroFilial").Value
		End If
		
		If IsDBNull(mDset.Fields("drfCodRetencao").Value) Then
			mdrfCodRetencao = ""
		Else
			mdrfCodRetencao = mDset.Fields("drfCodRetencao").Value
		End If
		
		If IsDBNull(mDset.Fields("drfTipoPessoa").Value) Then
			mdrfTipoPessoa = 0
		Else
			mdrfTipoPessoa = mDset.Fields("drfTipoPessoa").Value
		End If
		
		If IsDBNull(mDset.Fields("drfIdentificacao").Value) Then
			mdrfIdentificacao = ""
		Else
			mdrfIdentificacao = mDset.Fields("drfIdentificacao").Value
		End If
		
		If IsDBNull(mDset.Fields("drfCodPessoa").Value) Then
			mdrfCodPessoa = 0
		Else
			mdrfCodPessoa = mDset.Fields("drfCodPessoa").Value
		End If
		
		If IsDBNull(mDset.Fields("drfNroMatrExterno").Value) Then
			mdrfNroMatrExterno = 0
		Else
			mdrfNroMatrExterno = mDset.Fields("drfNroMatrExterno").Value
		End If
		
		If IsDBNull(mDset.Fields("drfNomeBenef").Value) Then
			mdrfNomeBenef = ""
		Else
			mdrfNomeBenef = mDset.Fields("drfNomeBenef").Value
		End If
		
		If IsDBNull(mDset.Fields("drfTpDet").Value) Then
			mdrfTpDet = 0
		Else
			mdrfTpDet = mDset.Fields("drfTpDet").Value
		End If
		
		If IsDBNull(mDset.Fields("drfNrRRA").Value) Then
			mdrfNrRRA = 0
		Else
			mdrfNrRRA = mDset.Fields("drfNrRRA").Value
		End If
		
		If IsDBNull(mDset.Fields("drfNrOcr").Value) Then
			mdrfNrOcr = 0
		Else
			mdrfNrOcr = mDset.Fields("drfNrOcr").Value
		End If
		
		If IsDBNull(mDset.Fields("drfDepCPF").Value) Then
			mdrfDepCPF = ""
		Else
			mdrfDepCPF = mDset.Fields("drfDepCPF").Value
		End If
		
		If IsDBNull(mDset.Fields("drfDepDtNascto").Value) Then
			mdrfDepDtNascto = ""
		Else
			mdrfDepDtNascto = mDset.Fields("drfDepDtNascto").Value
		End If
		
		If IsDBNull(mDset.Fields("drfDepNome").Value) Then
			mdrfDepNome = ""
		Else
			mdrfDepNome = mDset.Fields("drfDepNome").Value
		End If
		
		If IsDBNull(mDset.Fields("drfDepRelacao").Value) Then
			mdrfDepRelacao = ""
		Else
			mdrfDepRelacao = mDset.Fields("drfDepRelacao").Value
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA01").Value) Then
			mdrfRTPA01 = 0#
		Else
			' Money columns go through CR_fFormataValor before being stored as Double; a NULL
			' gives 0 without that call.
			mdrfRTPA01 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA01").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA02").Value) Then
			mdrfRTPA02 = 0#
		Else
			mdrfRTPA02 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA02").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA03").Value) Then
			mdrfRTPA03 = 0#
		Else
			mdrfRTPA03 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA03").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA04").Value) Then
			mdrfRTPA04 = 0#
		Else
			mdrfRTPA04 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA04").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA05").Value) Then
			mdrfRTPA05 = 0#
		Else
			mdrfRTPA05 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA05").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA06").Value) Then
			mdrfRTPA06 = 0#
		Else
			mdrfRTPA06 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA06").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA07").Value) Then
			mdrfRTPA07 = 0#
		Else
			mdrfRTPA07 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA07").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA08").Value) Then
			mdrfRTPA08 = 0#
		Else
			mdrfRTPA08 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA08").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA09").Value) Then
			mdrfRTPA09 = 0#
		Else
			mdrfRTPA09 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA09").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA10").Value) Then
			mdrfRTPA10 = 0#
		Else
			mdrfRTPA10 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA10").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA11").Value) Then
			mdrfRTPA11 = 0#
		Else
			mdrfRTPA11 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA11").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA12").Value) Then
			mdrfRTPA12 = 0#
		Else
			mdrfRTPA12 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA12").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA13").Value) Then
			mdrfRTPA13 = 0#
		Else
			mdrfRTPA13 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA13").Value)
		End If
		
		If IsDBNull(mDset.Fields("drfRTPA14").Value) Then
			mdrfRTPA14 = 0#
		Else
			mdrfRTPA14 = CR77Lib.oLib.CR_fFormataValor(mDset.Fields("drfRTPA14").Value)
		End If
		
		mRetorno = 0
		Exit Sub
		
ErrorHandler: 
		CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: MoveDados", 0)
		mRetorno = 2
		
	End Sub
	
	
	
	''' <summary>
	''' Deletes with a plain SQL string sent straight to the connection, without CR_Traduz; single
	''' quotes in text values are doubled so they stay inside the literals, e.g. CodEmpresa "A'B"
	''' becomes 'A''B'. pModo 1 also matches drfNroFilial, drfCodRetencao and drfIdentificacao. Any
	''' other pModo deletes every row with the same drfCodEmpresa.
	''' </summary>
	Public Sub Exclui(ByVal pModo As Short)
		
		Dim wSQL As String
		
		wSQL = ""
		
		On Error GoTo ErrorHandler
		
		wSQL = "DELETE FROM DIRF_DETALHE"
		
		wSQL = wSQL & " WHERE "
		wSQL = wSQL & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
		
		If pModo = 1 Then
			wSQL = wSQL & " AND drfNroFilial = " & mdrfNroFilial
			wSQL = wSQL & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
			wSQL = wSQL & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
		End If
		
		' mCnx is not checked first, so a missing connection raises an error that the handler
		' turns into Retorno 2.
		mCnx.Execute(wSQL)
		
		mRetorno = 0
		
		Exit Sub
		
ErrorHandler: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui Detalhe")
		mRetorno = 2
		
	End Sub
	
	
	''' <summary>
	''' Removes every row of DIRF_DETALHE whatever the fields hold; Retorno is 0 on success and 2 on
	''' error.
	''' </summary>
	Public Sub ExcluiGeral()
		
		Dim wSQL As String
		
		wSQL = ""
		
		On Error GoTo ErrorHandler
		
		wSQL = "DELETE FROM DIRF_DETALHE"
		
		mCnx.Execute(wSQL)
		
		mRetorno = 0
		
		Exit Sub
		
ErrorHandler: 
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ExcluiGeral")
		mRetorno = 2
		
	End Sub
	
	
	''' <summary>
	''' Advances mDset and loads the new current row, so MontaSet must have run first. Retorno is 1
	''' when there is no recordset or the end is reached; otherwise it is whatever sMoveDados sets.
	''' </summary>
	Public Sub LeProximo()
		' Errors are skipped rather than reported, so a failed MoveNext still falls through to the
		' EOF check.
		On Error Resume Next
		
		If mDset Is Nothing Then
			mRetorno = 1
			Exit Sub
		End If
		
		mDset.MoveNext()
		
		If mDset.EOF Then
			mRetorno = 1
			Exit Sub
		Else
			Call sMoveDados()
		End If
		
		Exit Sub
		
	End Sub
	
	Private Sub Class_Initialize_VB6()
	End Sub
	
	''' <summary>
	''' Drops the recordset and connection references without calling Close on either, so the
	''' caller's connection stays open.
	''' </summary>
	Private Sub Class_Terminate_VB6()
		'---destrói os objetos da classe
		On Error Resume Next
		
		mDset = Nothing
		mCnx = Nothing
		
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_VB6()
	End Sub
	
	''' <summary>
	''' Runs the cleanup once and suppresses finalization, since no finalizer needs to repeat it.
	''' </summary>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
	
	''' <summary>
	''' Runs the same cleanup whether disposing is True or False.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		Class_Terminate_VB6()
	End Sub
End Class
