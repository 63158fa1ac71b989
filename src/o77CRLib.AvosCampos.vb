Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods

Partial Class o77CRLib

	
	''' <summary>
	''' True only when the pay item exists for this company with exactly this type. Any error,
	''' including a failed query, leaves the result False.
	''' </summary>
	Function CR_fExisteRubricaTipo(ByVal pEmp As String, ByVal pRubCod As Short, ByVal pTipo As String) As Boolean
		
		Dim rsT As ADODB.Recordset
		Dim sSQL As String = ""
		
		On Error Resume Next
		
		CR_fExisteRubricaTipo = False
		
		sSQL = "SELECT rubCodigoRubrica FROM RUBRICA "
		' Quotes are doubled so the value stays inside the SQL string literal. The numeric code
		' below is typed as Short, so it is concatenated unquoted.
		sSQL = sSQL & " WHERE rubCodEmpresa ='" & Replace(pEmp, "'", "''") & "'"
		sSQL = sSQL & " AND rubCodigoRubrica = " & pRubCod
		sSQL = sSQL & " AND rubTipo = '" & Replace(pTipo, "'", "''") & "'"
		
		rsT = HSIS.BDConexao.Execute(sSQL)
		CR_fExisteRubricaTipo = Not rsT.EOF
		
		rsT = Nothing
	End Function
	
	'---------------------------------------------------------------------------------------
	' Procedure : CR_fFinVerifFeriado
	' DataTime  : 19/07/06 17:34
	' Purpose   : Verifica se uma data é feriado.
	'---------------------------------------------------------------------------------------
	'
	Function CR_fFinVerifFeriado(ByVal pCodCalend As String, ByVal pData As Object) As Boolean
		Dim rsT As ADODB.Recordset = Nothing
		Dim sSQL As String = ""
		
		On Error GoTo TrataErro
		
		CR_fFinVerifFeriado = False
		
		' A value that is not a date returns False without querying the calendar.
		If IsDate6((pData)) Then
			sSQL = "SELECT * FROM FIN_CALEND_DETALHE "
			sSQL = sSQL & " WHERE CodCalend = '" & Replace(pCodCalend, "'", "''") & "'"
			sSQL = sSQL & " AND Dia = " & CR77Lib.oLib.CR_FormatData(pData, mvarTipoBanco)
			
			rsT = HSIS.BDConexao.Execute(sSQL)
			
			If Not rsT.EOF Then
				CR_fFinVerifFeriado = True
			Else
				CR_fFinVerifFeriado = False
			End If
			
		End If
Sair: 
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
		Exit Function
