' These routines load the company's branch address, phone and DIRF parameters from the FILIAL,
' PARAMETRO_EMPRESA and PARAMETRO_FILIAL tables into form-level fields, and handle the form's
' input events. When chkProcUnif is checked, lookups cover every company code in tbEmpUnif rather
' than only sCodEmp. The lookup functions return 0 on success and -1 on failure. They show their
' own message before returning -1, so callers only need to test the result. Each lookup hands
' runtime errors to oErr.CR_TrataErros, whose answer decides between retrying, continuing, or
' failing through the cleanup label Fim.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Partial Friend Class f76Dirf2012ES
	Inherits VBLibrary.VB6Form
	
    ''' <summary>
    ''' Fills the form-level name, CNPJ, address and phone fields for branch PNroFilial and returns
    ''' 0, or returns -1 after showing a message. In unified mode, if the branch is not found under
    ''' one company code, it tries the next codes in tbEmpUnif in turn.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Object) As Short
        Dim Sql As String
        Dim RdoFil As Recordset
        Dim Erro As Short
        Dim vTelefone As String
        Dim vFax As String
        Dim Posic As Short
        Dim vCodEmp As String

        On Error GoTo TrataErro

        ' Defaults are set first, so a failed lookup leaves blanks in the text fields and "0" in
        ' the numeric ones rather than values from an earlier call.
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
        vTelefone = ""
        vFax = ""

        vCodEmp = sCodEmp

        Posic = 0
        ' Normally runs once. The loop only repeats when the unified fallback jumps to
        ' TrataBuscaFilial, just before Loop, which reruns the query with a new vCodEmp.
        Do
            Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(vCodEmp, "'", "''") & "'"
            Sql = Sql & " AND filNroFilial = " & PNroFilial
            RdoFil = HSIS.BDConexao.Execute(Sql)
            If RdoFil.EOF Then
                ' Outside unified mode, a missing branch is final.
                If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & vCodEmp & "-" & PNroFilial, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                    fPesqFil = -1
                Else
                    ' The loop starts at Posic + 1, and Posic is 0 on the first miss, so each miss
                    ' resumes with the next company code. The first pass reassigns vCodEmp, closes
                    ' the recordset and jumps back to query again. The message below is reached
                    ' only once the array is exhausted.
                    For Posic = Posic + 1 To UBound6(tbEmpUnif, 1)
                        vCodEmp = tbEmpUnif(Posic)
                        RdoFil.Close()
                        RdoFil = Nothing
                        GoTo TrataBuscaFilial
                    Next Posic
                    'Se chegou aqui é pq Não existe o Estabelecimento Matriz nem as Filiais!
                    MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & vCodEmp & "-" & PNroFilial, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                    fPesqFil = -1
                End If
            Else
                nomeFilial = Trim(RdoFil.Fields("filNomeFilial").Value)
                cpfRespCNPJ = Trim(RdoFil.Fields("filCPFNumero").Value)

                'montando o endereço
                '-----------------------------------------
                rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & RdoFil.Fields("filCodTipoLogradouro").Value, 0)
                ' The street line is the street-type description looked up through oModObj, then a
                ' space, then filEndRua.
                rua = rua & " " & RdoFil.Fields("filEndRua").Value
                numero = RdoFil.Fields("filEndNumero").Value
                complem = RdoFil.Fields("filEndComplem").Value
                bairro = RdoFil.Fields("filEndBairro").Value
                cep = RdoFil.Fields("filEndCEP").Value
                cidade = RdoFil.Fields("filEndCidade").Value
                estado = RdoFil.Fields("filEndEstado").Value

                vTelefone = Trim(RdoFil.Fields("filTelefone").Value)

                ' The phone must be "DDD-number" with both sides numeric. For example,
                ' "27-33334444" gives Posic = 3, dddtelef = "27" and Telefone = "33334444". A
                ' missing dash or a non-numeric side shows message 374 and returns -1.
                Posic = InStr(vTelefone, "-")
                If Posic = 0 Then
                    Erro = oErr.CR_Msg(374, vbOKOnly + vbCritical, "DIRF")
                    fPesqFil = -1
                    GoTo Fim
                End If
                If Not IsNumeric6(Mid(vTelefone, 1, Posic - 1)) Then
                    Erro = oErr.CR_Msg(374, vbCritical + vbOKOnly, "DIRf")
                    fPesqFil = -1
                    GoTo Fim
                End If
                If Not IsNumeric6(Mid(vTelefone, Posic + 1, Len6(vTelefone))) Then
                    Erro = oErr.CR_Msg(374, vbOKOnly + vbCritical, "DIRF")
                    fPesqFil = -1
                    GoTo Fim
                End If
                dddtelef = Mid(vTelefone, 1, Posic - 1)
                ' Mid with length Len6(vTelefone) simply takes everything after the dash, because
                ' Mid stops at the end of the string.
                Telefone = Mid(vTelefone, Posic + 1, Len6(vTelefone))
                ' A null fax is allowed and becomes "0". A fax that is present must pass the same
                ' dash and numeric checks, with message 375.
                If Not IsDBNull(RdoFil.Fields("filFax").Value) Then
                    vFax = Trim(RdoFil.Fields("filFax").Value)

                    Posic = InStr(vFax, "-")
                    If Posic = 0 Then
                        Erro = oErr.CR_Msg(375, vbOKOnly + vbCritical, "DIRF")
                        fPesqFil = -1
                        GoTo Fim
                    End If
                    If Not IsNumeric6(Mid(vFax, 1, Posic - 1)) Then
                        Erro = oErr.CR_Msg(375, vbCritical + vbOKOnly, "DIRf")
                        fPesqFil = -1
                        GoTo Fim
                    End If
                    If Not IsNumeric6(Mid(vFax, Posic + 1, Len6(vFax))) Then
                        Erro = oErr.CR_Msg(375, vbOKOnly + vbCritical, "DIRF")
                        fPesqFil = -1
                        GoTo Fim
                    End If
                    ' Only the part after the dash is kept for Fax. The fax area code is validated
                    ' but discarded.
                    Fax = Mid(vFax, Posic + 1, Len6(vFax))
                Else
                    Fax = "0"
                End If
                fPesqFil = 0
            End If
            ' Every outcome of a single pass leaves the loop here. Only the GoTo in the unified
            ' fallback skips this line.
            Exit Do
