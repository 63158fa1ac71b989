Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic
Partial Class o77CRLib

	''' <summary>
	''' Keeps track of eSocial events and reads names and expressions from company tables.
	''' CR_f77GetIdEvento builds an event ID and records each one it issues in ESO_EVENTO_CONTROLE,
	''' so IDs issued in the same second get rising sequence numbers. CR_f77CtrGerEventoAlt marks an
	''' event as pending (Situacao 0) in ESO_CONTRL_GER_EVENTOS. CR_f77CtrGerEventoSet marks it as
	''' generated (Situacao 1) and writes a log row; CR_f77CtrGerEventoPrevio reads this state. Both
	''' control methods share the cached flags mvarVerExisteCtrlGerEvt and mvarTabExisteCtrlGerEvt,
	''' so the table check runs once per instance. The remaining lookups return an empty string when
	''' no row matches.
	''' </summary>
	Function CR_f77GetIdEvento(ByVal pTpInscr As Short, ByVal pNrInscr As String, Optional ByVal pEvento As String = "") As String
		Dim rsGetEvt As ADODB.Recordset = Nothing
		Dim wGrupoEvento As Short
		Dim wSql As String = ""
		Dim wDataEvento As String = ""
		Dim wHoraEvento As String = ""
		Dim wInscr As String = ""
		On Error GoTo CR_Erro_Rotina

		' Date and time are read once here, so the lookup below and the inserted row share the
		' same key, which is precise to the second.
		wDataEvento = VB6Methods.Format6(Today, "yyyymmdd", 0, 0)
		wHoraEvento = VB6Methods.Format6(TimeOfDay, "hhmmss", 0, 0)
		' Pads the inscription on the right with zeros and cuts it to 14 characters: "12345678"
		' becomes "12345678000000", and a longer value loses its tail.
		wInscr = Left(pNrInscr & VB6Methods.String6(14, "0"), 14)

		Dim wSeqEvento As Integer = 0
		' With no event code nothing is read or written, and the ID is returned with sequence
		' 00000.
		If pEvento <> "" Then
			' Groups are 1, 2 or 3 by the code lists below; a code found in none of them is stored
			' with group 0.
			If pEvento = "S-1000" Then
				wGrupoEvento = 1
			ElseIf pEvento = "S-1005" Or pEvento = "S-1010" Or pEvento = "S-1020" Or pEvento = "S-1030" Or pEvento = "S-1035" Or pEvento = "S-1040" Or pEvento = "S-1050" Or pEvento = "S-1060" Or pEvento = "S-1065" Or pEvento = "S-1070" Or pEvento = "S-1080" Then
				wGrupoEvento = 1
			ElseIf pEvento = "S-2100" Or pEvento = "S-2190" Or pEvento = "S-2200" Or pEvento = "S-2300" Or pEvento = "S-2205" Or pEvento = "S-2206" Or pEvento = "S-2306" Or pEvento = "S-2210" Or pEvento = "S-2220" Or pEvento = "S-2221" Or pEvento = "S-2230" Or pEvento = "S-2231" Or pEvento = "S-3000" Or pEvento = "S-2240" Or pEvento = "S-2241" Or pEvento = "S-2245" Or pEvento = "S-2250" Or pEvento = "S-2260" Or pEvento = "S-2298" Or pEvento = "S-2299" Or pEvento = "S-2399" Or pEvento = "S-2400" Or pEvento = "S-2260" Or pEvento = "S-2405" Or pEvento = "S-2410" Or pEvento = "S-2016" Or pEvento = "S-2418" Or pEvento = "S-2420" Then
				wGrupoEvento = 2
			ElseIf pEvento = "S-1200" Or pEvento = "S-1202" Or pEvento = "S-1207" Or pEvento = "S-1210" Or pEvento = "S-1250" Or pEvento = "S-1260" Or pEvento = "S-1270" Or pEvento = "S-1280" Or pEvento = "S-1295" Or pEvento = "S-1298" Or pEvento = "S-1299" Or pEvento = "S-1300" Then
				wGrupoEvento = 3
			End If
			wSql = ""
			wSql = wSql & " SELECT * FROM ESO_EVENTO_CONTROLE "
			' Only IDs issued for the same inscription in the same second matter; descending
			' NrSeql puts the latest sequence first.
			wSql = wSql & " WHERE IdEvento='ID'"
			wSql = wSql & " AND TpInscr=" & CStr(pTpInscr)
			wSql = wSql & " AND NrInscr='" & Replace(wInscr, "'", "''") & "'"
			wSql = wSql & " AND DtEvento='" & wDataEvento & "'"
			wSql = wSql & " AND HrEvento='" & wHoraEvento & "'"
			wSql = wSql & " ORDER BY NrSeql DESC "
			rsGetEvt = CR77LibLogin.HSIS.BDConexao.Execute(wSql, , 0)
			If rsGetEvt.EOF Then
				' The first ID in a second gets sequence 0; later ones get the highest stored
				' sequence plus 1, so a stored 4 leads to 5.
				wSeqEvento = 0
			Else
				' Prefixing 0 turns a null into "0" and a value such as 4 into "04", and CInt
				' reads both as numbers.
				wSeqEvento = CInt(0 & rsGetEvt.Fields("NrSeql").Value)
				wSeqEvento = wSeqEvento + 1
			End If
			wSql = ""
			wSql = wSql & " INSERT INTO ESO_EVENTO_CONTROLE "
			wSql = wSql & " (IdEvento, TpInscr, NrInscr, DtEvento, HrEvento, NrSeql, Evento, GrupoEvento, IdChave) "
			wSql = wSql & " VALUES ( "
			wSql = wSql & " 'ID', "
			wSql = wSql & CStr(pTpInscr) & ", "
			wSql = wSql & " '" & Replace(wInscr, "'", "''") & "', "
			wSql = wSql & " '" & wDataEvento & "', "
			wSql = wSql & " '" & wHoraEvento & "', "
			wSql = wSql & CStr(wSeqEvento) & ", "
			wSql = wSql & " '" & Replace(pEvento, "'", "''") & "', "
			wSql = wSql & CStr(wGrupoEvento) & ", "
			' IdChave holds the same string the function returns, so the stored key matches the
			' ID.
			wSql = wSql & " '" & "ID" & pTpInscr & Replace(wInscr, "'", "''") & wDataEvento & wHoraEvento & VB6Methods.Format6(wSeqEvento, "00000", 0, 0) & "') "
			CR77LibLogin.HSIS.BDConexao.Execute(wSql)
		End If
		' Layout is "ID", the inscription type, 14 inscription characters, the date as yyyymmdd,
		' the time as hhmmss and a five-digit sequence, so sequence 7 ends in 00007. With an event
		' code, this line runs only after the insert succeeded.
		CR_f77GetIdEvento = "ID" & pTpInscr & wInscr & wDataEvento & wHoraEvento & VB6Methods.Format6(wSeqEvento, "00000", 0, 0)
