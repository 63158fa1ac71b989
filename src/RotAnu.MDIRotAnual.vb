' Runs the main MDI window of a module. It keeps menus and toolbar disabled until the load
' sequence succeeds and a company is chosen, then opens child forms from indexed menu arrays and
' toolbar keys. Choosing a company in the combo box fills the shared HSIS object, starts that
' company and turns commands back on, subject to an access check. A manual lock (menu item 3,
' driven by its Tag and fModuloBloqueado) and a timer lock for inactivity or restricted hours both
' disable commands, and only an internal login restores them. Closing is refused while manually
' locked, and a failed load skips the closing confirmation.
Option Strict Off
Option Explicit On

#Region "Imports"

Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VBRUN

#End Region

Partial Friend Class MDIRotAnual
    Inherits VBLibrary.VB6MdiForm

    '=========================================================================
    ' /// <sumary>
    ' /// Definição de Objetos
    ' /// </sumary>
    '=========================================================================
    Private oSelFol As New oSelecFolhas

    '=========================================================================
    ' /// <sumary>
    ' /// Definição de Variáveis Gerais
    ' /// </sumary>
    '=========================================================================
    Private fModuloBloqueado As Boolean
    ''' <summary>
    ''' Set to True only on the failed-load path of MDIForm_Load, so that MDIForm_QueryUnload does
    ''' not ask for closing confirmation when the form is discarded during loading.
    ''' </summary>
    Private fErroCargaMDI As Boolean
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Seta status entre Residente e Ativo
    ' /// </sumary>
    ' /// <param name="pModo"></param>
    '=========================================================================
    Private Sub sSetStatus(ByVal pModo As Boolean)

        ' Any missing menu index or toolbar button raises an error here, and the error is skipped
        ' so that the remaining items are still switched.
        On Error Resume Next

        ' Items 0, 4 and 6 of the file menu are left alone, so company selection, toolbar titles
        ' and exit keep their own state; callers that lock the module switch them separately.
        Me.mnuArqOpc(2).Enabled = pModo
        Me.mnuArqOpc(3).Enabled = pModo
        Me.mnuArqOpc(5).Enabled = pModo

        Me.mnuRotAnuais.Enabled = pModo
        Me.mnuINSRF.Enabled = pModo
        Me.mnuManad.Enabled = pModo
        Me.mnuPRINSS.Enabled = pModo
        Me.mnuCustom.Enabled = pModo

        ' Toolbar buttons are 1-based. Every button is switched, including EMPRESA, which
        ' cmdFecha_Click and the unlock paths enable again on their own.
        For i As Short = 1 To Me.Toolbar.Buttons.Count
            Me.Toolbar.Buttons(i).Enabled = pModo
        Next

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Seleção de Empresa - Ok
    ' /// </sumary>
    '=========================================================================
    Private Sub cbEmpresa_Click() Handles cbEmpresa.Click

        On Error GoTo Trata_Erro
        ' Keeps the compatibility ListIndex in step with the .NET SelectedIndex before Text is
        ' read below.
        Me.cbEmpresa.ListIndex = Me.cbEmpresa.SelectedIndex

        ' Limpa a empresa exibida na barra de status
        Me.stBar.Panels(2).Text = ""

        ' Seta o codigo e nome da empresa na conexao
        HSIS.CodEmpresa = Trim(Microsoft.VisualBasic.Left(Me.cbEmpresa.Text, InStr(Me.cbEmpresa.Text, "-") - 1))
        ' Code and name are split at the first "-" and trimmed, so "0012 - Matriz" gives code
        ' "0012" and name "Matriz". Text with no dash gives Left a length of -1, which raises an
        ' error and jumps to Trata_Erro; panel 2 has already been cleared by then.
        HSIS.NomeEmpresa = Trim(Mid(Me.cbEmpresa.Text, InStr(Me.cbEmpresa.Text, "-") + 1))

        ' Se a empresa estiver e foi iniciada
        If CR_f77IniciaEmpresa() Then
            ' The status bar shows the company only after CR_f77IniciaEmpresa succeeds. On failure
            ' the panel stays blank and the selection box stays open for another choice.
            Me.stBar.Panels(2).Text = HSIS.CodEmpresa & "-" & HSIS.NomeEmpresa
            ' Grava a ultima empresa selecionada chaveada pelo usuário
            With oRegistry
                ' Stores the chosen company code as the last selection under
                ' HKEY_LOCAL_MACHINE\SOFTWARE, in a subkey per HSIS.VERSAO. The write's result
                ' does not change the flow.
                .CR_HKEY = CRRegMgr80.crEnumTipoHKEY.crHKEY_LOCAL_MACHINE
                .CR_PermanentKey = "SOFTWARE"
                .CR_SubKey = "Mitadex\" & HSIS.VERSAO
                If .CR_GravaValor("UltimaSelecao", "Empresa", HSIS.CodEmpresa) Then
                End If
            End With

            ' Seta as informacoes do Objeto (CR_MODOBJ)
            With oModObj
                ' The module object gets the workstation, the company and that company's
                ' restriction type from oSegMgr, so later checks act on the newly chosen company.
                .CR_NroWSAtual = HSIS.NroEstacao
                .CR_CodEmpresa = HSIS.CodEmpresa
                .CR_TipoRestricao = oSegMgr.CR_TipoRestricao(HSIS.CodEmpresa)
            End With

            ' Seta o status dos menus
            sSetStatus(True)

            ' Verifica acesso ao modulo
            If Not RA_fVerificaAcesso() Then sSetStatus(False)

            ' Runs after the menus have been set from the access check. Its return value is not
            ' used here.
            fVerificaChaveCripto()

            ' Esconde o picbox de selecao
            Me.picSelEmp.Visible = False
        End If

        ' The Trata_Erro label is empty, so any error in this handler ends it quietly and leaves
        ' the selection box visible.
        Exit Sub

