' Two private routines of the form load data for unified-branch processing and for a social
' security guide. fMontaProcUnif reads company parameter 30 to get a unified company code. It
' collects every company whose parameter 30 holds that code into tbEmpUnif. It then reads branch
' parameter 39 for those companies into the parallel arrays tbEmp, tbFil and tbFilUni. fPesqGrp
' copies one GPRS row's address and phone into form-level fields. Both return 0 on success, or -1
' after showing a message, and close their recordset at the Fim label.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Partial Friend Class f77Rais2011
	Inherits VBLibrary.VB6Form


	''' <summary>
	''' Arrays are filled from index 1, because the counter is incremented before each ReDim
	''' Preserve, so element 0 is never written.
	''' </summary>
	Private Function fMontaProcUnif() As Short

		Dim sMensagem As String
		Dim RegPar As ADODB.Recordset 'local
		Dim i As Short
		Dim iEmp As Short

		Dim iErro As Short
		Dim sNomeEmp As String
		Dim sNomeFil As String

		sNomeEmp = ""
		sNomeFil = ""

		On Error GoTo TrataErro

		'''''' VERIFICA SE O EMPREGADOR POSSUI FILIAIS UNIFICADAS E PREENCHE O ARRAY
		'''''' COM OS CÓDIGOS DAS INSTITUIÇÕES PRIVADAS UNIFICADAS (parEmpNroSequencial= '30')

		sMensagem = " SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
		sMensagem = sMensagem & " AND parEmpNroSequencial = 30"
		sMensagem = sMensagem & " ORDER BY parEmpCodEmpresa ASC"

		RegPar = CR77LibLogin.HSIS.BDConexao.Execute(sMensagem)

		If RegPar.EOF Then
			MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Fim
		Else
			' A null value, a blank value or a missing row all abort with the same message. A
			' non-blank value must also name a company that CR_fBuscaEmpNome can find.
			If Not IsDBNull(RegPar.Fields.Item("parEmpConteudoParam").Value) Then
				If Trim(RegPar.Fields.Item("parEmpConteudoParam").Value) <> "" Then
					sCodEmpUnif = Trim(RegPar.Fields.Item("parEmpConteudoParam").Value)
					sNomeEmp = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
					If Trim(sNomeEmp) = "" Then
						MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
						fMontaProcUnif = -1
						GoTo Fim
					End If
				Else
					MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
					fMontaProcUnif = -1
					GoTo Fim
				End If
			Else
				MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
				fMontaProcUnif = -1
				GoTo Fim
			End If
		End If

		' This query gathers every company sharing the unified code, not only the logged-in one.
		sMensagem = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
		sMensagem = sMensagem & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"

		RegPar.Close()
		RegPar = Nothing
		RegPar = CR77LibLogin.HSIS.BDConexao.Execute(sMensagem)

		i = 0
		Do While Not RegPar.EOF
			i = i + 1
			' Each row grows the array by one and keeps earlier entries. Three matching companies
			' give tbEmpUnif(1) to tbEmpUnif(3).
			ReDim Preserve tbEmpUnif(i)
			tbEmpUnif(i) = RegPar.Fields.Item("parEmpCodEmpresa").Value
			RegPar.MoveNext()
		Loop

		If i = 0 Then
			MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Fim
		End If

		'''''' SE EXISTIREM FILIAIS UNIFICADAS DARÁ NRO DE SEQUENCIA 39 NA CLAUSULA WHERE

		''''''VERIFICAR NA PARAMETRO FILIAL se Existe Filial Unificada nos parâmetros

		sMensagem = "SELECT * FROM PARAMETRO_FILIAL WHERE"

		' With codes A and B this yields "(parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B') AND
		' parFilNroSequencial = 39". The parentheses make the AND apply to the whole OR group.
		For iEmp = 1 To UBound6(tbEmpUnif, 1)
			If iEmp = 1 Then
				sMensagem = sMensagem & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
			Else
				sMensagem = sMensagem & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
			End If
		Next iEmp
		sMensagem = sMensagem & ")"

		sMensagem = sMensagem & " AND parFilNroSequencial = 39"
		sMensagem = sMensagem & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"

		RegPar.Close()
		RegPar = Nothing
		RegPar = CR77LibLogin.HSIS.BDConexao.Execute(sMensagem)

		' Any row with a null or blank value, or one naming an unknown branch, aborts the whole
		' call. Rows already read stay in the arrays.
		If Not RegPar.EOF Then
			i = 0
			Do While Not RegPar.EOF

				If Not IsDBNull(RegPar.Fields.Item("parFilConteudoParam").Value) Then
					If Trim(RegPar.Fields.Item("parFilConteudoParam").Value) <> "" Then

						' The unified company, whose branch parameter 39 names, is set before the
						' branch name lookup.
						CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
						' CInt raises an error on non-numeric content, and TrataErro then handles
						' it.
						sNomeFil = CR77Lib.oModObj.CR_fGetNomeFilial(CInt(RegPar.Fields.Item("parFilConteudoParam").Value))

						If Trim(sNomeFil) = "" Then
							MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & RegPar.Fields.Item("parFilCodEmpresa").Value & "'-" & RegPar.Fields.Item("parFilNroFilial").Value & ")")
							fMontaProcUnif = -1
							GoTo Fim
						Else
							' The three arrays share index i: the source company, its branch, and
							' the unified branch number that parameter 39 holds.
							i = i + 1
							ReDim Preserve tbEmp(i)
							ReDim Preserve tbFil(i)
							ReDim Preserve tbFilUni(i)
							tbEmp(i) = RegPar.Fields.Item("parFilCodEmpresa").Value
							tbFil(i) = RegPar.Fields.Item("parFilNroFilial").Value
							tbFilUni(i) = RegPar.Fields.Item("parFilConteudoParam").Value
							GoTo Proximo2
						End If
					Else
						MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & RegPar.Fields.Item("parFilCodEmpresa").Value & "'-" & RegPar.Fields.Item("parFilNroFilial").Value & ")")
						fMontaProcUnif = -1
						GoTo Fim
					End If
				Else
					MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & RegPar.Fields.Item("parFilCodEmpresa").Value & "'-" & RegPar.Fields.Item("parFilNroFilial").Value & ")")
					fMontaProcUnif = -1
					GoTo Fim
				End If

