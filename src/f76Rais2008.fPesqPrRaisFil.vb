' Loads the RAIS parameters of each branch of the selected company, or of every company in the
' unified list, into the form's shared arrays vtFil and vtPrFil, and checks them. The function
' first counts the branches to size the arrays and set NroFil. It then reads the branches in
' company and branch order and copies each branch's PARAMETRO_FILIAL rows into one array row. It
' stops at the first branch with a missing required parameter or an invalid value, shows a message
' and returns -1. It returns 0 when all branches load and the row count matches NroFil; after -1
' the arrays may be only partly filled.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBRUN = VBLibrary.VBRUN
Imports VBVB6 = VBLibrary.VB6
Partial Friend Class f76Rais2008
	Inherits VBLibrary.VB6Form
	'DECLARAÇÃO DE VARIÁVEIS

	Private Function fPesqPrRaisFil() As Short
		'DESCRICAO: Pesquisa em TODAS as filiais da empresa os
		'           codigos da competencia e grupo cnae
		' ENTRADAS: QUAL EMPRESA E FILIAL
		' SAIDAS..: RETORNA 0 SE OK NAO ENCONTROU PARAMETRO OU -1 SE OK
		'           PREENCHE VETOR COM PARAMETROS DE TODAS FILIAIS DA EMPRESA
		
		Dim rsTMP As ADODB.Recordset
		Dim rs As ADODB.Recordset
		
		On Error GoTo Trata_Erro
		
		Dim i As Short
		Dim iNumParam As Short
		Dim nCont As Short
		Dim nLinha As Short
		Dim iOk As Short
		' Set to -1 by any failed value check. It is not reset between branches, but the outer
		' loop exits on the branch that set it.
		Dim iErro As Short
		Dim iNumFil As Short
		Dim sMsg As String
		Dim Resp As Short
		
		' NroFil is form-level state. It is zeroed first so that a failure before the count leaves
		' no stale branch total.
		NroFil = 0
		iErro = 0
		fPesqPrRaisFil = 0
		iNumParam = 0
		iOk = 0
		
		'CONTA AS FILIAIS DA EMPRESA
		Sql = "SELECT Count(*) AS C FROM FILIAL WHERE"
		' Unchecked means one company, sCodEmp. Checked means every company in tbEmpUnif from
		' index 1, joined with OR inside parentheses, e.g. two entries give (filCodEmpresa = 'A'
		' OR filCodEmpresa = 'B'). Quotes are doubled so each code stays a single SQL literal.
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			For nCont = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If nCont = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(nCont), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(nCont), "'", "''") & "'"
				End If
			Next nCont 
			Sql = Sql & " )"
		End If
		
		rsTMP = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
		' The count is used as the upper bound, so both arrays run 0..count and rows 1..count hold
		' the branches. Columns 1 to 33 hold one parameter each, and column 10 is never written.
		ReDim vtPrFil(rsTMP.Fields("c").Value, 33)
		ReDim vtFil(rsTMP.Fields("c").Value)
		NroFil = rsTMP.Fields("c").Value
		
		
		
		' Uses the same filter as the count, so the rows read here should match NroFil. Ordering
		' by company and then branch number fixes which row each branch gets.
		Sql = "SELECT * FROM FILIAL WHERE"
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			For nCont = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If nCont = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(nCont), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(nCont), "'", "''") & "'"
				End If
			Next nCont 
			Sql = Sql & " )"
		End If
		Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
		' The count recordset is closed before the variable is reused for the branch list.
		rsTMP.Close()
		rsTMP = Nothing
        rsTMP = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		While Not rsTMP.EOF
			'PASSA PARAMETROS PARA VETOR
			Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
			Sql = Sql & " parFilCodEmpresa = '" & Replace("" & rsTMP.Fields("filCodEmpresa").Value, "'", "''") & "'"
			' The branch number is appended without quotes, as a numeric comparison.
			Sql = Sql & " AND parFilNroFilial = " & rsTMP.Fields("FilNroFilial").Value
			' The bounds are exclusive, so sequences 20 to 68 are read. Sequences 33 to 49 match
			' no Case below and are ignored.
			Sql = Sql & " AND (parFilNroSequencial > 19 AND parFilNroSequencial < 69)"
			' Closes the previous branch's parameter recordset before querying the next branch.
			If Not rs Is Nothing Then
				rs.Close()
				rs = Nothing
			End If
            rs = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
			' nLinha starts at the default 0 and is never reset, so the first branch fills row 1
			' and each later branch the next row.
			nLinha = nLinha + 1
			' The count of required parameters starts again for each branch.
			iNumParam = 0
			While Not rs.EOF
				' passar numero da filial para o vetor tbfil()
				vtFil(nLinha) = rsTMP.Fields("FilNroFilial").Value
				' Sequences 20-24 go to columns 1-5, 25-28 to 6-9, 29-32 to 11-14 and 50-68 to
				' 15-33. Only 20-24 and 27-32 increment iNumParam, 11 in all, which is the number
				' the check after the loop expects.
				Select Case rs.Fields("parFilNroSequencial").Value
					Case 20
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 1) = ""
						Else
							vtPrFil(nLinha, 1) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
						' Sequences 20 to 23 must be numeric, or the branch is flagged.
						If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(nLinha, 1)) Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 21
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 2) = ""
						Else
							vtPrFil(nLinha, 2) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
						If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(nLinha, 2)) Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 22
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 3) = ""
						Else
							vtPrFil(nLinha, 3) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
						If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(nLinha, 3)) Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 23
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 4) = ""
						Else
							vtPrFil(nLinha, 4) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
						If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(nLinha, 4)) Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 24
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 5) = ""
						Else
							vtPrFil(nLinha, 5) = UCase(Trim(CStr(rs.Fields("parFilConteudoParam").Value)) & "")
						End If
						' The value is uppercased first, so lowercase s and n are accepted. A null
						' becomes an empty string and fails this test.
						If vtPrFil(nLinha, 5) <> "S" And vtPrFil(nLinha, 5) <> "N" Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 25
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 6) = ""
						Else
							' Sequences 25 and 26 are stored without any check and do not count
							' toward iNumParam.
							vtPrFil(nLinha, 6) = Trim((("") & rs.Fields("parFilConteudoParam").Value))
						End If
					Case 26
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 7) = ""
						Else
							vtPrFil(nLinha, 7) = Trim((("") & rs.Fields("parFilConteudoParam").Value))
						End If
					Case 27
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 8) = ""
						Else
							vtPrFil(nLinha, 8) = Trim((("") & rs.Fields("parFilConteudoParam").Value))
						End If
						' Sequence 27 must be exactly 1 or 2.
						If vtPrFil(nLinha, 8) <> "1" And vtPrFil(nLinha, 8) <> "2" Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 28
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 9) = ""
						Else
							vtPrFil(nLinha, 9) = UCase(Trim((("") & rs.Fields("parFilConteudoParam").Value)))
						End If
						If vtPrFil(nLinha, 9) <> "S" And vtPrFil(nLinha, 9) <> "N" Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 29
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							' Sequence 29 goes to column 11, which leaves column 10 empty. Like
							' 28, it must be S or N after uppercasing.
							vtPrFil(nLinha, 11) = ""
						Else
							vtPrFil(nLinha, 11) = UCase(Trim((("") & rs.Fields("parFilConteudoParam").Value)))
						End If
						If vtPrFil(nLinha, 11) <> "S" And vtPrFil(nLinha, 11) <> "N" Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 30
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 12) = ""
						Else
							vtPrFil(nLinha, 12) = UCase(Trim((("") & rs.Fields("parFilConteudoParam").Value)))
						End If
						If vtPrFil(nLinha, 12) <> "S" And vtPrFil(nLinha, 12) <> "N" Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 31
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 13) = ""
						Else
							vtPrFil(nLinha, 13) = UCase(Trim((("") & rs.Fields("parFilConteudoParam").Value)))
						End If
						If vtPrFil(nLinha, 13) <> "S" And vtPrFil(nLinha, 13) <> "N" Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 32
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 14) = ""
						Else
							vtPrFil(nLinha, 14) = UCase(Trim((("") & rs.Fields("parFilConteudoParam").Value)))
						End If
						If vtPrFil(nLinha, 14) <> "S" And vtPrFil(nLinha, 14) <> "N" Then
							iErro = -1
						End If
						iNumParam = iNumParam + 1
					Case 50
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 15) = ""
						Else
							' Sequences 50 to 68 are optional. They are stored trimmed, never
							' counted, and only 59 is validated.
							vtPrFil(nLinha, 15) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 51
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 16) = ""
						Else
							vtPrFil(nLinha, 16) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 52
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 17) = ""
						Else
							vtPrFil(nLinha, 17) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 53
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 18) = ""
						Else
							vtPrFil(nLinha, 18) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 54
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 19) = ""
						Else
							vtPrFil(nLinha, 19) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 55
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 20) = ""
						Else
							vtPrFil(nLinha, 20) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 56
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 21) = ""
						Else
							vtPrFil(nLinha, 21) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 57
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 22) = ""
						Else
							vtPrFil(nLinha, 22) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 58
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 23) = ""
						Else
							vtPrFil(nLinha, 23) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 59
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 24) = ""
						Else
							vtPrFil(nLinha, 24) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
						' Sequence 59 may be blank, but a filled value must parse as a date.
						' Because it is not counted, the 11 required parameters exclude the date.
						If Trim(vtPrFil(nLinha, 24)) <> "" Then
							If Not VBLibrary.VB6Methods.IsDate6(vtPrFil(nLinha, 24)) Then
								iErro = -1
							End If
						End If
					Case 60
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 25) = ""
						Else
							' Sequences 60, 62, 64 and 66 keep at most the first 14 characters
							' after trimming.
							vtPrFil(nLinha, 25) = VB.Left(Trim(CStr(rs.Fields("parFilConteudoParam").Value)), 14)
						End If
					Case 61
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 26) = ""
						Else
							vtPrFil(nLinha, 26) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 62
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 27) = ""
						Else
							vtPrFil(nLinha, 27) = VB.Left(Trim(CStr(rs.Fields("parFilConteudoParam").Value)), 14)
						End If
					Case 63
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 28) = ""
						Else
							vtPrFil(nLinha, 28) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 64
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 29) = ""
						Else
							vtPrFil(nLinha, 29) = VB.Left(Trim(CStr(rs.Fields("parFilConteudoParam").Value)), 14)
						End If
					Case 65
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 30) = ""
						Else
							vtPrFil(nLinha, 30) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 66
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 31) = ""
						Else
							vtPrFil(nLinha, 31) = VB.Left(Trim(CStr(rs.Fields("parFilConteudoParam").Value)), 14)
						End If
					Case 67
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 32) = ""
						Else
							vtPrFil(nLinha, 32) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
					Case 68
						If VB.IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
							vtPrFil(nLinha, 33) = ""
						Else
							vtPrFil(nLinha, 33) = Trim(CStr(rs.Fields("parFilConteudoParam").Value))
						End If
				End Select
				rs.MoveNext()
			End While 
			' A branch fails when fewer than 11 counted parameters were read or any check set
			' iErro. A duplicated counted sequence adds to iNumParam and can offset a missing one.
			' The message shows the branch number, row, parameter count and error flag. The loop
			' then stops, so later rows stay unfilled.
			If iNumParam < 11 Or iErro = -1 Then ' 11 é o número de parametros sem a data
				sMsg = "Rais Filial: " & CStr(vtFil(nLinha)) & " Nro.: " & CStr(nLinha) & " Nro. Par.: " & CStr(iNumParam) & " Erro: " & CStr(iErro)
				Resp = CR77Lib.oErr.CR_Msg(297, vbOKOnly + vbInformation, sMsg)
				fPesqPrRaisFil = -1
				iOk = -1
				Exit While
			End If
			rsTMP.MoveNext()
		End While 

		' When every branch passed, the number of rows filled must equal the earlier count. If the
		' listing query returned a different number of branches than the count query, this is
		' reported and -1 is returned.
		If iOk = 0 Then
			If nLinha <> NroFil Then
				Resp = CR77Lib.oErr.CR_Msg(297, vbOKOnly + vbInformation, "Rais")
				fPesqPrRaisFil = -1
			End If
		End If
		
' Sair is reached both at the normal end and from the error handler. It closes whichever
' recordsets are still set.
Sair:
		If Not rsTMP Is Nothing Then
			rsTMP.Close()
		End If
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rsTMP = Nothing
		rs = Nothing
		Exit Function
Trata_Erro: 
		' The result of CR_TrataErros picks the path. Retry runs the failing statement again and
		' Ignore resumes at the next statement. Any other result returns -1 and passes through the
		' Sair cleanup.
		Resp = CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Geração Rais: Parâm. Filial")
		Select Case Resp
			Case vbRetry
				Resume
			Case vbIgnore
				Resume Next
		End Select
		fPesqPrRaisFil = -1
		Resume Sair
	End Function

End Class
