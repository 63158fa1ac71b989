' Sets up and tears down a DIRF screen and provides lookups that read branch (FILIAL) and company
' or branch parameter rows through the shared login connection. fPesqCgcCompl and fPesqFil find a
' branch by number, first under sCodEmp and then, when chkProcUnif is checked, under each company
' in tbEmpUnif in turn. fPesqFil fills form-level name, address, phone and fax fields.
' fPesqPrDirfEmp loads company parameter 25 into filial_resp, and fPesqPrDirfFil fills vtRegRec
' and vtSitEst, indexed by branch number, from branch parameters 14 and 15. Form_Load raises
' I_ProcGeracaoAtivo and Form_Unload lowers it, so the two must stay paired.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Dirf2014ES
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Enables the event date box for options 1, 2 and 3. Option 0 also empties it, so a disabled
    ''' box never keeps an old date. Any other index leaves the box as it is.
    ''' </summary>
    Private Sub opSitDecl_Click(ByRef Index As Short)

        '------------------------------------------------
        ' TRATAMENTO DA ETIQUETA DE DATA DO EVENTO       '
        '------------------------------------------------

        '-Verifica o status do registro
        '------------------------------
        Select Case Index
            Case 0 ' Normal
                Me.txeDataEvento.Text = ""
                Me.txeDataEvento.Enabled = False
            Case 1 ' Aberto
                Me.txeDataEvento.Enabled = True
            Case 2 ' Reaberto ==> 12071
                Me.txeDataEvento.Enabled = True
            Case 3 ' Estruturado
                Me.txeDataEvento.Enabled = True
        End Select

    End Sub

	''' <summary>
	''' Prepares the form before use: position, icon, toolbar title, the company code and connection
	''' that the lookups below depend on, the report manager, and the audit entry.
	''' </summary>
	Private Sub Form_Load() Handles MyBase.Load

        CR77Lib.setaHelpContextID(Me)

        Me.Top = 45
        Me.Left = 45
        Me.Icon = CR77LibView.FMDI.Icon ' CRFMDI.Icon
        CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)

		Call CRTBAR1.CR_SetBarra("0000000")


		'------------------------------------------------
		' CARREGAMENTO DA TELA                           '
		'------------------------------------------------

		'-DEFINICAO DO ACESSO AO MODULO=Global
		'- 0=Libera
		'--------------------------------------

        If CR77Lib.oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If

        ' Como a DIRF não deve ser global, não será permitido digitá-la de forma global
        chkGlobal.Enabled = False

        ' sCodEmp is the first company that fPesqCgcCompl and fPesqFil search, and the only one
        ' when chkProcUnif is unchecked.
        sCodEmp = CR77LibLogin.HSIS.CodEmpresa


        ' Both data objects get the same connection and database type as the login session, so
        ' their queries run against the same database as the lookups in this form.
        oDrf.BD = CR77LibLogin.HSIS.BDConexao
        oDrf.TipoBanco = CR77LibLogin.HSIS.BDClasse

        oDrfOcor.BD = CR77LibLogin.HSIS.BDConexao
        oDrfOcor.TipoBanco = CR77LibLogin.HSIS.BDClasse

        ' chkExigSusp is shown only for these two CustomID values and hidden for every other
        ' installation.
        If CR77LibLogin.HSIS.CustomID = "CST0037" Or CR77LibLogin.HSIS.CustomID = "DMS0000" Then
            Me.chkExigSusp.Visible = True
        Else
            Me.chkExigSusp.Visible = False
        End If

        ' The report manager is created here and then sized for preview under the "DIRF" name
        ' before any report is run.
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios

        Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        Call CR77Lib.oAudit.CR_Registra("DIRF")

        ' Counts this form as an active generation process. Form_Unload subtracts the same 1.
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1

	End Sub

	''' <summary>
	''' Because On Error Resume Next is active, a failing Close on a dataset that was never opened
	''' skips to the next statement, so the counter decrement at the end still runs.
	''' </summary>
	Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

		On Error Resume Next

		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass

		'- Coloca as variaveis Drive, Path e Dir do Dbase
		'- para os valores do seu sistema,para que outros
		'- aplicativos usem as variaveis sem erros
		'----------------------------------------------------
		ChDrive(CR77LibLogin.HSIS.Drive)

		'UPGRADE_NOTE: O objeto dsethea não pode ser destruído até que seja coletado pelo coletor de lixo. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		dsethea.Close()
		'UPGRADE_NOTE: O objeto dsethea não pode ser destruído até que seja coletado pelo coletor de lixo. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		dsethea = Nothing

		'UPGRADE_NOTE: O objeto dsetdet não pode ser destruído até que seja coletado pelo coletor de lixo. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		dsetdet.Close()
		'UPGRADE_NOTE: O objeto dsetdet não pode ser destruído até que seja coletado pelo coletor de lixo. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		dsetdet = Nothing

		' Clears the form-level Sql string that fPesqPrDirfFil also builds its queries in.
		Sql = ""

		Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault
        ' Balances the increment made in Form_Load.
        CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
	End Sub

    ''' <summary>
    ''' Returns the CNPJ or CPF text of a branch, or "-1" after showing a message when no company
    ''' has the branch or an error is not retried or ignored. As a side effect it sets tipoFilial.
    ''' </summary>
    Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String

        On Error GoTo TrataErro

        Dim Sql, empresa As String
        Dim rstem As ADODB.Recordset = Nothing

        Dim erro, linha As Short

        fPesqCgcCompl = ""
        ' tipoFilial stays "" unless the per-branch choice below runs, which happens only when
        ' opTpProc(0) is not selected.
        tipoFilial = ""
        empresa = sCodEmp
        linha = 0

