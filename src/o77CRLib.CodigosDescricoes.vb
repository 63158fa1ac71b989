' Looks up personnel codes and descriptive text from the HR database through the connection
' CR77LibLogin.HSIS.BDConexao. Every function builds a SQL string, runs it, reads the first row
' (or counts rows), and closes the recordset at its Fim label. Text arguments are embedded with
' single quotes doubled, numbers through CStr, and dates through CR77Lib.oLib.CR_FormatData using
' mvarTipoBanco. Failures come back as sentinel values rather than exceptions: some functions
' first report through CR77Lib.oErr, while others silently return a fallback. The functions do not
' call each other, and the only state they share is that connection and mvarTipoBanco.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary.Strings
Imports VBLibrary.VB6Support
Imports VBLibrary.FileSystem
Imports VBLibrary.DateTime6
Imports VBLibrary.VB6Methods


Partial Friend Class o77CRLib

	''' <summary>
	''' Finds the person behind an external registration number of a company, ignoring candidate
	''' rows (mteCandidato = 0). It returns -1 on any error, -2 when no row matches, and -3 when
	''' more than one row matches. For example, two matching rows leave vQtd at 2, so the value read
	''' from the last row is replaced by -3.
	''' </summary>
	Public Function CR_f76GetCodPessoa(ByVal pCodEmpresa As String, ByVal pNroMatricula As Integer) As Integer

		Dim vSQL As String
		vSQL = ""
		On Error GoTo Erro
		Dim TRs As ADODB.Recordset
		Dim vQtd As Short
		vQtd = 0
		' Doubling each apostrophe keeps a value such as O'Neil inside the SQL literal instead of
		' ending it.
		vSQL = "SELECT * FROM MATRICULA_EXTERNA WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
		vSQL = vSQL & " AND mteCandidato = 0"
		vSQL = vSQL & " AND mteNroMatrExterno = " & CStr(pNroMatricula)
		TRs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

		If TRs.EOF Then
			CR_f76GetCodPessoa = -2
			GoTo Fim
		End If
		Do While Not TRs.EOF
			CR_f76GetCodPessoa = CInt(TRs.Fields("mteCodPessoa").Value)
			vQtd = vQtd + 1
			TRs.MoveNext()
		Loop 
		If vQtd <> 1 Then
			CR_f76GetCodPessoa = -3
		End If
Fim: 
		' If the error happened before Execute, TRs is still Nothing and the close is skipped.
		If Not TRs Is Nothing Then
			TRs.Close()
		End If
		TRs = Nothing
		Exit Function
Erro: 
		CR_f76GetCodPessoa = -1
		Resume Fim
	End Function
	
	
	'*******************************************************************************
	' Descrição:
	' Retorna o codigo da Pessoa conforme sua matricula
	'*******************************************************************************
	
	Public Function CR_f77GetCodPessoaSeguro(ByVal pCodEmpresa As String, ByVal pNroFilial As Integer, ByVal pNroMatricula As Integer, ByVal pTipoPessoa As String) As Integer
		
		' Joins with PESSOA_PESS so the match is also limited by person type and branch. Only the
		' first row is read, with no uniqueness check. The result is 0 both when nothing matches
		' and on any error, so 0 means "not found" to a caller.
		Dim TRs As ADODB.Recordset
		Dim vSQL As String
		
		On Error GoTo Erro
		
		
		CR_f77GetCodPessoaSeguro = 0
		vSQL = ""
		vSQL = vSQL & " SELECT mteCodPessoa "
		vSQL = vSQL & " FROM MATRICULA_EXTERNA, PESSOA_PESS "
		vSQL = vSQL & " WHERE mteCodPessoa = pesCodPessoa "
		vSQL = vSQL & " AND mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
		vSQL = vSQL & " AND pesTipoPessoa = '" & Replace(pTipoPessoa, "'", "''") & "'"
		vSQL = vSQL & " AND mteNroMatrExterno = " & CStr(pNroMatricula)
		vSQL = vSQL & " AND mteNroFilial = " & CStr(pNroFilial)
		TRs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
		
		If TRs.EOF Then
			CR_f77GetCodPessoaSeguro = 0
		Else
			CR_f77GetCodPessoaSeguro = CInt(TRs.Fields("mteCodPessoa").Value)
		End If
		
