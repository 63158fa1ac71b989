' Keeps one DIRF_OCORR row in its properties and moves it to and from the database through SQL
' strings built by concatenation. MontaSet opens a filtered recordset and loads its first row
' through sMoveDados, and LeProximo walks the remaining rows. Saving takes two calls in order:
' BuscaChave records whether the key exists, then Salva chooses INSERT or UPDATE from that flag
' and the requested mode. ExcluiGeral and Exclui delete without reading. Every outcome is reported
' through Retorno, while some guard failures show a message box instead.
Option Strict Off
Option Explicit On

Imports CR77Lib.oErr
Imports VBLibrary.VB6Methods

Friend Class oDirfOcorrencia
	Implements IDisposable

	'Propriedades

    Private mvarChaveExiste As Boolean
	''' <summary>
	''' mvarBuscaChave only turns True when BuscaChave completes its query. Salva refuses to run
	''' while it is False, and only the constructor or a failed BuscaChave sets it back, so the
	''' caller must search again after changing key properties.
	''' </summary>
	Private mvarBuscaChave As Boolean
	Private mvarCn As ADODB.Connection
	Private mvarDset As ADODB.Recordset
	''' <summary>
	''' Status read through Retorno: 0 success, 1 no row or end of set, 2 error, 15 key already
	''' present on insert, 45 key absent on update.
	''' </summary>
	Private mvarRetorno As Short
	Private mvarTotalSet As Boolean
	Private mvarOrdemSet As Short
	''' <summary>
	''' -1 means the database type was never given. MontaSet and BuscaChave stop when it is -1, and
	''' no other value is checked.
	''' </summary>
	Private mvarTipoBanco As Short
	''' <summary>
	''' The prefix is glued straight onto the table name with no separator added. Within this file
	''' nothing assigns it after the constructor's empty string, so the statements name DIRF_OCORR
	''' unqualified.
	''' </summary>
	Private mvarBDEsquema As String
	
	' Variáveis Locais a Classe
	Private mdfoCodEmpresa As String
	Private mdfoNroFilial As Short
	Private mdfoCodRetencao As String
    Private mdfoCodPessoa As Integer
    Private mdfoCodTipoPessoa As String
	Private mdfoCodAgrupMatr As String
    Private mdfoNroMatrExterno As Integer
	Private mdfoNomeBenef As String
	''' <summary>
	''' The Atu fields are not part of the key. Salva writes them on insert and update, but no query
	''' filters on them.
	''' </summary>
	Private mdfoCodEmpresaAtu As String
	Private mdfoNroFilialAtu As Short
	Private mdfoCodTipoPessoaAtu As String
    Private mdfoNroMatrExternoAtu As Integer
	Private mdfoOcorrencia As String
	
	
	''' <summary>
	''' CodEmpresa, NroFilial, CodRetencao and CodPessoa form the key that MontaSet, BuscaChave and
	''' the UPDATE in Salva filter on.
	''' </summary>
	Public Property CodEmpresa() As String
		Get
			CodEmpresa = mdfoCodEmpresa
		End Get
		Set(ByVal Value As String)
			mdfoCodEmpresa = Value
		End Set
	End Property
	
''' <summary>
''' The statement has no WHERE clause, so every row of the table is deleted whatever the properties
''' hold.
''' </summary>
Public Sub ExcluiGeral()
	
	Dim sSQL As String

	On Error GoTo TrataErro
	
	'Monta SQL de Exclusão
	sSQL = "DELETE FROM " & mvarBDEsquema & "DIRF_OCORR"
	
	mvarCn.Execute(sSQL)
	
	mvarRetorno = 0
	Exit Sub
	
TrataErro: 
	oErr.CR_TrataErros((Err.Number), (Err.Description), 0, "Método: ExcluiGeralOcorr")
	mvarRetorno = 2
	Exit Sub
