' Stands in for ADODB, the COM data access library (ADO) through which the program reads and writes
' its database: Connection, Recordset, Field(s), Command, Parameter(s), Properties and the enums the
' code names, handed on to Npgsql. Only "Provider=PostgreSQL;<Npgsql connection string>" opens;
' the SQL goes to PostgreSQL as the code wrote it, and the rows of a result are read at once.
Imports System.Runtime.InteropServices
Imports Npgsql
Imports NpgsqlTypes

Namespace ADODB

    Public Enum CommandTypeEnum
        adCmdUnspecified = -1
        adCmdText = 1
    End Enum

    Public Enum CursorLocationEnum
        adUseClient = 3
    End Enum

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
        adOpenDynamic = 2
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockOptimistic = 3
    End Enum

    Public Enum ExecuteOptionEnum
        adOptionUnspecified = -1
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum DataTypeEnum
        adSmallInt = 2
        adInteger = 3
        adNumeric = 131
        adVarChar = 200
    End Enum

    ' The database kinds, numbered as the program's BDClasse.
    Public Class ADOEnum
        Public Enum ADOClasse
            ORAOLEDB = 1
            SQLODBC = 2
            SQLOLEDB = 2
            ADOSQL = 2
            POSTGRESOLEDB = 3
        End Enum
    End Class

    Public Class Connection
        Private mCn As NpgsqlConnection
        Private mTr As NpgsqlTransaction
        Public Property ConnectionString As String = ""
        Public Property ConnectionTimeout As Integer = 15
        Public Property CommandTimeout As Integer = 30
        Public Property CursorLocation As CursorLocationEnum
        Public ReadOnly Property Provider As String = ""

        Public ReadOnly Property State As Integer
            Get
                Return If(mCn Is Nothing, 0, 1)
            End Get
        End Property

        Public ReadOnly Property DefaultDatabase As String
            Get
                Return mCn.Database
            End Get
        End Property

        ' 8: "DB=" and the database name; 86: the provider's own connection string.
        Public ReadOnly Property Properties(Index As Integer) As [Property]
            Get
                Select Case Index
                    Case 8 : Return New [Property] With {.Value = "DB=" & mCn.Database}
                    Case 86 : Return New [Property] With {.Value = mCn.ConnectionString}
                End Select
                Throw New IndexOutOfRangeException("Property " & Index & " not found")
            End Get
        End Property

        Public Sub Open(Optional ConnectionString As String = "")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim m = Text.RegularExpressions.Regex.Match(Me.ConnectionString, "^\s*Provider\s*=\s*(PostgreSQL)\s*;(.*)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New COMException("Provider not available: only PostgreSQL connections open here.", &H80004005)
            Dim b As New NpgsqlConnectionStringBuilder(m.Groups(2).Value)
            If ConnectionTimeout > 0 Then b.Timeout = Math.Min(ConnectionTimeout, 1024)
            Dim cn As New NpgsqlConnection(b.ConnectionString)
            Try
                cn.Open()
            Catch ex As Exception
                cn.Dispose()
                Throw New COMException(ex.Message, &H80004005)
            End Try
            mCn = cn
            _Provider = m.Groups(1).Value
        End Sub

        Public Sub Close()
            If mCn IsNot Nothing Then mCn.Dispose()
            mCn = Nothing
            mTr = Nothing
        End Sub

        ''' <summary>
        ''' Options is ignored here, where ADO reads it, for example to run without returning
        ''' records.
        ''' </summary>
        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Return Run(CommandText, Nothing, RecordsAffected, 0)
        End Function

        ' Runs the SQL with the positional "?" markers bound to pars, keeping at most max rows (0: all).
        Friend Function Run(sql As String, pars As List(Of Parameter), ByRef affected As Object, max As Integer) As Recordset
            Dim rs As New Recordset
            Using cmd As New NpgsqlCommand(sql, mCn, mTr)
                cmd.CommandTimeout = CommandTimeout
                If pars IsNot Nothing Then
                    Dim q As Boolean, n As Integer, s As New Text.StringBuilder
                    For Each c As Char In sql
                        If c = "'"c Then q = Not q
                        If c = "?"c AndAlso Not q Then
                            n += 1
                            s.Append("$" & n)
                        Else
                            s.Append(c)
                        End If
                    Next
                    cmd.CommandText = s.ToString
                    For Each p In pars
                        cmd.Parameters.Add(p.ToNpgsql)
                    Next
                End If
                Using rd = cmd.ExecuteReader()
                    rs.Load(rd, max)
                    rd.Close()
                    affected = rd.RecordsAffected
                End Using
            End Using
            Return rs
        End Function

        Public Sub BeginTrans()
            mTr = mCn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            mTr.Commit()
            mTr = Nothing
        End Sub

        Public Sub RollbackTrans()
            mTr.Rollback()
            mTr = Nothing
        End Sub
    End Class

    Public Class [Property]
        Public Property Value As Object
    End Class

    Public Class Recordset
        Private mNames As String()
        Private mTypes As String()
        Private mClr As Type()
        Private mRows As List(Of Object())
        Private mPos As Integer
        Public Property CursorLocation As CursorLocationEnum
        Public Property CursorType As CursorTypeEnum
        Public Property LockType As LockTypeEnum
        Public Property MaxRecords As Integer

        Friend Sub Load(rd As NpgsqlDataReader, max As Integer)
            Do While rd.FieldCount = 0 AndAlso rd.NextResult()
            Loop
            If rd.FieldCount = 0 Then Return
            ReDim mNames(rd.FieldCount - 1), mTypes(rd.FieldCount - 1), mClr(rd.FieldCount - 1)
            For i = 0 To rd.FieldCount - 1
                mNames(i) = rd.GetName(i)
                mTypes(i) = rd.GetDataTypeName(i)
                mClr(i) = rd.GetFieldType(i)
            Next
            mRows = New List(Of Object())
            While (max <= 0 OrElse mRows.Count < max) AndAlso rd.Read()
                Dim v(rd.FieldCount - 1) As Object
                rd.GetValues(v)
                ' Values VB cannot convert (inet, time, uuid ...) come as text, as a text driver gives them.
                For i = 0 To v.Length - 1
                    If Not TypeOf v(i) Is IConvertible AndAlso Not TypeOf v(i) Is Byte() Then v(i) = v(i).ToString()
                Next
                mRows.Add(v)
            End While
            mPos = 0
        End Sub

        ''' <summary>
        ''' CursorType, LockType and Options are ignored, and every row is read before Open returns,
        ''' so the result acts as a static snapshot whatever is asked, where ADO applies the cursor
        ''' and lock types. ActiveConnection must be a Connection object here, while ADO also takes
        ''' a connection string.
        ''' </summary>
        Public Sub Open(Source As Object, Optional ActiveConnection As Connection = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
            Dim r As Recordset
            If TypeOf Source Is Command Then
                r = DirectCast(Source, Command).Run(MaxRecords)
            Else
                r = ActiveConnection.Run(Source, Nothing, Nothing, MaxRecords)
            End If
            mNames = r.mNames : mTypes = r.mTypes : mClr = r.mClr : mRows = r.mRows : mPos = 0
        End Sub

        Public Sub Close()
            mRows = Nothing
        End Sub

        Public ReadOnly Property State As Integer
            Get
                Return If(mRows Is Nothing, 0, 1)
            End Get
        End Property

        ''' <summary>
        ''' A closed or never-opened recordset reads as EOF here, and as BOF below, where ADO raises
        ''' an error when either is read on a closed object.
        ''' </summary>
        Public ReadOnly Property EOF As Boolean
            Get
                Return mRows Is Nothing OrElse mPos >= mRows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return mRows Is Nothing OrElse mRows.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' Past the last row this only raises the position, where ADO raises an error when MoveNext
        ''' is called while EOF is already True.
        ''' </summary>
        Public Sub MoveNext()
            mPos += 1
        End Sub

        Public Sub MoveFirst()
            mPos = 0
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        ' Typed Object so that rs!x and rs("x") stand where their value does (the Field converts like it).
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Return Fields(Index)
            End Get
        End Property

        Friend ReadOnly Property FieldCount As Integer
            Get
                Return If(mNames Is Nothing, 0, mNames.Length)
            End Get
        End Property

        ' The field of the current row, by position or by name in any case.
        Friend Function GetField(Index As Object) As Field
            Dim i As Integer
            If TypeOf Index Is String Then
                i = Array.FindIndex(mNames, Function(n) String.Equals(n, Index, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException("Field " & Index & " not found")
            Else
                i = Index
            End If
            Return New Field(mRows(mPos)(i), mClr(i), mTypes(i))
        End Function
    End Class

    Public Class Fields
        Private ReadOnly mRs As Recordset

        Friend Sub New(rs As Recordset)
            mRs = rs
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return mRs.GetField(Index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mRs.FieldCount
            End Get
        End Property
    End Class

    ' A column's value in the current row; it converts like the value itself (NULL is DBNull).
    Public Class Field
        Implements IConvertible
        Private ReadOnly mClr As Type
        Private ReadOnly mDbType As String
        Public ReadOnly Property Value As Object

        Friend Sub New(v As Object, clr As Type, dbType As String)
            Value = v : mClr = clr : mDbType = dbType
        End Sub

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Select Case System.Type.GetTypeCode(mClr)
                    Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
                    Case TypeCode.Int32 : Return DataTypeEnum.adInteger
                    Case TypeCode.Decimal : Return DataTypeEnum.adNumeric
                    Case TypeCode.String : Return DataTypeEnum.adVarChar
                End Select
                ' Any column type other than these four gives 0 here, where ADO reports the
                ' matching DataTypeEnum value, such as adDate or adBoolean.
                Return 0
            End Get
        End Property

        ' The size declared for the column, as in "character varying(40)"; 0 when none is.
        Public ReadOnly Property DefinedSize As Integer
            Get
                ' A type name with no parenthesis, such as integer, gives 0 here, because Val of
                ' the name alone is 0, where ADO gives the size in bytes, 4 for an integer; for
                ' "numeric(10,2)" this gives 10.
                Return Val(Mid(mDbType, InStr(mDbType, "(") + 1))
            End Get
        End Property

        ' The late binder reaches a Field's value through these operators (the ones the code uses).
        Public Shared Operator =(a As Field, b As Object) As Object
            Return a.Value = b
        End Operator

        Public Shared Operator =(a As Object, b As Field) As Object
            Return a = b.Value
        End Operator

        Public Shared Operator <>(a As Field, b As Object) As Object
            Return a.Value <> b
        End Operator

        Public Shared Operator <>(a As Object, b As Field) As Object
            Return a <> b.Value
        End Operator

        Public Shared Operator *(a As Field, b As Object) As Object
            Return a.Value * b
        End Operator

        Public Shared Operator *(a As Object, b As Field) As Object
            Return a * b.Value
        End Operator

        Public Overrides Function ToString() As String
            Return Convert.ToString(Value)
        End Function

        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Return Convert.GetTypeCode(Value)
        End Function

        Public Function ToBoolean(p As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Return Convert.ToBoolean(Value, p)
        End Function

        Public Function ToChar(p As IFormatProvider) As Char Implements IConvertible.ToChar
            Return Convert.ToChar(Value, p)
        End Function

        Public Function ToSByte(p As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Return Convert.ToSByte(Value, p)
        End Function

        Public Function ToByte(p As IFormatProvider) As Byte Implements IConvertible.ToByte
            Return Convert.ToByte(Value, p)
        End Function

        Public Function ToInt16(p As IFormatProvider) As Short Implements IConvertible.ToInt16
            Return Convert.ToInt16(Value, p)
        End Function

        Public Function ToUInt16(p As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Return Convert.ToUInt16(Value, p)
        End Function

        Public Function ToInt32(p As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Return Convert.ToInt32(Value, p)
        End Function

        Public Function ToUInt32(p As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Return Convert.ToUInt32(Value, p)
        End Function

        Public Function ToInt64(p As IFormatProvider) As Long Implements IConvertible.ToInt64
            Return Convert.ToInt64(Value, p)
        End Function

        Public Function ToUInt64(p As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Return Convert.ToUInt64(Value, p)
        End Function

        Public Function ToSingle(p As IFormatProvider) As Single Implements IConvertible.ToSingle
            Return Convert.ToSingle(Value, p)
        End Function

        Public Function ToDouble(p As IFormatProvider) As Double Implements IConvertible.ToDouble
            Return Convert.ToDouble(Value, p)
        End Function

        Public Function ToDecimal(p As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Return Convert.ToDecimal(Value, p)
        End Function

        Public Function ToDateTime(p As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Return Convert.ToDateTime(Value, p)
        End Function

        Public Overloads Function ToString(p As IFormatProvider) As String Implements IConvertible.ToString
            Return Convert.ToString(Value, p)
        End Function

        Public Function ToType(t As Type, p As IFormatProvider) As Object Implements IConvertible.ToType
            Return Convert.ChangeType(Value, t, p)
        End Function
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdUnspecified
        Public ReadOnly Property Parameters As New Parameters

        ''' <summary>
        ''' Name, Direction and Size are dropped, where ADO keeps them on the parameter it returns.
        ''' </summary>
        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = 0, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Type = Type, .Value = Value}
        End Function

        Public Function Execute() As Recordset
            Return Run(0)
        End Function

        Friend Function Run(max As Integer) As Recordset
            Return ActiveConnection.Run(CommandText, Parameters.List, Nothing, max)
        End Function
    End Class

    Public Class Parameters
        Friend ReadOnly List As New List(Of Parameter)

        Public Sub Append(Parameter As Parameter)
            List.Add(Parameter)
        End Sub
    End Class

    Public Class Parameter
        Friend Type As DataTypeEnum
        Friend Value As Object

        ' Whole numbers go as such; text goes untyped, so PostgreSQL reads it as the column it meets.
        Friend Function ToNpgsql() As NpgsqlParameter
            If IsNothing(Value) OrElse IsDBNull(Value) Then Return New NpgsqlParameter With {.Value = DBNull.Value, .NpgsqlDbType = NpgsqlDbType.Unknown}
            Select Case Type
                Case DataTypeEnum.adSmallInt : Return New NpgsqlParameter With {.Value = CShort(Value)}
                Case DataTypeEnum.adInteger : Return New NpgsqlParameter With {.Value = CInt(Value)}
                Case DataTypeEnum.adNumeric : Return New NpgsqlParameter With {.Value = CDec(Value)}
            End Select
            Return New NpgsqlParameter With {.Value = CStr(Value), .NpgsqlDbType = NpgsqlDbType.Unknown}
        End Function
    End Class

End Namespace