Fim: 
		If Not TRs Is Nothing Then
			TRs.Close()
		End If
		TRs = Nothing
		Exit Function
Erro: 
		CR_f77GetCodPessoaSeguro = 0
		Resume Fim
	End Function
	
	
	
	''' <summary>
	''' Returns the union code stored for the person as text. It returns "" when no row exists, and
	''' also after an error, because the empty value is assigned before the query runs;
	''' CR_ExibeErros displays the error first.
	''' </summary>
	Public Function CR_f76GetCodSindicato(ByVal pCodPessoa As Integer) As String
		
		Dim TRs As ADODB.Recordset
		Dim vSQL As String
		
		On Error GoTo Erro
		
		vSQL = "SELECT pffCodSindicato FROM PESSOA_FIS_FUNC"
		CR_f76GetCodSindicato = ""
		
		
		vSQL = vSQL & " WHERE pffCodPessoa=" & CStr(pCodPessoa)
		TRs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
		
		If Not TRs.EOF Then
			' Prefixing "" makes the result a String, so a DBNull column comes back as "" rather
			' than an object.
			CR_f76GetCodSindicato = "" & TRs.Fields("pffCodSindicato").Value
		End If
Fim: 
		If Not TRs Is Nothing Then
			TRs.Close()
		End If
		TRs = Nothing
		Exit Function
Erro: 
		Dim erro_Renamed As Short
		erro_Renamed = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cód. Sindicato", 0)
		Resume Fim
	End Function

	''' <summary>
	''' Same pattern as the union lookup, but reads the professional-category union code from
	''' PESSOA_FISICA.
	''' </summary>
	Public Function CR_f76GetCodSindicatoCategProf(ByVal pCodPessoa As Integer) As String

		Dim TRs As ADODB.Recordset
		Dim vSQL As String

		On Error GoTo Erro

		vSQL = "SELECT pfiCodSindCategProf FROM PESSOA_FISICA"
		CR_f76GetCodSindicatoCategProf = ""


		vSQL = vSQL & " WHERE pfiCodPessoa=" & CStr(pCodPessoa)
		TRs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)

		If Not TRs.EOF Then
			CR_f76GetCodSindicatoCategProf = "" & TRs.Fields("pfiCodSindCategProf").Value
		End If
Fim: 
		If Not TRs Is Nothing Then
			TRs.Close()
		End If
		TRs = Nothing
		Exit Function
Erro: 
		Dim erro_Renamed As Short
		erro_Renamed = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cód. Sindicato Categ.Profissional", 0)
		Resume Fim
	End Function
	
	' rotina para retornar o numero da versao corrente do banco de dados
	Public Function CR_f76GetDBVersao() As String
		' Builds a display string for the current database version from DB_VERSAO rows at or above
		' '770'. The row with the largest numeric suffix from the seventh character onward wins,
		' and its generation date is formatted as day/month/year.
		Dim vSQL, vVerDB, sSubVerDb, sDtVerDb As String
		vVerDB = ""
		sSubVerDb = ""
		sDtVerDb = ""
		Dim TRs As ADODB.Recordset = Nothing
		Try
			Dim Sp_Pos As Short
			Dim vNroSp As Short
			TRs = Nothing
			vSQL = "SELECT * FROM DB_VERSAO " & "WHERE dbvVersao >= '770' " & "ORDER BY dbvVersao DESC"
			TRs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
			If Not TRs.EOF Then
				sSubVerDb = "" & TRs.Fields("dbvVersao").Value
				sDtVerDb = Format6("" & TRs.Fields("dbvDataGeracao").Value, "dd/mm/yyyy", 0, 0)
			End If
			' The first row's suffix is the starting candidate, so a later row replaces it only
			' when its suffix is strictly larger. With rows "7700SP9" and "7700SP12", descending
			' text order puts SP9 first (9 is read), but 12 > 9, so "7700SP12" is chosen.
			vNroSp = Val(Mid("" & TRs.Fields("dbvVersao").Value, 7))
			Do While Not TRs.EOF
				Sp_Pos = Val(Mid("" & TRs.Fields("dbvVersao").Value, 7))
				If Sp_Pos > vNroSp Then
					sSubVerDb = "" & TRs.Fields("dbvVersao").Value
					sDtVerDb = Format6("" & TRs.Fields("dbvDataGeracao").Value, "dd/mm/yyyy", 0, 0)
					vNroSp = Sp_Pos
				End If
				TRs.MoveNext()
			Loop 
			If Trim(sSubVerDb) <> "" Then
				Dim Pos_SP As Short
				Pos_SP = InStr(sSubVerDb, "SP")
				If Pos_SP = 0 Then Pos_SP = Len(sSubVerDb) + 1
				' Where "SP" starts after the fourth character, the first four characters become a
				' dotted version. For example, "7700SP12" gives "7.7.00(SP12) - " followed by the
				' date. Without "SP", the parentheses stay empty: "8000" gives "8.0.00() - ".
				If Pos_SP > 4 Then
					vVerDB = Left(sSubVerDb, 1) & "." & Mid(sSubVerDb, 2, 1) & "." & Mid(sSubVerDb, 3, 2)
				End If
				' When "SP" starts at position 4 or earlier, no dotted prefix is built and the
				' result begins directly with the parentheses.
				vVerDB = vVerDB & "(" & Mid(sSubVerDb, Pos_SP) & ") - " & sDtVerDb
			End If
			
		Catch excp As Exception
			' Any failure, including reading fields from an empty result, yields "".
			vVerDB = ""
		Finally
			If Not TRs Is Nothing Then
				TRs.Close()
			End If
			TRs = Nothing
			' The return value is assigned in Finally, so the success path and the Catch path both
			' hand back vVerDB.
			CR_f76GetDBVersao = vVerDB
		End Try
	End Function
	
	' essa rotina retorna a descricao de um Horario
	Public Function CR_f76GetDescHorario(ByVal pEmp As String, ByVal pCodHor As String) As String
		' Returns the description of a schedule code within a company. It returns "" when the
		' schedule is absent, and after an error, which is shown through CR_ExibeErros first.
		Dim sSQL As String
		On Error GoTo Erro
		
		sSQL = "SELECT Descricao FROM RGL_HORARIO WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
		CR_f76GetDescHorario = ""
		sSQL = sSQL & " AND CodHorario='" & Replace(pCodHor, "'", "''") & "'"
		
		Dim rs As ADODB.Recordset
		rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
		If Not rs.EOF Then
			CR_f76GetDescHorario = "" & rs.Fields("Descricao").Value
		End If
Fim: 
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
Erro: 
		Dim erro_Renamed As Short
		erro_Renamed = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Descrição Horário", 0)
		CR_f76GetDescHorario = ""
		Resume Fim
	End Function
	
	''' <summary>
	''' Returns a column's data-dictionary description. It falls back to the column name when the
	''' description is null or blank, and on any error. It returns "" when no dictionary row is
	''' found.
	''' </summary>
	Public Function CR_f76GetDescrCampoTabelaDic(ByVal pTabela As String, ByVal pCodCampo As String) As String
		Dim vSQL As String
		Dim vPesquisaDB2 As Boolean
		Dim rs As ADODB.Recordset
		
		On Error GoTo Erro
		vSQL = "SELECT cmpDescricao FROM DCN_CAMPO "
		vPesquisaDB2 = False
		
		CR_f76GetDescrCampoTabelaDic = ""
		
		vSQL = vSQL & " WHERE cmpTabNome = '" & Replace(pTabela, "'", "''") & "' "
		vSQL = vSQL & " AND cmpNome =  '" & Replace(pCodCampo, "'", "''") & "'"
		
