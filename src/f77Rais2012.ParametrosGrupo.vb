' Loads the current company's group parameters into form-level string fields and provides small
' helpers for the RAIS generation form. fPesqParGrp first blanks every grp/gpr field. It then
' reads PARAMETRO_GRPS rows for sequence numbers 20 to 68 and routes each row, by its sequence
' number, into one field. fVerAfast compares a month with the dates on oRais. The two checkbox
' handlers stop chkGlobal and chkProcUnif from being checked at the same time.
Imports VBLibrary

Partial Friend Class f77Rais2012
	Inherits VBLibrary.VB6Form
	
''' <summary>
''' Returns 0 on success and -1 when the error handler gives up. pCodGRPS is passed ByRef but is
''' only read. Fields whose sequence has no row stay "".
''' </summary>
Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short
	On Error GoTo TrataErro
	
	Dim oParGRP As ADODB.Recordset
	
	fPesqParGrp = 0
	
	' Without this reset, a sequence number absent from the table would keep the value left by an
	' earlier call.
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
	' Single quotes in the company code are doubled so the string literal stays well formed;
	' pCodGRPS is numeric and is concatenated directly.
	Sql = Sql & " parGrpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
	Sql = Sql & " AND parGrpCodGRPS = " & CStr(pCodGRPS)
	' The exclusive bounds select sequences 20 to 68. Values 25 to 28 and 30 to 49 are fetched but
	' fall into Case Else and are ignored.
	Sql = Sql & " AND (parGrpNroSequencial > 19" & " AND parGrpNroSequencial < 69)"
	
	oParGRP = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
	Do While Not oParGRP.EOF
		' Each sequence number maps to exactly one field. If a sequence appears more than once in
		' the result, the later row overwrites the earlier one.
		Select Case oParGRP.Fields("parGrpNroSequencial").Value
			Case 20
				' DBNull becomes "" and any other value is trimmed; all cases below follow this
				' pattern.
				grpNatJurid = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 21
				grpAtivEcon = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 22
				grpNroProp = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 23
				grpMesDtBase = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 24
				' Sequences 24 and 29 are also upper-cased, so " s " is stored as "S".
				grpPag13Sal = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(oParGRP.Fields("parGrpConteudoParametro").Value)))
			Case 29
				grpPartPAT = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(oParGRP.Fields("parGrpConteudoParametro").Value)))
			Case 50
				grpVinc5SM = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 51
				grpVincAc5SM = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 52
				grpPorcServProp = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 53
				grpPorcAdmCozinha = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 54
				grpPorcRefConv = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 55
				grpPorcRefTransp = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 56
				grpPorcCestaAlim = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 57
				grpPorcAlimConv = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 58
				grpIndEncer = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 59
				grpDtEncerr = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
				' Only text that parses as a date is kept; any other non-empty value is replaced
				' with "".
				If grpDtEncerr <> "" Then
					If Not VB6Methods.IsDate6(grpDtEncerr) Then
						' Pode conter o código do motivo de Encerramento (mov.GRPS)
						grpDtEncerr = ""
					End If
				End If
			Case 60
				' CNPJ rows (60, 62, 64, 66) keep only the first 14 characters after trimming.
				' Their paired value rows keep their full length.
				grpCNPJSindPatrContrAssoc = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Microsoft.VisualBasic.Left(Trim(oParGRP.Fields("parGrpConteudoParametro").Value), 14))
			Case 61
				gprValorSindPatrContrAssoc = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 62
				gprCNPJSindPatrContrSind = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Microsoft.VisualBasic.Left(Trim(oParGRP.Fields("parGrpConteudoParametro").Value), 14))
			Case 63
				gprValorSindPatrContrSind = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 64
				gprCNPJSindPatrContrAssist = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Microsoft.VisualBasic.Left(Trim(oParGRP.Fields("parGrpConteudoParametro").Value), 14))
			Case 65
				gprValorSindPatrContrAssist = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 66
				gprCNPJSindPatrContrConfed = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Microsoft.VisualBasic.Left(Trim(oParGRP.Fields("parGrpConteudoParametro").Value), 14))
			Case 67
				gprValorSindPatrContrConfed = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case 68
				gprAtividade = If(IsDBNull(oParGRP.Fields("parGrpConteudoParametro").Value), "", Trim(oParGRP.Fields("parGrpConteudoParametro").Value))
			Case Else
		End Select
		oParGRP.MoveNext()
	Loop 
	
' Reached both on normal completion and through Resume TrataSaida. On Error Resume Next stops a
' failing Close from re-entering the handler.
TrataSaida: 
	On Error Resume Next
	If Not oParGRP Is Nothing Then
		oParGRP.Close()
	End If
	oParGRP = Nothing
	Exit Function
	
TrataErro: 
	' Retry re-runs the failing statement and Ignore continues after it. Any other answer sets the
	' result to -1 and jumps to cleanup.
	Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Guia Previdência")
		Case vbRetry
			Resume 
		Case vbIgnore
			Resume Next
	End Select
	fPesqParGrp = -1
	Resume TrataSaida
	
End Function

''' <summary>
''' Returns True when pMes equals the month in characters 3 and 4 of any of the three leave start or
''' end dates, which fits DDMMYYYY text. For example, "15032012" with pMes 3 gives Val("03") = 3, so
''' the result is True. A blank or short date yields Val("") = 0, so it cannot match any month from
''' 1 to 12.
''' </summary>
Private Function fVerAfast(ByVal pMes As Short) As Boolean
	fVerAfast = False
	
	If Val(Mid(oRais.DtIniAf1, 3, 2)) = pMes Then
		fVerAfast = True
	ElseIf Val(Mid(oRais.DtIniAf2, 3, 2)) = pMes Then 
		fVerAfast = True
	ElseIf Val(Mid(oRais.DtIniAf3, 3, 2)) = pMes Then 
		fVerAfast = True
	ElseIf Val(Mid(oRais.DtFimAf1, 3, 2)) = pMes Then 
		fVerAfast = True
	ElseIf Val(Mid(oRais.DtFimAf2, 3, 2)) = pMes Then 
		fVerAfast = True
	ElseIf Val(Mid(oRais.DtFimAf3, 3, 2)) = pMes Then 
		fVerAfast = True
	End If
End Function

	''' <summary>
	''' Both handlers enforce the same rule: after message 561, the box just clicked is unchecked
	''' whenever the other box is already checked.
	''' </summary>
	Private Sub chkGlobal_Click() Handles chkGlobal.Click
		If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked) AndAlso (chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked) Then
			CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
			chkGlobal.Value = VBRUN.CheckBoxConstants.vbUnchecked
		End If
	End Sub
	
	Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
		If (chkProcUnif.Value = VBRUN.CheckBoxConstants.vbChecked) AndAlso (chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked) Then
			CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
			chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked
		End If
	End Sub
End Class
