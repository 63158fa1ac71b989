' Sets up the DIRF generation form and looks up branch and parameter data from the FILIAL,
' PARAMETRO_EMPRESA and PARAMETRO_FILIAL tables. Form_Load gives the shared connection to the DIRF
' objects, sets up the toolbar and report manager, and increments I_ProcGeracaoAtivo; Form_Unload
' closes the form-level recordsets and decrements it. Each lookup fills form-level fields (branch
' address, CGC/CPF, filial_resp, vtRegRec, vtSitEst) and returns 0 on success or -1 on failure.
' When chkProcUnif is checked, a branch not found under sCodEmp is searched for again under each
' code in tbEmpUnif. In the error handlers, CR_TrataErros returning 4 retries the failing
' statement, 5 skips it, and any other value gives -1 and runs the cleanup.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods

Partial Friend Class f76Dirf2016ES
	Inherits VBLibrary.VB6Form

	'Variáveis necessárias para tratar o grupo de empresas
	
	Private Sub Form_Load() Handles MyBase.Load
		setaHelpContextID(Me)
		Me.Top = 45
		Me.Left = 45
		
		'Setando o ícone do menu
		Me.Icon = FMDI.Icon
		CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
		CRTBAR1.CR_SetBarra("0000000")
		If oSegMgr.CR_Restricao = 0 Then
			chkGlobal.Enabled = True
		Else
			chkGlobal.Enabled = False
		End If
		
		'Código referente ao grupo de empresas
		chkGlobal.Enabled = False
		' sCodEmp is the first company code that the branch lookups query, and the only one when
		' unified processing is off.
		sCodEmp = HSIS.CodEmpresa
		
		' Each DIRF object gets the shared connection and database class here, before any
		' generation uses it; oDrfDet takes them through differently named properties.
		oDrf.BD = HSIS.BDConexao
		oDrf.TipoBanco = HSIS.BDClasse
		
		oDrfOcor.BD = HSIS.BDConexao
		oDrfOcor.TipoBanco = HSIS.BDClasse
		
		oDrfDet.BDConexao = HSIS.BDConexao
		oDrfDet.BDClasse = HSIS.BDClasse
		
		' The exigibility-suspended option is shown only for these two custom IDs.
		If HSIS.CustomID = "CST0037" Or HSIS.CustomID = "DMS0000" Then
			chkExigSusp.Visible = True
		Else
			chkExigSusp.Visible = False
		End If
		
		Report1 = New CRRelMgr80.CRGerenciadorRelatorios
		CR_s77SetRPreviewDim(Report1, "DIRF")
		
		'Grava o log de auditoria
		oAudit.CR_Registra("DIRF")
		' This counter goes up here and down in Form_Unload, so each load must be matched by
		' exactly one unload.
		I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1
	End Sub
	Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
		' Resume Next lets the unload finish even if dsethea or dsetdet is not open when Close is
		' called.
		On Error Resume Next
		
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		ChDrive(HSIS.Drive)
		dsethea.Close()
		dsethea = Nothing
		dsetdet.Close()
		dsetdet = Nothing
		' Sql is a form-level string that fPesqPrDirfFil also uses to build its queries.
		Sql = ""
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
		I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1
	End Sub
	
	'Função específica para o Grupo de Empresas, pois retorna o CGC completo de acordo com o código da empresa unificada
	'Função para pesquisar o CGC completo da empresa para Modelo 2.
	Private Function fPesqCgcCompl(ByRef PNroFilial As Integer) As String
		Dim sSqlT As String
		Dim rsT As ADODB.Recordset
		Dim iCont As Short
		Dim iRet As Short
		Dim sEmpresaUnificada As String
		
		' The result and tipoFilial are reset first, so a failed lookup cannot leave values from
		' an earlier call.
		fPesqCgcCompl = ""
		tipoFilial = ""
		' The search starts with the current company; iCont holds the position already reached in
		' tbEmpUnif.
		sEmpresaUnificada = sCodEmp
		iCont = 0
		On Error GoTo Trata_Erro
		
