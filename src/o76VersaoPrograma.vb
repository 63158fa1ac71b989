Option Strict Off
Option Explicit On

Imports VBLibrary.VB6Methods

''' <summary>
''' Holds one row of SIS_VERSAO_PROGRAMA, keyed by program name. Retorno reports the outcome of the
''' last MontaSet, Salva or sMoveDados call: 0 ok, 1 no row, 2 error.
''' </summary>
Friend Class o76VersaoPrograma
	
	'Declaração de variáveis
	Private mvarCn As ADODB.Connection
	Private mvarDset As ADODB.Recordset
	Private mvarRetorno As Short
	Private mvarTotalSet As Boolean
	Private mvarOrdemSet As Short
	Private mvarTipoBanco As Short
	
	'Variáveis da classe
	Private mvpgNomePrograma As String
	Private mvpgVersao As String
    Private mvpgTamanho As Integer
	Private mvpgDataHora As String
	
	'Objetivo da rotina: Atribuir / retornar nome do programa.
    Public Property NomePrograma() As String
        Get
            NomePrograma = mvpgNomePrograma
        End Get
        Set(ByVal Value As String)
            mvpgNomePrograma = Value
        End Set
    End Property
	
	Public Property VERSAO() As String
        Get
            VERSAO = mvpgVersao
        End Get
        Set(ByVal Value As String)
            mvpgVersao = Value
        End Set
    End Property
	
    Public Property Tamanho() As Integer
        Get
            Tamanho = mvpgTamanho
        End Get
        Set(ByVal Value As Integer)
            mvpgTamanho = Value
        End Set
    End Property
	
	'Objetivo da rotina: Atribuir / retornar data/hora da última atualização.
	Public Property DataHora() As String
        Get
            DataHora = mvpgDataHora
        End Get
        Set(ByVal Value As String)
            mvpgDataHora = Value
        End Set
    End Property
	
	'Objetivo da rotina: Estabelecer e retornar o banco de dados ativo.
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
	
	'Objetivo da rotina: Estabelecer o tipo de banco de dados a ser trabalhado.
	Public WriteOnly Property TipoBanco() As Short
        Set(ByVal Value As Short)
            mvarTipoBanco = Value
        End Set
    End Property
	
	'Objetivo da rotina: Informar a ordem segundo a qual o objeto será apresentado.
	Public WriteOnly Property OrdemSet() As Short
        Set(ByVal Value As Short)
            mvarOrdemSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the row whose name equals NomePrograma in full. On success the status comes from
    ''' sMoveDados; an empty result leaves the properties unchanged and sets 1.
    ''' </summary>
    Public Sub MontaSet()

        'Objetivo da rotina: Montar e retornar recordset contendo objeto.
        'Retornos:
        '0 - Ok
        '1 - EOF de cursor
        '2 - error grave

        On Error GoTo Trata_Erro

        Dim CmdMontaSet As String = "" 'Armazena comando principal

        'Se a Conexão com o banco não estiver setada, erro grave.
        If IsNothing(mvarCn) Then
            MsgBox6("oVersaoPrograma:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        'Instanciando recordset.
        If Not IsNothing(mvarDset) AndAlso mvarDset.State = 1 Then mvarDset.Close()
        mvarDset = Nothing
        mvarDset = New ADODB.Recordset

        'Montando comando.
        CmdMontaSet = "SELECT * FROM SIS_VERSAO_PROGRAMA"

        'Estabelecendo condição.
        CmdMontaSet = CmdMontaSet & " WHERE vpgNomePrograma ='" & Replace(mvpgNomePrograma, "'", "''") & "'"

        'Executando comando.
        mvarDset = mvarCn.Execute(CmdMontaSet, , 0)

        'Se o recordset estiver vazio, retornando EOF, senão, movendo dados
        'para objeto.
        If mvarDset.EOF Then
            mvarRetorno = 1
        Else
            sMoveDados()
        End If

        Exit Sub

Trata_Erro:

        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2 'ERRO GRAVE

    End Sub

    ''' <summary>
    ''' Inserts the row when no row matches the key and updates it otherwise.
    ''' </summary>
    Public Sub Salva()

        'Objetivo da rotina: Gravar dados em banco de dados.
        'Retornos: 
        '0 - Ok
        '2 - error grave

        On Error GoTo Trata_Erro

        Dim CmdSalva As String 'Armazena comando de execução
        Dim ExisteCampo As Short 'determina se será inclusão ou alteração
        Dim SET_Existe As ADODB.Recordset 'Armazena recordset para checar se o campo já existe

        'Montando comando SQL para verificar se o programa já existe.
        CmdSalva = "SELECT * FROM SIS_VERSAO_PROGRAMA"

        'Restringindo por campos chaves para descobrir
        'se o campo existe.
        CmdSalva = CmdSalva & " WHERE vpgNomePrograma ='" & Replace(Microsoft.VisualBasic.Left(mvpgNomePrograma, 8), "'", "''") & "'"

        SET_Existe = mvarCn.Execute(CmdSalva, , 0)

        'Se o recordset estiver vazio, o programa ainda não existe.
        If SET_Existe.EOF = True Then
            ExisteCampo = 1 'Não Existe: incluir

        Else
            ExisteCampo = 0 'Existe: alterar
        End If

DEFINE_COMANDO:

        If ExisteCampo = 1 Then

            '********************************** INCLUINDO *********************************

            'Montando comando de inclusão
            CmdSalva = "INSERT INTO SIS_VERSAO_PROGRAMA("

            'Campos
            CmdSalva = CmdSalva & "vpgNomePrograma,"
            CmdSalva = CmdSalva & "vpgVersao,"
            CmdSalva = CmdSalva & "vpgTamanho,"
            CmdSalva = CmdSalva & "vpgDataHora)"

            'Valores
            CmdSalva = CmdSalva & " VALUES ("

            CmdSalva = CmdSalva & "'" & Replace(Microsoft.VisualBasic.Left(mvpgNomePrograma, 8), "'", "''") & "',"
            CmdSalva = CmdSalva & "'" & Replace(mvpgVersao, "'", "''") & "',"
            ' Tamanho is written unquoted as a number, e.g. 1234 gives "1234,".
            CmdSalva = CmdSalva & mvpgTamanho & ","
            CmdSalva = CmdSalva & "'" & CR77Lib.oLib.CR_fCheckTexto(mvpgDataHora) & "')"

        Else

            '********************************** ALTERANDO *********************************

            CmdSalva = "UPDATE SIS_VERSAO_PROGRAMA SET "
            CmdSalva = CmdSalva & "vpgVersao ='" & Replace(mvpgVersao, "'", "''") & "',"
            CmdSalva = CmdSalva & "vpgTamanho = " & mvpgTamanho & ","
            CmdSalva = CmdSalva & "vpgDataHora ='" & CR77Lib.oLib.CR_fCheckTexto(mvpgDataHora) & "'"
            CmdSalva = CmdSalva & " WHERE "
            CmdSalva = CmdSalva & " vpgNomePrograma ='" & Replace(Microsoft.VisualBasic.Left(mvpgNomePrograma, 8), "'", "''") & "'" 'Verifica qual programa alterar
        End If

        mvarCn.Execute(CmdSalva)

        ' Status 0 is set only after the write succeeds; an error jumps past it.
        mvarRetorno = 0

ENCERRA:

        'Fechando o cursor
        If Not IsNothing(SET_Existe) Then SET_Existe.Close()
        SET_Existe = Nothing

        Exit Sub

Trata_Erro:

        ' When the handler returns 4, the command is built and run again from DEFINE_COMANDO,
        ' reusing the earlier insert-or-update decision; any other result ends with status 2.
        If CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva Programa: " & mvpgNomePrograma) = 4 Then
            Resume DEFINE_COMANDO
        End If

        mvarRetorno = 2
        Resume ENCERRA
    End Sub

	Private Sub sMoveDados()
		
		'Objetivo da rotina: Mover dados do recordset para as variáveis internas
		'da classe.
		'Retornos:
		'0 - Ok
		'1 - EOF de cursor
		'2 - Erro Inesperado
		
		On Error GoTo Trata_Erro
		
		' A recordset that was never built counts as no row (1), not as an error.
		If Not (mvarDset Is Nothing) Then
			If mvarDset.EOF Then
				mvarRetorno = 1
				Exit Sub
			End If
			
			' Null columns become "" or 0 so the properties never hold DBNull.
			If IsDBNull(mvarDset.Fields("vpgNomePrograma").Value) Then
				mvpgNomePrograma = ""
			Else
				mvpgNomePrograma = mvarDset.Fields("vpgNomePrograma").Value
			End If
			
			If IsDBNull(mvarDset.Fields("vpgVersao").Value) Then
				mvpgVersao = ""
			Else
				mvpgVersao = mvarDset.Fields("vpgVersao").Value
			End If
			
			If IsDBNull(mvarDset.Fields("vpgTamanho").Value) Then
                mvpgTamanho = 0
            Else
                mvpgTamanho = mvarDset.Fields("vpgTamanho").Value
            End If

            If IsDBNull(mvarDset.Fields("vpgDataHora").Value) Then
                mvpgDataHora = ""
            Else
                mvpgDataHora = mvarDset.Fields("vpgDataHora").Value
            End If

			mvarRetorno = 0 'OK
			
		Else
			mvarRetorno = 1
		End If
		
		Exit Sub
		
Trata_Erro: 
		
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
		mvarRetorno = 2
	End Sub
	
	'Inicializa a classe na criação
	Private Sub Class_Initialize_VB6()
		
		mvarCn = Nothing
		mvarDset = Nothing
		mvarTipoBanco = - 1
		
	End Sub
	
	'Encerra a classe na destruição
	Private Sub Class_Terminate_VB6()
		
		On Error Resume Next
		
		If Not IsNothing(mvarDset) And mvarDset.State = 1 Then
			mvarDset.Close()
		End If
		
		mvarDset = Nothing
		
	End Sub
	''' <summary>
	''' Strings start empty so the properties never return Nothing before a load.
	''' </summary>
	Public Sub New()
        MyBase.New()
        mvarTipoBanco = -1
		mvpgNomePrograma = ""
		mvpgVersao = ""
		mvpgDataHora = ""
        Class_Initialize_VB6()
    End Sub
	
	Protected Overrides Sub Finalize()
		Class_Terminate_VB6()
        MyBase.Finalize()
    End Sub
End Class