TrataErro: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica se data de vencimento do título é dia útil")
		Resume Sair
	End Function
	
	'---------------------------------------------------------------------------------------
	' Procedure : CR_fGeraAfastSefip
	' DataTime  : 22/07/04 10:03
	' Purpose   : Gera os Afastamentos conforme a REGULAMENTACAO da SEFIP
	'---------------------------------------------------------------------------------------
	Function CR_fGeraAfastSefip(ByVal pCodPessoa As Integer) As Boolean
		' Rebuilds one person's leave periods under person code 0. Rows must be read in start-date
		' order, because only a row that starts the day after the held period's return date can be
		' merged into it.
		Dim rsT As ADODB.Recordset
		Dim sSQL As String = ""
		Dim wk_DtIni As String = ""
		Dim wk_TpAfast As String = ""
		Dim wk_DtRet As String = ""
		Dim wk_MotAfast As String = ""
		Dim wk_MotAfastRet As String = ""
		
		'---------------------
		Dim pStack As New Stack(Of Integer)()
		
		On Error GoTo TrataErro
		
		'-----------------------------------------------
		' Deleta Todos os Afastamentos
		'-----------------------------------------------
		sSQL = "DELETE FROM HIST_AFASTAMENTO WHERE"
		' Clears earlier rebuilt periods first; this runs even when the person has no leave rows.
		sSQL = sSQL & " hafCodPessoa = 0"
		HSIS.BDConexao.Execute(sSQL,  , -1)
		
		sSQL = "SELECT * FROM HIST_AFASTAMENTO WHERE"
		sSQL = sSQL & " hafCodPessoa=" & pCodPessoa
		sSQL = sSQL & " ORDER BY hafDataInicioAfast ASC"
		rsT = HSIS.BDConexao.Execute(sSQL)
		
		' No leave rows returns True and inserts nothing.
		If rsT.EOF Then
			CR_fGeraAfastSefip = True
		Else
			pStack.Push(2)
			pStack.Push(3)
		End If
		' Steps run in reverse push order. 3 loads the current row, 2 advances and queues 1, and 1
		' compares the new row with the held period. 4 merges into the held period, keeping its
		' start date. 6 writes the held period and 5 clears it.
		Do While pStack.Count > 0
			Select Case pStack.Pop()
				Case 1
					If Not rsT.EOF Then
						' Merges type 02 after a held 07, or 03 after a held 08, when the new
						' start minus one day equals the held return date. Example: 07 from 01/03
						' to 10/03, then 02 from 11/03 to 20/03, gives one row: start 01/03, type
						' 02, return 20/03, with the second row's motive codes.
						If (rsT.Fields("hafTipoAfastamento").Value = "02" AndAlso wk_TpAfast = "07" AndAlso wk_DtRet <> "" AndAlso DateAdd6("d", - 1, rsT.Fields("hafDataInicioAfast").Value) = CDate(wk_DtRet)) OrElse (rsT.Fields("hafTipoAfastamento").Value = "03" AndAlso wk_TpAfast = "08" AndAlso wk_DtRet <> "" AndAlso DateAdd6("d", - 1, rsT.Fields("hafDataInicioAfast").Value) = CDate(wk_DtRet)) Then
							pStack.Push(2)
							pStack.Push(4)
						Else
							pStack.Push(2)
							pStack.Push(3)
							pStack.Push(5)
							pStack.Push(6)
						End If
					Else
						' At end of data, the last held period is written if one is pending.
						If wk_TpAfast <> "" Then pStack.Push(6)
						CR_fGeraAfastSefip = True
					End If
				Case 2
					rsT.MoveNext()
					pStack.Push(1)
				Case 3
					If IsDBNull(rsT.Fields("hafDataInicioAfast").Value) Then
						wk_DtIni = ""
					Else
						wk_DtIni = rsT.Fields("hafDataInicioAfast").Value
					End If
					If IsDBNull(rsT.Fields("hafTipoAfastamento").Value) Then
						wk_TpAfast = ""
					Else
						wk_TpAfast = rsT.Fields("hafTipoAfastamento").Value
					End If
					If IsDBNull(rsT.Fields("hafDataRetorno").Value) Then
						wk_DtRet = ""
					Else
						wk_DtRet = rsT.Fields("hafDataRetorno").Value
					End If
					If IsDBNull(rsT.Fields("hafCodAfastREMAG").Value) Then
						wk_MotAfast = ""
					Else
						wk_MotAfast = rsT.Fields("hafCodAfastREMAG").Value
					End If
					If IsDBNull(rsT.Fields("hafCodAfastRetREMAG").Value) Then
						wk_MotAfastRet = ""
					Else
						wk_MotAfastRet = rsT.Fields("hafCodAfastRetREMAG").Value
					End If
				Case 4
					If IsDBNull(rsT.Fields("hafTipoAfastamento").Value) Then
						wk_TpAfast = ""
					Else
						wk_TpAfast = rsT.Fields("hafTipoAfastamento").Value
					End If
					If IsDBNull(rsT.Fields("hafDataRetorno").Value) Then
						wk_DtRet = ""
					Else
						wk_DtRet = rsT.Fields("hafDataRetorno").Value
					End If
					If IsDBNull(rsT.Fields("hafCodAfastREMAG").Value) Then
						wk_MotAfast = ""
					Else
						wk_MotAfast = rsT.Fields("hafCodAfastREMAG").Value
					End If
					If IsDBNull(rsT.Fields("hafCodAfastRetREMAG").Value) Then
						wk_MotAfastRet = ""
					Else
						wk_MotAfastRet = rsT.Fields("hafCodAfastRetREMAG").Value
					End If
				Case 5
					wk_DtIni = ""
					wk_TpAfast = ""
					wk_DtRet = ""
					wk_MotAfast = ""
					wk_MotAfastRet = ""
				Case 6
					sSQL = "INSERT INTO  HIST_AFASTAMENTO"
					sSQL = sSQL & "(hafCodPessoa,hafDataInicioAfast,hafTipoAfastamento,"
					sSQL = sSQL & "hafDataRetorno,hafCodAfastREMAG,"
					sSQL = sSQL & "hafCodAfastRetREMAG) VALUES ("
					sSQL = sSQL & 0 & ","
					sSQL = sSQL & (CR77Lib.oLib.CR_FormatDataEdit(wk_DtIni, mvarTipoBanco, "") & ",")
					sSQL = sSQL & ("'" & Replace(wk_TpAfast, "'", "''") & "',")
					' An empty return date is stored as NULL, meaning the leave is still open.
					If Trim(wk_DtRet) = "" Then
						sSQL = sSQL & "NULL,"
					Else
						sSQL = sSQL & (CR77Lib.oLib.CR_FormatDataEdit(wk_DtRet, mvarTipoBanco, "") & ",")
					End If
					sSQL = sSQL & ("'" & Replace(wk_MotAfast, "'", "''") & "',")
					sSQL = sSQL & ("'" & Replace(wk_MotAfastRet, "'", "''") & "')")
					HSIS.BDConexao.Execute(sSQL,  , -1)
			End Select
		Loop
		