Sql_aux: 
		
		rs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
		If Not rs.EOF Then
			If IsDBNull(rs.Fields("cmpdescricao").Value) Then
				CR_f76GetDescrCampoTabelaDic = pCodCampo
			ElseIf Trim(rs.Fields("cmpdescricao").Value) = "" Then 
				CR_f76GetDescrCampoTabelaDic = pCodCampo
			Else
				CR_f76GetDescrCampoTabelaDic = rs.Fields("cmpdescricao").Value
			End If
		Else
			' For database type 1 only, an exact-name miss is retried once, comparing
			' UPPER(cmpNome) with the upper-cased name. vPesquisaDB2 blocks a second retry, so the
			' GoTo loop runs at most twice. For example, "codPessoa" can then match a row stored
			' as "CODPESSOA".
			If mvarTipoBanco = 1 And Not vPesquisaDB2 Then
				' The first recordset is closed before Sql_aux reassigns rs.
				rs.Close()
				rs = Nothing
				vSQL = "SELECT cmpDescricao FROM DCN_CAMPO "
				vSQL = vSQL & " WHERE cmpTabNome = '" & Replace(pTabela, "'", "''") & "' "
				vSQL = vSQL & " AND UPPER(cmpNome) =  '" & UCase(Replace(pCodCampo, "'", "''")) & "'"
				vPesquisaDB2 = True
				GoTo Sql_aux
			End If
		End If
