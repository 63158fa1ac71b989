Partial Friend Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form

	Function fElimEsp(ByRef ptexto As Object) As String
		Dim nPosic As Short
		Dim vPalabra As String
		Dim vNuevaPalInv As String
		Dim vOcho As String

		'---------------------------------------------------------
		' Reemplaza los signos de puntuacion por espacios en el parametro ingresado
		'---------------------------------------------------------

		nPosic = 1
		vNuevaPalInv = Trim(ptexto)
		vPalabra = ""
		vOcho = ""
		' Mid returns "" past the end, ending the loop; nPosic is Short, so text over 32767
		' characters overflows.
		Do While Mid(vNuevaPalInv, nPosic, 1) <> ""
			vOcho = Mid(vNuevaPalInv, nPosic, 1)
			Select Case vOcho
				' Each listed character becomes one space, so the output keeps the trimmed length.
				Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*"
					vPalabra = vPalabra & " "
				Case "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
					vPalabra = vPalabra & " "
				Case Else
					vPalabra = vPalabra & vOcho
			End Select
			nPosic = nPosic + 1
		Loop

		fElimEsp = vPalabra
	End Function
End Class