Sair: 
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
		sSQL = ""
		Exit Function
TrataErro: 
		' Any failure returns False. Rows inserted before the error stay in the table.
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gera Afastamentos Sefip")
		CR_fGeraAfastSefip = False
		Resume Sair
	End Function
	
	'---------------------------------------------------------------------------------------
	' Procedure : CR_fGetAdmPendentes
	' DataTime  : 21/05/06 17:52
	' Purpose   : Verifica se existe Candidato com status Admitido e pendente de preenchimento.
	'---------------------------------------------------------------------------------------
	'
	Function CR_fGetAdmPendentes(ByVal pCodEmpresa As String, ByVal pTpPend As Short) As Boolean
		Dim rsT As ADODB.Recordset
		Dim sSQL As String = ""
		
		On Error GoTo TrataErro
		
		' False when no row matches and also on any error, which is not reported.
		sSQL = "SELECT * FROM MATRICULA_EXTERNA WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
		sSQL = sSQL & " AND mteCandidato = " & pTpPend
		
		rsT = HSIS.BDConexao.Execute(sSQL)
		
		If Not rsT.EOF Then
			CR_fGetAdmPendentes = True
		Else
			CR_fGetAdmPendentes = False
		End If
		
Sair: 
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
		Exit Function
TrataErro: 
		CR_fGetAdmPendentes = False
		Resume Sair
	End Function
	
	'---------------------------------------------------------------------------------------
	' Procedure : CR_fGetAgrupEspMatr
	' DataTime  : 17/10/03 11:25
	' Purpose   : Retorna o código de espécie de agrupamento associado a matrícula.
	'D: Buscar esta espécie na tabela TIPO_PESSOA
	'---------------------------------------------------------------------------------------
	Function CR_fGetAgrupEspMatr(ByVal pCodTpPes As String) As String
		Dim rsT As ADODB.Recordset
		Dim sSQL As String = ""
		
		On Error GoTo TrataErro
		
		' Returns "" when the type has no row, the column is NULL, or an error occurs.
		CR_fGetAgrupEspMatr = ""
		
		sSQL = "SELECT * FROM TIPO_PESSOA "
		sSQL = sSQL & " WHERE tppCodTipoPessoa = '" & Replace(pCodTpPes, "'", "''") & "'"
		
		rsT = HSIS.BDConexao.Execute(sSQL)
		
		If Not rsT.EOF Then
			If Not IsDBNull(rsT.Fields("tppCodEspAgrupMatr").Value) Then
				CR_fGetAgrupEspMatr = rsT.Fields("tppCodEspAgrupMatr").Value
			End If
		End If
		
Sair: 
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
		Exit Function
