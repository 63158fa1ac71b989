' Reads rows from and inserts rows into the PARAMETRO_INSTALACAO table through ADODB, holding one
' row at a time in private fields exposed as properties. Salva inserts the current NroParam,
' NomeParam and Conteudo as a new row. Abre opens a recordset of all rows ordered by sequence
' number and loads the first row, and LeProximo advances that same recordset, so Abre must run
' before LeProximo. Each operation reports its outcome only through Retorno. Salva and Abre both
' use CR77LibLogin.HSIS.BDConexao rather than the connection stored through BDConexao.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Friend Class o76ParametroInicializacao
	Implements IDisposable

	Private mvarCn As ADODB.Connection
	''' <summary>
	''' Recordset kept open between Abre and LeProximo as a forward cursor; it is closed when Abre
	''' runs again or on Dispose.
	''' </summary>
	Private mvarDset As ADODB.Recordset
	Private mvarBDClasse As Short
    Private mvarParNroSeq As Short
    Private mvarNomeParam As String = ""
    Private mvarParConteudo As String = ""
    ''' <summary>
    ''' Set to 0 on success, 1 when no row is available, 2 on a Salva or Abre error and -1 on a
    ''' LeProximo error.
    ''' </summary>
    Private mvarRetorno As Short

    Public Property BDConexao() As ADODB.Connection
        Get
            BDConexao = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            mvarCn = Value
        End Set
    End Property

    Public WriteOnly Property BDClasse() As Short
        Set(ByVal Value As Short)
            mvarBDClasse = Value
        End Set
    End Property

    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property

    Public Property NomeParam() As String
        Get
            NomeParam = mvarNomeParam
        End Get
        Set(ByVal Value As String)
            mvarNomeParam = Value
        End Set
    End Property


    Public Property NroParam() As Short
        Get
            NroParam = mvarParNroSeq
        End Get
        Set(ByVal Value As Short)
            mvarParNroSeq = Value
        End Set
    End Property


    Public Property Conteudo() As String
        Get
            Conteudo = mvarParConteudo
        End Get
        Set(ByVal Value As String)
            mvarParConteudo = Value
        End Set
    End Property

    Public Sub Salva()
        On Error GoTo Salva_Err
        Dim mSQL As String
        Dim mCmd As ADODB.Command

        mSQL = "INSERT INTO PARAMETRO_INSTALACAO"
        mSQL = mSQL & "(parInsNroSequencial,parInsNomeParametro,parInsConteudoParam)"
        mSQL = mSQL & "VALUES("
        mSQL = mSQL & "?,"
        mSQL = mSQL & "?,"
        mSQL = mSQL & "?)"

        mCmd = New ADODB.Command
        mCmd.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        mCmd.CommandText = mSQL
        mCmd.Parameters.Append(mCmd.CreateParameter("parInsNroSequencial", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, , mvarParNroSeq))
        ' A varchar parameter needs a positive size, so an empty name still gets size 1, while
        ' "ABC" gets size 3; prefixing "" turns Nothing into an empty string.
        mCmd.Parameters.Append(mCmd.CreateParameter("parInsNomeParametro", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(mvarNomeParam)), "" & mvarNomeParam))
        mCmd.Parameters.Append(mCmd.CreateParameter("parInsConteudoParam", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(mvarParConteudo)), "" & mvarParConteudo))
        mCmd.Execute()

        mvarRetorno = 0
        Exit Sub

Salva_Err:
        ' Passes the error number and description to CR77Lib.oErr.CR_ExibeErros before Retorno is
        ' set to 2.
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: Salva", 0)
        mvarRetorno = 2
    End Sub

    Public Sub Abre()
        On Error GoTo Abre_Err
        Dim mSQL As String

        mSQL = "SELECT * FROM PARAMETRO_INSTALACAO "
        mSQL = mSQL & " ORDER BY parInsNroSequencial"

        ' Closing any earlier cursor first lets Abre be called again to restart from the first
        ' row.
        If Not mvarDset Is Nothing AndAlso mvarDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mvarDset.Close()
        Me.mvarDset = CR77LibLogin.HSIS.BDConexao.Execute(mSQL, , 0)
        ' On an empty table the fields keep their previous values; only Retorno signals that
        ' nothing was read.
        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If
        mvarParNroSeq = mvarDset.Fields("parInsNroSequencial").Value
        mvarNomeParam = "" & mvarDset.Fields("parInsNomeParametro").Value
        ' Content is trimmed of surrounding spaces, the name is not.
        mvarParConteudo = Trim("" & mvarDset.Fields("parInsConteudoParam").Value)

        mvarRetorno = 0
        Exit Sub

Abre_Err:

        mvarRetorno = 2
    End Sub


    Public Sub LeProximo()
        On Error GoTo LeProximo_Err
        ' If Abre never succeeded, mvarDset is Nothing, this call raises, and Retorno becomes -1.
        mvarDset.MoveNext()
        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If
        mvarParNroSeq = mvarDset.Fields("parInsNroSequencial").Value
        mvarNomeParam = "" & mvarDset.Fields("parInsNomeParametro").Value
        mvarParConteudo = Trim("" & mvarDset.Fields("parInsConteudoParam").Value)

        mvarRetorno = 0
        Exit Sub

LeProximo_Err:
        mvarRetorno = -1
    End Sub
    Private Sub Class_Initialize_VB6()
        On Error Resume Next
        mvarDset = Nothing
    End Sub
    Private Sub Class_Terminate_VB6()
        On Error Resume Next
        If Not mvarDset Is Nothing AndAlso mvarDset.State <> ADODB.ObjectStateEnum.adStateClosed Then mvarDset.Close()
        mvarDset = Nothing
    End Sub
    Public Sub New()
        Class_Initialize_VB6()
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' The disposing flag is ignored by the overload, so passing False still closes the
        ' recordset.
        Dispose(False)
        GC.SuppressFinalize(Me)
    End Sub
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub
End Class