Repete_sql: 
		' Single quotes in the company code are doubled so the SQL literal stays well formed.
		sSqlT = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sEmpresaUnificada, "'", "''") & "' and  filNroFilial = " & PNroFilial
		rsT = HSIS.BDConexao.Execute(sSqlT)

		If rsT.EOF Then
			If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
				MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmpresaUnificada & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				'Como não foi encontrado, retorno -1 e trato o erro posteriormente.
				fPesqCgcCompl = "-1"
			Else
				' The loop body jumps back on its first pass, so each miss tries just the next
				' entry. With UBound 3 the order is sCodEmp, tbEmpUnif(1), (2), (3), and then the
				' message names the last code tried.
				For iCont = iCont + 1 To UBound6(tbEmpUnif, 1)
					sEmpresaUnificada = tbEmpUnif(iCont)
					rsT.Close()
					rsT = Nothing
					GoTo Repete_sql
				Next iCont
				MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmpresaUnificada & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				'Como não foi encontrado, retorno -1 e trato o erro posteriormente.
				fPesqCgcCompl = "-1"
			End If
		Else
			' With opTpProc(0) selected, sTpEmpresa decides between CGC ("1") and CPF, and
			' tipoFilial stays empty. Otherwise the row decides: a non-blank CGC gives tipoFilial
			' "1", and a Null or blank one falls back to CPF with "2".
			If opTpProc(0).Value = True Then
				If Trim(sTpEmpresa) = "1" Then
					fPesqCgcCompl = rsT.Fields("filCGCCompleto").Value
				Else
					fPesqCgcCompl = rsT.Fields("filCPFNumero").Value
				End If
			Else
				If Not IsDBNull(rsT.Fields("filCGCCompleto").Value) Then
					If Trim(rsT.Fields("filCGCCompleto").Value) <> "" Then
						fPesqCgcCompl = rsT.Fields("filCGCCompleto").Value
						tipoFilial = "1"
					Else
						fPesqCgcCompl = rsT.Fields("filCPFNumero").Value
						tipoFilial = "2"
					End If
				Else
					fPesqCgcCompl = rsT.Fields("filCPFNumero").Value
					tipoFilial = "2"
				End If
			End If
		End If
		
Trata_Sair: 
		' Cleanup runs under Resume Next so that a failing Close does not re-enter Trata_Erro.
		On Error Resume Next
		If Not rsT Is Nothing Then
			rsT.Close()
		End If
		rsT = Nothing
		sSqlT = ""
		
		Exit Function
' CR_TrataErros returning 4 re-runs the failing statement, 5 continues after it, and anything else
' returns "-1".
Trata_Erro: 
		iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
		Select Case iRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqCgcCompl = "-1"
		Resume Trata_Sair
	End Function
	
	
	Private Function fPesqFil(ByRef PNroFilial As Object) As Short
		Dim sSql As String
		Dim rs As ADODB.Recordset
		Dim iRet As Short
		Dim i As Short
		Dim sTel As String
		Dim sFax As String
		Dim sEmpresaUnificada As String
		
		
		On Error GoTo Trata_Erro
		' Text fields start as a space and numeric ones as "0", so a branch that is not found does
		' not leave the previous branch's data in place.
		nomeFilial = " "
		cpfRespCNPJ = " "
		rua = " "
		numero = "0"
		complem = " "
		bairro = " "
		cep = "0"
		cidade = " "
		estado = " "
		dddtelef = "0"
		Telefone = "0"
		Fax = "0"
		sEmpresaUnificada = sCodEmp
		i = 0
