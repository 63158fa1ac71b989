' Loads the group parameters of the social security guide for the current company into form fields
' that other code reads, and checks the absence dates of the current record against a month.
' fPesqParGrp first blanks all of those fields, then fills the ones whose sequence number comes
' back from PARAMETRO_GRPS. So callers must run it before reading the fields. The two checkbox
' handlers keep chkGlobal and chkProcUnif from both being checked.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VBRUN
Partial Friend Class f77Rais2014
	Inherits VBLibrary.VB6Form
	
	
	''' <summary>
	''' Returns 0 on success, because Short defaults to zero, and -1 when an error is neither
	''' retried nor ignored.
	''' </summary>
	Private Function fPesqParGrp(ByRef pCodGRPS As Short) As Short
		On Error GoTo TrataErro
		
		
		' Every field is reset first, so a parameter missing from the table reads as an empty
		' string and not as a value left from an earlier company or guide.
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
		' Replace doubles any single quote in sCodEmp so the company code stays inside its SQL
		' string literal.
		Sql = Sql & " parGrpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Sql = Sql & " AND parGrpCodGRPS = " & CStr(pCodGRPS)
		' Only sequence numbers 20 to 68 are fetched. Numbers in that range with no Case below,
		' such as 25 to 28 or 30 to 49, are read but ignored.
		Sql = Sql & " AND (parGrpNroSequencial > 19 AND parGrpNroSequencial < 69)"
		
		Dim rsGRPS As ADODB.Recordset = Nothing
		rsGRPS = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
		
		
		Do While Not rsGRPS.EOF 
			' Each row sets at most one field. A NULL content becomes an empty string, and
			' otherwise the value is trimmed.
			Select Case rsGRPS.Fields("parGrpNroSequencial").Value
				
				Case 20 'Natureza Jurídica
					grpNatJurid = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 21 'Atividade Econômica
					grpAtivEcon = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 22 'CNPJ
					grpNroProp = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 23 '2 dígitos
					grpMesDtBase = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 24 'Opção Pagto.13º Salário
					' Options 24 and 29 are upper-cased as well, so comparisons on them do not
					' depend on the case stored in the table.
					grpPag13Sal = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(rsGRPS.Fields("parGrpConteudoParametro").Value)))
				Case 29 'Participação no PAT?
					grpPartPAT = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", UCase(Trim(rsGRPS.Fields("parGrpConteudoParametro").Value)))
				Case 50 'Vínculo Inativo com + de 05 SMs 
					grpVinc5SM = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 51 'Acidentes c/ + de 05 SMs
					grpVincAc5SM = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 52 'Porc. Prestação de serv. Própria?
					grpPorcServProp = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 53 'Porcentagem Adm. Cozinha Própria?
					grpPorcAdmCozinha = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 54 'Porcentagem Refeição convênio?
					grpPorcRefConv = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 55 'Porcentagem Refeição transporte?
					grpPorcRefTransp = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 56 'Porcentagem cesta alimentação?
					grpPorcCestaAlim = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 57 'Porcentagem Alimentação convênio?
					grpPorcAlimConv = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 58 'Indicativo Encerramento?
					grpIndEncer = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 59 'Data Encerramento?
					grpDtEncerr = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
					' An empty date is kept as is. A non-empty value that fails VB6Methods.IsDate6
					' is blanked, so later code sees either an empty string or a value that passed
					' the check.
					If grpDtEncerr <> "" Then
						If Not VB6Methods.IsDate6(grpDtEncerr) Then
							grpDtEncerr = ""
						End If
					End If
				Case 60 'Indic. Contr.Assoc?
					' The contribution identifiers are cut to their first 14 characters after
					' trimming. For example, a 16-character value keeps only its first 14.
					grpCNPJSindPatrContrAssoc = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(rsGRPS.Fields("parGrpConteudoParametro").Value), 14))
				Case 61 'Valor Contr.Assoc?
					gprValorSindPatrContrAssoc = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 62 'Indic. Contr.Sind?
					gprCNPJSindPatrContrSind = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(rsGRPS.Fields("parGrpConteudoParametro").Value), 14))
				Case 63 'Valor Contr.Sind?
					gprValorSindPatrContrSind = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 64 'Indic. Contr.Assist? 
					gprCNPJSindPatrContrAssist = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(rsGRPS.Fields("parGrpConteudoParametro").Value), 14))
				Case 65 'Valor Contr.Assist? 
					gprValorSindPatrContrAssist = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 66 'Indic. Contr.Confed?
					gprCNPJSindPatrContrConfed = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", VB.Left(Trim(rsGRPS.Fields("parGrpConteudoParametro").Value), 14))
				Case 67 'Valor Contr.Confed?
					gprValorSindPatrContrConfed = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
				Case 68 'Atividade econômica?
					gprAtividade = If(IsDBNull(rsGRPS.Fields("parGrpConteudoParametro").Value), "", Trim(rsGRPS.Fields("parGrpConteudoParametro").Value))
			End Select
			rsGRPS.MoveNext()
		Loop 
		
' Reached on normal exit and through Resume SaiFunction after an error, so the recordset is closed
' on both paths.
SaiFunction: 
		If Not rsGRPS Is Nothing Then
			rsGRPS.Close()
		End If
		rsGRPS = Nothing
		Exit Function
		
TrataErro: 
		Dim vbMsgRetErro As Short
		' CR_TrataErros reports the error and returns the user's choice, which decides how
		' execution resumes.
		vbMsgRetErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração Rais: Parâm. Guia Previdência")
		Select Case vbMsgRetErro
			Case MsgBoxResult.Retry
				' Retry re-runs the statement that failed.
				Resume 
				
			Case MsgBoxResult.Ignore
				' Ignore continues with the statement after the one that failed. The function can
				' then still return 0.
				Resume Next
		End Select
		
		fPesqParGrp = -1
		
		Resume SaiFunction
		
	End Function
	
	
	''' <summary>
	''' Takes characters 3 and 4 of each of the three start dates and three end dates as the month.
	''' For example, "15032014" gives Val("03") = 3, so pMes 3 returns True. An empty date gives
	''' Val("") = 0, so pMes 0 matches any blank date.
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
	
	Private Sub chkGlobal_Click() Handles chkGlobal.Click
		' Global and unified processing exclude each other. Message 561 is shown with style 16,
		' the critical icon, and the box just checked is cleared. If that reset raises Click
		' again, the condition no longer holds, so nothing repeats.
		If chkGlobal.Value = CheckBoxConstants.Checked AndAlso chkProcUnif.Value = CheckBoxConstants.Checked Then
			CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
			chkGlobal.Value = CheckBoxConstants.Unchecked
		End If
	End Sub
	
	Private Sub chkProcUnif_Click() Handles chkProcUnif.Click
		' Mirror of chkGlobal_Click. Whichever box is checked second is the one that gets
		' unchecked.
		If chkProcUnif.Value = CheckBoxConstants.Checked AndAlso chkGlobal.Value = CheckBoxConstants.Checked Then
			CR77Lib.oErr.CR_Msg(561, 16, "Crítica")
			chkProcUnif.Value = CheckBoxConstants.Unchecked
		End If
	End Sub
End Class
