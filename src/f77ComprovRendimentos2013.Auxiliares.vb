' Two private helpers of the form query the shared HSIS connection and send errors to CR77Lib's
' handler. sOcupaTempo steps through every RUBRICA row. fCargaDedDep fills the form-level vtDedDep
' with one deduction per month and returns 0, or -1 if a month stays empty or an error ends it.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports ADODB

Partial Friend Class f77ComprovRendimentos2013
	Inherits VB6Form
	
	Private Sub sOcupaTempo()
		
		Dim rs As ADODB.Recordset
		Dim sSql As String
		Dim iReg As Short
		
		On Error GoTo Trata_Erro
		
		sSql = "SELECT * FROM RUBRICA"
		sSql = sSql & " ORDER BY rubCodigoRubrica"
		
		rs = HSIS.BDConexao.Execute(sSql)
		
		Do While Not rs.EOF
			iReg = iReg + 1
			rs.MoveNext()
		Loop 
		
Finaliza: 
		On Error Resume Next
		If rs Is Nothing = False Then rs.Close()
		rs = Nothing
		Exit Sub
		
Trata_Erro: 
		iReg = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Rotina de Varredura")
		Select Case iReg
			Case MsgBoxResult.Ignore 'btn_ignorar
				Resume Next
		End Select
		Resume Finaliza
	End Sub
	
	Private Function fCargaDedDep() As Object
		
		Dim rs As ADODB.Recordset
		Dim sSql As String
		Dim iMes As Short
		Dim iMesIni As Short
		Dim iReg As Short
		
		On Error GoTo Trata_Erro
		
		' Indexes 0 to 12; only 1 to 12 are used, and zero marks a month not yet filled.
		ReDim vtDedDep(12)
		For iMes = 1 To 12
			vtDedDep(iMes) = 0
		Next iMes
		
		sSql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
		sSql = sSql & " AND rfxCodigoRubrica=" & "051"
		sSql = sSql & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(DtFinal, HSIS.BDClasse)
		sSql = sSql & " AND rfxHabilitado='" & "1" & "'"
		' Newest start date first, so later rows only fill months still at zero.
		sSql = sSql & " ORDER BY rfxDtInicioVigencia DESC"
		
		rs = HSIS.BDConexao.Execute(sSql)
		
		If Not rs.EOF Then
			
			Do While Not rs.EOF
				' yyyy/mm/dd strings compare in date order, and a row starting before dtInicio
				' covers the whole year. With a July row and an older row, the first fills months
				' 7 to 12, the second 1 to 6.
				If VB6Methods.Format6(rs.Fields.Item("rfxDtInicioVigencia").Value, "yyyy/mm/dd", 0, 0) < VB6Methods.Format6(dtInicio, "yyyy/mm/dd", 0, 0) Then
					iMesIni = 1
				Else
					iMesIni = Month(rs.Fields.Item("rfxDtInicioVigencia").Value)
				End If
				For iMes = 12 To iMesIni Step -1
					If vtDedDep(iMes) = 0 Then
						' Prefixing 0 turns a Null into "0"; a row valued zero leaves the month
						' unfilled.
						vtDedDep(iMes) = CR77Lib.oLib.CR_fFormataValor(0 & rs.Fields.Item("rfxValor").Value)
					End If
				Next iMes
				
				rs.MoveNext()
			Loop 
		End If
		
		fCargaDedDep = 0
		
		For iMes = 1 To 12
			If vtDedDep(iMes) = 0 Then
                iReg = CR77Lib.oErr.CR_Msg(294, 64, "Crítica")
                fCargaDedDep = -1
				Exit For
			End If
		Next iMes
		
Finaliza: 
		On Error Resume Next
		If rs Is Nothing = False Then rs.Close()
		rs = Nothing
		Exit Function
		
Trata_Erro: 
		' Retry reruns the failing line and Ignore goes on after it; any other answer returns -1.
		iReg = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Carga Dedução por Dependente")
		Select Case iReg
			Case MsgBoxResult.Retry 'btn_reenviar
				Resume
			Case MsgBoxResult.Ignore 'btn_ignorar
				Resume Next
		End Select
		fCargaDedDep = -1
		Resume Finaliza
	End Function
End Class
