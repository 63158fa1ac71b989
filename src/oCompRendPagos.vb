' Maps single rows of table COMPR_REND_PAGOS onto a set of in-memory fields and reads, inserts and
' deletes those rows through an ADODB connection supplied by the caller. Callers fill the key
' properties and call MontaSet to run a SELECT, then call LeProximo to walk further rows; both
' copy the current row into the fields through sMoveDados. Salva inserts the current field values,
' Exclui deletes by the same six key columns MontaSet filters on, and Limpa deletes in bulk by
' retention code. Each operation reports its outcome through Retorno rather than raising: 0
' success, 1 no row or end of rows, 2 failure.
Option Strict Off
Option Explicit On

Friend Class oCompRendPagos
	Implements System.IDisposable
	
	Private mvarChaveExiste As Boolean
	Private mvarBuscaChave As Boolean
	Private mvarCn As ADODB.Connection
	''' <summary>
	''' Current result set, shared by MontaSet, LeProximo, sMoveDados and Dispose; it stays
	''' positioned on the row last copied into the fields.
	''' </summary>
	Private mvarDset As ADODB.Recordset
	''' <summary>
	''' Status read through Retorno: 0 on success, 1 when no row is available, 2 after a failed
	''' check or an error routed to a handler.
	''' </summary>
	Private mvarRetorno As Short
	Private mvarTotalSet As Boolean
	Private mvarOrdemSet As Short
	''' <summary>
	''' The constructor sets this to -1, the value MontaSet rejects, so TipoBanco must be assigned
	''' before any read.
	''' </summary>
	Private mvarTipoBanco As Short
	
	'Campos da tabela COMPR_REND_PAGOS
	Private mcprCodEmpresa As String
	Private mcprNroFilial As Short
	Private mcprCodRetencao As String
	Private mcprCPF As String
	Private mcprCodPessoa As Integer
	Private mcprNomeBenef As String
	Private mcprCodGrupo As Short
	Private mcprCodCampo As Short
	Private mcprCodSubGrupo As Short
	Private mcprValor As Double
	Private mcprNroSeqSGrupo As Short
	Private mcprNomeSubGrupo As String
	Private mcprCPFDepend As String
	Private mcprDedDep As Double
	Private mcprNroFilialCentral As Short
	
	
	Public Property CodEmpresa() As String
		Get
			CodEmpresa = mcprCodEmpresa
		End Get
		
		Set(ByVal Value As String)
			mcprCodEmpresa = Value
		End Set
	End Property
	
	Public Property NroFilial() As Short
		Get
			NroFilial = mcprNroFilial
		End Get
		
		Set(ByVal Value As Short)
			mcprNroFilial = Value
		End Set
	End Property
	
	Public Property CodRetencao() As String
		Get
			CodRetencao = mcprCodRetencao
		End Get
		
		Set(ByVal Value As String)
			mcprCodRetencao = Value
		End Set
	End Property
	
	Public Property CPF() As String
		Get
			CPF = mcprCPF
		End Get
		
		Set(ByVal Value As String)
			mcprCPF = Value
		End Set
	End Property
	
	Public Property CodPessoa() As Integer
		Get
			CodPessoa = mcprCodPessoa
		End Get
		
		Set(ByVal Value As Integer)
			mcprCodPessoa = Value
		End Set
	End Property
	
	Public Property NomeBenef() As String
		Get
			NomeBenef = mcprNomeBenef
		End Get
		
		Set(ByVal Value As String)
			mcprNomeBenef = Value
		End Set
	End Property
	
	Public Property CodGrupo() As Short
		Get
			CodGrupo = mcprCodGrupo
		End Get
		
		Set(ByVal Value As Short)
			mcprCodGrupo = Value
		End Set
	End Property
	
	Public Property CodCampo() As Short
		Get
			CodCampo = mcprCodCampo
		End Get
		
		Set(ByVal Value As Short)
			mcprCodCampo = Value
		End Set
	End Property
	
	Public Property CodSubGrupo() As Short
		Get
			CodSubGrupo = mcprCodSubGrupo
		End Get
		
		Set(ByVal Value As Short)
			mcprCodSubGrupo = Value
		End Set
	End Property
	
	Public Property VALOR() As Double
		Get
			VALOR = mcprValor
		End Get
		
		Set(ByVal Value As Double)
			mcprValor = Value
		End Set
	End Property
	
	Public Property NroSeqSGrupo() As Short
		Get
			NroSeqSGrupo = mcprNroSeqSGrupo
		End Get
		
		Set(ByVal Value As Short)
			mcprNroSeqSGrupo = Value
		End Set
	End Property
	
	Public Property NomeSubGrupo() As String
		Get
			NomeSubGrupo = mcprNomeSubGrupo
		End Get
		
		Set(ByVal Value As String)
			mcprNomeSubGrupo = Value
		End Set
	End Property
	
	Public Property CPFDepend() As String
		Get
			CPFDepend = mcprCPFDepend
		End Get
		
		Set(ByVal Value As String)
			mcprCPFDepend = Value
		End Set
	End Property
	
	Public Property DedDep() As Double
		Get
			DedDep = mcprDedDep
		End Get
		
		Set(ByVal Value As Double)
			mcprDedDep = Value
		End Set
	End Property
	
	Public Property NroFilialCentral() As Short
		Get
			NroFilialCentral = mcprNroFilialCentral
		End Get
		
		Set(ByVal Value As Short)
			mcprNroFilialCentral = Value
		End Set
	End Property
	
	
	''' <summary>
	''' Connection used by every statement in the class. MontaSet checks it for Nothing; Salva,
	''' Limpa and Exclui do not, so a missing connection surfaces there as an error that sets
	''' Retorno to 2.
	''' </summary>
	Public Property BD() As ADODB.Connection
		Get
			BD = mvarCn
		End Get
		
		Set(ByVal Value As ADODB.Connection)
			mvarCn = Value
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
	
	
	''' <summary>
	''' In the shown code this value is only compared with -1 in MontaSet.
	''' </summary>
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
	''' Before calling, set BD, TipoBanco and the six key properties. Any previous result set is
	''' closed first, and a found row overwrites every field, including those not used as filters.
	''' </summary>
	Public Sub MontaSet()
		
		On Error GoTo Erro
		
		Dim Sql As String
		
		Sql = ""
		
		'Verifica se o banco de dados foi informado
		If mvarCn Is Nothing Then
			VBLibrary.VB6Methods.MsgBox6("oCompRendPagos:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		'Verifica se o tipo de banco de dados foi informado
		If mvarTipoBanco = -1 Then
			VBLibrary.VB6Methods.MsgBox6("oCompRendPagos:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		'Cria um objeto Recordset
		If Not mvarDset Is Nothing Then
			' Only an open recordset may be closed, because ADO raises an error when Close is
			' called on one that is already closed.
			If mvarDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mvarDset.Close()
		End If
		mvarDset = Nothing 
		mvarDset = New ADODB.Recordset
		
		Sql = "SELECT * FROM COMPR_REND_PAGOS"
		' Single quotes inside text keys are doubled so the literal stays intact, for example
		' O'Brien becomes 'O''Brien'. Numeric keys go in unquoted through CStr.
		Sql = Sql & " WHERE cprCodEmpresa ='" & Replace(mcprCodEmpresa, "'", "''") & "'"
		Sql = Sql & " AND cprNroFilial = " & CStr(mcprNroFilial)
		Sql = Sql & " AND cprCodRetencao ='" & Replace(mcprCodRetencao, "'", "''") & "'"
		Sql = Sql & " AND cprCPF ='" & Replace(mcprCPF, "'", "''") & "'"
		Sql = Sql & " AND cprCodGrupo = " & CStr(mcprCodGrupo)
		Sql = Sql & " AND cprCodSubGrupo = " & CStr(mcprCodSubGrupo)
		
		mvarDset = mvarCn.Execute(Sql, , 0)
		
		' An empty result leaves every field holding the values the caller set and reports 1, so
		' the caller can tell "not found" from "failed" (2).
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		sMoveDados()
		
		Exit Sub
		
Erro: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
		mvarRetorno = 2
		
	End Sub
	
	''' <summary>
	''' Inserts one row from the current field values and sets Retorno to 0 once Execute returns.
	''' The column list and the VALUES list must stay in the same order, 15 entries each.
	''' </summary>
	Public Sub Salva()
		
		On Error GoTo Erro
		
		Dim Sql As String
		
		Sql = "INSERT INTO COMPR_REND_PAGOS("
		Sql = Sql & "cprCodEmpresa,"
		Sql = Sql & "cprNroFilial,"
		Sql = Sql & "cprCodRetencao,"
		Sql = Sql & "cprCPF,"
		Sql = Sql & "cprCodPessoa,"
		Sql = Sql & "cprNomeBenef,"
		Sql = Sql & "cprCodGrupo,"
		Sql = Sql & "cprCodCampo,"
		Sql = Sql & "cprCodSubGrupo,"
		Sql = Sql & "cprValor,"
		Sql = Sql & "cprNroSeqSGrupo,"
		Sql = Sql & "cprNomeSubGrupo,"
		Sql = Sql & "cprCPFDepend,"
		Sql = Sql & "cprDedDep,"
		Sql = Sql & "cprNroFilialCentral)"
		
		Sql = Sql & " VALUES ("
		Sql = Sql & "'" & Replace(mcprCodEmpresa, "'", "''") & "',"
		Sql = Sql & CStr(mcprNroFilial) & ","
		Sql = Sql & "'" & Replace(mcprCodRetencao, "'", "''") & "',"
		' These text columns go through CR_fCheckTexto instead of the quote doubling used for the
		' other text values. Whatever it returns is placed between single quotes as it stands.
		Sql = Sql & "'" & CR77Lib.oLib.CR_fCheckTexto(mcprCPF) & "',"
		Sql = Sql & CStr(mcprCodPessoa) & ","
		Sql = Sql & "'" & CR77Lib.oLib.CR_fCheckTexto(mcprNomeBenef) & "',"
		Sql = Sql & CStr(mcprCodGrupo) & ","
		Sql = Sql & CStr(mcprCodCampo) & ","
		Sql = Sql & CStr(mcprCodSubGrupo) & ","
		' The Double is turned into text with CStr and passed through CR_DesformatVlr. The result
		' is written without quotes, so it has to form a valid SQL numeric literal.
		Sql = Sql & CR77Lib.oLib.CR_DesformatVlr(CStr(mcprValor)) & ","
		Sql = Sql & CStr(mcprNroSeqSGrupo) & ","
		Sql = Sql & "'" & CR77Lib.oLib.CR_fCheckTexto(mcprNomeSubGrupo) & "',"
		Sql = Sql & "'" & CR77Lib.oLib.CR_fCheckTexto(mcprCPFDepend) & "',"
		Sql = Sql & CR77Lib.oLib.CR_DesformatVlr(CStr(mcprDedDep)) & ","
		Sql = Sql & CStr(mcprNroFilialCentral) & ")"
		
		mvarCn.Execute(Sql)
		
		mvarRetorno = 0
		
		Exit Sub
		
Erro: 
		' The SQL text is added to the error description so the failing statement shows in the
		' error report. Resume Saida clears the error state before the method leaves.
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description & "  Sql.:" & Sql, 0, "Método: Salva")
		mvarRetorno = 2
		Resume Saida
		
Saida: 
		Exit Sub
	End Sub
	
	
	''' <summary>
	''' Copies the recordset's current row into the fields. A NULL column becomes "" for text and 0
	''' for numbers. Any other value is assigned from the field value by implicit conversion, which
	''' Option Strict Off allows, so a value that does not fit the target type (for example a number
	''' above 32767 into a Short) raises an error and sets Retorno to 2.
	''' </summary>
	Private Sub sMoveDados()
		
		On Error GoTo Erro
		
		'Verifica se existe registros
		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		'Campoos da Compr_Rend_pagos
		If IsDBNull(mvarDset.Fields("cprCodEmpresa").Value) Then
			mcprCodEmpresa = ""
		Else
			mcprCodEmpresa = mvarDset.Fields("cprCodEmpresa").Value
		End If
		If IsDBNull(mvarDset.Fields("cprNroFilial").Value) Then
			mcprNroFilial = 0
		Else
			mcprNroFilial = mvarDset.Fields("cprNroFilial").Value
		End If
		If IsDBNull(mvarDset.Fields("cprCodRetencao").Value) Then
			mcprCodRetencao = ""
		Else
			mcprCodRetencao = mvarDset.Fields("cprCodRetencao").Value
		End If
		If IsDBNull(mvarDset.Fields("cprCPF").Value) Then
			mcprCPF = ""
		Else
			mcprCPF = mvarDset.Fields("cprCPF").Value
		End If
		If IsDBNull(mvarDset.Fields("cprCodPessoa").Value) Then
			mcprCodPessoa = 0
		Else
			mcprCodPessoa = mvarDset.Fields("cprCodPessoa").Value
		End If
		If IsDBNull(mvarDset.Fields("cprNomeBenef").Value) Then
			mcprNomeBenef = ""
		Else
			mcprNomeBenef = mvarDset.Fields("cprNomeBenef").Value
		End If
		If IsDBNull(mvarDset.Fields("cprCodGrupo").Value) Then
			mcprCodGrupo = 0
		Else
			mcprCodGrupo = mvarDset.Fields("cprCodGrupo").Value
		End If
		If IsDBNull(mvarDset.Fields("cprCodCampo").Value) Then
			mcprCodCampo = 0
		Else
			mcprCodCampo = mvarDset.Fields("cprCodCampo").Value
		End If
		If IsDBNull(mvarDset.Fields("cprCodSubGrupo").Value) Then
			mcprCodSubGrupo = 0
		Else
			mcprCodSubGrupo = mvarDset.Fields("cprCodSubGrupo").Value
		End If
		If IsDBNull(mvarDset.Fields("cprValor").Value) Then
			mcprValor = 0
		Else
			' The two money columns, cprValor and cprDedDep, are read through CR_fFormataValor
			' instead of being assigned directly.
			mcprValor = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("cprValor").Value)
		End If
		If IsDBNull(mvarDset.Fields("cprNroSeqSGrupo").Value) Then
			mcprNroSeqSGrupo = 0
		Else
			mcprNroSeqSGrupo = mvarDset.Fields("cprNroSeqSGrupo").Value
		End If
		If IsDBNull(mvarDset.Fields("cprNomeSubGrupo").Value) Then
			mcprNomeSubGrupo = ""
		Else
			mcprNomeSubGrupo = mvarDset.Fields("cprNomeSubGrupo").Value
		End If
		If IsDBNull(mvarDset.Fields("cprCPFDepend").Value) Then
			mcprCPFDepend = ""
		Else
			mcprCPFDepend = mvarDset.Fields("cprCPFDepend").Value
		End If
		If IsDBNull(mvarDset.Fields("cprDedDep").Value) Then
			mcprDedDep = 0
		Else
			mcprDedDep = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("cprDedDep").Value)
		End If
		If IsDBNull(mvarDset.Fields("cprNroFilialCentral").Value) Then
			mcprNroFilialCentral = 0
		Else
			mcprNroFilialCentral = mvarDset.Fields("cprNroFilialCentral").Value
		End If
		
		mvarRetorno = 0
		
		Exit Sub
		
Erro: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
		mvarRetorno = 2
		
	End Sub
	
	
	''' <summary>
	''' Deletes rows by retention code, widened by pModo. With 0 the empresa is added as a filter.
	''' With 2 the empresa is added plus a person-or-CPF condition. Any other value, such as 1, adds
	''' nothing, so every row with that retention code is deleted.
	''' </summary>
	Public Sub Limpa(ByVal pModo As Short)
		
		Dim strSqlRP As String
		
		strSqlRP = ""
		
		On Error GoTo Erro
		
		strSqlRP = "DELETE FROM COMPR_REND_PAGOS "
		strSqlRP = strSqlRP & " WHERE cprCodRetencao ='" & Replace(mcprCodRetencao, "'", "''") & "'"
		If pModo = 0 Then 'Empresa
			strSqlRP = strSqlRP & " AND cprCodEmpresa ='" & Replace(mcprCodEmpresa, "'", "''") & "'"
		End If
		
		If pModo = 2 Then 'Pessoa
			strSqlRP = strSqlRP & " AND cprCodEmpresa ='" & Replace(mcprCodEmpresa, "'", "''") & "'"
			' Parentheses keep the OR inside the AND chain. For example, CodPessoa 15 and CPF 123
			' give AND (cprCodPessoa =15 OR cprCPF = '123'), which matches a row that has either
			' the code or the CPF.
			strSqlRP = strSqlRP & " AND (cprCodPessoa =" & CStr(mcprCodPessoa)
			strSqlRP = strSqlRP & " OR cprCPF = '" & Replace(mcprCPF, "'", "''") & "')"
		End If
		
		mvarCn.Execute(strSqlRP)
		
		mvarRetorno = 0
		
		Exit Sub
		