CR_Fim:
		If Not (rsGetEvt Is Nothing) Then
			rsGetEvt.Close()
		End If
		rsGetEvt = Nothing
		Exit Function
CR_Erro_Rotina:
		' Any error, including a failed insert, gives an empty ID, so callers must treat "" as
		' failure.
		CR_f77GetIdEvento = ""
		Resume CR_Fim
	End Function

	''' <summary>
	''' Marks the event as generated for the current company and adds a log row; when no control row
	''' exists yet, it creates both.
	''' </summary>
	Function CR_f77CtrGerEventoSet(ByVal pCodEvento As String) As Boolean
		Dim rsGetEventossolrev As ADODB.Recordset = Nothing
		Dim wSql As String = ""
		Dim wDataEvento As Date
		Dim wHoraEvento As String = ""
		On Error GoTo CR_Erro_Rotina

		' The table check runs once per instance, and its result is cached for this method and
		' CR_f77CtrGerEventoAlt.
		If Not mvarVerExisteCtrlGerEvt Then
			If CR77Lib.oModObj.CR_f77ExisteColunaTabela("ESO_CONTRL_GER_EVENTOS", "*") Then
				mvarTabExisteCtrlGerEvt = True
			Else
				mvarTabExisteCtrlGerEvt = False
			End If
			mvarVerExisteCtrlGerEvt = True
		End If

		' Without the control table the call counts as success, so generation is not blocked.
		If mvarTabExisteCtrlGerEvt = False Then
			CR_f77CtrGerEventoSet = True
			Exit Function
		End If

		' These flags tell the error handler which log insert failed, and wSeqLogEvento is the
		' NrSeqLog it retries with.
		Dim wErroGrav As Short = Nothing
		Dim wErroLogGrav As Short = Nothing
		Dim wSeqLogEvento As Integer
		wErroGrav = 0
		wErroLogGrav = 0
		wSeqLogEvento = 1
		wDataEvento = VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0)
		wHoraEvento = VB6Methods.Format6(TimeOfDay, "hh:mm:ss", 0, 0)


		wSql = "SELECT * FROM ESO_CONTRL_GER_EVENTOS "
		wSql = wSql & " WHERE CodEmpresa='" & Replace(mvarCodEmpresa, "'", "''") & "'"
		wSql = wSql & " AND CodEvento='" & Replace(pCodEvento, "'", "''") & "'"

		rsGetEventossolrev = CR77LibLogin.HSIS.BDConexao.Execute(wSql, , 0)
		' When no control row exists yet, control jumps to create it and its log row.
		If rsGetEventossolrev.EOF Then
			GoTo CR_Add_ESO_CONTRL_GER_EVENTOS
		Else
			' Only the first matching row is updated, keyed by its own MesCompet; NrSeqExecucao is
			' reset to 1.
			wSql = "UPDATE ESO_CONTRL_GER_EVENTOS"
			wSql = wSql & " SET Situacao = 1,"
			wSql = wSql & " DtExecucao = " & CR77Lib.oLib.CR_FormatDataEdit(wDataEvento, mvarTipoBanco, "") & ","
			wSql = wSql & " HrExecucao = '" & wHoraEvento & "', "
			wSql = wSql & " NrSeqExecucao = 1, "
			wSql = wSql & " CodUsuario = " & "'" & Replace(CR77LibLogin.HSIS.UsrNome, "'", "''") & "'"
			wSql = wSql & " WHERE CodEmpresa = " & "'" & rsGetEventossolrev.Fields("CodEmpresa").Value & "'"
			wSql = wSql & " AND CodEvento = " & "'" & rsGetEventossolrev.Fields("CodEvento").Value & "'"
			wSql = wSql & " AND MesCompet = " & rsGetEventossolrev.Fields("MesCompet").Value
			CR77LibLogin.HSIS.BDConexao.Execute(wSql)
		End If

