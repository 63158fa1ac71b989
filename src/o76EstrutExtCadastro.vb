' Maintains the definitions of user-defined extra fields in ESTRUT_CAMPO_USUARIO, each person's
' values for those fields in CAMPO_USUARIO, and the allowed enumerated values in
' CAD_EXTENSAO_ENUM_S (text) or CAD_EXTENSAO_ENUM_N (numeric). All of it is done with SQL sent on
' the ADODB connection assigned to BD. Query methods open a recordset kept in a field and copy its
' first row into the Usu, Vcu or ENUM properties. LeProximo or ENUMLeProximo then advance one row
' per call. Writes take their data from the same properties, so callers set or load them before
' calling Salva, Exclui or SalvaValorCmpUsr. Most methods report through Retorno, with errors also
' passed to CR77Lib.oErr.
Option Explicit On

Imports VB = Microsoft.VisualBasic

Friend Class o76EstrutExtCadastro
    Implements System.IDisposable

#Region "Constantes e Variaveis"

    ''' <summary>
    ''' Connection every query runs on. It starts as Nothing and is set through BD.
    ''' </summary>
    Private mvarCn As ADODB.Connection
    ''' <summary>
    ''' Field-definition rows opened by MontaSet, BuscaEstrutura or BuscaEstrTpPessoa. sMoveDados
    ''' copies its current row into the ecu fields, and LeProximo advances it.
    ''' </summary>
    Private mvarDset As ADODB.Recordset
    ''' <summary>
    ''' Holds the CAMPO_USUARIO row last read by BuscaValorCmpUsr.
    ''' </summary>
    Private mvarDsetVcu As ADODB.Recordset
    ''' <summary>
    ''' Ordered list of allowed values opened by ENUMBuscaValores and walked by ENUMLeProximo.
    ''' </summary>
    Private mvarEnum As ADODB.Recordset
    ''' <summary>
    ''' Status of the last call: 0 for success, 1 for no row or end of the recordset, 2 for an error
    ''' or a missing connection.
    ''' </summary>
    Private mvarRetorno As Short
    ''' <summary>
    ''' Database kind. The value 2 makes Exclui run without a transaction, and the value is also
    ''' handed to CR_FormatDataEdit when dates are written.
    ''' </summary>
    Private mvarTipoBanco As Short
    ''' <summary>
    ''' Chooses in BuscaEstrTpPessoa between a single field (False) and every field of the person
    ''' type (True).
    ''' </summary>
    Private mvarTotalSet As Boolean
    ''' <summary>
    ''' Read once in the constructor. At 24 or more, the two observation columns are read in
    ''' sMoveDados and written in Salva; below 24 they are left out of the SQL.
    ''' </summary>
    Private mvarPackAtual As Integer
    Private mecuUsuNroSeql As Short
    Private mecuUsuNomeCampo As String
    Private mecuUsuTamanhoCampo As Short
    Private mecuUsuTipoCampo As Short
    Private mecuUsuDecimais As Short
    Private mecuUsuEnumerado As Short
    Private mecuUsuObservacao As String
    Private mcusString As String
    Private mcusData As String
    Private mcusValorInt As Integer
    Private mcusValorDbl As Double
    Private mValorEnum As String
    ''' <summary>
    ''' Selects the enum table. 0 makes ENUMBuscaValores and ENUMLeProximo return 2. 1 selects the
    ''' text table CAD_EXTENSAO_ENUM_S, and any other value selects the numeric table
    ''' CAD_EXTENSAO_ENUM_N.
    ''' </summary>
    Private mTipoCampo As Short

#End Region

