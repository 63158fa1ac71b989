' Manages user-defined fields in two tables: ESTRUT_CAMPO_USUARIO holds each field's definition,
' and CAMPO_USUARIO holds one value per person and field. The caller must assign a connection
' through BD before any call. The read methods keep the open structure recordset in mvarDset,
' sMoveDados copies its current row into the Usu* properties, and LeProximo steps through further
' rows. Value lookups use the separate recordset mvarDsetVcu. SalvaValorCmpUsr picks its target
' column from UsuTipoCampo and UsuDecimais, so those must describe the field before values are
' saved. Most methods report through Retorno: 0 for success, 1 for no row, 2 for a trapped error.
Option Strict Off
Option Explicit On

Imports CR77Lib
Imports VBLibrary

Friend Class oEstrCmpUsr
    Implements System.IDisposable

    Private mvarCn As ADODB.Connection = Nothing
    ''' <summary>
    ''' Cursor over structure rows, shared by BuscaEstrTpPessoa, BuscaEstrut, MontaSet, LeProximo
    ''' and sMoveDados.
    ''' </summary>
    Private mvarDset As ADODB.Recordset = Nothing
    ''' <summary>
    ''' Separate from mvarDset so a value lookup does not disturb a structure walk in progress.
    ''' </summary>
    Private mvarDsetVcu As ADODB.Recordset = Nothing
    ''' <summary>
    ''' Status of the last call: 0 success, 1 no data, 2 error, and in Salva also 15 or 45 for a
    ''' mode conflict.
    ''' </summary>
    Private mvarRetorno As Short
    ''' <summary>
    ''' Only passed on to CR_FormatDataEdit when date values are written.
    ''' </summary>
    Private mvarTipoBanco As Short
    ''' <summary>
    ''' When True, BuscaEstrTpPessoa returns every field for the person type instead of only the
    ''' field selected by UsuNroSeql.
    ''' </summary>
    Private mvarTotalSet As Boolean
    Private mecuUsuNroSeql As Short
    Private mecuUsuNomeCampo As String = ""
    Private mecuUsuTamanhoCampo As Short
    Private mecuUsuTipoCampo As Short
    Private mecuUsuDecimais As Short
    'Dados por Usuário
    Private mcusString As String = ""
    Private mcusData As String
    Private mcusValorInt As Integer
    Private mcusValorDbl As Double

    ''' <summary>
    ''' Deletes the stored value of one field for one person; the structure row is untouched.
    ''' </summary>
    Public Sub ExcluiCmpUsr(ByVal pCodPess As Integer, ByVal pNroSeql As Short)

        Dim vSql As String = ""

        On Error GoTo erro

        vSql = "DELETE FROM CAMPO_USUARIO "
        vSql = vSql & " WHERE cusCodPessoa = " & CStr(pCodPess)
        vSql = vSql & " AND cusUsuNroSeql = " & CStr(pNroSeql)
        mvarCn.Execute(vSql)
        mvarRetorno = 0

        Exit Sub
erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: ExclusãoCmpUsr")
        mvarRetorno = 2

    End Sub


    ''' <summary>
    ''' Deletes every field value of the given person, whatever the field sequence.
    ''' </summary>
    Public Sub LimpaCmpUsr(ByVal pCodPess As Integer)
        Dim vSql As String = ""

        On Error GoTo erro

        vSql = "DELETE FROM CAMPO_USUARIO "
        vSql = vSql & " WHERE cusCodPessoa = " & CStr(pCodPess)
        mvarCn.Execute(vSql)
        mvarRetorno = 0

        Exit Sub
erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Limpa Campo de Usuário")
        mvarRetorno = 2
    End Sub

    Public Property UsuNroSeql() As Short
        Get
            UsuNroSeql = mecuUsuNroSeql
        End Get
        Set(ByVal value As Short)
            mecuUsuNroSeql = value
        End Set
    End Property


    Public Property UsuNomeCampo() As String
        Get
            UsuNomeCampo = mecuUsuNomeCampo
        End Get
        Set(ByVal value As String)
            mecuUsuNomeCampo = value
        End Set
    End Property


    Public Property UsuTamanhoCampo() As Short
        Get
            UsuTamanhoCampo = mecuUsuTamanhoCampo
        End Get
        Set(ByVal value As Short)
            mecuUsuTamanhoCampo = value
        End Set
    End Property


    Public Property UsuTipoCampo() As Short
        Get
            UsuTipoCampo = mecuUsuTipoCampo
        End Get
        Set(ByVal value As Short)
            mecuUsuTipoCampo = value
        End Set
    End Property


    Public Property UsuDecimais() As Short
        Get
            UsuDecimais = mecuUsuDecimais
        End Get
        Set(ByVal value As Short)
            mecuUsuDecimais = value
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


    ''' <summary>
    ''' Must be set before any other call; Dispose closes only the recordsets, never this
    ''' connection.
    ''' </summary>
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

    ''' <summary>
    ''' Write-only so that only the date formatting in SalvaValorCmpUsr can read it.
    ''' </summary>
    Public WriteOnly Property TipoBanco() As Short
        Set(ByVal value As Short)
            mvarTipoBanco = value
        End Set
    End Property

    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal value As Boolean)
            mvarTotalSet = value
        End Set
    End Property
    '=---------------------------------------------------------------------------=
    ' Método: BuscaEstrTpPessoa Data: 09/01/2015
    '-----------------------------------------------------------------------------
    ' Objetivo: Busca estrutura de campos do usuário conforme tipo de pessoa
    '=---------------------------------------------------------------------------=

    Public Sub BuscaEstrTpPessoa(ByVal pTpPessoa As String)

        On Error GoTo erro

        Dim vSql As String = ""

        ' Without a connection, Retorno is set to 2 and nothing is queried.
        If mvarCn Is Nothing Then
            Call oErr.CR_ExibeErros(1002, "", vbCritical + vbOKOnly, "Método: MontaSet", 1)
            mvarRetorno = 2
            Exit Sub
        End If

        mvarDset = Nothing

        vSql = "SELECT * FROM ESTRUT_CAMPO_USUARIO, CAMPO_USUARIO_TIPOPESSOA"
        vSql = vSql & " WHERE ecuUsuNroSeql = cmpUsuNroSeql"
        ' Quotes are doubled so a type such as O'X becomes 'O''X' inside the literal.
        vSql = vSql & " AND cmpUsuTipoPessoa = '" & Replace(pTpPessoa, "'", "''") & "'"

        ' With TotalSet False, UsuNroSeql must already hold the wanted field, giving at most the
        ' rows of that one field; otherwise all fields come back in sequence order for LeProximo.
        If Not mvarTotalSet Then
            vSql = vSql & " AND ecuUsuNroSeql=" & CStr(mecuUsuNroSeql)
        Else
            vSql = vSql & " ORDER BY ESTRUT_CAMPO_USUARIO.ecuUsuNroSeql"
        End If

        mvarDset = mvarCn.Execute(vSql, , 0)

        ' An empty result sets Retorno to 1 and leaves the Usu* properties with their previous
        ' values.
        If mvarDset.EOF = True Then
            mvarRetorno = 1
        Else
            Call sMoveDados()
        End If

        Exit Sub

erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaEstTpPEssoa")
        mvarRetorno = 2

    End Sub


    ''' <summary>
    ''' Loads a single field definition by sequence number and fills the Usu* properties from it.
    ''' </summary>
    Public Sub BuscaEstrut(ByRef pNroSeql As Short)

        Dim vSql As String = ""

        If mvarCn Is Nothing Then
            VB6Methods.MsgBox6("oEstrCmpUsr:Banco de Dados não informado!", vbCritical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        On Error GoTo erro

        ' The previous structure cursor is closed before being replaced.
        If mvarDset IsNot Nothing Then
            mvarDset.Close()
            mvarDset = Nothing
        End If

        vSql = "SELECT * FROM ESTRUT_CAMPO_USUARIO WHERE"
        vSql = vSql & " ecuUsuNroSeql=" & CStr(pNroSeql)

        mvarDset = mvarCn.Execute(vSql, , 0)

        If mvarDset.EOF = True Then
            mvarRetorno = 1
            Exit Sub
        Else
            Call sMoveDados()
        End If

        Exit Sub

erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2
    End Sub


    ''' <summary>
    ''' Opens every field definition ordered by sequence and loads the first; callers then loop with
    ''' LeProximo until Retorno becomes 1.
    ''' </summary>
    Public Sub MontaSet()

        Dim vSql As String = ""

        If mvarCn Is Nothing Then
            VB6Methods.MsgBox6("oEstrCmpUsr:Banco de Dados não informado!", vbCritical, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        On Error GoTo erro

        If mvarDset IsNot Nothing Then mvarDset.Close()

        vSql = "SELECT * FROM ESTRUT_CAMPO_USUARIO order by ecuUsuNroSeql ASC"

        mvarDset = mvarCn.Execute(vSql, , 0)

        If mvarDset.EOF = True Then
            mvarRetorno = 1
        Else
            sMoveDados()
        End If

        Exit Sub
erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2

    End Sub


    ''' <summary>
    ''' pModo 1 means insert; any other value means update of the field numbered UsuNroSeql.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)

        Dim vInsert As Short
        Dim vSql As String = ""
        Dim vDset As ADODB.Recordset = Nothing

        On Error GoTo erro

        vSql = "SELECT *  FROM ESTRUT_CAMPO_USUARIO "
        vSql = vSql & " WHERE ecuUsuNroSeql = " & CStr(mecuUsuNroSeql)
        ' Existence check that decides between INSERT and UPDATE.
        vDset = mvarCn.Execute(vSql, , 0)

        If vDset.EOF = True Then
            ' Missing row: insert in mode 1, otherwise Retorno 45 and nothing is written.
            If pModo = 1 Then vInsert = 1 Else mvarRetorno = 45 : Exit Sub
        Else
            ' Existing row: mode 1 gives Retorno 15 and nothing is written, otherwise update.
            If pModo = 1 Then mvarRetorno = 15 : Exit Sub Else vInsert = 0
        End If

        If vInsert = 1 Then
            vSql = "INSERT INTO ESTRUT_CAMPO_USUARIO "
            vSql = vSql & "(ecuUsuNroSeql,ecuUsuNomeCampo,ecuUsuTamanhoCampo,"
            vSql = vSql & "ecuUsuTipoCampo,ecuUsuDecimais) VALUES ("
            vSql = vSql & CStr(mecuUsuNroSeql) & ","
            ' The field name passes through CR_fCheckTexto before being placed inside quotes.
            vSql = vSql & "'" & oLib.CR_fCheckTexto(mecuUsuNomeCampo) & "',"
            vSql = vSql & CStr(mecuUsuTamanhoCampo) & ","
            vSql = vSql & CStr(mecuUsuTipoCampo) & ","
            vSql = vSql & CStr(mecuUsuDecimais) & ")"
        Else
            vSql = "UPDATE ESTRUT_CAMPO_USUARIO "
            vSql = vSql & " SET ecuUsuNomeCampo='" & oLib.CR_fCheckTexto(mecuUsuNomeCampo) & "',"
            vSql = vSql & " ecuUsuTamanhoCampo=" & CStr(mecuUsuTamanhoCampo) & ","
            vSql = vSql & " ecuUsuTipoCampo=" & CStr(mecuUsuTipoCampo) & ","
            vSql = vSql & " ecuUsuDecimais=" & CStr(mecuUsuDecimais)
            vSql = vSql & " WHERE ecuUsuNroSeql = " & CStr(mecuUsuNroSeql)
        End If

        mvarCn.Execute(vSql)
        mvarRetorno = 0

' Reached on success and, through Resume, after an error, so the check recordset is closed on both
' paths.
fim:
        If vDset IsNot Nothing Then vDset.Close()
        vDset = Nothing

        Exit Sub
erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        mvarRetorno = 2
        Resume fim

    End Sub


    ''' <summary>
    ''' Copies the current structure row into the Usu* fields; NULL columns become 0 or an empty
    ''' string, and the name is trimmed.
    ''' </summary>
    Private Sub sMoveDados()

        On Error GoTo erro

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF = True Then
            mvarRetorno = 1
            Exit Sub
        End If

        If (IsDBNull(mvarDset.Fields("ecuUsuNroSeql").Value)) Then mecuUsuNroSeql = 0 Else mecuUsuNroSeql = CShort(mvarDset.Fields("ecuUsuNroSeql").Value)
        If (IsDBNull(mvarDset.Fields("ecuUsuNomeCampo").Value)) Then mecuUsuNomeCampo = "" Else mecuUsuNomeCampo = Trim(CStr(mvarDset.Fields("ecuUsuNomeCampo").Value))
        If (IsDBNull(mvarDset.Fields("ecuUsuTamanhoCampo").Value)) Then mecuUsuTamanhoCampo = 0 Else mecuUsuTamanhoCampo = CShort(mvarDset.Fields("ecuUsuTamanhoCampo").Value)
        If (IsDBNull(mvarDset.Fields("ecuUsuTipoCampo").Value)) Then mecuUsuTipoCampo = 0 Else mecuUsuTipoCampo = CShort(mvarDset.Fields("ecuUsuTipoCampo").Value)
        If (IsDBNull(mvarDset.Fields("ecuUsuDecimais").Value)) Then mecuUsuDecimais = 0 Else mecuUsuDecimais = CShort(mvarDset.Fields("ecuUsuDecimais").Value)

        mvarRetorno = 0

        Exit Sub
erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        mvarRetorno = 2

    End Sub


    ''' <summary>
    ''' Removes only the definition row; values in CAMPO_USUARIO for this sequence are not deleted
    ''' here.
    ''' </summary>
    Public Sub Exclui()

        Dim vSql As String = ""

        On Error GoTo erro

        vSql = "DELETE FROM ESTRUT_CAMPO_USUARIO WHERE ecuUsuNroSeql = " & CStr(mecuUsuNroSeql)
        mvarCn.Execute(vSql)
        mvarRetorno = 0

        Exit Sub
erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        mvarRetorno = 2

    End Sub


    ''' <summary>
    ''' Advances the structure cursor; Retorno 1 signals the end, so loops stop on a nonzero
    ''' Retorno.
    ''' </summary>
    Public Sub LeProximo()

        ' Errors while moving are ignored here; sMoveDados still traps its own.
        On Error Resume Next

        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        mvarDset.MoveNext()
        If mvarDset.EOF = True Then mvarRetorno = 1 : Exit Sub

        Call sMoveDados()

    End Sub

    ''' <summary>
    ''' Blanks all four value columns of field UsuNroSeql for every person, keeping the rows
    ''' themselves.
    ''' </summary>
    Public Sub AltGeral()

        Dim vSql As String = ""

        On Error GoTo erro

        vSql = "UPDATE CAMPO_USUARIO SET "
        vSql = vSql & "cusString = Null,"
        vSql = vSql & "cusData = Null,"
        vSql = vSql & "cusValorInt = Null,"
        vSql = vSql & "cusValorDbl = Null"
        vSql = vSql & " WHERE cusUsuNroSeql=" & CStr(mecuUsuNroSeql)
        mvarCn.Execute(vSql)

        mvarRetorno = 0

        Exit Sub
erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        mvarRetorno = 2

    End Sub

    ' ***************************************************
    ' Método....: BuscaValorCmpUsr()
    ' Objetivo..: Retorna o conteúdo do campo do usuário
    '             para uma pessoa pré-determinada
    Public Function BuscaValorCmpUsr(ByVal pCodPess As Integer, ByVal pNroSeql As Short) As Boolean

        ' Loads one person's value into the Vcu* properties and returns True when a row exists.
        Dim vSql As String = ""

        If mvarCn Is Nothing Then
            VB6Methods.MsgBox6("oCampoUsuar:Banco de Dados não informado!", vbCritical, "Método: BuscaValor")
            mvarRetorno = 2
            ' Returns the default False, with Retorno set to 2.
            Exit Function
        End If

        On Error GoTo erro

        If mvarDsetVcu IsNot Nothing Then
            mvarDsetVcu.Close()
            mvarDsetVcu = Nothing
        End If

        vSql = "SELECT * FROM CAMPO_USUARIO "
        vSql = vSql & " WHERE cusCodPessoa = " & CStr(pCodPess)
        vSql = vSql & " AND cusUsuNroSeql =  " & CStr(pNroSeql)

        mvarDsetVcu = mvarCn.Execute(vSql, , 0)

        ' When no row exists the Vcu* properties keep whatever values they held before, and
        ' Retorno is not changed.
        If mvarDsetVcu.EOF = True Then
            Return False
        Else
            ' Each NULL column maps to an empty string or 0, so all four Vcu* properties are set
            ' even though at most one column is normally filled.
            If IsDBNull(mvarDsetVcu.Fields("cusString").Value) Then mcusString = "" Else mcusString = CStr(mvarDsetVcu.Fields("cusString").Value)
            If IsDBNull(mvarDsetVcu.Fields("cusData").Value) Then mcusData = "" Else mcusData = CStr(mvarDsetVcu.Fields("cusData").Value)
            If IsDBNull(mvarDsetVcu.Fields("cusValorInt").Value) Then mcusValorInt = 0 Else mcusValorInt = CInt(mvarDsetVcu.Fields("cusValorInt").Value)
            If IsDBNull(mvarDsetVcu.Fields("cusValorDbl").Value) Then mcusValorDbl = 0 Else mcusValorDbl = oLib.CR_fFormataValor((mvarDsetVcu.Fields("cusValorDbl").Value))
            Return True
        End If

erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        Return False

    End Function

    ''' <summary>
    ''' Inserts or updates one person's value for field pNroSeql, writing only the column matching
    ''' the current type and setting the other three to NULL.
    ''' </summary>
    Public Sub SalvaValorCmpUsr(ByVal pCodPess As Integer, ByVal pNroSeql As Short)

        Dim vInsert As Short
        Dim vSql As String = ""
        Dim vDset As ADODB.Recordset = Nothing
        On Error GoTo erro

        vSql = "SELECT * FROM CAMPO_USUARIO "
        vSql = vSql & " WHERE cusCodPessoa = " & CStr(pCodPess)
        vSql = vSql & " AND cusUsuNroSeql = " & CStr(pNroSeql)
        vDset = mvarCn.Execute(vSql, , 0)

        If vDset.EOF = True Then
            vInsert = 1
        Else
            vInsert = 0
        End If

        If vInsert = 1 Then
            vSql = "INSERT INTO CAMPO_USUARIO "
            vSql = vSql & "(cusCodPessoa,cusUsuNroSeql,cusString,cusData,"
            vSql = vSql & "cusValorInt,cusValorDbl) VALUES ("
            vSql = vSql & CStr(pCodPess) & ","
            vSql = vSql & CStr(pNroSeql) & ","
            ' Type 1 stores text, type 3 a date, any other type a number; the number goes to
            ' cusValorInt when UsuDecimais is 0, else to cusValorDbl. For example, a numeric type
            ' with 2 decimals and VcuValorDbl 12.5 writes NULL, NULL, NULL and the CR_DesformatVlr
            ' form of 12.5.
            If mecuUsuTipoCampo = 1 Then
                vSql = vSql & "'" & Replace(mcusString, "'", "''") & "',NULL,NULL,NULL)"
            ElseIf mecuUsuTipoCampo = 3 Then
                ' The date literal is built by CR_FormatDataEdit from the text in VcuData and the
                ' TipoBanco value.
                vSql = vSql & "NULL," & oLib.CR_FormatDataEdit(mcusData, mvarTipoBanco, "") & ",NULL,NULL)"
            Else
                If mecuUsuDecimais = 0 Then
                    vSql = vSql & "NULL,NULL," & CStr(mcusValorInt) & ",NULL)"
                Else
                    vSql = vSql & "NULL,NULL,NULL," & oLib.CR_DesformatVlr(CStr(mcusValorDbl)) & ")"
                End If
            End If
        Else
            ' The UPDATE follows the same type rules as the INSERT, also clearing the columns that
            ' do not match.
            vSql = "UPDATE CAMPO_USUARIO"
            If mecuUsuTipoCampo = 1 Then
                vSql = vSql & " SET cusString ='" & Replace(mcusString, "'", "''") & "',"
                vSql = vSql & " cusData=NULL,"
                vSql = vSql & " cusValorInt=NULL,"
                vSql = vSql & " cusValorDbl=NULL"
            ElseIf mecuUsuTipoCampo = 3 Then
                vSql = vSql & " SET cusString =NULL,"
                If IsDBNull(mcusData) Then
                    vSql = vSql & " cusData= NULL,"
                Else
                    vSql = vSql & " cusData=" & oLib.CR_FormatDataEdit(mcusData, mvarTipoBanco, "") & ","
                End If
                vSql = vSql & " cusValorInt=NULL,"
                vSql = vSql & " cusValorDbl=NULL"
            Else
                vSql = vSql & " SET cusString =NULL,"
                vSql = vSql & " cusData=NULL,"
                If mecuUsuDecimais = 0 Then
                    vSql = vSql & " cusValorInt=" & CStr(mcusValorInt) & ","
                    vSql = vSql & " cusValorDbl=NULL"
                Else
                    vSql = vSql & " cusValorInt=NULL,"
                    vSql = vSql & " cusValorDbl=" & oLib.CR_DesformatVlr(CStr(mcusValorDbl))
                End If
            End If
            vSql = vSql & " WHERE cusCodPessoa = " & CStr(pCodPess)
            vSql = vSql & " AND cusUsuNroSeql = " & CStr(pNroSeql)
        End If

        mvarCn.Execute(vSql)
        mvarRetorno = 0

' Shared exit for success and errors, closing the existence-check recordset.
fim:
        If vDset IsNot Nothing Then vDset.Close()
        vDset = Nothing

        Exit Sub
erro:
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: SalvaValorCmpUsr")
        mvarRetorno = 2
        Resume fim

    End Sub

    Private Sub Class_Initialize_VB6()
    End Sub

    ''' <summary>
    ''' Closes both recordsets, ignoring errors from recordsets that are already closed.
    ''' </summary>
    Private Sub Class_Terminate_VB6()

        'UPGRADE_WARNING: Predeclared instance warnings are not checked on Terminate event of a class. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="92AFD757-43F9-4D9A-8C32-0609F641B6E9"'
        On Error Resume Next

        If Not mvarDset Is Nothing Then
            mvarDset.Close()
        End If

        mvarDset = Nothing

        If Not mvarDsetVcu Is Nothing Then
            mvarDsetVcu.Close()
        End If

        mvarDsetVcu = Nothing

    End Sub

    ''' <summary>
    ''' Keeps the initialization hook called on construction, although it currently does nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_VB6()
    End Sub
#Region "IDisposable Support"

    ''' <summary>
    ''' Calls Dispose(True) and suppresses finalization.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Não altere esse código, coloque o código de limpeza dos dados em Dispose (disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The disposing flag is ignored; cleanup always runs Class_Terminate_VB6.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Class_Terminate_VB6()
    End Sub

#End Region

End Class
