' Looks up the company data this DIRF RRA form needs: a branch's CNPJ or CPF, the branch's address
' and phone, and the company's responsible-branch parameter. It also formats numeric strings by
' stripping leading zeros. Form_Load points the form's DIRF objects at the session database and
' adds one to a shared count of active generation processes, and Form_Unload subtracts it again.
' The branch lookups query FILIAL for the logged-in company first and, when unified processing is
' checked, retry with the companies in tbEmpUnif. Each lookup reports failure as -1 after a
' message, and sends runtime errors to a shared handler whose reply chooses retry, skip or fail.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class f76Dirf2017RRA
	Inherits VBLibrary.VB6Form

    Private Sub Form_Load() Handles MyBase.Load
		
		CR77Lib.setaHelpContextID(Me)
		Me.Top = 45
		Me.Left = 45
        Me.Icon = CType(CR77LibView.FMDI, VBLibrary.VB6Form).Icon
        Me.CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
        Me.CRTBAR1.CR_SetBarra("0000000")
		If(CR77Lib.oSegMgr.CR_Restricao = 0) Then
			Me.chkGlobal.Enabled = True
		Else
			Me.chkGlobal.Enabled = False
		End If
		Me.chkGlobal.Enabled = False
		' sCodEmp is the first company tried by every FILIAL and PARAMETRO_EMPRESA query below.
		Me.sCodEmp = CR77LibLogin.HSIS.CodEmpresa
		' oDrf and oDrfOcor take the connection through BD/TipoBanco, while oDrfRRA and oDrfDet
		' use BDConexao/BDClasse; all four share the session connection.
		With Me.oDrf
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With
		With Me.oDrfOcor
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With
		With Me.oDrfRRA
            .BDConexao = CR77LibLogin.HSIS.BDConexao
            .BDClasse = CR77LibLogin.HSIS.BDClasse
        End With
		With Me.oDrfDet
            .BDConexao = CR77LibLogin.HSIS.BDConexao
            .BDClasse = CR77LibLogin.HSIS.BDClasse
		End With
		
        ' chkExigSusp is visible only for the two custom IDs listed and hidden for every other
        ' installation.
        If (CR77LibLogin.HSIS.CustomID = "CST0037" Or CR77LibLogin.HSIS.CustomID = "DMS0000") Then
			Me.chkExigSusp.Visible = True
		Else
			Me.chkExigSusp.Visible = False
		End If
		
		Me.Report1 = New CRRelMgr80.CRGerenciadorRelatorios
		Call CR77LibRelats.CR_s77SetRPreviewDim(Me.Report1, "DIRF")
		CR77Lib.oAudit.CR_Registra("DIRF")
		
		' Counts this form as an active generation process; Form_Unload subtracts the same one, so
		' the two must stay paired.
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1
		
	End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        ' Errors are ignored so that closing a recordset that was never opened does not stop the
        ' rest of the cleanup or the counter decrement.
        On Error Resume Next
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ChDrive(CR77LibLogin.HSIS.Drive)
        dsethea.Close()
        dsethea = Nothing
        dsetdet.Close()
        dsetdet = Nothing
        Sql = ""
        ' Clearing the default instance makes the next My.Forms access build a new form.
        My.Forms.f76Dirf2017RRA = Nothing
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
		CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
		
	End Sub
	
	''' <summary>
	''' Returns the CNPJ or CPF of branch PNroFilial as a string, or "-1" after a message when no
	''' company has that branch or an error is not retried.
	''' </summary>
	Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String
		Dim rsFil As ADODB.Recordset
		Dim PNmFil, PEmpresa As String
		Dim iCod, iMsg As Short
		
		On Error GoTo CGCCOMPL_TRAP
		
		fPesqCgcCompl = ""
		' tipoFilial stays "" unless a branch is found while opTpProc(0) is not selected.
		tipoFilial = ""
		
		PEmpresa = Me.sCodEmp
		iCod = 0
		