' Control returns here through GoTo for each fallback company. linha keeps its value across jumps,
' so each pass moves to the next tbEmpUnif entry. Example with UBound 3: the search order is
' sCodEmp, then tbEmpUnif(1), (2) and (3), and then the message, which names the last company
' tried.
ProximaEmpresa:
        ' PNroFilial is joined without quotes, so it must render as a number for the query to be
        ' valid.
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(empresa, "'", "''") & "' and  filNroFilial = " & PNroFilial
        rstem = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        If rstem.EOF Then
            If Me.chkProcUnif.Value = CDec(System.Windows.Forms.CheckState.Unchecked) Then
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & empresa & "-" & PNroFilial, vbCritical, "Crítica")
                fPesqCgcCompl = "-1"
            Else
                linha = linha + 1
                For linha = linha To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    empresa = tbEmpUnif(linha)
                    rstem.Close()
                    rstem = Nothing
                    GoTo ProximaEmpresa
                Next
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & empresa & "-" & PNroFilial, vbCritical, "Crítica")
                fPesqCgcCompl = "-1"
            End If
        Else
            ' With opTpProc(0) selected, sTpEmpresa decides the field for every branch. Otherwise
            ' each branch is judged on its own: a non-blank CNPJ sets tipoFilial "1", and anything
            ' else falls back to the CPF field and sets "2".
            If opTpProc(0).Value = True Then
                If VB.Trim(sTpEmpresa) = "1" Then
                    fPesqCgcCompl = CStr(rstem.Fields("filCGCCompleto").Value)
                Else
                    fPesqCgcCompl = CStr(rstem.Fields("filCPFNumero").Value)
                End If
            Else
                ' The DBNull test comes first because CStr on DBNull raises an exception. With it,
                ' a null CNPJ reaches the CPF branch.
                If Not System.DBNull.Value.Equals(rstem.Fields("filCGCCompleto").Value) Then
                    If VB.Trim(CStr(rstem.Fields("filCGCCompleto").Value)) <> "" Then
                        fPesqCgcCompl = CStr(rstem.Fields("filCGCCompleto").Value)
                        tipoFilial = "1"
                    Else
                        fPesqCgcCompl = CStr(rstem.Fields("filCPFNumero").Value)
                        tipoFilial = "2"
                    End If
                Else
                    fPesqCgcCompl = CStr(rstem.Fields("filCPFNumero").Value)
                    tipoFilial = "2"
                End If
            End If
        End If

' Shared exit. Every path, including the error handler, closes the recordset here.
SaiFunc:
        If Not rstem Is Nothing Then
            rstem.Close()
        End If
        rstem = Nothing
        Sql = ""
        Exit Function

