' Turns a text into a copy with the listed punctuation and symbol characters replaced by spaces.
' It trims the input, then walks it one character at a time, copying each character or a single
' space in its place. Example: "  a.b-c " gives "a b c".
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Dirf2017ES
    Inherits VBLibrary.VB6Form
    Public Function fElimEsp(ByRef ptexto As Object) As String

        Dim xPos As Short
        Dim wtexto As String
        Dim texto As String
        Dim character As String
        fElimEsp = ""
        xPos = 1
        ' Trimming happens before replacement, so a trailing symbol leaves a trailing space: "x."
        ' gives "x ". The caller's argument is only read, never changed.
        texto = Trim(ptexto)
        wtexto = ""
        ' Mid returns "" once xPos passes the last character, which ends the loop; an empty or
        ' all-blank input returns "".
        Do While Mid(texto, xPos, 1) <> ""
            character = Mid(texto, xPos, 1)
            ' Each listed character becomes exactly one space, so the length stays the same and
            ' runs are not collapsed: "a, b" gives "a  b".
            Select Case character
                Case ","
                    wtexto = wtexto & " "
                Case "."
                    wtexto = wtexto & " "
                Case ";"
                    wtexto = wtexto & " "
                Case ":"
                    wtexto = wtexto & " "
                Case "?"
                    wtexto = wtexto & " "
                Case "<"
                    wtexto = wtexto & " "
                Case ">"
                    wtexto = wtexto & " "
                Case "/"
                    wtexto = wtexto & " "
                Case "|"
                    wtexto = wtexto & " "
                Case "\"
                    wtexto = wtexto & " "
                Case "!"
                    wtexto = wtexto & " "
                Case "@"
                    wtexto = wtexto & " "
                Case "#"
                    wtexto = wtexto & " "
                Case "$"
                    wtexto = wtexto & " "
                Case "%"
                    wtexto = wtexto & " "
                Case "&"
                    wtexto = wtexto & " "
                Case "*"
                    wtexto = wtexto & " "
                Case "("
                    wtexto = wtexto & " "
                Case ")"
                    wtexto = wtexto & " "
                Case "-"
                    wtexto = wtexto & " "
                Case "_"
                    wtexto = wtexto & " "
                Case "+"
                    wtexto = wtexto & " "
                Case "="
                    wtexto = wtexto & " "
                Case "§"
                    wtexto = wtexto & " "
                Case "["
                    wtexto = wtexto & " "
                Case "]"
                    wtexto = wtexto & " "
                Case "{"
                    wtexto = wtexto & " "
                Case "}"
                    wtexto = wtexto & " "
                ' Any character not listed, including letters, digits, spaces and quotes, is
                ' copied unchanged.
                Case Else
                    wtexto = wtexto & character
            End Select
            ' Because xPos is a Short, it can count at most 32767 positions.
            xPos = xPos + 1
        Loop
        Return wtexto
    End Function
End Class
