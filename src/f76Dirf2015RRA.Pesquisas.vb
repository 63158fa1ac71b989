' Backs the form that generates the DIRF: loading binds the data objects and the report manager to
' the session connection and increments a shared counter of active generation processes, and
' unloading closes the shared recordsets and decrements that counter. The lookup helpers read the
' FILIAL and PARAMETRO_EMPRESA tables and write their results into form-level fields (branch
' address, phone parts, tipoFilial, filial_resp). They report failure as -1 or "-1" after showing
' a message. When unified processing is checked, a branch lookup that misses retries across the
' company codes in tbEmpUnif. The two formatting helpers strip leading zeros from fixed-width
' value strings.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class f76Dirf2015RRA
	Inherits VBLibrary.VB6Form
	
	'Eventos da Dirf
	
	Private Sub Form_Load() Handles MyBase.Load
		CR77Lib.setaHelpContextID(Me)
		
		Me.Top = 45
		Me.Left = 45
		Me.Icon = CR77LibView.FMDI.Icon
		
		Call CRTBAR1.CR_MostraTitulo((CR77LibLogin.HSIS.MostraTituloTBar))
		Call CRTBAR1.CR_SetBarra("0000000")
		
		If CR77Lib.oSegMgr.CR_Restricao = 0 Then
			chkGlobal.Enabled = True
		Else
			chkGlobal.Enabled = False
		End If
		chkGlobal.Enabled = False
		
		sCodEmp = CR77LibLogin.HSIS.CodEmpresa
		
		'Registros ORDINARIOS - Tipo 2
		With oDrf
			.BD = CR77LibLogin.HSIS.BDConexao
			.TipoBanco = CR77LibLogin.HSIS.BDClasse
		End With
		
		'Registros de OCORRENCIAS - Tipo 3
		With oDrfOcor
			.BD = CR77LibLogin.HSIS.BDConexao
			.TipoBanco = CR77LibLogin.HSIS.BDClasse
		End With
		
		'Registros de OCORRENCIAS - Tipo 3 RRA
		With oDrfRRA
			.BDConexao = CR77LibLogin.HSIS.BDConexao
			.BDClasse = CR77LibLogin.HSIS.BDClasse
		End With
		
		' The exigibility-suspension checkbox is shown only for these two custom IDs.
		If ((CR77LibLogin.HSIS.CustomID = "CST0037") Or (CR77LibLogin.HSIS.CustomID = "DMS0000")) Then
			chkExigSusp.Visible = True
		Else
			chkExigSusp.Visible = False
		End If
		
		Report1 = New CRRelMgr80.CRGerenciadorRelatorios
		
		Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")
		
		Call CR77Lib.oAudit.CR_Registra("DIRF")
		
		' Paired with the decrement in Form_Unload, so the counter stays balanced while this form
		' is open.
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1

	End Sub
	
	Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
		' Resume Next lets unload continue if a recordset was never opened, so the counter
		' decrement still runs.
		On Error Resume Next
		
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
		ChDrive(CR77LibLogin.HSIS.Drive)
		
		dsethea.Close()
		dsethea = Nothing
		
		dsetdet.Close()
		dsetdet = Nothing
		
		Sql = ""
		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
		
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1

	End Sub
	
	''' <summary>
	''' Returns the branch's CNPJ or CPF, or "-1" when the branch is not found or an unhandled error
	''' occurs.
	''' </summary>
	Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String
		fPesqCgcCompl = ""
		
		Dim dsefil As ADODB.Recordset
		Dim Sql As String
		Dim nParte As Short
		Dim sCodEmpUnif As String
		
		On Error GoTo TrataErro
		
		fPesqCgcCompl = ""
		' Reset here because only the second processing-type branch below sets it, so a value from
		' an earlier call would otherwise remain.
		tipoFilial = ""
		
		sCodEmpUnif = sCodEmp
		nParte = 0
		