#Region "Propriedades"

    Public Property UsuNroSeql() As Short
        Get
            UsuNroSeql = mecuUsuNroSeql
        End Get
        Set(ByVal Value As Short)
            mecuUsuNroSeql = Value
        End Set
    End Property

    Public Property UsuNomeCampo() As String
        Get
            UsuNomeCampo = mecuUsuNomeCampo
        End Get
        Set(ByVal Value As String)
            mecuUsuNomeCampo = Value
        End Set
    End Property

    Public Property UsuObservacao() As String
        Get
            UsuObservacao = mecuUsuObservacao
        End Get
        Set(ByVal Value As String)
            mecuUsuObservacao = Value
        End Set
    End Property

    Public Property UsuTamanhoCampo() As Short
        Get
            UsuTamanhoCampo = mecuUsuTamanhoCampo
        End Get
        Set(ByVal Value As Short)
            mecuUsuTamanhoCampo = Value
        End Set
    End Property

    Public Property UsuTipoCampo() As Short
        Get
            UsuTipoCampo = mecuUsuTipoCampo
        End Get
        Set(ByVal Value As Short)
            mecuUsuTipoCampo = Value
        End Set
    End Property

    Public Property UsuDecimais() As Short
        Get
            UsuDecimais = mecuUsuDecimais
        End Get
        Set(ByVal Value As Short)
            mecuUsuDecimais = Value
        End Set
    End Property

    Public Property UsuEnumerado() As Short
        Get
            UsuEnumerado = mecuUsuEnumerado
        End Get
        Set(ByVal Value As Short)
            mecuUsuEnumerado = Value
        End Set
    End Property

    Public Property VcuString() As String
        Get
            VcuString = mcusString
        End Get
        Set(ByVal Value As String)
            mcusString = Value
        End Set
    End Property

    Public Property VcuData() As String
        Get
            VcuData = mcusData
        End Get
        Set(ByVal Value As String)
            mcusData = Value
        End Set
    End Property

    Public Property VcuValorInt() As Integer
        Get
            VcuValorInt = mcusValorInt
        End Get
        Set(ByVal Value As Integer)
            mcusValorInt = Value
        End Set
    End Property

    Public Property VcuValorDbl() As Double
        Get
            VcuValorDbl = mcusValorDbl
        End Get
        Set(ByVal Value As Double)
            mcusValorDbl = Value
        End Set
    End Property

    Public Property ENUMValor() As String
        Get
            ENUMValor = mValorEnum
        End Get
        Set(ByVal Value As String)
            mValorEnum = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before any ENUM method, because each one branches on it; there is no getter to
    ''' check it.
    ''' </summary>
    Public WriteOnly Property ENUMTipoCampo() As Short
        Set(ByVal Value As Short)
            mTipoCampo = Value
        End Set
    End Property

    Public Property BD() As ADODB.Connection
        Get
            BD = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            mvarCn = Value
        End Set
    End Property

    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mvarRetorno
        End Get
    End Property

    Public WriteOnly Property TipoBanco() As Short
        Set(ByVal Value As Short)
            mvarTipoBanco = Value
        End Set
    End Property

    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal Value As Boolean)
            mvarTotalSet = Value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Joins field definitions with CAMPO_USUARIO_TIPOPESSOA to get the fields linked to the person
    ''' type pTpPessoa. With TotalSet False, the result is narrowed to the field in UsuNroSeql and
    ''' pOrdemAlfa is ignored. With True, every linked field is returned, ordered by number or, when
    ''' pOrdemAlfa is True, by name. The first row is loaded into the properties, and LeProximo
    ''' gives the rest.
    ''' </summary>
    Public Sub BuscaEstrTpPessoa(ByVal pTpPessoa As String, _
                                Optional ByVal pOrdemAlfa As Boolean = False)

        On Error GoTo Trata_Erro


        Dim mSQL As String


        mSQL = ""

        If mvarCn Is Nothing Then
            Call CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: BuscaEstrTpPessoa", 1)
            mvarRetorno = 2
            Exit Sub
        End If
        ' Dropping the previous recordset first means that if the query fails, LeProximo finds
        ' Nothing and returns 1 instead of walking old rows.
        mvarDset = Nothing

        mSQL = "SELECT * FROM ESTRUT_CAMPO_USUARIO, CAMPO_USUARIO_TIPOPESSOA"
        mSQL = mSQL & " WHERE ecuUsuNroSeql = cmpUsuNroSeql"
        ' Single quotes are doubled so that a type code containing an apostrophe stays inside the
        ' string literal.
        mSQL = mSQL & " AND cmpUsuTipoPessoa = '" & Replace(pTpPessoa, "'", "''") & "'"

        If mvarTotalSet = False Then
            mSQL = mSQL & " AND ecuUsuNroSeql=" & mecuUsuNroSeql
        Else
            If pOrdemAlfa = False Then
                mSQL = mSQL & " ORDER BY ESTRUT_CAMPO_USUARIO.ecuUsuNroSeql"
            Else
                mSQL = mSQL & " ORDER BY ESTRUT_CAMPO_USUARIO.ecuUsuNomeCampo"
            End If
        End If

        mvarDset = mvarCn.Execute(mSQL, , 0)

        ' An empty result sets Retorno to 1 and leaves the properties with their previous values,
        ' since sMoveDados is not called.
        If mvarDset.EOF = True Then
            mvarRetorno = 1
        Else
            Call sMoveDados()
        End If


        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaEstTpPEssoa")
        mvarRetorno = 2


    End Sub
    ''' <summary>
    ''' Deletes the value one person holds for one field. A delete that matches no row is not an
    ''' error and still yields Retorno 0.
    ''' </summary>
    Public Sub ExcluiCmpUsr(ByVal pCodPess As Integer, _
                            ByVal pNroSeql As Short)
        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = "DELETE FROM CAMPO_USUARIO "
        mSQL = mSQL & " WHERE cusCodPessoa = " & pCodPess
        mSQL = mSQL & " AND cusUsuNroSeql = " & pNroSeql

        mvarCn.Execute(mSQL, , -1)

        mvarRetorno = 0

        Exit Sub

Trata_Erro:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: ExclusãoCmpUsr", 0)
        mvarRetorno = 2


    End Sub

    ''' <summary>
    ''' Returns the next field number as the current maximum plus one: with numbers 1, 2 and 7
    ''' stored it returns 8. On an empty table MAX is NULL, so it returns 1. On any error, including
    ''' a maximum of 32767 that cannot grow within a Short, it returns -1 and leaves Retorno
    ''' untouched.
    ''' </summary>
    Public Function GetProximoCampo() As Short
        On Error GoTo Trata_Erro

        Dim mSQL As String
        Dim mRs As ADODB.Recordset

        mSQL = "SELECT MAX(ecuUsuNroSeql) AS M FROM ESTRUT_CAMPO_USUARIO"

        mRs = mvarCn.Execute(mSQL, , 0)

        If mRs.EOF = False Then

            ' ADO looks up field names without regard to case, so "m" finds the column aliased M.
            If IsDBNull(mRs.Fields("m").Value) = False Then
                GetProximoCampo = mRs.Fields("m").Value + 1
            Else
                GetProximoCampo = 1
            End If

        Else
            GetProximoCampo = 1
        End If

Sai:
        mRs = Nothing
        Exit Function
Trata_Erro:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: GetProximoCampo", 0)
        GetProximoCampo = -1
        Resume Sai
    End Function

    ''' <summary>
    ''' Loads the definition with number pNroSeql into the Usu properties through sMoveDados. If
    ''' none exists, Retorno is 1 and the properties keep their previous values.
    ''' </summary>
    Public Sub BuscaEstrutura(ByVal pNroSeql As Short)

        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = ""

        If mvarCn Is Nothing Then
            Call CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: BuscaEstrutura", 1)
            mvarRetorno = 2
            Exit Sub
        End If
        mvarDset = Nothing

        mSQL = "SELECT * FROM ESTRUT_CAMPO_USUARIO"
        mSQL = mSQL & " WHERE ecuUsuNroSeql=" & pNroSeql

        mvarDset = mvarCn.Execute(mSQL, , 0)

        If mvarDset.EOF = True Then
            mvarRetorno = 1
        Else
            Call sMoveDados()
        End If


        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaEstrutura")
        mvarRetorno = 2


    End Sub

    ''' <summary>
    ''' Adds pValor to the allowed values of field pNroSeql unless it is already there. Calling it
    ''' twice with the same value leaves one row and still returns 0. Type 1 stores the text quoted,
    ''' with apostrophes doubled; any other type stores, unquoted, the number that CR_fDesformatVlr
    ''' produces from the text.
    ''' </summary>
    Public Sub ENUMGravaValor(ByVal pNroSeql As Short, ByVal pValor As String)

        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = ""
        If mTipoCampo = 1 Then
            mSQL = "SELECT * FROM CAD_EXTENSAO_ENUM_S"
            mSQL = mSQL & " WHERE NroCampo=" & pNroSeql
            mSQL = mSQL & " AND ValorEnumerado='" & Replace(pValor, "'", "''") & "'"
        Else
            mSQL = "SELECT * FROM CAD_EXTENSAO_ENUM_N"
            mSQL = mSQL & " WHERE NroCampo=" & pNroSeql
            mSQL = mSQL & " AND ValorEnumerado=" & CR77Lib.oLib.CR_fDesformatVlr(CObj(pValor))
        End If

        ' The SELECT is used only for its EOF flag, to decide whether the insert is needed.
        If mvarCn.Execute(mSQL, , 0).EOF Then

            If mTipoCampo = 1 Then
                ' The INSERT has no column list, so it relies on the table holding exactly the
                ' field number followed by the value.
                mSQL = "INSERT INTO CAD_EXTENSAO_ENUM_S VALUES("
                mSQL = mSQL & pNroSeql
                mSQL = mSQL & ",'" & Replace(pValor, "'", "''") & "')"
            Else
                mSQL = "INSERT INTO CAD_EXTENSAO_ENUM_N VALUES("
                mSQL = mSQL & pNroSeql
                mSQL = mSQL & "," & CR77Lib.oLib.CR_fDesformatVlr(CObj(pValor)) & ")"
            End If

            mvarCn.Execute(mSQL, , -1)

        End If

        mvarRetorno = 0

Sai:
        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: ENUMGravaValor", 0)
        mvarRetorno = 2
        Resume Sai
    End Sub

    ''' <summary>
    ''' Advances the list opened by ENUMBuscaValores and puts the next value in ENUMValor. Type 1
    ''' values are taken as stored; numeric values pass through CR_fFormataValor. Only the end and
    ''' error cases set Retorno: 1 at the end or when no list was opened, and 2 with ENUMValor
    ''' emptied when ENUMTipoCampo is 0.
    ''' </summary>
    Public Sub ENUMLeProximo()
        On Error Resume Next
        If (mTipoCampo = 0) Then
            mValorEnum = ""
            mvarRetorno = 2
            Exit Sub
        End If

        If mvarEnum Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        mvarEnum.MoveNext()

        If mvarEnum.EOF = True Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mTipoCampo = 1 Then
            mValorEnum = mvarEnum.Fields("ValorEnumerado").Value
        Else
            mValorEnum = CR77Lib.oLib.CR_fFormataValor(mvarEnum.Fields("ValorEnumerado").Value)
        End If


    End Sub
    ''' <summary>
    ''' Removes one allowed value from the table chosen by ENUMTipoCampo. The value is matched in
    ''' the same form ENUMGravaValor writes it, so text saved there is found here with the same
    ''' input.
    ''' </summary>
    Public Sub ENUMExcluiValor(ByVal pNroSeql As Short, ByVal pValor As String)

        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = ""
        If mTipoCampo = 1 Then
            mSQL = "DELETE FROM CAD_EXTENSAO_ENUM_S"
            mSQL = mSQL & " WHERE NroCampo=" & pNroSeql
            mSQL = mSQL & " AND ValorEnumerado='" & Replace(pValor, "'", "''") & "'"
        Else
            mSQL = "DELETE FROM CAD_EXTENSAO_ENUM_N"
            mSQL = mSQL & " WHERE NroCampo=" & pNroSeql
            mSQL = mSQL & " AND ValorEnumerado=" & CR77Lib.oLib.CR_fDesformatVlr(CObj(pValor))
        End If

        mvarCn.Execute(mSQL, , -1)

        mvarRetorno = 0


        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ENUMExcluiValor")
        mvarRetorno = 2


    End Sub

    ''' <summary>
    ''' Opens every allowed value of field pNroSeql in ascending order and loads the first into
    ''' ENUMValor; callers then call ENUMLeProximo until Retorno is 1. Order follows the column
    ''' type: 2 comes before 10 in the numeric table, but "10" comes before "2" in the text table.
    ''' </summary>
    Public Sub ENUMBuscaValores(ByVal pNroSeql As Short)

        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = ""

        If mvarCn Is Nothing Then
            Call CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: ENUMBuscaValores", 1)
            mvarRetorno = 2
            Exit Sub
        End If

        If mTipoCampo = 0 Then
            mvarRetorno = 2
            Exit Sub
        End If

        ' Releasing the old list before the query means that a failed query leaves Nothing, so
        ' ENUMLeProximo returns 1.
        mvarEnum = Nothing

        If mTipoCampo = 1 Then
            mSQL = "SELECT * FROM CAD_EXTENSAO_ENUM_S"
            mSQL = mSQL & " WHERE NroCampo=" & pNroSeql
        Else
            mSQL = "SELECT * FROM CAD_EXTENSAO_ENUM_N"
            mSQL = mSQL & " WHERE NroCampo=" & pNroSeql
        End If

        mSQL = mSQL & " ORDER BY ValorEnumerado ASC"

        mvarEnum = mvarCn.Execute(mSQL, , 0)

        If mvarEnum.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mTipoCampo = 1 Then
            mValorEnum = mvarEnum.Fields("ValorEnumerado").Value
        Else
            mValorEnum = CR77Lib.oLib.CR_fFormataValor(mvarEnum.Fields("ValorEnumerado").Value)
        End If


        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ENUMBuscaValores")
        mvarRetorno = 2


    End Sub
    ''' <summary>
    ''' Opens every field definition ordered by number and loads the first, so a loop of LeProximo
    ''' calls can cover the whole structure.
    ''' </summary>
    Public Sub MontaSet()

        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = ""

        If mvarCn Is Nothing Then
            Call CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: MontaSet", 1)
            mvarRetorno = 2
            Exit Sub
        End If
        mvarDset = Nothing

        mSQL = "SELECT * FROM ESTRUT_CAMPO_USUARIO order by ecuUsuNroSeql ASC"


        mvarDset = mvarCn.Execute(mSQL, , 0)

        If mvarDset.EOF = True Then
            mvarRetorno = 1
        Else
            Call sMoveDados()
        End If


        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Writes the definition held in the Usu properties, keyed by UsuNroSeql. pModo 1 means insert
    ''' and any other value means update. Whether the row exists is checked first: an insert on an
    ''' existing number reports code 15, and an update on a missing one reports code 45. Both give
    ''' Retorno 2 without writing. For example, field 8 absent with pModo 1 builds an INSERT, and
    ''' field 8 present with pModo 2 builds an UPDATE.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)

        On Error GoTo Trata_Erro

        Dim mSQL As String
        Dim mRs As ADODB.Recordset
        Dim mModo As Short

        mSQL = "SELECT *  FROM ESTRUT_CAMPO_USUARIO "
        mSQL = mSQL & " WHERE ecuUsuNroSeql = " & mecuUsuNroSeql


        mRs = mvarCn.Execute(mSQL, , 0)

        If mRs.EOF Then
            If pModo = 1 Then
                mModo = 1
            Else
                Call CR77Lib.oErr.CR_ExibeErros(45, "", 16, "Método: Salva", 1)
                mvarRetorno = 2
                GoTo Sai
            End If
        Else
            If pModo <> 1 Then
                mModo = 0
            Else
                Call CR77Lib.oErr.CR_ExibeErros(15, "", 16, "Método: Salva", 1)
                mvarRetorno = 2
                GoTo Sai
            End If
        End If

        If mModo = 1 Then
            mSQL = "INSERT INTO ESTRUT_CAMPO_USUARIO "
            mSQL = mSQL & "(ecuUsuNroSeql,ecuUsuNomeCampo,ecuUsuTamanhoCampo,"
            ' The observation columns appear only when mvarPackAtual is 24 or more, so the column
            ' list here and the values added below must change together.
            If mvarPackAtual >= 24 Then
                mSQL = mSQL & " ecuUsuTipoCampo, ecuUsuDecimais, ecuObservacao1, ecuObservacao2, ecuEnumerado) VALUES ("
            Else
                mSQL = mSQL & "ecuUsuTipoCampo,ecuUsuDecimais, ecuEnumerado) VALUES ("
            End If
            mSQL = mSQL & mecuUsuNroSeql & ","
            mSQL = mSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(mecuUsuNomeCampo) & "',"
            mSQL = mSQL & mecuUsuTamanhoCampo & ","
            mSQL = mSQL & mecuUsuTipoCampo & ","
            mSQL = mSQL & mecuUsuDecimais & ","
            If mvarPackAtual >= 24 Then
                ' The observation text is split in two: characters 1 to 249 go to ecuObservacao1
                ' and characters 250 to 499 to ecuObservacao2. A 300-character text puts 249
                ' characters in the first column and 51 in the second; anything after character
                ' 499 is not stored.
                mSQL = mSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(VB.Left(mecuUsuObservacao, 249)) & "',"
                mSQL = mSQL & "'" & CR77Lib.oLib.CR_fCheckTexto(VB.Mid(mecuUsuObservacao, 250, 250)) & "',"
            End If
            mSQL = mSQL & mecuUsuEnumerado & ")"
        Else
            mSQL = "UPDATE ESTRUT_CAMPO_USUARIO "
            mSQL = mSQL & " SET ecuUsuNomeCampo='" & CR77Lib.oLib.CR_fCheckTexto(mecuUsuNomeCampo) & "',"
            mSQL = mSQL & " ecuUsuTamanhoCampo=" & mecuUsuTamanhoCampo & ","
            mSQL = mSQL & " ecuUsuTipoCampo=" & mecuUsuTipoCampo & ","
            mSQL = mSQL & " ecuUsuDecimais=" & mecuUsuDecimais & ","
            If mvarPackAtual >= 24 Then
                mSQL = mSQL & " ecuObservacao1='" & CR77Lib.oLib.CR_fCheckTexto(VB.Left(mecuUsuObservacao, 249)) & "',"
                mSQL = mSQL & " ecuObservacao2='" & CR77Lib.oLib.CR_fCheckTexto(VB.Mid(mecuUsuObservacao, 250, 250)) & "',"
            End If
            mSQL = mSQL & " ecuEnumerado=" & mecuUsuEnumerado
            mSQL = mSQL & " WHERE ecuUsuNroSeql = " & mecuUsuNroSeql
        End If

        mvarCn.Execute(mSQL, , -1)

        mvarRetorno = 0

Sai:

        ' Sai is reached on success, on the two mode errors and from the error handler, so the
        ' existence recordset is closed on every path.
        If mRs Is Nothing = False Then
            mRs.Close()
        End If

        mRs = Nothing

        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        mvarRetorno = 2
        Resume Sai

    End Sub

    ''' <summary>
    ''' Copies the current row of mvarDset into the ecu fields, turning NULLs into 0 or an empty
    ''' string and trimming text. It is the shared loader behind MontaSet, BuscaEstrutura,
    ''' BuscaEstrTpPessoa and LeProximo. It sets Retorno to 0 after a full copy and to 1 when there
    ''' is no current row.
    ''' </summary>
    Private Sub sMoveDados()

        On Error GoTo Trata_Erro

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF = True Then
            mvarRetorno = 1
            Exit Sub
        End If

        If IsDBNull(mvarDset.Fields("ecuUsuNroSeql").Value) Then
            mecuUsuNroSeql = 0
        Else
            mecuUsuNroSeql = mvarDset.Fields("ecuUsuNroSeql").Value
        End If

        If IsDBNull(mvarDset.Fields("ecuUsuNomeCampo").Value) Then
            mecuUsuNomeCampo = ""
        Else
            mecuUsuNomeCampo = Trim(mvarDset.Fields("ecuUsuNomeCampo").Value)
        End If

        If IsDBNull(mvarDset.Fields("ecuUsuTamanhoCampo").Value) Then
            mecuUsuTamanhoCampo = 0
        Else
            mecuUsuTamanhoCampo = mvarDset.Fields("ecuUsuTamanhoCampo").Value
        End If

        If IsDBNull(mvarDset.Fields("ecuUsuTipoCampo").Value) Then
            mecuUsuTipoCampo = 0
        Else
            mecuUsuTipoCampo = mvarDset.Fields("ecuUsuTipoCampo").Value
        End If

        If IsDBNull(mvarDset.Fields("ecuUsuDecimais").Value) Then
            mecuUsuDecimais = 0
        Else
            mecuUsuDecimais = mvarDset.Fields("ecuUsuDecimais").Value
        End If
        ' Concatenating "0" with the column value avoids an IsDBNull test. VB's & treats DBNull as
        ' empty, so NULL becomes "0" and a stored 3 becomes "03", and both convert to a Short.
        mecuUsuEnumerado = 0 & mvarDset.Fields("ecuEnumerado").Value
        ' Below 24, the observation columns are not read and UsuObservacao keeps its earlier
        ' value. When ecuObservacao1 is NULL the text is empty, whatever ecuObservacao2 holds.
        ' Otherwise the two trimmed parts are joined back into one string.
        If mvarPackAtual >= 24 Then
            If IsDBNull(mvarDset.Fields("ecuObservacao1").Value) Then
                mecuUsuObservacao = ""
            Else
                mecuUsuObservacao = Trim(mvarDset.Fields("ecuObservacao1").Value)
                If IsDBNull(mvarDset.Fields("ecuObservacao2").Value) Then
                    mecuUsuObservacao = mecuUsuObservacao
                Else
                    mecuUsuObservacao &= Trim(mvarDset.Fields("ecuObservacao2").Value)
                End If
            End If
        End If
        If IsDBNull(mvarDset.Fields("ecuUsuNomeCampo").Value) Then
            mecuUsuNomeCampo = ""
        Else
            mecuUsuNomeCampo = Trim(mvarDset.Fields("ecuUsuNomeCampo").Value)
        End If

        mvarRetorno = 0


        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        mvarRetorno = 2


    End Sub

    ''' <summary>
    ''' Deletes the definition in UsuNroSeql together with its allowed values in both enum tables,
    ''' so ENUMTipoCampo does not matter here. Unless TipoBanco is 2, the three deletes run in one
    ''' transaction and an error rolls all of them back. With 2, each delete stands on its own.
    ''' </summary>
    Public Sub Exclui()

        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = ""

        If mvarTipoBanco <> 2 Then
            mvarCn.BeginTrans()

        End If

        mSQL = "DELETE FROM ESTRUT_CAMPO_USUARIO "
        mSQL = mSQL & " WHERE ecuUsuNroSeql = " & mecuUsuNroSeql

        mvarCn.Execute(mSQL, , -1)


        mSQL = "DELETE FROM CAD_EXTENSAO_ENUM_S"
        mSQL = mSQL & " WHERE NroCampo = " & mecuUsuNroSeql

        mvarCn.Execute(mSQL, , -1)


        mSQL = "DELETE FROM CAD_EXTENSAO_ENUM_N"
        mSQL = mSQL & " WHERE NroCampo = " & mecuUsuNroSeql

        mvarCn.Execute(mSQL, , -1)

        If mvarTipoBanco <> 2 Then
            mvarCn.CommitTrans()

        End If

        mvarRetorno = 0


        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        If mvarTipoBanco <> 2 Then
            mvarCn.RollbackTrans()

        End If
        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Moves to the next row of the recordset opened by MontaSet, BuscaEstrutura or
    ''' BuscaEstrTpPessoa and loads it through sMoveDados, which sets Retorno to 0. At the end,
    ''' Retorno is 1. Errors are skipped by On Error Resume Next.
    ''' </summary>
    Public Sub LeProximo()
        On Error Resume Next
        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        mvarDset.MoveNext()

        If mvarDset.EOF = True Then
            mvarRetorno = 1
            Exit Sub
        End If

        Call sMoveDados()

    End Sub

    ''' <summary>
    ''' Sets the four value columns to NULL in every CAMPO_USUARIO row for the field in UsuNroSeql,
    ''' across all persons, while keeping the rows. BuscaValorCmpUsr then reads those rows back as
    ''' empty text, an empty date and zeros.
    ''' </summary>
    Public Sub AltGeral()
        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = "UPDATE CAMPO_USUARIO SET "
        mSQL = mSQL & "cusString = Null,"
        mSQL = mSQL & "cusData = Null,"
        mSQL = mSQL & "cusValorInt = Null,"
        mSQL = mSQL & "cusValorDbl = Null"
        mSQL = mSQL & " WHERE cusUsuNroSeql=" & mecuUsuNroSeql

        mvarCn.Execute(mSQL, , -1)


        mvarRetorno = 0

        Exit Sub