End Sub

	Public Property NroFilial() As Short
		Get
			NroFilial = mdfoNroFilial
		End Get
		Set(ByVal Value As Short)
			mdfoNroFilial = Value
		End Set
	End Property

	Public Property CodRetencao() As String
		Get
			CodRetencao = mdfoCodRetencao
		End Get
		Set(ByVal Value As String)
			mdfoCodRetencao = Value
		End Set
	End Property

	Public Property CodPessoa() As Integer
		Get
			CodPessoa = mdfoCodPessoa
		End Get
		Set(ByVal Value As Integer)
			mdfoCodPessoa = Value
		End Set
	End Property

	Public Property CodTipoPessoa() As String
		Get
			CodTipoPessoa = mdfoCodTipoPessoa
		End Get
		Set(ByVal Value As String)
			mdfoCodTipoPessoa = Value
		End Set
	End Property

	Public Property CodAgrupMatr() As String
		Get
			CodAgrupMatr = mdfoCodAgrupMatr
		End Get
		Set(ByVal Value As String)
			mdfoCodAgrupMatr = Value
		End Set
	End Property

	Public Property NroMatrExterno() As Integer
		Get
			NroMatrExterno = mdfoNroMatrExterno
		End Get
		Set(ByVal Value As Integer)
			mdfoNroMatrExterno = Value
		End Set
	End Property

	Public Property NomeBenef() As String
		Get
			NomeBenef = mdfoNomeBenef
		End Get
		Set(ByVal Value As String)
			mdfoNomeBenef = Value
		End Set
	End Property

	Public Property CodEmpresaAtu() As String
		Get
			CodEmpresaAtu = mdfoCodEmpresaAtu
		End Get
		Set(ByVal Value As String)
			mdfoCodEmpresaAtu = Value
		End Set
	End Property

	Public Property NroFilialAtu() As Short
		Get
			NroFilialAtu = mdfoNroFilialAtu
		End Get
		Set(ByVal Value As Short)
			mdfoNroFilialAtu = Value
		End Set
	End Property

	Public Property CodTipoPessoaAtu() As String
		Get
			CodTipoPessoaAtu = mdfoCodTipoPessoaAtu
		End Get
		Set(ByVal Value As String)
			mdfoCodTipoPessoaAtu = Value
		End Set
	End Property

	Public Property NroMatrExternoAtu() As Integer
		Get
			NroMatrExternoAtu = mdfoNroMatrExternoAtu
		End Get
		Set(ByVal Value As Integer)
			mdfoNroMatrExternoAtu = Value
		End Set
	End Property

	Public Property Ocorrencia() As String
		Get
			Ocorrencia = mdfoOcorrencia
		End Get
		Set(ByVal Value As String)
			mdfoOcorrencia = Value
		End Set
	End Property

    ''' <summary>
    ''' The connection stays the caller's: Class_Terminate closes only the recordset. Setting it
    ''' also sets mvarTotalSet to True.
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
	
	Public ReadOnly Property Retorno() As Short
		Get
			Retorno = mvarRetorno
		End Get
	End Property
	
	
	
    Public Sub MontaSet()

        Dim sSQL As String

        ' These two guards run before the error handler is armed. They report through a message
        ' box and status 2 rather than through CR_TrataErros.
        If mvarCn Is Nothing Then
            ' Mensagens via VB6; Conversão manual.
            MsgBox6("oDirfOcorrencia:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        If mvarTipoBanco = -1 Then
            ' Mensagens via VB6; Conversão manual.
            MsgBox6("oDirfOcorrencia:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        On Error GoTo TrataErro

        ' The previous recordset is closed first, so MontaSet always restarts browsing from a
        ' fresh result.
        If Not mvarDset Is Nothing Then
            mvarDset.Close()
            mvarDset = Nothing
        End If

        'Monta o .Open com Filtro
        sSQL = "SELECT * FROM " & mvarBDEsquema & "DIRF_OCORR"

        'Somente Registros da Empresa
        sSQL = sSQL & " WHERE "
        ' Single quotes are doubled before quoting; for example, a company code of D'A becomes
        ' 'D''A' in the statement.
        sSQL = sSQL & " dfoCodEmpresa ='" & Replace(mdfoCodEmpresa, "'", "''") & "'"
        ' Numeric key values are concatenated without quotes; for example, NroFilial 3 yields
        ' dfoNroFilial = 3.
        sSQL = sSQL & " AND dfoNroFilial = " & mdfoNroFilial
        sSQL = sSQL & " AND dfoCodRetencao ='" & Replace(mdfoCodRetencao, "'", "''") & "'"
        sSQL = sSQL & " AND dfoCodPessoa = " & mdfoCodPessoa

        mvarDset = mvarCn.Execute(sSQL, , 0)

        ' With an empty result the properties keep their previous values and status is 1.
        ' Otherwise sMoveDados loads the first row and sets the status itself.
        If mvarDset.EOF Then
            mvarRetorno = 1
        Else
            sMoveDados()
        End If

        Exit Sub

TrataErro:

        oErr.CR_TrataErros((Err.Number), (Err.Description), 0, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub

End Sub

''' <summary>
''' Uses the same key filter as MontaSet but a local recordset, so a set being walked with LeProximo
''' is left untouched. Retorno is not changed by this method.
''' </summary>
Public Function BuscaChave() As Boolean
	
	Dim sSQL As String
	Dim oSet As ADODB.Recordset
	
	' This exit returns False without touching mvarBuscaChave or mvarChaveExiste, so flags from an
	' earlier search still govern the next Salva.
	If mvarTipoBanco = - 1 Then
		' Mensagens via VB6; Conversão manual.
		MsgBox6("oDirfOcorrencia:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: BuscaChave")
		Exit Function
	End If
	
	On Error GoTo TrataErro
	
	'Monta o .Open com Filtro
	sSQL = "SELECT * FROM " & mvarBDEsquema & "DIRF_OCORR"
	
	'Somente Registros que queremos localizar
	sSQL = sSQL & " WHERE "
	sSQL = sSQL & " dfoCodEmpresa ='" & Replace(mdfoCodEmpresa, "'", "''") & "'"
	sSQL = sSQL & " AND dfoNroFilial = " & mdfoNroFilial
	sSQL = sSQL & " AND dfoCodRetencao ='" & Replace(mdfoCodRetencao, "'", "''") & "'"
	sSQL = sSQL & " AND dfoCodPessoa = " & mdfoCodPessoa
	
	oSet = mvarCn.Execute(sSQL, , 0)
	
	If oSet.EOF Then
		mvarChaveExiste = False
		BuscaChave = False
	Else
		mvarChaveExiste = True
		BuscaChave = True
	End If
	
	mvarBuscaChave = True
	
LimpaRecorset: 
	If Not oSet Is Nothing Then
		oSet.Close()
	End If
	oSet = Nothing
	
	Exit Function
	
' An error here includes a Nothing connection, since no guard checks it. Resume LimpaRecorset
' clears the error and returns to the cleanup, where a failed Execute leaves oSet as Nothing and
' nothing is closed.
TrataErro: 
	oErr.CR_TrataErros((Err.Number), (Err.Description), 0, "Método: BuscaChave")
	mvarBuscaChave = False
	BuscaChave = False
	Resume LimpaRecorset
	
End Function

''' <summary>
''' pModo 1 asks for an insert and any other value for an update. The choice is checked against the
''' flag left by BuscaChave.
''' </summary>
Public Sub Salva(ByVal pModo As Short)
	
	Dim sSQL As String
	Dim vInsere As Short
	
	If Not mvarBuscaChave Then
		' Mensagens via VB6; Conversão manual.
		MsgBox6("oDirfOcorrencia:Método BuscaChave não executado!", MsgBoxStyle.Critical, "Método: Salva")
		mvarRetorno = 2
		Exit Sub
	End If
	
	On Error GoTo TrataErro
	
	' For example, if the key was found and pModo is 1, status becomes 15 and nothing runs. If the
	' key was not found and pModo is 2, status becomes 45.
	If mvarChaveExiste = False Then
		If pModo = 1 Then
			vInsere = 1
		Else
			mvarRetorno = 45
			Exit Sub
		End If
	Else 
		If pModo = 1 Then
			mvarRetorno = 15
			Exit Sub
		Else
			vInsere = 0
		End If
	End If
	
	If vInsere = 1 Then
		sSQL = "INSERT INTO " & mvarBDEsquema & "DIRF_OCORR("
		sSQL = sSQL & "dfoCodEmpresa,"
		sSQL = sSQL & "dfoNroFilial,"
		sSQL = sSQL & "dfoCodRetencao,"
		sSQL = sSQL & "dfoCodPessoa,"
		sSQL = sSQL & "dfoCodTipoPessoa,"
		sSQL = sSQL & "dfoCodAgrupMatr,"
		sSQL = sSQL & "dfoNroMatrExterno,"
		sSQL = sSQL & "dfoNomeBenef,"
		sSQL = sSQL & "dfoCodEmpresaAtu,"
		sSQL = sSQL & "dfoNroFilialAtu,"
		sSQL = sSQL & "dfoCodTipoPessoaAtu,"
		sSQL = sSQL & "dfoNroMatrExternoAtu,"
		sSQL = sSQL & "dfoOcorrencia)"
		sSQL = sSQL & " VALUES ("
		sSQL = sSQL & "'" & Replace(mdfoCodEmpresa, "'", "''") & "',"
		sSQL = sSQL & mdfoNroFilial & ","
		sSQL = sSQL & "'" & Replace(mdfoCodRetencao, "'", "''") & "',"
		sSQL = sSQL & mdfoCodPessoa & ","
		sSQL = sSQL & "'" & Replace(mdfoCodTipoPessoa, "'", "''") & "',"
		sSQL = sSQL & "'" & Replace(mdfoCodAgrupMatr, "'", "''") & "',"
		sSQL = sSQL & mdfoNroMatrExterno & ","
        ' The beneficiary name and occurrence text pass through CR77Lib.oLib.CR_fCheckTexto
        ' instead of the inline quote doubling used for the code fields.
        sSQL = sSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(mdfoNomeBenef) & "',"
		sSQL = sSQL & "'" & Replace(mdfoCodEmpresaAtu, "'", "''") & "',"
		sSQL = sSQL & mdfoNroFilialAtu & ","
		sSQL = sSQL & "'" & Replace(mdfoCodTipoPessoaAtu, "'", "''") & "',"
		sSQL = sSQL & mdfoNroMatrExternoAtu & ","
        sSQL = sSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(mdfoOcorrencia) & "')"
	Else
		' Every non-key column is rewritten from the current properties. Properties never loaded
		' or set therefore overwrite stored data with empty strings or zeros.
		sSQL = "UPDATE " & mvarBDEsquema & "DIRF_OCORR SET "
		sSQL = sSQL & "dfoCodTipoPessoa ='" & Replace(mdfoCodTipoPessoa, "'", "''") & "',"
		sSQL = sSQL & "dfoCodAgrupMatr ='" & Replace(mdfoCodAgrupMatr, "'", "''") & "',"
		sSQL = sSQL & "dfoNroMatrExterno = " & mdfoNroMatrExterno & ","
        sSQL = sSQL & "dfoNomeBenef ='" & CR77Lib.oLib.CR_fCheckTexto(mdfoNomeBenef) & "',"
		sSQL = sSQL & "dfoCodEmpresaAtu ='" & Replace(mdfoCodEmpresaAtu, "'", "''") & "',"
		sSQL = sSQL & "dfoNroFilialAtu = " & mdfoNroFilialAtu & ","
		sSQL = sSQL & "dfoCodTipoPessoaAtu ='" & Replace(mdfoCodTipoPessoaAtu, "'", "''") & "',"
		sSQL = sSQL & "dfoNroMatrExternoAtu = " & mdfoNroMatrExternoAtu & ","
        sSQL = sSQL & "dfoOcorrencia ='" & CR77Lib.oLib.CR_fCheckTexto(mdfoOcorrencia) & "'"
		
		sSQL = sSQL & " WHERE "
		sSQL = sSQL & " dfoCodEmpresa ='" & Replace(mdfoCodEmpresa, "'", "''") & "'"
		sSQL = sSQL & " AND dfoNroFilial = " & mdfoNroFilial
		sSQL = sSQL & " AND dfoCodRetencao ='" & Replace(mdfoCodRetencao, "'", "''") & "'"
		sSQL = sSQL & " AND dfoCodPessoa = " & mdfoCodPessoa
		
	End If
	
	mvarCn.Execute(sSQL)
	
	mvarRetorno = 0
	
SaiSalva: 
	Exit Sub
	
' Any failure building or executing the statement ends with status 2. Resume SaiSalva clears the
' error before leaving.
TrataErro: 
	oErr.CR_TrataErros((Err.Number), (Err.Description), 0, "Método: Salva")
	mvarRetorno = 2
	Resume SaiSalva
	
End Sub

    ''' <summary>
    ''' Copies the current row into the fields, turning database nulls into empty strings or zero.
    ''' With Option Strict Off each assignment converts implicitly, and a conversion that fails
    ''' jumps to the handler.
    ''' </summary>
    Private Sub sMoveDados()

        On Error GoTo TrataErro

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        Else
            If mvarDset.EOF Then
                mvarRetorno = 1
                Exit Sub
            End If
        End If

        If IsDBNull(mvarDset.Fields("dfoCodEmpresa").Value) Then
            mdfoCodEmpresa = ""
        Else
            mdfoCodEmpresa = mvarDset.Fields("dfoCodEmpresa").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoNroFilial").Value) Then
            mdfoNroFilial = 0
        Else
            ' The target is a Short, so a stored 40000 overflows. The method then returns 2 with
            ' dfoCodEmpresa already copied and all later fields still holding the previous row.
            mdfoNroFilial = mvarDset.Fields("dfoNroFilial").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoCodRetencao").Value) Then
            mdfoCodRetencao = ""
        Else
            mdfoCodRetencao = mvarDset.Fields("dfoCodRetencao").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoCodPessoa").Value) Then
            mdfoCodPessoa = 0
        Else
            mdfoCodPessoa = mvarDset.Fields("dfoCodPessoa").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoCodTipoPessoa").Value) Then
            mdfoCodTipoPessoa = ""
        Else
            mdfoCodTipoPessoa = mvarDset.Fields("dfoCodTipoPessoa").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoCodAgrupMatr").Value) Then
            mdfoCodAgrupMatr = ""
        Else
            mdfoCodAgrupMatr = mvarDset.Fields("dfoCodAgrupMatr").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoNroMatrExterno").Value) Then
            mdfoNroMatrExterno = 0
        Else
            mdfoNroMatrExterno = mvarDset.Fields("dfoNroMatrExterno").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoNomeBenef").Value) Then
            mdfoNomeBenef = ""
        Else
            mdfoNomeBenef = mvarDset.Fields("dfoNomeBenef").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoCodEmpresaAtu").Value) Then
            mdfoCodEmpresaAtu = ""
        Else
            mdfoCodEmpresaAtu = mvarDset.Fields("dfoCodEmpresaAtu").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoNroFilialAtu").Value) Then
            mdfoNroFilialAtu = 0
        Else
            mdfoNroFilialAtu = mvarDset.Fields("dfoNroFilialAtu").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoCodTipoPessoaAtu").Value) Then
            mdfoCodTipoPessoaAtu = ""
        Else
            mdfoCodTipoPessoaAtu = mvarDset.Fields("dfoCodTipoPessoaAtu").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoNroMatrExternoAtu").Value) Then
            mdfoNroMatrExternoAtu = 0
        Else
            mdfoNroMatrExternoAtu = mvarDset.Fields("dfoNroMatrExternoAtu").Value
        End If

        If IsDBNull(mvarDset.Fields("dfoOcorrencia").Value) Then
            mdfoOcorrencia = ""
        Else
            mdfoOcorrencia = mvarDset.Fields("dfoOcorrencia").Value
        End If

        ' Status 0 is set only after all thirteen columns were copied without error.
        mvarRetorno = 0
        Exit Sub

