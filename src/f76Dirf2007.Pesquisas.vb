Partial Friend Class f76Dirf2007
    Inherits VBLibrary.VB6Form

#Region "Declarações de variáveis e constantes"

	'Variáveis públicas


	'Variáveis específicas

#End Region

#Region "Métodos Privados"

	'*********************************************************
	'* Objetivo: Pesquisar código da empresa e folha de
	'*           pagamento no parâmetro da empresa para identificar
	'*           se o empregado/contratado deve ou não constar nas
	'*           dirfs a serem geradas separadamente por empresa
	'*           quando não há o processamento unificado da DIRF
	'*           por CNPJ
	'*********************************************************
	Private Function fPesqPrDirfEmp() As Short

		Dim Sql As String = ""
		Dim n As Short
		On Error GoTo Rotina_Erro

		filial_resp = ""
		' Quotes are doubled so that a company code containing an apostrophe keeps the SQL literal
		' intact.
		Sql = "SELECT * FROM PARAMETRO_EMPRESA " & "WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Sql = Sql & " AND parEmpNroSequencial = 25" 'Pesquisa a Empresa Responsável

		Dim RCr As ADODB.Recordset = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		Do While Not RCr.EOF
			Select Case RCr.Fields("parEmpNroSequencial").Value
				Case 25 'Empresa Responsável
					filial_resp = Trim(RCr.Fields("parEmpConteudoParam").Value)
			End Select
			RCr.MoveNext()
		Loop

		' A blank parameter value is reported the same way as a missing row.
		If filial_resp = "" Then
			n = CR77Lib.oErr.CR_Msg(376, 16, "DIRF") '### parâmetros de empresa para empresa responsável ausentes
			fPesqPrDirfEmp = -1
			GoTo Saida
		End If
		fPesqPrDirfEmp = 0

Saida:
		' Also reached from the error path, where the recordset may not have been opened.
		If Not RCr Is Nothing Then
			RCr.Close()
		End If
		RCr = Nothing
		Sql = ""
		Exit Function

