Imports CR77Lib
Imports CR77Lib.oLib
Imports VBLibrary.VB6Methods

''' <summary>
''' Holds one row of the PESSOA_PESS table in private fields exposed as properties. BuscaPessoa and
''' LeProximo fill the fields from the database, and Salva writes them back. The caller must assign
''' BD before calling any of these, then read Retorno after each call to learn the outcome.
''' </summary>
Friend Class oPesPes
    Implements IDisposable
	' local variable(s) to hold property value(s)
	Private mvarCn As ADODB.Connection 'local copy
	''' <summary>
	''' Recordset opened by BuscaPessoa and left open so LeProximo can keep stepping through it. It
	''' is closed by FechaSet, by the next BuscaPessoa, or by Dispose. Salva never touches it.
	''' </summary>
	Private mvarDset As ADODB.Recordset
	''' <summary>
	''' Status of the last operation. 0 means the row was loaded or saved, 1 means no row or the end
	''' of the recordset, and 2 means no connection or an error went through oErr. Salva adds 15
	''' (insert asked but the code already exists) and 45 (update asked but the code does not
	''' exist).
	''' </summary>
	Private mvarRetorno As Short
	''' <summary>
	''' Key used in the WHERE clause of both BuscaPessoa and Salva, so it must be set before either
	''' call. sMoveDados overwrites it with the value read from the row.
	''' </summary>
	Private mpesCodPessoa As Integer
	Private mpesNroFilial As Short
	Private mpesNomeExtenso As String
	Private mpesNomeReduzido As String
	Private mpesEndRua As String
	Private mpesEndNumero As String
	Private mpesEndComplem As String
	Private mpesEndBairro As String
	Private mpesEndCidade As String
	Private mpesEndEstado As String
	Private mpesEndCEP As String
	Private mpesTelefone As String
	Private mpesRamal As String
	Private mpesFax As String
	Private mpesEmail As String
	Private mpesCandidato As Short
	Private mpesTipoPessoa As String
	Private mpesConfidencial As Short
	Private mpesMatrExterna As Integer
	Private mpesReserva As String
    Private mpesUserID As String
    Private mpesUserPwd As String
    Private mpesTelComercial As String
    Private mpesTelCelular As String
    Private mpesLocalizacao As String
    Private mpesTelCelularExtra As String

    Public Property CodPessoa() As Integer
        Get
            CodPessoa = mpesCodPessoa
        End Get
        Set(ByVal Value As Integer)
            mpesCodPessoa = Value
        End Set
    End Property

    Public Property NroFilial() As Short
        Get
            NroFilial = mpesNroFilial
        End Get
        Set(ByVal Value As Short)
            mpesNroFilial = Value
        End Set
    End Property

    Public Property NomeExtenso() As String
        Get
            NomeExtenso = mpesNomeExtenso
        End Get
        Set(ByVal Value As String)
            mpesNomeExtenso = Value
        End Set
    End Property

    Public Property NomeReduzido() As String
        Get
            NomeReduzido = mpesNomeReduzido
        End Get
        Set(ByVal Value As String)
            mpesNomeReduzido = Value
        End Set
    End Property

    Public Property EndRua() As String
        Get
            EndRua = mpesEndRua
        End Get
        Set(ByVal Value As String)
            mpesEndRua = Value
        End Set
    End Property

    Public Property EndNumero() As String
        Get
            EndNumero = mpesEndNumero
        End Get
        Set(ByVal Value As String)
            mpesEndNumero = Value
        End Set
    End Property

    Public Property EndComplem() As String
        Get
            EndComplem = mpesEndComplem
        End Get
        Set(ByVal Value As String)
            mpesEndComplem = Value
        End Set
    End Property

    Public Property EndBairro() As String
        Get
            EndBairro = mpesEndBairro
        End Get
        Set(ByVal Value As String)
            mpesEndBairro = Value
        End Set
    End Property

    Public Property EndCidade() As String
        Get
            EndCidade = mpesEndCidade
        End Get
        Set(ByVal Value As String)
            mpesEndCidade = Value
        End Set
    End Property

    Public Property EndEstado() As String
        Get
            EndEstado = mpesEndEstado
        End Get
        Set(ByVal Value As String)
            mpesEndEstado = Value
        End Set
    End Property

    Public Property EndCEP() As String
        Get
            EndCEP = mpesEndCEP
        End Get
        Set(ByVal Value As String)
            mpesEndCEP = Value
        End Set
    End Property

    Public Property Telefone() As String
        Get
            Telefone = mpesTelefone
        End Get
        Set(ByVal Value As String)
            mpesTelefone = Value
        End Set
    End Property

    Public Property Ramal() As String
        Get
            Ramal = mpesRamal
        End Get
        Set(ByVal Value As String)
            mpesRamal = Value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Fax = mpesFax
        End Get
        Set(ByVal Value As String)
            mpesFax = Value
        End Set
    End Property

    Public Property Email() As String
        Get
            Email = mpesEmail
        End Get
        Set(ByVal Value As String)
            mpesEmail = Value
        End Set
    End Property

    Public Property Candidato() As Short
        Get
            Candidato = mpesCandidato
        End Get
        Set(ByVal Value As Short)
            mpesCandidato = Value
        End Set
    End Property

    Public Property TipoPessoa() As String
        Get
            TipoPessoa = mpesTipoPessoa
        End Get
        Set(ByVal Value As String)
            mpesTipoPessoa = Value
        End Set
    End Property

    Public Property Confidencial() As Short
        Get
            Confidencial = mpesConfidencial
        End Get
        Set(ByVal Value As Short)
            mpesConfidencial = Value
        End Set
    End Property

    Public Property MatrExterna() As Integer
        Get
            MatrExterna = mpesMatrExterna
        End Get
        Set(ByVal Value As Integer)
            mpesMatrExterna = Value
        End Set
    End Property

    Public Property Reserva() As String
        Get
            Reserva = mpesReserva
        End Get
        Set(ByVal Value As String)
            mpesReserva = Value
        End Set
    End Property

    Public Property UserID() As String
        Get
            UserID = mpesUserID
        End Get
        Set(ByVal Value As String)
            mpesUserID = Value
        End Set
    End Property

    Public Property UserPWD() As String
        Get
            UserPWD = mpesUserPwd
        End Get
        Set(ByVal Value As String)
            mpesUserPwd = Value
        End Set
    End Property

    Public Property TelComercial() As String
        Get
            TelComercial = mpesTelComercial
        End Get
        Set(value As String)
            mpesTelComercial = Value
        End Set
    End Property

    Public Property TelCelular() As String
        Get
            TelCelular = mpesTelCelular
        End Get
        Set(Value As String)
            mpesTelCelular = Value
        End Set
    End Property
    Public Property TelCelularExtra() As String
        Get
            TelCelularExtra = mpesTelCelularExtra
        End Get
        Set(Value As String)
            mpesTelCelularExtra = Value
        End Set
    End Property

    Public Property Localizacao() As String
        Get
            Localizacao = mpesLocalizacao
        End Get
        Set(Value As String)
            mpesLocalizacao = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the reference is kept. This class never opens or closes the connection, so the caller
    ''' owns its lifetime, and Dispose leaves it open.
    ''' </summary>
    Public Property BD() As ADODB.Connection  'local copy
        Get
            BD = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            mvarCn = Value
        End Set
    End Property

    ''' <summary>
    ''' Every exit path of BuscaPessoa, Salva and sMoveDados assigns this. It is therefore
    ''' meaningful only right after one of those calls, not as a lasting state.
    ''' </summary>
    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property


    ''' <summary>
    ''' Loads the row whose key is CodPessoa into the fields. The recordset stays open in mvarDset
    ''' so that LeProximo can continue from it.
    ''' </summary>
    Public Sub BuscaPessoa()
        Dim SQL As String
        SQL = ""
        ' This check comes before On Error is armed, so a missing connection shows its own message
        ' and returns 2 instead of passing through oErr.
        If mvarCn Is Nothing Then
            MsgBox6("oPes001:Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: BuscaPessoa")
            mvarRetorno = 2
            Exit Sub
        End If
        On Error GoTo MyErr
        ' Closes any recordset left by an earlier lookup before the field is replaced, so each
        ' call holds at most one open recordset.
        If Not (mvarDset Is Nothing) Then
            mvarDset.Close()
            mvarDset = Nothing
        End If

        SQL = "SELECT * "
        SQL = SQL & " FROM PESSOA_PESS "
        ' The key is an Integer, so it is concatenated without quotes. For example, code 42 gives
        ' "WHERE pesCodPessoa=42".
        SQL = SQL & " WHERE pesCodPessoa=" & mpesCodPessoa

        mvarDset = mvarCn.Execute(SQL, , 0)
        ' When nothing matches, the properties keep whatever values they held before. Callers must
        ' test Retorno = 1 rather than read the fields.
        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' Retorno = 0 is set inside sMoveDados, not here, so a failed copy there still leaves 1 or
        ' 2.
        sMoveDados()

        Exit Sub

' Any ADO error while opening the lookup reports through oErr and leaves the status at 2. mvarDset
' may still hold the last assigned recordset.
MyErr:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaPessoa")
        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Releases the lookup recordset once the caller has finished reading it. Resume Next means an
    ''' already closed or failed recordset is ignored. The loaded property values are kept.
    ''' </summary>
    Public Sub FechaSet()
        On Error Resume Next
        If Not (mvarDset Is Nothing) Then
            mvarDset.Close()
        End If
        mvarDset = Nothing

    End Sub

    ''' <summary>
    ''' pModo = 1 asks for an insert, and any other value asks for an update. The SELECT probe
    ''' decides whether the request fits the current state of the table before any write is built.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)
        Dim SQL As String
        Dim dsetSalva As ADODB.Recordset
        Dim vInsere As Short

        SQL = ""

        On Error GoTo MyErr

        SQL = "SELECT * FROM PESSOA_PESS"
        SQL = SQL & " WHERE "
        SQL = SQL & " pesCodPessoa = " & CStr(mpesCodPessoa)

        ' The probe only needs EOF. It is a separate recordset, so an open lookup in mvarDset is
        ' not disturbed by saving.
        dsetSalva = mvarCn.Execute(SQL, , 0)

        ' Decision table: with no row, mode 1 inserts and any other mode returns 45. With a row,
        ' mode 1 returns 15 and any other mode updates. For example, Salva(1) for an existing code
        ' 42 writes nothing and sets Retorno to 15.
        If dsetSalva.EOF Then
            If pModo = 1 Then
                vInsere = 1
            Else
                mvarRetorno = 45
                GoTo Sai
            End If
        Else
            If pModo = 1 Then
                mvarRetorno = 15
                GoTo Sai
            Else
                vInsere = 0
            End If
        End If

        ' vInsere carries the outcome of the probe into the choice between INSERT and UPDATE.
        If vInsere = 1 Then
            ' Monta o insert
            SQL = "INSERT INTO PESSOA_PESS("
            SQL = SQL & " pesCodPessoa,"
            SQL = SQL & " pesNroFilial,"
            SQL = SQL & " pesNomeExtenso,"
            SQL = SQL & " pesNomeReduzido,"
            SQL = SQL & " pesEndRua,"
            SQL = SQL & " pesEndNumero,"
            SQL = SQL & " pesEndComplem,"
            SQL = SQL & " pesEndBairro,"
            SQL = SQL & " pesEndCidade,"
            SQL = SQL & " pesEndEstado,"
            SQL = SQL & " pesEndCEP,"
            SQL = SQL & " pesTelefone,"
            SQL = SQL & " pesRamal,"
            SQL = SQL & " pesFax,"
            SQL = SQL & " pesEmail,"
            SQL = SQL & " pesCandidato,"
            SQL = SQL & " pesTipoPessoa,"
            SQL = SQL & " pesConfidencial,"
            SQL = SQL & " pesMatrExterna,"
            SQL = SQL & " pesReserva,"
            SQL = SQL & " pesUserID,"
            SQL = SQL & " pesUserPwd,"
            SQL = SQL & " pesTelComercial,"
            SQL = SQL & " pesTelCelular,"
            SQL = SQL & " pesLocalizacao,"
            SQL = SQL & " pesTelCelularExtra)"

            SQL = SQL & " VALUES ("
            ' Numeric fields go in unquoted through CStr. The column order here must match the
            ' column list above, field by field.
            SQL = SQL & CStr(mpesCodPessoa) & ","
            SQL = SQL & CStr(mpesNroFilial) & ","
            ' Some text fields pass through oLib.CR_fCheckTexto, while the rest only double their
            ' single quotes with Replace. The same field uses the same treatment in both INSERT
            ' and UPDATE.
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesNomeExtenso) & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesNomeReduzido) & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesEndRua) & "',"
            ' Doubling the quote keeps an apostrophe inside the SQL literal. For example, a
            ' complement of D'Ajuda becomes 'D''Ajuda'.
            SQL = SQL & "'" & Replace(mpesEndNumero, "'", "''") & "',"
            SQL = SQL & "'" & Replace(mpesEndComplem, "'", "''") & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesEndBairro) & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesEndCidade) & "',"
            SQL = SQL & "'" & Replace(mpesEndEstado, "'", "''") & "',"
            SQL = SQL & "'" & Replace(mpesEndCEP, "'", "''") & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesTelefone) & "',"
            SQL = SQL & "'" & Replace(mpesRamal, "'", "''") & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesFax) & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesEmail) & "',"
            SQL = SQL & CStr(mpesCandidato) & ","
            SQL = SQL & "'" & Replace(mpesTipoPessoa, "'", "''") & "',"
            SQL = SQL & CStr(mpesConfidencial) & ","
            SQL = SQL & CStr(mpesMatrExterna) & ","
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesReserva) & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesUserID) & "',"
            SQL = SQL & "'" & Replace(mpesUserPwd, "'", "''") & "',"
            SQL = SQL & "'" & Replace(mpesTelComercial, "'", "''") & "',"
            SQL = SQL & "'" & Replace(mpesTelCelular, "'", "''") & "',"
            SQL = SQL & "'" & oLib.CR_fCheckTexto(mpesLocalizacao) & "',"
            SQL = SQL & "'" & Replace(mpesTelCelularExtra, "'", "''") & "')"
        Else
            ' Monta o UPDATE
            SQL = "UPDATE PESSOA_PESS SET "
            ' pesCodPessoa is not in the SET list because it is the key. The row is found by the
            ' WHERE clause at the end instead.
            SQL = SQL & "pesNroFilial = " & mpesNroFilial & ","
            SQL = SQL & "pesNomeExtenso ='" & oLib.CR_fCheckTexto(mpesNomeExtenso) & "',"
            SQL = SQL & "pesNomeReduzido ='" & oLib.CR_fCheckTexto(mpesNomeReduzido) & "',"
            SQL = SQL & "pesEndRua ='" & oLib.CR_fCheckTexto(mpesEndRua) & "',"
            SQL = SQL & "pesEndNumero ='" & Replace(mpesEndNumero, "'", "''") & "',"
            SQL = SQL & "pesEndComplem ='" & Replace(mpesEndComplem, "'", "''") & "',"
            SQL = SQL & "pesEndBairro ='" & oLib.CR_fCheckTexto(mpesEndBairro) & "',"
            SQL = SQL & "pesEndCidade ='" & oLib.CR_fCheckTexto(mpesEndCidade) & "',"
            SQL = SQL & "pesEndEstado ='" & Replace(mpesEndEstado, "'", "''") & "',"
            SQL = SQL & "pesEndCEP ='" & Replace(mpesEndCEP, "'", "''") & "',"
            SQL = SQL & "pesTelefone ='" & oLib.CR_fCheckTexto(mpesTelefone) & "',"
            SQL = SQL & "pesRamal ='" & Replace(mpesRamal, "'", "''") & "',"
            SQL = SQL & "pesFax ='" & oLib.CR_fCheckTexto(mpesFax) & "',"
            SQL = SQL & "pesEmail ='" & oLib.CR_fCheckTexto(mpesEmail) & "',"
            SQL = SQL & "pesCandidato = " & CStr(mpesCandidato) & ","
            SQL = SQL & "pesTipoPessoa ='" & Replace(mpesTipoPessoa, "'", "''") & "',"
            SQL = SQL & "pesConfidencial = " & CStr(mpesConfidencial) & ","
            SQL = SQL & "pesMatrExterna = " & CStr(mpesMatrExterna) & ","
            SQL = SQL & "pesReserva ='" & oLib.CR_fCheckTexto(mpesReserva) & "',"
            SQL = SQL & "pesUserId='" & oLib.CR_fCheckTexto(mpesUserID) & "',"
            SQL = SQL & "pesUserPwd='" & Replace(mpesUserPwd, "'", "''") & "',"
            SQL = SQL & "pesTelComercial='" & Replace(mpesTelComercial, "'", "''") & "',"
            SQL = SQL & "pesTelCelular='" & Replace(mpesTelCelular, "'", "''") & "',"
            SQL = SQL & "pesLocalizacao='" & oLib.CR_fCheckTexto(mpesLocalizacao) & "',"
            SQL = SQL & "pesTelCelularExtra='" & Replace(mpesTelCelularExtra, "'", "''") & "'"
            SQL = SQL & " WHERE "
            SQL = SQL & " pesCodPessoa = " & mpesCodPessoa
        End If
        ' The write runs directly on the connection with no transaction of its own. Retorno
        ' becomes 0 only when Execute returns without raising.
        mvarCn.Execute(SQL, , -1)
        mvarRetorno = 0