fPesqCgcCompl_1: 
		
		' Quotes in the company code are doubled, and CLng makes a non-numeric branch number raise
		' an error that goes to TrataErro.
		Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "' and " & " filNroFilial = " & CLng(PNroFilial)
		
		dsefil = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
		If dsefil.EOF Then
			
			If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
				
				Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				fPesqCgcCompl = "-1"
				
			Else
				
				' The body runs once and jumps back to the query. nParte keeps its value, so each
				' miss moves to the next index. With an upper bound of 3, misses query
				' tbEmpUnif(1), (2) and (3). The loop then starts at 4 and is skipped, so control
				' reaches the message.
				For nParte = nParte + 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
					
					sCodEmpUnif = tbEmpUnif(nParte)
					dsefil.Close()
					dsefil = Nothing
					GoTo fPesqCgcCompl_1
					
				Next 
				
				' The message shows the last company code that was tried.
				Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				fPesqCgcCompl = "-1"
			End If
			
		Else
			' In the first processing type, the company type chooses the column. Otherwise, a null
			' or blank CNPJ falls back to the CPF and tipoFilial records which one was used.
			If Me.opTpProc(0).Value Then
				If Trim(sTpEmpresa) = "1" Then
					fPesqCgcCompl = dsefil.Fields("filCGCCompleto").Value
				Else
					fPesqCgcCompl = dsefil.Fields("filCPFNumero").Value
				End If
				
			Else
				
				If Not IsDBNull(dsefil.Fields("filCGCCompleto").Value) Then
					If Trim(dsefil.Fields("filCGCCompleto").Value) <> "" Then
						fPesqCgcCompl = dsefil.Fields("filCGCCompleto").Value
						tipoFilial = "1"
					Else
						fPesqCgcCompl = dsefil.Fields("filCPFNumero").Value
						tipoFilial = "2"
					End If
				Else
					fPesqCgcCompl = dsefil.Fields("filCPFNumero").Value
					tipoFilial = "2"
				End If
				
			End If
		End If
		
		
PesquisaCgcFilial_Sai: 
		
		If Not dsefil Is Nothing Then
			dsefil.Close()
		End If
		
		dsefil = Nothing
		Sql = ""
		
		Exit Function
		
TrataErro: 
		
		' Retry re-runs the failing statement and Ignore continues after it. Any other answer
		' returns "-1" through the cleanup label.
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaCgcFilial: " & PNroFilial)
			Case MsgBoxResult.Retry
				Resume 
			Case MsgBoxResult.Ignore
				Resume Next
		End Select
		
		fPesqCgcCompl = "-1"
		
		Resume PesquisaCgcFilial_Sai
		
	End Function
	
	''' <summary>
	''' Fills the branch name, address and phone fields and returns 0. It returns -1 after a message
	''' when the branch is missing, the data is invalid, or an error occurs.
	''' </summary>
	Private Function fPesqFil(ByRef PNroFilial As Object) As Short
		
		Dim dsefil As ADODB.Recordset
		Dim Sql As String
		Dim nParte As Short
		Dim sCodEmpUnif As String
		Dim sTelef As String
		
		On Error GoTo TrataErro
		
		fPesqFil = 0
		
		' Placeholders are set first so that every field has a value even on failure: a space for
		' text, "0" for numbers.
		nomeFilial = " "
		cpfRespCNPJ = " "
		rua = " "
		numero = "0"
		complem = " "
		bairro = " "
		cep = "0"
		cidade = " "
		estado = " "
		dddtelef = "0"
		Telefone = "0"
		Fax = "0"
		
		sCodEmpUnif = sCodEmp
		nParte = 0
		
