Option Explicit On

Imports ADODB
Imports VBLibrary
Imports CR77Lib.oLib
Imports CR77Lib.oErr

''' <summary>
''' Data access for rows of COMPR_REND_OCORR. Every public call reports through Retorno: 0 means
''' done, 1 means no row or end of set, and 2 means an error that was shown to the user. Callers
''' should check Retorno after each call.
''' </summary>
Friend Class oCompRendOcor
	Implements IDisposable
	''*************************************************************************************
	'' Declaração dos objetos acessórios à classe
	''*************************************************************************************

	'' Definição de variáveis-objeto
	''----------------------------------------------------------------------------------
	Private mvarCn As Connection = Nothing
	Private mvarDset As Recordset = Nothing
	''' <summary>
	''' This value is kept until the next call that sets it. Properties read after a failed call
	''' can still hold values from an earlier row.
	''' </summary>
	Private mvarRetorno As Short
	Private mvarTotalSet As Boolean
	Private mvarOrdemSet As Short
	Private mvarTipoBanco As Short = -1
	Private mvarPrimeiro As Boolean

	''*************************************************************************************
	'' Declaração das propriedades da classe.
	''*************************************************************************************

	'' Definição de atributos da classe
	''----------------------------------------------------------------------------------
	Private mcpoCodEmpresa As String = ""
	Private mcpoNroFilial As Short
	Private mcpoCodRetencao As String = ""
	Private mcpoCodPessoa As Integer
	Private mcpoCodTipoPessoa As String = ""
	Private mcpoCodAgrupMatr As String = ""

	Private mcpoNroMatrExterno As Integer
	Private mcpoNomeBenef As String = ""
	Private mcpoCodEmpresaAtu As String = ""
	Private mcpoNroFilialAtu As Short
	Private mcpoCodTipoPessoaAtu As String = ""
	Private mcpoNroMatrExternoAtu As Integer
	Private mcpoOcorrencia As String = ""

	Public Property CodEmpresa() As String
		Get
			CodEmpresa = mcpoCodEmpresa
		End Get
		Set(ByVal Value As String)
			mcpoCodEmpresa = Value
		End Set
	End Property

	Public Property NroFilial() As Short
		Get
			NroFilial = mcpoNroFilial
		End Get
		Set(ByVal Value As Short)
			mcpoNroFilial = Value
		End Set
	End Property

	Public Property CodRetencao() As String
		Get
			CodRetencao = mcpoCodRetencao
		End Get
		Set(ByVal Value As String)
			mcpoCodRetencao = Value
		End Set
	End Property

	Public Property CodPessoa() As Integer
		Get
			CodPessoa = mcpoCodPessoa
		End Get
		Set(ByVal Value As Integer)
			mcpoCodPessoa = Value
		End Set
	End Property

	Public Property CodTipoPessoa() As String
		Get
			CodTipoPessoa = mcpoCodTipoPessoa
		End Get
		Set(ByVal Value As String)
			mcpoCodTipoPessoa = Value
		End Set
	End Property

	Public Property CodAgrupMatr() As String
		Get
			CodAgrupMatr = mcpoCodAgrupMatr
		End Get
		Set(ByVal Value As String)
			mcpoCodAgrupMatr = Value
		End Set
	End Property

	Public Property NroMatrExterno() As Integer
		Get
			NroMatrExterno = mcpoNroMatrExterno
		End Get
		Set(ByVal Value As Integer)
			mcpoNroMatrExterno = Value
		End Set
	End Property

	Public Property NomeBenef() As String
		Get
			NomeBenef = mcpoNomeBenef
		End Get
		Set(ByVal Value As String)
			mcpoNomeBenef = Value
		End Set
	End Property

	Public Property CodEmpresaAtu() As String
		Get
			CodEmpresaAtu = mcpoCodEmpresaAtu
		End Get
		Set(ByVal Value As String)
			mcpoCodEmpresaAtu = Value
		End Set
	End Property

	Public Property NroFilialAtu() As Short
		Get
			NroFilialAtu = mcpoNroFilialAtu
		End Get
		Set(ByVal Value As Short)
			mcpoNroFilialAtu = Value
		End Set
	End Property

	Public Property CodTipoPessoaAtu() As String
		Get
			CodTipoPessoaAtu = mcpoCodTipoPessoaAtu
		End Get
		Set(ByVal Value As String)
			mcpoCodTipoPessoaAtu = Value
		End Set
	End Property

	Public Property NroMatrExternoAtu() As Integer
		Get
			NroMatrExternoAtu = mcpoNroMatrExternoAtu
		End Get
		Set(ByVal Value As Integer)
			mcpoNroMatrExternoAtu = Value
		End Set
	End Property

	Public Property Ocorrencia() As String
		Get
			Ocorrencia = mcpoOcorrencia
		End Get
		Set(ByVal Value As String)
			mcpoOcorrencia = Value
		End Set
	End Property

	''
	'' Public Property BD
	''
	'' Finalidade:        Conexão transferida para a Classe
	''**********************************************************************************
	Public Property BD() As Connection
		Get
			' The connection belongs to the caller. Dispose only closes the recordset
			' and does not close or release mvarCn.
			BD = mvarCn
		End Get
		Set(ByVal Value As Connection)
			' Assigning a connection also turns TotalSet on. Setting TotalSet to False must
			' happen after BD if it is wanted.
			mvarCn = Value
			mvarTotalSet = True
		End Set
	End Property

	''
	'' Public Property Retorno
	''
	'' Finalidade:        Código de retorno
	''**********************************************************************************
	Public ReadOnly Property Retorno() As Short
		Get
			Retorno = mvarRetorno
		End Get
	End Property

	''
	'' Public Property TotalSet
	''
	'' Finalidade:        Transferir total de registros selecionados
	''**********************************************************************************
	Public WriteOnly Property TotalSet() As Boolean
		Set(ByVal Value As Boolean)
			mvarTotalSet = Value
		End Set
	End Property

	''
	'' Public Property TipoBanco
	''
	'' Finalidade:        Tipo do Banco de Dados
	''**********************************************************************************
	Public WriteOnly Property TipoBanco() As Short
		Set(ByVal Value As Short)
			mvarTipoBanco = Value
		End Set
	End Property

	''
	'' Public Property OrdemSet
	''
	'' Finalidade:        Ordenação da pesquisa
	''**********************************************************************************
	Public WriteOnly Property OrdemSet() As Short
		Set(ByVal Value As Short)
			mvarOrdemSet = Value
		End Set
	End Property

	''
	'' Public Sub MontaSet
	''
	'' Finalidade:        Gerar recordset de uma tabela de forma "Read-Only"
	''**********************************************************************************
	Public Sub MontaSet()
		On Error GoTo Montar_Erro
		''----------------------------------------------------------------------------------
		Dim sSQL As String = ""
		'  Verificação de possíveis erros e retorno de descrição e código
		If mvarCn Is Nothing Then
			VB6Methods.MsgBox6("oCompRendOcor:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If
		' -1 is the initial value of mvarTipoBanco. The query is refused until TipoBanco has
		' been set to some other value.
		If mvarTipoBanco = -1 Then
			VB6Methods.MsgBox6("oCompRendOcor:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
			mvarRetorno = 2
			Exit Sub
		End If

		' Each call replaces the previous recordset. Navigation then starts again from the new
		' result.
		If Not mvarDset Is Nothing Then
			If mvarDset.State <> ObjectStateEnum.adStateClosed Then mvarDset.Close()
		End If
		mvarDset = Nothing
		mvarDset = New Recordset
		sSQL = "SELECT * FROM COMPR_REND_OCORR"
		sSQL = sSQL & " WHERE "
		' Single quotes are doubled so the value stays inside its literal. For example, abc'd
		' is sent as 'abc''d'. Numeric keys are written with CStr and are not quoted.
		sSQL = sSQL & " cpoCodEmpresa ='" & Replace(mcpoCodEmpresa, "'", "''") & "'"
		sSQL = sSQL & " AND cpoNroFilial = " & CStr(mcpoNroFilial)
		sSQL = sSQL & " AND cpoCodRetencao ='" & Replace(mcpoCodRetencao, "'", "''") & "'"
		sSQL = sSQL & " AND cpoCodPessoa = " & CStr(mcpoCodPessoa)
		' This leaves the cursor on the first matching row, but the row is not copied into the
		' properties. Only sMoveDados does that, and it is reached here only through
		' LeProximo, whose first call after this copies that row without moving.
		mvarDset = mvarCn.Execute(sSQL, , 0)
		mvarPrimeiro = True
		' When EOF is already true right after opening, no row matched the four keys. That is
		' reported as 1, not as an error.
		If mvarDset.EOF Then
			mvarRetorno = 1
		Else
			mvarRetorno = 0
		End If

		Exit Sub
Montar_Erro: 
		oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
		mvarRetorno = 2

	End Sub

	''
	'' Public Sub Salva
	''
	'' Finalidade:        Salvar o registro da Tabela COMPR_REND_OCORR
	''**********************************************************************************
	Public Sub Salva()
		On Error GoTo Salvar_Erro
		''----------------------------------------------------------------------------------
		''
		'' Definição e Carga de variáveis do tipo caracter
		''----------------------------------------------------------------------------------
		Dim sSQL As String = ""

		''
		'' Monta comando Sql para INSERT na tabela
		''----------------------------------------------------------------------------------
		sSQL = "INSERT INTO COMPR_REND_OCORR("
		sSQL = sSQL & "cpoCodEmpresa,"
		sSQL = sSQL & "cpoNroFilial,"
		sSQL = sSQL & "cpoCodRetencao,"
		sSQL = sSQL & "cpoCodPessoa,"
		sSQL = sSQL & "cpoCodTipoPessoa,"
		sSQL = sSQL & "cpoCodAgrupMatr,"
		sSQL = sSQL & "cpoNroMatrExterno,"
		sSQL = sSQL & "cpoNomeBenef,"
		sSQL = sSQL & "cpoCodEmpresaAtu,"
		sSQL = sSQL & "cpoNroFilialAtu,"
		sSQL = sSQL & "cpoCodTipoPessoaAtu,"
		sSQL = sSQL & "cpoNroMatrExternoAtu,"
		sSQL = sSQL & "cpoOcorrencia)"
		sSQL = sSQL & " VALUES ("
		sSQL = sSQL & "'" & Replace(mcpoCodEmpresa, "'", "''") & "',"
		sSQL = sSQL & CStr(mcpoNroFilial) & ","
		sSQL = sSQL & "'" & Replace(mcpoCodRetencao, "'", "''") & "',"
		sSQL = sSQL & CStr(mcpoCodPessoa) & ","
		sSQL = sSQL & "'" & Replace(mcpoCodTipoPessoa, "'", "''") & "',"
		sSQL = sSQL & "'" & Replace(mcpoCodAgrupMatr, "'", "''") & "',"
		sSQL = sSQL & CStr(mcpoNroMatrExterno) & ","
		' NomeBenef and Ocorrencia go through CR_fCheckTexto instead of the quote doubling
		' used for the other text columns.
		sSQL = sSQL & "'" & oLib.CR_fCheckTexto(mcpoNomeBenef) & "',"
		sSQL = sSQL & "'" & Replace(mcpoCodEmpresaAtu, "'", "''") & "',"
		sSQL = sSQL & CStr(mcpoNroFilialAtu) & ","
		sSQL = sSQL & "'" & Replace(mcpoCodTipoPessoaAtu, "'", "''") & "',"
		sSQL = sSQL & CStr(mcpoNroMatrExternoAtu) & ","
		sSQL = sSQL & "'" & oLib.CR_fCheckTexto(mcpoOcorrencia) & "')"

		' Retorno becomes 0 only after Execute returns. Any error the provider raises, such as
		' a rejected row, jumps to Salvar_Erro and sets Retorno to 2.
		mvarCn.Execute(sSQL, , -1)
		mvarRetorno = 0
Salvar_Fim: 
		Exit Sub

Salvar_Erro: 
		oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
		mvarRetorno = 2

		Resume Salvar_Fim

	End Sub

	''
	'' Private Sub sMoveDados
	''
	'' Finalidade:       Mover os dados da tabela para as variáveis da classe
	''**********************************************************************************
	Private Sub sMoveDados()

		On Error GoTo MoveDados_Erro
		''----------------------------------------------------------------------------------

		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		End If

		' Both the missing-recordset case and the end-of-set case report 1. The properties
		' keep the values they had before the call.
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If
		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoCodEmpresa").Value) Then
			mcpoCodEmpresa = ""
		Else
			mcpoCodEmpresa = mvarDset.Fields("cpoCodEmpresa").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoNroFilial").Value) Then
			mcpoNroFilial = 0
		Else
			' The Value is converted implicitly to the field's type. A value outside the Short
			' or Integer range raises an error that leads to MoveDados_Erro with Retorno 2.
			' Fields copied before that point hold the new row, and the later fields keep
			' their old values.
			mcpoNroFilial = mvarDset.Fields("cpoNroFilial").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoCodRetencao").Value) Then
			mcpoCodRetencao = ""
		Else
			mcpoCodRetencao = mvarDset.Fields("cpoCodRetencao").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoCodPessoa").Value) Then
			mcpoCodPessoa = 0
		Else
			mcpoCodPessoa = mvarDset.Fields("cpoCodPessoa").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoCodTipoPessoa").Value) Then
			mcpoCodTipoPessoa = ""
		Else
			mcpoCodTipoPessoa = mvarDset.Fields("cpoCodTipoPessoa").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoCodAgrupMatr").Value) Then
			mcpoCodAgrupMatr = ""
		Else
			mcpoCodAgrupMatr = mvarDset.Fields("cpoCodAgrupMatr").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoNroMatrExterno").Value) Then
			mcpoNroMatrExterno = 0
		Else
			mcpoNroMatrExterno = mvarDset.Fields("cpoNroMatrExterno").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoNomeBenef").Value) Then
			mcpoNomeBenef = ""
		Else
			mcpoNomeBenef = mvarDset.Fields("cpoNomeBenef").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoCodEmpresaAtu").Value) Then
			mcpoCodEmpresaAtu = ""
		Else
			mcpoCodEmpresaAtu = mvarDset.Fields("cpoCodEmpresaAtu").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoNroFilialAtu").Value) Then
			mcpoNroFilialAtu = 0
		Else
			mcpoNroFilialAtu = mvarDset.Fields("cpoNroFilialAtu").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoCodTipoPessoaAtu").Value) Then
			mcpoCodTipoPessoaAtu = ""
		Else
			mcpoCodTipoPessoaAtu = mvarDset.Fields("cpoCodTipoPessoaAtu").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoNroMatrExternoAtu").Value) Then
			mcpoNroMatrExternoAtu = 0
		Else
			mcpoNroMatrExternoAtu = mvarDset.Fields("cpoNroMatrExternoAtu").Value
		End If

		'
		' Transfere valor da tabela para atributo da classe
		' UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If IsDBNull(mvarDset.Fields("cpoOcorrencia").Value) Then
			mcpoOcorrencia = ""
		Else
			mcpoOcorrencia = mvarDset.Fields("cpoOcorrencia").Value
		End If

		' Retorno becomes 0 only after all twelve columns have been copied.
		mvarRetorno = 0
		Exit Sub

MoveDados_Erro: 
		oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
		mvarRetorno = 2

	End Sub

	''
	'' Public Sub Exclui
	''
	'' Finalidade: Apagar registros da tabela COMPR_REND_OCORR
	''
	Public Sub Exclui(ByVal pModo As Short)

		'
		' Monta sql para excluir registros da tabela
		'
		Dim sSQL As String = ""
		On Error GoTo Excluir_Erro
		''----------------------------------------------------------------------------------
		sSQL = "DELETE FROM COMPR_REND_OCORR"
		' Only pModo = 0 limits the delete to the current CodEmpresa. Any other value sends
		' the DELETE with no WHERE clause, so every row of the table is removed.
		If pModo = 0 Then
			sSQL = sSQL & " WHERE cpoCodEmpresa = " & "'" & Replace(mcpoCodEmpresa, "'", "''") & "'"
		End If

		mvarCn.Execute(sSQL, , -1)
		mvarRetorno = 0
		Exit Sub

Excluir_Erro: 
		oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
		mvarRetorno = 2

	End Sub

	''
	'' Public Sub LeProximo
	''
	'' Finalidade: Mover as informações do próximo recordset
	''
	Public Sub LeProximo()

		' A failed move and failures inside sMoveDados are shown and reported as 2.
		On Error Resume Next
		''----------------------------------------------------------------------------------
		If mvarDset Is Nothing Then
			mvarRetorno = 1
			Exit Sub
		End If

		' The cursor moves before the copy, except on the first call after MontaSet, which
		' loads the row the cursor is already on.
		If mvarPrimeiro Then
			mvarPrimeiro = False
		Else
			mvarDset.MoveNext()
		End If
		If Err.Number <> 0 Then
			oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: LeProximo")
			mvarRetorno = 2
			Exit Sub
		End If
		' After the last row, Retorno is 1 and the properties still hold the last row that was
		' read.
		If mvarDset.EOF Then
			mvarRetorno = 1
			Exit Sub
		End If

		sMoveDados()

	End Sub

	''
	'' Class Initialize
	''
	'' Finalidade: Inicializar a Classe
	''
	Private Sub Class_Initialize_VB6()
	End Sub

	''
	'' Class Terminate
	''
	'' Finalidade: Terminar a Classe
	''
	Private Sub Class_Terminate_VB6()
		' Errors are ignored so that Dispose never raises while the recordset is released.
		On Error Resume Next
		' UPGRADE_NOTE: Object mvarDset may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		If Not mvarDset Is Nothing Then
			If mvarDset.State <> ObjectStateEnum.adStateClosed Then mvarDset.Close()
		End If
		mvarDset = Nothing
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_VB6()
	End Sub
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		' do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean).
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
	''' <summary>
	''' The disposing flag is ignored. The same cleanup runs whatever value is passed.
	''' </summary>
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		' UPGRADE_NOTE: The class is implementing the Dispose Pattern.
		Class_Terminate_VB6()
	End Sub
End Class