' This point is reached on success, on the 15/45 mode mismatches, and through Resume Sai after an
' error. In every case only the probe recordset is closed here.
Sai:
        If Not (dsetSalva Is Nothing) Then
            dsetSalva.Close()
        End If
        dsetSalva = Nothing
        Exit Sub

MyErr:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        mvarRetorno = 2
        ' Resume Sai clears the error state and still runs the cleanup. The status stays 2.
        Resume Sai

    End Sub

    ''' <summary>
    ''' Copies the current row of mvarDset into the fields. It is called by BuscaPessoa after a
    ''' match and by LeProximo after each move.
    ''' </summary>
    Private Sub sMoveDados()

        On Error GoTo MyErr


        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' Prefixing "0" turns a null numeric column into "0", which converts to 0. A value of 123
        ' becomes "0123", which converts back to 123.
        mpesCodPessoa = 0 & mvarDset.Fields("pesCodPessoa").Value
        mpesNroFilial = 0 & mvarDset.Fields("pesnroFilial").Value
        ' Concatenating with "" turns a null text column into an empty string, so the String
        ' fields never receive DBNull.
        mpesNomeExtenso = "" & mvarDset.Fields("pesNomeExtenso").Value
        mpesNomeReduzido = "" & mvarDset.Fields("pesNomeReduzido").Value
        mpesEndRua = "" & mvarDset.Fields("pesEndRua").Value
        mpesEndNumero = "" & mvarDset.Fields("pesEndNumero").Value
        mpesEndComplem = "" & mvarDset.Fields("pesEndComplem").Value
        mpesEndBairro = "" & mvarDset.Fields("pesEndBairro").Value
        mpesEndCidade = "" & mvarDset.Fields("pesEndCidade").Value
        mpesEndEstado = "" & mvarDset.Fields("pesEndEstado").Value
        mpesEndCEP = "" & mvarDset.Fields("pesEndCEP").Value
        mpesTelefone = "" & mvarDset.Fields("pesTelefone").Value
        mpesRamal = "" & mvarDset.Fields("pesRamal").Value
        mpesFax = "" & mvarDset.Fields("pesFax").Value
        mpesEmail = "" & mvarDset.Fields("pesEmail").Value
        mpesCandidato = 0 & mvarDset.Fields("pesCandidato").Value
        mpesTipoPessoa = "" & mvarDset.Fields("pesTipoPessoa").Value
        mpesConfidencial = 0 & mvarDset.Fields("pesConfidencial").Value
        mpesMatrExterna = 0 & mvarDset.Fields("pesMatrExterna").Value
        mpesTelComercial = "" & mvarDset.Fields("pesTelComercial").Value
        mpesTelCelular = "" & mvarDset.Fields("pesTelCelular").Value
        mpesLocalizacao = "" & mvarDset.Fields("pesLocalizacao").Value
        mpesReserva = "" & mvarDset.Fields("pesReserva").Value
        mpesTelCelularExtra = "" & mvarDset.Fields("pesTelCelularExtra").Value

        mpesEmail = "" & mvarDset.Fields("pesEmail").Value
        ' Login columns are read last. If they fail, every other field has already been copied.
        mpesUserID = "" & mvarDset.Fields("pesUserId").Value
        mpesUserPwd = "" & mvarDset.Fields("pesUserPwd").Value

        mvarRetorno = 0

        Exit Sub