TrataBuscaFilial:
        Loop
Fim:
        ' Runs on every exit path, including after the error handler's Resume Fim, so the
        ' recordset is always closed.
        If Not RdoFil Is Nothing Then RdoFil.Close()
        RdoFil = Nothing
        Sql = ""
        Exit Function

TrataErro:
        ' A result of 4 retries the failing statement and 5 continues after it. Any other result
        ' returns -1 through Fim.
        Erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
        Select Case Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqFil = -1
        Resume Fim
    End Function

    ''' <summary>
    ''' Reads parameter sequence 25 of the company into filial_resp. It returns -1 with message 376
    ''' when the row is missing or its content is blank after trimming.
    ''' </summary>
    Private Function fPesqPrDirfEmp() As Short
        Dim Sql As String
        Dim RdoPar As Recordset
        Dim Erro As Short

        On Error GoTo TrataErro

        filial_resp = ""

        Sql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parEmpNroSequencial = 25"
        RdoPar = HSIS.BDConexao.Execute(Sql)
        ' The query already filters on sequence 25, so the Select only confirms it. If several
        ' rows match, the last one wins.
        Do While Not RdoPar.EOF
            Select Case RdoPar.Fields("parEmpNroSequencial").Value
                Case 25
                    filial_resp = Trim(RdoPar.Fields("parEmpConteudoParam").Value)
            End Select
            RdoPar.MoveNext()
        Loop
        If filial_resp = "" Then
            Erro = oErr.CR_Msg(376, vbCritical + vbOKOnly, "DIRF")
            fPesqPrDirfEmp = -1
            GoTo Fim
        End If
        '
        fPesqPrDirfEmp = 0

