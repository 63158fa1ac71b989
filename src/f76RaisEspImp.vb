' Prints a report of RAIS rows for the current company, filtered by a scope the user picks: the
' whole company, one branch, or one person chosen through a pick-list. Form_Load loads the branch
' list and two edit formats, and disables printing if either format fails to load. The pick-list
' button builds the query for the list, and PL1_Change stores the chosen person's internal code in
' vrCodPessoa. The print handler turns the formats into print masks, builds the selection formula
' and the formula values, logs on the main report and each subreport, then runs the report.
Imports VBLibrary

Friend Class f76RaisEspImp
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Index 0 adds no filter beyond the company code, index 1 filters by the branch in cbFilial,
    ''' and index 2 filters by the person chosen through the pick-list.
    ''' </summary>
    Public opAbrang As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)
    ''' <summary>
    ''' Built from OptOrdem_001 and then OptOrdem_000, so Item(0) is OptOrdem_001; Item(0) selected
    ''' sends 'ALFA' to the report, otherwise 'NUM'.
    ''' </summary>
    Public OptOrdem As VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)

    ''' <summary>
    ''' Print masks, rebuilt from CPFFormat and CGCFormat on every print.
    ''' </summary>
    Dim maskImpCPF As String = ""
    Dim maskImpFilial As String = ""
    ''' <summary>
    ''' Filled by CR_fGetMascEdicao in Form_Load; if loading stops early, printing is disabled.
    ''' </summary>
    Dim CPFFormat As String = ""
    Dim CPFMask As String = ""
    Dim CGCFormat As String = ""
    Dim CGCMask As String = ""
    ''' <summary>
    ''' Internal person code from the pick-list's first return value; set to 0 when a selection is
    ''' cancelled, and used in the filter for scope index 2.
    ''' </summary>
    Dim vrCodPessoa As Integer
    Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opAbrang = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opAbrang_000, opAbrang_001, opAbrang_002})
        OptOrdem = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {OptOrdem_001, OptOrdem_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    Private Sub cmdImprime_Click() Handles cmdImprime.Click
        ' vti serves both as the loop counter and to hold the error dialog's result.
        Dim vti, ni As Short
        Dim selfml, subreportname As String

        ' tratar erros
        On Error GoTo TrataErro

        'Se a abrangência é matrícula específica
        If opAbrang.Item(2).Value = True AndAlso Trim(txNroMatric.Text) = "" Then
            oErr.CR_Msg(24, vbInformation, "Crítica")
            txNroMatric.SetFocus()
            Exit Sub
        End If

        'Ponteiro do mouse - aguarde
        MousePointer = VBRUN.MousePointerConstants.vbHourglass

        ' Reset so a second print does not append to the previous masks.
        maskImpFilial = ""
        maskImpCPF = ""

        ' Each "@" becomes "X", backslashes are dropped, other characters are copied, stopping at
        ' a space or after 30 characters; Mid$ past the end gives "" and appends nothing. Example:
        ' "@@.@@@\-@@" gives "XX.XXX-XX".
        For vti = 1 To 30
            Select Case Mid$(CGCFormat, vti, 1)
                Case Is = " "
                    Exit For
                Case Is = "@"
                    maskImpFilial = maskImpFilial + "X"
                Case Is = "\"
                    'não faz nada
                Case Else
                    maskImpFilial = maskImpFilial + Mid$(CGCFormat, vti, 1)
            End Select
        Next vti

        ' Same conversion for the CPF format, e.g. "@@@.@@@-@@" gives "XXX.XXX-XX".
        For vti = 1 To 30
            Select Case Mid$(CPFFormat, vti, 1)
                Case Is = " "
                    Exit For
                Case Is = "@"
                    maskImpCPF = maskImpCPF + "X"
                Case Is = "\"
                    'não faz nada
                Case Else
                    maskImpCPF = maskImpCPF + Mid$(CPFFormat, vti, 1)
            End Select
        Next vti

        With Report1
            ' An empty subreport name makes this logon apply to the main report; the subreports
            ' are logged on in the loop below.
            .SubreportToChange = ""
            .LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
            ' Single quotes are doubled so the company code stays inside the formula's string
            ' literal.
            selfml = "{RAIS.raiCodEmpresa} = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"

            'Se a abrangência foi alterada
            If opAbrang.Item(1).Value = True Then
                ' Val reads the leading number of the combo text, e.g. "3 Centro" gives 3.
                selfml = selfml & " AND {RAIS.raiNroFilial} = " & Val(cbFilial.Text)
            ElseIf opAbrang.Item(2).Value = True Then
                selfml = selfml & " AND {RAIS.raiCodPessoa} = " & vrCodPessoa
            End If

            .SelectionFormula = selfml
            'Passa valores para a formula
            .SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 0)
            .SetFormula("maskImpCPF= '" & maskImpCPF & "'", 1)
            .SetFormula("maskImpFilial= '" & maskImpFilial & "'", 2)
            ' The base year is read from a text box on another form.
            .SetFormula("AnoBase= '" & f77Rais2018AvPrj.txeAnoRef.Text & "'", 3)

            If OptOrdem.Item(0).Value = True Then
                .SetFormula("OrdemEmissao= 'ALFA'", 4)
            Else
                .SetFormula("OrdemEmissao= 'NUM'", 4)
            End If

            .ReportFileName = CR_f76MontaNomeExterno("rresra", False, 0)

            ' Conecta os subreports ao servidor
            For ni = 0 To .GetNSubreports() - 1
                subreportname = .GetNthSubreportName(ni)
                .SubreportToChange = subreportname
                .LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
            Next ni

            ' When Action(1) returns False, the report manager's own error code and message are
            ' shown.
            If .Action(1) = False Then
                vti = CShort(oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, 16, "Impressão", 0))
            End If

        End With

