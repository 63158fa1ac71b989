Partial Friend Class f77Rais2015AvPrj
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' Returns 0 when all three reads succeed. Otherwise it shows a message and returns -1, and the
	''' arrays may be left partly rebuilt.
	''' </summary>
	Private Function fMontaProcUnif() As Short
		Dim rs As ADODB.Recordset
		Dim sSQL As String
		Dim iLinha As Short
		Dim iResp As Short
		Dim i As Short
		On Error GoTo TrataErro
		
		Dim sEmpNome As String
		Dim sFilNome As String
		sSQL = ""
		sEmpNome = ""
		sFilNome = ""
		
		' The logged-in company's parameter 30 names the unifying company. No row, a null or blank
		' value, or a code for which CR_fBuscaEmpNome finds no name stops with -1.
		sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
		sSQL = sSQL & " AND parEmpNroSequencial = 30"
		sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"
		
		rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
		
		If rs.EOF = True Then
			VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo TerminaFunc
		Else
			If IsDBNull(rs.Fields("parEmpConteudoParam").Value) Then
				VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
				fMontaProcUnif = -1
				GoTo TerminaFunc
			Else
				If Trim(rs.Fields("parEmpConteudoParam").Value) = "" Then
					VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
					fMontaProcUnif = -1
					GoTo TerminaFunc
				Else
					sCodEmpUnif = Trim(rs.Fields("parEmpConteudoParam").Value)
					sEmpNome = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
					
					If Trim(sEmpNome) = "" Then
						VBLibrary.VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
						fMontaProcUnif = -1
						GoTo TerminaFunc
					End If
				End If
			End If
		End If
		
		' This is the reverse lookup: every company whose parameter 30 holds sCodEmpUnif. The
		' logged-in company matches its own value, so at least one row is expected.
		sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
		sSQL = sSQL & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
		
		rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
		iLinha = 0
		Do While rs.EOF <> True
			iLinha = iLinha + 1
			' Entries start at index 1 and index 0 stays unused. ReDim Preserve grows the array by
			' one per row, so UBound equals the company count.
			ReDim Preserve tbEmpUnif(iLinha)
			tbEmpUnif(iLinha) = rs.Fields("parEmpCodEmpresa").Value
			rs.MoveNext()
		Loop 
		If iLinha = 0 Then
			VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo TerminaFunc
		End If
		
		' With companies "001" and "002" this builds "(parFilCodEmpresa = '001' OR
		' parFilCodEmpresa = '002')". The closing parenthesis is added after the loop.
		sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"
		For i = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
			If i = 1 Then
				sSQL = sSQL & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
			Else
				sSQL = sSQL & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
			End If
		Next 
		sSQL = sSQL & ")"
		sSQL = sSQL & " AND parFilNroSequencial = 39"
		sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
		
		rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
		If rs.EOF = False Then
			' iLinha restarts at 0 so tbEmp, tbFil and tbFilUni share one index. Row i maps
			' company tbEmp(i), branch tbFil(i) to unified branch tbFilUni(i).
			iLinha = 0
			Do While rs.EOF <> True
				If IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
					VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
					fMontaProcUnif = -1
					GoTo TerminaFunc
				Else
					If Trim(rs.Fields("parFilConteudoParam").Value) = "" Then
						VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
						fMontaProcUnif = -1
						GoTo TerminaFunc
					Else
						' CR_CodEmpresa is set to the unifying company so that the parameter 39
						' branch is looked up under sCodEmpUnif. It stays set after this function
						' returns.
						CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
						sFilNome = CR77Lib.oModObj.CR_fGetNomeFilial(rs.Fields("parFilConteudoParam").Value)
						
						If Trim(sFilNome) = "" Then
							VBLibrary.VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
							fMontaProcUnif = -1
							GoTo TerminaFunc
						End If
						
						iLinha = iLinha + 1
						ReDim Preserve tbEmp(iLinha)
						ReDim Preserve tbFil(iLinha)
						ReDim Preserve tbFilUni(iLinha)
						tbEmp(iLinha) = rs.Fields("parFilCodEmpresa").Value
						tbFil(iLinha) = rs.Fields("parFilNroFilial").Value
						tbFilUni(iLinha) = rs.Fields("parFilConteudoParam").Value
					End If
				End If
				rs.MoveNext()
			Loop 
		Else
			VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo TerminaFunc
		End If
		
		fMontaProcUnif = 0
		
' Success, every failure and the error handler all leave through here, so the recordset is closed
' on each path.
TerminaFunc: 
		If Not rs Is Nothing Then rs.Close()
		rs = Nothing
		sSQL = ""
		Exit Function
		
TrataErro: 
		' An answer of 4 retries the failing statement and 5 skips it. Any other answer returns
		' -1.
		iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
		Select Case iResp
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fMontaProcUnif = -1
		Resume TerminaFunc
	End Function
	
	''' <summary>
	''' Returns 0 when the GPRS row exists and its phone splits cleanly, and -1 otherwise.
	''' </summary>
	Private Function fPesqGrp(ByRef pCodGRPS As Short) As Short
		Dim rs As ADODB.Recordset
		Dim sSQL As String
		Dim iResp As Short
		Dim iPos As Short
		Dim sTelefone As String
		On Error GoTo TrataErro
		
		' The fields are reset first, so a missing row leaves " " or "0" in them instead of
		' another group's data.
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
		sSQL = ""
		sTelefone = ""
		
		sSQL = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		sSQL = sSQL & " AND grpCodGrps = " & CStr(pCodGRPS)
		
		rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
		
		If rs.EOF = False Then
			rua = rs.Fields("grpEndRuaCEI").Value
			numero = rs.Fields("grpEndNumeroCEI").Value
			complem = rs.Fields("grpEndComplemCEI").Value
			bairro = rs.Fields("grpEndBairroCEI").Value
			cep = rs.Fields("grpEndCEPCEI").Value
			cdmunic = rs.Fields("grpCodMunIBGE").Value
			cidade = rs.Fields("grpEndCidadeCEI").Value
			estado = rs.Fields("grpEndEstadoCEI").Value
			
			sTelefone = Trim(rs.Fields("grpTelefoneCEI").Value)
			
			' "11-55551234" gives DDD "11" and number "55551234". A phone with no hyphen, or with
			' either side non-numeric, returns -1, but the address fields read above stay filled.
			iPos = InStr(sTelefone, "-")
			If iPos = 0 Then
				iResp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
				fPesqGrp = -1
				GoTo sair
			Else
				If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelefone, 1, iPos - 1)) Then
					iResp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
					fPesqGrp = -1
					GoTo sair
				Else
					If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelefone, iPos + 1, VBLibrary.VB6Methods.Len6(sTelefone))) Then
						iResp = CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
						fPesqGrp = -1
						GoTo sair
					Else
						DDDTelefoneGrp = Mid(sTelefone, 1, iPos - 1)
						NroTelefoneGrp = Mid(sTelefone, iPos + 1, VBLibrary.VB6Methods.Len6(sTelefone))
					End If
				End If
			End If
			fPesqGrp = 0
		Else
			VBLibrary.VB6Methods.MsgBox6("Guia da previdência inexistente! (" & CStr(pCodGRPS) & ")", MsgBoxStyle.Information, "Crítica")
			fPesqGrp = -1
			GoTo sair
		End If
		
sair: 
		If Not rs Is Nothing Then rs.Close()
		rs = Nothing
		sSQL = ""
		Exit Function
		
TrataErro: 
		iResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Grp: " & CStr(pCodGRPS))
		Select Case iResp
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fPesqGrp = -1
		Resume sair
	End Function
End Class
