' Data lookups for the o77CRLib class, covering eSocial event prerequisites and rectification
' receipts, the default company, salary reference table levels, and degree (grau) values for
' people and position specifications. Each function builds its SQL by concatenation, doubling
' single quotes in text values, and runs it on the shared connection CR77LibLogin.HSIS.BDConexao.
' Each one reads the first row or loops over the rows, then jumps to a CR_FIM label that closes
' the recordset. The error handler also resumes at that label. Several queries use the class
' fields mvarCodEmpresa and mvarTipoBanco, and the two salary table functions first call
' CR_fGetTabSalVigente to obtain the table code and validity date.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports System.Windows.Forms
Imports CR.MSLib
Imports CR.RSLib
Imports CR.FAD.CMLib
Imports CR.CmLib
Imports CR.CRCmLib
Imports CR.ENFormatter.AD80

Partial Friend Class o77CRLib
	
	' Variaveis do Cliente
	
	Public Function CR_f77CtrGerEventoPrevio(ByVal pCodEvento As String) As Boolean
		
		' Any failure, including a failed query, goes to CR_ERRO and resumes at cleanup without a
		' message, so the caller gets False as if nothing were pending.
		On Error GoTo CR_ERRO
		
		Dim Sql As String = ""
		Dim TbtExec As ADODB.Recordset
		Dim sEventosPrevios As String = ""
		
		' True means the caller should stop generating the event; it is set only when the user
		' declines the confirmation below.
		CR_f77CtrGerEventoPrevio = False
		
		' The whole check runs only when branch parameter 630 equals "1". The branch is chosen by
		' applying Val to company parameter 1 of the logged-in company.
		If CR77Lib.oModObj.CR_f77GetParamFilialESocial(CR77LibLogin.HSIS.CodEmpresa, VB.Val(CR77Lib.oModObj.CR_f77GetParamEmpESocial(CR77LibLogin.HSIS.CodEmpresa, 1)), 630) <> "1" Then
			Exit Function
		End If
		
		sEventosPrevios = ""
		' Each list joins codes with "','" so that the quotes added in the IN clause below produce
		' separate literals. For example, S-1207 yields IN ('S-1000','S-1010','S-1020','S-1070').
		' S-1000 and any code not listed here leave the string empty, giving IN (''), which is a
		' single empty-string literal.
		Select Case pCodEvento
			Case "S-1000"
				sEventosPrevios = ""
			Case "S-1005"
				sEventosPrevios = "S-1000"
			Case "S-1010"
				sEventosPrevios = "S-1000"
			Case "S-1020"
				sEventosPrevios = "S-1000"
			Case "S-1070"
				sEventosPrevios = "S-1000"
			Case "S-1200"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070','S-2190','S-2200','S-2205','S-2206','S-2210','S-2220','S-2230','S-2231','S-2240','S-2300','S-2306"
			Case "S-1202"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070','S-2190','S-2200','S-2205','S-2206','S-2210','S-2220','S-2230','S-2231','S-2240"
			Case "S-1207"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-1210"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-1260"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-1270"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1030','S-1035','S-1040','S-1050','S-1060','S-1070"
			Case "S-1280"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1030','S-1035','S-1040','S-1050','S-1060','S-1070"
			Case "S-1298"
				sEventosPrevios = "S-1000"
			Case "S-1299"
				sEventosPrevios = "S-1000"
			Case "S-2190"
				sEventosPrevios = "S-1000"
			Case "S-2200"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070','S-1080"
			Case "S-2205"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2206"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2210"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2220"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2230"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2231"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2240"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2298"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2299"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2300"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2306"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2399"
				sEventosPrevios = "S-1000','S-1010','S-1020','S-1070"
			Case "S-2400"
				sEventosPrevios = "S-1000"
			Case "S-2405"
				sEventosPrevios = "S-1000"
			Case "S-2410"
				sEventosPrevios = "S-1000"
			Case "S-2416"
				sEventosPrevios = "S-1000"
			Case "S-2418"
				sEventosPrevios = "S-1000"
			Case "S-2420"
				sEventosPrevios = "S-1000"
		End Select
		
		' Looks for control rows of the prerequisite events that still have Situacao = 0. The
		' company used here is mvarCodEmpresa, not the login company used in the parameter check.
		Sql = "SELECT * FROM ESO_CONTRL_GER_EVENTOS"
		Sql = Sql & " WHERE CodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
		Sql = Sql & " AND Situacao = 0"
		Sql = Sql & " And CodEvento in ('" & sEventosPrevios & "')"
		
		TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		If Not TbtExec.EOF Then
			' This prompt appears only when at least one pending prerequisite row exists.
			' Answering Yes, or having no pending rows, leaves the result False.
			If MsgBox6("Os seguintes eventos devem ser gerados e enviados ao ambiente do eSocial antes " & "da geração do presente evento: " & sEventosPrevios & " Verifique quais estão pendentes " & "no Controle de Geração! Prossegue mesmo assim!", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Crítica Evento - " & pCodEvento) <> MsgBoxResult.Yes Then
				CR_f77CtrGerEventoPrevio = True
			End If
		End If
		
' Shared exit for both the normal path and the error path. The recordset is closed only if a query
' actually assigned it.
CR_FIM: 
		If Not TbtExec Is Nothing Then
			TbtExec.Close()
		End If
		TbtExec = Nothing
		Exit Function
CR_ERRO: 
		Resume CR_FIM
		
	End Function
	
	''' <summary>
	''' Returns True when the event's own table holds a row for the company with the given receipt
	''' number. Codes other than these five run no query and return False.
	''' </summary>
	Public Function CR_f77VerifEventoRetificado(ByVal pCodEvento As String, ByVal pCodEmpresa As String, ByVal pReciboRetorno As String) As Boolean
		
		On Error GoTo CR_ERRO
		
		Dim Sql As String = ""
		Dim TbtExec As ADODB.Recordset
		
		CR_f77VerifEventoRetificado = False
		
		Select Case pCodEvento
			Case "S-1200"
				Sql = "SELECT * FROM ESO_S1200_REMUN"
				Sql = Sql & " WHERE "
				Sql = Sql & " CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
				Sql = Sql & " AND nrRecibo ='" & Replace(pReciboRetorno, "'", "''") & "'"
				' For CustomID "CST0227", the match also requires the row to be exported and to
				' have a return receipt. The test against an empty string is added only when
				' BDClasse is not 1.
				If CR77LibLogin.HSIS.CustomID = "CST0227" Then
					Sql = Sql & " AND Exportado = 'S'"
					Sql = Sql & " AND nrReciboRetorno Is not Null"
					If CR77LibLogin.HSIS.BDClasse <> 1 Then
						Sql = Sql & " AND nrReciboRetorno <> '' "
					End If
				End If
				
				TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
				If Not TbtExec.EOF Then CR_f77VerifEventoRetificado = True
				
			Case "S-1202"
				Sql = "SELECT * FROM ESO_S1202_RMRPPS"
				Sql = Sql & " WHERE "
				Sql = Sql & " CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
				Sql = Sql & " AND nrRecibo ='" & Replace(pReciboRetorno, "'", "''") & "'"
				
				TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
				If Not TbtExec.EOF Then CR_f77VerifEventoRetificado = True
				
			Case "S-1207"
				Sql = "SELECT * FROM ESO_S1207_BEN_PREV"
				Sql = Sql & " WHERE "
				Sql = Sql & " CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
				Sql = Sql & " AND nrRecibo ='" & Replace(pReciboRetorno, "'", "''") & "'"
				
				TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
				If Not TbtExec.EOF Then CR_f77VerifEventoRetificado = True
				
			Case "S-2299"
				Sql = "SELECT * FROM ESO_S2299_REMUN"
				Sql = Sql & " WHERE "
				Sql = Sql & " CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
				Sql = Sql & " AND nrRecibo ='" & Replace(pReciboRetorno, "'", "''") & "'"
				
				TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
				If Not TbtExec.EOF Then CR_f77VerifEventoRetificado = True
				
			Case "S-2399"
				Sql = "SELECT * FROM ESO_S2399_REMUN"
				Sql = Sql & " WHERE "
				Sql = Sql & " CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
				Sql = Sql & " AND nrRecibo ='" & Replace(pReciboRetorno, "'", "''") & "'"
				
				TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
				If Not TbtExec.EOF Then CR_f77VerifEventoRetificado = True
				
		End Select
		
' When pCodEvento matches no case, TbtExec is never assigned, so the Close call is skipped.
CR_FIM: 
		If Not TbtExec Is Nothing Then
			TbtExec.Close()
		End If
		TbtExec = Nothing
		Exit Function
CR_ERRO: 
		Resume CR_FIM
		
	End Function
	
	''' <summary>
	''' Returns the company with the lowest empCodEmpresa among those whose empReserva is null or
	''' not '1', taken as the first row of the ascending order. The output values are cleared first,
	''' so a failure or empty table yields empty strings and False.
	''' </summary>
	Public Function CR_f76GetEmpresaDefault(ByRef rCodigo As String, ByRef rNome As String) As Boolean
		
		On Error GoTo ERRO_CR_f76GetEmpresaDefault
		
		Dim Sql As String
		Dim TbtLista As ADODB.Recordset
		
		Sql = "SELECT empCodEmpresa, empRazaoSocial "
		CR_f76GetEmpresaDefault = False
		rCodigo = ""
		rNome = ""
		
		Sql = Sql & " FROM EMPRESA WHERE"
		Sql = Sql & " (empReserva Is Null Or empReserva <> '1')"
		Sql = Sql & " ORDER BY empCodEmpresa ASC "
		
		TbtLista = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
		If Not TbtLista.EOF Then
			rCodigo = TbtLista.Fields("EmpCodEmpresa").Value
			rNome = TbtLista.Fields("empRazaoSocial").Value
			CR_f76GetEmpresaDefault = True
		End If
		
CR_FIM: 
		If Not TbtLista Is Nothing Then
			TbtLista.Close()
		End If
		TbtLista = Nothing
		Exit Function
ERRO_CR_f76GetEmpresaDefault: 
		Resume CR_FIM
	End Function
	
	''' <summary>
	''' Returns the ValorNivel of the first and last rows for the group's current table and the
	''' given class. The result is True only when at least one row exists.
	''' </summary>
	Public Function CR_f76GetExtrTabSalRef(ByVal pCodGrupo As String, ByVal PCodClasse As String, ByRef pVlrInicial As Double, ByRef pVlrFinal As Double) As Boolean
		
		On Error GoTo CR_ERRO
		
		Dim Sql As String
		Dim TbtExec As Recordset
		Dim CodTabela As String
		Dim DataVigencia As String
		
		Sql = ""
		CodTabela = ""
		CR_f76GetExtrTabSalRef = False
		pVlrInicial = 0
		pVlrFinal = 0
		If pCodGrupo <> "" Then
			' The query runs when CR_fGetTabSalVigente returns False or when it filled CodTabela.
			' It is skipped only when the call succeeds and leaves CodTabela empty.
			If Not CR_fGetTabSalVigente(1, pCodGrupo, CodTabela, DataVigencia, 0, "") Or CodTabela <> "" Then
				Sql = "SELECT T.ValorNivel"
				Sql = Sql & " FROM CES_TABREF_NIVEL T,EMPRESA_DESCRITOR D"
				' EMPRESA_DESCRITOR maps mvarCodEmpresa to dcrCodEmpCargo, the company that owns
				' the table levels.
				Sql = Sql & " WHERE T.CodEmpresa=D.dcrCodEmpCargo"
				Sql = Sql & " AND D.dcrCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "' "
				Sql = Sql & " AND T.CodGrupo='" & Replace(pCodGrupo, "'", "''") & "'"
				Sql = Sql & " AND T.CodTabela='" & Replace(CodTabela, "'", "''") & "'"
				Sql = Sql & " AND T.DataVigencia=" & CR77Lib.oLib.CR_fFormatData(DataVigencia, mvarTipoBanco)
				Sql = Sql & " AND T.CodClasse='" & Replace(PCodClasse, "'", "''") & "'"
				TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
				If Not TbtExec.EOF Then
					pVlrInicial = CR77Lib.oLib.CR_fFormataValor(TbtExec.Fields("ValorNivel").Value)
					' pVlrFinal is overwritten on every row, so it ends with the last row's value;
					' with a single row both outputs are equal. DoEvents6 is called once per row.
					Do While Not TbtExec.EOF
						pVlrFinal = CR77Lib.oLib.CR_fFormataValor(TbtExec.Fields("ValorNivel").Value)
						TbtExec.MoveNext()
						DoEvents6()
					Loop 
					CR_f76GetExtrTabSalRef = True
				End If
			End If
		End If
		
CR_FIM: 
		If Not TbtExec Is Nothing Then
			TbtExec.Close()
		End If
		TbtExec = Nothing
		Exit Function
		
CR_ERRO: 
		Dim Resp As Short
		' Unlike the first three functions, errors here are shown through CR_ExibeErros before
		' cleanup, and the result is forced to False.
		Resp = CR77Lib.oErr.CR_ExibeErros(Err().Number, Err().Description, 16, "Busca Extremos Tab. Sal. Referência", 0)
		CR_f76GetExtrTabSalRef = False
		Resume CR_FIM
		
	End Function
	
	''' <summary>
	''' The descending ORDER BY puts the highest OrdemGrau for this person and factor in the first
	''' row. The function returns True even when no row exists, leaving pNroGrau at 0.
	''' </summary>
	Public Function CR_f76GetGrauCrl(ByVal pCodPessoa As Integer, ByVal sCodGrupoFator As String, ByVal sCodFator As String, ByRef pNroGrau As Short) As Boolean
		
		On Error GoTo CR_ERRO
		
		Dim Sql As String
		Dim TbtExec As Recordset
		
		Sql = "SELECT * FROM CRL_PESSOA_PERFIL "
		pNroGrau = 0
		Sql = Sql & " WHERE CodPessoa=" & CStr(pCodPessoa)
		Sql = Sql & " AND CodGrupoFator='" & Replace(sCodGrupoFator, "'", "''") & "'"
		Sql = Sql & " AND CodFator='" & Replace(sCodFator, "'", "''") & "'"
		Sql = Sql & " ORDER BY OrdemGrau DESC"
		
		TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
		If Not TbtExec.EOF Then
			If Not IsDBNull(TbtExec.Fields("OrdemGrau").Value) Then
				' The value is joined to "0" as text, so 3 becomes "03". With Option Strict Off,
				' that text is converted back to the Short 3.
				pNroGrau = 0 & TbtExec.Fields("OrdemGrau").Value
			End If
		End If
		
		CR_f76GetGrauCrl = True
		
CR_FIM: 
		If Not TbtExec Is Nothing Then
			TbtExec.Close()
		End If
		TbtExec = Nothing
		Exit Function
		
CR_ERRO: 
		Dim Resp As Short
		Resp = CR77Lib.oErr.CR_ExibeErros(Err().Number, Err().Description, 16, "Busca Grau Fator", 0)
		CR_f76GetGrauCrl = False
		Resume CR_FIM
	End Function
	
	''' <summary>
	''' Reads the highest NroGrau and the GapAceito from that same top row for the position and
	''' factor. Missing rows or null columns leave 0, and the function still returns True.
	''' </summary>
	Public Function CR_f76GetGrauEspecificacao(ByVal pCodEmpresa As String, ByVal pCodcargo As String, ByVal sCodGrupoFator As String, ByVal sCodFator As String, ByRef pNroGrau As Short, ByRef pGapAceito As Short) As Boolean
		
		On Error GoTo CR_ERRO
		
		Dim Sql As String
		Dim TbtExec As Recordset
		
		Sql = "SELECT * FROM CES_CARGO_ESPECIFICACAO"
		pNroGrau = 0
		pGapAceito = 0
		Sql = Sql & " WHERE "
		Sql = Sql & " CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
		Sql = Sql & " AND CodCargo ='" & Replace(pCodcargo, "'", "''") & "'"
		Sql = Sql & " AND CodGrupoFator ='" & Replace(sCodGrupoFator, "'", "''") & "'"
		Sql = Sql & " AND CodFator ='" & Replace(sCodFator, "'", "''") & "'"
		Sql = Sql & " ORDER BY NroGrau DESC"
		TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		If Not TbtExec.EOF Then
			If Not IsDBNull(TbtExec.Fields("NroGrau").Value) Then
				' The column is turned into text and then implicitly converted to Short, so a
				' non-numeric value raises an error and goes to CR_ERRO.
				pNroGrau = "" & TbtExec.Fields("NroGrau").Value
			End If
			If Not IsDBNull(TbtExec.Fields("GapAceito").Value) Then
				pGapAceito = "" & TbtExec.Fields("GapAceito").Value
			End If
		End If
		CR_f76GetGrauEspecificacao = True
		
CR_FIM: 
		If Not TbtExec Is Nothing Then
			TbtExec.Close()
		End If
		TbtExec = Nothing
		Exit Function
		
CR_ERRO: 
		Dim Resp As Short
		Resp = CR77Lib.oErr.CR_ExibeErros(Err().Number, Err().Description, 16, "Busca Grau Fator", 0)
		CR_f76GetGrauEspecificacao = False
		Resume CR_FIM
	End Function
	
	''' <summary>
	''' Computes salary × 100 / value of the middle level of the group's current table for the
	''' class. It returns 0 when any lookup finds nothing or the middle value is 0, and returns that
	''' middle value through pSalMedio.
	''' </summary>
	Public Function CR_f76GetIndiceRTG(ByVal pCodGrupo As String, ByVal PCodClasse As String, ByVal pVlrSalario As Double, ByVal pRtgDecimal As Short, ByRef pSalMedio As Double) As Double
		
		On Error GoTo CR_ERRO
		
		Dim Sql As String
		Dim TbtExec As Recordset
		Dim CodTabela As String
		Dim DataVigencia As String
		Dim vlNrNiveis As Short
		Dim vlNrNiveisMedio As Short
		Dim vlVlrNivelMedio As Double
		
		Sql = ""
		CodTabela = ""
		CR_f76GetIndiceRTG = 0
		pSalMedio = 0
		If pCodGrupo <> "" Then
			If Not CR_fGetTabSalVigente(1, pCodGrupo, CodTabela, DataVigencia, 0, "") Or CodTabela <> "" Then
				Sql = "SELECT T.NroNiveisPorClasse"
				Sql = Sql & " FROM CES_TABREF_HEADER T,EMPRESA_DESCRITOR D"
				Sql = Sql & " WHERE T.CodEmpresa=D.dcrCodEmpCargo"
				Sql = Sql & " AND D.dcrCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "' "
				Sql = Sql & " AND T.CodGrupo='" & Replace(pCodGrupo, "'", "''") & "'"
				Sql = Sql & " AND T.CodTabela='" & Replace(CodTabela, "'", "''") & "'"
				TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
				If Not TbtExec.EOF Then
					vlNrNiveis = TbtExec.Fields("NroNiveisPorClasse").Value
					' Assigning (1 + N) / 2 to a Short rounds half to even. For example, N = 5
					' gives 3, N = 4 gives 2.5 which becomes 2, and N = 6 gives 3.5 which becomes
					' 4.
					vlNrNiveisMedio = ((1 + vlNrNiveis) / 2)
					Sql = "SELECT T.ValorNivel"
					Sql = Sql & " FROM CES_TABREF_NIVEL T,EMPRESA_DESCRITOR D"
					Sql = Sql & " WHERE T.CodEmpresa=D.dcrCodEmpCargo"
					Sql = Sql & " AND D.dcrCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "' "
					Sql = Sql & " AND T.CodGrupo='" & Replace(pCodGrupo, "'", "''") & "'"
					Sql = Sql & " AND T.CodTabela='" & Replace(CodTabela, "'", "''") & "'"
					Sql = Sql & " AND T.DataVigencia=" & CR77Lib.oLib.CR_fFormatData(DataVigencia, mvarTipoBanco)
					Sql = Sql & " AND T.CodClasse='" & Replace(PCodClasse, "'", "''") & "'"
					' Only the single level row at the middle position is fetched, which supplies
					' the reference value.
					Sql = Sql & " AND T.NroNivel=" & CStr(vlNrNiveisMedio)
					' The header recordset is closed before the variable is reused, so it is not
					' left open when the second query replaces it.
					TbtExec.Close()
					TbtExec = Nothing
					TbtExec = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
					If Not TbtExec.EOF Then
						vlVlrNivelMedio = CR77Lib.oLib.CR_fFormataValor(TbtExec.Fields("ValorNivel").Value)
						' The zero check prevents a division by zero; in that case the result
						' stays 0 and pSalMedio is not set.
						If vlVlrNivelMedio <> 0 Then
							If pRtgDecimal = 1 Then
								' For example, a salary of 2450 against a middle value of 2000
								' gives 122.50 when pRtgDecimal is 1. Otherwise Fix truncates it
								' to 122. The formatted text is converted back to Double on
								' return.
								CR_f76GetIndiceRTG = Format6((pVlrSalario * 100 / vlVlrNivelMedio), "#,##0.00", 0, 0)
							Else
								CR_f76GetIndiceRTG = Format6(Fix((pVlrSalario * 100 / vlVlrNivelMedio)), "#.##0", 0, 0)
							End If
							pSalMedio = vlVlrNivelMedio
						End If
					End If
				End If
			End If
		End If
		
CR_FIM: 
		If Not TbtExec Is Nothing Then
			TbtExec.Close()
		End If
		TbtExec = Nothing
		Exit Function
		
CR_ERRO: 
		Dim Resp As Short
		' The error is shown, and the result keeps whatever value was assigned before the failure,
		' normally 0.
		Resp = CR77Lib.oErr.CR_ExibeErros(Err().Number, Err().Description, 16, "Cálculo índice RTG", 0)
		Resume CR_FIM
	End Function
	
End Class