TrataErro:
        ' A vbRetry answer re-runs the failing statement and vbIgnore continues after it. Any
        ' other answer makes the function return "-1".
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "PesquisaCgcFilial: " & PNroFilial)
        Select Case erro
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqCgcCompl = "-1"
        Resume SaiFunc

    End Function

    ''' <summary>
    ''' Loads the branch's name, CPF, address, phone and fax into form-level fields and returns 0.
    ''' It returns -1 when the branch is missing, a phone or fax value is badly formed, or an
    ''' unhandled error occurs.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial As Object) As Short

        On Error GoTo TrataErro

        Dim Sql, empresa As String
        Dim rstem As ADODB.Recordset = Nothing

        Dim erro, linha As Short

        Dim sTelef As String

        ' Every output is reset to a placeholder first, so a failed lookup leaves " " or "0"
        ' rather than the previous branch's data.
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
        Me.Telefone = "0"
        Me.Fax = "0"

        empresa = sCodEmp
        linha = 0

' Same company fallback as in fPesqCgcCompl: sCodEmp first, then each tbEmpUnif entry when
' chkProcUnif is checked.
ProximaEmpresa:
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = '" & Replace(empresa, "'", "''") & "'"
        Sql = Sql & " AND filNroFilial = " & PNroFilial
        rstem = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        If rstem.EOF Then
            If Me.chkProcUnif.Value = CDec(System.Windows.Forms.CheckState.Unchecked) Then
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & empresa & "-" & PNroFilial, vbCritical, "Crítica")
                fPesqFil = -1
            Else
                linha = linha + 1
                For linha = linha To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    empresa = tbEmpUnif(linha)
                    rstem.Close()
                    rstem = Nothing
                    GoTo ProximaEmpresa
                Next
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & empresa & "-" & PNroFilial, vbCritical, "Crítica")
                fPesqFil = -1
            End If
        Else
            nomeFilial = VB.Trim(CStr(rstem.Fields("filNomeFilial").Value)) 'Nome
            cpfRespCNPJ = VB.Trim(CStr(rstem.Fields("filCPFNumero").Value)) 'Cpf
            ' The street line is the value returned for the logradouro type code, followed by a
            ' space and the street name.
            rua = CR77Lib.oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & rstem.Fields("filCodTipoLogradouro").Value, 0)
            rua = rua & " " & rstem.Fields("filEndRua").Value 'Rua
            numero = CStr(rstem.Fields("filEndNumero").Value) 'Numero
            complem = CStr(rstem.Fields("filEndComplem").Value) 'Complemento
            bairro = CStr(rstem.Fields("filEndBairro").Value) 'Bairro
            cep = CStr(rstem.Fields("filEndCEP").Value) 'Cep
            cidade = CStr(rstem.Fields("filEndCidade").Value) 'Cidade
            estado = CStr(rstem.Fields("filEndEstado").Value) 'Estado

            ' The phone must be "area-number" with both parts numeric. Example "011-5551234": the
            ' hyphen is at 4, so dddtelef becomes "011" and Telefone becomes "5551234". linha is
            ' reused here as the hyphen position.
            sTelef = VB.Trim(CStr(rstem.Fields("filTelefone").Value)) 'Telefone
            linha = InStr(sTelef, "-")
            If linha = 0 Then
                erro = CR77Lib.oErr.CR_Msg(374, vbOKOnly + vbCritical, "DIRF")
                fPesqFil = -1
                GoTo SaiFunc
            End If
            If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelef, 1, linha - 1)) Then
                erro = CR77Lib.oErr.CR_Msg(374, vbCritical + vbOKOnly, "DIRf")
                fPesqFil = -1
                GoTo SaiFunc
            End If
            ' A Mid length of the full string length simply takes everything after the hyphen.
            If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelef, linha + 1, VBLibrary.VB6Methods.Len6(sTelef))) Then
                erro = CR77Lib.oErr.CR_Msg(374, vbOKOnly + vbCritical, "DIRF")
                fPesqFil = -1
                GoTo SaiFunc
            End If
            dddtelef = Mid(sTelef, 1, linha - 1)
            Me.Telefone = Mid(sTelef, linha + 1, VBLibrary.VB6Methods.Len6(sTelef))

            ' The fax follows the same format rules, but only the part after the hyphen is kept. A
            ' null fax becomes "0".
            If Not System.DBNull.Value.Equals(rstem.Fields("filFax").Value) Then 'Fax
                sTelef = VB.Trim(CStr(rstem.Fields("filFax").Value))
                linha = InStr(sTelef, "-")
                If linha = 0 Then
                    erro = CR77Lib.oErr.CR_Msg(375, vbCritical + vbOKOnly, "DIRF")
                    fPesqFil = -1
                    GoTo SaiFunc
                End If
                If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelef, 1, linha - 1)) Then
                    erro = CR77Lib.oErr.CR_Msg(375, vbCritical + vbOKOnly, "DIRf")
                    fPesqFil = -1
                    GoTo SaiFunc
                End If
                If Not VBLibrary.VB6Methods.IsNumeric6(Mid(sTelef, linha + 1, VBLibrary.VB6Methods.Len6(sTelef))) Then
                    erro = CR77Lib.oErr.CR_Msg(375, vbCritical + vbOKOnly, "DIRF")
                    fPesqFil = -1
                    GoTo SaiFunc
                End If
                Me.Fax = Mid(sTelef, linha + 1, VBLibrary.VB6Methods.Len6(sTelef))
            Else
                Me.Fax = "0"
            End If

            ' 0 is set only after the phone and fax checks pass. An earlier failure exits with the
            ' address fields already filled.
            fPesqFil = 0
        End If