MyErr:
        ' When oErr returns 5, execution resumes at the statement after the failing field, so the
        ' remaining fields are still copied. Any other result stops the copy, and earlier fields
        ' keep their new values.
        If oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados") = 5 Then Resume Next
        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Advances the recordset left open by BuscaPessoa and loads the next row. A caller loops while
    ''' Retorno is 0.
    ''' </summary>
    Public Sub LeProximo()
        ' Errors from MoveNext are swallowed here. The EOF test that follows decides the result,
        ' and sMoveDados handles its own errors.
        On Error Resume Next
        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If
        ' Calling this before BuscaPessoa, or after FechaSet, finds mvarDset empty and returns 1
        ' without moving.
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
    ''' Cleanup shared by Dispose. It closes only the lookup recordset and ignores errors if it is
    ''' already closed.
    ''' </summary>
    Private Sub Class_Terminate_VB6()
        On Error Resume Next
        If Not (mvarDset Is Nothing) Then
            mvarDset.Close()
        End If
        mvarDset = Nothing

    End Sub

    ''' <summary>
    ''' Every String field starts as "" and every numeric field as 0. A new object saved with only
    ''' some properties set writes empty text and zeros for the others.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarCn = Nothing
        mvarDset = Nothing
        mpesNomeExtenso = ""
        mpesNomeReduzido = ""
        mpesEndRua = ""
        mpesEndNumero = ""
        mpesEndComplem = ""
        mpesEndBairro = ""
        mpesEndCidade = ""
        mpesEndEstado = ""
        mpesEndCEP = ""
        mpesTelefone = ""
        mpesRamal = ""
        mpesFax = ""
        mpesEmail = ""
        mpesTipoPessoa = ""
        mpesReserva = ""
        mpesUserID = ""
        mpesUserPwd = ""
        mpesTelComercial = ""
        mpesTelCelular = ""
        mpesLocalizacao = ""
        mpesTelCelularExtra = ""
        ' Runs after the fields are set, keeping the same initialization order as before.
        Class_Initialize_VB6()
    End Sub
    ''' <summary>
    ''' SuppressFinalize is called because no finalizer needs to run once the recordset has been
    ''' released here.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' The disposing flag is not examined, so both paths run the same recordset cleanup.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub
End Class