Rotina_Erro:
		n = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
		Select Case n
			Case 4
				' 4 retries the failing statement and 5 skips it. Any other result ends the
				' function with -1.
				Resume
			Case 5
				Resume Next
		End Select
		fPesqPrDirfEmp = -1

		Resume Saida
	End Function

	'*********************************************************
	'* Objetivo: Pesquisar a situação de declarante da
	'*           empresa (regra de negócio NS/020)
	'*********************************************************
	Private Function fPesqPrDirfFil() As Short


		Dim RCr As ADODB.Recordset
		Dim RCr2 As ADODB.Recordset
		Dim n, i, nCodReg, nCodSit As Short

		Dim reg As String = ""
		Dim sit As String = ""
		On Error GoTo Rotina_Erro

		nCodReg = 0
		nCodSit = 0
		reg = ""
		sit = ""

		fPesqPrDirfFil = 0

		Sql = "SELECT Max(filNroFilial) AS M"
		Sql = Sql & " FROM FILIAL WHERE"

		' Unchecked means only the current company's branches are read. Checked means every
		' company in tbEmpUnif is read.
		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			' Companies are read from index 1, so tbEmpUnif(0) is never included in the filter.
			For i = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If i = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				End If
			Next
			Sql = Sql & " )"
		End If

		RCr = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		' Max returns one row holding NULL when no branch matches, so EOF alone does not detect an
		' empty company.
		If Not RCr.EOF AndAlso Not IsDBNull(RCr.Fields("M").Value) Then
			'Aumentar 1 ao índice, para compensar a base 0 do array, ex: menor codigo de filial no array , zero
			ReDim vtRegRec(CInt(RCr.Fields("M").Value))
			ReDim vtSitEst(CInt(RCr.Fields("M").Value))
		Else
			n = CR77Lib.oErr.CR_Msg(149, 16, "Crítica") '## Não existem Filiais cadastradas em MANTER FILIAL ####
			fPesqPrDirfFil = -1
			GoTo Saida
		End If

		Sql = "SELECT *"
		Sql = Sql & " FROM FILIAL WHERE"

		If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
			Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Else
			For i = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
				If i = 1 Then
					Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				Else
					Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				End If
			Next
			Sql = Sql & " )"
		End If

		Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

		RCr.Close()
		RCr = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

		Do While Not RCr.EOF
			Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
			Sql = Sql & " parFilCodEmpresa = '" & Replace(RCr.Fields("filCodEmpresa").Value & "", "'", "''") & "'"
			Sql = Sql & " AND parFilNroFilial = " & RCr.Fields("FilNroFilial").Value
			Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"

			RCr2 = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

			' A branch with neither parameter 14 nor 15 is an error only when the regime is typed
			' (opRegRec(1)) or the state is fixed (opSitEst(3)). Otherwise the branch is skipped
			' with empty values.
			If RCr2.EOF Then
				If opRegRec(1).Value Then
					n = CR77Lib.oErr.CR_Msg(295, 64, "DIRF") 'REGIME DE RECEB. INEXISTENTE ou ZERO em PARAMETRO_FILIAL
					fPesqPrDirfFil = -1
					nCodReg = 0
					nCodSit = 0
					Exit Do
				ElseIf opSitEst(3).Value Then
					n = CR77Lib.oErr.CR_Msg(296, 64, "DIRF") 'SITUAÇÃO DEFINIDA EM QUAL ESTADO INEXISTENTE  em PARAMETRO_FILIAL
					fPesqPrDirfFil = -1
					nCodReg = 0
					nCodSit = 0
					Exit Do
				End If
			End If

			Do While Not RCr2.EOF
				Select Case RCr2.Fields("parFilNroSequencial").Value
					Case 14
						reg = Trim(RCr2.Fields("parFilConteudoParam").Value)
					Case 15
						sit = Trim(RCr2.Fields("parFilConteudoParam").Value)
				End Select
				RCr2.MoveNext()
				VBLibrary.VB6Methods.DoEvents6()
			Loop
			RCr2.Close()

			'Se Regime de Recebimento =  Digitada então checar se conteudo parametro é zero
			'Se digitada e não numerica, se em branco ou = 0, erro 295
			If opRegRec(1).Value Then
				'#ERRO 295### REGIME DE RECEB. INVÁLIDO OU ZERO em PARAMETRO_FILIAL
				If reg = "" Or Not VBLibrary.VB6Methods.IsNumeric6(reg) OrElse Val(reg) = 0 Then
					' Stops at the first invalid branch. The message is shown once, after the
					' loop.
					nCodReg = -1
					Exit Do
				Else
					vtRegRec(RCr.Fields("FilNroFilial").Value) = Val(reg)
				End If
			End If

			'Se Situação definida somente em um estado checar  o codigo
			If opSitEst(3).Value Then
				'Define estados possiveis de parametro
				'Erro 296 conteudo invalido em PARAMETRO_FILIAL
				If sit <> "O" And sit <> "R" And sit <> "E" And sit <> "N" Then
					nCodSit = -1
					Exit Do
				Else
					' Estaremos armazenando R para DB-Estrangeiro recém-chegado quando no parâmetro
					' estive E para fins de homogeinização do layout. Pois conforme definido por observação à regra de
					' negócio NS-020-1-4 do Lay-Out DIRF 2004, D.2. o código "E" só poderá ser
					' utilizado na DIRF-2004 correspondente. Portanto, para fins de DIRF-2005, armazena-se
					' o codigo R então, no procedimento pesquisa situaçao empresa, na Dirf 2005
					' deverá no box de declarante aparecer este codigo e na Dirf 2004 aparecer o
					' codigo E.
					'
					If sit = "E" Then
						' E is stored as R, so the declarant box shows R for this return.
						vtSitEst(RCr.Fields("FilNroFilial").Value) = "R"
					Else
						vtSitEst(RCr.Fields("FilNroFilial").Value) = sit
					End If
				End If
			End If

			' Cleared so that a branch missing a parameter does not inherit the previous branch's
			' value.
			reg = ""
			sit = ""

			RCr.MoveNext()
			VBLibrary.VB6Methods.DoEvents6()
		Loop

		If (nCodReg = -1) Or (nCodSit = -1) Then
			If nCodReg = -1 Then
				n = CR77Lib.oErr.CR_Msg(295, 64, "DIRF") 'REGIME DE RECEB. INEXISTENTE ou ZERO em PARAMETRO_FILIAL
			End If
			If nCodSit = -1 Then
				n = CR77Lib.oErr.CR_Msg(296, 64, "DIRF") 'SITUAÇÃO DEFINIDA EM QUAL ESTADO INEXISTENTE  em PARAMETRO_FILIAL
			End If
			fPesqPrDirfFil = -1
		End If

Saida:
		If Not RCr Is Nothing AndAlso RCr.State <> ADODB.ObjectStateEnum.adStateClosed Then
			RCr.Close()
		End If
		If Not RCr2 Is Nothing AndAlso RCr2.State <> ADODB.ObjectStateEnum.adStateClosed Then
			RCr2.Close()
		End If
		RCr = Nothing
		RCr2 = Nothing
		Exit Function

Rotina_Erro:
		n = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmFilial")
		Select Case n
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqPrDirfFil = -1
		Resume Saida
	End Function
