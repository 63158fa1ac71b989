Imports CRAudit80.CRAuditoria
Imports ADODB
Imports CRCnxMgr80
Imports CRProg80
Imports CRCalUnv80.CRCalculadoraUniversal
Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Dirf2010ES
    Inherits VBLibrary.VB6Form
    '---> Variáveis Para Tratamento de Arquivos <-----------
    '---> Define Area de Dados/Tabelas do Programa
    '---> Cria Objeto para Grabação dos Dados das Tabelas

    '-- Report
    '--

    '=== GRAVAÇÃO DOS DADOS COLABORATIVOS ======================================================
    Private Function fGrvDirfExt(ByRef pPtGrv As Short, ByRef pTpPess As Short) As Short
        ' Returns 0 when the record was merged or the beneficiary was handled, and -1 when writing
        ' failed or an error went unresolved. pTpPess = 1 keys beneficiaries by CPF, any other
        ' value by CGC.
        On Error GoTo TrataErro
        Dim Ind, J As Short
        ' With pPtGrv = 0, a record with the same branch, withholding code and CPF/CGC as the
        ' previous one is only added into vtDirfGlo, and the function returns 0. With pPtGrv = 1
        ' this comparison is skipped and the held beneficiary is flushed.
        If pPtGrv = 0 Then
            'Testa a primeira leitura, e pula direto para a gravação
            If opRegRec(0).Value Then
                filialAtu = dsethea.Fields("behNroFilial").Value
            Else
                ' When opRegRec(0) is off, the record's branch number indexes vtRegRec, and the
                ' stored value is used as the branch.
                filialAtu = vtRegRec(dsethea.Fields("behNroFilial").Value)
            End If
            If pTpPess = 1 Then
                If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("behCPF").Value
                End If
            Else
                If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                    identifAtu = ""
                Else
                    identifAtu = dsethea.Fields("behCGC").Value
                End If
            End If
            '-> Verifica se ocorreu mudança de pessoa
            If filialAtu = filialAnt Then
                If dsethea.Fields("behCodRetencao").Value = codRetAnt Then
                    If identifAtu = identifAnt Then
                        'Acumula valores da leitura atual
                        For Ind = 1 To 13
                            For J = 1 To 7
                                vtDirfGlo(Ind, J) = vtDirfGlo(Ind, J) + vtDirf(Ind, J)
                            Next J
                            'Inclui os rendimentos do desconto de dependentes
                            For J = 21 To 30
                                vtDirfGlo(Ind, J) = vtDirfGlo(Ind, J) + vtDirf(Ind, J)
                            Next J
                            'Prob.do mês fantasma com abono
                            If vtDirf(Ind, 4) > 0 Then
                                vtDirfGlo(Ind, 4) = vtDirf(Ind, 4)
                            End If
                            'Zera ocorrência dos valores da leitura atual do vetor
                            vtDirf(Ind, 4) = 0 'Será dado abono apenas 1 vez
                            vtDirf(Ind, 1) = 0
                            vtDirf(Ind, 2) = 0
                            vtDirf(Ind, 3) = 0
                            vtDirf(Ind, 4) = 0
                            vtDirf(Ind, 5) = 0
                            vtDirf(Ind, 6) = 0
                            vtDirf(Ind, 7) = 0
                            vtDirf(Ind, 21) = 0
                            vtDirf(Ind, 22) = 0
                            vtDirf(Ind, 23) = 0
                            vtDirf(Ind, 24) = 0
                            vtDirf(Ind, 25) = 0
                            vtDirf(Ind, 26) = 0
                            vtDirf(Ind, 27) = 0
                            vtDirf(Ind, 28) = 0
                        Next Ind
                        'Zera valores acumulador, sera somado o proximo mes
                        RendSal = 0
                        RendFer = 0
                        RendPL = 0
                        fGrvDirfExt = 0
                        Exit Function
                    End If
                End If
            End If
        End If
        mesAntSalDD = 0
        mesAntFerDD = 0
        mesAntPLDD = 0
        ' For these two custom IDs, negative values are only floored at zero. Other periods keep
        ' their amounts.
        If CR77LibLogin.HSIS.CustomID = "CST0041" Or CR77LibLogin.HSIS.CustomID = "CST0057" Then
            For Ind = 1 To 13
                If vtDirfGlo(Ind, 1) < 0 Then
                    vtDirfGlo(Ind, 1) = 0
                End If
                If vtDirfGlo(Ind, 2) < 0 Then
                    vtDirfGlo(Ind, 2) = 0
                End If
                If vtDirfGlo(Ind, 3) < 0 Then
                    vtDirfGlo(Ind, 3) = 0
                End If
                If vtDirfGlo(Ind, 4) < 0 Then
                    vtDirfGlo(Ind, 4) = 0
                End If
                If vtDirfGlo(Ind, 5) < 0 Then
                    vtDirfGlo(Ind, 5) = 0
                End If
                If vtDirfGlo(Ind, 6) < 0 Then
                    vtDirfGlo(Ind, 6) = 0
                End If
                If vtDirfGlo(Ind, 7) < 0 Then
                    vtDirfGlo(Ind, 7) = 0
                End If
                If vtDirfGlo(Ind, 11) < 0 Then
                    vtDirfGlo(Ind, 11) = 0
                End If
                If vtDirfGlo(Ind, 14) < 0 Then
                    vtDirfGlo(Ind, 14) = 0
                End If
                If vtDirfGlo(Ind, 16) < 0 Then
                    vtDirfGlo(Ind, 16) = 0
                End If
                If vtDirfGlo(Ind, 21) < 0 Then
                    vtDirfGlo(Ind, 21) = 0
                End If
                If vtDirfGlo(Ind, 22) < 0 Then
                    vtDirfGlo(Ind, 22) = 0
                End If
                If vtDirfGlo(Ind, 23) < 0 Then
                    vtDirfGlo(Ind, 23) = 0
                End If
                If vtDirfGlo(Ind, 24) < 0 Then
                    vtDirfGlo(Ind, 24) = 0
                End If
                If vtDirfGlo(Ind, 25) < 0 Then
                    vtDirfGlo(Ind, 25) = 0
                End If
                If vtDirfGlo(Ind, 26) < 0 Then
                    vtDirfGlo(Ind, 26) = 0
                End If
                If vtDirfGlo(Ind, 27) < 0 Then
                    vtDirfGlo(Ind, 27) = 0
                End If
                If vtDirfGlo(Ind, 28) < 0 Then
                    vtDirfGlo(Ind, 28) = 0
                End If
            Next Ind
        Else
            For Ind = 1 To 13
                'Deve zerar todos os campos abaixo para quando
                'Considerar o rendimento isento com imposto pago futuramente
                'Proverá valores corretos nos meses posteriores, quando o ir pago
                'Ficará zerado. Deve zerar todos os campos.
                If vtDirfGlo(Ind, 1) <= 0 Then
                    vtDirfGlo(Ind, 1) = 0
                    vtDirfGlo(Ind, 2) = 0
                    vtDirfGlo(Ind, 3) = 0
                    vtDirfGlo(Ind, 4) = 0
                    vtDirfGlo(Ind, 5) = 0
                    vtDirfGlo(Ind, 6) = 0
                    vtDirfGlo(Ind, 7) = 0
                    'So poe zero se os valores de 13 tb forem menor ou igual a zero
                    If vtDirfGlo(Ind, 11) <= 0 Then
                        vtDirfGlo(Ind, 11) = 0
                        vtDirfGlo(Ind, 14) = 0
                        vtDirfGlo(Ind, 16) = 0
                    End If
                End If
                If vtDirfGlo(Ind, 21) < 0 Then
                    vtDirfGlo(Ind, 21) = 0
                End If
                If vtDirfGlo(Ind, 22) < 0 Then
                    vtDirfGlo(Ind, 22) = 0
                End If
                If vtDirfGlo(Ind, 23) < 0 Then
                    vtDirfGlo(Ind, 23) = 0
                End If
                If vtDirfGlo(Ind, 24) < 0 Then
                    vtDirfGlo(Ind, 24) = 0
                End If
                If vtDirfGlo(Ind, 25) < 0 Then
                    vtDirfGlo(Ind, 25) = 0
                End If
                If vtDirfGlo(Ind, 26) < 0 Then
                    vtDirfGlo(Ind, 26) = 0
                End If
                If vtDirfGlo(Ind, 27) < 0 Then
                    vtDirfGlo(Ind, 27) = 0
                End If
                If vtDirfGlo(Ind, 28) < 0 Then
                    vtDirfGlo(Ind, 28) = 0
                End If
            Next Ind
        End If
        ' Row 14 must start at zero here. The reset below clears it, along with every other cell,
        ' for the next beneficiary.
        For Ind = 1 To 13
            For J = 1 To 7
                vtDirfGlo(14, J) = vtDirfGlo(14, J) + vtDirfGlo(Ind, J)
            Next J
            vtDirfGlo(14, 21) = vtDirfGlo(14, 21) + vtDirfGlo(Ind, 21)
            vtDirfGlo(14, 22) = vtDirfGlo(14, 22) + vtDirfGlo(Ind, 22)
            vtDirfGlo(14, 23) = vtDirfGlo(14, 23) + vtDirfGlo(Ind, 23)
            vtDirfGlo(14, 24) = vtDirfGlo(14, 24) + vtDirfGlo(Ind, 24)
            vtDirfGlo(14, 25) = vtDirfGlo(14, 25) + vtDirfGlo(Ind, 25)
            vtDirfGlo(14, 26) = vtDirfGlo(14, 26) + vtDirfGlo(Ind, 26)
            vtDirfGlo(14, 27) = vtDirfGlo(14, 27) + vtDirfGlo(Ind, 27)
            vtDirfGlo(14, 28) = vtDirfGlo(14, 28) + vtDirfGlo(Ind, 28)
        Next Ind
        'Caso o rendimento do colaborador
        'junto ao Municipio ou ao Estado não ultrapasse R$ 3 x R$ do valor de Refereência
        'para isenção do IRRF, ou seja, 3 x R$ 985 (Tabela de DIrf 2002) = R$ 2.955
        'os rendimentos não devem ir para a Dirf.
        If vtDirfGlo(14, 22) < 3 * txValAnualMinimo.Text Then
            For Ind = 1 To 14
                vtDirfGlo(Ind, 22) = 0
            Next Ind
        End If
        If vtDirfGlo(14, 26) < 3 * txValAnualMinimo.Text Then
            For Ind = 1 To 14
                vtDirfGlo(Ind, 26) = 0
            Next Ind
        End If
        If vtDirfGlo(14, 27) < 3 * txValAnualMinimo.Text Then
            For Ind = 1 To 14
                vtDirfGlo(Ind, 27) = 0
            Next Ind
        End If
        If vtDirfGlo(14, 28) < 3 * txValAnualMinimo.Text Then
            For Ind = 1 To 14
                vtDirfGlo(Ind, 28) = 0
            Next Ind
        End If
        ' This runs after the threshold clearing, so cleared columns do not count. Ind + 20 covers
        ' columns 21 to 28 of the annual row.
        TotRendIsentos = 0
        For Ind = 1 To 8
            TotRendIsentos = TotRendIsentos + vtDirfGlo(14, Ind + 20)
        Next Ind
        ' The choice uses codRetAnt, the code of the beneficiary being closed, not of the current
        ' record. Label 900 writes that beneficiary. Label 901 skips the write and only moves on
        ' to the current record.
        If codRetAnt = "0561" Then 'Autonomo
            If vtDirfGlo(14, 3) > 0 Then 'Recolheu
                GoTo 900
            Else
                If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    'acumula os valores a exigibilidade
                    If vtDirfGlo(14, 1) >= CDbl(txValAnualMinimo.Text) Then
                        GoTo 900
                    Else
                        If chkTratamAbono.Value = VBRUN.CheckBoxConstants.vbChecked Then
                            ' With abono handling on, exempt income made up only of column 23 does
                            ' not qualify. Example: a total of 400 with 400 in column 23 is not
                            ' written, but 400 with 300 in column 23 is.
                            If TotRendIsentos <> 0 And TotRendIsentos > vtDirfGlo(14, 23) Then
                                GoTo 900
                            Else
                                GoTo 901
                            End If
                        Else
                            If TotRendIsentos <> 0 Then
                                GoTo 900
                            Else
                                GoTo 901
                            End If
                        End If
                    End If
                Else
                    'acumula o valor posterior a exigibilidade
                    If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) >= CDbl(txValAnualMinimo.Text) Then
                        GoTo 900
                    Else
                        If vtDirfGlo(14, 11) > 0 Then
                            GoTo 900
                        Else
                            GoTo 901
                        End If
                    End If
                End If
            End If
        ElseIf codRetAnt = "0588" Or codRetAnt = "3208" Then 'Contribuicao Sindical /Rend. sob Tributação Exclusiva
            If vtDirfGlo(14, 3) > 0 Then 'Recolheu
                GoTo 900
            Else
                If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                    'acumula os valores a exigibilidade
                    If vtDirfGlo(14, 1) > CDbl(txVal.Text) Then
                        GoTo 900
                    Else
                        If TotRendIsentos <> 0 Then
                            GoTo 900
                        Else
                            GoTo 901
                        End If
                    End If
                Else
                    'acumula o valor posterior a exigibilidade
                    If vtDirfGlo(14, 1) + vtDirfGlo(14, 11) > txVal.Text Then
                        GoTo 900
                    Else
                        If vtDirfGlo(14, 11) > 0 Then
                            GoTo 900
                        Else
                            GoTo 901
                        End If
                    End If
                End If
            End If
        Else 'Demais receitas recolhidas
            If vtDirfGlo(14, 3) > 0 Then 'Recolheu
                GoTo 900
            Else
                If vtDirfGlo(14, 1) > 0 Then
                    GoTo 900
                Else
                    If TotRendIsentos <> 0 Then
                        GoTo 900
                    Else
                        GoTo 901
                    End If
                End If
            End If
        End If