' Log values come from the control row as it was read before the update, with Situacao forced to 1
' and today's execution date and time.
CR_Add_ESO_CONTRL_GER_EVENTOS_LOG:
		wSql = "INSERT INTO ESO_CONTRL_GER_EVENTOS_LOG "
		wSql = wSql & " (CodEmpresa, CodEvento, MesCompet, DtEvento, HrEvento, NrSeq, Situacao, DtExecucao, HrExecucao, NrSeqLog, CodUsuario) "
		wSql = wSql & " VALUES ( "

		wSql = wSql & "'" & rsGetEventossolrev.Fields("CodEmpresa").Value & "', "
		wSql = wSql & "'" & rsGetEventossolrev.Fields("CodEvento").Value & "', "
		wSql = wSql & rsGetEventossolrev.Fields("MesCompet").Value & ","
		wSql = wSql & CR77Lib.oLib.CR_FormatDataEdit(rsGetEventossolrev.Fields("DtEvento").Value, mvarTipoBanco, "") & ","
		wSql = wSql & "'" & rsGetEventossolrev.Fields("HrEvento").Value & "',"
		wSql = wSql & rsGetEventossolrev.Fields("NrSeq").Value & ", "
		wSql = wSql & "1,"
		wSql = wSql & CR77Lib.oLib.CR_FormatDataEdit(wDataEvento, mvarTipoBanco, "") & ","
		wSql = wSql & "'" & wHoraEvento & "', "
		wSql = wSql & CStr(wSeqLogEvento) & ","
		wSql = wSql & "'" & Replace(CR77LibLogin.HSIS.UsrNome, "'", "''") & "')"
		' wErroGrav is 1 only while this insert runs, so an error here retries the insert with the
		' next NrSeqLog: if sequence 1 already exists, the retry uses 2.
		wErroGrav = 1
		CR77LibLogin.HSIS.BDConexao.Execute(wSql)
		wErroGrav = 0
		CR_f77CtrGerEventoSet = True
		' Skips the insert block below, which only the new-row path uses.
		GoTo CR_Set_Fim