SaiFunc:
        If Not rstem Is Nothing Then
            rstem.Close()
        End If
        rstem = Nothing
        Sql = ""
        Exit Function

TrataErro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "PesquisaFilial: " & PNroFilial)
        Select Case erro
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqFil = -1
        Resume SaiFunc

    End Function

    ''' <summary>
    ''' Reads company parameter 25 into filial_resp. It returns 0 when the value is non-blank, and
    ''' -1 after showing message 376 when it is blank or absent.
    ''' </summary>
    Private Function fPesqPrDirfEmp() As Short

        On Error GoTo TrataErro

        Dim Sql As String
        Dim rstem As ADODB.Recordset = Nothing

        Dim erro As Short

        filial_resp = ""

        Sql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(Me.sCodEmp, "'", "''") & "'"
        Sql = Sql & " AND parEmpNroSequencial = 25"

        rstem = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        ' If several rows match, the last one read wins. DoEvents keeps the form responsive while
        ' the loop runs.
        Do While Not rstem.EOF

            Select Case (rstem.Fields("parEmpNroSequencial").Value)
                Case 25
                    filial_resp = VB.Trim(CStr(rstem.Fields("parEmpConteudoParam").Value))
            End Select

            rstem.MoveNext()
            VBLibrary.VB6Methods.DoEvents6()

        Loop

        ' The blank case cleans up and exits here, so it never reaches the 0 assignment below.
        If filial_resp = "" Then
            erro = CR77Lib.oErr.CR_Msg(376, vbCritical + vbOKOnly, "DIRF")
            'UPGRADE_NOTE: O objeto rstem não pode ser destruído até que seja coletado pelo coletor de lixo. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            If Not rstem Is Nothing Then
                rstem.Close()
            End If
            rstem = Nothing
            Sql = ""
            fPesqPrDirfEmp = -1
            Exit Function
        End If

        fPesqPrDirfEmp = 0
SaiFunc:
        If Not rstem Is Nothing Then
            rstem.Close()
        End If
        rstem = Nothing
        Sql = ""
        Exit Function

