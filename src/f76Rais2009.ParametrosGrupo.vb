' Loads group parameters for the RAIS generation form and keeps two of its checkboxes apart.
' fPesqParGrp queries PARAMETRO_GRPS for the company in sCodEmp and a given GRPS code, then copies
' each row's content into a form-level grp/gpr field picked by the row's sequence number. Those
' fields hold valid data only after it has run. fVerAfast compares a month with the start and end
' dates DtIniAf1..3 and DtFimAf1..3 on oRais. The two Click handlers stop chkGlobal and
' chkProcUnif from both being checked.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Rais2009
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Returns 0 when the rows are read and closed normally. It returns -1 when the error handler
	''' gives up, and then some fields may already be filled while others are still empty.
	''' </summary>
	Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short
		
		On Error GoTo ErrorHandler
		
		'** Objetivo   : Pesquisar os parâmetros em PARAMETRO_GRPS referentes ao arquivo GRP0007-Guia Previdencia
		
		fPesqParGrp = 0
		
		' Every field is cleared first so that no value from an earlier call survives. A sequence
		' number with no row, or with a NULL content, is left as an empty string.
		grpNatJurid = ""
		grpAtivEcon = ""
		grpNroProp = ""
		grpMesDtBase = ""
		grpPag13Sal = ""
		grpPartPAT = ""
		grpVinc5SM = ""
		grpVincAc5SM = ""
		grpPorcServProp = ""
		grpPorcAdmCozinha = ""
		grpPorcRefConv = ""
		grpPorcRefTransp = ""
		grpPorcCestaAlim = ""
		grpPorcAlimConv = ""
		grpIndEncer = ""
		grpDtEncerr = ""
		grpCNPJSindPatrContrAssoc = ""
		gprValorSindPatrContrAssoc = ""
		gprCNPJSindPatrContrSind = ""
		gprValorSindPatrContrSind = ""
		gprCNPJSindPatrContrAssist = ""
		gprValorSindPatrContrAssist = ""
		gprCNPJSindPatrContrConfed = ""
		gprValorSindPatrContrConfed = ""
		gprAtividade = ""
		
		Sql = "SELECT * FROM PARAMETRO_GRPS WHERE"
		' Single quotes are doubled so the company code stays inside its SQL literal. pCodGRPS is
		' numeric, so it is joined in directly.
		Sql = Sql & " parGrpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Sql = Sql & " AND parGrpCodGRPS = " & CStr(pCodGRPS)
		' The bounds are exclusive, so this selects sequence numbers 20 through 68. Rows numbered
		' 25–28 and 30–49 fall in that range but have no Case below, so they are read and ignored.
		Sql = Sql & " AND (parGrpNroSequencial > 19" &  _
		" AND parGrpNroSequencial < 69)"
		
		Dim RecPGrp As ADODB.Recordset
		RecPGrp = HSIS.BDConexao.Execute(Sql)
		
		Do While Not RecPGrp.EOF
			Select Case RecPGrp.Fields("parGrpNroSequencial").Value
				Case 20
					grpNatJurid = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 21
					grpAtivEcon = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 22
					grpNroProp = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 23
					grpMesDtBase = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 24
					' Sequences 24 and 29 are the only values that are upper-cased as well as
					' trimmed.
					grpPag13Sal = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(RecPGrp.Fields("parGrpConteudoParametro").Value)))
				Case 29
					grpPartPAT = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(RecPGrp.Fields("parGrpConteudoParametro").Value)))
				Case 50
					grpVinc5SM = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 51
					grpVincAc5SM = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 52
					grpPorcServProp = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 53
					grpPorcAdmCozinha = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 54
					grpPorcRefConv = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 55
					grpPorcRefTransp = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 56
					grpPorcCestaAlim = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 57
					grpPorcAlimConv = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 58
					grpIndEncer = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 59
					grpDtEncerr = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
					' A non-empty value that IsDate6 rejects is blanked, so an invalid date is
					' treated the same as no date.
					If grpDtEncerr <> "" Then
						If Not VBLibrary.VB6Methods.IsDate6(grpDtEncerr) Then
							grpDtEncerr = ""
						End If
					End If
				Case 60
					' The CNPJ fields (60, 62, 64, 66) keep at most the first 14 characters after
					' trimming. For example, a 16-character value loses its last 2 characters.
					grpCNPJSindPatrContrAssoc = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(RecPGrp.Fields("parGrpConteudoParametro").Value), 14))
				Case 61
					gprValorSindPatrContrAssoc = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 62
					gprCNPJSindPatrContrSind = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(RecPGrp.Fields("parGrpConteudoParametro").Value), 14))
				Case 63
					gprValorSindPatrContrSind = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 64
					gprCNPJSindPatrContrAssist = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(RecPGrp.Fields("parGrpConteudoParametro").Value), 14))
				Case 65
					gprValorSindPatrContrAssist = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 66
					gprCNPJSindPatrContrConfed = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(RecPGrp.Fields("parGrpConteudoParametro").Value), 14))
				Case 67
					gprValorSindPatrContrConfed = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
				Case 68
					gprAtividade = If(IsDBNull(RecPGrp.Fields("parGrpConteudoParametro").Value), "", Trim(RecPGrp.Fields("parGrpConteudoParametro").Value))
			End Select
			RecPGrp.MoveNext()
		Loop 
		
