' Replaces each punctuation or symbol character of a trimmed text with a space and copies other
' characters unchanged, so the result keeps the trimmed length.
Partial Friend Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form

	Function fElimEsp(ByRef ptexto As Object) As String
		Dim nPosic As Short
		Dim vPalabra As String
		Dim vTexto As String
		Dim vCaracter As String

		'---------------------------------------------------------
		' Reemplaza los signos de puntuacion por espacios en el parametro ingresado
		'---------------------------------------------------------

		nPosic = 1
		vTexto = Trim(ptexto)
		vPalabra = ""
		vCaracter = ""
		' Mid returns "" past the end, which ends the loop; empty input gives "".
		Do While Mid(vTexto, nPosic, 1) <> ""
			vCaracter = Mid(vTexto, nPosic, 1)
			Select Case vCaracter
				' For example, "a,b." becomes "a b ".
				Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*"
					vPalabra = vPalabra & " "
				Case "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
					vPalabra = vPalabra & " "
				Case Else
					vPalabra = vPalabra & vCaracter
			End Select
			nPosic = nPosic + 1
		Loop

		fElimEsp = vPalabra
	End Function
End Class