TrataErro:
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "PesquisaParâmEmpresa")
        Select Case erro
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqPrDirfEmp = -1
        Resume SaiFunc

    End Function

    ''' <summary>
    ''' Expects a 13-character digit string. It drops leading zeros from the first 10 characters and
    ''' appends the last 3 unchanged. Example "0000012345678": the left part "0000012345" becomes
    ''' "12345", and the result is "12345678".
    ''' </summary>
    Private Function fFmtVlr13x2(ByVal pValor As String) As String

        On Error GoTo TrataErro

        Dim i As Short
        Dim parteEsq, parteDir As String
        Dim inicio As Boolean

        'Formata como valor 13x2 moeda

        If CDbl(CR77Lib.oLib.CR_fFormataValor(pValor)) = 0 Then
            ' A value that formats to zero gives "" instead of a string of zeros.
            fFmtVlr13x2 = ""
            Exit Function
        End If

        parteDir = VB.Right(pValor, 3)
        parteEsq = VB.Left(pValor, 10)

        inicio = True
        fFmtVlr13x2 = ""
        For i = 1 To 10
            ' Once the first non-zero digit is found, inicio turns False and every later digit is
            ' copied, including inner zeros.
            If inicio Then
                ' Retirar os zeros à esquerda
                If CDbl(Mid(parteEsq, i, 1)) <> 0 Then
                    fFmtVlr13x2 = fFmtVlr13x2 & Mid(parteEsq, i, 1)
                    inicio = False
                End If
            Else
                fFmtVlr13x2 = fFmtVlr13x2 & Mid(parteEsq, i, 1)
            End If
        Next i

        fFmtVlr13x2 = fFmtVlr13x2 & parteDir
        Exit Function
' Any conversion error, such as a non-digit character reaching CDbl, makes the result "".
TrataErro:
        fFmtVlr13x2 = ""

    End Function


    ''' <summary>
    ''' Fills vtRegRec and vtSitEst for every branch of the selected companies. It returns 0, or -1
    ''' after a message when there are no branches, when a required parameter is missing or invalid,
    ''' or on an unhandled error.
    ''' </summary>
    Private Function fPesqPrDirfFil() As Short

        '----------------------------------------------------------------------
        ' processa o registro cadastral na tabela de parametros por filial   '
        '----------------------------------------------------------------------

        On Error GoTo TrataErro

        Dim rstem, rstemf As ADODB.Recordset

        Dim erro, linha As Short
        Dim regrec As Short
        Dim sitest As Short

        Dim vrRegRec As String
        Dim vrSitEst As String

        regrec = 0
        sitest = 0
        vrRegRec = ""
        vrSitEst = ""

        fPesqPrDirfFil = 0

        ' The highest branch number sizes both arrays, so branch numbers index them directly.
        ' Example: M = 12 gives slots 0 to 12.
        Sql = "SELECT Max(filNroFilial) AS M"
        Sql = Sql & " FROM FILIAL WHERE"
        If Me.chkProcUnif.Value = CDec(System.Windows.Forms.CheckState.Unchecked) Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            ' Builds "(filCodEmpresa = 'A' OR filCodEmpresa = 'B' ...)" from tbEmpUnif entries 1
            ' through UBound.
            For linha = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If linha = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(linha), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(linha), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        rstem = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        If Not rstem.EOF Then
            ' A null maximum means the selected companies have no branches, so message 149 is
            ' shown and the function stops.
            If Not System.DBNull.Value.Equals(rstem.Fields("M").Value) Then
                ReDim vtRegRec(CDec(rstem.Fields("M").Value))
                ReDim vtSitEst(CDec(rstem.Fields("M").Value))
            Else
                erro = CR77Lib.oErr.CR_Msg(149, vbCritical + vbOKOnly, "Crítica")
                fPesqPrDirfFil = -1
                GoTo SaiFunc
            End If
        End If

        Sql = "SELECT *"
        Sql = Sql & " FROM FILIAL WHERE"
        If Me.chkProcUnif.Value = CDec(System.Windows.Forms.CheckState.Unchecked) Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For linha = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If linha = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(linha), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(linha), "'", "''") & "'"
                End If
            Next
            Sql = Sql & " )"
        End If
        ' Branches come ordered by company, then by number. In unified mode, branches with the
        ' same number in different companies share one slot, and the later company's value
        ' overwrites the earlier one.
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        rstem.Close()
        rstem = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

        Do While Not rstem.EOF

            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(rstem.Fields("filCodEmpresa").Value & "", "'", "''") & "'"
            Sql = Sql & " AND parFilNroFilial = " & rstem.Fields("FilNroFilial").Value
            ' Only branch parameters 14 and 15 are read. 14 fills vrRegRec and 15 fills
            ' vrSitEst.
            Sql = Sql & " AND (parFilNroSequencial = 14 OR parFilNroSequencial = 15)"

            ' Closes the previous branch's parameter recordset before the variable is reused.
            If Not rstemf Is Nothing AndAlso rstemf.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstemf.Close()
            End If
            rstemf = CR77LibLogin.HSIS.BDConexao.Execute(Sql)

            ' A branch with no parameters is fatal only when opRegRec(1) or opSitEst(3) is
            ' selected. Otherwise it is skipped, and the array slots keep their defaults.
            If rstemf.EOF Then
                If Me.opRegRec.Item(1).Value = True Then
                    erro = CR77Lib.oErr.CR_Msg(295, vbExclamation, "DIRF  Empresa: " & rstem.Fields("filCodEmpresa").Value & " Filial: " & rstem.Fields("FilNroFilial").Value) 'Erro=Vazio
                    fPesqPrDirfFil = -1
                    regrec = 0
                    sitest = 0
                    GoTo SaiFunc
                End If
                If Me.opSitEst.Item(3).Value = True Then
                    erro = CR77Lib.oErr.CR_Msg(296, vbExclamation, "DIRF  Empresa: " & rstem.Fields("filCodEmpresa").Value & " Filial: " & rstem.Fields("FilNroFilial").Value) 'Erro=Vazio
                    fPesqPrDirfFil = -1
                    regrec = 0
                    sitest = 0
                    GoTo SaiFunc
                End If
                GoTo proximo
            End If

            Do While Not rstemf.EOF

                If rstemf.Fields("parFilNroSequencial").Value = 14 Then
                    vrRegRec = VB.Trim(CStr(rstemf.Fields("parFilConteudoParam").Value)) 'Posição filial
                ElseIf rstemf.Fields("parFilNroSequencial").Value = 15 Then
                    vrSitEst = VB.Trim(CStr(rstemf.Fields("parFilConteudoParam").Value)) 'Posição Empresa
                End If

                rstemf.MoveNext()
                VBLibrary.VB6Methods.DoEvents6()
            Loop


            ' With opRegRec(1) selected, parameter 14 must be numeric. Its Val is stored, and
            ' otherwise the scan stops with regrec = -1.
            If Me.opRegRec.Item(1).Value = True Then
                If vrRegRec = "" Or Not VBLibrary.VB6Methods.IsNumeric6(vrRegRec) Then
                    regrec = -1
                    Exit Do
                Else
                    vtRegRec(CDec(rstem.Fields("FilNroFilial").Value)) = Val(vrRegRec)
                End If
            End If

            If Me.opSitEst.Item(3).Value = True Then
                ' Only O, R, E and N are accepted for parameter 15. E is stored as R.
                If vrSitEst <> "O" And vrSitEst <> "R" And vrSitEst <> "E" And vrSitEst <> "N" Then
                    sitest = -1
                    Exit Do
                Else
                    If vrSitEst = "E" Then
                        vtSitEst(CDec(rstem.Fields("FilNroFilial").Value)) = "R"
                    Else
                        vtSitEst(CDec(rstem.Fields("FilNroFilial").Value)) = vrSitEst
                    End If
                End If
            End If

            ' Resets the values so the next branch cannot inherit this branch's parameters.
            vrRegRec = ""
            vrSitEst = ""