Trata_Erro:

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Fechar 'Selecionar Empresa'
    ' /// </sumary>
    '=========================================================================
    Private Sub cmdFecha_Click() Handles cmdFecha.Click
        ' Hiding the box does not undo the sSetStatus(False) done when it was opened. Only the
        ' EMPRESA button comes back, so the user can reopen the selection.
        Me.picSelEmp.Visible = False
        Me.Toolbar.Buttons("EMPRESA").Enabled = True
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Inicialização do Módulo
    ' /// </sumary>
    '=========================================================================
    Private Sub MDIForm_Load() Handles MyBase.Load

        ' Every failure below, whether a raised error or a failed check, ends at NaoCarregado,
        ' which unloads the form.
        On Error GoTo hErro

        Dim iRetorno As Short, sChave As String

        ' Hands this form to the shared CR_ routines before anything else uses it.
        CR_s76SetMDI(Me)

        MyBase.WindowState = Windows.Forms.FormWindowState.Maximized

        ' Cleared first so that a successful load leaves the closing confirmation active.
        fErroCargaMDI = False

        ' Guarda o estado da opcao Mostras Titulos Toolbar
        Me.mnuArqOpc(4).Checked = HSIS.MostraTituloTBar

        'Status - desabilita opções iniciais
        sSetStatus(False)

        'Verifica se o sistema foi inicializado 
        If (Not oModObj.CR_fSistemaInicializado) Then
            ' Shows message 23 as critical under the title "Inicialização". The returned value is
            ' not checked.
            iRetorno = oErr.CR_Msg(23, vbCritical, "Inicialização")
            GoTo NaoCarregado
        End If

        iRetorno = CR_f77VerificaAtualizacao()
        ' Only a return of 0 or 1 lets loading continue. A negative value or one of 2 or more
        ' aborts.
        If iRetorno < 0 Or iRetorno > 1 Then GoTo NaoCarregado

        'Só continua se todos estiverem ok
        If CR_f76CarregaEmpresasUsuario Then
            ' Carrega a versão da licença
            fBuscaChaveClienteNaMitadex()

            ' The license version is shown with any "777" in its text replaced by "800".
            Me.stBar.Panels(4).Text = "Versão: " & gVersaoLicenca.Replace("777", "800")

            'Inicializa geral do sistema
            iRetorno = CShort(App6.PrevInstance)
            ' The previous-instance flag is passed as a Short, together with the raw command line
            ' and the module number.
            If CR_f77Inicializa(iRetorno, Command(), HSIS.NroModulo) Then

                'Carrega as customizações
                iRetorno = CShort(CR_f77CarregaCustomizacoes())

                'help
                App6.HelpFile = CR_f76SetCaminhoAjuda("CRRot77.chm")
                ' Help is wired only after the help file path is set on the line above.
                setaHelpContextID(Me)


                'Inicializa o módulo
                fModuloBloqueado = False
                Me.stBar.Panels(3).Text = "ATIVO"
                ' Tag "D" puts menu item 3 in lock mode. mnuArqOpc_click case 3 reads this tag to
                ' choose between locking and unlocking.
                Me.mnuArqOpc(3).Tag = "D"

                ' Verifica se deve ocultar a geração de gravação do leiaute das telas
                sChave = ""
                ' Module option 9/26 is read into sChave. A value of "1" hides toolbar button 99;
                ' any other value keeps it visible.
                oFAD.CR_fGetOpcaoModulo(9, 26, sChave)
                If sChave.Trim = "1" Then Me.Toolbar_Button99.Visible = False

                ' Shown modeless, and commands stay disabled until a company is chosen in
                ' cbEmpresa_Click.
                Me.Show(0)

                Me.MousePointer = MousePointerConstants.vbDefault
                Exit Sub
            End If
        End If
        ' Reached when the company list or the general initialisation fails.
        GoTo NaoCarregado

