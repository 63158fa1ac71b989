' Loads and unloads a DIRF generation form and looks up branch, company-parameter and
' branch-parameter data for it. Form_Load hands the shared database connection to oDrf, oDrfOcor
' and oDrfDet, sets up the report manager and increments I_ProcGeracaoAtivo, which Form_Unload
' decrements. The lookup functions return 0 or -1 (fPesqCgcCompl returns "-1") and leave their
' results in form-level fields such as tipoFilial, nomeFilial, the address and phone fields,
' filial_resp, vtRegRec and vtSitEst, which callers read afterwards. When chkProcUnif is checked,
' branch lookups also search the company codes held in tbEmpUnif. Errors go to oErr.CR_TrataErros:
' 4 retries the failing statement, 5 skips it, and any other result marks failure and runs the
' cleanup at Final.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports System.Windows.Forms
Partial Friend Class f76Dirf2017ES
	Inherits VBLibrary.VB6Form

    Private Sub Form_Load() Handles MyBase.Load
        Call setaHelpContextID(Me)
        Me.Top = 45
        Me.Left = 45

        Me.Icon = FMDI.Icon

        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")

        If oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If
        chkGlobal.Enabled = False

        sCodEmp = HSIS.CodEmpresa

        ' The three data objects get the same connection and database class as HSIS, so their
        ' queries run against the database this form reads. oDrfDet exposes the settings under
        ' different property names.
        With oDrf
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        With oDrfOcor
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        With oDrfDet
            .BDConexao = HSIS.BDConexao
            .BDClasse = HSIS.BDClasse
        End With

		' The suspended-requirement checkbox is shown only for these two CustomID values.
		If HSIS.CustomID = "CST0037" Or HSIS.CustomID = "DMS0000" Then
			chkExigSusp.Visible = True
		Else
			chkExigSusp.Visible = False
		End If
		
		
		Report1 = New CRRelMgr80.CRGerenciadorRelatorios
		Call CR_s77SetRPreviewDim(Report1, "DIRF")


        oAudit.CR_Registra("DIRF")
        ' Paired with the decrement at the end of Form_Unload, so the counter reflects how many of
        ' these forms are open.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        ' Resume Next lets each cleanup step run even if an earlier one raises, for example
        ' closing a dataset that was never opened, so the counter decrement is still reached.
        On Error Resume Next

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ChDrive(HSIS.Drive)

        dsethea.Close()
        dsethea = Nothing

        dsetdet.Close()
        dsetdet = Nothing

        Sql = ""

        ' Clearing the default instance makes the next My.Forms access create a new form, not
        ' reuse this one.
        My.Forms.f76Dirf2017ES = Nothing

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1
    End Sub


	
	''' <summary>
	''' Returns the branch's CNPJ (filCGCCompleto) or CPF (filCPFNumero), or "-1" after showing a
	''' message when the branch is not found or an error occurs.
	''' </summary>
	Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String
		Dim sSql As String
        Dim iDestino As Short
		Dim sCodEmpAux As String
		
        On Error GoTo TrataErro

		fPesqCgcCompl = ""
		' tipoFilial is reset first so a value left by a previous call never survives a failed
		' lookup.
		tipoFilial = ""
		
		sCodEmpAux = sCodEmp
		
		iDestino = 0