Trata_Erro:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: Exclui", 0)
        mvarRetorno = 2

    End Sub

    ''' <summary>
    ''' Reads the value person pCodPess holds for field pNroSeql into the Vcu properties and returns
    ''' True. It returns False when no row exists, leaving the properties as they were, and also on
    ''' error, since the handler leaves the default result. NULL columns become an empty string or
    ''' 0. Retorno is set here only when the connection is missing.
    ''' </summary>
    Public Function BuscaValorCmpUsr(ByVal pCodPess As Integer, ByVal pNroSeql As Short) As Boolean
        On Error GoTo Trata_Erro

        Dim mSQL As String
        mSQL = ""

        If mvarCn Is Nothing Then
            Call CR77Lib.oErr.CR_ExibeErros(1002, "", 16, "Método: BuscaValorCmpUsr", 1)
            mvarRetorno = 2
            Exit Function
        End If

        mvarDsetVcu = Nothing

        mSQL = "SELECT * FROM CAMPO_USUARIO "
        mSQL = mSQL & " WHERE cusCodPessoa = " & pCodPess
        mSQL = mSQL & " AND cusUsuNroSeql =  " & pNroSeql

        mvarDsetVcu = mvarCn.Execute(mSQL, , 0)

        If mvarDsetVcu.EOF Then
            BuscaValorCmpUsr = False
            Exit Function
        End If

        If IsDBNull(mvarDsetVcu.Fields("cusString").Value) Then
            mcusString = ""
        Else
            mcusString = mvarDsetVcu.Fields("cusString").Value
        End If

        If IsDBNull(mvarDsetVcu.Fields("cusData").Value) Then
            mcusData = ""
        Else
            mcusData = mvarDsetVcu.Fields("cusData").Value
        End If

        If IsDBNull(mvarDsetVcu.Fields("cusValorInt").Value) Then
            mcusValorInt = 0
        Else
            mcusValorInt = mvarDsetVcu.Fields("cusValorInt").Value
        End If

        If IsDBNull(mvarDsetVcu.Fields("cusValorDbl").Value) Then
            mcusValorDbl = 0
        Else
            mcusValorDbl = CR77Lib.oLib.CR_fFormataValor(mvarDsetVcu.Fields("cusValorDbl").Value)
        End If
        BuscaValorCmpUsr = True

        Exit Function