TrataErro: 
		CR_fGetAgrupEspMatr = ""
		Resume Sair
	End Function
	
	'------------------------------------------------------------------------------
	' CR_fGetAvosPessoa
	' Função que retorna o numero de avos que o funcionário tem direito no ano
	'                  corrente em relação ao aniversário de admissão do mesmo.
	'   Despedidas -> Obtem os anos de aniversario de admisão e o ano corrente.
	'   Ferias     -> Obtem os meses de aniversario de admisão e o mês corrente
	' Declaração da Função
	' Function CR_fGetAvosPessoa(pCodPessoa As Integer, pData As String, pTipo As Integer) As Integer
	'   Retorno
	'   - Retorna o numero de avos ou -1 em caso de erro
	'   Parâmetros:
	'   - pCodPessoa: Codigo da Pessoa
	'   - pData: Data em que se quer verificar o numero de avos
	'   - pTipo: Forma de calculo das ferias dos avos 9 -> Marco 1 -> 15 dias ou mais contam meses que nao foi completado
	'Alteração : Inclusao das Faltas
	
	'------------------------------------------------------------------------------
	Function CR_fGetAvosPessoa(ByVal pCodPessoa As Integer, ByVal pData As String, ByVal pTipo As Short) As Short
		' Months of entitlement, 0 to 12, counted toward the year ending on pData. Returns 0 for
		' an invalid date, for no contract row, or for a start date on or after pData. Returns -1
		' on error.
		Dim rsT As ADODB.Recordset = Nothing
		
		On Error GoTo TrataErro
		
		Dim sSQL As String = ""
		Dim wk_mes, wk_dtAdmissao As String
		Dim wk_avos As Single
		Dim wk_cont As Short
		
		CR_fGetAvosPessoa = 0
		
		If Not IsDate6((pData)) Then
			Call CR77Lib.oErr.CR_ExibeErros(22, "", 16, "Função CR_fGetAvosPessoa", 1)
			GoTo Sair
		End If
		
		sSQL = "SELECT pfuDtInicioContrato FROM PESSOA_FUNC WHERE"
		sSQL = sSQL & " pfuCodPessoa=" & pCodPessoa
		rsT = HSIS.BDConexao.Execute(sSQL)
		If Not rsT.EOF Then
			wk_dtAdmissao = Format6((rsT.Fields("pfuDtInicioContrato").Value), "dd/mm/yyyy")
			wk_avos = DateDiff6("d", CDate(wk_dtAdmissao), CDate(pData))
			If wk_avos <= 0 Then
				CR_fGetAvosPessoa = 0
				GoTo Sair
			End If
			'-----------------------------------------------
			' Verifica se já completou 1 ano de serviço
			'-----------------------------------------------
			wk_mes = DateAdd6("yyyy", - 1, CDate(pData))
			wk_avos = DateDiff6("d", CDate(wk_dtAdmissao), CDate(wk_mes))
			' Admission on or before the same day one year earlier gives the full 12.
			If wk_avos >= 0 Then
				CR_fGetAvosPessoa = 12
				GoTo Sair
			End If
			' From here admission lies within the last year, so the monthly walk reaches pData in
			' at most 12 steps.
			wk_cont = 0
			Do 
				wk_mes = DateAdd6("m", 1, CDate(wk_mes))
				' Verifica se o mes de admissão é maior que a data base de calculo
				If Format6((wk_mes), "yyyy/mm/dd") > Format6((wk_dtAdmissao), "yyyy/mm/dd") Then
					wk_avos = DateDiff6("d", CDate(wk_dtAdmissao), CDate(wk_mes))
					' Example: pData 15/06/2024, admission 10/01/2024. Month ends fall on the
					' 15th. At 15/01 only 5 days have passed, so that month counts only when pTipo
					' is 9. Feb to Jun count in both modes. The result is 5, or 6 with pTipo 9.
					If pTipo = 9 Then
						' Definido Como Padrão para grupos direfentes de 
						' 15 dias vencidos - Faltas
						If wk_avos >= 1 Then wk_cont = wk_cont + 1
					Else
						' 15 dias vencidos conta meses ainda nao vencido
						If wk_avos >= 15 Then wk_cont = wk_cont + 1
					End If
					If CDate(wk_mes) >= CDate(pData) Then Exit Do
				End If
			Loop 
			
			' retorna avos
			CR_fGetAvosPessoa = wk_cont
		End If
Sair: 
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
		Exit Function