Proximo2:

				RegPar.MoveNext()
			Loop
		Else
			MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Fim
		End If

		fMontaProcUnif = 0

Fim:

		' This runs on success, on validation failure and after the error handler, so the
		' recordset is closed on every path that opened it.
		If Not RegPar Is Nothing Then
			RegPar.Close()
		End If
		RegPar = Nothing 'UPGRADE_NOTE: Object RegPar may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"
		sMensagem = ""

		Exit Function

TrataErro:

		' A result of 4 retries the failing statement, and 5 continues after it. Any other result
		' sets -1 and leaves through Fim.
		iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
		Select Case iErro
			Case 4
				Resume
			Case 5
				Resume Next
		End Select

		fMontaProcUnif = -1

		Resume Fim


	End Function

	Private Function fPesqGrp(ByRef pCodGRPS As Short) As Short

		Dim sMensagem As String
		Dim RegGPRS As ADODB.Recordset
		Dim i As Short 'local
		Dim iErro As Short
		Dim sReturn As String

		On Error GoTo TrataErro

		' Placeholder values are set first, so a missing guide leaves " " and "0" rather than
		' values from a previous lookup.
		rua = " "
		numero = "0"
		complem = " "
		bairro = " "
		cep = "0"
		cdmunic = "0"
		cidade = " "
		estado = " "
		DDDTelefoneGrp = "0"
		NroTelefoneGrp = "0"

		' This lookup filters on sCodEmp, not on the unified company code.
		sMensagem = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		sMensagem = sMensagem & " AND grpCodGrps = " & pCodGRPS

		RegGPRS = CR77LibLogin.HSIS.BDConexao.Execute(sMensagem)

		If RegGPRS.EOF Then
			MsgBox6("Guia da previdência inexistente! (" & pCodGRPS & ")", MsgBoxStyle.Information, "Crítica")
			fPesqGrp = -1
			GoTo Fim
		Else
			rua = RegGPRS.Fields.Item("grpEndRuaCEI").Value
			numero = RegGPRS.Fields.Item("grpEndNumeroCEI").Value
			complem = RegGPRS.Fields.Item("grpEndComplemCEI").Value
			bairro = RegGPRS.Fields.Item("grpEndBairroCEI").Value
			cep = RegGPRS.Fields.Item("grpEndCEPCEI").Value
			cdmunic = RegGPRS.Fields.Item("grpCodMunIBGE").Value
			cidade = RegGPRS.Fields.Item("grpEndCidadeCEI").Value
			estado = RegGPRS.Fields.Item("grpEndEstadoCEI").Value

			' The phone must be "DDD-number". For "11-12345678", i is 3, which gives DDD "11" and
			' number "12345678". A missing hyphen or a non-numeric side returns -1 with message
			' 374, but the address fields stay filled.
			sReturn = Trim(RegGPRS.Fields.Item("grpTelefoneCEI").Value)

			i = InStr(sReturn, "-")

			If i = 0 Then
				iErro = CR77Lib.oErr.CR_Msg(374, vbCritical, "RAIS Grp: " & pCodGRPS)
				fPesqGrp = -1
			ElseIf Not IsNumeric6(Mid(sReturn, 1, i - 1)) Then
				iErro = CR77Lib.oErr.CR_Msg(374, vbCritical, "RAIS Grp: " & pCodGRPS)
				fPesqGrp = -1
			ElseIf Not IsNumeric6(Mid(sReturn, i + 1, Len6(sReturn))) Then
				iErro = CR77Lib.oErr.CR_Msg(374, vbCritical, "RAIS Grp: " & pCodGRPS)
				fPesqGrp = -1
			Else
				DDDTelefoneGrp = Mid(sReturn, 1, i - 1)
				' Len6 as the length simply takes everything after the hyphen.
				NroTelefoneGrp = Mid(sReturn, i + 1, Len6(sReturn))
				fPesqGrp = 0
			End If
		End If

Fim:

		If Not RegGPRS Is Nothing Then
			RegGPRS.Close()
		End If
		RegGPRS = Nothing
		sMensagem = ""

		Exit Function

TrataErro:

		' The guide code is passed as context so the error report identifies which guide failed.
		iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Grp: " & pCodGRPS)
		Select Case iErro
			Case 4
				Resume
			Case 5
				Resume Next
		End Select

		fPesqGrp = -1

		Resume Fim

	End Function
End Class
