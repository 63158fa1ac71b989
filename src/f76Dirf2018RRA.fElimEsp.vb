' Copies a trimmed string one character at a time, replacing each listed punctuation mark or
' symbol with a space and keeping every other character.
Partial Friend Class f76Dirf2018RRA
    Inherits VBLibrary.VB6Form

    Public Function fElimEsp(ByRef ptexto) As String
        ' ----------------------------------------------------------------
        ' Descripcion:  Limpia caracteres especiales
        ' Retorna:      Devuelve el texto con los caracteres especiales cambiados por espacios
        ' ----------------------------------------------------------------
        Dim vCaracter, vNovoTexto As String
        Dim vptexto As String
        Dim i As Short

        i = 1 : vNovoTexto = "" : vCaracter = ""
        ' Only outer spaces are trimmed, so a symbol at either end still becomes a space: " .x"
        ' yields " x".
        vptexto = Trim(ptexto)
        ' Mid returns an empty string once i passes the last character, which ends the loop; empty
        ' input returns an empty string.
        While Mid(vptexto, i, 1) <> ""
            vCaracter = Mid(vptexto, i, 1)
            Select Case vCaracter
                Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*"
                    vNovoTexto = vNovoTexto & " "
                Case "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
                    vNovoTexto = vNovoTexto & " "
                Case Else
                    ' Letters, digits and any unlisted symbol are copied unchanged.
                    vNovoTexto = vNovoTexto & vCaracter
            End Select
            i = i + 1
        End While
        fElimEsp = vNovoTexto

    End Function

End Class