ProximaEmpresa: 
		
		' Quotes in the company code are doubled, and the branch number goes through CLng, so a
		' non-numeric value raises an error into the trap.
		PNmFil = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(PEmpresa, "'", "''") & "' and " & " filNroFilial = " & CLng(PNroFilial)
		rsFil = CR77LibLogin.HSIS.BDConexao.Execute(PNmFil)
		
		If rsFil.EOF Then
			If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
				Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & PEmpresa & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = CStr(-1)
				GoTo Sair
			Else
				' The loop body runs at most once per pass: it takes the next tbEmpUnif entry and
				' jumps back to re-query. iCod keeps its value, so each pass starts one index
				' further on. With UBound 2, the order is sCodEmp, then tbEmpUnif(1), then
				' tbEmpUnif(2), then the message. Element 0 is never tried.
				For iCod = iCod + 1 To VBLibrary.VB6ArrayMethods.UBound6((Me.tbEmpUnif), 1)
					PEmpresa = Me.tbEmpUnif(iCod)
					rsFil.Close()
					rsFil = Nothing
					GoTo ProximaEmpresa
				Next 
                Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & PEmpresa & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = CStr(-1)
				GoTo Sair
			End If
		Else
			' With opTpProc(0), the company type in sTpEmpresa decides the field: "1" reads the
			' CNPJ, and anything else reads the CPF.
			If Me.opTpProc(0).Value = True Then
				If Trim(Me.sTpEmpresa) = "1" Then
					fPesqCgcCompl = rsFil.Fields("filCGCCompleto").Value
				Else
					fPesqCgcCompl = rsFil.Fields("filCPFNumero").Value
				End If
			Else
				' Otherwise the branch's own data decides: a non-blank CNPJ wins and sets
				' tipoFilial "1", else the CPF is used with tipoFilial "2".
				If Not IsDBNull(rsFil.Fields("filCGCCompleto").Value) AndAlso Trim(rsFil.Fields("filCGCCompleto").Value) <> "" Then
					fPesqCgcCompl = rsFil.Fields("filCGCCompleto").Value
                    Me.tipoFilial = "1"
				Else
					fPesqCgcCompl = rsFil.Fields("filCPFNumero").Value
                    Me.tipoFilial = "2"
				End If
			End If
		End If
		
Sair: 
		' rsFil can be Nothing here if the query failed after a retry pass had already released
		' the previous recordset.
		If Not rsFil Is Nothing Then
			rsFil.Close()
		End If
        rsFil = Nothing
		
		PNmFil = ""
		
		Exit Function
		
CGCCOMPL_TRAP: 
		
        ' The handler's reply 4 retries the failing statement, 5 continues after it, and any other
        ' reply falls through to the failure result.
        iMsg = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
		Select Case iMsg
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		
        fPesqCgcCompl = CStr(-1)
		
		Resume Sair
		
	End Function
	
	
	''' <summary>
	''' Fills the branch name, CPF, address, phone and fax fields for PNroFilial. It returns 0 on
	''' success and -1 after a message on any lookup or format failure.
	''' </summary>
	Private Function fPesqFil(ByRef PNroFilial As Object) As Short
		Dim RStemp As ADODB.Recordset
		Dim PNmFil, PEmpresa, Str_Renamed, StrFax As String
		Dim iMsg As Short
		Dim iCod As Short
		
		On Error GoTo FILIAL_TRAP
		
		' Placeholder defaults, so callers still see blanks or "0" when the lookup fails part way.
		Me.nomeFilial = " "
		Me.cpfRespCNPJ = " "
		Me.rua = " "
		Me.numero = "0"
		Me.complem = " "
		Me.bairro = " "
		Me.cep = "0"
		Me.cidade = " "
		Me.estado = " "
		Me.dddtelef = "0"
		Me.Telefone = "0"
		Me.Fax = "0"
		PEmpresa = Me.sCodEmp
		iCod = 0
		