' The new control row gets MesCompet 0, NrSeq 1 and Situacao 1, and today as both event and
' execution date.
CR_Add_ESO_CONTRL_GER_EVENTOS:
		wSql = " INSERT INTO ESO_CONTRL_GER_EVENTOS "
		wSql = wSql & " (CodEmpresa, CodEvento, MesCompet, DtEvento, HrEvento, NrSeq, Situacao, DtExecucao, HrExecucao, NrSeqExecucao, CodUsuario) "
		wSql = wSql & " VALUES ( "
		wSql = wSql & "'" & Replace(mvarCodEmpresa, "'", "''") & "',"
		wSql = wSql & "'" & Replace(pCodEvento, "'", "''") & "',"
		wSql = wSql & "0, "
		wSql = wSql & CR77Lib.oLib.CR_FormatDataEdit(wDataEvento, mvarTipoBanco, "") & ", "
		wSql = wSql & "'" & wHoraEvento & "', "
		wSql = wSql & "1, "
		wSql = wSql & "1,"
		wSql = wSql & CR77Lib.oLib.CR_FormatDataEdit(wDataEvento, mvarTipoBanco, "") & ", "
		wSql = wSql & "'" & wHoraEvento & "', "
		wSql = wSql & CStr(wSeqLogEvento) & ","
		wSql = wSql & "'" & Replace(CR77LibLogin.HSIS.UsrNome, "'", "''") & "')"
		CR77LibLogin.HSIS.BDConexao.Execute(wSql)

CR_Add_ESO_CONTRL_GER_EVENTOS_LOG_GER:
		wSql = "INSERT INTO ESO_CONTRL_GER_EVENTOS_LOG "
		wSql = wSql & " (CodEmpresa, CodEvento, MesCompet, DtEvento, HrEvento, NrSeq, Situacao, DtExecucao, HrExecucao, NrSeqLog, CodUsuario) "
		wSql = wSql & " VALUES ( "
		wSql = wSql & "'" & Replace(mvarCodEmpresa, "'", "''") & "', "
		wSql = wSql & "'" & Replace(pCodEvento, "'", "''") & "', "
		wSql = wSql & "0,"
		wSql = wSql & CR77Lib.oLib.CR_FormatDataEdit(wDataEvento, mvarTipoBanco, "") & ","
		wSql = wSql & "'" & wHoraEvento & "',"
		wSql = wSql & "1, "
		wSql = wSql & "1,"
		wSql = wSql & CR77Lib.oLib.CR_FormatDataEdit(wDataEvento, mvarTipoBanco, "") & ","
		wSql = wSql & "'" & wHoraEvento & "', "
		wSql = wSql & CStr(wSeqLogEvento) & ","
		wSql = wSql & "'" & Replace(CR77LibLogin.HSIS.UsrNome, "'", "''") & "')"
		' This insert follows the same retry rule as the log insert above, signalled through
		' wErroLogGrav.
		wErroLogGrav = 1
		CR77LibLogin.HSIS.BDConexao.Execute(wSql)
		wErroLogGrav = 0
		CR_f77CtrGerEventoSet = True