PesquisaFilial_1: 
		
		Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmpUnif, "'", "''") & "'"
		Sql = Sql & " AND filNroFilial = " & CLng(PNroFilial)
		dsefil = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		
		If dsefil.EOF Then
			
			If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
				
				Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				fPesqFil = -1
				
			Else
				
				For nParte = nParte + 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
					
					sCodEmpUnif = tbEmpUnif(nParte)
					dsefil.Close()
					dsefil = Nothing
					GoTo PesquisaFilial_1
					
				Next 
				
				Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpUnif & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
				fPesqFil = -1
			End If
			
		Else
			nomeFilial = Trim(dsefil.Fields("filNomeFilial").Value)
			cpfRespCNPJ = Trim(dsefil.Fields("filCPFNumero").Value)
			
			' The street begins with the description for the street-type code. Prefixing "" turns
			' a null code into an empty string.
			rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & dsefil.Fields("filCodTipoLogradouro").Value, 0)
			rua = rua & " " & dsefil.Fields("filEndRua").Value
			numero = dsefil.Fields("filEndNumero").Value
			complem = dsefil.Fields("filEndComplem").Value
			bairro = dsefil.Fields("filEndBairro").Value
			cep = dsefil.Fields("filEndCEP").Value
			cidade = dsefil.Fields("filEndCidade").Value
			estado = dsefil.Fields("filEndEstado").Value
			sTelef = Trim(dsefil.Fields("filTelefone").Value)
			
			Dim nInStr As Short
			
			' The phone must look like "DDD-number". For "11-55551234", nInStr is 3, dddtelef
			' becomes "11" and Telefone becomes "55551234". A missing hyphen or a non-numeric part
			' gives message 374 and -1.
			nInStr = InStr(sTelef, "-")
			If nInStr = 0 Then
				Call CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
				fPesqFil = -1
				GoTo PesquisaFilial_Sai
			End If
			
			If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelef, 1, nInStr - 1)) Then
				Call CR77Lib.oErr.CR_Msg(374, 16, "DIRf")
				fPesqFil = -1
				GoTo PesquisaFilial_Sai
			End If
			
			If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelef, nInStr + 1, VBLibrary.VB6Methods.Len6(sTelef))) Then
				Call CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
				fPesqFil = -1
				GoTo PesquisaFilial_Sai
			End If
			
			dddtelef = Mid(sTelef, 1, nInStr - 1)
			Telefone = Mid(sTelef, nInStr + 1, VBLibrary.VB6Methods.Len6(sTelef))
			
			' Fax is optional and null gives "0". When present it is checked like the phone with
			' message 375, but only the part after the hyphen is kept.
			If Not IsDBNull(dsefil.Fields("filFax").Value) Then
				
				sTelef = Trim(dsefil.Fields("filFax").Value)
				nInStr = InStr(sTelef, "-")
				If nInStr = 0 Then
					Call CR77Lib.oErr.CR_Msg(375, 16, "DIRF")
					fPesqFil = -1
					GoTo PesquisaFilial_Sai
				End If
				
				If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelef, 1, nInStr - 1)) Then
					Call CR77Lib.oErr.CR_Msg(375, 16, "DIRf")
					fPesqFil = -1
					GoTo PesquisaFilial_Sai
				End If
				
				If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelef, nInStr + 1, VBLibrary.VB6Methods.Len6(sTelef))) Then
					Call CR77Lib.oErr.CR_Msg(375, 16, "DIRF")
					fPesqFil = -1
					GoTo PesquisaFilial_Sai
				End If
				
				Fax = Mid(sTelef, nInStr + 1, VBLibrary.VB6Methods.Len6(sTelef))
			Else
				Fax = "0"
			End If
		End If
		
PesquisaFilial_Sai: 
		
		' Reached on success, on validation failure and from the error handler, so the recordset
		' is closed on every path.
		If Not dsefil Is Nothing Then
			dsefil.Close()
		End If
		
		dsefil = Nothing
		Sql = ""
		
		Exit Function
		
TrataErro: 
		
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaFilial: " & PNroFilial)
			Case MsgBoxResult.Retry
				Resume 
			Case MsgBoxResult.Ignore
				Resume Next
		End Select
		
		fPesqFil = -1
		
		Resume PesquisaFilial_Sai
		
	End Function
	
	''' <summary>
	''' Loads parameter 25 of the company into filial_resp and returns 0. It returns -1 with message
	''' 376 when that parameter is missing or blank.
	''' </summary>
	Private Function fPesqPrDirfEmp() As Short
		
		
		Dim Sql As String
		Dim dserp As ADODB.Recordset
		
		On Error GoTo TrataErro
		
		filial_resp = ""
		
		Sql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
		Sql = Sql & " AND parEmpNroSequencial = 25"
		dserp = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
		' If several rows match, the last row's value is the one kept.
		Do While Not dserp.EOF
			Select Case dserp.Fields("parEmpNroSequencial").Value
				Case 25
					filial_resp = Trim(dserp.Fields("parEmpConteudoParam").Value)
			End Select
			dserp.MoveNext()
		Loop 
		
		If filial_resp = "" Then
			Call CR77Lib.oErr.CR_Msg(376, 16, "DIRF") 'DIRF: Dados sobre o responsável não preenchidos
			fPesqPrDirfEmp = -1
			GoTo PesquisaReq_Sai
		End If
		
		fPesqPrDirfEmp = 0
		