SaidaNormal:

        'Ponteiro do mouse - normal
        MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

TrataErro:
        vti = CShort(oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Impressão", 0))
        Resume SaidaNormal

    End Sub

    Private Sub cmdPlst_Click() Handles cmdPLst.Click
        Dim selfml As String = ""

        ' Opening the pick-list forces the specific-person scope.
        opAbrang.Item(2).Value = True 'Seleciona a abrangência = matrícula específica
        MousePointer = VBRUN.MousePointerConstants.vbHourglass
        'Fornece o endereço da pick-list
        PL1.DBConexao = HSIS.BDConexao
        PL1.DBClasse = HSIS.BDClasse
        PL1.Tipo = CRPLst80.crEnumTipoPickList.crEmpMatric

        ' Crítica no número de matrícula
        If Trim(txNroMatric.Text) <> "" AndAlso (Not VB6Methods.IsNumeric6(txNroMatric.Text) Or Val(txNroMatric.Text) = 0) Then
            oErr.CR_Msg(24, vbInformation, "Crítica")
            txNroMatric.SetFocus()
            MousePointer = VBRUN.MousePointerConstants.vbDefault
            Exit Sub
        End If

        'Fornece os 3 campos usados pela pick-list
        PL1.Titulo = "Matrículas (Selecione na Coluna Matrícula)"

        ' When BDClasse is 0 the column is bracketed; DISTINCT keeps a person listed once, even
        ' with several joined RAIS rows.
        If (HSIS.BDClasse = 0) Then
            PL1.Campo1 = "DISTINCT[mteCodPessoa]"
        Else
            PL1.Campo1 = "DISTINCT mteCodPessoa"
        End If
        PL1.Campo2 = "mteNroMatrExterno"
        PL1.Campo3 = "mteNomeExtenso"

        'Fornece os títulos das colunas da picklist
        PL1.TituloCol1 = "Cód. Interno"
        PL1.TituloCol2 = "Matrícula"
        PL1.TituloCol3 = "Nome"

        ' The table list and WHERE clause restrict the list to the company, the branch, and people
        ' who have RAIS rows.
        selfml = "MATRICULA_EXTERNA, RAIS"
        selfml = selfml _
            & " WHERE mteCodEmpresa ='" & Replace(HSIS.CodEmpresa, "'", "''") & "' AND " _
            & "mteNroFilial = " & Val(cbFilial.Text)
        selfml = selfml & " AND mteCodPessoa = raiCodPessoa"

        ' A typed number narrows the list to that external matriculation.
        If Trim(txNroMatric.Text) <> "" Then
            selfml = selfml _
            & " AND mteNroMatrExterno =" & Val(txNroMatric.Text)
        End If

        PL1.Sql = selfml
        PL1.SqlOrdCod = "ORDER BY mteNroMatrExterno ASC"
        PL1.SqlOrdAlfa = "ORDER BY MTENomeExtenso ASC"

        ' The hourglass set above is reset in PL1_Change or PL1_TrapError.
        PL1.Ativa()

    End Sub

    Private Sub cmdTelaOK_Click() Handles cmdTelaOK.Click
        VB6Methods.Unload6(Me)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        ' define o caminho do arquivo de Help e o contexto para esta janela
        setaHelpContextID(Me)

        CR_oRegConexao = oCnxMgr.CR_BDRegConexao
        oModObj.CR_sCarregaFiliais(cbFilial, 0)

        ' A result above 0 counts as failure: printing is disabled, and centering and report setup
        ' are skipped.
        If oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
            oErr.CR_Msg(30, vbInformation, "Crítica")
            cmdImprime.Enabled = False
            Exit Sub
        End If

        If oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
            oErr.CR_Msg(30, vbInformation, "Crítica")
            cmdImprime.Enabled = False
            Exit Sub
        End If

        CR_s76CenterForm(Me)
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        CR_s77SetRPreviewDim(Report1, "Espelho RAIS")

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
    End Sub

    Private Sub opAbrang_Click(ByRef Index As Short)

        ' Company or branch scope clears the shown person, but vrCodPessoa keeps its value.
        If Index < 2 Then
            txNroMatric.Text = ""
            lblNomeColab.Caption = ""
        End If

    End Sub

    ''' <summary>
    ''' Status False clears the selection; True copies Retorno2 to the text box, Retorno1 to
    ''' vrCodPessoa and Retorno3 to the label.
    ''' </summary>
    Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change
        If Status = False Then
            txNroMatric.Text = ""
            vrCodPessoa = 0
            lblNomeColab.Caption = ""
        Else
            txNroMatric.Text = PL1.Retorno2
            vrCodPessoa = PL1.Retorno1
            lblNomeColab.Caption = PL1.Retorno3
        End If

        MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

    Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
        ' Pick-list errors are shown, and the hourglass set before opening the list is cleared.
        oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
        MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub

End Class