CR_Set_Fim:
		If Not (rsGetEventossolrev Is Nothing) Then
			rsGetEventossolrev.Close()
		End If
		rsGetEventossolrev = Nothing
		Exit Function
CR_Erro_Rotina:
		' Log inserts are retried until the sequence reaches 100; any other error, or reaching the
		' limit, returns False.
		If wSeqLogEvento < 100 Then
			If wErroGrav = 1 Then
				wSeqLogEvento = wSeqLogEvento + 1
				Resume CR_Add_ESO_CONTRL_GER_EVENTOS_LOG
			End If
			If wErroLogGrav = 1 Then
				wSeqLogEvento = wSeqLogEvento + 1
				Resume CR_Add_ESO_CONTRL_GER_EVENTOS_LOG_GER
			End If
		End If
		CR_f77CtrGerEventoSet = False
		Resume CR_Set_Fim
	End Function

	''' <summary>
	''' Marks the event as pending (Situacao 0) under MesCompet 0. It inserts the control row or
	''' resets an existing one to today's date and time, with NrSeq 1.
	''' </summary>
	Function CR_f77CtrGerEventoAlt(ByVal pCodEvento As String) As Boolean
		Dim rsGetEventossol As ADODB.Recordset = Nothing
		Dim wSql As String = ""
		Dim wDataEvento As Date
		Dim wHoraEvento As String = ""
		On Error GoTo CR_Erro_Rotina

		If Not mvarVerExisteCtrlGerEvt Then
			If CR77Lib.oModObj.CR_f77ExisteColunaTabela("ESO_CONTRL_GER_EVENTOS", "*") Then
				mvarTabExisteCtrlGerEvt = True
			Else
				mvarTabExisteCtrlGerEvt = False
			End If
			mvarVerExisteCtrlGerEvt = True
		End If

		' Without the control table this returns True and writes nothing.
		If mvarTabExisteCtrlGerEvt = False Then
			CR_f77CtrGerEventoAlt = True
		Else
			Dim wSeqLogEvento As Integer = 1

			wDataEvento = VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0)
			wHoraEvento = VB6Methods.Format6(TimeOfDay, "hh:mm:ss", 0, 0)
			' The competence month is always 0 here, so only the row for month 0 is touched.
			Dim wMesCOmpet As Integer = 0
			wSql = "SELECT * FROM ESO_CONTRL_GER_EVENTOS "
			wSql = wSql & " WHERE CodEmpresa='" & Replace(mvarCodEmpresa, "'", "''") & "'"
			wSql = wSql & " AND CodEvento='" & Replace(pCodEvento, "'", "''") & "'"
			wSql = wSql & " AND MesCompet= " & CStr(wMesCOmpet)
			rsGetEventossol = CR77LibLogin.HSIS.BDConexao.Execute(wSql, , 0)
			If rsGetEventossol.EOF Then
				wSql = " INSERT INTO ESO_CONTRL_GER_EVENTOS "
				wSql = wSql & " (CodEmpresa, CodEvento, MesCompet, DtEvento, HrEvento, NrSeq, Situacao) "
				wSql = wSql & " VALUES ( "
				wSql = wSql & "'" & Replace(mvarCodEmpresa, "'", "''") & "',"
				wSql = wSql & "'" & Replace(pCodEvento, "'", "''") & "',"
				wSql = wSql & CStr(wMesCOmpet) & ", "
				wSql = wSql & CR77Lib.oLib.CR_FormatDataEdit(wDataEvento, mvarTipoBanco, "") & ", "
				wSql = wSql & "'" & wHoraEvento & "', "
				wSql = wSql & CStr(wSeqLogEvento) & ", "
				wSql = wSql & "0)"
			Else
				wSql = "UPDATE ESO_CONTRL_GER_EVENTOS"
				wSql = wSql & " SET DtEvento = " & CR77Lib.oLib.CR_FormatDataEdit(wDataEvento, mvarTipoBanco, "") & ","
				wSql = wSql & " HrEvento = '" & wHoraEvento & "',"
				wSql = wSql & " NrSeq = " & CStr(wSeqLogEvento) & ", "
				wSql = wSql & " Situacao = 0"
				wSql = wSql & " WHERE CodEmpresa = " & "'" & Replace(mvarCodEmpresa, "'", "''") & "'"
				wSql = wSql & " AND CodEvento = " & "'" & Replace(pCodEvento, "'", "''") & "'"
				wSql = wSql & " AND MesCompet = " & CStr(wMesCOmpet)
			End If
			' One Execute runs whichever statement was built; if it fails, the function returns
			' False.
			CR77LibLogin.HSIS.BDConexao.Execute(wSql)
			CR_f77CtrGerEventoAlt = True
		End If