900:
        ' Only rows 1 to 13 are cleared. The row 14 totals and columns 11, 14 and 16 stay as they
        ' are when fGravaRegDirf runs.
        If chkExigSusp.Value = VBLibrary.VBRUN.CheckBoxConstants.vbChecked Then
            For Ind = 1 To 13
                'Zera totais caso a opção seja gravar DIRF na exigibilidade
                vtDirfGlo(Ind, 1) = 0
                vtDirfGlo(Ind, 2) = 0
                vtDirfGlo(Ind, 3) = 0
                vtDirfGlo(Ind, 4) = 0
                vtDirfGlo(Ind, 5) = 0
                vtDirfGlo(Ind, 6) = 0
                vtDirfGlo(Ind, 7) = 0
                vtDirfGlo(Ind, 21) = 0
                vtDirfGlo(Ind, 22) = 0
                vtDirfGlo(Ind, 23) = 0
                vtDirfGlo(Ind, 24) = 0
                vtDirfGlo(Ind, 25) = 0
                vtDirfGlo(Ind, 26) = 0
                vtDirfGlo(Ind, 27) = 0
                vtDirfGlo(Ind, 28) = 0
            Next Ind
        End If

        ' A Nothing string equals "" in VB. So the first call, which has no previous beneficiary,
        ' writes nothing, and neither does a beneficiary without CPF/CGC.
        If identifAnt <> "" Then
            'Limpa vetor auxiliar
            For Ind = 1 To 14
                For J = 1 To 30
                    vtDirfAux(Ind, J) = 0
                Next J
            Next Ind
            'Aqui desmembra todos os percentuais para gravar apenas os percentuais exatos da base
            If fGravaRegDirf(pTpPess) = False Then
                ' On failure the reset below is skipped, so vtDirfGlo and the previous-record
                ' fields still hold the unwritten beneficiary.
                fGrvDirfExt = -1
                Exit Function
            Else
                VBLibrary.VB6Methods.DoEvents6()
            End If
        End If