TrataErro:

        oErr.CR_TrataErros((Err.Number), (Err.Description), 0, "Método: MoveDados")
        mvarRetorno = 2
        Exit Sub


    End Sub
	
	
	
''' <summary>
''' Only the company is filtered, so every branch, retention code and person of that company is
''' removed, and the other key properties are ignored.
''' </summary>
Public Sub Exclui()
	
	Dim sSQL As String

	On Error GoTo TrataErro
	
	'Monta SQL de Exclusão
	sSQL = "DELETE FROM " & mvarBDEsquema & "DIRF_OCORR"
	sSQL = sSQL & " WHERE "
	sSQL = sSQL & " dfoCodEmpresa ='" & Replace(mdfoCodEmpresa, "'", "''") & "'"
	
	mvarCn.Execute(sSQL)
	
	mvarRetorno = 0
	Exit Sub
	
TrataErro: 
	oErr.CR_TrataErros((Err.Number), (Err.Description), 0, "Método: Exclui")
	mvarRetorno = 2
	Exit Sub
End Sub


''' <summary>
''' MontaSet must have opened the set first. On Error Resume Next is active, so a failing MoveNext
''' does not reach an error handler, and callers stop looping when status becomes 1.
''' </summary>
Public Sub LeProximo()
	
	On Error Resume Next
	If mvarDset Is Nothing Then
		mvarRetorno = 1
	Else
		mvarDset.MoveNext()
		If mvarDset.EOF Then
			mvarRetorno = 1
		Else
			sMoveDados()
		End If
	End If
	