NovoCodEmp:
		' Val turns the branch number into a number before it goes into the SQL. An empty or
		' non-numeric value becomes 0.
		sSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmpAux, "'", "''") & "' and  filNroFilial = " & Val("" & PNroFilial)
		Dim rds As ADODB.Recordset
		rds = HSIS.BDConexao.Execute(sSql)
		
		If rds.EOF Then
            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpAux & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            Else
                ' iDestino is set before the NovoCodEmp label and is not reset there, so each pass
                ' starts one index further. Before Next is reached, the loop body switches the
                ' company code and jumps back. With tbEmpUnif(1..2), the code tries sCodEmp, then
                ' tbEmpUnif(1), then tbEmpUnif(2). When the start index passes the upper bound,
                ' the body is skipped and the error message below appears.
                For iDestino = iDestino + 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    sCodEmpAux = tbEmpUnif(iDestino)
                    rds.Close()
                    rds = Nothing
                    GoTo NovoCodEmp
                Next iDestino
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpAux & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            End If
        ElseIf opTpProc(0).Value Then
            If Trim(sTpEmpresa) = "1" Then
                fPesqCgcCompl = rds.Fields("filCGCCompleto").Value
            Else
                fPesqCgcCompl = rds.Fields("filCPFNumero").Value
            End If
        Else
            ' Otherwise each branch decides for itself. A non-null, non-blank CNPJ gives
            ' tipoFilial "1". A null or blank CNPJ falls back to the CPF with tipoFilial "2".
            If Not IsDBNull(rds.Fields("filCGCCompleto").Value) Then
                If Trim(rds.Fields("filCGCCompleto").Value) <> "" Then
                    fPesqCgcCompl = rds.Fields("filCGCCompleto").Value
                    tipoFilial = "1"
                Else
                    fPesqCgcCompl = rds.Fields("filCPFNumero").Value
                    tipoFilial = "2"
                End If
            Else
                fPesqCgcCompl = rds.Fields("filCPFNumero").Value
                tipoFilial = "2"
            End If
        End If

Final:
        ' The check covers an error raised before Execute assigned rds.
        If Not rds Is Nothing Then
            rds.Close()
        End If
        rds = Nothing

        sSql = ""

        Exit Function