Fim: 
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
Erro: 
		CR_f76GetDescrCampoTabelaDic = pCodCampo
		Resume Fim
	End Function
	
	''' <summary>
	''' Returns a factor's description: DescricaoFator followed by the DescricaoFator1 to
	''' DescricaoFator3 parts, all matched by group and factor code. A missing factor gives "", and
	''' errors are swallowed by resuming at Fim.
	''' </summary>
	Public Function CR_f76GetDescrFator(ByVal pCodGrupo As String, ByVal pCdFator As String, ByVal pNroGrau As String) As String
		Dim vSQL As String
		Dim rs As ADODB.Recordset
		Dim vDescr As String
		On Error GoTo Erro
		
		vSQL = "SELECT * FROM CAD_FATOR "
		vDescr = ""
		CR_f76GetDescrFator = ""
		
		vSQL = vSQL & " WHERE CodGrupoFator='" & Replace(pCodGrupo, "'", "''") & "'"
		vSQL = vSQL & " AND CodFator='" & Replace(pCdFator, "'", "''") & "'"
		rs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
		If Not rs.EOF Then
			If Not IsDBNull(rs.Fields("DescricaoFator").Value) Then
				vDescr = rs.Fields("DescricaoFator").Value
			End If
			' Assigning the base text before reading the extra parts means that, if reading them
			' raises, the base description is still what gets returned.
			CR_f76GetDescrFator = vDescr
			vDescr = vDescr & (rs.Fields("DescricaoFator1").Value & rs.Fields("DescricaoFator2").Value & rs.Fields("DescricaoFator3").Value)
			CR_f76GetDescrFator = vDescr
		End If
Fim: 
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
Erro: 
		Resume Fim
	End Function
	
	''' <summary>
	''' Same as the factor lookup, but for one grade of a factor. The grade order comes from
	''' Val(pNroGrau), so "3a" becomes 3 and non-numeric text becomes 0.
	''' </summary>
	Public Function CR_f76GetDescrGrau(ByVal pCodGrupo As String, ByVal pCdFator As String, ByVal pNroGrau As String) As String
		Dim vSQL As String
		Dim rs As ADODB.Recordset
		Dim vDescr As String
		On Error GoTo Erro
		
		vSQL = "SELECT * FROM CAD_FATOR_GRAU "
		vDescr = ""
		CR_f76GetDescrGrau = ""
		
		vSQL = vSQL & " WHERE CodGrupoFator='" & Replace(pCodGrupo, "'", "''") & "'"
		vSQL = vSQL & " AND CodFator='" & Replace(pCdFator, "'", "''") & "'"
		vSQL = vSQL & " AND OrdemGrau=" & CStr(Val(pNroGrau))
		rs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
		If Not rs.EOF Then
			If Not IsDBNull(rs.Fields("DescricaoGrau").Value) Then
				vDescr = rs.Fields("DescricaoGrau").Value
			End If
			CR_f76GetDescrGrau = vDescr
			vDescr = vDescr & (rs.Fields("DescricaoGrau1").Value & rs.Fields("DescricaoGrau2").Value & rs.Fields("DescricaoGrau3").Value)
			CR_f76GetDescrGrau = vDescr
		End If
Fim: 
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
Erro: 
		Resume Fim
	End Function
	
	''' <summary>
	''' Returns a table's data-dictionary description. It falls back to the table name when the
	''' description is null or blank, and on error. It returns "" when the table has no row.
	''' </summary>
	Public Function CR_f76GetDescrTabelaDic(ByVal pTabela As String) As String
		Dim vSQL As String
		Dim rs As ADODB.Recordset
		
		On Error GoTo Erro
		vSQL = "SELECT tabDescricao FROM DCN_Tabela "
		CR_f76GetDescrTabelaDic = ""
		
		vSQL = vSQL & " WHERE tabNome = '" & Replace(pTabela, "'", "''") & "' "
		
		
		rs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
		If Not rs.EOF Then
			If IsDBNull(rs.Fields("tabdescricao").Value) Then
				CR_f76GetDescrTabelaDic = pTabela
			ElseIf Trim(rs.Fields("tabdescricao").Value) = "" Then 
				CR_f76GetDescrTabelaDic = pTabela
			Else
				CR_f76GetDescrTabelaDic = rs.Fields("tabdescricao").Value
			End If
		End If
Fim: 
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
Erro: 
		CR_f76GetDescrTabelaDic = pTabela
		Resume Fim
	End Function
	
	' essa rotina retorna o dia da semana e Status se existir em Horario Calendario
	Public Function CR_f76GetDiaSemana(ByVal pEmp As String, ByVal pData As String, ByVal pCodPessoa As Integer) As String
		' Returns the Portuguese weekday name for a date, optionally followed by the calendar
		' occurrence for that day in the person's schedule group. An invalid date gives "", and
		' pCodPessoa = 0 skips the query.
		Dim rs As ADODB.Recordset
		Dim sSQL As String
		Dim vSem(7) As String
		On Error GoTo Erro
		
		sSQL = ""
		If Not IsDate6(pData) Then
			CR_f76GetDiaSemana = ""
			Exit Function
		End If
		' The names are stored from index 1 (Sunday) to 7 (Saturday) to line up with Weekday6
		' called with first day 1. Index 0 stays empty.
		vSem(1) = "Domingo"
		vSem(2) = "Segunda-feira"
		vSem(3) = "Terça-feira"
		vSem(4) = "Quarta-feira"
		vSem(5) = "Quinta-feira"
		vSem(6) = "Sexta-feira"
		vSem(7) = "Sábado"
		
		CR_f76GetDiaSemana = vSem(Weekday6(CDate(pData), 1))
		
		If pCodPessoa = 0 Then Exit Function
		sSQL = "SELECT HC.TipoOcorrencia FROM RGL_HORARIO_CALENDARIO HC"
		' The date literal is formatted for the database type in mvarTipoBanco.
		sSQL = sSQL & " WHERE HC.Dia=" & CR77Lib.oLib.CR_FormatData(pData, mvarTipoBanco)
		sSQL = sSQL & " AND HC.CodGrupo IN"
		sSQL = sSQL & " (SELECT H.CodGrupo FROM RGL_HORARIO H,PESSOA_FIS_FUNC PFF"
		sSQL = sSQL & " WHERE H.CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
		sSQL = sSQL & " AND H.CodHorario=PFF.pffCodHorario"
		sSQL = sSQL & " AND PFF.pffCodPessoa=" & CStr(pCodPessoa) & ")"
		rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
		' Only the first matching row is used, and occurrence types 1 to 4 add a suffix. For
		' example, a Sunday with TipoOcorrencia 2 gives "Domingo, Feriado". Any other type leaves
		' the plain weekday name.
		If Not rs.EOF Then
			If rs.Fields("TipoOcorrencia").Value = 1 Then
				CR_f76GetDiaSemana = vSem(Weekday6(CDate(pData), 1)) & ", Descanso"
			ElseIf rs.Fields("TipoOcorrencia").Value = 2 Then 
				CR_f76GetDiaSemana = vSem(Weekday6(CDate(pData), 1)) & ", Feriado"
			ElseIf rs.Fields("TipoOcorrencia").Value = 3 Then 
				CR_f76GetDiaSemana = vSem(Weekday6(CDate(pData), 1)) & ", Sem Vale"
			ElseIf rs.Fields("TipoOcorrencia").Value = 4 Then 
				CR_f76GetDiaSemana = vSem(Weekday6(CDate(pData), 1)) & ", Feriado Trb."
			End If
		End If
Fim: 
		If Not rs Is Nothing Then
			rs.Close()
		End If
		rs = Nothing
		Exit Function
Erro: 
		Dim erro_Renamed As Short
		erro_Renamed = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Dia da Semana", 0)
		CR_f76GetDiaSemana = ""
		Resume Fim
	End Function
	
	'*******************************************************************************
	' Função:
	'       BuscaPerAquisitivo
	' Descrição:
	'       Busca Período Aquisitivo
	'*******************************************************************************
	Public Function CR_f76GetDtPerAqs(ByVal pCodPessoa As Integer, ByRef pDtPerAqs As String) As Boolean
		' A True result means the query ran, not that a date was found. pDtPerAqs stays "" when
		' the person has no row or the stored value is not a valid date. Errors go to
		' CR_TrataErros and the result is False.
		Dim TRs As ADODB.Recordset
		Dim vSQL As String
		
		On Error GoTo Erro
		
		CR_f76GetDtPerAqs = False
		pDtPerAqs = ""
		
		vSQL = "SELECT pffPerAquisitivo FROM PESSOA_FIS_FUNC "
		vSQL = vSQL & " WHERE pffCodPessoa = " & CStr(pCodPessoa)
		TRs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
		
		If Not TRs.EOF Then
			If IsDate6(TRs.Fields("pffPerAquisitivo").Value) Then
				pDtPerAqs = TRs.Fields("pffPerAquisitivo").Value
			End If
		End If
		CR_f76GetDtPerAqs = True
Fim: 
		If Not TRs Is Nothing Then
			TRs.Close()
		End If
		TRs = Nothing
		vSQL = ""
		Exit Function
Erro: 
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "BuscaPerAquisitivo")
		CR_f76GetDtPerAqs = False
		Resume Fim
	End Function
	
	'*******************************************************************************
	' Função:
	'       BuscaRetornoAfastamento
	' Descrição:
	'       Busca Dt de retorno de afastamento
	'*******************************************************************************
	Public Function CR_f76GetDtRetornoAfast(ByVal pCodPessoa As Integer, ByVal pDtIni As String, ByVal pDtFim As String, ByRef pDtRetorno As String) As Boolean
		' Finds the leave, of a type whose tafAfetaFerias is 1 or 3, that overlaps the interval
		' from pDtIni to pDtFim. Such a leave starts on or before the end date and is either
		' open-ended or returns on or after the start date. Descending start order makes the
		' latest-starting overlap the one read. An open leave still yields True with pDtRetorno =
		' "". On error, CR_ExibeErros is shown and the result stays False.
		Dim TRs As ADODB.Recordset
		Dim vSQL As String
		
		On Error GoTo Erro
		
		vSQL = "SELECT hafDataRetorno"
		
		CR_f76GetDtRetornoAfast = False
		pDtRetorno = ""
		
		vSQL = vSQL & " FROM HIST_AFASTAMENTO"
		vSQL = vSQL & " ,TIPO_AFASTAMENTO"
		vSQL = vSQL & " WHERE hafTipoAfastamento=tafTipoAfastamento"
		vSQL = vSQL & " AND (tafAfetaFerias=1 OR tafAfetaFerias=3)"
		vSQL = vSQL & " AND hafCodPessoa=" & CStr(pCodPessoa)
		vSQL = vSQL & " AND hafDataInicioAfast <= " & CR77Lib.oLib.CR_FormatData(pDtFim, mvarTipoBanco)
		vSQL = vSQL & " AND (hafDataRetorno is Null or hafDataRetorno >=" & CR77Lib.oLib.CR_FormatData(pDtIni, mvarTipoBanco) & ")"
		vSQL = vSQL & " ORDER BY hafDataInicioAfast DESC"
		
		TRs = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
		
		If Not TRs.EOF Then
			If Not IsDBNull(TRs.Fields("hafDataRetorno").Value) Then
				pDtRetorno = TRs.Fields("hafDataRetorno").Value
			End If
		End If
		CR_f76GetDtRetornoAfast = True
Fim: 
		If Not TRs Is Nothing Then
			TRs.Close()
		End If
		TRs = Nothing
		Exit Function
Erro: 
		Dim erro_Renamed As Short
		erro_Renamed = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "BuscaRetornoAfastamento", 0)
		Resume Fim
	End Function
End Class