TrataErro: 
		Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Função CR_fGetAvosPessoa", 0)
		CR_fGetAvosPessoa = -1
		Resume Sair
	End Function
	
	'------------------------------------------------------------------------------
	' CR_f77GetAvosEntreDatas
	' Função que retorna o numero de avos que pode haver entre duas datas
	' Declaração da Função
	' Function CR_f77GetAvosEntreDatas(pDataIni As String, pDataFim As String) As Integer
	'   Retorno
	'   - Retorna o numero de avos ou -1 em caso de erro
	'   Parâmetros:
	'   - pDataIni: Data Inicial
	'   - pDataFim: Data Final
	'   OBSERVAÇÃO: NÃO desconta faltas.
	'------------------------------------------------------------------------------
	Function CR_f77GetAvosEntreDatas(ByVal pDataIni As String, ByVal pDataFim As String) As Short
		' Each full month from pDataIni counts. A final partial month counts when it spans 15 or
		' more days, start and end inclusive. Example: 01/01/2024 to 20/03/2024 gives two full
		' months plus 20 days, so 3. A start on or after the end gives 0. pDataIni is ByVal, so
		' stepping it does not affect the caller.
		On Error GoTo TrataErro
		
		Dim wk_mes As String
		Dim wk_cont As Short
		
		CR_f77GetAvosEntreDatas = 0
		
		wk_mes = DateAdd6("m", 1, CDate(pDataIni))
		wk_cont = 0
		Do 
			If Format6((wk_mes), "yyyy/mm/dd") <= Format6((pDataFim), "yyyy/mm/dd") Then
				wk_cont = wk_cont + 1
			Else
				If Format6((pDataIni), "yyyy/mm/dd") > Format6((pDataFim), "yyyy/mm/dd") Then Exit Do
				' The +1 makes the day count inclusive of both ends.
				If DateDiff6("d", CDate(pDataIni), CDate(pDataFim)) + 1 >= 15 Then wk_cont = wk_cont + 1
			End If
			wk_mes = DateAdd6("m", 1, CDate(wk_mes))
			pDataIni = DateAdd6("m", 1, CDate(pDataIni))
		Loop While CDate(pDataIni) < CDate(pDataFim)
		' retorna avos
		CR_f77GetAvosEntreDatas = wk_cont
Sair: 
		Exit Function
TrataErro: 
		Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Função CR_f77GetAvosEntreDatas", 0)
		CR_f77GetAvosEntreDatas = -1
		Resume Sair
	End Function
	
	'---------------------------------------------------------------------------------------
	' Procedure : CR_fGetCadNorRed
	' DataTime  : 13/02/03 09:10
	' Purpose   : Retorna de um Tipo de Pessoa, o Tipo de Cadastro.
	'---------------------------------------------------------------------------------------
	' 1 - Normal
	' 5 - Reduzido
	' -1 - Erro
	Function CR_fGetCadNorRed(ByVal pCodTpPes As String) As Short
		Dim rsT As ADODB.Recordset
		Dim sSQL As String = ""
		
		On Error GoTo TrataErro
		
		' 1 normal, 5 reduced, -1 when the type is not found or an error occurs.
		CR_fGetCadNorRed = -1
		
		sSQL = "SELECT * FROM TIPO_PESSOA "
		sSQL = sSQL & " WHERE tppCodTipoPessoa = '" & Replace(pCodTpPes, "'", "''") & "'"
		
		rsT = HSIS.BDConexao.Execute(sSQL)
		
		If Not rsT.EOF Then CR_fGetCadNorRed = rsT.Fields("tppPesFisCadastro").Value
		
Sair: 
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
		sSQL = ""
		Exit Function
		
TrataErro: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Tipo de Cadastro")
		CR_fGetCadNorRed = -1
		Resume Sair
		
	End Function
	
	'---------------------------------------------------------------------------------------
	' Procedure : CR_fGetCamFumTpDef
	' DataTime  : 17/07/01 09:41
	' Purpose   : Retorna o número da camisa, se é fumante e o tipo de deficiência da pessoa.
	'---------------------------------------------------------------------------------------
	Function CR_fGetCamFumTpDef(ByVal pCodPessoa As Integer, ByRef NroCamisa As Short, ByRef Fumante As Short, ByRef TipoDeficiencia As String) As Boolean
		Dim rsT As ADODB.Recordset
		Dim sSQL As String = ""
		
		On Error GoTo TrataErro
		
		' Outputs are reset first, so a missing row, a NULL column or an error leaves 0 or "".
		NroCamisa = 0
		Fumante = 0
		TipoDeficiencia = ""
		sSQL = "SELECT * FROM PESSOA_FISICA WHERE pfiCodPessoa = " & pCodPessoa
		rsT = HSIS.BDConexao.Execute(sSQL)
		
		If Not rsT.EOF Then
			' Pegar do mesmo select para optimizar o recordset
			If Not IsDBNull(rsT.Fields("pfiNroCamisa").Value) Then NroCamisa = rsT.Fields("pfiNroCamisa").Value
			If Not IsDBNull(rsT.Fields("pfiFumante").Value) Then Fumante = rsT.Fields("pfiFumante").Value
			If Not IsDBNull(rsT.Fields("pfiTipoDeficiencia").Value) Then TipoDeficiencia = rsT.Fields("pfiTipoDeficiencia").Value
			CR_fGetCamFumTpDef = True
		Else
			CR_fGetCamFumTpDef = False
		End If
		