ProximaEmpresa: 
		
		PNmFil = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(PEmpresa, "'", "''") & "'"
		PNmFil = PNmFil & " AND filNroFilial = " & CLng(PNroFilial)
		RStemp = CR77LibLogin.HSIS.BDConexao.Execute(PNmFil)
		
		If RStemp.EOF Then
			If Me.chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & PEmpresa & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = CShort(-1)
				GoTo FILIAL_SAIDA_ERRO
			Else
				' Same company fallback as in fPesqCgcCompl: one tbEmpUnif entry per pass,
				' starting at index 1.
				For iCod = iCod + 1 To VBLibrary.VB6ArrayMethods.UBound6((Me.tbEmpUnif), 1)
					PEmpresa = Me.tbEmpUnif(iCod)
					RStemp.Close()
					RStemp = Nothing
					GoTo ProximaEmpresa
				Next 
                Call VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & PEmpresa & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = CShort(-1)
                GoTo FILIAL_SAIDA_ERRO
			End If
			
		End If
		
		Me.nomeFilial = Trim(RStemp.Fields("filNomeFilial").Value)
		Me.cpfRespCNPJ = Trim(RStemp.Fields("filCPFNumero").Value)
		' The street is built as the description for the branch's street-type code, a space, then
		' the street name.
		Me.rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & RStemp.Fields("filCodTipoLogradouro").Value, 0)
		Me.rua = Me.rua & " " & RStemp.Fields("filEndRua").Value
		Me.numero = RStemp.Fields("filEndNumero").Value
		Me.complem = RStemp.Fields("filEndComplem").Value
		Me.bairro = RStemp.Fields("filEndBairro").Value
		Me.cep = RStemp.Fields("filEndCEP").Value
		Me.cidade = RStemp.Fields("filEndCidade").Value
		Me.estado = RStemp.Fields("filEndEstado").Value
		
        ' The phone must be "DDD-number". For example, "11-5555" gives dddtelef "11" and Telefone
        ' "5555". A value with no hyphen gives message 374 and -1.
        Str_Renamed = Trim(RStemp.Fields("filTelefone").Value)
        iCod = InStr(Str_Renamed, "-")
        If iCod = 0 Then
            iMsg = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
            fPesqFil = CShort(-1)
            GoTo FILIAL_SAIDA_ERRO
        End If
        ' Both sides of the hyphen must be numeric, otherwise the same message 374 is shown.
        If Not VBLibrary.VB6Methods.IsNumeric6(Mid(Str_Renamed, 1, iCod - 1)) Then
            iMsg = CR77Lib.oErr.CR_Msg(374, 16, "DIRf")
            fPesqFil = CShort(-1)
            GoTo FILIAL_SAIDA_ERRO
        End If
        If Not VBLibrary.VB6Methods.IsNumeric6(Mid(Str_Renamed, iCod + 1, VBLibrary.VB6Methods.Len6(Str_Renamed))) Then
            iMsg = CR77Lib.oErr.CR_Msg(374, 16, "DIRF")
            fPesqFil = CShort(-1)
            GoTo FILIAL_SAIDA_ERRO
        End If

        Me.dddtelef = Mid(Str_Renamed, 1, iCod - 1)
        Me.Telefone = Mid(Str_Renamed, iCod + 1, VBLibrary.VB6Methods.Len6(Str_Renamed))

        ' Fax is optional: a null value stores "0". Otherwise it gets the same checks with message
        ' 375, and only the part after the hyphen is kept.
        If Not IsDBNull(RStemp.Fields("filFax").Value) Then
            StrFax = Trim(RStemp.Fields("filFax").Value)
            iCod = InStr(StrFax, "-")
            If iCod = 0 Then
                iMsg = CR77Lib.oErr.CR_Msg(375, 16, "DIRF")
                fPesqFil = CShort(-1)
                GoTo FILIAL_SAIDA_ERRO
            End If
            If Not VBLibrary.VB6Methods.IsNumeric6(Mid(StrFax, 1, iCod - 1)) Then
                iMsg = CR77Lib.oErr.CR_Msg(375, 16, "DIRf")
                fPesqFil = CShort(-1)
                GoTo FILIAL_SAIDA_ERRO
            End If
            If Not VBLibrary.VB6Methods.IsNumeric6(Mid(StrFax, iCod + 1, VBLibrary.VB6Methods.Len6(StrFax))) Then
                iMsg = CR77Lib.oErr.CR_Msg(375, 16, "DIRF")
                fPesqFil = CShort(-1)
                GoTo FILIAL_SAIDA_ERRO
            End If

            Me.Fax = Mid(StrFax, iCod + 1, VBLibrary.VB6Methods.Len6(StrFax))
        Else
            Me.Fax = "0"
        End If

        ' 0 is set only after every check above has passed; all failure paths jump past it.
        fPesqFil = CShort(0)

FILIAL_SAIDA_ERRO: 
		If Not RStemp Is Nothing Then
			RStemp.Close()
		End If
		RStemp = Nothing
		
		PNmFil = ""
		Exit Function
		