Fim:
        If Not RdoPar Is Nothing Then RdoPar.Close()
        RdoPar = Nothing
        Sql = ""
        Exit Function

TrataErro:
        Erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
        Select Case Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrDirfEmp = -1
        Resume Fim
    End Function

    ''' <summary>
    ''' Removes leading zeros from the first 10 characters of pValor and keeps the last 3 unchanged.
    ''' For "0000012345678" the left part is "0000012345" and the right part is "678", giving
    ''' "12345678". For "0000000000050" the result is just "050".
    ''' </summary>
    Private Function fFmtVlr13x2(ByVal pValor As String) As String
        'responsável pela formatação do retorno em 13X2
        Dim vRetorno As String
        Dim inicio As Boolean
        Dim parteDir As String
        Dim parteEsq As String
        Dim vCont As Short

        On Error GoTo TrataErro

        ' A value that CR_fFormataValor reports as zero yields an empty string instead of digits.
        If oLib.CR_fFormataValor(pValor) = 0 Then
            fFmtVlr13x2 = ""
            Exit Function
        End If

        parteDir = VB.Right(pValor, 3) ' pega os últimos 3
        parteEsq = VB.Left(pValor, 10) ' pega os primeiros 10
        inicio = True
        vRetorno = ""
        For vCont = 1 To 10
            If inicio Then
                ' CDbl raises an error on a non-digit character. The handler below then returns ""
                ' for the whole value.
                If CDbl(Mid(parteEsq, vCont, 1)) <> 0 Then
                    vRetorno = vRetorno & Mid(parteEsq, vCont, 1)
                    inicio = False
                End If
            Else
                vRetorno = vRetorno & Mid(parteEsq, vCont, 1)
            End If
        Next 	'Repete processo até o final da String
        fFmtVlr13x2 = vRetorno & parteDir
        Exit Function
TrataErro:
        fFmtVlr13x2 = ""
    End Function

    ''' <summary>
    ''' Checks the per-branch parameters demanded by the options chosen on the form. It fills
    ''' vtRegRec (numeric regime from sequence 14) and vtSitEst (status letter from sequence 15),
    ''' both indexed by branch number. It returns -1 after a message when a branch lacks the
    ''' required data.
    ''' </summary>
    Private Function fPesqPrDirfFil() As Short
        Dim Erro, vCont, vCont1, vCont2 As Short
        Dim vrRegRec, vrSitEst As String
        Dim vRecs, vRecs1 As Recordset

        On Error GoTo TrataErro

        vCont1 = 0
        vCont2 = 0
        vrRegRec = ""
        vrSitEst = ""
        fPesqPrDirfFil = 0

        'Consultando unidades para alocar Telefone e Regime de Receitas e/ou Recolhimento
        '-------------------------------------------
        Sql = "SELECT Max(filNroFilial) AS M"
        ' The same company filter is built twice: once for the maximum branch number, then for the
        ' branch list itself.
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'" 'não é unificada
        Else
            ' In unified mode the codes are joined with OR inside parentheses. With tbEmpUnif =
            ' {"A","B"} the filter becomes " (filCodEmpresa = 'A' OR filCodEmpresa = 'B' )".
            For vCont = 1 To UBound6(tbEmpUnif, 1)
                If vCont = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
                End If
            Next vCont
            Sql = Sql & " )"
        End If

        vRecs = HSIS.BDConexao.Execute(Sql)
        ' The arrays are sized from the highest branch number, so every branch number can be used
        ' directly as an index. No branches at all yields message 149 and -1.
        If Not vRecs.EOF AndAlso Not IsDBNull(vRecs.Fields("M").Value) Then
            ReDim vtRegRec(CInt(vRecs.Fields("M").Value))
            ReDim vtSitEst(CInt(vRecs.Fields("M").Value))
        Else
            Erro = oErr.CR_Msg(149, vbCritical + vbOKOnly, "Crítica")
            fPesqPrDirfFil = -1
            GoTo Fim
        End If

        Sql = "SELECT *"
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'" 'não é unificada
        Else
            For vCont = 1 To UBound6(tbEmpUnif, 1)
                If vCont = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(vCont), "'", "''") & "'"
                End If
            Next vCont
            Sql = Sql & " )"
        End If

        ' Because the arrays are indexed by branch number alone, in unified mode a branch number
        ' shared by several companies keeps the values of the last company in this ordering.
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
        vRecs.Close()
        vRecs = Nothing
        vRecs = HSIS.BDConexao.Execute(Sql)
        Do While Not vRecs.EOF
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace("" & vRecs.Fields("filCodEmpresa").Value, "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & vRecs.Fields("FilNroFilial").Value
            ' Sequence 14 is read into vrRegRec and used as the numeric revenue-regime value.
            ' Sequence 15 is read into vrSitEst and used as the bookkeeping status, whatever the
            ' labels below say.
            Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"

            If Not vRecs1 Is Nothing Then vRecs1.Close()
            vRecs1 = Nothing
            vRecs1 = HSIS.BDConexao.Execute(Sql)
            ' A branch with neither parameter fails only if one of the two options needing them is
            ' selected. Otherwise the branch is skipped.
            If vRecs1.EOF Then

                If opRegRec(1).Value Then 'Foi Informado que o RR foi escriturado em livro próprio?
                    Erro = oErr.CR_Msg(295, vbInformation + vbOKOnly, "DIRF")
                    fPesqPrDirfFil = -1
                    ' The flags are zeroed because the message has already been shown here, so the
                    ' summary check after the loop does not show it again.
                    vCont1 = 0
                    vCont2 = 0
                    Exit Do
                End If

                If opSitEst(3).Value Then 'Foi Informado que a escrituração foi centralizada na Matriz?
                    Erro = oErr.CR_Msg(296, vbOKOnly + vbInformation, "DIRF")
                    fPesqPrDirfFil = -1
                    vCont1 = 0
                    vCont2 = 0
                    Exit Do
                End If
            Else
                Do While Not vRecs1.EOF

                    Select Case vRecs1.Fields("parFilNroSequencial").Value
                        Case 14 'Telefone
                            vrRegRec = Trim(vRecs1.Fields("parFilConteudoParam").Value)
                        Case 15 'Fax
                            vrSitEst = Trim(vRecs1.Fields("parFilConteudoParam").Value)
                    End Select
                    vRecs1.MoveNext()
                    DoEvents6()

                Loop

                ' The regime must be non-empty and numeric. It is stored through Val, so "3"
                ' becomes 3.
                If opRegRec(1).Value Then
                    If vrRegRec = "" Or Not IsNumeric6(vrRegRec) Then
                        vCont1 = -1
                        Exit Do
                    End If
                    vtRegRec(vRecs.Fields("FilNroFilial").Value) = Val(vrRegRec)
                End If

                If opSitEst(3).Value Then
                    ' Only O, R, E and N are accepted, and E is stored as R.
                    If vrSitEst <> "O" And vrSitEst <> "R" And vrSitEst <> "E" And vrSitEst <> "N" Then
                        vCont2 = -1
                        Exit Do
                    End If

                    If vrSitEst = "E" Then
                        vtSitEst(vRecs.Fields("FilNroFilial").Value) = "R"
                    Else
                        vtSitEst(vRecs.Fields("FilNroFilial").Value) = vrSitEst
                    End If
                End If

                ' Cleared per branch so a branch lacking one of the rows does not inherit the
                ' previous branch's value.
                vrRegRec = ""
                vrSitEst = ""

            End If
            vRecs.MoveNext()
            DoEvents6()
        Loop

        ' Invalid values found while the rows existed are reported here, after the loop stops,
        ' with the same message numbers as the missing-row case.
        If vCont1 = -1 Or vCont2 = -1 Then
            If vCont1 = -1 Then
                Erro = oErr.CR_Msg(295, vbInformation + vbOKOnly, "DIRF")
            End If
            If vCont2 = -1 Then
                Erro = oErr.CR_Msg(296, vbOKOnly + vbInformation, "DIRF")
            End If
            fPesqPrDirfFil = -1
        End If

Fim:
        ' Closes a recordset only when it is open, because either may already be closed or never
        ' opened, depending on where the function left off.
        If Not vRecs Is Nothing AndAlso vRecs.State = ObjectStateEnum.adStateOpen Then vRecs.Close()
        If Not vRecs1 Is Nothing AndAlso vRecs1.State = ObjectStateEnum.adStateOpen Then vRecs1.Close()
        vRecs = Nothing
        vRecs1 = Nothing
        Exit Function
TrataErro:
        Erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaParâmFilial")
        Select Case Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrDirfFil = -1
        Resume Fim
    End Function


	''' <summary>
	''' Option 0 clears and disables the event date; options 1 to 3 enable it without changing its
	''' text.
	''' </summary>
	Private Sub opSitDecl_Click(ByRef Index As Short)
		
		Select Case Index
			Case 0
				txeDataEvento.Text = ""
				txeDataEvento.Enabled = False
			Case 1
				txeDataEvento.Enabled = True
			Case 2
				txeDataEvento.Enabled = True
			Case 3
				txeDataEvento.Enabled = True
		End Select
	End Sub
	
	''' <summary>
	''' Receives the pick-list result. Only index 4 is handled, and any call resets the mouse
	''' pointer.
	''' </summary>
	Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
		
		' A cancelled or empty pick for index 4 clears the chosen group code and its description.
		If Not Status Then
			If Indice = 4 Then
				vrCodGrupo = 0
				txDenomGrupo.Text = ""
			End If
			MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
			Exit Sub
		End If
		
		Select Case Indice
			
			Case 4 'GrupoParticipante
				'UPGRADE_WARNING: Couldn't resolve default property of object PL1.Retorno1. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				vrCodGrupo = Val(PL1.Retorno1)
				'UPGRADE_WARNING: Couldn't resolve default property of object PL1.Retorno2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				txDenomGrupo.Text = PL1.Retorno2
				' Selecting a group also sets opGrupo(1), so the option matches the filled fields.
				opGrupo(1).Value = True
		End Select
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
		Dim Erro As Short
		' The handler's result is not used; the pick-list error is only reported.
		Erro = oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
		MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
	End Sub
	
	Private Sub txeAnoRef_GotFocus() Handles txeAnoRef.GotFocus
		' Takes the first 4 characters of the # string, giving the mask "####" for a four-digit
		' year.
		txeAnoRef.Mask = Mid6("#################", 1, 4)
	End Sub
	Private Sub txeAnoRef_LostFocus() Handles txeAnoRef.LostFocus
		If CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) <> "" Then
            ' A year such as 2012 yields dtInicio "01/01/2012" and DtFinal "31/12/2012". An empty
            ' field clears both.
            dtInicio = "01/01/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            dtInicio = Format6(dtInicio, "dd/mm/yyyy")
            DtFinal = "31/12/" & CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
            DtFinal = Format6(DtFinal, "dd/mm/yyyy")
        Else
            dtInicio = ""
            DtFinal = ""
        End If

    End Sub


    Private Sub txeCPF_GotFocus() Handles txeCPF.GotFocus
		txeCPF.Mask = CPFMask
		txeCPF.Format = ""
	End Sub
	
	''' <summary>
	''' On Enter (key 13) the CPF must have 11 characters and pass CR_fCalcDgCPF's check-digit test.
	''' Otherwise message 275 is shown and focus stays in the field.
	''' </summary>
	Private Sub txeCPF_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCPF.KeyDown
		Dim st As String
		If KeyCode = 13 Then
			st = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF))
			If Len6(st) = 11 Then
				If Not oLib.CR_fCalcDgCPF(st) Then
					Dim Erro As Short
					Erro = oErr.CR_Msg(275, vbInformation + vbOKOnly, "Crítica")
					txeCPF.SetFocus()
					Exit Sub
				End If
			Else
				Dim Erro As Short
				Erro = oErr.CR_Msg(275, vbOKOnly + vbInformation, "Crítica")
				txeCPF.SetFocus()
			End If
		End If
	End Sub
	
	Private Sub txeCpfRespEst_GotFocus() Handles txeCpfRespEst.GotFocus
		txeCpfRespEst.Mask = CPFMask
		txeCpfRespEst.Format = ""
	End Sub
	
	''' <summary>
	''' Applies the same Enter-key CPF rule as txeCPF to the responsible person's CPF.
	''' </summary>
	Private Sub txeCpfRespEst_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short) Handles txeCpfRespEst.KeyDown
		Dim st As String
		If KeyCode = 13 Then
			st = CStr(CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst))
			If Len6(st) = 11 Then
				If Not oLib.CR_fCalcDgCPF(st) Then
					Dim Erro As Short
					Erro = oErr.CR_Msg(275, vbInformation + vbOKOnly, "Crítica")
					txeCpfRespEst.SetFocus()
					Exit Sub
				End If
			Else
				Dim Erro As Short
				Erro = oErr.CR_Msg(275, vbOKOnly + vbInformation, "Crítica")
				txeCpfRespEst.SetFocus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' On Enter, non-numeric text shows message 24 and keeps focus. Numeric text is reformatted
	''' with two decimals and grouping, so 1234.5 becomes "1,234.50" under the current number
	''' format.
	''' </summary>
	Private Sub txVal_KeyPress(ByRef KeyAscii As Short) Handles txVal.KeyPress
		If KeyAscii = 13 Then
			If Not IsNumeric6(txVal.Text) Then
				Dim Erro As Short
				Erro = oErr.CR_Msg(24, vbOKOnly + vbCritical, "Crítica")
				txVal.SetFocus()
				Exit Sub
			End If
			txVal.Text = Format6(txVal.Text, "#,##0.00")
		End If
	End Sub
	
	''' <summary>
	''' Leaving the field reformats numeric text silently. Non-numeric text is left as typed, with
	''' no message.
	''' </summary>
	Private Sub txVal_LostFocus() Handles txVal.LostFocus
		If IsNumeric6(txVal.Text) Then
			txVal.Text = Format6(txVal.Text, "#,##0.00")
		End If
	End Sub
	
	''' <summary>
	''' Applies the same Enter-key rule as txVal: message 24 for non-numeric text, two-decimal
	''' formatting otherwise.
	''' </summary>
	Private Sub txValAnualMinimo_KeyPress(ByRef KeyAscii As Short) Handles txValAnualMinimo.KeyPress
		If KeyAscii = 13 Then
			If Not IsNumeric6(txValAnualMinimo.Text) Then
				Dim Erro As Short
				Erro = oErr.CR_Msg(24, vbOKOnly + vbCritical, "Crítica")
				txValAnualMinimo.SetFocus()
				Exit Sub
			End If
			txValAnualMinimo.Text = Format6(txValAnualMinimo.Text, "#,##0.00")
		End If
	End Sub
	
	
	''' <summary>
	''' Like txVal, it reformats numeric text on leaving the field and leaves other text untouched.
	''' </summary>
	Private Sub txValAnualMinimo_LostFocus() Handles txValAnualMinimo.LostFocus
		If IsNumeric6(txValAnualMinimo.Text) Then
			txValAnualMinimo.Text = Format6(txValAnualMinimo.Text, "#,##0.00")
		End If
	End Sub
End Class