Sair: 
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
		Exit Function
		
TrataErro: 
		CR_fGetCamFumTpDef = False
		Resume Sair
		
	End Function
	
	'---------------------------------------------------------------------------------------
	' Procedure : CR_fGetCampoUsuario
	' DataTime  : 10/07/01 08:48
	' Purpose   : retorna o conteudo do campo de usuário.
	'---------------------------------------------------------------------------------------
	Function CR_fGetCampoUsuario(ByVal pCodPes As Integer, ByVal pNroSeql As Short, ByRef pConteudo As String) As Short
		Dim rsT As ADODB.Recordset
		Dim wk_SQL As String = ""
		Dim wk_Tipo, wk_Casas As Short
		
		On Error GoTo TrataErro
		
		' Returns 0 with pConteudo filled, or "" when no row exists. Returns -1 on error with
		' pConteudo "". If the field type lookup fails, the function exits with pConteudo "".
		pConteudo = ""
		
		If CR77Lib.oModObj.CR_fGetTipoCmpUsr(pNroSeql, wk_Tipo, wk_Casas) = -1 Then Exit Function
		
		
		Select Case wk_Tipo
			Case 0 ' Data
				wk_SQL = "Select cusData"
			Case 1 ' Número
				' Up to 9 digits are held in the integer column; wider numbers use the double
				' column.
				If wk_Casas <= 9 Then
					wk_SQL = "Select cusValorInt"
				Else
					wk_SQL = "Select cusValorDbl"
				End If
			Case 2 ' Alfanumérico
				wk_SQL = "Select cusString"
		End Select
		
		wk_SQL = wk_SQL & " From CAMPO_USUARIO"
		wk_SQL = wk_SQL & " WHERE cusCodPessoa = " & pCodPes
		wk_SQL = wk_SQL & " AND cusUsuNroSeql = " & pNroSeql
		
		rsT = HSIS.BDConexao.Execute(wk_SQL)
		
		
		If rsT.EOF Then
			pConteudo = ""
		Else
			Select Case wk_Tipo
				Case 0 ' Data
					' UPGRADE_WARNING: Couldn't resolve default property of object rsT.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					pConteudo = rsT.Fields.Item("cusData").Value
				Case 1 ' Número
					If wk_Casas <= 9 Then
						' UPGRADE_WARNING: Couldn't resolve default property of object rsT.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						pConteudo = CStr(CInt(CR77Lib.oLib.CR_fFormataValor(rsT.Fields.Item("cusValorInt").Value)))
					Else
						' UPGRADE_WARNING: Couldn't resolve default property of object rsT.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						' UPGRADE_WARNING: Couldn't resolve default property of object CR_fFormataValor(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						pConteudo = CStr(CDbl(CR77Lib.oLib.CR_fFormataValor(rsT.Fields.Item("cusValorDbl").Value)))
					End If
				Case 2 ' Alfanumérico
					' UPGRADE_WARNING: Couldn't resolve default property of object rsT.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					pConteudo = Trim(rsT.Fields.Item("cusString").Value)
			End Select
		End If
		
		CR_fGetCampoUsuario = 0
		
Sair: 
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
		Exit Function
TrataErro: 
		CR_fGetCampoUsuario = -1
		pConteudo = ""
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Conteúdo Campo de Usuário Lin.: " & Erl())
		Resume Sair
	End Function
	
	'---------------------------------------------------------------------------------------
	' Procedure : CR_fGetCargoSind
	' DataTime  : 19/06/01 13:15
	' Purpose   : Retorna a denominação do Cargo Sindical
	'---------------------------------------------------------------------------------------
	Function CR_fGetCargoSind(ByVal pCodCargoSind As String) As String
		Dim rsT As ADODB.Recordset
		Dim sSQL As String = ""
		
		' Any error leaves the result "".
		On Error Resume Next
		
		sSQL = "SELECT * FROM CARGOSIN WHERE "
		CR_fGetCargoSind = ""
		
		sSQL = sSQL & " cadCodDetAssunto = '" & Replace(pCodCargoSind, "'", "''") & "'"
		
		rsT = HSIS.BDConexao.Execute(sSQL)
		
		If Not rsT.EOF Then CR_fGetCargoSind = rsT.Fields("cadDenominacao").Value
		
		If Not rsT Is Nothing Then rsT.Close()
		rsT = Nothing
	End Function
End Class