Repete_sql: 
		sSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sEmpresaUnificada, "'", "''") & "'"
		sSql = sSql & " AND filNroFilial = " & PNroFilial
		rs = HSIS.BDConexao.Execute(sSql)

		If rs.EOF Then
			If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
				MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmpresaUnificada & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				'Como não foi encontrado, retorno -1 e trato o erro posteriormente.
				fPesqFil = -1
			Else
				' Same retry over tbEmpUnif as in fPesqCgcCompl: each miss moves to the next
				' unified company code until the table runs out.
				For i = i + 1 To UBound6(tbEmpUnif, 1)
					sEmpresaUnificada = tbEmpUnif(i)
					rs.Close()
					rs = Nothing
					GoTo Repete_sql
				Next i
				MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sEmpresaUnificada & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				'Como não foi encontrado, retorno -1 e trato o erro posteriormente.
				fPesqFil = -1
			End If
			GoTo Trata_Sair
		Else
			nomeFilial = Trim(rs.Fields("filNomeFilial").Value)
			cpfRespCNPJ = Trim(rs.Fields("filCPFNumero").Value)

			' The street line is the text looked up for the TPLOGRAD code followed by filEndRua;
			' prefixing "" turns a Null code into an empty string.
			rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rs.Fields("filCodTipoLogradouro").Value, 0)
			rua &= " " & rs.Fields("filEndRua").Value
			numero = rs.Fields("filEndNumero").Value
			complem = rs.Fields("filEndComplem").Value
			bairro = rs.Fields("filEndBairro").Value
			cep = rs.Fields("filEndCEP").Value
			cidade = rs.Fields("filEndCidade").Value
			estado = rs.Fields("filEndEstado").Value
			' The phone must be "DDD-number" with both parts numeric. For "27-33221100", i is 3,
			' the DDD is "27" and Telefone is "33221100". A missing hyphen or a non-numeric part
			' gives message 374 and -1.
			sTel = Trim(rs.Fields("filTelefone").Value)
			i = InStr(sTel, "-")
			If i = 0 Then
				iRet = oErr.CR_Msg(374, 16, "DIRF")
				fPesqFil = -1
				GoTo Trata_Sair
			End If
			If Not IsNumeric6(Mid(sTel, 1, i - 1)) Then
				iRet = oErr.CR_Msg(374, 16, "DIRf")
				fPesqFil = -1
				GoTo Trata_Sair
			End If
			If Not IsNumeric6(Mid(sTel, i + 1, Len6(sTel))) Then
				iRet = oErr.CR_Msg(374, 16, "DIRF")
				fPesqFil = -1
				GoTo Trata_Sair
			End If
			dddtelef = Mid(sTel, 1, i - 1)
			Telefone = Mid(sTel, i + 1, Len6(sTel))
			' The fax is optional, and Null gives "0". A fax that is present must pass the same
			' hyphen and numeric checks (message 375), and only the part after the hyphen is kept.
			If Not IsDBNull(rs.Fields("filFax").Value) Then
				sFax = Trim(rs.Fields("filFax").Value)
				i = InStr(sFax, "-")
				If i = 0 Then
					iRet = oErr.CR_Msg(375, 16, "DIRF")
					fPesqFil = -1
					GoTo Trata_Sair
				End If
				If Not IsNumeric6(Mid(sFax, 1, i - 1)) Then
					iRet = oErr.CR_Msg(375, 16, "DIRf")
					fPesqFil = -1
					GoTo Trata_Sair
				End If
				If Not IsNumeric6(Mid(sFax, i + 1, Len6(sFax))) Then
					iRet = oErr.CR_Msg(375, 16, "DIRF")
					fPesqFil = -1
					GoTo Trata_Sair
				End If
				Fax = Mid(sFax, i + 1, Len6(sFax))
			Else
				Fax = "0"
			End If
			
			' 0 is returned only after every field has been filled and both numbers have passed
			' validation.
			fPesqFil = 0
		End If
		
Trata_Sair: 
		On Error Resume Next
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		sSql = ""
		
		Exit Function
Trata_Erro: 
		iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
		Select Case iRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqFil = -1
		Resume Trata_Sair
	End Function
	
	Private Function fPesqPrDirfEmp() As Short
		Dim sSql As String
		Dim rs As ADODB.Recordset
		Dim iRet As Short
		On Error GoTo Trata_Erro
		' filial_resp is cleared so that an absent parameter 25 can be told apart from one found
		' by an earlier call.
		filial_resp = ""
		
		sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		sSql = sSql & " AND parEmpNroSequencial = 25"
		rs = HSIS.BDConexao.Execute(sSql)

		' Only sequence 25 is queried; if several rows come back, the last row's content wins.
		Do While Not rs.EOF
			Select Case rs.Fields("parEmpNroSequencial").Value
				Case 25
					filial_resp = Trim(rs.Fields("parEmpConteudoParam").Value)
			End Select
			rs.MoveNext()
		Loop 
		' A missing or blank parameter gives message 376 and -1. The recordset is released here
		' because Exit Function skips Trata_Sair.
		If filial_resp = "" Then
			iRet = oErr.CR_Msg(376, 16, "DIRF") 'FALTA O PARÂMETRO 25 (DADOS PARA RETIFICADORA) NOS PARÂMETROS DA EMPRESA
			fPesqPrDirfEmp = -1

			'Libera o recordset
			If Not rs Is Nothing Then
				rs.Close()
			End If
			rs = Nothing
			sSql = ""
			Exit Function
		End If
		
		' Success falls through into Trata_Sair so the recordset is still closed.
		fPesqPrDirfEmp = 0
Trata_Sair: 
		On Error Resume Next
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		sSql = ""
		
		Exit Function