' Both a normal finish and the error path close the recordset here; RecPGrp is Nothing if the error
' came before Execute returned.
NaoAchou: 
		If Not RecPGrp Is Nothing Then
			RecPGrp.Close()
		End If
		RecPGrp = Nothing
		
		Exit Function
		
ErrorHandler: 
		' CR_TrataErros decides how to go on: 4 retries the failing statement, 5 continues after
		' it, and any other result returns -1 through the cleanup label.
		Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração Rais: Parâm. Guia Previdência")
			Case 4 : 
				Resume 
			Case 5 : 
				Resume Next
		End Select
		fPesqParGrp = - 1
		Resume NaoAchou
	End Function
	
	''' <summary>
	''' Characters 3–4 of each date are read as the month. For example, "15032009" gives "03", which
	''' is 3. Val of an empty or short date gives 0, so unset dates match only pMes = 0. Start dates
	''' 1–3 are checked first, then end dates 1–3, and the first match returns True.
	''' </summary>
	Private Function fVerAfast(ByVal pMes As Short) As Boolean
		
		fVerAfast = False
		If Val(VB.Mid(oRais.DtIniAf1, 3, 2)) = pMes Then
			fVerAfast = True
		ElseIf Val(VB.Mid(oRais.DtIniAf2, 3, 2)) = pMes Then 
			fVerAfast = True
		ElseIf Val(VB.Mid(oRais.DtIniAf3, 3, 2)) = pMes Then 
			fVerAfast = True
		ElseIf Val(VB.Mid(oRais.DtFimAf1, 3, 2)) = pMes Then 
			fVerAfast = True
		ElseIf Val(VB.Mid(oRais.DtFimAf2, 3, 2)) = pMes Then 
			fVerAfast = True
		ElseIf Val(VB.Mid(oRais.DtFimAf3, 3, 2)) = pMes Then 
			fVerAfast = True
		End If
		
	End Function
	
	Private Sub chkGlobal_Click() Handles chkGlobal.Click
		
		' When this box is checked while chkProcUnif is already checked, message 561 is shown and
		' this box is unchecked again, so the other box's state wins.
		If chkGlobal.Value = 1 And chkProcUnif.Value = 1 Then
			oErr.CR_Msg((561), 16, "Crítica")
			chkGlobal.Value = 0
			Exit Sub
		End If
		
	End Sub
	
	Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
		
		' This mirrors chkGlobal_Click: the box just clicked is the one that gets reset.
		If chkProcUnif.Value = 1 And chkGlobal.Value = 1 Then
			oErr.CR_Msg((561), 16, "Crítica")
			chkProcUnif.Value = 0
			Exit Sub
		End If
		
	End Sub
End Class
