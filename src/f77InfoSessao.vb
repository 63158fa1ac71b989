' Shows a session-information window with a grid of program, database, company, user and station
' details, a text box of support notes read from and written to a Suporte.txt file, and a toolbar
' whose state follows edits and tab changes. Form_Load fills the grid and then calls
' sCarregaTexto. The toolbar's save button writes the text with sSalvaArquivo and then reloads it.
' The lfLoading flag is true only while sCarregaTexto fills the text box, so txDados_Change
' ignores changes made by code. pVerificarNrAcessos is a separate public routine: it lists the
' distinct client IPs connected to the current PostgreSQL database and can end the application
' when they exceed the licensed count.
Option Strict Off
Option Explicit On

Imports CR77Lib
Imports CR77LibLogin
Imports CR77LibView
Imports VBLibrary
Friend Class f77InfoSessao
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' True only while sCarregaTexto is replacing the text box contents, so that txDados_Change
    ''' leaves the toolbar alone during a load.
    ''' </summary>
    Private lfLoading As Boolean

    ''' <summary>
    ''' Builds the form and its designer controls, with ObjectIsInitializing set while
    ''' InitializeComponent runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Returns in plArray a 3-row table whose column 0 is a header and whose columns 1..n are the
    ''' distinct client addresses connected to the current database, each with its machine and user.
    ''' It may show a warning, or end the program when plControlarLicencas is set and the licence
    ''' count is exceeded.
    ''' </summary>
    Public Sub pVerificarNrAcessos(ByRef plArray As Object, ByVal plControlarLicencas As Boolean, ByVal plDarMsg As Boolean)
        On Error GoTo ErrorHandler

        Dim lvSQL As String = ""
        Dim lvAdoAux As ADODB.Recordset
        Dim X, Y, I As Int32
        Dim lvArrayP As Object = Nothing
        Dim lvArrayA As Object = Nothing
        Dim lvBDCon As String = ""
        Dim lvMensagem As String = ""
        Dim lvNrAcessos As String = ""
        ' lvArrayP is indexed (field, entry). Field 0 is the address, 1 the machine, 2 the user.
        ' Entry 0 holds the header, so data starts at entry 1.
        VB6ArrayMethods.Redim6(lvArrayP, New Integer() {0, 2, 0, 0})

        lvArrayP(0, 0) = "IP - Maquina"
        lvArrayP(1, 0) = ""
        lvArrayP(2, 0) = ""
        lvNrAcessos = VisualBasic6_Support.App6.LegalCopyright
        If Not VB6Methods.IsNumeric6(lvNrAcessos) Then lvNrAcessos = ""
        ' The database name is taken from connection property 8 with its first three characters
        ' dropped. It is later compared against datname.
        lvBDCon = Mid(CStr(HSIS.BDConexao.Properties(8).Value), 4)

        lvSQL = ""

        ' Each pg_stat_activity row is one server connection. The LEFT JOIN attaches the faucontip
        ' row whose ip matches, so connections from unknown hosts still appear with NULL Maquina
        ' and Usuario.
        lvSQL = lvSQL & " SELECT PGS.*, A.* "
        lvSQL = lvSQL & " FROM (pg_stat_activity PGS "
        lvSQL = lvSQL & " LEFT JOIN faucontip A ON A.ip = host(PGS.client_addr)) "
        ' Single quotes in the name are doubled so that the value stays inside the SQL string
        ' literal.
        lvSQL = lvSQL & " WHERE datname = '" & Replace(lvBDCon, "'", "''") & "'  "

        lvAdoAux = HSIS.BDConexao.Execute(lvSQL)
        X = 0
        lvMensagem = ""
        ' One entry is appended per connection, and NULL values become empty strings. The same
        ' address can appear many times here, once for each connection it holds.
        While Not lvAdoAux.EOF
            VB6ArrayMethods.RedimPreserve6(lvArrayP, New Integer() {0, 2, 0, VB6ArrayMethods.UBound6(lvArrayP, 2) + 1})
            lvArrayP(0, VB6ArrayMethods.UBound6(lvArrayP, 2)) = If(IsDBNull(lvAdoAux.Fields("client_addr").Value), "", lvAdoAux.Fields("client_addr").Value)
            lvArrayP(1, VB6ArrayMethods.UBound6(lvArrayP, 2)) = If(IsDBNull(lvAdoAux.Fields("Maquina").Value), "", lvAdoAux.Fields("Maquina").Value)
            lvArrayP(2, VB6ArrayMethods.UBound6(lvArrayP, 2)) = If(IsDBNull(lvAdoAux.Fields("Usuario").Value), "", lvAdoAux.Fields("Usuario").Value)
            X = X + 1
            lvAdoAux.MoveNext()
        End While

        ' lvArrayA receives the deduplicated entries and starts with the same header in entry 0.
        VB6ArrayMethods.Redim6(lvArrayA, New Integer() {0, 2, 0, 0})
        lvArrayA(0, 0) = lvArrayP(0, 0)
        lvArrayA(1, 0) = lvArrayP(1, 0)
        lvArrayA(2, 0) = lvArrayP(2, 0)
        ' X is reset so that it counts distinct addresses, not connections.
        X = 0
        lvMensagem = ""

        ' The first connection is always distinct, so it is copied directly. The loop below only
        ' starts comparing from entry 2.
        If VB6ArrayMethods.UBound6(lvArrayP, 2) > 0 Then
            VB6ArrayMethods.RedimPreserve6(lvArrayA, New Integer() {0, 2, 0, VB6ArrayMethods.UBound6(lvArrayA, 2) + 1})
            lvArrayA(0, VB6ArrayMethods.UBound6(lvArrayA, 2)) = lvArrayP(0, 1)
            lvArrayA(1, VB6ArrayMethods.UBound6(lvArrayA, 2)) = lvArrayP(1, 1)
            lvArrayA(2, VB6ArrayMethods.UBound6(lvArrayA, 2)) = lvArrayP(2, 1)
            X = X + 1
            If Trim(lvMensagem) <> "" Then lvMensagem = lvMensagem & vbCrLf
            ' Each line pads the address to 15 characters and the machine and user to 20, cutting
            ' longer values. For example, "abc" becomes "abc" followed by 12 spaces, so the fields
            ' line up in the message box.
            lvMensagem = lvMensagem _
                & Strings.Left(lvArrayP(0, 1), 15) & Space(15 - VB6Methods.Len6(Strings.Left(lvArrayP(0, 1), 15))) & " - " _
                & Strings.Left(lvArrayP(1, 1), 20) & Space(20 - VB6Methods.Len6(Strings.Left(lvArrayP(1, 1), 20))) & " - " _
                & Strings.Left(lvArrayP(2, 1), 20) & Space(20 - VB6Methods.Len6(Strings.Left(lvArrayP(2, 1), 20)))
        End If

        ' For each later connection, lvArrayA is scanned from entry 1. A match leaves the scan.
        ' Reaching the last entry without a match appends the connection. Example: addresses ip1,
        ' ip1, ip2 give I=2 matching at Y=1 and I=3 being appended, so X=2.
        For I = 2 To VB6ArrayMethods.UBound6(lvArrayP, 2)
            For Y = 1 To VB6ArrayMethods.UBound6(lvArrayA, 2)
                If lvArrayA(0, Y) = lvArrayP(0, I) Then Exit For
                ' The bound in For Y was fixed when the loop started, so appending here does not
                ' extend the current scan.
                If Y = VB6ArrayMethods.UBound6(lvArrayA, 2) Then
                    VB6ArrayMethods.RedimPreserve6(lvArrayA, New Integer() {0, 2, 0, VB6ArrayMethods.UBound6(lvArrayA, 2) + 1})
                    lvArrayA(0, VB6ArrayMethods.UBound6(lvArrayA, 2)) = lvArrayP(0, I)
                    lvArrayA(1, VB6ArrayMethods.UBound6(lvArrayA, 2)) = lvArrayP(1, I)
                    lvArrayA(2, VB6ArrayMethods.UBound6(lvArrayA, 2)) = lvArrayP(2, I)
                    X = X + 1
                    If Trim(lvMensagem) <> "" Then lvMensagem = lvMensagem & vbCrLf
                    lvMensagem = lvMensagem _
                        & Strings.Left(lvArrayP(0, I), 15) & Space(15 - VB6Methods.Len6(Strings.Left(lvArrayP(0, I), 15))) & " - " _
                        & Strings.Left(lvArrayP(1, I), 20) & Space(20 - VB6Methods.Len6(Strings.Left(lvArrayP(1, I), 20))) & " - " _
                        & Strings.Left(lvArrayP(2, I), 20) & Space(20 - VB6Methods.Len6(Strings.Left(lvArrayP(2, I), 20)))
                End If
            Next Y
        Next I

        ' The caller receives the deduplicated table even when a message follows.
        plArray = lvArrayA
        ' The licence limit applies only when control is requested, a positive count is
        ' configured, and the distinct addresses exceed it.
        If plControlarLicencas _
                AndAlso Val(lvNrAcessos) > 0 _
                AndAlso X > Val(lvNrAcessos) _
                AndAlso Trim(lvMensagem) <> "" Then

            lvMensagem = "O número de acessos simultaneos esta esgotado. " & vbCrLf _
                   & "N° de Licenças ''" & Val(lvNrAcessos) & "''" & vbCrLf & vbCrLf _
                   & "Estes endereços IP(s) estão com o MAXCE aberto: " & vbCrLf _
                   & lvMensagem

            VB6Methods.MsgBox6(lvMensagem, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Nothing)
            ' End stops the process at once after the exit request, so nothing after this runs.
            VB6Methods.ApplicationExit6()
            End
        End If

        ' The informational list is shown only when more than one distinct address is connected.
        If X > 1 _
                AndAlso plDarMsg Then

            lvMensagem = "Estes endereços IP(s) estão com o MaxSig aberto: " & vbCrLf _
                   & lvMensagem

            VB6Methods.MsgBox6(lvMensagem, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Nothing)
        End If
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

' On any error the description is shown, and plArray stays as the caller passed it if the failure
' came before it was assigned.
ErrorHandler:
        VB6Methods.MsgBox6(Err.Description, MsgBoxStyle.OkOnly, Nothing)
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

    End Sub
    ''' <summary>
    ''' Toolbar dispatcher. SAI closes the form. SALVA writes the text, reloads it from disk and
    ''' resets the toolbar.
    ''' </summary>
    Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
        On Error GoTo Erro

        Dim Button_key As String
        'Captura as teclas ativas da barra
        Button_key = button.Key

        Select Case Button_key

            Case "SAI"
                Me.Close()
                Exit Sub
            Case "SALVA"
                sSalvaArquivo()
                ' Reloading runs with lfLoading set, so the change events it raises do not reset
                ' the toolbar again before CR_SetBarra below.
                sCarregaTexto()
                'Reinicia a Barra zerando todas as ações possíveis
                CRTBAR1.CR_SetBarra("0002")
        End Select

Fim:
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

' Errors are shown with the standard error display, and Resume Fim restores the cursor.
Erro:
        oErr.CR_ExibeErros(Err.Number, Err.Description,
                               16, "Operação", 0)
        Resume Fim
    End Sub

    ''' <summary>
    ''' Fills the grid and the labels, then loads the support text. Because of On Error Resume Next,
    ''' a failing step is skipped and the rest of the form still loads.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load
        ' Define o Contexto para Search
        Call setaHelpContextID(Me)

        Dim lvDia As Short
        Dim lvMes As Short
        Dim lvAno As Short
        Dim lvAF As Boolean
        Dim lvMsg As String
        Dim lvAF1 As Boolean
        Dim lvUltimaData As String
        Dim lvUltimaHora As String
        Dim lvUltimaEstacao As String
        Dim lvTentativas As String
        Dim lvLinha As Short
        Dim lvGridSessao As VBLibrary.VB6MSFlexGrid
        Dim lvArrayAF() As String
        Dim lvVarV As Short

        On Error Resume Next

        lvMsg = ""
        lvUltimaData = ""
        lvUltimaHora = ""
        lvUltimaEstacao = ""
        lvTentativas = ""

        Call CR77LibView.CR_s76CenterForm(Me)
        CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)

        'Reinicia a Barra zerando todas as ações possíveis
        CRTBAR1.CR_SetBarra("0")

        ' A returned option value of "1" enables the last-access row. lvVarV then acts as a flag
        ' until it is reused as a loop counter.
        lvAF = oFAD.CR_fGetOpcaoModulo(9, 9, lvMsg)
        If Trim(lvMsg) = "1" Then
            lvVarV = 1
        Else
            lvVarV = 0
        End If

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        lblCopyright.Caption = "(C) 1995-2016 by Fornecedor Exemplo."
        lblData.Caption = ""
        lblVersao.Caption = "Versão " & HSIS.VERSAO & "." & VisualBasic6_Support.App6.Revision

        pbIcone.Picture = CType(
            FMDI.Icon.ToBitmap, System.Drawing.Image)
        pbIcone.Refresh()

        Me.Icon = FMDI.Icon

        ' Rows 0 to 4 are fixed. Company rows 5 to 7 appear only when a company name exists, and
        ' lvLinha (4 or 7) offsets every row after them. Without a company, the user row is 5 and
        ' auditing is row 9; with one, they are rows 8 and 12.
        lvGridSessao = grDados
        With lvGridSessao
            .Rows = 15
            .CellAlignment = VBLibrary.MSFlexGridLib.AlignmentSettings.flexAlignLeftBottom

            'Column 1
            .ColWidth(0) = 2200

            'Column 2
            .ColWidth(1) = lvGridSessao.Width - 2200

            'Header
            .Row = 0
            .Col = 0
            .Text = "Módulo"
            .Col = 1
            .Text = FMDI.Caption

            'Nr da Versao
            .Row = 1
            .Col = 0
            .Text = "Versão"
            .Col = 1
            .ColAlignment(1) = VBLibrary.MSFlexGridLib.AlignmentSettings.flexAlignLeftBottom
            .Text = VisualBasic6_Support.App6.Major & "." & VisualBasic6_Support.App6.Minor & "." & VisualBasic6_Support.App6.Revision & " para " & HSIS.BDModelo

            'Nome do Executável
            .Row = 2
            .Col = 0
            .Text = "Programa"
            .Col = 1
            .Text = UCase(VisualBasic6_Support.App6.Path & "\" & VisualBasic6_Support.App6.EXEName & ".exe ")

            'Tamanho e Data do Executável
            .Row = 3
            .Col = 0
            .Text = "Tamanho/Data"
            .Col = 1
            .Text = HSIS.DadosPrograma

            'Banco de Dados
            .Row = 4
            .Col = 0
            .Text = "Versão do BD"
            .Col = 1
            .Text = oModObj.CR_f76GetDBVersao()

            lvLinha = 4
            'Nome da Empresa
            If HSIS.NomeEmpresa <> "" Then
                'Identificação da Empresa
                .Row = 5
                .Col = 0
                .Text = "Empresa"
                .Col = 1
                .Text = HSIS.CodEmpresa & "-" & HSIS.NomeEmpresa

                'Senha da Empresa
                .Row = 6
                .Col = 0
                .Text = "Chave de Ativação"
                .Col = 1
                .Text = HSIS.NroChaveEmpresa

                'Licencas de uso (usuarios/colaboradores)
                .Row = 7
                .Col = 0
                .Text = "Nro Usuários/Colaboradores"
                .Col = 1
                .Text = CR_oLicencaUso.CR_NroUsuarios & "/" &
                    CR_oLicencaUso.CR_NroColaboradores
                lvLinha = 7
            End If
            'Nome do Usuário
            .Row = lvLinha + 1
            .Col = 0
            .Text = "Usuário"
            .Col = 1
            .Text = HSIS.UsrNome & " (" & HSIS.UsrNomeNivel & ")"

            'Chave do Módulo
            .Row = lvLinha + 2
            .Col = 0
            .Text = "Licença do Módulo"
            .Col = 1
            ' A zero module key shows the standard licence; anything else shows the module key
            ' number.
            If HSIS.NroChaveModKey = 0 Then
                .Text = "Standard"
            Else
                .Text = "Opcional (Chave = " & HSIS.NroChaveModulo & ")"
            End If

            'Dados da Conexão
            .Row = lvLinha + 3
            .Col = 0
            .Text = "Banco de Dados"
            .Col = 1
            ' Only BDClasse 0 appends the connection's default database to the DSN.
            If HSIS.BDClasse = 0 Then
                .Text = HSIS.BDDSN & " (" & HSIS.BDConexao.DefaultDatabase & ")"
            Else
                .Text = HSIS.BDDSN
            End If

            'Nome da estação
            .Row = lvLinha + 4
            .Col = 0
            .Text = "Estação"
            .Col = 1
            .Text = HSIS.NomeEstacao & " (PID " & HSIS.NroEstacao & ")"

            'Auditoria
            .Row = lvLinha + 5
            .Col = 0
            .Text = "Auditoria"
            .Col = 1
            If HSIS.GeraTrilha Then
                .Text = "Ligada"
            Else
                .Text = "Desligada"
            End If

            If lvVarV = 1 Then
                .Row = lvLinha + 6
                .Col = 0
                .Text = "Último Acesso"
                .Col = 1
                ' The return value overwrites lvVarV, and the row stays empty when no last-access
                ' date comes back.
                lvVarV = oModObj.CR_f77BuscaUltimoAcesso(HSIS.UsrNome, lvUltimaData, lvUltimaHora,
                                                        lvUltimaEstacao, lvTentativas)

                If Trim(lvUltimaData) <> "" Then
                    .Text = "Data: " & lvUltimaData & "   Hora :" & lvUltimaHora & "   Estação: " & lvUltimaEstacao & "   Tentativas Inválidas: " & lvTentativas
                End If
            End If

            ' Writes one entry per row in column 1, starting at index 1, with the label in column
            ' 0 of the first row. Rows is raised one above lvLinha each time, so the row below the
            ' cursor always exists. For example, 15 rows gives lvLinha 16 and Rows 17.
            lvAF1 = oModObj.CR_f77CarregaDBVersao(lvArrayAF)
            If lvAF1 = True Then
                lvLinha = lvGridSessao.Rows
                lvLinha = lvLinha + 1
                If lvLinha > lvGridSessao.Rows - 1 Then
                    lvGridSessao.Rows = lvLinha + 1
                End If

                lvGridSessao.Row = lvGridSessao.Row + 1
                lvGridSessao.Col = 0
                lvGridSessao.Text = "Serv.Atualização Princ.:"
                For lvVarV = 1 To VB6ArrayMethods.UBound6(lvArrayAF, 1)
                    lvGridSessao.Col = 1
                    lvGridSessao.Text = lvArrayAF(lvVarV)

                    lvLinha = lvLinha + 1
                    If lvLinha > lvGridSessao.Rows - 1 Then
                        lvGridSessao.Rows = lvLinha + 1
                    End If
                    lvGridSessao.Row = lvGridSessao.Row + 1
                Next
            End If

            lvAF1 = oModObj.CR_f77CarregaServAtlAdic(lvArrayAF)
            If lvAF1 = True Then

                lvLinha = lvGridSessao.Rows
                lvLinha = lvLinha + 1
                If lvLinha > lvGridSessao.Rows - 1 Then
                    lvGridSessao.Rows = lvLinha + 1
                End If
                ' The cursor moves down only if the current cell already holds text, so this block
                ' does not leave a blank row when the previous block ended on a fresh row.
                If lvGridSessao.Text <> "" Then
                    lvGridSessao.Row = lvGridSessao.Row + 1
                End If
                lvGridSessao.Col = 0
                lvGridSessao.Text = "Serv.Atualização Adic.:"
                For lvVarV = 1 To VB6ArrayMethods.UBound6(lvArrayAF, 1)
                    lvGridSessao.Col = 1
                    lvGridSessao.Text = lvArrayAF(lvVarV)

                    lvLinha = lvLinha + 1
                    If lvLinha > lvGridSessao.Rows - 1 Then
                        lvGridSessao.Rows = lvLinha + 1
                    End If
                    lvGridSessao.Row = lvGridSessao.Row + 1
                Next
            End If

        End With
        lvGridSessao = Nothing

        ' Day and year are formatted with leading zeros and then stored in Short variables before
        ' being joined into the date caption.
        lvDia = VB6Methods.Format6(Day(Now), "0#", 0, 0)
        lvMes = Month(Now)
        lvAno = VB6Methods.Format6(Year(Now), "0000", 0, 0)
        lblData.Caption = lvDia & " de " & oLib.CR_fNomeDoMes(lvMes, False) & "  de " & lvAno

        Call sCarregaTexto()

        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub
    ''' <summary>
    ''' Autosizing is switched on only after the form is first shown, so that it fits the already
    ''' populated controls.
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
    End Sub
    Private Sub SSTab1_Click(ByRef PreviousTab As Short) Handles SSTab1.Click
        ' The bar setting chosen depends on which tab was active before the click.
        If PreviousTab = 0 Then
            'Reinicia a Barra zerando todas as ações possíveis
            CRTBAR1.CR_SetBarra("0002")
        Else
            'Reinicia a Barra zerando todas as ações possíveis
            CRTBAR1.CR_SetBarra("0000")
        End If
    End Sub
    ''' <summary>
    ''' Writes the text box to Suporte.txt in the temp directory, replacing its contents. Nothing is
    ''' written when the text is blank or starts with a carriage return.
    ''' </summary>
    Private Sub sSalvaArquivo()
        Dim lvArq As Short
        On Error GoTo Erro

        If Trim(txDados.Text) <> "" Then
            If Asc(Strings.Left(txDados.Text, 1)) <> 13 Then
                Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
                lvArq = VB6FileMethods.FreeFile6(0)
                VB6FileMethods.FileOpen6(lvArq, (HSIS.DiretorioTemp & "Suporte.txt"),
                OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)
                ' One trailing CRLF is removed because FilePrintLine6 adds its own line end.
                ' sCarregaTexto appends CRLF to each line it reads, so text ending in CRLF is
                ' unchanged after a save and reload.
                VB6FileMethods.FilePrintLine6(lvArq, If(txDados.Text.EndsWith(vbCrLf), Strings.Left(txDados.Text, Len(txDados.Text) - 2), txDados.Text))
            End If
        End If
' Fim runs on both the normal and the error path, so the file number is closed and the cursor
' reset either way.
Fim:
        VB6FileMethods.FileClose6(lvArq)
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

Erro:
        Call oErr.CR_ExibeErros(Err.Number, Err.Description,
                               16, "Salva", 0)
        Resume Fim
    End Sub
    ''' <summary>
    ''' Any edit by the user switches the toolbar to its edited state, while loads done by code are
    ''' ignored through lfLoading.
    ''' </summary>
    Private Sub txDados_Change() Handles txDados.Change
        'Ao modificar o texto, ativa o botão de Salva
        If Not lfLoading Then
            'Reinicia a Barra zerando todas as ações possíveis
            CRTBAR1.CR_SetBarra("0001")
        End If
    End Sub
    ''' <summary>
    ''' Loads Suporte.txt into the text box, adding CRLF after each line. The temp directory is
    ''' tried first and the root directory second. lvPath records which attempt is running, so the
    ''' error handler knows whether a fallback remains.
    ''' </summary>
    Private Sub sCarregaTexto()
        On Error GoTo Erro

        Dim lvDados As String = ""
        Dim lvArq As Short
        Dim lvPath As Short = 0

        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        lfLoading = True

        '*****************************************
        'Primeiro Passo:  Instrução do usuário
        '*****************************************
        txDados.Text = ""

        'Abre o Arquivo que contem as informações para suporte
        lvArq = VB6FileMethods.FreeFile6(0)
        ' lvPath 1 marks the temp-directory attempt. An error 52 or 53 here resumes at TentaRaiz.
        lvPath = 1
        VB6FileMethods.FileOpen6(lvArq, (HSIS.DiretorioTemp & "Suporte.txt"),
                 OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)

        'Carrega o arquivo de Texto
        Do While Not VB6FileMethods.EOF6(lvArq)
            lvDados = VB6FileMethods.FileLineInput6(lvArq)
            Me.txDados.AppendText(lvDados & vbCrLf)
        Loop
        GoTo Continua

' Reached only from the handler after the temp file failed. The same file number is reused for the
' root-directory file.
TentaRaiz:
        lvPath = 2
        VB6FileMethods.FileOpen6(lvArq, (HSIS.DiretorioRoot & "Suporte.txt"),
                 OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)

        'Carrega o arquivo de Texto
        Do While Not VB6FileMethods.EOF6(lvArq)
            lvDados = VB6FileMethods.FileLineInput6(lvArq)
            Me.txDados.AppendText(lvDados & vbCrLf)
        Loop

' Every path, including both error cases, ends here, which closes the file and clears lfLoading.
Continua:
        'Fecha o arquivo aberto
        VB6FileMethods.FileClose6(lvArq)

        lfLoading = False
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault

        Exit Sub

Erro:

        ' Errors 52 and 53 (bad file name or number, file not found) move to the root directory on
        ' the first attempt and show a contact note on the second. Error 76 (path not found) goes
        ' to the error display without trying the root. Any other error just continues.
        If Err.Number = 52 Or Err.Number = 53 Then

            If lvPath = 1 Then
                Resume TentaRaiz
            End If

            txDados.Text = vbCrLf & "Contate o serviço de atendimento através do www.suporte.example"

        ElseIf Err.Number = 76 Then
            Call oErr.CR_ExibeErros(11, "",
                               16, "Suporte", 0)
        End If
        Resume Continua

    End Sub

End Class