CR_Fim:
		If Not (rsGetEventossol Is Nothing) Then
			rsGetEventossol.Close()
		End If
		rsGetEventossol = Nothing
		Exit Function
CR_Erro_Rotina:
		CR_f77CtrGerEventoAlt = False
		Resume CR_Fim
	End Function

	''' <summary>
	''' An unknown code gives "", and a null denomination raises a conversion error that the handler
	''' also turns into "".
	''' </summary>
	Function CR_f77GetNomeCResultado(ByVal pEmp As String, ByVal pCodCResultado As String) As String
		Dim rsCCResultado As ADODB.Recordset = Nothing
		Dim wSql As String = ""
		On Error GoTo CR_Erro_Rotina

		wSql = "SELECT * FROM CENTRO_RESULTADO "
		wSql = wSql & " WHERE crsCodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
		wSql = wSql & " AND crsCodCentroResultado = '" & Replace(pCodCResultado, "'", "''") & "'"
		rsCCResultado = CR77LibLogin.HSIS.BDConexao.Execute(wSql, , 0)
		If rsCCResultado.EOF Then
			CR_f77GetNomeCResultado = ""
		Else
			CR_f77GetNomeCResultado = rsCCResultado.Fields("crsDenominacao").Value
		End If
CR_Fim:
		If Not (rsCCResultado Is Nothing) Then
			rsCCResultado.Close()
		End If
		rsCCResultado = Nothing
		Exit Function
CR_Erro_Rotina:
		CR_f77GetNomeCResultado = ""
		Resume CR_Fim
	End Function

	''' <summary>
	''' Returns the branch name for a company and branch number; it gives an empty string when no
	''' row matches or when any error occurs.
	''' </summary>
	Function CR_f77GetNomeFilial(ByVal pCodEmpresa As String, ByVal pNroFilial As Short) As String
		Dim rsFilial As ADODB.Recordset = Nothing
		Dim wSQL As String = ""
		On Error GoTo CR_Erro_Resgate

		CR_f77GetNomeFilial = ""
		wSQL = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "' "
		wSQL = wSQL & " AND filNroFilial = " & CStr(pNroFilial)
		rsFilial = CR77LibLogin.HSIS.BDConexao.Execute(wSQL, , 0)
		If rsFilial.EOF Then
			CR_f77GetNomeFilial = ""
		Else
			CR_f77GetNomeFilial = rsFilial.Fields("filNomeFilial").Value
		End If