901:
        '-> Atribui os valores do registro atual a registos de controle
        If pPtGrv = 1 Then Exit Function 'Somente no fim do processamento
        filialAnt = filialAtu
        codRetAnt = dsethea.Fields("behCodRetencao").Value
        codPesAnt = dsethea.Fields("behCodBenefExt").Value
        nomeAnt = dsethea.Fields("behNomeBenef").Value
        matrExtAnt = codPesAnt
        ' This is the same CPF/CGC choice as at the top, so the stored key compares the same way
        ' on the next call.
        If pTpPess = 1 Then
            If IsDBNull(dsethea.Fields("behCPF").Value) OrElse Trim(dsethea.Fields("behCPF").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCPF").Value
            End If
        Else
            If IsDBNull(dsethea.Fields("behCGC").Value) OrElse Trim(dsethea.Fields("behCGC").Value) = "" Then
                identifAnt = ""
            Else
                identifAnt = dsethea.Fields("behCGC").Value
            End If
        End If
        identifAtu = identifAnt
        'Reinicia os valores acumulados
        For Ind = 1 To 14
            For J = 1 To 30
                vtDirfGlo(Ind, J) = 0
            Next J
        Next Ind
        'Acumula valores da leitura atual no total por cnpj
        For Ind = 1 To 13
            For J = 1 To 7
                vtDirfGlo(Ind, J) = vtDirfGlo(Ind, J) + vtDirf(Ind, J)
            Next J
            'Inclui os rendimentos do desconto de dependentes
            For J = 21 To 30
                vtDirfGlo(Ind, J) = vtDirfGlo(Ind, J) + vtDirf(Ind, J)
            Next J
            'Zera ocorrência dos valores da leitura atual do vetor
            vtDirf(Ind, 1) = 0
            vtDirf(Ind, 2) = 0
            vtDirf(Ind, 3) = 0
            vtDirf(Ind, 4) = 0
            vtDirf(Ind, 5) = 0
            vtDirf(Ind, 6) = 0
            vtDirf(Ind, 7) = 0
            vtDirf(Ind, 21) = 0
            vtDirf(Ind, 22) = 0
            vtDirf(Ind, 23) = 0
            vtDirf(Ind, 24) = 0
            vtDirf(Ind, 25) = 0
            vtDirf(Ind, 26) = 0
            vtDirf(Ind, 27) = 0
            vtDirf(Ind, 28) = 0
        Next Ind
        'Zera valores acumulador, sera somado o proximo mes
        RendSal = 0
        RendFer = 0
        RendPL = 0
        fGrvDirfExt = 0
FimGrvDirfExt:
        Exit Function
TrataErro:
        ' A handler result of 4 retries the failing line and 5 carries on with the next one. Any
        ' other result returns -1.
        Select Case oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Gravação DIRF Colab. - Filial: " & filialAnt & " Matr.: " & matrExtAnt)
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fGrvDirfExt = -1
        Resume FimGrvDirfExt
    End Function
    '----------------------------------------------------------------------
    'Objetivo   : Botões (Acao) que serao tratados de forma automatica e padronizada
    'Parametros : Recebe o botao que foi clicado
    'Observacao: Toda toolbar possui um botao de saida ("SAI")
    '                      Compo          Descricao         Vlr Defaut       Obrigatorio       Entrada/Saida
    '----------------------------------------------------------------------
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo TrataErro
        Select Case button.Key
            Case "SAI" : VBLibrary.VB6Methods.Unload6(Me)
        End Select
        Exit Sub
TrataErro:
        Dim RetErro As Short = oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical, "Operação", 0)
    End Sub
    '----------------------------------------------------------------------
    'Objetivo   : Evento  - Form_Activate
    'Parametros : Vazio
    'Observacao: Ativacao do Form quando se torna ACTIVE (Entrada do Tpo de Transacao)
    '                      Compo          Descricao         Vlr Defaut       Obrigatorio       Entrada/Saida
    '----------------------------------------------------------------------
    Private Sub Form_Activate() Handles Me.Activate
        ' The CPF format is reloaded on every activation. A failed lookup shows a message, but
        ' CPFFormat is still assigned.
        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then oErr.CR_Msg(32, vbCritical, "Crítica")
        txeCPF.Format = CPFFormat
    End Sub
    '----------------------------------------------------------------------
    'Objetivo   : Evento  - Form_Load
    'Parametros : Vazio
    'Observacao: Carga Inicial do Form (Antes de Exibir para o Usuario)
    '                      Compo          Descricao         Vlr Defaut       Obrigatorio       Entrada/Saida
    '----------------------------------------------------------------------
    Private Sub Form_Load() Handles MyBase.Load
        '-> Seta no Sistema, a Tela em Foco, para Tratamento de Help On Line
        CR77Lib.setaHelpContextID(Me)

        '-> Seta a Posicao da Tela do Formulario
        Me.Top = 45
        Me.Left = 45

        '-> Seta o Icone Default para o Arquivo de Icones do PRJ
        Me.Icon = CR77LibView.FMDI.Icon

        '-> Mostra o Form (Tela) no Objeto Tools (Toolbar) Caso Seja Declarado e Permitido o Seu Uso
        '-> Posiciona na CR77Tools a Janela de Status Atual do Metodo e Verifica se Existe Processo Ativo.
        CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
        CRTBAR1.CR_SetBarra("0000000")
        If oSegMgr.CR_Restricao = 0 Then
            chkGlobal.Enabled = True
        Else
            chkGlobal.Enabled = False
        End If
        chkGlobal.Enabled = False
        sCodEmp = HSIS.CodEmpresa
        '-> Atribui valores para parametros da classe
        With oDrf
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With
        With oDrfOcor
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
        End With

        '-> Verifica se empresa eh customizada
        If HSIS.CustomID = "CST0037" Or HSIS.CustomID = "DMS0000" Then
            chkExigSusp.Visible = True
        Else
            chkExigSusp.Visible = False
        End If

        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        Call CR77LibRelats.CR_s77SetRPreviewDim(Report1, "DIRF")

        '-> Registra em LOG, a Execucao da Rotina
        oAudit.CR_Registra("DIRF")

        '-> Indica Processo de Geracao como Ativo
        I_ProcGeracaoAtivo += 1
    End Sub
    '----------------------------------------------------------------------
    'Objetivo   : Evento  - Form_Unload
    'Parametros : Vazio
    'Observacao: Descarga do Form (Pos Clique no Botao SAI)
    '                      Compo          Descricao         Vlr Defaut       Obrigatorio       Entrada/Saida
    '----------------------------------------------------------------------
    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        ' Errors are skipped so that a recordset that was never opened does not stop the unload.
        ' The process counter below is then still decremented to match the increment in Form_Load.
        On Error Resume Next

        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        ChDrive(HSIS.Drive)
        dsethea.Close()
        dsethea = Nothing
        dsetdet.Close()
        dsetdet = Nothing
        Sql = ""
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

        '-> Indica fim do Processo de Geracao
        I_ProcGeracaoAtivo -= 1

    End Sub
    '----------------------------------------------------------------------
    'Objetivo   : Rotina genérica para pesquisar o Cgc Completo de uma Filial
    'Parametros : Recebe o Nro.da Filial
    'Observacao:
    '                             Compo          Descricao         Vlr Defaut          Obrigatorio     Entrada/Saida
    'Retorno : Cgc completo da Filial ou -1 para indicar erro
    '----------------------------------------------------------------------
    Private Function fPesqCgcCompl(ByRef PNroFilial As Object) As String
        ' Returns "-1" when the branch is not found or an error is not resolved. tipoFilial is
        ' reset to "" before the search.
        Dim dset As ADODB.Recordset
        Dim Cmd As ADODB.Command
        Dim Sql As String = ""
        Dim Emps As String = ""
        Dim Vez As Short

        On Error GoTo TrataErro

        fPesqCgcCompl = ""
        tipoFilial = ""
        Emps = sCodEmp
        Vez = 0