Trata_Erro:
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaValorCmpUsr")

    End Function

    ''' <summary>
    ''' Inserts or updates the value of person pCodPess for field pNroSeql, depending on whether the
    ''' row exists. The column written comes from UsuTipoCampo and UsuDecimais, so the definition
    ''' must be loaded first, for instance with BuscaEstrutura. Type 1 writes VcuString, type 3
    ''' writes VcuData, and any other type writes VcuValorInt when UsuDecimais is 0, or VcuValorDbl
    ''' otherwise. The other three columns are set to NULL, so for example type 2 with 2 decimals
    ''' stores only cusValorDbl.
    ''' </summary>
    Public Sub SalvaValorCmpUsr(ByVal pCodPess As Integer, _
                                ByVal pNroSeql As Short)
        On Error GoTo Trata_Erro

        Dim mSQL As String

        mSQL = "SELECT * FROM CAMPO_USUARIO "
        mSQL = mSQL & " WHERE cusCodPessoa = " & pCodPess
        mSQL = mSQL & " AND cusUsuNroSeql = " & pNroSeql

        If mvarCn.Execute(mSQL, , 0).EOF = True Then
            mSQL = "INSERT INTO CAMPO_USUARIO "
            mSQL = mSQL & "(cusCodPessoa,cusUsuNroSeql,cusString,cusData,"
            mSQL = mSQL & "cusValorInt,cusValorDbl) VALUES ("
            mSQL = mSQL & pCodPess & ","
            mSQL = mSQL & pNroSeql & ","
            If mecuUsuTipoCampo = 1 Then
                mSQL = mSQL & "'" & Replace(mcusString, "'", "''") & "',"
                mSQL = mSQL & "NULL,"
                mSQL = mSQL & "NULL,"
                mSQL = mSQL & "NULL)"
            Else
                If mecuUsuTipoCampo = 3 Then
                    mSQL = mSQL & "NULL,"
                    ' The formatted date is placed without surrounding quotes, so the string
                    ' CR_FormatDataEdit returns for this TipoBanco must be the complete SQL
                    ' literal.
                    mSQL = mSQL & CR77Lib.oLib.CR_FormatDataEdit(mcusData, mvarTipoBanco, "") & ","
                    mSQL = mSQL & "NULL,"
                    mSQL = mSQL & "NULL)"
                Else
                    If mecuUsuDecimais = 0 Then
                        mSQL = mSQL & "NULL,"
                        mSQL = mSQL & "NULL,"
                        mSQL = mSQL & mcusValorInt & ","
                        mSQL = mSQL & "NULL)"
                    Else
                        mSQL = mSQL & "NULL,"
                        mSQL = mSQL & "NULL,"
                        mSQL = mSQL & "NULL,"
                        mSQL = mSQL & CR77Lib.oLib.CR_DesformatVlr(CStr(mcusValorDbl)) & ")"
                    End If
                End If
            End If
        Else
            mSQL = "UPDATE CAMPO_USUARIO"
            If mecuUsuTipoCampo = 1 Then
                mSQL = mSQL & " SET cusString ='" & Replace(mcusString, "'", "''") & "',"
                mSQL = mSQL & " cusData=NULL,"
                mSQL = mSQL & " cusValorInt=NULL,"
                mSQL = mSQL & " cusValorDbl=NULL"
            Else
                If mecuUsuTipoCampo = 3 Then
                    mSQL = mSQL & " SET cusString =NULL,"
                    If IsDBNull(mcusData) Then
                        mSQL = mSQL & " cusData= NULL,"
                    Else
                        mSQL = mSQL & " cusData=" & CR77Lib.oLib.CR_FormatDataEdit(mcusData, mvarTipoBanco, "") & ","
                    End If
                    mSQL = mSQL & " cusValorInt=NULL,"
                    mSQL = mSQL & " cusValorDbl=NULL"

                Else
                    mSQL = mSQL & " SET cusString =NULL,"
                    mSQL = mSQL & " cusData=NULL,"
                    If mecuUsuDecimais = 0 Then
                        mSQL = mSQL & " cusValorInt=" & mcusValorInt & ","
                        mSQL = mSQL & " cusValorDbl=NULL"
                    Else
                        mSQL = mSQL & " cusValorInt=NULL,"
                        mSQL = mSQL & " cusValorDbl=" & CR77Lib.oLib.CR_DesformatVlr(CStr(mcusValorDbl))
                    End If

                End If
            End If
            mSQL = mSQL & " WHERE cusCodPessoa = " & pCodPess
            mSQL = mSQL & " AND cusUsuNroSeql = " & pNroSeql

        End If

        mvarCn.Execute(mSQL, , -1)
        mvarRetorno = 0

