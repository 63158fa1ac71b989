Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Friend Class f76Rais2009
	Inherits VBLibrary.VB6Form

	''' <summary>
	''' Loads the annual-report parameters of each branch of sCodEmp into vtFil and vtPrFil and
	''' validates them. When chkProcUnif is checked, it does this for every company in tbEmpUnif
	''' instead. Returns 0 when every branch passes. Returns -1 after message 297, or when an error
	''' is neither retried nor ignored.
	''' </summary>
	Private Function fPesqPrRaisFil() As Short
		On Error GoTo L1
		
		' iFl starts at 0 and grows by one per branch row, so branches are stored from index 1. iNumParam
		' counts the required parameter rows found for the current branch.
		Dim iFl, iNumParam As Short
		Dim rsEmp, rsPrF As Recordset
		' Set to -1 by any invalid value and not reset between branches. The loop stops at the
		' first failing branch, so the flag never reaches another branch's check.
		Dim iFlg As Short
		
		fPesqPrRaisFil = 0
		'------- monta vetor de parâmetros da Filial p/ ano base
		NroFil = 0
		Dim erro As Short
		Dim i, j As Short
		erro = 0
		' -------------------------------------- Cria vetores para Filiais ------
		Sql = "SELECT Count(*) AS C" & " FROM FILIAL" & " WHERE"
		' The row query below builds this same WHERE clause. Both must stay identical, or the
		' count check at the end reports a mismatch.
		If chkProcUnif.Value = 0 Then
			' Quotes are doubled so a code containing an apostrophe stays inside the SQL string
			' literal.
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			j = UBound(tbEmpUnif, 1)
			' Entries are read from index 1; index 0 is never used. With no entry at 1, the clause
			' ends as "WHERE )" and the query fails into the error handler.
			For i = 1 To j
				If i = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				End If
			Next 
			Sql = Sql & " )"
		End If
		rsEmp = HSIS.BDConexao.Execute(Sql)
		' Sized to the count, so the 1-based branch index fits: 3 branches give rows 0 to 3. If
		' the row query returns more branches than were counted, the write past the last row
		' raises an error handled at L1.
		ReDim vtPrFil(rsEmp.Fields("c").Value, 34)
		ReDim vtFil(rsEmp.Fields("c").Value)
		'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsEmp.Fields(c).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		NroFil = rsEmp.Fields("c").Value
		rsEmp.Close()
		rsEmp = Nothing
		' -------------------------------------------- Resgata Filiais ---------
		Sql = "SELECT *" & " FROM FILIAL" & " WHERE"
		If chkProcUnif.Value = 0 Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			j = UBound(tbEmpUnif, 1)
			For i = 1 To j
				If i = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				End If
			Next 
			Sql = Sql & " )"
		End If
		' This order decides which index each branch gets in vtFil and vtPrFil.
		Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
		rsEmp = HSIS.BDConexao.Execute(Sql)
		' ---------------------------------Pesquisa Parametros da Filial -----
		Do While Not rsEmp.EOF
			Sql = "SELECT *" & " FROM PARAMETRO_FILIAL" & " WHERE"
			'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsEmp.Fields(FilCodEmpresa).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Sql = Sql & " parFilCodEmpresa = '" & Replace(rsEmp.Fields("filCodEmpresa").Value, "'", "''") & "'"
			'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsEmp.Fields(FilNroFilial).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Sql = Sql & " AND parFilNroFilial = " & rsEmp.Fields("FilNroFilial").Value
			' Reads sequences 20 to 68. Sequences 34 to 49 pass this filter but have no Case
			' below, so they are ignored.
			Sql = Sql & " AND (parFilNroSequencial > 19 AND parFilNroSequencial < 69)"
			rsPrF = HSIS.BDConexao.Execute(Sql)
			iFl = iFl + 1
			' iNumParam is reset for each branch; iFlg is not.
			iNumParam = 0
			' A branch with no parameter rows leaves iNumParam at 0 and vtFil(iFl) at 0. It fails the
			' check below, and the message shows branch 0.
			Do While Not rsPrF.EOF
				'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsEmp.Fields(FilNroFilial).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				vtFil(iFl) = rsEmp.Fields("FilNroFilial").Value
				' Sequences 20-24 go to columns 1-5, 25-28 to 6-9, 29-32 to 11-14, 33 to 34, and
				' 50-68 to 15-33. Only 20-24 and 27-32 increment iNumParam: eleven sequences, the required
				' ones.
				Select Case rsPrF.Fields("parFilNroSequencial").Value
					' ----------------------- Carrega parâmetros ------------------
					Case 20
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 1) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
						' A null value becomes "", which IsNumeric rejects, so a missing value
						' fails the same way as a non-numeric one.
						If Not IsNumeric(vtPrFil(iFl, 1)) Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 21
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 2) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
						If Not IsNumeric(vtPrFil(iFl, 2)) Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 22
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 3) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
						If Not IsNumeric(vtPrFil(iFl, 3)) Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 23
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 4) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
						If Not IsNumeric(vtPrFil(iFl, 4)) Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 24
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 5) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrF.Fields("parFilConteudoParam").Value)))
						' The value is upper-cased before the test, so "s" or "n" passes; null or
						' empty fails.
						If vtPrFil(iFl, 5) <> "S" And vtPrFil(iFl, 5) <> "N" Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 25
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 6) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 26
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 7) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 27
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 8) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
						' Compared as text, so only exactly "1" or "2" passes.
						If vtPrFil(iFl, 8) <> "1" And vtPrFil(iFl, 8) <> "2" Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 28
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 9) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrF.Fields("parFilConteudoParam").Value)))
						If vtPrFil(iFl, 9) <> "S" And vtPrFil(iFl, 9) <> "N" Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 29
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 11) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrF.Fields("parFilConteudoParam").Value)))
						If vtPrFil(iFl, 11) <> "S" And vtPrFil(iFl, 11) <> "N" Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 30
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 12) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrF.Fields("parFilConteudoParam").Value)))
						If vtPrFil(iFl, 12) <> "S" And vtPrFil(iFl, 12) <> "N" Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 31
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 13) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrF.Fields("parFilConteudoParam").Value)))
						If vtPrFil(iFl, 13) <> "S" And vtPrFil(iFl, 13) <> "N" Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					Case 32
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 14) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrF.Fields("parFilConteudoParam").Value)))
						If vtPrFil(iFl, 14) <> "S" And vtPrFil(iFl, 14) <> "N" Then
							iFlg = -1
						End If
						iNumParam = iNumParam + 1
					' Validated when present but does not increment iNumParam, so a branch without this
					' row can still pass.
					Case 33
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 34) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", UCase(Trim(rsPrF.Fields("parFilConteudoParam").Value)))
						If vtPrFil(iFl, 34) <> "S" And vtPrFil(iFl, 34) <> "N" Then
							iFlg = -1
						End If
					Case 50
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 15) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 51
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 16) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 52
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 17) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 53
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 18) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 54
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 19) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 55
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 20) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 56
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 21) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 57
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 22) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 58
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 23) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 59
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 24) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
						' Empty or null is allowed; only a non-empty value that is not a date
						' fails.
						If Trim(vtPrFil(iFl, 24)) <> "" Then
							If Not IsDate(vtPrFil(iFl, 24)) Then
								iFlg = -1
							End If
						End If
					' Sequences 60, 62, 64 and 66 keep only their first 14 characters after
					' trimming.
					Case 60
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 25) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Strings.Left(Trim(rsPrF.Fields("parFilConteudoParam").Value), 14))
					Case 61
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 26) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 62
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 27) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Strings.Left(Trim(rsPrF.Fields("parFilConteudoParam").Value), 14))
					Case 63
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 28) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 64
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 29) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Strings.Left(Trim(rsPrF.Fields("parFilConteudoParam").Value), 14))
					Case 65
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 30) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 66
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 31) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Strings.Left(Trim(rsPrF.Fields("parFilConteudoParam").Value), 14))
					Case 67
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 32) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
					Case 68
						'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto rsPrF.Fields(parFilConteudoParam).Value. Clique aqui para obter mais informações: "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						vtPrFil(iFl, 33) = If(IsDBNull(rsPrF.Fields("parFilConteudoParam").Value), "", Trim(rsPrF.Fields("parFilConteudoParam").Value))
				End Select
				rsPrF.MoveNext()
			Loop 
			rsPrF.Close()
			rsPrF = Nothing
			' Eleven is the number of required sequences counted in iNumParam. iNumParam counts rows, so a
			' sequence stored twice counts twice toward the eleven.
			If iNumParam < 11 Or iFlg = -1 Then
				' The result of CR_Msg is overwritten on the next line. The call only shows
				' message 297 with the branch number, its index, the rows counted and the flag.
				fPesqPrRaisFil = oErr.CR_Msg(297, vbExclamation, "Rais Filial: " & vtFil(iFl) & " Nro.: " & iFl & " Nro. Par.: " & iNumParam & " Erro: " & iFlg)
				fPesqPrRaisFil = -1
				erro = -1
				' Stops at the first failing branch, so later branches are not checked. erro = -1
				' skips the count check, so only one message is shown.
				Exit Do
			End If
			rsEmp.MoveNext()
		Loop 
		If erro = 0 Then
			' iFl equals the number of branch rows read. It differs from NroFil when branches were
			' added or removed between the two queries. With no branches both are 0, and the
			' function returns 0 without a message.
			If iFl <> NroFil Then
				fPesqPrRaisFil = oErr.CR_Msg(297, vbExclamation, "Rais")
				fPesqPrRaisFil = -1
			End If
		End If
		
		' Encerrando
L0:
		' Also reached from the error handler. rsPrF is still Nothing when no branch was read.
		If Not rsPrF Is Nothing Then
			rsPrF.Close()
		End If
		If Not rsEmp Is Nothing Then
			rsEmp.Close()
		End If
		rsPrF = Nothing
		rsEmp = Nothing
		Exit Function
		
L1: 
		fPesqPrRaisFil = oErr.CR_TrataErros(Err.Number, Err.Description, Err.HelpContext, Me.ToString & ": " & System.Reflection.MethodBase.GetCurrentMethod.Name)
		' 4 retries the statement that raised the error, and 5 continues with the next one. Any
		' other result returns -1 after the recordsets are closed at L0.
		Select Case fPesqPrRaisFil
			Case 4 ' Retentar
				Resume
			Case 5 ' Ignorar
				Resume Next
		End Select
		fPesqPrRaisFil = -1
		Resume L0
	End Function
	
End Class