CR_Fim:
		If Not (rsFilial Is Nothing) Then
			rsFilial.Close()
		End If
		rsFilial = Nothing
		Exit Function
CR_Erro_Resgate:
		CR_f77GetNomeFilial = ""
		Resume CR_Fim
	End Function

	''' <summary>
	''' Errors are skipped rather than raised, so a failed query never reaches the caller as an
	''' exception.
	''' </summary>
	Function CR_f77GetNomeGrupamento(ByVal pEmp As String, ByVal pCodGrupo As Short, ByVal pCodSubGrupo As Short) As String
		Dim rsGrup As ADODB.Recordset = Nothing
		Dim wSql As String
		wSql = ""
		On Error Resume Next

		wSql = "SELECT * FROM GRUPAMENTO"
		wSql = wSql & " WHERE gsgCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
		wSql = wSql & " AND gsgCodGrupo = " & CStr(pCodGrupo)
		wSql = wSql & " AND gsgCodSubGrupo = " & CStr(pCodSubGrupo)
		rsGrup = CR77LibLogin.HSIS.BDConexao.Execute(wSql, , 0)
		If rsGrup.EOF Then
			CR_f77GetNomeGrupamento = ""
		Else
			CR_f77GetNomeGrupamento = rsGrup.Fields("gsgDenomGrupamento").Value
		End If
		If Not (rsGrup Is Nothing) Then
			rsGrup.Close()
		End If
		rsGrup = Nothing
	End Function

	''' <summary>
	''' Returns gsgReserva for a group and subgroup; CR_f77GetExprGrupamento reads the same column
	''' by grupamento code.
	''' </summary>
	Function CR_f77GetExprMatGrupamento(ByVal pEmp As String, ByVal pCodGrupo As Short, ByVal pCodSubGrupo As Short) As String
		Dim rsGrup As ADODB.Recordset = Nothing
		Dim wSql As String
		wSql = ""
		On Error Resume Next

		wSql = "SELECT * FROM GRUPAMENTO"
		wSql = wSql & " WHERE gsgCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
		wSql = wSql & " AND gsgCodGrupo = " & CStr(pCodGrupo)
		wSql = wSql & " AND gsgCodSubGrupo = " & CStr(pCodSubGrupo)
		rsGrup = CR77LibLogin.HSIS.BDConexao.Execute(wSql, , 0)
		If rsGrup.EOF Then
			CR_f77GetExprMatGrupamento = ""
		Else
			CR_f77GetExprMatGrupamento = rsGrup.Fields("gsgReserva").Value
		End If
		If Not (rsGrup Is Nothing) Then
			rsGrup.Close()
		End If
		rsGrup = Nothing
	End Function

	''' <summary>
	''' Looks up gsgReserva by group and the text grupamento code instead of a subgroup number;
	''' errors are skipped as in the two functions above.
	''' </summary>
	Function CR_f77GetExprGrupamento(ByVal pEmp As String, ByVal pCodGrupo As Short, ByVal pCodGrupamento As String) As String
		Dim rsGrup As ADODB.Recordset = Nothing
		Dim wSql As String
		wSql = ""
		On Error Resume Next

		wSql = "SELECT * FROM GRUPAMENTO"
		wSql = wSql & " WHERE gsgCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
		wSql = wSql & " AND gsgCodGrupo = " & CStr(pCodGrupo)
		wSql = wSql & " AND gsgCodGrupamento = '" & Replace(pCodGrupamento, "'", "''") & "'"
		rsGrup = CR77LibLogin.HSIS.BDConexao.Execute(wSql, , 0)
		If rsGrup.EOF Then
			CR_f77GetExprGrupamento = ""
		Else
			CR_f77GetExprGrupamento = rsGrup.Fields("gsgReserva").Value
		End If
		If Not (rsGrup Is Nothing) Then
			rsGrup.Close()
		End If
		rsGrup = Nothing
	End Function
End Class