FILIAL_TRAP: 
        iMsg = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
		Select Case iMsg
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
        fPesqFil = CShort(-1)
		Resume FILIAL_SAIDA_ERRO
	End Function
	
	
	''' <summary>
	''' Loads the responsible branch (parameter 25 of PARAMETRO_EMPRESA) into filial_resp. It
	''' returns 0, or -1 with message 376 when the parameter is missing or blank.
	''' </summary>
	Private Function fPesqPrDirfEmp() As Short
		Dim RStemp As ADODB.Recordset
		Dim sSql As String
		Dim iMsg As Short
		On Error GoTo PrDirfEmp_Trap
		
		Me.filial_resp = ""
		
		sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(Me.sCodEmp, "'", "''") & "'"
		sSql = sSql & " AND parEmpNroSequencial = 25"
		RStemp = CR77LibLogin.HSIS.BDConexao.Execute(sSql)
		
		' If several rows match, the last one read wins.
		While Not RStemp.EOF
			Select Case RStemp.Fields("parEmpNroSequencial").Value
				Case 25
					Me.filial_resp = Trim(RStemp.Fields("parEmpConteudoParam").Value)
			End Select
			RStemp.MoveNext()
		End While
		
		' This early exit repeats the cleanup because Exit Function skips the PrDirfEmp_Sai label.
		If Me.filial_resp = "" Then
			iMsg = CR77Lib.oErr.CR_Msg(376, 16, "DIRF")
            fPesqPrDirfEmp = CShort(-1)
			If Not RStemp Is Nothing Then
				RStemp.Close()
			End If
			RStemp = Nothing
			
			sSql = ""
			Exit Function
		End If
		
        fPesqPrDirfEmp = CShort(0)
		
PrDirfEmp_Sai: 
		
		If Not RStemp Is Nothing Then
			RStemp.Close()
		End If
		RStemp = Nothing
		
		sSql = ""
		'--- fim do bloco de D I R F    P A R A M E T R O    por    E M P R E S A
		
		Exit Function
		
PrDirfEmp_Trap: 
		
        iMsg = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
		Select Case iMsg
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
        fPesqPrDirfEmp = CShort(-1)
		Resume PrDirfEmp_Sai
		
	End Function
	
	
    ''' <summary>
    ''' Expects a 13-character value: 10 integer characters and 3 final characters. Leading zeros of
    ''' the integer part are dropped and the final 3 are appended. For example, "0000012345678"
    ''' gives "12345678", and "0000000000045" gives "045".
    ''' </summary>
    Private Function fFmtVlr13x2(ByVal pValor) As String

        On Error GoTo Err_FMT13x2

        Dim vTemNum1 As Boolean
        Dim vDec, vInt, vFmtdVlr As String

        ' A value that CR_fFormataValor rates as 0 gives an empty string.
        If CR77Lib.oLib.CR_fFormataValor(pValor) = 0 Then
            fFmtVlr13x2 = ""
            Exit Function
        End If

        vDec = Strings.Right(pValor, 3)
        vInt = Strings.Left(pValor, 10)
        vTemNum1 = True
        vFmtdVlr = ""

        ' Characters are copied only from the first non-zero integer digit onward; after that,
        ' zeros are kept.
        For i As Short = 1 To 10
            If vTemNum1 = True Then
                If Mid(vInt, i, 1) <> 0 Then
                    vFmtdVlr = vFmtdVlr & Mid(vInt, i, 1)
                    vTemNum1 = False
                End If
            Else
                vFmtdVlr = vFmtdVlr & Mid(vInt, i, 1)
            End If
        Next i

        fFmtVlr13x2 = vFmtdVlr & vDec

        Exit Function
' Any runtime error, such as the numeric comparison on a non-digit character, yields an empty
' string.
Err_FMT13x2:
        fFmtVlr13x2 = ""
    End Function
    ''' <summary>
    ''' Same scheme with a 2-character integer part and a 2-character tail. For example, "0512"
    ''' gives "512", and "0005" gives "05".
    ''' </summary>
    Private Function fFmtVlr3x1(ByVal pValor) As String

        On Error GoTo Err_FMT3x1

        Dim vTemNum1 As Boolean
        Dim vDec, vInt, vFmtdVlr As String

        If CR77Lib.oLib.CR_fFormataValor(pValor) = 0 Then
            fFmtVlr3x1 = ""
            Exit Function
        End If

        vDec = Strings.Right(pValor, 2)
        vInt = Strings.Left(pValor, 2)
        vTemNum1 = True
        vFmtdVlr = ""

        For i As Short = 1 To 2
            If vTemNum1 = True Then
                If Mid(vInt, i, 1) <> 0 Then
                    vFmtdVlr = vFmtdVlr & Mid(vInt, i, 1)
                    vTemNum1 = False
                End If
            Else
                vFmtdVlr = vFmtdVlr & Mid(vInt, i, 1)
            End If
        Next i

        fFmtVlr3x1 = vFmtdVlr & vDec

        Exit Function
Err_FMT3x1:
        fFmtVlr3x1 = ""
    End Function
End Class