Erro: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Limpa")
		mvarRetorno = 2
		
	End Sub
	
	''' <summary>
	''' Uses the same six-column filter as MontaSet, so it removes exactly the rows that MontaSet
	''' would return. Retorno is 0 even when no row matched, because Execute does not raise an error
	''' for a delete that affects no rows.
	''' </summary>
	Public Sub Exclui()
		
		Dim strSqlRF As String
		
		strSqlRF = ""
		
		On Error GoTo Erro
		
		strSqlRF = "DELETE FROM COMPR_REND_PAGOS "
		strSqlRF = strSqlRF & " WHERE cprCodEmpresa ='" & Replace(mcprCodEmpresa, "'", "''") & "'"
		strSqlRF = strSqlRF & " AND cprNroFilial = " & CStr(mcprNroFilial)
		strSqlRF = strSqlRF & " AND cprCodRetencao ='" & Replace(mcprCodRetencao, "'", "''") & "'"
		strSqlRF = strSqlRF & " AND cprCPF ='" & Replace(mcprCPF, "'", "''") & "'"
		strSqlRF = strSqlRF & " AND cprCodGrupo = " & CStr(mcprCodGrupo)
		strSqlRF = strSqlRF & " AND cprCodSubGrupo = " & CStr(mcprCodSubGrupo)
		
		mvarCn.Execute(strSqlRF)
		
		mvarRetorno = 0
		
		Exit Sub
		
Erro: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
		mvarRetorno = 2
		
	End Sub
	
	''' <summary>
	''' Advances the recordset opened by MontaSet and loads the next row. Call it only after
	''' MontaSet returned 0, and stop when Retorno becomes 1.
	''' </summary>
	Public Sub LeProximo()
		
		' Le o proximo registro da coleção
		On Error Resume Next
		
		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		mvarDset.MoveNext()
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		sMoveDados()
		
	End Sub
	
	Private Sub Class_Initialize_VB6()
	End Sub
	
	''' <summary>
	''' Text fields start as empty strings and numeric fields at their default zero. TipoBanco
	''' starts at -1, which MontaSet refuses until the caller assigns a real value.
	''' </summary>
	Public Sub New()
		MyBase.New()
		mvarCn = Nothing
		mvarDset = Nothing
		
		mvarTipoBanco = -1
		
		'Campos da COMP_REND_PAGOS
		mcprCodEmpresa = ""
		mcprCodRetencao = ""
		mcprCPF = ""
		mcprNomeBenef = ""
		mcprNomeSubGrupo = ""
		mcprCPFDepend = ""
		
		Class_Initialize_VB6()
	End Sub
	
	
	Private Sub Class_Terminate_VB6()
		On Error Resume Next
		mvarDset = Nothing
	End Sub
	
	Protected Overloads Overrides Sub Finalize()
		Class_Terminate_VB6()
		MyBase.Finalize()
	End Sub
	
	''' <summary>
	''' Dispose and the finalizer only close and release the recordset. They never close the
	''' connection assigned through BD.
	''' </summary>
	Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
		Dispose(True)
		System.GC.SuppressFinalize(Me)
	End Sub
	
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso Not mvarDset Is Nothing Then
			' The recordset is closed only when called from Dispose, not from the finalizer.
			' During finalization the reference is only dropped.
			If mvarDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mvarDset.Close()
		End If
		Class_Terminate_VB6()
	End Sub
End Class