proximo:
            rstem.MoveNext()
            VBLibrary.VB6Methods.DoEvents6()

        Loop

        ' Shows one message for each kind of failure after the scan, then returns -1.
        If regrec = -1 Or sitest = -1 Then
            If regrec = -1 Then
                erro = CR77Lib.oErr.CR_Msg(295, vbExclamation, "DIRF") 'Erro=Vazio
            End If
            If sitest = -1 Then
                erro = CR77Lib.oErr.CR_Msg(296, vbExclamation, "DIRF") 'Erro=Vazio
            End If
            fPesqPrDirfFil = -1
        End If

SaiFunc:
        'UPGRADE_NOTE: O objeto rstem não pode ser destruído até que seja coletado pelo coletor de lixo. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not rstem Is Nothing AndAlso rstem.State = ADODB.ObjectStateEnum.adStateOpen Then
            rstem.Close()
        End If
        rstem = Nothing
        'UPGRADE_NOTE: O objeto rstemf não pode ser destruído até que seja coletado pelo coletor de lixo. Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not rstemf Is Nothing AndAlso rstemf.State = ADODB.ObjectStateEnum.adStateOpen Then
            rstemf.Close()
        End If
        rstemf = Nothing
        Exit Function

TrataErro:
        ' Handles errors the same way as the other lookups: retry, ignore, or return -1 through
        ' SaiFunc.
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "PesquisaParâmFilial")
        Select Case erro
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select
        fPesqPrDirfFil = -1
        Resume SaiFunc

    End Function
End Class