TrataErro:
        ' CR_TrataErros decides the recovery: 4 re-runs the failing statement, 5 continues after
        ' it, and anything else falls through to return "-1".
        Select Case oErr.CR_TrataErros(ERR.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqCgcCompl = "-1"
        Resume Final

    End Function

    ''' <summary>
    ''' Fills the branch name, CPF, address, phone and fax fields from FILIAL. Returns 0 on success
    ''' and -1 when the branch is missing, the phone or fax is malformed, or an error occurs.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Object) As Short
        Dim sSql As String
        Dim iResp As Short
        Dim iDestino As Short
        Dim sCodEmpAux As String
        Dim sTel As String
        Dim sFax As String

        On Error GoTo TrataErro

        ' Blank or "0" placeholders make sure every field holds a value even when the lookup fails
        ' partway through.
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

        sCodEmpAux = sCodEmp

        iDestino = 0
' Same company fallback as in fPesqCgcCompl: iDestino walks tbEmpUnif once across the GoTo jumps.
NovoCodEmp:
        sSql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(sCodEmpAux, "'", "''") & "'"
        sSql = sSql & " AND filNroFilial = " & Val("" & PNroFilial)
        Dim rds As ADODB.Recordset
        rds = HSIS.BDConexao.Execute(sSql)

        If rds.EOF Then
            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpAux & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            Else
                For iDestino = iDestino + 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    sCodEmpAux = tbEmpUnif(iDestino)
                    rds.Close()
                    rds = Nothing
                    GoTo NovoCodEmp
                Next iDestino
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & sCodEmpAux & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            End If
        Else
            nomeFilial = Trim(rds.Fields("filNomeFilial").Value)
            cpfRespCNPJ = Trim(rds.Fields("filCPFNumero").Value)
            ' The street field starts with the description that oModObj returns for the TPLOGRAD
            ' street-type code, followed by the street name.
            rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rds.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & rds.Fields("filEndRua").Value
            numero = rds.Fields("filEndNumero").Value
            complem = rds.Fields("filEndComplem").Value
            bairro = rds.Fields("filEndBairro").Value
            cep = rds.Fields("filEndCEP").Value
            cidade = rds.Fields("filEndCidade").Value
            estado = rds.Fields("filEndEstado").Value
            sTel = Trim(rds.Fields("filTelefone").Value)
            ' The phone must be in "area-number" form. For "27-33334444", InStr gives 3, so
            ' dddtelef becomes "27" and Telefone becomes "33334444". No hyphen, or a non-numeric
            ' part, shows message 374 and returns -1.
            iDestino = InStr(sTel, "-")
            If iDestino = 0 Then
                iResp = oErr.CR_Msg(374, 16, "DIRF")
                fPesqFil = -1
            ElseIf Not IsNumeric6(Mid(sTel, 1, iDestino - 1)) Then
                iResp = oErr.CR_Msg(374, 16, "DIRf")
                fPesqFil = -1
            ElseIf Not IsNumeric6(Mid(sTel, iDestino + 1, Len6(sTel))) Then
                iResp = oErr.CR_Msg(374, 16, "DIRF")
                fPesqFil = -1
            Else
                dddtelef = Mid(sTel, 1, iDestino - 1)
                Telefone = Mid(sTel, iDestino + 1, Len6(sTel))
                ' The fax is optional: null keeps "0". When present, it must have the same
                ' "area-number" form (message 375 otherwise), but only the part after the hyphen
                ' is stored.
                If Not IsDBNull(rds.Fields("filFax").Value) Then
                    sFax = Trim(rds.Fields("filFax").Value)
                    iDestino = InStr(sFax, "-")
                    If iDestino = 0 Then
                        iResp = oErr.CR_Msg(375, 16, "DIRF")
                        fPesqFil = -1
                    ElseIf Not IsNumeric6(Mid(sFax, 1, iDestino - 1)) Then
                        iResp = oErr.CR_Msg(375, 16, "DIRf")
                        fPesqFil = -1
                    ElseIf Not IsNumeric6(Mid(sFax, iDestino + 1, Len6(sFax))) Then
                        iResp = oErr.CR_Msg(375, 16, "DIRF")
                        fPesqFil = -1
                    Else
                        Fax = Mid(sFax, iDestino + 1, Len6(sFax))
                        fPesqFil = 0
                    End If
                Else
                    Fax = "0"
                    fPesqFil = 0
                End If
            End If
        End If

Final:
        If Not rds Is Nothing Then
            rds.Close()
        End If
        rds = Nothing

        sSql = ""
        Exit Function
TrataErro:
        iResp = oErr.CR_TrataErros(ERR.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
        Select Case iResp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqFil = -1
        Resume Final

    End Function


    ''' <summary>
    ''' Reads company parameter 25 (the responsible branch) into filial_resp. Returns -1 with
    ''' message 376 when it is missing or blank.
    ''' </summary>
    Private Function fPesqPrDirfEmp() As Short
        Dim Sql As String
        Dim iDestino As Short

        On Error GoTo TrataErro

        filial_resp = ""

        'Pesquisa o parâmetro 25 - Filial responsável
        Sql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parEmpNroSequencial = 25"
        Dim rds As ADODB.Recordset
        rds = HSIS.BDConexao.Execute(Sql)

        ' If several rows came back, the last row's value is the one that stays.
        Do While Not rds.EOF


            Select Case rds.Fields("parEmpNroSequencial").Value
                Case 25 'Filial responsável
                    filial_resp = Trim(rds.Fields("parEmpConteudoParam").Value)
            End Select


            rds.MoveNext()

        Loop

        'Verifica se o parâmetro 25 foi preenchido
        If filial_resp = "" Then
            iDestino = oErr.CR_Msg(376, 16, "DIRF")
            fPesqPrDirfEmp = -1
            ' The early exit repeats the cleanup at Final because it leaves before that label.
            If Not rds Is Nothing Then
                rds.Close()
            End If
            rds = Nothing
            Sql = ""
            Exit Function
        End If

        fPesqPrDirfEmp = 0
Final:
        If Not rds Is Nothing Then
            rds.Close()
        End If
        rds = Nothing
        Sql = ""
        Exit Function
TrataErro:
        iDestino = oErr.CR_TrataErros(ERR.Number, ErrorToString(), 0, "PesquisaParâmEmpresa")
        Select Case iDestino
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrDirfEmp = -1
        Resume Final

    End Function

    ''' <summary>
    ''' Expects pValor as a fixed-width digit string. It strips leading zeros from the first ten
    ''' characters and appends the last three unchanged. For example, "0000012345678" becomes
    ''' "12345" &amp; "678" = "12345678". Returns "" when oLib.CR_fFormataValor gives 0, or on any
    ''' error.
    ''' </summary>
    Private Function fFmtVlr13x2(ByVal pValor As Object) As String
        Dim sVlr13x2 As String
        Dim bZero As Boolean
        Dim ParteDec As String
        Dim ParteInt As String

        On Error GoTo DeuErro

        If oLib.CR_fFormataValor(pValor) = 0 Then
            fFmtVlr13x2 = ""
            Exit Function
        End If

        ParteDec = VB.Right(CStr(pValor), 3)
        ParteInt = VB.Left(CStr(pValor), 10)

        bZero = True

        sVlr13x2 = ""
        For i As Short = 1 To 10
            If bZero Then
                ' With Option Strict Off, each character is converted to a number for this
                ' comparison. A non-digit raises an error and goes to DeuErro, which returns "".
                ' If all ten characters are zero, only ParteDec remains; "0000000000050" gives
                ' "050".
                If Mid(ParteInt, i, 1) <> 0 Then
                    sVlr13x2 = sVlr13x2 & Mid(ParteInt, i, 1)
                    bZero = False
                End If
            Else
                sVlr13x2 = sVlr13x2 & Mid(ParteInt, i, 1)
            End If
        Next i

        fFmtVlr13x2 = sVlr13x2 & ParteDec

        Exit Function
DeuErro:
        fFmtVlr13x2 = ""
    End Function

    ''' <summary>
    ''' Fills vtRegRec (parameter 14, the numeric registration regime) and vtSitEst (parameter 15,
    ''' the establishment status), indexed by branch number, for every branch of the company or of
    ''' the unified companies. Returns -1 after a message on any missing or invalid value.
    ''' </summary>
    Private Function fPesqPrDirfFil() As Short
        Dim cErrRegRec, cErrStatus As Short
        Dim Erro, iEmp, qtd As Short
        Dim parRegistroRecupera As String
        Dim parStatus As String
        Dim rds As ADODB.Recordset
        Dim rsParamFil As ADODB.Recordset

        On Error GoTo TrataErro

        cErrRegRec = 0
        cErrStatus = 0
        parRegistroRecupera = ""
        parStatus = ""
        fPesqPrDirfFil = 0

        ' The WHERE clause is either the single company or an OR list over tbEmpUnif in
        ' parentheses. For two codes A and B it reads "(filCodEmpresa = 'A' OR filCodEmpresa = 'B'
        ' )".
        Sql = "SELECT Max(filNroFilial) AS M"
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            qtd = VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For iEmp = 1 To qtd
                If iEmp = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
                End If
            Next iEmp
            Sql = Sql & " )"
        End If

        rds = HSIS.BDConexao.Execute(Sql)

        'Verifica se já existem filiais cadastrados
        If Not rds.EOF AndAlso Not IsDBNull(rds.Fields("M").Value) Then
            ' Both arrays are sized to the highest branch number so FilNroFilial can index them
            ' directly. In unified mode, equal branch numbers from different companies share one
            ' slot, and the last one in ORDER BY order wins.
            ReDim vtRegRec(CInt(rds.Fields("M").Value))
            ReDim vtSitEst(CInt(rds.Fields("M").Value))
        Else
            'Não há filiais cadastrados - aborta processamento
            Erro = oErr.CR_Msg(149, 16, "Crítica")
            ' With no branches at all, message 149 was shown above; the function stops before the
            ' arrays are used.
            fPesqPrDirfFil = -1
            GoTo Final
        End If

        Sql = "SELECT *"
        Sql = Sql & " FROM FILIAL WHERE"
        If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            qtd = VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            For iEmp = 1 To qtd
                If iEmp = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iEmp), "'", "''") & "'"
                End If
            Next iEmp
            Sql = Sql & " )"
        End If
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"
        rds.Close()
        rds = HSIS.BDConexao.Execute(Sql)

        Do While Not rds.EOF
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace("" & rds.Fields("filCodEmpresa").Value, "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & rds.Fields("FilNroFilial").Value
            Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"
            ' The parameter recordset from the previous branch is closed before it is reused.
            If Not rsParamFil Is Nothing AndAlso rsParamFil.State <> ADODB.ObjectStateEnum.adStateClosed Then rsParamFil.Close()
            rsParamFil = HSIS.BDConexao.Execute(Sql)

            ' A branch with neither parameter fails at once, but only if the option that needs it
            ' is selected. The counters are reset so the general message after the loop is not
            ' shown as well.
            If rsParamFil.EOF Then

                'Verifica se as filiais informaram regime/status
                If opRegRec(1).Value Then
                    Erro = oErr.CR_Msg(295, 64, "DIRF" & " " & " Empresa: " & rds.Fields("filCodEmpresa").Value & " Filial: " & rds.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = -1
                    cErrRegRec = 0
                    cErrStatus = 0
                    Exit Do
                End If

                'Verifica se a filial informou o  estabelecimento
                If opSitEst(3).Value Then
                    Erro = oErr.CR_Msg(296, 64, "DIRF" & " " & " Empresa: " & rds.Fields("filCodEmpresa").Value & " Filial: " & rds.Fields("FilNroFilial").Value)
                    fPesqPrDirfFil = -1
                    cErrRegRec = 0
                    cErrStatus = 0
                    Exit Do
                End If
            End If

            Do Until rsParamFil.EOF
                Select Case rsParamFil.Fields("parFilNroSequencial").Value
                    Case 14
                        parRegistroRecupera = Trim(rsParamFil.Fields("parFilConteudoParam").Value)
                    Case 15
                        parStatus = Trim(rsParamFil.Fields("parFilConteudoParam").Value)
                End Select

                rsParamFil.MoveNext()
                DoEvents6()
            Loop

            ' Parameter 14 must be present and numeric. Otherwise the flag is set and the loop
            ' stops, and message 295 appears after the loop.
            If opRegRec(1).Value Then
                If parRegistroRecupera = "" Or Not IsNumeric6(parRegistroRecupera) Then
                    cErrRegRec = -1
                    Exit Do
                End If
                vtRegRec(rds.Fields("FilNroFilial").Value) = Val(parRegistroRecupera)
            End If

            If opSitEst(3).Value Then
                ' Only O, R, E and N are accepted, and E is stored as R. Any other value,
                ' including empty, leads to message 296 after the loop.
                If parStatus <> "O" And parStatus <> "R" And parStatus <> "E" And parStatus <> "N" Then
                    cErrStatus = -1
                    Exit Do
                End If
                If parStatus = "E" Then
                    vtSitEst(rds.Fields("FilNroFilial").Value) = "R"
                Else
                    vtSitEst(rds.Fields("FilNroFilial").Value) = parStatus
                End If
            End If

            ' Cleared so the next branch cannot inherit this branch's values when its own rows are
            ' missing.
            parRegistroRecupera = ""
            parStatus = ""

            rds.MoveNext()
            ' DoEvents6 keeps the form responsive while many branches are read.
            DoEvents6()
        Loop

        ' Both messages can appear, but only one flag is ever set, because each check leaves the
        ' loop as soon as it fails.
        If cErrRegRec = -1 Or cErrStatus = -1 Then
            If cErrRegRec = -1 Then
                Erro = oErr.CR_Msg(295, 64, "DIRF")
            End If
            If cErrStatus = -1 Then
                Erro = oErr.CR_Msg(296, 64, "DIRF")
            End If
            fPesqPrDirfFil = -1
        End If

Final:
        ' The state check avoids closing a recordset that was never opened or is already closed on
        ' the error path.
        If Not rds Is Nothing AndAlso rds.State <> ADODB.ObjectStateEnum.adStateClosed Then rds.Close()
        If Not rsParamFil Is Nothing AndAlso rsParamFil.State <> ADODB.ObjectStateEnum.adStateClosed Then rsParamFil.Close()
        rds = Nothing
        rsParamFil = Nothing
        Exit Function
TrataErro:
        Erro = oErr.CR_TrataErros(ERR.Number, ErrorToString(), 0, "PesquisaParâmFilial")
        Select Case Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqPrDirfFil = -1
        Resume Final

    End Function


    
End Class