End Sub
	
	
Private Sub Class_Initialize_VB6()
	
End Sub

''' <summary>
''' Errors are ignored so that closing an already closed recordset cannot stop disposal.
''' </summary>
Private Sub Class_Terminate_VB6()
	On Error Resume Next
	
	If Not mvarDset Is Nothing Then
		mvarDset.Close()
	End If
	mvarDset = Nothing
	
End Sub

	''' <summary>
	''' String fields start empty so the Replace calls have text to work on, and numeric fields keep
	''' their default of 0. mvarTipoBanco starts at -1 so the type must be set before any query.
	''' </summary>
	Public Sub New()
		MyBase.New()
		mvarChaveExiste = False
		mvarBuscaChave = False
		mvarCn = Nothing
		mvarDset = Nothing
		mvarTipoBanco = - 1
		mvarBDEsquema = ""
		mdfoCodEmpresa = ""
		mdfoCodRetencao = ""
		mdfoCodTipoPessoa = ""
		mdfoCodAgrupMatr = ""
		mdfoNomeBenef = ""
		mdfoCodEmpresaAtu = ""
		mdfoCodTipoPessoaAtu = ""
		mdfoOcorrencia = ""
		Class_Initialize_VB6()
	End Sub

#Region "IDisposable Support"

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The disposing flag is not consulted, so both paths only release the recordset.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        Class_Terminate_VB6()
    End Sub

#End Region

End Class
