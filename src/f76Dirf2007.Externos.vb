' Totals the monthly amounts of each beneficiary read from dsethea and writes one DIRF record per
' beneficiary through fGravaRegDirf, and also handles the form's load, activation, toolbar and
' unload, and looks up branch data in the FILIAL table. The caller fills vtDirf with the current
' record's monthly values and then calls fGrvDirfExt, which adds them into vtDirfGlo while branch,
' retention code and CPF/CGC stay the same. When that key changes, it totals the finished group
' into row 14, writes it, and starts a new group from the current record. A closing call with
' pPtGrv = 1 writes the last group. fPesqCgcCompl and fPesqFil query FILIAL by company and branch
' number and retry with the companies in tbEmpUnif when unified processing is checked.
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods

Partial Class f76Dirf2007
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 after adding the current record to its group or after a successful write, and -1
    ''' when fGravaRegDirf fails or the error handler gives up. pPtGrv = 0 means "process the
    ''' current dsethea record"; any other value skips the key comparison and goes straight to
    ''' totalling and writing the open group.
    ''' </summary>
    Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short

        On Error GoTo Trata_Erro
        Dim k As Short, w As Short, Z As Short

        ' The group key is branch, retention code and CPF/CGC; only an exact match with the
        ' previous record's key lets the amounts be added without a write.
        If pPtGrv = 0 Then

            ' With opRegRec(0) selected the record's own branch number is used; otherwise vtRegRec
            ' maps it to another branch, so several branches can fall into one group.
            If opRegRec(0).Value Then
                filialAtu = dsethea!behNroFilial.Value
            Else
                filialAtu = vtRegRec(dsethea!behNroFilial.Value)
            End If

            ' pTpPess = 1 takes the CPF, any other value the CGC; a null or blank value becomes
            ' "", which later blocks the write at the identifAnt check.
            If pTpPess = 1 Then
                If IsDBNull(dsethea!behCPF.Value) OrElse Trim(dsethea!behCPF.Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea!behCPF.Value
                End If
            Else
                If IsDBNull(dsethea!behCGC.Value) OrElse Trim(dsethea!behCGC.Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea!behCGC.Value
                End If
            End If

            ' Same key as the previous record: add into the open group, clear vtDirf and return 0
            ' without writing anything.
            If filialAtu = filialAnt Then
                If dsethea!behCodRetencao.Value = codRetAnt Then
                    If identifAtu = identifAnt Then
                        For k = 1 To 13
                            For Z = 1 To 7
                                vtDirfGlo(k, Z) = vtDirfGlo(k, Z) + vtDirf(k, Z)
                            Next Z
                            ' Column 4 is not summed like the others: a positive new value
                            ' replaces the running one, e.g. 50 already held plus a new 30 ends as
                            ' 30, not 80.
                            If vtDirf(k, 4) > 0 Then vtDirfGlo(k, 4) = vtDirf(k, 4)
                            vtDirf(k, 4) = 0

                            '##############################################################################################################
                            '09/2010 - (continuar a redução referente ao rendimentos do subsídio do desemprego para os demais meses do ano)

                            If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561" Then
                                ' The reduction applies only to rows 8 through 12, only when
                                ' chkSubDD is checked, the reference year is 2004, the person type
                                ' is 1 and the retention code is 0561. It must run before vtDirf
                                ' is cleared, because it tests vtDirf(k, 1).
                                If k >= 8 And k <= 12 Then
                                    If vtDirf(k, 1) > 0 And RendSal > 0 Then
                                        ' The mesAnt*DD markers stop a second reduction for the
                                        ' same iMesBE. Because iMesBE does not change inside the
                                        ' loop, each of the salary, vacation and PL reductions is
                                        ' applied at most once per call, to the first qualifying
                                        ' row.
                                        If iMesBE <> mesAntSalDD Then
                                            ' The amount is 100 unless the income is below 100 and
                                            ' chkLimDed is checked. For example, RendSal = 60
                                            ' reduces by 60 with the box checked and by 100
                                            ' without it.
                                            If RendSal < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendSal
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(k, 1) = vtDirfGlo(k, 1) - vRedExt

                                            mesAntSalDD = iMesBE
                                        End If
                                    End If
                                    If vtDirf(k, 1) > 0 And RendFer > 0 Then
                                        If iMesBE <> mesAntFerDD Then
                                            If RendFer < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendFer
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(k, 1) = vtDirfGlo(k, 1) - vRedExt

                                            mesAntFerDD = iMesBE
                                        End If
                                    End If
                                    If vtDirf(k, 1) > 0 And RendPL > 0 Then
                                        If iMesBE <> mesAntPLDD Then
                                            If RendPL < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                                vRedExt = RendPL
                                            Else
                                                vRedExt = 100
                                            End If
                                            vtDirfGlo(k, 1) = vtDirfGlo(k, 1) - vRedExt

                                            mesAntPLDD = iMesBE
                                        End If
                                    End If
                                End If
                            End If
                            '##################################################################################################################

                            vtDirf(k, 1) = 0 : vtDirf(k, 2) = 0 : vtDirf(k, 3) = 0 : vtDirf(k, 4) = 0 : vtDirf(k, 5) = 0 : vtDirf(k, 6) = 0 : vtDirf(k, 7) = 0
                        Next k
                        ' These incomes belong to the record just added, so they are reset before
                        ' the caller loads the next one.
                        RendSal = 0 : RendFer = 0 : RendPL = 0

                        fGrvDirfExt = 0

                        Exit Function
                    End If
                End If
            End If
        End If 'pPtGrv = 0

        'zera redução ddsalário limitado (09/2010)
        '--------------------------------------------------
        mesAntSalDD = 0 : mesAntFerDD = 0 : mesAntPLDD = 0
        '--------------------------------------------------

        'zera vtDirfGlo quando todos os meses forem "zero"
        For k = 1 To 13
            ' A row whose column 1 is zero or negative is wiped in every column, so its other
            ' columns do not reach the totals.
            If vtDirfGlo(k, 1) <= 0 Then
                vtDirfGlo(k, 1) = 0 : vtDirfGlo(k, 2) = 0 : vtDirfGlo(k, 3) = 0
                vtDirfGlo(k, 4) = 0 : vtDirfGlo(k, 5) = 0 : vtDirfGlo(k, 6) = 0 : vtDirfGlo(k, 7) = 0
            End If
        Next k
        ' Row 14 collects the column totals of rows 1 to 13. It starts from zero because the whole
        ' array is cleared when each group begins.
        For k = 1 To 13
            For Z = 1 To 7
                vtDirfGlo(14, Z) = vtDirfGlo(14, Z) + vtDirfGlo(k, Z)
            Next Z
        Next k

        '------------------------------------------------------------------------------------------------
        '03/08/2010
        '------------------------------------------------------------------------------------------------
        If codRetAnt <> "0561" And codRetAnt <> "0588" And codRetAnt <> "3208" Then
            ' For other retention codes the group is skipped unless the column 1 or column 3 total
            ' is positive. For 0561, 0588 and 3208, column 1 must exceed the value typed in txVal.
            ' A skipped group still falls through to GravaVt, which starts the next group.
            If Not (vtDirfGlo(14, 1) > 0) And Not (vtDirfGlo(14, 3) > 0) Then
                GoTo GravaVt
            End If
        Else
            If Not (vtDirfGlo(14, 1) > txVal.Text) And Not (vtDirfGlo(14, 3) > 0) Then
                GoTo GravaVt
            End If
        End If
        '------------------------------------------------------------------------------------------------
        If identifAnt = "" Then
            'pois já gravou no if anterior e não houve mudança de beneficiário.
        Else
            ' vtDirfAux is cleared before each write so fGravaRegDirf starts from zero.
            For k = 1 To 14
                For Z = 1 To 7
                    vtDirfAux(k, Z) = 0
                Next Z
            Next k
            ' A failed write returns -1 at once, leaving the group state as it is and without
            ' starting the next group.
            If fGravaRegDirf(pTpPess) = False Then fGrvDirfExt = -1 : Exit Function
            DoEvents6()
        End If
GravaVt:
        ' The closing call stops here after writing, since there is no current record to start a
        ' new group from; the return value stays 0 unless -1 was set.
        If pPtGrv = 1 Then Exit Function
        ' The current record becomes the key and the naming data of the new group, later compared
        ' against by the next record and shown in error messages.
        filialAnt = filialAtu
        codRetAnt = dsethea!behCodRetencao.Value
        codPesAnt = dsethea!behCodBenefExt.Value
        nomeAnt = dsethea!behNomeBenef.Value
        ' The code in matrExtAnt is what the error handler prints as "Matr." for the group being
        ' processed.
        matrExtAnt = codPesAnt
        If pTpPess = 1 Then
            If IsDBNull(dsethea!behCPF.Value) OrElse Trim(dsethea!behCPF.Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea!behCPF.Value
            End If
        Else
            If IsDBNull(dsethea!behCGC.Value) OrElse Trim(dsethea!behCGC.Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea!behCGC.Value
            End If
        End If
        ' Setting identifAtu here keeps it in line with the new group's key.
        identifAtu = identifAnt

        ' Clearing rows 1 to 14 discards the group just written, including the row 14 totals.
        For k = 1 To 14
            For Z = 1 To 7
                vtDirfGlo(k, Z) = 0
            Next Z
        Next k

        ' This seeds the new group with the current record. The reduction block runs again because
        ' the mesAnt*DD markers were reset above, so a new beneficiary can receive its own
        ' reductions.
        For k = 1 To 13
            For Z = 1 To 7
                vtDirfGlo(k, Z) = vtDirfGlo(k, Z) + vtDirf(k, Z)
            Next Z

            '##############################################################################################################
            '09/2010 - (continuar a redução referente ao rendimentos do subsídio do desemprego para os demais meses do ano)
            If chkSubDD.Value = VBRUN.CheckBoxConstants.vbChecked And CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef) = 2004 And pTpPess = 1 And codRetAnt = "0561" Then
                If k >= 8 And k <= 12 Then
                    If vtDirf(k, 1) > 0 And RendSal > 0 Then
                        If iMesBE <> mesAntSalDD Then
                            If RendSal < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendSal
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(k, 1) = vtDirfGlo(k, 1) - vRedExt

                            mesAntSalDD = iMesBE
                        End If
                    End If
                    If vtDirf(k, 1) > 0 And RendFer > 0 Then
                        If iMesBE <> mesAntFerDD Then
                            If RendFer < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendFer
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(k, 1) = vtDirfGlo(k, 1) - vRedExt

                            mesAntFerDD = iMesBE
                        End If
                    End If
                    If vtDirf(k, 1) > 0 And RendPL > 0 Then
                        If iMesBE <> mesAntPLDD Then
                            If RendPL < 100 And chkLimDed.Value = VBRUN.CheckBoxConstants.vbChecked Then
                                vRedExt = RendPL
                            Else
                                vRedExt = 100
                            End If
                            vtDirfGlo(k, 1) = vtDirfGlo(k, 1) - vRedExt

                            mesAntPLDD = iMesBE
                        End If
                    End If
                End If
            End If
            '##################################################################################################################

            vtDirf(k, 1) = 0 : vtDirf(k, 2) = 0 : vtDirf(k, 3) = 0 : vtDirf(k, 4) = 0 : vtDirf(k, 5) = 0 : vtDirf(k, 6) = 0 : vtDirf(k, 7) = 0
        Next k
        ' The extra incomes are reset here, as in the early-return path, so they never carry over
        ' to the next record.
        RendSal = 0 : RendFer = 0 : RendPL = 0

        fGrvDirfExt = 0

Trata_Saida:
        Exit Function
Trata_Erro:
        ' CR_TrataErros decides the outcome: 4 retries the failing statement, 5 continues after
        ' it, and anything else returns -1.
        w = oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
        Select Case w
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGrvDirfExt = -1
        Resume Trata_Saida
        '----------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Only the button with key "SAI" does anything here; every other button is ignored.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VB6Button) Handles CRTBAR1.Clicado
        'Chamada da subrotina para o tratamento de cliques dos botões
        'quaisquer que sejam.
        On Error GoTo Trata_Erro
        Dim P_Erro As Short
        ' Unload6 raises Form_Unload, which closes the datasets and decrements I_ProcGeracaoAtivo.
        If button.Key = "SAI" Then Unload6(Me)
        Exit Sub
Trata_Erro:
        P_Erro = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
    End Sub

    ''' <summary>
    ''' This runs on every activation, so the CPF mask is read again each time the form gets focus.
    ''' </summary>
    Private Sub Form_Activate() Handles Me.Activate
        'Formatação do campo CPF Condicionada a Global
        '------------------------------------------------------------------------------------------------------------------------
        If (oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0) Then
            ' A result above zero from the mask lookup shows message 32, but the format is still
            ' assigned below with whatever CPFFormat holds.
            oErr.CR_Msg(32, 16, "Crítica")
        End If
        ' Applies the CPF format read above to txeCPF.
        txeCPF.Format = CPFFormat
    End Sub

    ''' <summary>
    ''' Sets up the window, toolbar and permissions, points the DIRF data objects at the login's
    ''' connection, and prepares reporting and audit before any generation starts.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load

        setaHelpContextID(Me)

        'define posição do formuário na pantalha
        Me.Top = 45
        Me.Left = 45

        'seta icone
        Me.Icon = FMDI.Icon

        'É INFORMADO AO CRBARRA SE DEVE EXIBIR OU NÃO O TÍTULO DAS BARRAS DE FERRAMENTAS
        CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)

        'Efetua a configuração inicial dos botões das barras de ferramentas.
        CRTBAR1.CR_SetBarra("0000000")

        'verifica a restrição do usuário sobre o menu
        'Se o usuário tiver a opção Global desabilitada na tela.
        '-------------------------------------------------------------------------
        If (oSegMgr.CR_Restricao = 0) Then
            ' The Global option is available only when CR_Restricao returns 0; any other value
            ' disables it.
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If
        '------------------------------------------------------------------

        sCodEmp = CR77LibLogin.HSIS.CodEmpresa
        ' oDRF and oDrfOcor share the login's connection and database class, so both work against
        ' the same database as the rest of the form.
        With oDRF
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With
        With oDrfOcor
            .BD = CR77LibLogin.HSIS.BDConexao
            .TipoBanco = CR77LibLogin.HSIS.BDClasse
        End With
        'Cria uma coleção de relatório de objetos
        '---------------------------------------------
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios

        '------------------------------------------------------------------------
        'Configura a janela de pré-visualização para este objeto
        '------------------------------------------------------------------------
        CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        '--------------------------------
        'Registra no auditor o ingresso
        '--------------------------------
        'Auditoria
        oAudit.CR_Registra("DIRF")
        ' I_ProcGeracaoAtivo counts open generation forms; Form_Unload subtracts the same 1, so
        ' the two must stay paired.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo + 1
    End Sub

    ''' <summary>
    ''' Closes the datasets and balances the I_ProcGeracaoAtivo counter raised in Form_Load.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

        ' Resume Next lets unloading finish even if a dataset is already closed or was never
        ' opened, so the counter decrement is still reached.
        On Error Resume Next
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        ChDrive(CR77LibLogin.HSIS.Drive)
        '--------------------------------
        'Fechamento dos datasets utilizados nas buscas, etc...
        '--------------------------------
        dsethea.Close()
        dsethea = Nothing

        dsetdet.Close()
        dsetdet = Nothing

        Sql = ""


        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

        ' This balances the increment made in Form_Load.
        I_ProcGeracaoAtivo = I_ProcGeracaoAtivo - 1
    End Sub

    ''' <summary>
    ''' Returns the branch's CGC or CPF text, "-1" when the branch is not found or an error is not
    ''' retried, and sets tipoFilial to "1" or "2" only when the choice comes from which field is
    ''' filled.
    ''' </summary>
    Private Function fPesqCgcCompl(ByRef PNroFilial) As String
        '*******************************************************************************
        'FUNÇÃO: PesquisaFilialCGC
        'ATRIBUIÇÃO:  Pesquisa a filial e retorna seu CGC completo
        'PARÂMETROS:  PNroFilial-> Numero Da Filial
        'RETORNO: CGC Completo ou '-1' para erro
        '*******************************************************************************
        Dim k As Short, fLocal As ADODB.Recordset, Sql As String, cmdFil As ADODB.Command
        Dim CodEmpAtual As String = ""

        On Error GoTo Trata_Erro
        fPesqCgcCompl = ""
        ' tipoFilial stays "" when the branch is missing or when opTpProc(0) decides the document
        ' type.
        tipoFilial = ""

        CodEmpAtual = sCodEmp
        ' k is the index into tbEmpUnif. It is kept across the jumps back to EfetuarEmp, so each
        ' retry moves to the next company.
        k = 0
EfetuarEmp:
        '---------------------------------
        'montagem da query de consulta à tabela de filiais
        '---------------------------------
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = ? and  filNroFilial = ?"

        '---------------------------------
        'execução da query de consulta à tabela de filiais
        '---------------------------------
        cmdFil = New ADODB.Command
        cmdFil.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmdFil.CommandText = Sql
        ' Math.Max keeps the declared parameter size at least 1 when the company code is empty.
        cmdFil.Parameters.Append(cmdFil.CreateParameter("filCodEmpresa", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(CodEmpAtual), 1), CodEmpAtual))
        cmdFil.Parameters.Append(cmdFil.CreateParameter("filNroFilial", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, PNroFilial))
        fLocal = cmdFil.Execute()
        If fLocal.EOF Then
            '----------------------------------
            'se a filial não for encontrada emitir uma mensagem de erro
            '----------------------------------
            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                ' Without unified processing, only the logged-in company is searched.
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & CodEmpAtual & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            Else
                ' The loop body runs once and jumps back to query with tbEmpUnif(k). When k passes
                ' UBound6, the body is skipped and the not-found message follows. For example,
                ' with two companies the lookup tries sCodEmp, then tbEmpUnif(1), then
                ' tbEmpUnif(2).
                For k = k + 1 To UBound6(tbEmpUnif, 1)
                    CodEmpAtual = tbEmpUnif(k)
                    fLocal.Close() : fLocal = Nothing
                    GoTo EfetuarEmp
                Next k
                ' The message shows the last company code tried.
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & CodEmpAtual & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            End If
            '----------------------------------
        Else
            ' With opTpProc(0), sTpEmpresa decides: "1" returns the CGC, anything else returns the
            ' CPF.
            If opTpProc(0).Value Then
                If Trim(sTpEmpresa) = "1" Then 'pessoa juridica
                    fPesqCgcCompl = fLocal!filCGCCompleto.Value
                Else
                    fPesqCgcCompl = fLocal!filCPFNumero.Value
                End If
            Else
                ' Otherwise a non-blank CGC wins, and the CPF is used only when the CGC is null or
                ' blank.
                If IsDBNull(fLocal!filCGCCompleto.Value) = False _
                        AndAlso Trim(fLocal!filCGCCompleto.Value) <> "" Then
                    fPesqCgcCompl = fLocal!filCGCCompleto.Value
                    tipoFilial = "1"

                Else
                    fPesqCgcCompl = fLocal!filCPFNumero.Value
                    tipoFilial = "2"
                End If
            End If

        End If
Trata_Saida:
        '-----------------------------------------
        If Not fLocal Is Nothing Then fLocal.Close()
        fLocal = Nothing : Sql = ""
        cmdFil = Nothing
        Exit Function
Trata_Erro:
        '----------------------------------------------------
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
            ' 4 repeats the failing statement and 5 skips it; any other result returns "-1".
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqCgcCompl = "-1"
        Resume Trata_Saida
        '----------------------------------------------------
    End Function

    ''' <summary>
    ''' Loads the branch's name, address, phone and fax into form fields. It returns 0 only when the
    ''' branch exists and the phone and fax are well formed, and -1 otherwise.
    ''' </summary>
    Private Function fPesqFil(ByRef PNroFilial) As Short

        Dim f As ADODB.Recordset, k As Short, iPos As Short, Sql As String, cmdFil As ADODB.Command
        Dim Telefone_Aux As String = ""
        Dim Fax_Aux As String = ""
        Dim CodEmpAtual As String = ""

        On Error GoTo Trata_Erro
        '--------------------------------
        'Montagem da query de consulta à tabela de filiais
        '--------------------------------
        nomeFilial = " "
        ' The fields are reset first so a failed lookup leaves neutral values: numeric fields get
        ' "0" and text fields a single space.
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

        CodEmpAtual = sCodEmp
        ' iPos first serves as the tbEmpUnif index for the company retries and is then reused for
        ' the hyphen position.
        iPos = 0
EfetuaEndereco:
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = ?"
        Sql = Sql & " AND filNroFilial = ?"

        '--------------------------------
        'Execução da query de consulta à tabela de filiais
        '--------------------------------
        cmdFil = New ADODB.Command
        cmdFil.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmdFil.CommandText = Sql
        cmdFil.Parameters.Append(cmdFil.CreateParameter("filCodEmpresa", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(CodEmpAtual), 1), CodEmpAtual))
        cmdFil.Parameters.Append(cmdFil.CreateParameter("filNroFilial", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, PNroFilial))
        f = cmdFil.Execute()

        If f.EOF Then
            '----------------------------------
            'se a filial não for encontrada emitir uma mensagem de erro
            '----------------------------------
            If chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & CodEmpAtual & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            Else
                ' Same retry pattern as fPesqCgcCompl: each jump back to EfetuaEndereco tries the
                ' next company, and the message appears once the list is exhausted.
                For iPos = iPos + 1 To UBound6(tbEmpUnif, 1)
                    CodEmpAtual = tbEmpUnif(iPos)
                    f.Close() : f = Nothing
                    GoTo EfetuaEndereco
                Next iPos
                MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & CodEmpAtual & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqFil = -1
            End If
            '----------------------------------
            GoTo Trata_Saida
        End If

        ' The CPF number field is loaded as the CNPJ contact CPF.
        nomeFilial = Trim(f!filNomeFilial.Value)
        cpfRespCNPJ = Trim(f!filCPFNumero.Value)
        ' The street type code is turned into its text through CR_fGetCodPteCarac and placed
        ' before the street name.
        rua = oModObj.CR_fGetCodPteCarac("TPLOGRAD", "" & f!filCodTipoLogradouro.Value, 0)
        rua &= " " & f!filEndRua.Value

        numero = f!filEndNumero.Value
        complem = f!filEndComplem.Value
        bairro = f!filEndBairro.Value
        cep = f!filEndCEP.Value
        cidade = f!filEndCidade.Value
        estado = f!filEndEstado.Value

        '--------------------------------
        'A pessoa jurídica só tem um Telefone Fornecido na Tabela de Filiais
        '--------------------------------
        Telefone_Aux = Trim(f!filTelefone.Value)
        ' The phone must be "area-number", split at the first hyphen with both parts numeric. For
        ' example, "11-5551234" gives dddtelef "11" and Telefone "5551234".
        iPos = InStr(Telefone_Aux, "-")
        ' A phone without a hyphen or with a non-numeric part shows message 374 and returns -1.
        ' The name and address are already loaded by then.
        If iPos = 0 Then
            k = oErr.CR_Msg(374, 16, "DIRF")
            fPesqFil = -1
        ElseIf Not IsNumeric6(Mid(Telefone_Aux, 1, iPos - 1)) Then
            k = oErr.CR_Msg(374, 16, "DIRf")
            fPesqFil = -1
        ElseIf Not IsNumeric6(Mid(Telefone_Aux, iPos + 1, Len6(Telefone_Aux))) Then
            k = oErr.CR_Msg(374, 16, "DIRF")
            fPesqFil = -1
        Else
            dddtelef = Mid(Telefone_Aux, 1, iPos - 1)
            Telefone = Mid(Telefone_Aux, iPos + 1, Len6(Telefone_Aux))


            ' A null fax is allowed and stored as "0"; a filled fax must follow the same
            ' "area-number" form.
            If Not IsDBNull(f!filFax.Value) Then
                Fax_Aux = Trim(f!filFax.Value)
                iPos = InStr(Fax_Aux, "-")
                If iPos = 0 Then
                    k = oErr.CR_Msg(375, 16, "DIRF")
                    fPesqFil = -1
                    GoTo Trata_Saida
                ElseIf Not IsNumeric6(Mid(Fax_Aux, 1, iPos - 1)) Then
                    k = oErr.CR_Msg(375, 16, "DIRf")
                    fPesqFil = -1
                    GoTo Trata_Saida
                ElseIf Not IsNumeric6(Mid(Fax_Aux, iPos + 1, Len6(Fax_Aux))) Then
                    k = oErr.CR_Msg(375, 16, "DIRF")
                    fPesqFil = -1
                    GoTo Trata_Saida
                Else
                    ' Only the part after the hyphen is kept; the fax area code is not stored.
                    Fax = Mid(Fax_Aux, iPos + 1, Len6(Fax_Aux))
                End If
            Else
                Fax = "0"
            End If

            ' Success is reported only after both the phone and the fax pass.
            fPesqFil = 0
        End If

Trata_Saida:
        '-----------------------------------------
        If Not f Is Nothing Then f.Close()
        f = Nothing : Sql = ""
        cmdFil = Nothing
        Exit Function
Trata_Erro:
        '----------------------------------------------------
        k = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaFilial: " & PNroFilial)
        Select Case k
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqFil = -1
        Resume Trata_Saida
        '----------------------------------------------------
    End Function
End Class