Trata_Erro: 
		iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
		Select Case iRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqPrDirfEmp = -1
		Resume Trata_Sair
	End Function
	
	'FUNÇÃO QUE FORMATA VALOR PARA O ARQUIVO DA RECEITA (13x2)
	'=========================================================
	Private Function fFmtVlr13x2(ByVal pValor As Object) As String
		Dim sDecimal As String
		Dim sInteiro As String
		Dim bIniciandoEspaco As Boolean
		Dim i As Short
		Dim sValor As String
		
		On Error GoTo Trata_Erro
		
		' When CR_fFormataValor returns 0, the function exits without assigning a result.
		If oLib.CR_fFormataValor(pValor) = 0 Then
			Exit Function
		End If
		
		' pValor is split into its first 10 characters and its last 3.
		sDecimal = Strings.Right(pValor, 3)
		sInteiro = Strings.Left(pValor, 10)
		
		' Leading zeros of the integer part are dropped. For "0000001234567", sInteiro is
		' "0000001234" and the result is "1234" & "567" = "1234567". An all-zero integer part
		' leaves only the last three characters.
		bIniciandoEspaco = True
		sValor = ""
		For i = 1 To 10
			If bIniciandoEspaco Then
				' With Option Strict Off the character is compared numerically, so a non-digit
				' raises an error and Trata_Erro returns "".
				If Mid(sInteiro, i, 1) <> 0 Then
					sValor = sValor & Mid(sInteiro, i, 1)
					bIniciandoEspaco = False
				End If
			Else 
				sValor = sValor & Mid(sInteiro, i, 1)
			End If
		Next 
		fFmtVlr13x2 = sValor & sDecimal
		Exit Function
Trata_Erro: 
		fFmtVlr13x2 = ""
		Exit Function
	End Function
	
	
	Private Function fPesqPrDirfFil() As Short
		Dim iRet As Short
		Dim rs, rs1 As ADODB.Recordset
		Dim i As Short
		Dim erro_existe_regra_recuperacao, erro_existe_regra_estoque As Short
		Dim pRegRec As String
		Dim pSitEst As String
		
		On Error GoTo Trata_Erro
		'Se existir algum erro então essas variáveis receberão -1
		erro_existe_regra_recuperacao = 0
		erro_existe_regra_estoque = 0
		pRegRec = ""
		pSitEst = ""
		fPesqPrDirfFil = 0
		
		' The highest branch number sets the size of vtRegRec and vtSitEst, so both can be indexed
		' directly by filNroFilial.
		Sql = "SELECT Max(filNroFilial) AS M"
		Sql = Sql & " FROM FILIAL WHERE"
		If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			' With unified processing the filter becomes (filCodEmpresa = 'A' OR filCodEmpresa =
			' 'B' ...), one term per tbEmpUnif entry starting at index 1.
			For i = 1 To UBound6(tbEmpUnif, 1)
				If i = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				End If
			Next 
			Sql = Sql & " )"
		End If
		rs = HSIS.BDConexao.Execute(Sql)
		' No matching branch (an empty or Null maximum) gives message 149 and -1.
		If Not rs.EOF AndAlso Not IsDBNull(rs.Fields("M").Value) Then
			ReDim vtRegRec(rs.Fields("M").Value)
			ReDim vtSitEst(rs.Fields("M").Value)
		Else
			iRet = oErr.CR_Msg(149, 16, "Crítica")
			fPesqPrDirfFil = -1
			GoTo Trata_Sair
		End If
		
		'Verificar empresa unificada no recordset filial
		Sql = "SELECT *"
		Sql = Sql & " FROM FILIAL WHERE"
		If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			For i = 1 To UBound6(tbEmpUnif, 1)
				If i = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				End If
			Next 
			Sql = Sql & " )"
		End If
		Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
		rs.Close()
		rs = HSIS.BDConexao.Execute(Sql)
		While Not rs.EOF
			Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
			Sql = Sql & " parFilCodEmpresa = '" & Replace("" & rs.Fields("filCodEmpresa").Value, "'", "''") & "'"
			Sql = Sql & " AND parFilNroFilial = " & rs.Fields("FilNroFilial").Value
			Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
			' The previous branch's parameter recordset is closed before rs1 is reused.
			If Not rs1 Is Nothing Then
				rs1.Close()
			End If
			rs1 = HSIS.BDConexao.Execute(Sql)
			' A branch with neither parameter 14 nor 15 stops the scan with message 295 if
			' opRegRec(1) is selected, or 296 if opSitEst(3) is selected; otherwise it is skipped
			' and its array slots stay unset.
			If rs1.EOF Then
				If opRegRec.Item(1).Value = True Then
					iRet = oErr.CR_Msg(295, 64, "DIRF  Empresa: " & rs.Fields("filCodEmpresa").Value & " Filial: " & rs.Fields("FilNroFilial").Value)
					fPesqPrDirfFil = -1
					'Retira o erro 149 para que apareça a mensagem específica de situação e regra de recuperação
					erro_existe_regra_recuperacao = 0
					erro_existe_regra_estoque = 0
					GoTo Trata_Sair
				ElseIf opSitEst.Item(3).Value = True Then
					iRet = oErr.CR_Msg(296, 64, "DIRF  Empresa: " & rs.Fields("filCodEmpresa").Value & " Filial: " & rs.Fields("FilNroFilial").Value)
					fPesqPrDirfFil = -1
					'Retira o erro 149 para que apareça a mensagem específica de situação e regra de recuperação
					erro_existe_regra_recuperacao = 0
					erro_existe_regra_estoque = 0
					GoTo Trata_Sair
				Else
					GoTo Trata_Prox_Fil
				End If
			End If

			Do While Not rs1.EOF
				Select Case rs1.Fields("parFilNroSequencial").Value
					Case 14
						pRegRec = Trim(rs1.Fields("parFilConteudoParam").Value)
					Case 15
						pSitEst = Trim(rs1.Fields("parFilConteudoParam").Value)
				End Select
				rs1.MoveNext()
				DoEvents6()
			Loop
			' Parameter 14 must be non-blank and numeric when opRegRec(1) is selected, and is
			' stored by branch number through Val. The first invalid branch ends the scan.
			If opRegRec.Item(1).Value = True Then
				If pRegRec = "" Or (Not IsNumeric6(pRegRec)) Then
					erro_existe_regra_recuperacao = -1
					Exit While
				Else
					vtRegRec(rs.Fields("FilNroFilial").Value) = Val(pRegRec)
				End If
			End If
			' Parameter 15 must be O, R, E or N when opSitEst(3) is selected, and E is stored as
			' R.
			If opSitEst.Item(3).Value = True Then
				If pSitEst <> "O" And pSitEst <> "R" And pSitEst <> "E" And pSitEst <> "N" Then
					erro_existe_regra_estoque = -1
					Exit While
				Else
					If pSitEst = "E" Then
						vtSitEst(rs.Fields("FilNroFilial").Value) = "R"
					Else
						vtSitEst(rs.Fields("FilNroFilial").Value) = pSitEst
					End If
				End If
			End If
			' Both values are cleared so that a branch missing one parameter does not inherit the
			' previous branch's value.
			pRegRec = ""
			pSitEst = ""