Sai:
        Exit Sub
Trata_Erro:

        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Método: SalvaValorCmpUsr", 0)
        mvarRetorno = 2
        Resume Sai

    End Sub

#Region "VB6"
    Private Sub Class_Initialize_VB6()
    End Sub

    ''' <summary>
    ''' Releases the references to the definition and value recordsets. The connection is left open
    ''' for the code that assigned BD.
    ''' </summary>
    Private Sub Class_Terminate_VB6()
        On Error Resume Next
        mvarDset = Nothing
        mvarDsetVcu = Nothing
    End Sub
#End Region

#Region "Constructor/Finalize"
    ''' <summary>
    ''' Starts with no connection, so BD must be assigned before any query. The pack number is read
    ''' here once and stays fixed for the object's lifetime.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarCn = Nothing
        mvarDset = Nothing
        mvarDsetVcu = Nothing
        mvarPackAtual = CR77Lib.oModObj.fGetNroPackAtual()
        mecuUsuNomeCampo = ""
        mecuUsuObservacao = ""
        mcusString = ""
        mValorEnum = ""
        Class_Initialize_VB6()
    End Sub

    ''' <summary>
    ''' Releases the recordset references through Class_Terminate_VB6 and tells the garbage
    ''' collector to skip finalization for this object.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(False)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        Class_Terminate_VB6()
    End Sub

#End Region

End Class
