' Keeps one DIRF table row in memory as fields and moves it to and from the database over an ADODB
' connection that the caller supplies through BD. MontaSet opens a recordset filtered by company
' and, unless a whole-table read is in force, by the four key columns. sMoveDados copies the
' current row into the fields, and LeProximo advances through the set. BuscaChave must run before
' Salva, which uses its result to choose INSERT or UPDATE and rejects a mode that does not fit.
' Exclui and ExcluiGeral delete rows and CalcNroRegs counts them. Most Subs report their outcome
' in Retorno, while BuscaChave and CalcNroRegs return theirs.
Option Strict Off
Option Explicit On

''' <summary>
''' Retorno codes set by the shown code: 0 means success. 1 means no row: an empty set, the end of
''' the set, or no open recordset. 2 means an error was handled or setup was missing. 15 means an
''' insert was requested for a key that exists. 45 means a change was requested for a key that does
''' not exist. Callers read Retorno after each Sub because the Subs return nothing.
''' </summary>
Friend Class oDirf2007
	Implements System.IDisposable

	'Esta classe manipula arquivo DIRF com as colunas conforme esquema do lei 11033/04,
	'ou seja, os Correção de Rendimentos, Deduções e IR separados em três referências

	Private mvarChaveExiste As Boolean
	''' <summary>
	''' The mvarChaveExiste field above holds the result of the last completed BuscaChave. This flag
	''' becomes True only when that query ran to the end, and Salva refuses to run while it is
	''' False. Nothing here clears it after Salva, so it stays True until a later BuscaChave fails.
	''' A repeated Salva keeps using the mvarChaveExiste left by the last search unless BuscaChave
	''' is called again.
	''' </summary>
	Private mvarBuscaChave As Boolean
	''' <summary>
	''' Connection received through BD. Every statement runs on it, and the class never opens or
	''' closes it, so the caller owns its lifetime. It must stay open for as long as mvarDset is
	''' being read.
	''' </summary>
	Private mvarCn As ADODB.Connection
	''' <summary>
	''' Recordset that MontaSet opens and that sMoveDados and LeProximo read. Only one walk exists
	''' per instance: MontaSet closes any earlier set before opening a new one, and FechaSetDirf and
	''' Dispose close it at the end.
	''' </summary>
	Private mvarDset As ADODB.Recordset
	''' <summary>
	''' Status of the last Sub that set it, using the codes listed on the class. It is not cleared
	''' when a call begins, so a method that exits early without touching it leaves the previous
	''' value in place.
	''' </summary>
	Private mvarRetorno As Short
	''' <summary>
	''' When True, MontaSet and CalcNroRegs drop the key conditions and work on the whole company,
	''' or on the whole table for company "000". The BD setter forces it to True, so a single-key
	''' read needs TotalSet set to False after BD is assigned.
	''' </summary>
	Private mvarTotalSet As Boolean
	Private mvarOrdemSet As Short
	''' <summary>
	''' New sets this to -1, which means "not informed". MontaSet, BuscaChave and CalcNroRegs stop
	''' with a message while it is still -1. No other value is tested anywhere, so any other value
	''' lets the SQL run unchanged.
	''' </summary>
	Private mvarTipoBanco As Short
	''' <summary>
	''' Prefix written immediately before DIRF in every statement, with no separator added. New
	''' initializes it and no member of this class assigns it afterwards, so every statement uses
	''' the same table reference.
	''' </summary>
	Private mvarBDEsquema As String
	'local variable(s) to hold property value(s)
	Private mdrfCodEmpresa As String
	''' <summary>
	''' Branch number, a key column written into SQL unquoted through CStr or implicit conversion.
	''' For example, 3 becomes drfNroFilial = 3.
	''' </summary>
	Private mdrfNroFilial As Short
	''' <summary>
	''' Retention code, a key column compared as quoted text after fSqlTexto doubles any
	''' apostrophes.
	''' </summary>
	Private mdrfCodRetencao As String
	''' <summary>
	''' Not part of the key. It is the fourth sort column in MontaSet's ORDER BY, and UPDATE
	''' rewrites it on every change.
	''' </summary>
	Private mdrfTipoPessoa As Short
	''' <summary>
	''' Last key column. WHERE clauses pass it through fSqlTexto, but the INSERT values pass it
	''' through CR77Lib.oLib.CR_fCheckTexto.
	''' </summary>
	Private mdrfIdentificacao As String
	''' <summary>
	''' Beneficiary name. It is never part of a filter and is written through CR_fCheckTexto in both
	''' INSERT and UPDATE.
	''' </summary>
	Private mdrfNomeBenef As String
	''' <summary>
	''' First of 14 numbered groups. Each group holds seven Double amounts in the order Rend, Ded,
	''' DedDp, DedPrevOfic, DedPensaoAl, DedPrevPriv, IR, which gives 98 amounts. The suffix NN
	''' always maps to the column drfXxxNN. sMoveDados fills them through CR_fFormataValor, and
	''' Salva writes them through CR_DesformatVlr(CStr(...)).
	''' </summary>
	Private mdrfRend01 As Double
	Private mdrfDed01 As Double
	Private mdrfDedDp01 As Double
	Private mdrfDedPrevOfic01 As Double
	Private mdrfDedPensaoAl01 As Double
	Private mdrfDedPrevPriv01 As Double
	Private mdrfIR01 As Double
	Private mdrfRend02 As Double
	Private mdrfDed02 As Double
	Private mdrfDedDp02 As Double
	Private mdrfDedPrevOfic02 As Double
	Private mdrfDedPensaoAl02 As Double
	Private mdrfDedPrevPriv02 As Double
	Private mdrfIR02 As Double
	Private mdrfRend03 As Double
	Private mdrfDed03 As Double
	Private mdrfDedDp03 As Double
	Private mdrfDedPrevOfic03 As Double
	Private mdrfDedPensaoAl03 As Double
	Private mdrfDedPrevPriv03 As Double
	Private mdrfIR03 As Double
	Private mdrfRend04 As Double
	Private mdrfDed04 As Double
	Private mdrfDedDp04 As Double
	Private mdrfDedPrevOfic04 As Double
	Private mdrfDedPensaoAl04 As Double
	Private mdrfDedPrevPriv04 As Double
	Private mdrfIR04 As Double
	Private mdrfRend05 As Double
	Private mdrfDed05 As Double
	Private mdrfDedDp05 As Double
	Private mdrfDedPrevOfic05 As Double
	Private mdrfDedPensaoAl05 As Double
	Private mdrfDedPrevPriv05 As Double
	Private mdrfIR05 As Double
	Private mdrfRend06 As Double
	Private mdrfDed06 As Double
	Private mdrfDedDp06 As Double
	Private mdrfDedPrevOfic06 As Double
	Private mdrfDedPensaoAl06 As Double
	Private mdrfDedPrevPriv06 As Double
	Private mdrfIR06 As Double
	Private mdrfRend07 As Double
	Private mdrfDed07 As Double
	Private mdrfDedDp07 As Double
	Private mdrfDedPrevOfic07 As Double
	Private mdrfDedPensaoAl07 As Double
	Private mdrfDedPrevPriv07 As Double
	Private mdrfIR07 As Double
	Private mdrfRend08 As Double
	Private mdrfDed08 As Double
	Private mdrfDedDp08 As Double
	Private mdrfDedPrevOfic08 As Double
	Private mdrfDedPensaoAl08 As Double
	Private mdrfDedPrevPriv08 As Double
	Private mdrfIR08 As Double
	Private mdrfRend09 As Double
	Private mdrfDed09 As Double
	Private mdrfDedDp09 As Double
	Private mdrfDedPrevOfic09 As Double
	Private mdrfDedPensaoAl09 As Double
	Private mdrfDedPrevPriv09 As Double
	Private mdrfIR09 As Double
	Private mdrfRend10 As Double
	Private mdrfDed10 As Double
	Private mdrfDedDp10 As Double
	Private mdrfDedPrevOfic10 As Double
	Private mdrfDedPensaoAl10 As Double
	Private mdrfDedPrevPriv10 As Double
	Private mdrfIR10 As Double
	Private mdrfRend11 As Double
	Private mdrfDed11 As Double
	Private mdrfDedDp11 As Double
	Private mdrfDedPrevOfic11 As Double
	Private mdrfDedPensaoAl11 As Double
	Private mdrfDedPrevPriv11 As Double
	Private mdrfIR11 As Double
	Private mdrfRend12 As Double
	Private mdrfDed12 As Double
	Private mdrfDedDp12 As Double
	Private mdrfDedPrevOfic12 As Double
	Private mdrfDedPensaoAl12 As Double
	Private mdrfDedPrevPriv12 As Double
	Private mdrfIR12 As Double
	Private mdrfRend13 As Double
	Private mdrfDed13 As Double
	Private mdrfDedDp13 As Double
	Private mdrfDedPrevOfic13 As Double
	Private mdrfDedPensaoAl13 As Double
	Private mdrfDedPrevPriv13 As Double
	Private mdrfIR13 As Double
	''' <summary>
	''' Group 14 is the last group. Its seven columns come just before drfCodPessoa in the INSERT
	''' column list, the VALUES list and the UPDATE SET list.
	''' </summary>
	Private mdrfRend14 As Double
	Private mdrfDed14 As Double
	Private mdrfDedDp14 As Double
	Private mdrfDedPrevOfic14 As Double
	Private mdrfDedPensaoAl14 As Double
	Private mdrfDedPrevPriv14 As Double
	Private mdrfIR14 As Double
	''' <summary>
	''' Integer written into SQL unquoted by implicit conversion. A NULL column reads back as 0.
	''' </summary>
	Private mdrfCodPessoa As Integer
	''' <summary>
	''' Last column in both INSERT and UPDATE, so the statement text ends right after its value with
	''' no trailing comma.
	''' </summary>
	Private mdrfNroMatrExterno As Integer
	
	''' <summary>
	''' Like every data property in the class, Get and Set only copy the backing field, with no
	''' validation or rounding. An assigned value reaches the database only when Salva runs, and the
	''' next sMoveDados call overwrites it.
	''' </summary>
	Public Property DedPrevOfic01() As Double
		Get
			DedPrevOfic01 = mdrfDedPrevOfic01
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic01 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl01() As Double
		Get
			DedPensaoAl01 = mdrfDedPensaoAl01
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl01 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv01() As Double
		Get
			DedPrevPriv01 = mdrfDedPrevPriv01
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv01 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic02() As Double
		Get
			DedPrevOfic02 = mdrfDedPrevOfic02
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic02 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl02() As Double
		Get
			DedPensaoAl02 = mdrfDedPensaoAl02
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl02 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv02() As Double
		Get
			DedPrevPriv02 = mdrfDedPrevPriv02
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv02 = Value
		End Set
	End Property
	
	''' <summary>
	''' The deduction properties are declared in the order 01, 02, 04, 06–14, 05, 03. Declaration
	''' order has no effect, because each property touches only the field with its own suffix.
	''' </summary>
	Public Property DedPrevOfic04() As Double
		Get
			DedPrevOfic04 = mdrfDedPrevOfic04
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic04 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv04() As Double
		Get
			DedPrevPriv04 = mdrfDedPrevPriv04
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv04 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl04() As Double
		Get
			DedPensaoAl04 = mdrfDedPensaoAl04
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl04 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic06() As Double
		Get
			DedPrevOfic06 = mdrfDedPrevOfic06
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic06 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl06() As Double
		Get
			DedPensaoAl06 = mdrfDedPensaoAl06
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl06 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv06() As Double
		Get
			DedPrevPriv06 = mdrfDedPrevPriv06
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv06 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic07() As Double
		Get
			DedPrevOfic07 = mdrfDedPrevOfic07
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic07 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl07() As Double
		Get
			DedPensaoAl07 = mdrfDedPensaoAl07
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl07 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv07() As Double
		Get
			DedPrevPriv07 = mdrfDedPrevPriv07
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv07 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic08() As Double
		Get
			DedPrevOfic08 = mdrfDedPrevOfic08
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic08 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl08() As Double
		Get
			DedPensaoAl08 = mdrfDedPensaoAl08
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl08 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv08() As Double
		Get
			DedPrevPriv08 = mdrfDedPrevPriv08
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv08 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic09() As Double
		Get
			DedPrevOfic09 = mdrfDedPrevOfic09
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic09 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl09() As Double
		Get
			DedPensaoAl09 = mdrfDedPensaoAl09
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl09 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv09() As Double
		Get
			DedPrevPriv09 = mdrfDedPrevPriv09
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv09 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic10() As Double
		Get
			DedPrevOfic10 = mdrfDedPrevOfic10
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic10 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl10() As Double
		Get
			DedPensaoAl10 = mdrfDedPensaoAl10
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl10 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv10() As Double
		Get
			DedPrevPriv10 = mdrfDedPrevPriv10
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv10 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic11() As Double
		Get
			DedPrevOfic11 = mdrfDedPrevOfic11
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic11 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl11() As Double
		Get
			DedPensaoAl11 = mdrfDedPensaoAl11
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl11 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv11() As Double
		Get
			DedPrevPriv11 = mdrfDedPrevPriv11
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv11 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic12() As Double
		Get
			DedPrevOfic12 = mdrfDedPrevOfic12
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic12 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl12() As Double
		Get
			DedPensaoAl12 = mdrfDedPensaoAl12
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl12 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv12() As Double
		Get
			DedPrevPriv12 = mdrfDedPrevPriv12
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv12 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic13() As Double
		Get
			DedPrevOfic13 = mdrfDedPrevOfic13
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic13 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl13() As Double
		Get
			DedPensaoAl13 = mdrfDedPensaoAl13
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl13 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv13() As Double
		Get
			DedPrevPriv13 = mdrfDedPrevPriv13
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv13 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic14() As Double
		Get
			DedPrevOfic14 = mdrfDedPrevOfic14
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic14 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl14() As Double
		Get
			DedPensaoAl14 = mdrfDedPensaoAl14
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl14 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv14() As Double
		Get
			DedPrevPriv14 = mdrfDedPrevPriv14
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv14 = Value
		End Set
	End Property
	
	''' <summary>
	''' Group 05 deductions, which the SQL lists handle in numeric position like the other groups.
	''' </summary>
	Public Property DedPrevOfic05() As Double
		Get
			DedPrevOfic05 = mdrfDedPrevOfic05
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic05 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl05() As Double
		Get
			DedPensaoAl05 = mdrfDedPensaoAl05
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl05 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv05() As Double
		Get
			DedPrevPriv05 = mdrfDedPrevPriv05
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv05 = Value
		End Set
	End Property
	
	Public Property DedPrevOfic03() As Double
		Get
			DedPrevOfic03 = mdrfDedPrevOfic03
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevOfic03 = Value
		End Set
	End Property
	
	Public Property DedPensaoAl03() As Double
		Get
			DedPensaoAl03 = mdrfDedPensaoAl03
		End Get
		Set(ByVal Value As Double)
			mdrfDedPensaoAl03 = Value
		End Set
	End Property
	
	Public Property DedPrevPriv03() As Double
		Get
			DedPrevPriv03 = mdrfDedPrevPriv03
		End Get
		Set(ByVal Value As Double)
			mdrfDedPrevPriv03 = Value
		End Set
	End Property
	
	''' <summary>
	''' Setting "000" widens MontaSet and CalcNroRegs to every company. The same value is used as a
	''' literal company code in BuscaChave, Salva and Exclui.
	''' </summary>
	Public Property CodEmpresa() As String
		Get
			CodEmpresa = mdrfCodEmpresa
		End Get
		Set(ByVal Value As String)
			mdrfCodEmpresa = Value
		End Set
	End Property
	
	''' <summary>
	''' Deletes every row of the table, with no company or key condition, and ignores the data
	''' fields. Retorno becomes 0 even when no rows existed, or 2 on any error. An error includes a
	''' missing connection, because mvarCn.Execute then raises an error that is caught below.
	''' </summary>
	Public Sub ExcluiGeral()
		
		Dim mvarTrabSQL As String
		
		On Error GoTo MetodoErro
		
		mvarTrabSQL = "DELETE FROM " & mvarBDEsquema & "DIRF"
		
		' The statement returns no rows, and the number of deleted rows is not captured. Success
		' therefore says nothing about how many rows were removed.
		mvarCn.Execute(mvarTrabSQL, , -1)
		
		mvarRetorno = 0
		Exit Sub
		
MetodoErro: 
		
		' The shared error routine receives the error number, its text and the method name.
		' Retorno is set to 2 only after that routine returns.
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ExcluiGeral")
		
		mvarRetorno = 2
		
	End Sub
	
	''' <summary>
	''' Short branch number. For example, NroFilial = 3 makes the filters read AND drfNroFilial = 3.
	''' </summary>
	Public Property NroFilial() As Short
		Get
			NroFilial = mdrfNroFilial
		End Get
		Set(ByVal Value As Short)
			mdrfNroFilial = Value
		End Set
	End Property
	
	''' <summary>
	''' Retention code. It forms part of every key filter, so changing it points BuscaChave, Salva
	''' and Exclui at a different row.
	''' </summary>
	Public Property CodRetencao() As String
		Get
			CodRetencao = mdrfCodRetencao
		End Get
		Set(ByVal Value As String)
			mdrfCodRetencao = Value
		End Set
	End Property
	
	''' <summary>
	''' Kept outside the key, so two rows that differ only in TipoPessoa cannot both be addressed by
	''' the key filters.
	''' </summary>
	Public Property TipoPessoa() As Short
		Get
			TipoPessoa = mdrfTipoPessoa
		End Get
		Set(ByVal Value As Short)
			mdrfTipoPessoa = Value
		End Set
	End Property
	
	''' <summary>
	''' Identification text. As the last key column it must be set, together with CodEmpresa,
	''' NroFilial and CodRetencao, before BuscaChave, single-key MontaSet, Salva or Exclui(1).
	''' </summary>
	Public Property Identificacao() As String
		Get
			Identificacao = mdrfIdentificacao
		End Get
		Set(ByVal Value As String)
			mdrfIdentificacao = Value
		End Set
	End Property
	
	''' <summary>
	''' Name text. Because it is outside the key, UPDATE can change it.
	''' </summary>
	Public Property NomeBenef() As String
		Get
			NomeBenef = mdrfNomeBenef
		End Get
		Set(ByVal Value As String)
			mdrfNomeBenef = Value
		End Set
	End Property
	
	''' <summary>
	''' The first amount in every SQL list. The Rend, Ded, DedDp and IR properties of all 14 groups
	''' follow the same plain field-copy pattern.
	''' </summary>
	Public Property Rend01() As Double
		Get
			Rend01 = mdrfRend01
		End Get
		Set(ByVal Value As Double)
			mdrfRend01 = Value
		End Set
	End Property
	
	Public Property Ded01() As Double
		Get
			Ded01 = mdrfDed01
		End Get
		Set(ByVal Value As Double)
			mdrfDed01 = Value
		End Set
	End Property
	
	Public Property DedDp01() As Double
		Get
			DedDp01 = mdrfDedDp01
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp01 = Value
		End Set
	End Property
	
	Public Property IR01() As Double
		Get
			IR01 = mdrfIR01
		End Get
		Set(ByVal Value As Double)
			mdrfIR01 = Value
		End Set
	End Property
	
	Public Property Rend02() As Double
		Get
			Rend02 = mdrfRend02
		End Get
		Set(ByVal Value As Double)
			mdrfRend02 = Value
		End Set
	End Property
	
	Public Property Ded02() As Double
		Get
			Ded02 = mdrfDed02
		End Get
		Set(ByVal Value As Double)
			mdrfDed02 = Value
		End Set
	End Property
	
	Public Property DedDp02() As Double
		Get
			DedDp02 = mdrfDedDp02
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp02 = Value
		End Set
	End Property
	
	Public Property IR02() As Double
		Get
			IR02 = mdrfIR02
		End Get
		Set(ByVal Value As Double)
			mdrfIR02 = Value
		End Set
	End Property
	
	Public Property Rend03() As Double
		Get
			Rend03 = mdrfRend03
		End Get
		Set(ByVal Value As Double)
			mdrfRend03 = Value
		End Set
	End Property
	
	Public Property Ded03() As Double
		Get
			Ded03 = mdrfDed03
		End Get
		Set(ByVal Value As Double)
			mdrfDed03 = Value
		End Set
	End Property
	
	Public Property DedDp03() As Double
		Get
			DedDp03 = mdrfDedDp03
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp03 = Value
		End Set
	End Property
	
	Public Property IR03() As Double
		Get
			IR03 = mdrfIR03
		End Get
		Set(ByVal Value As Double)
			mdrfIR03 = Value
		End Set
	End Property
	
	Public Property Rend04() As Double
		Get
			Rend04 = mdrfRend04
		End Get
		Set(ByVal Value As Double)
			mdrfRend04 = Value
		End Set
	End Property
	
	Public Property Ded04() As Double
		Get
			Ded04 = mdrfDed04
		End Get
		Set(ByVal Value As Double)
			mdrfDed04 = Value
		End Set
	End Property
	
	Public Property DedDp04() As Double
		Get
			DedDp04 = mdrfDedDp04
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp04 = Value
		End Set
	End Property
	
	Public Property IR04() As Double
		Get
			IR04 = mdrfIR04
		End Get
		Set(ByVal Value As Double)
			mdrfIR04 = Value
		End Set
	End Property
	
	Public Property Rend05() As Double
		Get
			Rend05 = mdrfRend05
		End Get
		Set(ByVal Value As Double)
			mdrfRend05 = Value
		End Set
	End Property
	
	Public Property Ded05() As Double
		Get
			Ded05 = mdrfDed05
		End Get
		Set(ByVal Value As Double)
			mdrfDed05 = Value
		End Set
	End Property
	
	Public Property DedDp05() As Double
		Get
			DedDp05 = mdrfDedDp05
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp05 = Value
		End Set
	End Property
	
	Public Property IR05() As Double
		Get
			IR05 = mdrfIR05
		End Get
		Set(ByVal Value As Double)
			mdrfIR05 = Value
		End Set
	End Property
	
	Public Property Rend06() As Double
		Get
			Rend06 = mdrfRend06
		End Get
		Set(ByVal Value As Double)
			mdrfRend06 = Value
		End Set
	End Property
	
	Public Property Ded06() As Double
		Get
			Ded06 = mdrfDed06
		End Get
		Set(ByVal Value As Double)
			mdrfDed06 = Value
		End Set
	End Property
	
	Public Property DedDp06() As Double
		Get
			DedDp06 = mdrfDedDp06
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp06 = Value
		End Set
	End Property
	
	Public Property IR06() As Double
		Get
			IR06 = mdrfIR06
		End Get
		Set(ByVal Value As Double)
			mdrfIR06 = Value
		End Set
	End Property
	
	Public Property Rend07() As Double
		Get
			Rend07 = mdrfRend07
		End Get
		Set(ByVal Value As Double)
			mdrfRend07 = Value
		End Set
	End Property
	
	Public Property Ded07() As Double
		Get
			Ded07 = mdrfDed07
		End Get
		Set(ByVal Value As Double)
			mdrfDed07 = Value
		End Set
	End Property
	
	Public Property DedDp07() As Double
		Get
			DedDp07 = mdrfDedDp07
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp07 = Value
		End Set
	End Property
	
	Public Property IR07() As Double
		Get
			IR07 = mdrfIR07
		End Get
		Set(ByVal Value As Double)
			mdrfIR07 = Value
		End Set
	End Property
	
	Public Property Rend08() As Double
		Get
			Rend08 = mdrfRend08
		End Get
		Set(ByVal Value As Double)
			mdrfRend08 = Value
		End Set
	End Property
	
	Public Property Ded08() As Double
		Get
			Ded08 = mdrfDed08
		End Get
		Set(ByVal Value As Double)
			mdrfDed08 = Value
		End Set
	End Property
	
	Public Property DedDp08() As Double
		Get
			DedDp08 = mdrfDedDp08
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp08 = Value
		End Set
	End Property
	
	Public Property IR08() As Double
		Get
			IR08 = mdrfIR08
		End Get
		Set(ByVal Value As Double)
			mdrfIR08 = Value
		End Set
	End Property
	
	Public Property Rend09() As Double
		Get
			Rend09 = mdrfRend09
		End Get
		Set(ByVal Value As Double)
			mdrfRend09 = Value
		End Set
	End Property
	
	Public Property Ded09() As Double
		Get
			Ded09 = mdrfDed09
		End Get
		Set(ByVal Value As Double)
			mdrfDed09 = Value
		End Set
	End Property
	
	Public Property DedDp09() As Double
		Get
			DedDp09 = mdrfDedDp09
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp09 = Value
		End Set
	End Property
	
	Public Property IR09() As Double
		Get
			IR09 = mdrfIR09
		End Get
		Set(ByVal Value As Double)
			mdrfIR09 = Value
		End Set
	End Property
	
	Public Property Rend10() As Double
		Get
			Rend10 = mdrfRend10
		End Get
		Set(ByVal Value As Double)
			mdrfRend10 = Value
		End Set
	End Property
	
	Public Property Ded10() As Double
		Get
			Ded10 = mdrfDed10
		End Get
		Set(ByVal Value As Double)
			mdrfDed10 = Value
		End Set
	End Property
	
	Public Property DedDp10() As Double
		Get
			DedDp10 = mdrfDedDp10
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp10 = Value
		End Set
	End Property
	
	Public Property IR10() As Double
		Get
			IR10 = mdrfIR10
		End Get
		Set(ByVal Value As Double)
			mdrfIR10 = Value
		End Set
	End Property
	
	Public Property Rend11() As Double
		Get
			Rend11 = mdrfRend11
		End Get
		Set(ByVal Value As Double)
			mdrfRend11 = Value
		End Set
	End Property
	
	Public Property Ded11() As Double
		Get
			Ded11 = mdrfDed11
		End Get
		Set(ByVal Value As Double)
			mdrfDed11 = Value
		End Set
	End Property
	
	Public Property DedDp11() As Double
		Get
			DedDp11 = mdrfDedDp11
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp11 = Value
		End Set
	End Property
	
	Public Property IR11() As Double
		Get
			IR11 = mdrfIR11
		End Get
		Set(ByVal Value As Double)
			mdrfIR11 = Value
		End Set
	End Property
	
	Public Property Rend12() As Double
		Get
			Rend12 = mdrfRend12
		End Get
		Set(ByVal Value As Double)
			mdrfRend12 = Value
		End Set
	End Property
	
	Public Property Ded12() As Double
		Get
			Ded12 = mdrfDed12
		End Get
		Set(ByVal Value As Double)
			mdrfDed12 = Value
		End Set
	End Property
	
	Public Property DedDp12() As Double
		Get
			DedDp12 = mdrfDedDp12
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp12 = Value
		End Set
	End Property
	
	Public Property IR12() As Double
		Get
			IR12 = mdrfIR12
		End Get
		Set(ByVal Value As Double)
			mdrfIR12 = Value
		End Set
	End Property
	
	Public Property Rend13() As Double
		Get
			Rend13 = mdrfRend13
		End Get
		Set(ByVal Value As Double)
			mdrfRend13 = Value
		End Set
	End Property
	
	Public Property Ded13() As Double
		Get
			Ded13 = mdrfDed13
		End Get
		Set(ByVal Value As Double)
			mdrfDed13 = Value
		End Set
	End Property
	
	Public Property DedDp13() As Double
		Get
			DedDp13 = mdrfDedDp13
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp13 = Value
		End Set
	End Property
	
	Public Property IR13() As Double
		Get
			IR13 = mdrfIR13
		End Get
		Set(ByVal Value As Double)
			mdrfIR13 = Value
		End Set
	End Property
	
	Public Property Rend14() As Double
		Get
			Rend14 = mdrfRend14
		End Get
		Set(ByVal Value As Double)
			mdrfRend14 = Value
		End Set
	End Property
	
	Public Property Ded14() As Double
		Get
			Ded14 = mdrfDed14
		End Get
		Set(ByVal Value As Double)
			mdrfDed14 = Value
		End Set
	End Property
	
	Public Property DedDp14() As Double
		Get
			DedDp14 = mdrfDedDp14
		End Get
		Set(ByVal Value As Double)
			mdrfDedDp14 = Value
		End Set
	End Property
	
	Public Property IR14() As Double
		Get
			IR14 = mdrfIR14
		End Get
		Set(ByVal Value As Double)
			mdrfIR14 = Value
		End Set
	End Property
	
	''' <summary>
	''' Integer column stored with the row. It does not appear in any WHERE or ORDER BY clause.
	''' </summary>
	Public Property CodPessoa() As Integer
		Get
			CodPessoa = mdrfCodPessoa
		End Get
		Set(ByVal Value As Integer)
			mdrfCodPessoa = Value
		End Set
	End Property
	
	''' <summary>
	''' Integer column stored with the row and never used as a filter.
	''' </summary>
	Public Property NroMatrExterno() As Integer
		Get
			NroMatrExterno = mdrfNroMatrExterno
		End Get
		Set(ByVal Value As Integer)
			mdrfNroMatrExterno = Value
		End Set
	End Property
	
	''' <summary>
	''' Setting the connection also switches on whole-set reads. A caller who wants a single key
	''' must assign TotalSet = False after this, because the reverse order is undone here.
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
	
	''' <summary>
	''' Read after each Sub. Only ExcluiGeral, MontaSet, Salva, Exclui, LeProximo and sMoveDados
	''' change it.
	''' </summary>
	Public ReadOnly Property Retorno() As Short
		Get
			Retorno = mvarRetorno
		End Get
	End Property
	
	''' <summary>
	''' False makes MontaSet and CalcNroRegs filter by the full key. True, or any BD assignment,
	''' returns them to the company-wide read.
	''' </summary>
	Public WriteOnly Property TotalSet() As Boolean
		Set(ByVal Value As Boolean)
			mvarTotalSet = Value
		End Set
	End Property
	
	''' <summary>
	''' Any value other than -1 counts as informed. Only the -1 test in MontaSet, BuscaChave and
	''' CalcNroRegs reads the stored value.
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
	''' Opens mvarDset and loads its first row into the fields. The read covers one key or a whole
	''' company, or every company when CodEmpresa is "000". Retorno ends as 0 when a row was loaded,
	''' 1 when the set is empty, and 2 on missing setup or error. After 0, the caller uses LeProximo
	''' to advance.
	''' </summary>
	Public Sub MontaSet()
		
		Dim mvarTrabSQL As String
		
		'--- Verifica BD informado
		If mvarCn Is Nothing Then
			' These setup checks come before On Error GoTo, so they report through a message box
			' instead of the error routine. They exit with Retorno 2 and leave any previous
			' recordset open.
			Call VBLibrary.VB6Methods.MsgBox6("oDirf:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		'--- Verifica se o Tipo do Banco foi informado
		If mvarTipoBanco = -1 Then
			Call VBLibrary.VB6Methods.MsgBox6("oDirf:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		
		' From here, any failure goes to MetodoErro, including a bad SQL statement and errors
		' raised while loading the first row.
		On Error GoTo MetodoErro
		
		' Closes the previous set before a new query, so calling MontaSet again abandons any walk
		' still in progress. Without this, the old recordset would stay open with nothing left to
		' close it.
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
			mvarDset = Nothing
		End If
		
		mvarTrabSQL = "SELECT * "
		' 1 = 1 is always true and filters nothing by itself. It lets every optional condition
		' start with AND, whichever ones are added.
		mvarTrabSQL = mvarTrabSQL & "FROM " & mvarBDEsquema & "DIRF WHERE 1 = 1"
		' Example: CodEmpresa "000" with TotalSet True gives SELECT * FROM DIRF WHERE 1 = 1 ORDER
		' BY …. With "012", the ORDER BY is preceded by AND  drfCodEmpresa ='012'.
		If Not mdrfCodEmpresa = "000" Then
			mvarTrabSQL = mvarTrabSQL & " AND "
			mvarTrabSQL = mvarTrabSQL & " drfCodEmpresa ='" & fSqlTexto(mdrfCodEmpresa) & "'"
		End If
		' The single-key branch appends its conditions with " AND ". It relies on the WHERE
		' clause that the FROM line always opens, so any company code works.
		If Not mvarTotalSet Then
			'Le somente o registro selecionado (Chave primaria)
			mvarTrabSQL = mvarTrabSQL & " AND drfNroFilial = " & CStr(mdrfNroFilial)
			' Example: CodEmpresa "012", NroFilial 3, CodRetencao "1234", Identificacao "AB'C"
			' gives … AND drfNroFilial = 3 AND drfCodRetencao ='1234' AND drfIdentificacao
			' ='AB''C', with no ORDER BY. The company condition is skipped only when CodEmpresa is
			' "000".
			mvarTrabSQL = mvarTrabSQL & " AND drfCodRetencao ='" & fSqlTexto(mdrfCodRetencao) & "'"
			mvarTrabSQL = mvarTrabSQL & " AND drfIdentificacao ='" & fSqlTexto(mdrfIdentificacao) & "'"
		Else 
			'Executa ordinacao do DataSet
			mvarTrabSQL = mvarTrabSQL & " ORDER BY drfCodEmpresa, drfNroFilial, drfCodRetencao, drfTipoPessoa, drfIdentificacao ASC"
		End If
		
		' Connection.Execute returns a forward-only, read-only recordset. The set can therefore
		' only be walked forward with MoveNext, and rows cannot be edited through it.
		mvarDset = mvarCn.Execute(mvarTrabSQL, , 0)
		
		' On an empty result, the fields keep whatever values they held before the call, so
		' callers must test Retorno before reading them.
		If mvarDset.EOF Then
			mvarRetorno = 1
		Else
			' Retorno is set by sMoveDados: 0 after a full load, or 2 if a column conversion
			' failed.
			Call sMoveDados()
		End If
		
		Exit Sub
		
MetodoErro: 
		
		'--- Tratamento de erro
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
		
		' The recordset may stay open here if the error came after Execute. A later MontaSet,
		' FechaSetDirf or Dispose closes it.
		mvarRetorno = 2
		
	End Sub
	
	''' <summary>
	''' Checks whether a row with the current four key values exists, using CodEmpresa literally,
	''' even when it is "000". It records the answer in mvarChaveExiste and marks the search as
	''' done, which Salva requires. It returns the same answer, or False on error. It never touches
	''' Retorno.
	''' </summary>
	Public Function BuscaChave() As Boolean
		
		Dim vDset As ADODB.Recordset
		Dim mvarTrabSQL As String
		
		'--- Verifica se o Tipo do Banco foi informado
		If mvarTipoBanco = -1 Then
			' Exits before any query. The function returns its default False, mvarBuscaChave keeps
			' its previous value, and Salva may still run on an older search result.
			Call VBLibrary.VB6Methods.MsgBox6("oDirf:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: BuscaChave")
			Exit Function
		End If
		
		On Error GoTo MetodoErro
		
		mvarTrabSQL = "SELECT * "
		mvarTrabSQL = mvarTrabSQL & "FROM " & mvarBDEsquema & "DIRF"
		mvarTrabSQL = mvarTrabSQL & " WHERE "
		' Example: CodEmpresa "012", NroFilial 3, CodRetencao "1234", Identificacao "X1" gives
		' WHERE  drfCodEmpresa ='012' AND drfNroFilial = 3 AND drfCodRetencao ='1234' AND
		' drfIdentificacao ='X1'.
		mvarTrabSQL = mvarTrabSQL & " drfCodEmpresa ='" & fSqlTexto(mdrfCodEmpresa) & "'"
		mvarTrabSQL = mvarTrabSQL & " AND drfNroFilial = " & CStr(mdrfNroFilial)
		mvarTrabSQL = mvarTrabSQL & " AND drfCodRetencao ='" & fSqlTexto(mdrfCodRetencao) & "'"
		mvarTrabSQL = mvarTrabSQL & " AND drfIdentificacao ='" & fSqlTexto(mdrfIdentificacao) & "'"
		
		' Only EOF is tested. Duplicate rows with the same key still count simply as "exists".
		vDset = mvarCn.Execute(mvarTrabSQL, , 0)
		
		If vDset.EOF Then
			mvarChaveExiste = False
			BuscaChave = False
		Else
			mvarChaveExiste = True
			BuscaChave = True
		End If
		
		'--- Indica que já foi executado o método de busca por chaves
		mvarBuscaChave = True
		
' Both the normal path and the error path, through Resume, arrive here. The temporary recordset is
' therefore always closed and released, and mvarDset is never disturbed.
MetodoSaida: 
		
		'--- Fecha e libera o objeto do Resultset
		If Not vDset Is Nothing Then
			vDset.Close()
		End If
		vDset = Nothing
		
		Exit Function
		
MetodoErro: 
		
		'--- Tratamento de erro
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaChave")
		
		' A failed search blocks Salva until a later BuscaChave succeeds, so an unknown result
		' cannot lead to the wrong choice between INSERT and UPDATE.
		mvarBuscaChave = False
		BuscaChave = False
		
		Resume MetodoSaida
		
	End Function
	
	''' <summary>
	''' Writes the fields to the database. pModo = 1 requests an insert and any other value requests
	''' a change, and BuscaChave's last result decides whether the request is allowed. On success
	''' Retorno becomes 0. On a refusal it becomes 2, 15 or 45, and on error it becomes 2. The key
	''' fields should not change between BuscaChave and Salva, because the search result applies
	''' only to the key that was searched.
	''' </summary>
	Public Sub Salva(ByVal pModo As Short)
		
		Dim mvarTrabSQL As String
		Dim vInsere As Short
		
		'--- Verifica se foi executado o método de busca por chaves
		If Not mvarBuscaChave Then
			' Runs before On Error, so the message box is the only report. The order required by
			' Salva is to set the key fields, call BuscaChave, then call Salva.
			Call VBLibrary.VB6Methods.MsgBox6("oDirf:Método BuscaChave não executado!", MsgBoxStyle.Critical, "Método: Salva")
			mvarRetorno = 2
			Exit Sub
		End If
		
		On Error GoTo MetodoErro
		
		'--- Verifica se Altera (chave já existe) ou Inclui (chave não existe)
		If mvarChaveExiste Then
			'--- Registro já existe (UPDATE), mas o pModo requisitado é inclusão
			If pModo = 1 Then
				' Example: BuscaChave found the key, and the caller passes pModo = 1. Nothing is
				' written and Retorno becomes 15.
				mvarRetorno = 15
				Exit Sub
			End If
			' vInsere 0 selects the UPDATE branch below.
			vInsere = 0
		Else 
			'--- Registro não existe (INSERT), mas o pModo requisitado não é inclusão
			If pModo <> 1 Then
				' Example: BuscaChave found no row and the caller passes pModo = 2. Nothing is
				' written and Retorno becomes 45.
				mvarRetorno = 45
				Exit Sub
			End If
			' vInsere 1 selects the INSERT branch.
			vInsere = 1
		End If
		
		'--- Monta SQL de Inclusão
		If vInsere = 1 Then
			
			'--- Comando SQL de Inclusão
			mvarTrabSQL = "INSERT INTO " & mvarBDEsquema & "DIRF("
			' The column list must match the VALUES list one to one and in the same order: six
			' identity columns, the 98 amounts, then drfCodPessoa and drfNroMatrExterno. Adding or
			' moving a column means editing both lists together.
			mvarTrabSQL = mvarTrabSQL & "drfCodEmpresa,"
			mvarTrabSQL = mvarTrabSQL & "drfNroFilial,"
			mvarTrabSQL = mvarTrabSQL & "drfCodRetencao,"
			mvarTrabSQL = mvarTrabSQL & "drfTipoPessoa,"
			mvarTrabSQL = mvarTrabSQL & "drfIdentificacao,"
			mvarTrabSQL = mvarTrabSQL & "drfNomeBenef,"
			mvarTrabSQL = mvarTrabSQL & "drfRend01,"
			mvarTrabSQL = mvarTrabSQL & "drfDed01,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp01,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic01,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl01,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv01,"
			mvarTrabSQL = mvarTrabSQL & "drfIR01,"
			mvarTrabSQL = mvarTrabSQL & "drfRend02,"
			mvarTrabSQL = mvarTrabSQL & "drfDed02,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp02,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic02,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl02,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv02,"
			mvarTrabSQL = mvarTrabSQL & "drfIR02,"
			mvarTrabSQL = mvarTrabSQL & "drfRend03,"
			mvarTrabSQL = mvarTrabSQL & "drfDed03,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp03,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic03,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl03,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv03,"
			mvarTrabSQL = mvarTrabSQL & "drfIR03,"
			mvarTrabSQL = mvarTrabSQL & "drfRend04,"
			mvarTrabSQL = mvarTrabSQL & "drfDed04,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp04,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic04,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl04,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv04,"
			mvarTrabSQL = mvarTrabSQL & "drfIR04,"
			mvarTrabSQL = mvarTrabSQL & "drfRend05,"
			mvarTrabSQL = mvarTrabSQL & "drfDed05,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp05,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic05,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl05,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv05,"
			mvarTrabSQL = mvarTrabSQL & "drfIR05,"
			mvarTrabSQL = mvarTrabSQL & "drfRend06,"
			mvarTrabSQL = mvarTrabSQL & "drfDed06,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp06,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic06,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl06,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv06,"
			mvarTrabSQL = mvarTrabSQL & "drfIR06,"
			mvarTrabSQL = mvarTrabSQL & "drfRend07,"
			mvarTrabSQL = mvarTrabSQL & "drfDed07,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp07,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic07,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl07,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv07,"
			mvarTrabSQL = mvarTrabSQL & "drfIR07,"
			mvarTrabSQL = mvarTrabSQL & "drfRend08,"
			mvarTrabSQL = mvarTrabSQL & "drfDed08,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp08,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic08,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl08,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv08,"
			mvarTrabSQL = mvarTrabSQL & "drfIR08,"
			mvarTrabSQL = mvarTrabSQL & "drfRend09,"
			mvarTrabSQL = mvarTrabSQL & "drfDed09,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp09,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic09,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl09,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv09,"
			mvarTrabSQL = mvarTrabSQL & "drfIR09,"
			mvarTrabSQL = mvarTrabSQL & "drfRend10,"
			mvarTrabSQL = mvarTrabSQL & "drfDed10,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp10,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic10,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl10,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv10,"
			mvarTrabSQL = mvarTrabSQL & "drfIR10,"
			mvarTrabSQL = mvarTrabSQL & "drfRend11,"
			mvarTrabSQL = mvarTrabSQL & "drfDed11,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp11,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic11,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl11,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv11,"
			mvarTrabSQL = mvarTrabSQL & "drfIR11,"
			mvarTrabSQL = mvarTrabSQL & "drfRend12,"
			mvarTrabSQL = mvarTrabSQL & "drfDed12,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp12,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic12,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl12,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv12,"
			mvarTrabSQL = mvarTrabSQL & "drfIR12,"
			mvarTrabSQL = mvarTrabSQL & "drfRend13,"
			mvarTrabSQL = mvarTrabSQL & "drfDed13,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp13,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic13,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl13,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv13,"
			mvarTrabSQL = mvarTrabSQL & "drfIR13,"
			mvarTrabSQL = mvarTrabSQL & "drfRend14,"
			mvarTrabSQL = mvarTrabSQL & "drfDed14,"
			mvarTrabSQL = mvarTrabSQL & "drfDedDp14,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic14,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl14,"
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv14,"
			mvarTrabSQL = mvarTrabSQL & "drfIR14,"
			mvarTrabSQL = mvarTrabSQL & "drfCodPessoa,"
			mvarTrabSQL = mvarTrabSQL & "drfNroMatrExterno)"
			
			'--- Valores de Inclusão
			mvarTrabSQL = mvarTrabSQL & " VALUES ("
			' The first six values repeat the column order above: company (quoted), branch,
			' retention code (quoted), person type, identification, name.
			mvarTrabSQL = mvarTrabSQL & "'" & fSqlTexto(mdrfCodEmpresa) & "',"
			' Numeric key values are joined into the SQL by implicit conversion under Option
			' Strict Off and are not quoted.
			mvarTrabSQL = mvarTrabSQL & mdrfNroFilial & ","
			mvarTrabSQL = mvarTrabSQL & "'" & fSqlTexto(mdrfCodRetencao) & "',"
			mvarTrabSQL = mvarTrabSQL & mdrfTipoPessoa & ","
			' Identification and name go through CR_fCheckTexto here, unlike the key filters,
			' which use fSqlTexto.
			mvarTrabSQL = mvarTrabSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(mdrfIdentificacao) & "',"
			mvarTrabSQL = mvarTrabSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(mdrfNomeBenef) & "',"
			' Each amount is turned into text with CStr and passed through CR_DesformatVlr. The
			' result is written unquoted, so it must come out as a plain numeric literal the
			' database accepts.
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend01)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed01)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp01)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic01)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl01)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv01)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR01)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend02)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed02)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp02)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic02)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl02)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv02)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR02)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend03)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed03)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp03)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic03)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl03)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv03)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR03)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend04)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed04)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp04)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic04)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl04)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv04)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR04)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend05)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed05)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp05)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic05)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl05)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv05)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR05)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend06)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed06)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp06)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic06)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl06)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv06)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR06)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend07)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed07)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp07)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic07)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl07)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv07)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR07)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend08)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed08)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp08)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic08)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl08)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv08)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR08)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend09)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed09)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp09)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic09)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl09)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv09)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR09)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend10)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed10)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp10)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic10)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl10)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv10)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR10)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend11)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed11)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp11)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic11)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl11)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv11)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR11)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend12)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed12)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp12)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic12)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl12)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv12)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR12)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend13)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed13)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp13)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic13)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl13)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv13)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR13)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend14)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed14)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp14)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic14)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl14)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv14)) & ","
			mvarTrabSQL = mvarTrabSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR14)) & ","
			' The two Integer columns close the list. The closing parenthesis is written with the
			' last value.
			mvarTrabSQL = mvarTrabSQL & mdrfCodPessoa & ","
			mvarTrabSQL = mvarTrabSQL & mdrfNroMatrExterno & ")"
			
		Else  'Else do If vInsere = 1 (inclusão)
			
			'--- Comando SQL de Alteração
			mvarTrabSQL = "UPDATE " & mvarBDEsquema & "DIRF SET "
			' The SET list leaves out the four key columns, so Salva cannot change a key. Moving a
			' row to another key takes Exclui(1) on the old key and an insert on the new one.
			mvarTrabSQL = mvarTrabSQL & "drfTipoPessoa = " & mdrfTipoPessoa & ","
			mvarTrabSQL = mvarTrabSQL & "drfNomeBenef ='" & CR77Lib.oLib.CR_fCheckTexto(mdrfNomeBenef) & "',"
			mvarTrabSQL = mvarTrabSQL & "drfRend01 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend01)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed01 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed01)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp01 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp01)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic01 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic01)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl01 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl01)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv01 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv01)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR01 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR01)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend02 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend02)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed02 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed02)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp02 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp02)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic02 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic02)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl02 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl02)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv02 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv02)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR02 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR02)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend03 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend03)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed03 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed03)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp03 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp03)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic03 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic03)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl03 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl03)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv03 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv03)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR03 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR03)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend04 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend04)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed04 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed04)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp04 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp04)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic04 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic04)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl04 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl04)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv04 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv04)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR04 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR04)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend05 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend05)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed05 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed05)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp05 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp05)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic05 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic05)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl05 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl05)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv05 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv05)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR05 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR05)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend06 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend06)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed06 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed06)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp06 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp06)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic06 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic06)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl06 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl06)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv06 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv06)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR06 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR06)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend07 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend07)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed07 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed07)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp07 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp07)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic07 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic07)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl07 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl07)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv07 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv07)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR07 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR07)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend08 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend08)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed08 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed08)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp08 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp08)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic08 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic08)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl08 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl08)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv08 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv08)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR08 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR08)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend09 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend09)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed09 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed09)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp09 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp09)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic09 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic09)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl09 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl09)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv09 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv09)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR09 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR09)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend10 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend10)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed10 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed10)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp10 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp10)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic10 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic10)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl10 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl10)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv10 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv10)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR10 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR10)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend11 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend11)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed11 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed11)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp11 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp11)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic11 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic11)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl11 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl11)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv11 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv11)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR11 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR11)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend12 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend12)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed12 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed12)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp12 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp12)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic12 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic12)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl12 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl12)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv12 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv12)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR12 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR12)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend13 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend13)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed13 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed13)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp13 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp13)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic13 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic13)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl13 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl13)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv13 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv13)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfIR13 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR13)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfRend14 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfRend14)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDed14 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDed14)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedDp14 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedDp14)) & ","
			' In group 14, IR comes before the three deductions. Column order in SET has no effect
			' on the result.
			mvarTrabSQL = mvarTrabSQL & "drfIR14 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfIR14)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevOfic14 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevOfic14)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPensaoAl14 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPensaoAl14)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfDedPrevPriv14 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(mdrfDedPrevPriv14)) & ","
			mvarTrabSQL = mvarTrabSQL & "drfCodPessoa = " & mdrfCodPessoa & ","
			
			' The last assignment has no comma, so the WHERE clause can follow directly.
			mvarTrabSQL = mvarTrabSQL & "drfNroMatrExterno = " & mdrfNroMatrExterno
			
			'--- Restricao
			mvarTrabSQL = mvarTrabSQL & " WHERE "
			' The WHERE clause uses the same four key conditions as BuscaChave, so the UPDATE
			' changes exactly the rows that search found.
			mvarTrabSQL = mvarTrabSQL & " drfCodEmpresa ='" & fSqlTexto(mdrfCodEmpresa) & "'"
			mvarTrabSQL = mvarTrabSQL & " AND drfNroFilial = " & CStr(mdrfNroFilial)
			mvarTrabSQL = mvarTrabSQL & " AND drfCodRetencao ='" & fSqlTexto(mdrfCodRetencao) & "'"
			mvarTrabSQL = mvarTrabSQL & " AND drfIdentificacao ='" & fSqlTexto(mdrfIdentificacao) & "'"
			
		End If 
		
		'--- Executa comando
		mvarCn.Execute(mvarTrabSQL, , -1)
		
		' Success does not depend on the number of affected rows, which is not read.
		mvarRetorno = 0
		
' Shared exit for success, refusal-free completion and the Resume from the error handler.
MetodoSaida: 
		Exit Sub
		
MetodoErro: 
		
		'--- Tratamento de erro
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
		
		' After a failed write, mvarChaveExiste and mvarBuscaChave keep their values. A retry
		' therefore makes the same choice between INSERT and UPDATE.
		mvarRetorno = 2
		
		Resume MetodoSaida
		
	End Sub
	
	''' <summary>
	''' Returns the number of rows MontaSet would read with the same settings: by company unless
	''' CodEmpresa is "000", and by key unless TotalSet is True. It returns 0 on error or when
	''' TipoBanco is not informed, which looks the same as an empty result. Retorno is left
	''' unchanged.
	''' </summary>
	Public Function CalcNroRegs() As Integer
		
		Dim vDset As ADODB.Recordset
		Dim mvarTrabSQL As String
		
		'--- Verifica se o Tipo do Banco foi informado
		If mvarTipoBanco = -1 Then
			Call VBLibrary.VB6Methods.MsgBox6("oDirf:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: CalcNroRegs")
			' Exits with the function's default value, 0.
			Exit Function
		End If
		
		On Error GoTo MetodoErro
		
		' The count is named C. The read below asks for "c", which relies on ADO's field lookup
		' ignoring case.
		mvarTrabSQL = "SELECT Count(*) as C "
		mvarTrabSQL = mvarTrabSQL & "FROM " & mvarBDEsquema & "DIRF WHERE 1 = 1"
		If Not mdrfCodEmpresa = "000" Then
			mvarTrabSQL = mvarTrabSQL & " AND "
			mvarTrabSQL = mvarTrabSQL & " drfCodEmpresa ='" & fSqlTexto(mdrfCodEmpresa) & "'"
		End If
		' As in MontaSet, the single-key conditions begin with " AND ". They depend on the WHERE
		' clause that the FROM line always opens.
		If Not mvarTotalSet Then
			'Le somente o registro selecionado (Chave primaria)
			mvarTrabSQL = mvarTrabSQL & " AND drfNroFilial = " & CStr(mdrfNroFilial)
			mvarTrabSQL = mvarTrabSQL & " AND drfCodRetencao ='" & fSqlTexto(mdrfCodRetencao) & "'"
			mvarTrabSQL = mvarTrabSQL & " AND drfIdentificacao ='" & fSqlTexto(mdrfIdentificacao) & "'"
		End If
		
		vDset = mvarCn.Execute(mvarTrabSQL, , 0)
		
		If vDset.EOF Then
			CalcNroRegs = 0
		Else
			' "0" & value builds text and converts it back to Integer under Option Strict Off. For
			' example, a count of 7 gives "07", which becomes 7, and a NULL gives "0", which
			' becomes 0.
			CalcNroRegs = 0 & vDset.Fields("c").Value
		End If
		
MetodoSaida: 
		
		'--- Fecha e libera o objeto do Resultset
		If Not vDset Is Nothing Then
			vDset.Close()
		End If
		vDset = Nothing
		
		Exit Function
		
MetodoErro: 
		
		'--- Tratamento de erro
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: CalcNroRegs")
		
		' After this, Resume moves to MetodoSaida, so the temporary recordset is still closed.
		CalcNroRegs = 0
		
		Resume MetodoSaida
		
	End Function
	
	''' <summary>
	''' Copies the current mvarDset row into every field. NULL text columns become empty, and NULL
	''' numeric columns become 0. Amounts are converted through CR_fFormataValor. Retorno becomes 0
	''' on a full load, 1 when there is no current row, and 2 on error. MontaSet and LeProximo are
	''' its only callers.
	''' </summary>
	Private Sub sMoveDados()
		
		'--- Tratamento de erro
		On Error GoTo MetodoErro
		
		' These two checks let the routine be called safely at any point in the walk, and they
		' return 1 without touching any field.
		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If
		
		' Each column is read by name. If a column named here is missing from the table, an error
		' goes to MetodoErro and the fields read before it keep their new values.
		If IsDBNull(mvarDset.Fields("drfCodEmpresa").Value) Then
			mdrfCodEmpresa = ""
		Else
			mdrfCodEmpresa = mvarDset.Fields("drfCodEmpresa").Value
		End If
		If IsDBNull(mvarDset.Fields("drfNroFilial").Value) Then
			mdrfNroFilial = 0
		Else
			' The assignment to Short uses implicit conversion. A stored value outside the Short
			' range raises an overflow, which is reported as Retorno 2.
			mdrfNroFilial = mvarDset.Fields("drfNroFilial").Value
		End If
		If IsDBNull(mvarDset.Fields("drfCodRetencao").Value) Then
			mdrfCodRetencao = ""
		Else
			mdrfCodRetencao = mvarDset.Fields("drfCodRetencao").Value
		End If
		If IsDBNull(mvarDset.Fields("drfTipoPessoa").Value) Then
			mdrfTipoPessoa = 0
		Else
			mdrfTipoPessoa = mvarDset.Fields("drfTipoPessoa").Value
		End If
		If IsDBNull(mvarDset.Fields("drfIdentificacao").Value) Then
			mdrfIdentificacao = ""
		Else
			mdrfIdentificacao = mvarDset.Fields("drfIdentificacao").Value
		End If
		If IsDBNull(mvarDset.Fields("drfNomeBenef").Value) Then
			mdrfNomeBenef = ""
		Else
			mdrfNomeBenef = mvarDset.Fields("drfNomeBenef").Value
		End If
		If IsDBNull(mvarDset.Fields("drfRend01").Value) Then
			mdrfRend01 = 0
		Else
			' Every amount from group 01 to group 14 follows the same pattern: a NULL becomes 0,
			' and anything else is passed through CR_fFormataValor and converted to Double on
			' assignment.
			mdrfRend01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend01").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed01").Value) Then
			mdrfDed01 = 0
		Else
			mdrfDed01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed01").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp01").Value) Then
			mdrfDedDp01 = 0
		Else
			mdrfDedDp01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp01").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic01").Value) Then
			mdrfDedPrevOfic01 = 0
		Else
			mdrfDedPrevOfic01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic01").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl01").Value) Then
			mdrfDedPensaoAl01 = 0
		Else
			mdrfDedPensaoAl01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl01").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv01").Value) Then
			mdrfDedPrevPriv01 = 0
		Else
			mdrfDedPrevPriv01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv01").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR01").Value) Then
			mdrfIR01 = 0
		Else
			mdrfIR01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR01").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend02").Value) Then
			mdrfRend02 = 0
		Else
			mdrfRend02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend02").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed02").Value) Then
			mdrfDed02 = 0
		Else
			mdrfDed02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed02").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp02").Value) Then
			mdrfDedDp02 = 0
		Else
			mdrfDedDp02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp02").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic02").Value) Then
			mdrfDedPrevOfic02 = 0
		Else
			mdrfDedPrevOfic02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic02").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl02").Value) Then
			mdrfDedPensaoAl02 = 0
		Else
			mdrfDedPensaoAl02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl02").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv02").Value) Then
			mdrfDedPrevPriv02 = 0
		Else
			mdrfDedPrevPriv02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv02").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR02").Value) Then
			mdrfIR02 = 0
		Else
			mdrfIR02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR02").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend03").Value) Then
			mdrfRend03 = 0
		Else
			mdrfRend03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend03").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed03").Value) Then
			mdrfDed03 = 0
		Else
			mdrfDed03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed03").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp03").Value) Then
			mdrfDedDp03 = 0
		Else
			mdrfDedDp03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp03").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic03").Value) Then
			mdrfDedPrevOfic03 = 0
		Else
			mdrfDedPrevOfic03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic03").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl03").Value) Then
			mdrfDedPensaoAl03 = 0
		Else
			mdrfDedPensaoAl03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl03").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv03").Value) Then
			mdrfDedPrevPriv03 = 0
		Else
			mdrfDedPrevPriv03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv03").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR03").Value) Then
			mdrfIR03 = 0
		Else
			mdrfIR03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR03").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend04").Value) Then
			mdrfRend04 = 0
		Else
			mdrfRend04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend04").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed04").Value) Then
			mdrfDed04 = 0
		Else
			mdrfDed04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed04").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp04").Value) Then
			mdrfDedDp04 = 0
		Else
			mdrfDedDp04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp04").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic04").Value) Then
			mdrfDedPrevOfic04 = 0
		Else
			mdrfDedPrevOfic04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic04").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl04").Value) Then
			mdrfDedPensaoAl04 = 0
		Else
			mdrfDedPensaoAl04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl04").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv04").Value) Then
			mdrfDedPrevPriv04 = 0
		Else
			mdrfDedPrevPriv04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv04").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR04").Value) Then
			mdrfIR04 = 0
		Else
			mdrfIR04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR04").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend05").Value) Then
			mdrfRend05 = 0
		Else
			mdrfRend05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend05").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed05").Value) Then
			mdrfDed05 = 0
		Else
			mdrfDed05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed05").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp05").Value) Then
			mdrfDedDp05 = 0
		Else
			mdrfDedDp05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp05").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic05").Value) Then
			mdrfDedPrevOfic05 = 0
		Else
			mdrfDedPrevOfic05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic05").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl05").Value) Then
			mdrfDedPensaoAl05 = 0
		Else
			mdrfDedPensaoAl05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl05").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv05").Value) Then
			mdrfDedPrevPriv05 = 0
		Else
			mdrfDedPrevPriv05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv05").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR05").Value) Then
			mdrfIR05 = 0
		Else
			mdrfIR05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR05").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend06").Value) Then
			mdrfRend06 = 0
		Else
			mdrfRend06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend06").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed06").Value) Then
			mdrfDed06 = 0
		Else
			mdrfDed06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed06").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp06").Value) Then
			mdrfDedDp06 = 0
		Else
			mdrfDedDp06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp06").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic06").Value) Then
			mdrfDedPrevOfic06 = 0
		Else
			mdrfDedPrevOfic06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic06").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl06").Value) Then
			mdrfDedPensaoAl06 = 0
		Else
			mdrfDedPensaoAl06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl06").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv06").Value) Then
			mdrfDedPrevPriv06 = 0
		Else
			mdrfDedPrevPriv06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv06").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR06").Value) Then
			mdrfIR06 = 0
		Else
			mdrfIR06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR06").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend07").Value) Then
			mdrfRend07 = 0
		Else
			mdrfRend07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend07").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed07").Value) Then
			mdrfDed07 = 0
		Else
			mdrfDed07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed07").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp07").Value) Then
			mdrfDedDp07 = 0
		Else
			mdrfDedDp07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp07").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic07").Value) Then
			mdrfDedPrevOfic07 = 0
		Else
			mdrfDedPrevOfic07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic07").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl07").Value) Then
			mdrfDedPensaoAl07 = 0
		Else
			mdrfDedPensaoAl07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl07").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv07").Value) Then
			mdrfDedPrevPriv07 = 0
		Else
			mdrfDedPrevPriv07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv07").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR07").Value) Then
			mdrfIR07 = 0
		Else
			mdrfIR07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR07").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend08").Value) Then
			mdrfRend08 = 0
		Else
			mdrfRend08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend08").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed08").Value) Then
			mdrfDed08 = 0
		Else
			mdrfDed08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed08").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp08").Value) Then
			mdrfDedDp08 = 0
		Else
			mdrfDedDp08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp08").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic08").Value) Then
			mdrfDedPrevOfic08 = 0
		Else
			mdrfDedPrevOfic08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic08").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl08").Value) Then
			mdrfDedPensaoAl08 = 0
		Else
			mdrfDedPensaoAl08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl08").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv08").Value) Then
			mdrfDedPrevPriv08 = 0
		Else
			mdrfDedPrevPriv08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv08").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR08").Value) Then
			mdrfIR08 = 0
		Else
			mdrfIR08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR08").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend09").Value) Then
			mdrfRend09 = 0
		Else
			mdrfRend09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend09").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed09").Value) Then
			mdrfDed09 = 0
		Else
			mdrfDed09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed09").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp09").Value) Then
			mdrfDedDp09 = 0
		Else
			mdrfDedDp09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp09").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic09").Value) Then
			mdrfDedPrevOfic09 = 0
		Else
			mdrfDedPrevOfic09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic09").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl09").Value) Then
			mdrfDedPensaoAl09 = 0
		Else
			mdrfDedPensaoAl09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl09").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv09").Value) Then
			mdrfDedPrevPriv09 = 0
		Else
			mdrfDedPrevPriv09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv09").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR09").Value) Then
			mdrfIR09 = 0
		Else
			mdrfIR09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR09").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend10").Value) Then
			mdrfRend10 = 0
		Else
			mdrfRend10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend10").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed10").Value) Then
			mdrfDed10 = 0
		Else
			mdrfDed10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed10").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp10").Value) Then
			mdrfDedDp10 = 0
		Else
			mdrfDedDp10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp10").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic10").Value) Then
			mdrfDedPrevOfic10 = 0
		Else
			mdrfDedPrevOfic10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic10").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl10").Value) Then
			mdrfDedPensaoAl10 = 0
		Else
			mdrfDedPensaoAl10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl10").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv10").Value) Then
			mdrfDedPrevPriv10 = 0
		Else
			mdrfDedPrevPriv10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv10").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR10").Value) Then
			mdrfIR10 = 0
		Else
			mdrfIR10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR10").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend11").Value) Then
			mdrfRend11 = 0
		Else
			mdrfRend11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend11").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed11").Value) Then
			mdrfDed11 = 0
		Else
			mdrfDed11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed11").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp11").Value) Then
			mdrfDedDp11 = 0
		Else
			mdrfDedDp11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp11").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic11").Value) Then
			mdrfDedPrevOfic11 = 0
		Else
			mdrfDedPrevOfic11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic11").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl11").Value) Then
			mdrfDedPensaoAl11 = 0
		Else
			mdrfDedPensaoAl11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl11").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv11").Value) Then
			mdrfDedPrevPriv11 = 0
		Else
			mdrfDedPrevPriv11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv11").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR11").Value) Then
			mdrfIR11 = 0
		Else
			mdrfIR11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR11").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend12").Value) Then
			mdrfRend12 = 0
		Else
			mdrfRend12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend12").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed12").Value) Then
			mdrfDed12 = 0
		Else
			mdrfDed12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed12").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp12").Value) Then
			mdrfDedDp12 = 0
		Else
			mdrfDedDp12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp12").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic12").Value) Then
			mdrfDedPrevOfic12 = 0
		Else
			mdrfDedPrevOfic12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic12").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl12").Value) Then
			mdrfDedPensaoAl12 = 0
		Else
			mdrfDedPensaoAl12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl12").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv12").Value) Then
			mdrfDedPrevPriv12 = 0
		Else
			mdrfDedPrevPriv12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv12").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR12").Value) Then
			mdrfIR12 = 0
		Else
			mdrfIR12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR12").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend13").Value) Then
			mdrfRend13 = 0
		Else
			mdrfRend13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend13").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed13").Value) Then
			mdrfDed13 = 0
		Else
			mdrfDed13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed13").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedDp13").Value) Then
			mdrfDedDp13 = 0
		Else
			mdrfDedDp13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp13").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic13").Value) Then
			mdrfDedPrevOfic13 = 0
		Else
			mdrfDedPrevOfic13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic13").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl13").Value) Then
			mdrfDedPensaoAl13 = 0
		Else
			mdrfDedPensaoAl13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl13").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv13").Value) Then
			mdrfDedPrevPriv13 = 0
		Else
			mdrfDedPrevPriv13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv13").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfIR13").Value) Then
			mdrfIR13 = 0
		Else
			mdrfIR13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR13").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfRend14").Value) Then
			mdrfRend14 = 0
		Else
			mdrfRend14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend14").Value)
		End If
		If IsDBNull(mvarDset.Fields("drfDed14").Value) Then
			mdrfDed14 = 0
		Else
			mdrfDed14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed14").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("drfDedDp14").Value) Then
			mdrfDedDp14 = 0
		Else
			mdrfDedDp14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp14").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("drfDedPrevOfic14").Value) Then
			mdrfDedPrevOfic14 = 0
		Else
			mdrfDedPrevOfic14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic14").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("drfDedPensaoAl14").Value) Then
			mdrfDedPensaoAl14 = 0
		Else
			mdrfDedPensaoAl14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl14").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("drfDedPrevPriv14").Value) Then
			mdrfDedPrevPriv14 = 0
		Else
			mdrfDedPrevPriv14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv14").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("drfIR14").Value) Then
			mdrfIR14 = 0
		Else
			mdrfIR14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR14").Value)
		End If
		
		If IsDBNull(mvarDset.Fields("drfCodPessoa").Value) Then
			mdrfCodPessoa = 0
		Else
			' The Integer columns are assigned directly without formatting. Any conversion error
			' goes to MetodoErro.
			mdrfCodPessoa = mvarDset.Fields("drfCodPessoa").Value
		End If
		
		If IsDBNull(mvarDset.Fields("drfNroMatrExterno").Value) Then
			mdrfNroMatrExterno = 0
		Else
			mdrfNroMatrExterno = mvarDset.Fields("drfNroMatrExterno").Value
		End If
		
		' Only a load that reaches this point sets 0, which is how MontaSet and LeProximo report
		' success.
		mvarRetorno = 0
		
		Exit Sub
		
MetodoErro: 
		
		'--- Tratamento de erro
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
		
		' The fields may be partly loaded at this point: those before the failing column hold the
		' new row and the rest hold the old values.
		mvarRetorno = 2
		
	End Sub
	
	''' <summary>
	''' Closes and releases the walk. A later LeProximo then returns 1 until MontaSet opens a new
	''' set. Errors from Close are ignored, and Retorno is not changed.
	''' </summary>
	Public Sub FechaSetDirf()
		
		On Error Resume Next
		
		'--- Fecha e libera o objeto do Resultset
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
			mvarDset = Nothing
		End If
		
	End Sub
	
	''' <summary>
	''' pModo = 1 deletes only the row with the current four key values. Any other value deletes
	''' every row of the current company. For example, Exclui(0) with CodEmpresa "012" runs DELETE
	''' FROM DIRF WHERE  drfCodEmpresa ='012'. Retorno becomes 0 or 2. Here "000" is compared
	''' literally, as an ordinary company code.
	''' </summary>
	Public Sub Exclui(ByVal pModo As Short)
		
		Dim mvarTrabSQL As String
		
		On Error GoTo MetodoErro
		
		mvarTrabSQL = "DELETE FROM " & mvarBDEsquema & "DIRF"
		'--- Restrição
		mvarTrabSQL = mvarTrabSQL & " WHERE "
		mvarTrabSQL = mvarTrabSQL & " drfCodEmpresa ='" & fSqlTexto(mdrfCodEmpresa) & "'"
		' Without this branch, only the company condition applies, so choosing pModo decides
		' between removing one row and removing the whole company.
		If pModo = 1 Then
			mvarTrabSQL = mvarTrabSQL & " AND drfNroFilial = " & CStr(mdrfNroFilial)
			mvarTrabSQL = mvarTrabSQL & " AND drfCodRetencao ='" & fSqlTexto(mdrfCodRetencao) & "'"
			mvarTrabSQL = mvarTrabSQL & " AND drfIdentificacao ='" & fSqlTexto(mdrfIdentificacao) & "'"
		End If
		
		' As in ExcluiGeral, the number of deleted rows is not read, so 0 also covers a key that
		' matched nothing.
		mvarCn.Execute(mvarTrabSQL, , -1)
		
		mvarRetorno = 0
		Exit Sub
		
MetodoErro: 
		
		Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
		
		mvarRetorno = 2
		
	End Sub
	
	''' <summary>
	''' Advances the set opened by MontaSet and loads the next row. The usual loop is: MontaSet,
	''' then while Retorno = 0 process the fields and call LeProximo. Retorno 1 marks the end, and
	''' the fields still hold the last row.
	''' </summary>
	Public Sub LeProximo()
		
		' Errors raised here are skipped instead of being reported through the error routine. Only
		' sMoveDados's own handler sets Retorno 2.
		On Error Resume Next
		
		If mvarDset Is Nothing Then
			mvarRetorno = 1
		Else
			' The move happens before the EOF test. The row that MontaSet already loaded is
			' therefore never loaded twice.
			mvarDset.MoveNext()
			If mvarDset.EOF Then
				mvarRetorno = 1
			Else
				' sMoveDados sets Retorno 0 on success. LeProximo itself only ever sets 1.
				Call sMoveDados()
			End If
		End If
		
	End Sub
	
	'--- Duplica os apóstrofos de um texto usado como literal SQL
	Private Function fSqlTexto(ByVal pTexto As String) As String
		' Example: AB'C becomes AB''C, so a quoted literal keeps the apostrophe and the SQL string
		' is not cut short. Every key filter wraps text values with this function.
		fSqlTexto = Replace(pTexto, "'", "''")
	End Function
	
	''' <summary>
	''' Called last by New. It has no body, so all starting state comes from New.
	''' </summary>
	Private Sub Class_Initialize_VB6()
	End Sub
	
	''' <summary>
	''' Reached only through Dispose. It closes the recordset, ignores any error from Close, and
	''' always drops the reference. It leaves the caller's connection open.
	''' </summary>
	Private Sub Class_Terminate_VB6()
		
		'--- Fecha e libera o objeto do Resultset
		On Error Resume Next
		If Not mvarDset Is Nothing Then
			mvarDset.Close()
		End If
		mvarDset = Nothing
		
	End Sub
	
	''' <summary>
	''' Starts with no connection, no recordset, TipoBanco -1, and both search flags False.
	''' mvarTotalSet starts False but becomes True as soon as BD is assigned. Numeric fields begin
	''' at 0 and the text fields are assigned explicitly.
	''' </summary>
	Public Sub New()
		MyBase.New()
		mvarChaveExiste = False
		mvarBuscaChave = False
		mvarCn = Nothing
		mvarDset = Nothing
		' This -1 is the value MontaSet, BuscaChave and CalcNroRegs test for. A caller must assign
		' TipoBanco before using them.
		mvarTipoBanco = -1
		mvarBDEsquema = ""
		mdrfCodEmpresa = ""
		mdrfCodRetencao = ""
		mdrfIdentificacao = ""
		mdrfNomeBenef = ""
		Class_Initialize_VB6()
	End Sub
	
	''' <summary>
	''' Runs the cleanup once and suppresses finalization. The class defines no finalizer, so the
	''' call changes nothing for it.
	''' </summary>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		Dispose(True)
		System.GC.SuppressFinalize(Me)
	End Sub
	
	''' <summary>
	''' The disposing flag is ignored, and cleanup always closes only the recordset. The connection
	''' remains the caller's to close.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		Class_Terminate_VB6()
	End Sub
End Class
