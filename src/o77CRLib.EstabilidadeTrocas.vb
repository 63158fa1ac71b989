' Methods of the o77CRLib class that check dismissal, vacation and leave conditions for a person
' and update personnel, training-plan and user tables. Each method builds its SQL by concatenating
' strings, runs it on HSIS.BDConexao, and usually looks only at whether rows came back or at the
' first row. On any runtime error, control jumps to TrataErro, which usually reports through
' oErr.CR_TrataErros, sets a failure value (False, -1 or an empty string) and resumes at
' ExitFunction, where the recordset is closed. CR_f77SePessTemEstabilidadeCCT builds its date
' windows from CR_fGetParamSindicato parameters 20 and 10 and from CR_f77DtUldDiaGozoFerias.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Friend Class o77CRLib
	
	'-----------------------------------------------------------------------------------
	'Verifica ESTABILIDADE CCT e de Férias
	'-----------------------------------------------------------------------------------
	Public Function CR_f77SePessTemEstabilidadeCCT(ByVal pCodPessoa As Integer, _
												   ByVal pDtDemissao As String, _
												  ByVal pTpAvPrevio As Short) As Boolean
		
		Dim oRs As RecordSet
		Dim wSQL As String
		Dim wDataInicEstab, wDataFimEstab As String
		Dim wDataInicFerias, wDataFimFerias As String
		
		wSQL = ""
		wDataInicEstab = ""
		wDataFimEstab = ""
		wDataInicFerias = ""
		wDataFimFerias = ""
		On Error GoTo TrataErro
		
		' When SINDICATO_PARAM_GERAIS has no spgParametro column, every check is skipped and the
		' function still returns True.
		If oModObj.CR_f77ExisteColunaTabela("SINDICATO_PARAM_GERAIS", "spgParametro") Then
			'buscando a Datalimite
			wSQL = ""
			wSQL = wSQL & " SELECT mteNomeExtenso, pffCodSindicato, sinDataDissidio FROM MATRICULA_EXTERNA, PESSOA_FIS_FUNC, SINDICATO"
			wSQL = wSQL & " WHERE mteCodPessoa = " & CStr(pCodPessoa)
			wSQL = wSQL & " AND pffCodPessoa = mteCodPessoa"
			wSQL = wSQL & " AND pffCodSindicato = sinCodSindicato"
			oRs = HSIS.BDConexao.Execute(wSQL, , 0)
			If Not oRs.EOF Then
				' The window start takes the dissídio date's first six characters (day and month,
				' e.g. "01/05/"), appends the dismissal year and subtracts union parameter 20 in
				' days. With a dissídio of 01/05/2020, a dismissal on 10/04/2023 and a parameter
				' of 30, the base is 01/05/2023 and the start is 01/04/2023. An empty parameter
				' gives Val = 0, so the start equals the base date.
				wDataInicEstab = Format6(DateAdd6("d", (-Val(CR_fGetParamSindicato(ByVal6(oRs.Fields("pffCodSindicato").Value), 20))), (Left(oRs.Fields("sinDataDissidio").Value, 6) & Year(CDate6(pDtDemissao)))), "dd/mm/yyyy", 0, 0)
				If IsDate6(wDataInicEstab) Then
					' The window ends the day before the dissídio in the dismissal year,
					' 30/04/2023 in the example.
					wDataFimEstab = DateAdd6("d", -1, Format6((Left(oRs.Fields("sinDataDissidio").Value, 6) & Year(CDate6(pDtDemissao))), "dd/mm/yyyy", 0, 0))
				End If
				' If the start was not a date, wDataFimEstab is still empty, CDate raises and the
				' function returns False through TrataErro.
				If (DateDiff("d", CDate(wDataFimEstab), CDate(pDtDemissao)) > 0) Then
					' A dismissal after the window's end moves both ends one year ahead: a
					' dismissal on 15/06/2023 gives 01/04/2024 to 30/04/2024.
					wDataInicEstab = Format6(DateAdd("yyyy", 1, CDate(wDataInicEstab)), "dd/mm/yyyy", 0, 0)
					wDataFimEstab = Format6(DateAdd("yyyy", 1, CDate(wDataFimEstab)), "dd/mm/yyyy", 0, 0)
				End If
				If IsDate6(wDataInicEstab) And IsDate6(wDataFimEstab) Then
					' The two DateDiff tests mean start <= dismissal <= end, both ends inclusive.
					' So 10/04/2023 falls inside 01/04/2023–30/04/2023 and shows the warning.
					If (DateDiff("d", CDate(pDtDemissao).ToShortDateString(), CDate(wDataInicEstab).ToShortDateString()) <= 0) And (DateDiff("d", CDate(pDtDemissao).ToShortDateString(), CDate(wDataFimEstab).ToShortDateString()) >= 0) Then
						' The message text is the same either way. Only the caption changes: 1
						' gives "Indenizado" and any other value gives "Trabalhado".
						If pTpAvPrevio = 1 Then
							MsgBox6("ATENÇÃO - O Colaborador(a) " & UCase(oRs.Fields("mteNomeExtenso").Value) & " possui estabilidade de acordo coletivo no período de " & wDataInicEstab & " a " & wDataFimEstab & "!", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Aviso Prévio Indenizado")
						Else
							MsgBox6("ATENÇÃO - O Colaborador(a) " & UCase(oRs.Fields("mteNomeExtenso").Value) & " possui estabilidade de acordo coletivo no período de " & wDataInicEstab & " a " & wDataFimEstab & "!", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Aviso Prévio Trabalhado")
						End If
					End If
				End If
				
				' Buscando a Data das Ferias - Licenca
				wDataInicFerias = Format6(CR_f77DtUldDiaGozoFerias(pCodPessoa), "dd/mm/yyyy", 0, 0)
				
				If IsDate6(wDataInicFerias) Then
					' The vacation window ends union parameter 10 days after the date returned by
					' CR_f77DtUldDiaGozoFerias. This is computed before the start is shifted.
					wDataFimFerias = Format6(DateAdd6("d", Val(CR_fGetParamSindicato(ByVal6(oRs.Fields("pffCodSindicato").Value), 10)), wDataInicFerias), "dd/mm/yyyy", 0, 0)
				End If
				
				If IsDate6(wDataInicFerias) Then
					' The start then moves to the next day. A returned date of 20/07/2023 with a
					' parameter of 30 gives 21/07/2023 to 19/08/2023.
					wDataInicFerias = DateAdd6("d", 1, wDataInicFerias)
				End If
				If IsDate6(wDataInicFerias) And IsDate6(wDataFimFerias) Then
					If (DateDiff("d", CDate(pDtDemissao).ToShortDateString(), CDate(wDataInicFerias).ToShortDateString()) <= 0) And (DateDiff("d", CDate(pDtDemissao).ToShortDateString(), CDate(wDataFimFerias).ToShortDateString()) >= 0) Then
						MsgBox6("ATENÇÃO - O Colaborador(a) " & UCase(oRs.Fields("mteNomeExtenso").Value) & " possui estabilidade de férias no período de " & wDataInicFerias & " a " & wDataFimFerias & "!", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Férias")
					End If
				End If
			End If
		End If
		' True means only that the checks ran without error. The warnings are shown to the user
		' and are not reflected in the result.
		CR_f77SePessTemEstabilidadeCCT = True
		
ExitFunction: 
		'UPGRADE_NOTE: Object oRs may not be destroyed until it is garbage collected.
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		wSQL = ""
		Exit Function
TrataErro: 
		Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica EstabilidadeCCT")
		CR_f77SePessTemEstabilidadeCCT = False
		Resume ExitFunction
	End Function
	
	'-----------------------------------------------------------------------------------
	'Verifica Férias
	'-----------------------------------------------------------------------------------
	Public Function CR_fSePessTemFerias(ByVal pCodPessoa As Integer, ByVal pData As String) As Short
		
		Dim oRs As RecordSet
		Dim wSQL As String
		Dim wRet As Short
		
		wSQL = ""
		On Error GoTo TrataErro
		' Default - NAO
		wRet = 0
		' Rows come back newest vacation start first. The loop stops at the first match, but any
		' row may match.
		wSQL = "SELECT * FROM HIST_FERIAS_GOZO "
		wSQL = wSQL & " WHERE hfgCodPessoa = " & CStr(pCodPessoa)
		wSQL = wSQL & " ORDER BY hfgInicUsofruicao DESC "
		oRs = HSIS.BDConexao.Execute(wSQL, , 0)
		If Not oRs.EOF Then
			Do While Not oRs.EOF
				' DateDiff(return date, pData) < 0 when pData is before the return date. For
				' example, a return on 10/03 and a pData of 05/03 gives -5, which sets 1.
				If DateDiff6("d", oRs.Fields("hfgDataRetorno").Value, CDate(pData), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
					wRet = 1
					Exit Do
				End If
				oRs.MoveNext()
			Loop 
		End If
		CR_fSePessTemFerias = wRet
		
ExitFunction: 
		'UPGRADE_NOTE: Object oRs may not be destroyed until it is garbage collected.
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		wSQL = ""
		Exit Function
TrataErro: 
		Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Férias")
		' Returning -1 on error lets callers tell a failed query apart from the 0 default.
		CR_fSePessTemFerias = -1
		Resume ExitFunction
	End Function
	
	'-----------------------------------------------------------------------------------
	'Verifica se Inicio Ferias não retornou....
	'-----------------------------------------------------------------------------------
	Public Function CR_f77PessFeriasNaoRetornou(ByVal pCodPessoa As Integer, ByVal pData As String) As Boolean
		
		Dim oRs As RecordSet
		Dim wSQL As String
		
		wSQL = ""
		On Error GoTo TrataErro
		' Default - NAO
		CR_f77PessFeriasNaoRetornou = False
		wSQL = "SELECT * FROM HIST_FERIAS_GOZO "
		wSQL = wSQL & " WHERE hfgCodPessoa = " & CStr(pCodPessoa)
		' Together with the next condition, this selects a vacation whose enjoyment ended before
		' pData but whose return date is after it. Both comparisons are strict, so a pData equal
		' to either date does not count.
		wSQL = wSQL & " AND hfgFimUsofruicao < " & oLib.CR_FormatData(pData, HSIS.BDClasse)
		wSQL = wSQL & " AND hfgDataRetorno > " & oLib.CR_FormatData(pData, HSIS.BDClasse)
		oRs = HSIS.BDConexao.Execute(wSQL, , 0)
		If Not oRs.EOF Then
			CR_f77PessFeriasNaoRetornou = True
		End If
		
ExitFunction: 
		'UPGRADE_NOTE: Object oRs may not be destroyed until it is garbage collected.
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		wSQL = ""
		Exit Function
TrataErro: 
		Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Retorno Férias")
		CR_f77PessFeriasNaoRetornou = False
		Resume ExitFunction
	End Function
	
	'-----------------------------------------------------------------------------------
	'Trata o Retorno da Descrição e Cadastramento Novo Parametro Sindicato
	'Apesar de ser parametro sindicato, foi colocada neste modulo devido ser ferramenta
	' para de cálculos
	'-----------------------------------------------------------------------------------
	Public Function CR_fGetParamSindicato(ByVal pCodSindicato As String, ByVal pCopParametro As Integer) As String
		
		Dim oRs As RecordSet
		Dim wSQL As String
		
		wSQL = ""
		On Error GoTo TrataErro
		CR_fGetParamSindicato = ""
		wSQL = ""
		wSQL = wSQL & " SELECT spgParametro FROM SINDICATO_PARAM_GERAIS"
		' Single quotes in the code are doubled so that the value stays inside the SQL string
		' literal.
		wSQL = wSQL & " WHERE spgCodSindicato = '" & Replace(pCodSindicato, "'", "''") & "'"
		wSQL = wSQL & " AND spgCodParam = " & CStr(pCopParametro)
		oRs = HSIS.BDConexao.Execute(wSQL, , 0)
		If Not oRs.EOF Then
			' Concatenating with "" turns a Null parameter into an empty string, which callers
			' pass to Val and read as 0.
			CR_fGetParamSindicato = "" & oRs.Fields("spgParametro").Value
		Else
			CR_fGetParamSindicato = ""
		End If
		
ExitFunction: 
		'UPGRADE_NOTE: Object oRs may not be destroyed until it is garbage collected.
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		wSQL = ""
		Exit Function
TrataErro: 
		' Unlike the other methods, errors here are not reported. The caller just receives an
		' empty string.
		CR_fGetParamSindicato = ""
		Resume ExitFunction
	End Function
	
	'-----------------------------------------------------------------------------------
	'Verifica se Pessoa possui Termino Estabilidade Regra Informada
	'-----------------------------------------------------------------------------------
	Public Function CR_fSePessTemTermEstabInf(ByVal pCodPessoa As Integer, ByVal pTipoAfastamento As String, ByVal pData As String) As Boolean
		
		Dim oRs As RecordSet
		Dim wSQL As String
		
		wSQL = ""
		On Error GoTo TrataErro
		CR_fSePessTemTermEstabInf = False
		wSQL = "SELECT * FROM HIST_AFASTAMENTO WHERE"
		wSQL = wSQL & " hafCodPessoa=" & CStr(pCodPessoa)
		' The two date conditions require the leave of the given type to span pData inclusively.
		' The ORDER BY does not affect the result, because only EOF is checked.
		wSQL = wSQL & " AND hafDataRetorno >= " & oLib.CR_FormatData(pData, HSIS.BDClasse)
		wSQL = wSQL & " AND hafDataInicioAfast <= " & oLib.CR_FormatData(pData, HSIS.BDClasse)
		wSQL = wSQL & " AND hafTipoAfastamento = '" & Replace(pTipoAfastamento, "'", "''") & "'"
		wSQL = wSQL & " ORDER BY hafDataRetorno DESC"
		oRs = HSIS.BDConexao.Execute(wSQL, , 0)
		If Not oRs.EOF Then
			CR_fSePessTemTermEstabInf = True
		End If
		
ExitFunction: 
		'UPGRADE_NOTE: Object oRs may not be destroyed until it is garbage collected.
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		wSQL = ""
		Exit Function
TrataErro: 
		Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Afastamento/Term.Estabilidade")
		CR_fSePessTemTermEstabInf = False
		Resume ExitFunction
	End Function
	
	'---------------------------------------------------------------------
	' Set Nome Extenso
	'---------------------------------------------------------------------
	Public Function CR_fSetNomeExtenso(ByVal pCodPess As Integer, ByVal pNome As String) As Boolean
		
		Dim wSQL As String
		wSQL = ""
		
		On Error GoTo TrataErro
		' A blank or whitespace-only name returns False without touching the database.
		If Trim(pNome) = "" Then
			CR_fSetNomeExtenso = False
			Exit Function
		End If
		wSQL = "UPDATE MATRICULA_EXTERNA "
		' The name passes through oLib.CR_fCheckTexto before it is placed in the quoted SQL
		' literal.
		wSQL = wSQL & " SET mteNomeExtenso='" & oLib.CR_fCheckTexto(pNome) & "'"
		wSQL = wSQL & " WHERE mteCodPessoa=" & CStr(pCodPess)
		HSIS.BDConexao.Execute(wSQL, , -1)
		CR_fSetNomeExtenso = True
		' Success exits here, so the labels below are reached only through the error handler.
		Exit Function
ExitFunction: 
		Exit Function
TrataErro: 
		Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Alteração do Nome")
		CR_fSetNomeExtenso = False
		Resume ExitFunction
	End Function
	
	'---------------------------------------------------------------------
	' Set Reserva
	'---------------------------------------------------------------------
	Public Function CR_fSetRegOcup(ByVal pCodPess As Integer, ByVal pTpInf As Short) As Boolean
		
		Dim wSQL As String
		wSQL = ""
		
		On Error GoTo TrataErro
		wSQL = "UPDATE MATRICULA_EXTERNA "
		' Only 1 marks the record with 'X'. Any other value clears mteReserva to Null.
		If pTpInf = 1 Then
			wSQL = wSQL & " SET mteReserva='X'"
		Else
			wSQL = wSQL & " SET mteReserva=Null"
		End If
		wSQL = wSQL & " WHERE mteCodPessoa=" & CStr(pCodPess)
		HSIS.BDConexao.Execute(wSQL, , -1)
		CR_fSetRegOcup = True
		Exit Function
ExitFunction: 
		Exit Function
TrataErro: 
		Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Registro Ocupado")
		CR_fSetRegOcup = False
		Resume ExitFunction
	End Function
	
	'-----------------------------------------------------------------------------------
	'Verifica Sistema Inicializado
	'-----------------------------------------------------------------------------------
	Public Function CR_fSistemaInicializado() As Boolean
		On Error GoTo TrataErro
		Dim oRs As RecordSet
		Dim wSQL As String
		
		' Any row in PARAMETRO_INSTALACAO counts as initialized. Errors also yield False, without
		' being reported.
		wSQL = "SELECT * FROM PARAMETRO_INSTALACAO"
		oRs = HSIS.BDConexao.Execute(wSQL, , 0)
		If oRs.EOF Then
			CR_fSistemaInicializado = False
		Else
			CR_fSistemaInicializado = True
		End If
ExitFunction: 
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		Exit Function
TrataErro: 
		CR_fSistemaInicializado = False
		Resume ExitFunction
	End Function
	
	
	'-----------------------------------------------------------------------------------
	' Troca Lotação de Capacitação
	'-----------------------------------------------------------------------------------
	Public Function CR_fTrocaLotacao(ByVal pCodPessoa As Integer, ByVal pCodLotacao As String) As Boolean
		Dim oRs As RecordSet
		Dim wSQL As String
		wSQL = ""
		
		On Error GoTo TrataErro
		CR_fTrocaLotacao = False
		' Selects the person's detail rows whose plan header, joined on company, plan, version and
		' revision, has capStatus = 0.
		wSQL = "SELECT * FROM TRN_PLANOCAP_DETALHE, TRN_PLANOCAP_HEADER"
		wSQL = wSQL & " WHERE "
		wSQL = wSQL & " pcdCodEmpresa = capCodEmpresa"
		wSQL = wSQL & " AND pcdCodPlanoCapacitacao = capCodPlanoCapacitacao"
		wSQL = wSQL & " AND pcdVersao = capVersao"
		wSQL = wSQL & " AND pcdRevisao = capRevisao"
		wSQL = wSQL & " AND pcdCodPessoa = " & CStr(pCodPessoa)
		wSQL = wSQL & " AND capStatus = 0"
		oRs = HSIS.BDConexao.Execute(wSQL, , 0)
		' A person with no such rows still gets True.
		If oRs.EOF Then
			GoTo Concluido
		End If
		Do While Not oRs.EOF
			wSQL = "UPDATE TRN_PLANOCAP_DETALHE"
			wSQL = wSQL & " SET pcdCodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"
			wSQL = wSQL & " WHERE "
			' Each row is updated individually by its full key, including pcdCodHabilConhecimento.
			' Text keys are quoted; version, revision and person are written unquoted.
			wSQL = wSQL & " pcdCodEmpresa = '" & "" & oRs.Fields("pcdCodempresa").Value & "'"
			wSQL = wSQL & " AND pcdCodPlanoCapacitacao = '" & "" & oRs.Fields("pcdcodplanocapacitacao").Value & "'"
			wSQL = wSQL & " AND pcdVersao = " & "" & oRs.Fields("pcdversao").Value & ""
			wSQL = wSQL & " AND pcdRevisao = " & "" & oRs.Fields("pcdrevisao").Value & ""
			wSQL = wSQL & " AND pcdCodPessoa = " & "" & oRs.Fields("pcdCodPessoa").Value & ""
			wSQL = wSQL & " AND pcdCodHabilConhecimento = '" & "" & oRs.Fields("pcdCodHabilConhecimento").Value & "'"
			HSIS.BDConexao.Execute(wSQL, , -1)
			oRs.MoveNext()
		Loop 
Concluido: 
		CR_fTrocaLotacao = True
		
ExitFunction: 
		'UPGRADE_NOTE: Object oRs may not be destroyed until it is garbage collected.
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		Exit Function
TrataErro: 
		' When the error handler returns 4, Resume re-runs the statement that failed. Any other
		' answer returns False.
		If oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Troca Lotação") = 4 Then
			Resume 
		End If
		CR_fTrocaLotacao = False
		Resume ExitFunction
	End Function
	
	'-----------------------------------------------------------------------------------
	' Troca Situação Usuário
	'-----------------------------------------------------------------------------------
	Public Function CR_fTrocaSitUsuario(ByVal pCodPessoa As Long) As Boolean
		Dim oRs As RecordSet
		Dim wSQL As String
		Dim wCodUsuario As String
		wSQL = ""
		wCodUsuario = ""
		
		On Error GoTo TrataErro
		
		wCodUsuario = ""
		wSQL = "SELECT peslogin, pesUserID FROM PESSOA_PESS "
		wSQL = wSQL & " WHERE pesCodPessoa = " & CStr(pCodPessoa)
		oRs = HSIS.BDConexao.Execute(wSQL, , 0)
		If Not oRs.EOF Then
			If Not IsDBNull(oRs.Fields("peslogin").Value) Then
				' Only a login equal to "OPERADOR", in any letter case, yields a user id. Other
				' logins or a Null login leave it empty, so no update happens.
				If UCase(oRs.Fields("peslogin").Value) = "OPERADOR" Then
					wCodUsuario = "" & oRs.Fields("pesUserId").Value
				End If
			End If
			If Trim(wCodUsuario) <> "" Then
				' gravando a inFormacao de usuário inativo
				wSQL = "UPDATE SIS_USUARIO "
				' Situacao = 1 is written as the inactive-user marker named in the comment above.
				' A missing person still returns True.
				wSQL = wSQL & " SET Situacao = 1"
				wSQL = wSQL & " WHERE Codigo='" & wCodUsuario & "'"
				HSIS.BDConexao.Execute(wSQL, , -1)
			End If
		End If
		CR_fTrocaSitUsuario = True
ExitFunction: 
		'UPGRADE_NOTE: Object oRs may not be destroyed until it is garbage collected.
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		Exit Function
TrataErro: 
		Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Troca Situação Usuário")
		CR_fTrocaSitUsuario = False
		Resume ExitFunction
	End Function
	
	'-----------------------------------------------------------------------------------
	' Verifica se Pessoa possui Indicadores de Secretária no Cadastro de Pessoal
	'-----------------------------------------------------------------------------------
	Public Function CR_f77SecretariaVerif(ByVal pCodPessoa As Long) As Boolean
		Dim oRs As RecordSet
		Dim wSQL As String
		
		wSQL = ""
		On Error GoTo TrataErro
		wSQL = "SELECT pfuCodPessoa FROM PESSOA_FUNC "
		' True if the person is set as either secretary on any PESSOA_FUNC row.
		wSQL = wSQL & "WHERE (pfuCodSecretaria1 = " & CStr(pCodPessoa) & " Or pfuCodSecretaria2 = " & CStr(pCodPessoa) & ")"
		oRs = HSIS.BDConexao.Execute(wSQL, , 0)
		If oRs.EOF Then
			CR_f77SecretariaVerif = False
		Else
			CR_f77SecretariaVerif = True
		End If
ExitFunction: 
		'UPGRADE_NOTE: Object oRs may not be destroyed until it is garbage collected.
		If Not oRs Is Nothing Then oRs.Close()
		oRs = Nothing
		Exit Function
TrataErro: 
		Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Secretária")
		CR_f77SecretariaVerif = False
		Resume ExitFunction
	End Function
End Class