Trata_Prox_Fil: 
			rs.MoveNext()
			DoEvents6()
		End While

		' Each failure ends the scan at once, so at most one of the two flags is set and only one
		' message is shown.
		If erro_existe_regra_recuperacao = -1 Or erro_existe_regra_estoque = -1 Then
			If erro_existe_regra_recuperacao = -1 Then
				'SETEMBRO2021
				iRet = oErr.CR_Msg(295, 64, "DIRF")
			End If
			If erro_existe_regra_estoque = -1 Then
				'SETEMBRO2021
				iRet = oErr.CR_Msg(296, 64, "DIRF")
			End If
			fPesqPrDirfFil = -1
		End If

Trata_Sair:
		On Error Resume Next
		If Not rs Is Nothing Then
			rs.Close()
		End If
		If Not rs1 Is Nothing Then
			rs1.Close()
		End If
		rs = Nothing
		rs1 = Nothing
		Exit Function

Trata_Erro:
		iRet = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmFilial")
		Select Case iRet
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqPrDirfFil = -1
		Resume Trata_Sair
	End Function
	
	''' <summary>
	''' Index 0 clears and disables the event date; indexes 1 to 3 enable it and keep any text
	''' already entered.
	''' </summary>
	Private Sub opSitDecl_Click(ByRef Index As Short)
		Select Case Index
			Case 0
				With Me.txeDataEvento
					.Text = ""
					.Enabled = False
				End With
			Case 1
				With Me.txeDataEvento
					.Enabled = True
				End With
			Case 2
				With Me.txeDataEvento
					.Enabled = True
				End With
			Case 3
				With Me.txeDataEvento
					.Enabled = True
				End With
		End Select
	End Sub
End Class