PesquisaFilial:
        Sql = "SELECT * FROM FILIAL WHERE filCodEmpresa = ? and  filNroFilial = ?"
        Cmd = New ADODB.Command
        Cmd.ActiveConnection = HSIS.BDConexao
        Cmd.CommandText = Sql
        ' ADO needs a size of at least 1 for a varchar parameter, so an empty company code still
        ' gets size 1.
        Cmd.Parameters.Append(Cmd.CreateParameter("pCodEmpresa", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(Emps), 1), Emps & ""))
        Cmd.Parameters.Append(Cmd.CreateParameter("pNroFilial", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , PNroFilial))
        dset = Cmd.Execute()
        If dset.EOF Then
            If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & Emps & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            Else
                ' Each miss advances Vez by one, and GoTo leaves the loop after a single company.
                ' So tbEmpUnif is tried from index 1 upward, one entry per miss, and index 0 is
                ' never tried. Once Vez passes UBound, the loop body does not run and the message
                ' follows.
                Vez = Vez + 1
                For Vez = Vez To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                    Emps = tbEmpUnif(Vez)
                    dset.Close()
                    dset = Nothing
                    GoTo PesquisaFilial
                Next Vez
                VBLibrary.VB6Methods.MsgBox6("Filial inexistente no Cadastro de Filiais! PesquisaFilial " & Emps & "-" & PNroFilial, MsgBoxStyle.Critical, "Crítica")
                fPesqCgcCompl = "-1"
            End If
        Else
            ' With opTpProc(0) set, sTpEmpresa picks CGC or CPF and tipoFilial stays "". Otherwise
            ' a non-empty CGC wins, and tipoFilial records which one was returned.
            If opTpProc(0).Value Then
                If Trim(sTpEmpresa) = "1" Then
                    fPesqCgcCompl = dset.Fields("filCGCCompleto").Value
                Else
                    fPesqCgcCompl = dset.Fields("filCPFNumero").Value
                End If
            Else
                If IsDBNull(dset.Fields("filCGCCompleto").Value) = False AndAlso Trim(dset.Fields("filCGCCompleto").Value) <> "" Then
                    fPesqCgcCompl = dset.Fields("filCGCCompleto").Value
                    tipoFilial = "1"
                Else
                    fPesqCgcCompl = dset.Fields("filCPFNumero").Value
                    tipoFilial = "2"
                End If
            End If
        End If
FimPesquisaFilial:
        ' dset is still Nothing when an error occurs before Execute.
        If Not dset Is Nothing Then dset.Close()
        dset = Nothing
        Sql = ""
        Exit Function
TrataErro:
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "PesquisaCgcFilial: " & PNroFilial)
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fPesqCgcCompl = "-1"
        Resume FimPesquisaFilial
    End Function
End Class
