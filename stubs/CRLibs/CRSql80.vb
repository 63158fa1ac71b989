' Stand-in for the company library CRSql80 (CRSql): translates the program's marker language into
' SQL for PostgreSQL. Outside quoted literals: $[text] is a text literal, %n an integer, #n a
' decimal (decimal comma or point), @dd/mm/yyyy a date literal and a bare @ NULL; an @ right after a
' column name (the outer side of a LEFT JOIN, "ON a = b.col@)") is dropped.
Imports System.Text.RegularExpressions

Namespace CRSql80

    Public Class CRSql

        Public ReadOnly Property CR_SQLGerado As String = ""
        Public ReadOnly Property CR_MsgErro As String = ""

        ' The callers all pass False as the second argument; the translation does not depend on it.
        Public Function CR_Traduz(ByVal SQL As String, Optional ByVal Flag As Boolean = False) As Boolean
            Dim sb As New System.Text.StringBuilder
            Dim aspas As Boolean = False
            Dim i As Integer = 0
            _CR_SQLGerado = SQL
            _CR_MsgErro = ""
            Do While i < SQL.Length
                Dim c As Char = SQL(i)
                Dim resto As String = SQL.Substring(i + 1)
                Dim m As Match = Nothing
                If c = "'"c Then aspas = Not aspas
                If aspas Then
                    sb.Append(c)
                ElseIf c = "$"c AndAlso resto.StartsWith("[") Then
                    Dim f As Integer = resto.IndexOf("]"c)
                    If f < 0 Then Return Falha("Marcador $[ sem ]", i)
                    sb.Append("'" & Replace(resto.Substring(1, f - 1), "'", "''") & "'")
                    i += f + 1
                ElseIf c = "%"c AndAlso Casa(resto, "^-?\d+", m) Then
                    sb.Append(m.Value)
                    i += m.Length
                ElseIf c = "#"c AndAlso Casa(resto, "^-?\d+([.,]\d+)?(E[-+]?\d+)?", m) Then
                    sb.Append(m.Value.Replace(","c, "."c))
                    i += m.Length
                ElseIf c = "@"c Then
                    Casa(resto, "^[\d/]*", m)
                    Dim d As Date
                    If m.Length = 0 Then
                        If i = 0 OrElse Not (Char.IsLetterOrDigit(SQL(i - 1)) OrElse SQL(i - 1) = "_"c) Then sb.Append("NULL")
                    ElseIf Date.TryParseExact(m.Value, "d/M/yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                        sb.Append("'" & d.ToString("yyyy-MM-dd") & "'")
                    Else
                        Return Falha("Data inválida: " & m.Value, i)
                    End If
                    i += m.Length
                Else
                    sb.Append(c)
                End If
                i += 1
            Loop
            _CR_SQLGerado = sb.ToString
            Return True
        End Function

        Private Shared Function Casa(ByVal s As String, ByVal padrao As String, ByRef m As Match) As Boolean
            m = Regex.Match(s, padrao, RegexOptions.IgnoreCase)
            Return m.Success AndAlso m.Length > 0
        End Function

        Private Function Falha(ByVal msg As String, ByVal pos As Integer) As Boolean
            _CR_MsgErro = msg & " (posição " & pos + 1 & ")"
            Return False
        End Function

    End Class

End Namespace