PesquisaReq_Sai: 
		
		If Not dserp Is Nothing Then
			dserp.Close()
		End If
		
		dserp = Nothing
		
		Sql = ""
		
		Exit Function
		
TrataErro: 
		
		Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "PesquisaParâmEmpresa")
			Case MsgBoxResult.Retry
				Resume 
			Case MsgBoxResult.Ignore
				Resume Next
		End Select
		
		fPesqPrDirfEmp = -1
		
		Resume PesquisaReq_Sai
		
	End Function
	
	
	''' <summary>
	''' Takes the first 10 characters, drops their leading zeros and appends the last 3 unchanged.
	''' For example, "0000012345678" gives "12345" &amp; "678", which is "12345678". Any error
	''' returns "".
	''' </summary>
	Private Function fFmtVlr13x2(ByVal pValor As String) As String
		
		fFmtVlr13x2 = ""
		
		On Error GoTo TrataErro
		
		' A value that evaluates to zero returns "" instead of a run of zeros.
		If CDbl(CR77Lib.oLib.CR_fFormataValor(pValor)) = 0 Then
			Exit Function
		End If
		
		Dim sParte As String
		Dim SpTemp As String
		Dim Flag As Boolean
		Dim nI As Short
		
		sParte = VB.Right(pValor, 3)
		SpTemp = VB.Left(pValor, 10)
		Flag = True
		
		fFmtVlr13x2 = ""
		
		For nI = 1 To 10
			
			If Flag = True Then
				' Comparing a character with 0 converts it to a number, so a non-digit raises an
				' error and the result is "". Zeros after the first non-zero digit are kept.
				If Mid(SpTemp, nI, 1) <> 0 Then
					fFmtVlr13x2 = fFmtVlr13x2 & Mid(SpTemp, nI, 1)
					Flag = False
				End If
			Else
				fFmtVlr13x2 = fFmtVlr13x2 & Mid(SpTemp, nI, 1)
			End If
			
		Next nI
		
		fFmtVlr13x2 = fFmtVlr13x2 & sParte
		
		Exit Function
		
TrataErro: 
		fFmtVlr13x2 = ""
		
	End Function
	
	
	''' <summary>
	''' Same scheme on the first 2 and last 2 characters. For example, "0512" drops the leading zero
	''' of "05" and appends "12", giving "512".
	''' </summary>
	Private Function fFmtVlr3x1(ByVal pValor As Object) As String
		
		fFmtVlr3x1 = ""
		
		On Error GoTo TrataErro
		
		If CDbl(CR77Lib.oLib.CR_fFormataValor(pValor)) = 0 Then
			Exit Function
		End If
		
		Dim sParte As String
		Dim SpTemp As String
		Dim Flag As Boolean
		Dim nI As Short
		
		sParte = VB.Right(pValor, 2)
		SpTemp = VB.Left(pValor, 2)
		Flag = True
		
		fFmtVlr3x1 = ""
		
		For nI = 1 To 2
			
			If Flag = True Then
				If Mid(SpTemp, nI, 1) <> 0 Then
					fFmtVlr3x1 = fFmtVlr3x1 & Mid(SpTemp, nI, 1)
					Flag = False
				End If
			Else
				fFmtVlr3x1 = fFmtVlr3x1 & Mid(SpTemp, nI, 1)
			End If
			
		Next nI
		
		fFmtVlr3x1 = fFmtVlr3x1 & sParte
		
		Exit Function
		
TrataErro: 
		fFmtVlr3x1 = ""
		
	End Function
	
End Class
