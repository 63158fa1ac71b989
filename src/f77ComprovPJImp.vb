' Gathers filters for income-withholding receipts for beneficiaries registered as type 2,
' validates them and sends a filtered report to print. Form_Load fills the branch list, reads the
' edit format into CGCFormat and prepares Report1. The PL1 picklist fills txCdRetIR and
' txeIdentificacao through PL1_Change, which also sets the optRel receipt model to match the
' chosen code. cbFilial_Click keeps iNroFilial current. sImprime then reads that value, the option
' buttons and the text fields to build the selection filter and the report formulas before running
' the report.
Imports VBLibrary

Friend Class f77ComprovPJImp
    Inherits VB6Form

    ''' <summary>
    ''' Report manager used by sImprime. Form_Load replaces it with a new instance before sizing the
    ''' preview, unless loading stops early at the format check.
    ''' </summary>
    Private Report1 As New CRRelMgr80.CRGerenciadorRelatorios

    ''' <summary>
    ''' Built from CGCFormat on each print and passed to the report as the maskImpFilial formula.
    ''' </summary>
    Dim maskImpFilial As String = ""

    ''' <summary>
    ''' Both are loaded in Form_Load by CR_fGetMascEdicao. After that, only CGCFormat is read, by
    ''' the mask loop in sImprime.
    ''' </summary>
    Dim CGCFormat As String = ""
    Dim CGCMask As String = ""

    'Variável utilizada para capturar o Nro da Unidade(Filial)
    Dim iNroFilial As Short

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        cmdPLst = New VB6ControlArray(Of VB6CommandButton)(New VB6CommandButton() {cmdPLst_000, cmdPLst_001})
        optOpc = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {optOpc_002, optOpc_001, optOpc_000})
        optRel = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {optRel_001, optRel_000})
        OptOrdem = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {OptOrdem_001, OptOrdem_000})
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Checks the inputs in a fixed order and stops at the first failure, showing a message and
    ''' moving focus. The year must be 1900 to 9999 and a retention code must be set. Code 1708
    ''' needs optRel(0) and code 5952 needs optRel(1). A specific beneficiary needs an
    ''' identification, the issue date must parse and the responsible name must not be blank.
    ''' </summary>
    Private Sub sImprime()

        On Error GoTo TrataErro

        Dim i As Short
        Dim WhereRel As String = ""

        Dim cICodErro As Short
        Dim cIErrMode As Short
        Dim cSErrMsg As String

        If Val(CR77Lib.oModObj.GetTextBoxValue(txeAnoRef)) < 1900 Or Val(CR77Lib.oModObj.GetTextBoxValue(txeAnoRef)) > 9999 Then
            cICodErro = 24
            cIErrMode = 64
            cSErrMsg = "Crítica"
            CR77Lib.oErr.CR_Msg(cICodErro, cIErrMode, cSErrMsg)
            Me.txeAnoRef.SetFocus()
            Exit Sub
        End If

        'Verifica preenchimento do Código de Retenção IRRF
        If Trim(Me.txCdRetIR.Text) = "" Then
            cICodErro = 293
            cIErrMode = 64
            cSErrMsg = "Crítica"
            CR77Lib.oErr.CR_Msg(cICodErro, cIErrMode, cSErrMsg)
            Me.cmdPLst(1).SetFocus()
            Exit Sub
        End If

        ' Any code other than 1708 or 5952 passes both compatibility checks, whichever model is
        ' selected.
        If Me.txCdRetIR.Text = "1708" And Not Me.optRel(0).Value Then
            VB6Methods.MsgBox6("O código de retenção IR e o modelo de comprovante selecionado são incompatíveis!", vbInformation, "Crítica")
            Exit Sub
        End If

        If Me.txCdRetIR.Text = "5952" And Not Me.optRel(1).Value Then
            VB6Methods.MsgBox6("O código de retenção IR e o modelo de comprovante selecionado são incompatíveis!", vbInformation, "Crítica")
            Exit Sub
        End If

        'Verifica se CNPJ do beneficiário foi preenchido, caso opção de relatório = 'Beneficiário Específico'
        If Me.optOpc(2).Value = True Then

            If Trim(CR77Lib.oModObj.GetTextBoxValue(txeIdentificacao)) = "" Then
                cICodErro = 24
                cIErrMode = 64
                cSErrMsg = "Crítica"
                CR77Lib.oErr.CR_Msg(cICodErro, cIErrMode, cSErrMsg)
                Me.cmdPLst(0).SetFocus()
                Exit Sub
            End If

        End If

        If Not VB6Methods.IsDate6(Me.txeDtEmissao.FormattedText) Then
            cICodErro = 22
            cIErrMode = 64
            cSErrMsg = "Crítica"
            CR77Lib.oErr.CR_Msg(cICodErro, cIErrMode, cSErrMsg)
            Me.txeDtEmissao.SetFocus()
            Exit Sub
        End If

        If Trim(Me.txNomFuncResp.Text) = "" Then
            cICodErro = 24
            cIErrMode = 64
            cSErrMsg = "Crítica"
            CR77Lib.oErr.CR_Msg(cICodErro, cIErrMode, cSErrMsg)
            Me.txNomFuncResp.SetFocus()
            Exit Sub
        End If

        ' The busy pointer is set only after validation, so the earlier exits need no reset. Sair
        ' restores it on both the normal path and the error path.
        Me.MousePointer = 11

        'Montagem da máscara de impressão
        maskImpFilial = ""
        ' Scans at most the first 30 characters of CGCFormat. Each @ becomes X, backslashes are
        ' dropped, other characters are copied, and a space ends the scan. For example, @@.@@@
        ' gives XX.XXX. Past the end of a shorter format, Mid returns empty text, which Case Else
        ' appends as nothing.
        For i = 1 To 30
            Select Case Mid(CGCFormat, i, 1)
                Case " "
                    Exit For
                Case "@"
                    maskImpFilial = maskImpFilial & "X"
                Case "\"
                Case Else
                    maskImpFilial = maskImpFilial & Mid(CGCFormat, i, 1)
            End Select
        Next i

        With Me.Report1

            .LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID,
                           CR77Lib.CR_oRegConexao.UserPWD)

            ' The current company is always filtered. Single quotes in the text values are doubled
            ' so each value stays inside its quoted literal.
            WhereRel = "{DIRF.drfCodEmpresa} = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"

            'Opção do relatório marcada como 'Filial Selecionada'
            If Me.optOpc(1).Value = True Then
                ' iNroFilial holds the value last stored by cbFilial_Click. When neither optOpc(1)
                ' nor optOpc(2) is set, no branch or beneficiary condition is added.
                WhereRel = WhereRel & " AND {DIRF.drfNroFilial} = " & iNroFilial
                'Opção do relatório marcada como 'Beneficiário Específico'
            ElseIf Me.optOpc(2).Value = True Then
                WhereRel = WhereRel & " AND {DIRF.drfNroFilial} = " & iNroFilial

                WhereRel = WhereRel & " AND {DIRF.drfIdentificacao} = '" & Replace(CR77Lib.oModObj.GetTextBoxValue(txeIdentificacao), "'", "''") & "'"
            End If

            WhereRel = WhereRel & " AND {DIRF.drfCodRetencao} = '" & Replace(Me.txCdRetIR.Text, "'", "''") & "'"

            .SelectionFormula = WhereRel

            ' The second argument numbers the formula slots, 0 to 5: company name, mask, issue
            ' date, responsible name, base year and ordering.
            .SetFormula("NomEmpr= " & Chr(39) & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & Chr(39), 0)
            .SetFormula("maskImpFilial= " & Chr(39) & maskImpFilial & Chr(39), 1)
            .SetFormula("DtEmissao= " & Chr(39) & Me.txeDtEmissao.FormattedText & Chr(39), 2)
            .SetFormula("FuncResp= " & Chr(39) & Replace(Me.txNomFuncResp.Text, "'", "''") & Chr(39), 3)
            .SetFormula("AnoBase= " & Chr(39) & CR77Lib.oModObj.GetTextBoxValue(txeAnoRef) & Chr(39), 4)

            'Ordem de Emissão
            If Me.OptOrdem(0).Value = True Then
                ' OptOrdem(0) sends ALFA; any other choice sends NUM.
                .SetFormula("OrdemEmissao= " & Chr(39) & "ALFA" & Chr(39), 5)
            Else
                .SetFormula("OrdemEmissao= " & Chr(39) & "NUM" & Chr(39), 5)
            End If

            ' Code 5952 selects the CSLL receipt layout; every other code uses the general layout.
            ' CR_f76MontaNomeExterno turns the base name into the file name that is actually used.
            If Me.txCdRetIR.Text <> "5952" Then
                .ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrcprdpj", False, 0) : ' Recupera Nome do Relat. de acordo com a opção escolhido de Letras ou Linguas (alteração Históriador)

                'Chama Relatório 5952-Retenção de CSLL
            Else
                .ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrcpcsll", False, 0) : ' Recupera Nome do Relat. de acordo com a opção escolhido de Letras ou Linguas (alteração Históriador)

            End If

            ' A False result from Action(1) is shown with the manager's own CodErro and MsgErro,
            ' because this failure does not raise a runtime error.
            If Not .Action(1) Then
                cICodErro = CR77Lib.oErr.CR_ExibeErros(.CodErro, .MsgErro, 16, "Impressão", 0)
            End If

        End With

Sair:
        Me.MousePointer = 0
        Exit Sub

TrataErro:
        ' Any runtime error is shown, then execution resumes at Sair so the pointer is restored.
        cICodErro = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Impressão", 0)

        Resume Sair

    End Sub


    ''' <summary>
    ''' Stores the ItemData of the selected branch, or -1 when nothing is selected, for the branch
    ''' filter in sImprime.
    ''' </summary>
    Private Sub cbFilial_Click() Handles cbFilial.Click

        'Captura o Nro da Unidades (Filiais)
        If cbFilial.ListIndex = -1 Then
            iNroFilial = -1
        Else
            iNroFilial = cbFilial.ItemData(cbFilial.ListIndex)
        End If
    End Sub

    'cmdPLst_Click - Evento Click Disparado do Botão da PickList para chamar uma Lista de Valores
    Private Sub cmdPLst_Click(ByRef Index As Short)

        Dim sSql As String = ""

        Me.MousePointer = 11

        ' Sets up PL1 for the list that matches Index and opens it. The chosen values come back
        ' through PL1_Change under the same index.
        With Me.PL1

            'Informações da Conexão (pois pode ter havido troca de empresa)
            .DBConexao = CR77LibLogin.HSIS.BDConexao
            ' The connection is reassigned on every click so the list reads from the current
            ' login's database.
            .DBClasse = CR77LibLogin.HSIS.BDClasse
            .Indice = Index
            .Tipo = CRPLst80.crEnumTipoPickList.crDefault

            Select Case Index

                ' The beneficiary list needs a retention code first, because its query filters by
                ' that code. It shows only type-2 records of the current company.
                Case 0
                    ' Verifica se foi preenchido o Cod Ret. IRRF
                    If Trim(Me.txCdRetIR.Text) = "" Then
                        Call CR77Lib.oErr.CR_Msg(293, 64, "Crítica")
                        cmdPLst(1).SetFocus()
                        Me.MousePointer = 0
                        Exit Sub
                    End If

                    .Titulo = "Beneficiários"
                    .Campo1 = "drfIdentificacao"
                    .Campo2 = "drfNomeBenef"

                    sSql = "DIRF WHERE drfCodEmpresa='" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"

                    'Pessoa Jurídica
                    sSql = sSql & " AND drfTipoPessoa=2"

                    'Codigo de Retenção do IR
                    sSql = sSql & " AND drfCodRetencao='" & Replace(Me.txCdRetIR.Text, "'", "''") & "'"

                    .Sql = sSql

                    'Ordena por CNPJ
                    .SqlOrdCod = "ORDER BY drfIdentificacao ASC"
                    'Ordena Por Nome
                    .SqlOrdAlfa = "ORDER BY drfNomeBenef ASC"

                Case 1
                    ' The retention code list is a lookup over CDRETIR; this Tipo overrides the
                    ' default set above.
                    .Tipo = CRPLst80.crEnumTipoPickList.crLookupPesquisa
                    .Titulo = "Cód. de Retenção IRRF"
                    .Sql = "CDRETIR"

            End Select

            .Ativa()
        End With
    End Sub

    'Click do botão
    Private Sub CRTBAR1_Clicado(ByVal Button As VB6Button) Handles CRTBAR1.Clicado

        On Error GoTo TrataErro

        ' SAI unloads the form and IMPRIME prints; any other key is ignored.
        Select Case Button.Key

            Case "SAI"
                VB6Methods.Unload6(Me)

            Case "IMPRIME"
                Call sImprime()

        End Select
        Exit Sub

TrataErro:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)

    End Sub

    'Load do Form
    Private Sub Form_Load() Handles MyBase.Load

        Me.CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
        Me.CRTBAR1.CR_SetBarra("0000001")

        ' Fills cbFilial, whose ItemData values cbFilial_Click later reads as the branch number.
        Call CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 2)

        'Inicializa Nome do Colaborador
        lblNomeColab.Caption = ""

        Dim cIErrMode As Short
        Dim cICodErro As Short
        Dim cSErrMsg As String

        ' A positive result stops loading here and skips centering and report setup. Report1 then
        ' keeps its initializer instance, and CGCFormat stays empty, so sImprime builds an empty
        ' mask.
        If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then

            cICodErro = 30
            cIErrMode = 64
            cSErrMsg = "Crítica"
            CR77Lib.oErr.CR_Msg(cICodErro, cIErrMode, cSErrMsg)

            Exit Sub

        End If

        CR77LibView.CR_s76CenterForm(Me)

        'Dimensiona Report
        Me.Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        ' Sets the preview size and title on the new instance that sImprime will use.
        CR77LibRelats.CR_s77SetRPreviewDim(Me.Report1, "Comprovante de Rendimentos Pessoa Jurídica")

    End Sub

    ''' <summary>
    ''' When Status is True, copies the returned values into the fields for the list given by
    ''' Indice. When Status is False, clears those fields. Choosing a beneficiary also selects the
    ''' specific-beneficiary option.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

        If Status Then

            If Indice = 0 Then
                Me.txeIdentificacao.Text = Me.PL1.Retorno1
                Me.lblNomeColab.Caption = Me.PL1.Retorno2
                Me.optOpc(2).Value = True

            ElseIf Indice = 1 Then
                'Se retirar a verificação e apresentar os outros códigos, favor deixar uma mensagem iforrmadno que esse FN só
                'trabalha com esses dois códigos: "1708" e "5952"
                If Me.PL1.Retorno1 <> "1708" And Me.PL1.Retorno1 <> "5952" Then
                    ' Only 1708 and 5952 are accepted; any other choice leaves txCdRetIR
                    ' unchanged.
                    Call CR77Lib.oErr.CR_Msg(293, 64, "Crítica")
                    Me.cmdPLst(1).SetFocus()
                    Me.MousePointer = 0
                    Exit Sub
                End If

                Me.txCdRetIR.Text = Me.PL1.Retorno1

                ' Selecting a code also selects the matching receipt model, so the compatibility
                ' checks in sImprime pass.
                If Me.PL1.Retorno1 = "1708" Then
                    Me.optRel(0).Value = True
                ElseIf Me.PL1.Retorno1 = "5952" Then
                    Me.optRel(1).Value = True
                End If

            End If

        Else

            If Indice = 0 Then
                ' Campos de Identificação e Nome Colaborador
                Me.txeIdentificacao.Text = ""
                Me.lblNomeColab.Caption = ""

            ElseIf Indice = 1 Then
                txCdRetIR.Text = ""

            End If

        End If

        ' Resets the busy pointer that cmdPLst_Click set before opening the list.
        Me.MousePointer = 0

    End Sub

    'Trap de erro encapsulado no PL
    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        ' Reports the picklist error and resets the pointer that cmdPLst_Click left busy.
        Call CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        Me.MousePointer = 0
    End Sub
End Class