#End Region
#Region "Métodos Públicos"

	'*********************************************************
	'* Objetivo: Desabilitar/Habilitar caixa de texto para
	'*           a data do evento.
	'*********************************************************
	Private Sub opSitDecl_Click(ByRef Index As Short)

		' Option 0 has no event date, so any typed date is cleared. Options 1 to 3 require one.
		If Index = 0 Then
			txeDataEvento.Text = ""
			txeDataEvento.Enabled = False
		ElseIf Index = 1 Then
			txeDataEvento.Enabled = True
		ElseIf Index = 2 Then
			txeDataEvento.Enabled = True
		ElseIf Index = 3 Then
			txeDataEvento.Enabled = True
		End If

	End Sub

	'*********************************************************
	'* Objetivo: Montar Mascara da caixa de texto
	'*           para o ano da DIRF.
	'*********************************************************
	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
		' Allows exactly four digits for the year.
		txeAnoRef.Mask = "####"
	End Sub

	'*********************************************************
	'* Objetivo: Desmontar Mascara da caixa de texto
	'*           para o ano da DIRF e guardar período inicial
	'*           e final para pesquisa
	'*********************************************************
	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus

		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
			' For year 2007 the search period becomes "01/01/2007" to "31/12/2007". A blank year
			' clears both dates.
			dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			dtInicio = VBLibrary.VB6Methods.Format6(dtInicio, "dd/mm/yyyy", 0, 0)
			DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
			DtFinal = VBLibrary.VB6Methods.Format6(DtFinal, "dd/mm/yyyy", 0, 0)
		Else
			dtInicio = ""
			DtFinal = ""
		End If

	End Sub

	'*********************************************************
	'* Objetivo: Montar Mascara da caixa de texto para o CPF.
	'*********************************************************
	Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus

		txeCPF.Mask = CPFMask
		txeCPF.Format = ""

	End Sub

	'*********************************************************
	'* Objetivo: Validar o CPF informado ao pressionar Enter
	'*********************************************************
	Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown


		Dim CPFstr As String = ""
		'eFunctionKey 13 = Enter
		If KeyCode = 13 Then

			CPFstr = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
			' A length other than 11 gets the same message as a failed check digit, and focus
			' stays in the box.
			If VBLibrary.VB6Methods.Len6(CPFstr) = 11 Then
				If Not CR77Lib.oLib.CR_fCalcDgCPF((CPFstr)) Then
					Dim n As Short = CR77Lib.oErr.CR_Msg(275, 64, "Crítica") '## O CPF deve ser numérico ou inválido! ###
					txeCPF.SetFocus()
					Exit Sub
				End If
			Else
				Dim n As Short = CR77Lib.oErr.CR_Msg(275, 64, "Crítica") '## O CPF deve ser numérico ou inválido! ###
				txeCPF.SetFocus()
			End If
		End If
	End Sub

	'*********************************************************
	'* Objetivo: Montar Mascara da caixa de texto para o CPF.
	'*********************************************************
	Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus

		txeCpfRespEst.Mask = CPFMask
		txeCpfRespEst.Format = ""

	End Sub

	'*********************************************************
	'* Objetivo: Validar o CPF informado ao pressionar Enter
	'*********************************************************
	Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown


		Dim CPFstr As String = ""

		'eFunctionKey 13 = Enter
		If KeyCode = 13 Then

			CPFstr = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
			' Same rule as txeCPF: 11 characters and a valid check digit, otherwise focus stays.
			If VBLibrary.VB6Methods.Len6(CPFstr) = 11 Then
				If Not CR77Lib.oLib.CR_fCalcDgCPF((CPFstr)) Then
					Dim n As Short = CR77Lib.oErr.CR_Msg(275, 64, "Crítica") '## O CPF deve ser numérico ou inválido! ###
					txeCpfRespEst.SetFocus()
					Exit Sub
				End If
			Else
				Dim n As Short = CR77Lib.oErr.CR_Msg(275, 64, "Crítica") '## O CPF deve ser numérico ou inválido! ###
				txeCpfRespEst.SetFocus()
			End If
		End If
	End Sub

	'*********************************************************
	'* Objetivo: Validar o preenchimento do valor sobre o rendimento
	'*           não tributável a declarar.
	'*********************************************************
	Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress

		If KeyAscii = 13 Then
			' The value is checked only when Enter is pressed. A non-numeric value is refused and
			' focus is kept.
			If Not VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
				Dim n As Short = CR77Lib.oErr.CR_Msg(24, 16, "Crítica") '## Valor inválido! ###
				txVal.SetFocus()
				Exit Sub
			Else
				' Rewrites the value with thousands grouping and two decimals, for example 1234.5
				' as 1,234.50 when "." is the decimal separator.
				txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
			End If
		End If

	End Sub

	'*********************************************************
	'* Objetivo: Validar o valor sobre o rendimento
	'*           não tributável a declarar.
	'*********************************************************
	Private Sub txVal_LostFocus() Handles txVal.LostFocus

		' On leaving the box, a non-numeric value is left as typed, and no message is shown here.
		If VBLibrary.VB6Methods.IsNumeric6(txVal.Text) Then
			txVal.Text = VBLibrary.VB6Methods.Format6(txVal.Text, "#,##0.00", 0, 0)
		End If

	End Sub
#End Region

End Class