hErro:
        ' After showing the error, control falls straight through into NaoCarregado, so a raised
        ' error also discards the form.
        iRetorno = CInt(oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga da MDI", 0))

NaoCarregado:
        'Descarta o formulário
        fErroCargaMDI = True
        Screen6.MousePointer = MousePointerConstants.vbDefault
        ' Unloading raises QueryUnload. Because fErroCargaMDI is now True, no closing confirmation
        ' is asked.
        Unload6(Me)

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// MDIRotAnu_QueryUnload
    ' /// </sumary>
    ' /// <param name="Cancel"></param>
    ' /// <param name="UnloadMode"></param>
    '=========================================================================
    Private Sub MDIForm_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload

        'Caso módulo bloqueado, esta será a primeira mensagem de alerta
        If fModuloBloqueado Then
            ' A manual lock blocks closing by any route, even if a load error was also recorded.
            MsgBox6("Desbloqueie o Módulo para encerrar!", MsgBoxStyle.Critical, "Aviso")
            ' Cancel is a Short, so True is stored as -1. Any nonzero value cancels the unload.
            Cancel = True : Exit Sub
        End If

        'Pergunta sobre encerramento de trabalho
        If Not fErroCargaMDI Then
            ' The confirmation result decides the unload. When loading failed, Cancel keeps the
            ' value it came in with.
            Cancel = CShort(CR_f76ConfirmaEncerramento())
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Função: O seguinte procedimento fecha o mdi, devido ao 
    ' //          encerramento da aplicação
    ' /// </sumary>
    ' /// <param name="Cancel"></param>
    '=========================================================================
    Private Sub MDIForm_Unload(ByRef Cancel As Short) Handles MyBase.Unload

        ' Errors while closing customizations or the database connection are skipped so that
        ' unloading finishes.
        On Error Resume Next
        Me.MousePointer = MousePointerConstants.vbHourglass

        'Encerra módulo em geral
        CR_s77FechaCustomizacoes()

        'Encerra base
        HSIS.BDConexao.Close()

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu - Ajuda
    ' /// </sumary>
    ' /// <param name="Index"></param>
    '=========================================================================
    Private Sub mnuAjuOpc_click(ByRef Index As Short)

        ' Errors from the help or session routines are skipped.
        On Error Resume Next

        ' Any menu action closes the company selection box.
        Me.picSelEmp.Visible = False

        ' Index 0 opens help from the file set in MDIForm_Load, and index 2 shows session info
        ' modally with Show(1). Other indices do nothing.
        Select Case Index
            Case 0
                CR_s77ObtemAjuda(App6.HelpFile)

            Case 2
                f77InfoSessao.Show(1)
        End Select

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu - Arquivo
    ' /// </sumary>
    '=========================================================================
    Private Sub mnuArqOpc_click(ByRef Index As Short)

        ' All errors in these menu actions are skipped, so a failing step leaves the rest of the
        ' case unfinished without any message.
        On Error Resume Next

        Select Case Index

            Case 0
                ' A company can be changed only when no child form is open. Otherwise the user
                ' gets a message and nothing else changes.
                If Not FMDI.ActiveForm Is Nothing Then
                    MsgBox6("Feche todas as telas para selecionar Empresa!", MsgBoxStyle.Critical, "Seleção")
                Else
                    Me.picSelEmp.Visible = True
                    ' Commands stay disabled until cbEmpresa_Click succeeds or cmdFecha_Click
                    ' closes the box.
                    sSetStatus(False)
                End If

                ' Troca de senha
            Case 2
                Dim bTrocou As Boolean
                bTrocou = oLogin.CR_TrocaSenha(HSIS.UsrNome)
                If bTrocou Then
                    ' An audit entry is written only when the password was actually changed.
                    oAudit.CR_Registra("Troca de Senha")
                End If

                ' Bloqueia versão Desktop
            Case 3
                ' The tag holds the mode. "D" locks the module, and any other value (set to "B"
                ' when locking) runs the unlock branch.
                If (FMDI.mnuArqOpc(3).Tag = "D") Then

                    If Not FMDI.ActiveForm Is Nothing Then
                        MsgBox6("Feche todas as telas para bloquear o Módulo!", MsgBoxStyle.Critical, "Seleção")
                    Else
                        sSetStatus(False)

                        FMDI.mnuArqOpc(0).Enabled = False
                        FMDI.mnuArqOpc(2).Enabled = False
                        FMDI.mnuArqOpc(4).Enabled = False
                        ' sSetStatus(False) just disabled item 3, so it is enabled again here.
                        ' Otherwise the unlock item could not be reached.
                        FMDI.mnuArqOpc(3).Enabled = True

                        FMDI.mnuArqOpc(3).Caption = "&Desbloqueia Módulo..."
                        ' Switches item 3 to unlock mode for the next click.
                        FMDI.mnuArqOpc(3).Tag = "B"

                        Me.picSelEmp.Visible = False
                        Me.Toolbar.Buttons("EMPRESA").Enabled = False

                        stBar.Panels(3).Text = "BLOQUEADO"

                        ' While this flag is set, QueryUnload refuses to close, and a re-login
                        ' after a timer lock restores only items 3 and 6.
                        fModuloBloqueado = True
                    End If

                Else
                    Dim oLoginUsr As CRLgnMgr80.CRPerfil
                    ' Unlocking needs an internal login for the current user. A Nothing result or
                    ' an empty user ID leaves the module locked.
                    oLoginUsr = oLogin.CR_LoginInterno(HSIS.UsrNome)

                    If Not oLoginUsr Is Nothing Then

                        If Not oLoginUsr.CR_UserID = "" Then
                            ' Commands are first enabled in full and then disabled again if the
                            ' access check fails, the same order used in cbEmpresa_Click.
                            sSetStatus(True)

                            ' Verifica acesso ao modulo
                            If Not RA_fVerificaAcesso() Then sSetStatus(False)

                            FMDI.mnuArqOpc(3).Caption = "&Bloqueia Módulo..."
                            FMDI.mnuArqOpc(3).Tag = "D"

                            FMDI.mnuArqOpc(0).Enabled = True
                            FMDI.mnuArqOpc(3).Enabled = True
                            FMDI.mnuArqOpc(2).Enabled = True
                            FMDI.mnuArqOpc(4).Enabled = True

                            fModuloBloqueado = False

                            stBar.Panels(3).Text = "ATIVO"
                        End If
                    End If
                End If

                ' Mostra opção titulos do Toolbar
            Case 4
                ' Toggles the check mark and stores the new state in HSIS, where MDIForm_Load
                ' reads it on the next start.
                Me.mnuArqOpc(4).Checked = Not Me.mnuArqOpc(4).Checked
                HSIS.MostraTituloTBar = Me.mnuArqOpc(4).Checked

            Case 6
                ' Goes through QueryUnload, so the lock and confirmation rules still apply.
                Unload6(Me)

        End Select

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu - Customização
    ' /// </sumary>
    ' /// <param name="Index"></param>
    '=========================================================================
    Private Sub mnuCustomOpc_Click(ByRef Index As Short)
        ' The Tag of the clicked item names the customization to run. The parentheses around
        ' NroModulo pass a copy of the module number.
        Me.picSelEmp.Visible = False
        CR_s77ExecutaCustomizacao((HSIS.NroModulo), CStr(Me.mnuCustomOpc(Index).Tag))
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu - Documentação de Acompanhamento
    ' /// </sumary>
    ' /// <param name="Index"></param>
    '=========================================================================
    Private Sub mnuINDcAOpc_Click(ByRef Index As Short)

        ' Each child form is opened modeless with Show(0). The hourglass is reset on success and
        ' on error alike.
        On Error GoTo hErro

        Screen6.MousePointer = MousePointerConstants.vbHourglass

        ' Index 1 opens fInNrRegImp, which mnuPrDcAOpc_Click does not offer. The other three forms
        ' are shared with that menu under shifted indices.
        Select Case Index
            Case 0
                fInNrRlAcomp.Show(0)
            Case 1
                fInNrRegImp.Show(0)
            Case 2
                fInNrLayImp.Show(0)
            Case 3
                fInNrEtq.Show(0)
        End Select

        Screen6.MousePointer = MousePointerConstants.vbDefault
        Exit Sub

hErro:
        ' The error is reported with the menu's title as context, and then the cursor is restored.
        oErr.CR_TrataErros(Err.Number, ErrorToString, False, "Doc. de Acompanhamento")
        Screen6.MousePointer = MousePointerConstants.vbDefault
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu IN SRF 086 - Geração de Arquivos Magnéticos
    ' /// </sumary>
    ' /// <param name="Index"></param>
    '=========================================================================
    Private Sub mnuINGAMOpc_Click(ByRef Index As Short)

        On Error GoTo hErro

        Screen6.MousePointer = MousePointerConstants.vbHourglass

        ' Indices 0 to 2 open the three generation forms. Any other index only flashes the
        ' hourglass.
        Select Case Index
            Case 0
                fInNrArqMgFol.Show(0)
            Case 1
                f76IN086Cad.Show(0)
            Case 2
                fInNrArqMgTab.Show(0)
        End Select

        Screen6.MousePointer = MousePointerConstants.vbDefault

        Exit Sub

hErro:
        ' Same error path as the other menus, reported under the title "Meios Magnéticos".
        oErr.CR_TrataErros(Err.Number, ErrorToString, False, "Meios Magnéticos")
        Screen6.MousePointer = MousePointerConstants.vbDefault
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu IN SRF 086
    ' /// </sumary>
    '=========================================================================
    Private Sub mnuINSRF_Click() Handles mnuINSRF.Click
        ' Opening this menu only hides the company selection box. Its sub-items are handled by
        ' mnuINGAMOpc_Click.
        Me.picSelEmp.Visible = False
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu Geração MANAD
    ' /// </sumary>
    ' /// <param name="Index"></param>
    '=========================================================================
    Private Sub mnuOpcManad_Click(ByRef Index As Short)

        On Error GoTo hErro

        Screen6.MousePointer = MousePointerConstants.vbHourglass

        ' Only indices 0 and 1 open a form.
        Select Case Index
            Case 0
                fManadArqMg.Show(0)

            Case 1
                fManadArqMg1002.Show(0)
        End Select

        Screen6.MousePointer = MousePointerConstants.vbDefault
        Exit Sub

hErro:
        ' Errors are reported under the title "MANAD".
        oErr.CR_TrataErros(Err.Number, ErrorToString, False, "MANAD")
        Screen6.MousePointer = MousePointerConstants.vbDefault
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu Portaria INSS 42 - Documentação de Acompanhamento
    ' /// </sumary>
    ' /// <param name="Index"></param>
    '=========================================================================
    Private Sub mnuPrDcAOpc_Click(ByRef Index As Short)

        On Error GoTo hErro

        Screen6.MousePointer = MousePointerConstants.vbHourglass

        ' Same forms as mnuINDcAOpc_Click indices 0, 2 and 3, here mapped to 0, 1 and 2.
        Select Case Index
            Case 0
                fInNrRlAcomp.Show(0)
            Case 1
                fInNrLayImp.Show(0)
            Case 2
                fInNrEtq.Show(0)
        End Select

        Screen6.MousePointer = MousePointerConstants.vbDefault
        Exit Sub

hErro:
        oErr.CR_TrataErros(Err.Number, ErrorToString, False, "Doc. de Acompanhamento")
        Screen6.MousePointer = MousePointerConstants.vbDefault
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu Portaria INSS 42 - Geração de Arquivos Magnéticos
    ' /// </sumary>
    ' /// <param name="Index"></param>
    '=========================================================================
    Private Sub mnuPrGAMOpc_Click(ByRef Index As Short)

        On Error GoTo hErro

        Screen6.MousePointer = MousePointerConstants.vbHourglass

        ' Indices 0 to 2 open the three forms of this menu.
        Select Case Index
            Case 0
                fPrNrArqMgFol.Show(0)
            Case 1
                fPrNrArqMgCad.Show(0)
            Case 2
                fPrNrArqMgTab.Show(0)
        End Select

        Screen6.MousePointer = MousePointerConstants.vbDefault

        Exit Sub

hErro:
        oErr.CR_TrataErros(Err.Number, ErrorToString, False, "Meios Magnéticos")
        Screen6.MousePointer = MousePointerConstants.vbDefault
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu - Rotinas Anuais
    ' /// </sumary>
    ' /// <param name="Index"></param>
    '=========================================================================
    Private Sub mnuRAOpc_Click(ByRef Index As Short)

        On Error GoTo hErro
        Screen6.MousePointer = MousePointerConstants.vbHourglass
        ' Any menu action closes the company selection box.
        Me.picSelEmp.Visible = False

        Select Case Index
            Case 0
                fBenefExt.Show(0)

            Case 1
                ' Customization ID "CST0024" gets a different form for index 1. Every other ID
                ' gets f76Dirf2007ES.
                If HSIS.CustomID = "CST0024" Then
                    f76Dirf2007Retr.Show(0)
                Else
                    f76Dirf2007ES.Show(0)
                End If

            Case 2
                f76Dirf2018ES.Show(0)

            Case 3
                f76Dirf2018RRA.Show(0)

            Case 5
                f77ComprovRendimentos2013.Show(0)

            Case 6
                f77ComprovRendimentosRRA2013.Show(0)

            Case 8
                f77Rais2015.Show(0)

            Case 9
                f77Rais2018AvPrj.Show(0)

        End Select

        Screen6.MousePointer = MousePointerConstants.vbDefault

        Exit Sub

hErro:
        ' Every error from this menu is reported under the same title, whichever form failed.
        oErr.CR_TrataErros(Err.Number, ErrorToString, False, "Comprovante de Rend. Pagos")
        Screen6.MousePointer = MousePointerConstants.vbDefault

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Timer de inatividade e restrição de horário
    ' /// </sumary>
    '=========================================================================
    Private Sub Timer1_Timer() Handles Timer1.Timer

        ' This handler runs on each timer tick. While the module is unlocked it checks whether to
        ' lock, and while it is locked it asks for a login.
        Dim UserIdleTime As Short

        Dim liinfo As LASTINPUTINFO

        'Pegando o Tempo de inatividade
        liinfo.cbSize = Len6(liinfo)
        ' The structure size must be set before the call, or GetLastInputInfo does not fill in
        ' dwTime.
        Call GetLastInputInfo(liinfo)
        ' Idle time is in whole seconds: GetTickCount minus the tick of the last input, in
        ' milliseconds, divided by 1000 and rounded, capped at Short.MaxValue. For example,
        ' 125300 ms gives 125.
        UserIdleTime = CShort(FormatNumber(Math.Min((GetTickCount - liinfo.dwTime) / 1000, Short.MaxValue), 0))

        ' The lock tests run only while the module is not already timer-locked. I_TempoAnterior
        ' records the idle time seen on the last unlocked tick.
        If Not I_ModBloqInatRestAcesso Then
            I_TempoAnterior = UserIdleTime

            ' A restricted-hours check applies only when I_RestricaoHorario is 1 and the user
            ' level is not 0. A True result from CR_f77VerificaRestrHorario locks at once, and a
            ' False result falls back to the inactivity test.
            If (I_RestricaoHorario = 1) And (HSIS.UsrNivel <> 0) Then
                If Not (oModObj.CR_f77VerificaRestrHorario(HSIS.UsrNome, I_ProcGeracaoAtivo)) Then
                    If I_TempoMaxInatividade > 0 Then
                        ' The limit is in minutes and the idle time in seconds. With a limit of 5,
                        ' an idle time of 299 returns and 300 locks. A limit of 0 or less turns
                        ' the inactivity lock off.
                        If UserIdleTime < I_TempoMaxInatividade * 60 Then Exit Sub
                        oAudit.CR_Registra("Módulo bloqueado por limite do tempo de inatividade")
                    Else
                        Exit Sub
                    End If
                Else
                    oAudit.CR_Registra("Módulo bloqueado por entrada em horário restrito")
                End If
            Else
                If I_TempoMaxInatividade > 0 Then
                    If UserIdleTime < I_TempoMaxInatividade * 60 Then Exit Sub
                    oAudit.CR_Registra("Módulo bloqueado por limite do tempo de inatividade")
                Else
                    Exit Sub
                End If
            End If

            ' Once locked, the timer ticks every second, so the login prompt below reappears each
            ' second until it succeeds.
            FMDI.Timer1.Interval = 1000
            I_ModBloqInatRestAcesso = True
            sSetStatus(False)
            FMDI.mnuArqOpc(0).Enabled = False
            FMDI.mnuArqOpc(2).Enabled = False
            FMDI.mnuArqOpc(3).Enabled = False
            FMDI.mnuArqOpc(4).Enabled = False
            ' Exit is disabled too, so a locked module can only be released through the login
            ' below.
            FMDI.mnuArqOpc(6).Enabled = False

            Me.picSelEmp.Visible = False
            Me.Toolbar.Buttons("EMPRESA").Enabled = False

            stBar.Panels(3).Text = "BLOQUEADO"

            ' Bug(DSC_BUG-POP002803): Problema ao re-login após restrição de horário. 
            ' Obtem usuário ativo no momento e desabilita os forms antes do relogin.
            Dim mForm As VBLibrary.VB6Form
            ' Every other visible form is disabled, so nothing can be used behind the login
            ' prompt.
            For Each mForm In Forms6
                If (mForm.Visible And mForm.Name <> Me.Name) Then
                    mForm.Enabled = False
                End If
            Next

        End If

        ' Simula a tela que quando está em processo não pede login
        If (I_ProcGeracaoAtivo > 0) And (UserIdleTime >= I_TempoAnterior) Then
            ' While a generation process is running and no input has arrived, the idle time keeps
            ' rising past I_TempoAnterior, so no prompt is shown. Input drops the idle time below
            ' it and lets the login appear. With no process running, the prompt follows in the
            ' same tick as the lock.
            Exit Sub
        Else

            Dim oLoginUsr As CRLgnMgr80.CRPerfil

            ' A Nothing result or an empty user ID leaves the module locked. The next tick asks
            ' again.
            oLoginUsr = oLogin.CR_LoginInternoFlexivel(HSIS.UsrNome)

            If Not oLoginUsr Is Nothing Then
                If Not oLoginUsr.CR_UserID = "" Then

                    ' The login may belong to a different user, so the session identity and the
                    ' audit user are replaced with that user's.
                    HSIS.UsrNivel = oLoginUsr.CR_UserNivel
                    HSIS.UsrNome = oLoginUsr.CR_UserID
                    HSIS.UsrNomeNivel = oLoginUsr.CR_UserNomeNivel
                    HSIS.UsrPrivilegioNivel = oLoginUsr.CR_UserPrivilegioNivel
                    oAudit.CR_aUserID = UCase(HSIS.UsrNome)


                    If fModuloBloqueado Then
                        ' The manual lock stays: only its unlock and exit items come back.
                        FMDI.mnuArqOpc(3).Enabled = True
                        FMDI.mnuArqOpc(6).Enabled = True
                    Else
                        'Retorna o enabled do mdi e dos forms ativos
                        sSetStatus(True)
                        'Verifica acesso ao modulo
                        If Not RA_fVerificaAcesso() Then sSetStatus(False)
                        FMDI.mnuArqOpc(0).Enabled = True
                        FMDI.mnuArqOpc(3).Enabled = True
                        FMDI.mnuArqOpc(2).Enabled = True
                        FMDI.mnuArqOpc(4).Enabled = True
                        FMDI.mnuArqOpc(6).Enabled = True

                        stBar.Panels(3).Text = "ATIVO"
                    End If

                    ' Enables every disabled form, including any that were disabled before the
                    ' lock.
                    For Each mForm As VBLibrary.VB6Form In Forms6
                        If (Not mForm.Enabled) Then
                            mForm.Enabled = True
                        End If
                    Next

                    ' Clearing the flag lets the next tick run the lock tests again.
                    ' I_TempoAnterior starts again from the current idle time.
                    I_ModBloqInatRestAcesso = False
                    FMDI.Timer1.Interval = 1000
                    I_TempoAnterior = UserIdleTime
                    oAudit.CR_Registra("Módulo desbloqueado")
                End If
            End If

        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// Menu - Tool Bar
    ' /// </sumary>
    ' /// <param name="Button"></param>
    '=========================================================================
    Private Sub Toolbar_ButtonClick(ByVal Button As VBLibrary.VB6Button) Handles Toolbar.ButtonClick

        ' Most keys reuse the menu handlers with a fixed index. "SAI" maps to exit (6), "EMPRESA"
        ' to company selection (0), "BENEF_EXT" to index 0 and "RAIS" to index 9 of the routines
        ' menu.
        Select Case Button.Key
            Case "SAI"
                Dim i As Short = 6
                mnuArqOpc_click(i)

            Case "EMPRESA"
                Dim i As Short = 0
                mnuArqOpc_click(i)

            Case "CALENDAR"
                Me.MousePointer = MousePointerConstants.vbHourglass
                ' The date picked in the calendar is stored in the shared I_dArgRet for other code
                ' to read.
                I_dArgRet = oCalend.CR_GetData("")
                Me.MousePointer = MousePointerConstants.vbDefault

            Case "CALC"

                Me.MousePointer = MousePointerConstants.vbHourglass
                ' Calc.exe is started only if CR_f76Executando does not report "Calculadora" as
                ' already running. Shell does not wait for it to exit.
                If Not CR_f76Executando("Calculadora") Then
                    Call Shell("calc.exe", AppWinStyle.NormalFocus, False, -1)
                End If
                Me.MousePointer = MousePointerConstants.vbDefault

            Case "AJUDA"
                Dim i As Short = 0
                mnuAjuOpc_click(i)

            Case "BENEF_EXT"
                Dim i As Short = 0
                mnuRAOpc_Click(i)

            Case "DIRF"
                ' DIRF and the income statement come in several variants, so the toolbar only
                ' points the user to the menu.
                MsgBox6("Selecione a opção de geração da Dirf pelo menu de opções!", MsgBoxStyle.Critical, "Aviso")

            Case "COMPR_IR"
                MsgBox6("Selecione a opção de geração do Comprovante pelo menu de opções!", MsgBoxStyle.Critical, "Aviso")

            Case "RAIS"
                Dim i As Short = 9
                mnuRAOpc_Click(i)

            Case "GRAVATELA"
                'Inicia o aplicativo de gravacao de tela
                Call sAbreGravador()

        End Select

    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// MDIRotAnual_LocationChanged
    ' /// </sumary>
    ' /// <param name="sender"></param>
    ' /// <param name="e"></param>
    '=========================================================================
    Private Sub MDIRotAnual_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' Moving the window may change which monitor FMDINroTela points to.
        GetPosMonitor()
    End Sub

    Private Sub MDIRotAnual_Resize() Handles MyBase.Resize
        ' Resizing updates the monitor index and reapplies the background image for the current
        ' customization ID.
        GetPosMonitor()
        CR_s76SetaImgFundo(HSIS.CustomID)
    End Sub
    '-----------------------------------------------------------------------------------------------------------


    '=========================================================================
    ' /// <sumary>
    ' /// GetPosMonitor
    ' /// </sumary>
    '=========================================================================
    Private Sub GetPosMonitor()
        ' With a single screen the index is always 0.
        If Windows.Forms.Screen.AllScreens.Count >= 2 Then

            ' Uses the window's horizontal center against the width of the first screen. With a
            ' 1920-wide first screen, X = 1500 and width 1000, the center is 1500 + 500 = 2000 >
            ' 1920, so the index becomes 1. The \ operator is integer division.
            If (Me.Location.X + (Me.Size.Width \ 2)) > (Windows.Forms.Screen.AllScreens(0).Bounds.Width) Then
                FMDINroTela = 1
            Else
                FMDINroTela = 0
            End If

        Else
            FMDINroTela = 0
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------------

End Class
