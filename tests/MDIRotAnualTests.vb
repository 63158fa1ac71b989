Imports System.Windows.Forms
Imports RotAnu.CR77Lib
Imports RotAnu.CR77LibLogin
Imports RotAnu.CR77LibView

' The main window behind the licence and key checks, worked through its own menus.
Public Class MDIRotAnualTests
    Implements IDisposable

    Public Sub New()
        Sessao.Inicia()
        Executa("INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '@@.@@@.@@@/@@@@-@@', '##.###.###/####-##'), (6, 'global', '@@@.@@@.@@@-@@', '###.###.###-##'), " &
                "(5, 'global', '@@.@@@.@@@@@/@@', '##.###.#####/##'), (20, 'global', '@@@.@@@.@@@/@@@-@@', '###.###.###/###-##'), (12, 'global', '@@@@@@@', '#######')",
                "INSERT INTO DB_VERSAO VALUES ('7700SP01', CURRENT_DATE)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Executa("DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global'", "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP01'")
    End Sub

    ' Each menu item opens its form inside the main window; the form's toolbar SAI unloads it: Unload runs (the count
    ' of open generations that Load raised comes back down) and the form is disposed.
    <Theory>
    <InlineData("mnuRAOpc", 0, "fBenefExt")>
    <InlineData("mnuRAOpc", 2, "f76Dirf2018ES")>
    <InlineData("mnuRAOpc", 3, "f76Dirf2018RRA")>
    <InlineData("mnuRAOpc", 5, "f77ComprovRendimentos2013")>
    <InlineData("mnuRAOpc", 6, "f77ComprovRendimentosRRA2013")>
    <InlineData("mnuRAOpc", 9, "f77Rais2018AvPrj")>
    <InlineData("mnuINGAMOpc", 0, "fInNrArqMgFol")>
    <InlineData("mnuINGAMOpc", 1, "f76IN086Cad")>
    <InlineData("mnuINGAMOpc", 2, "fInNrArqMgTab")>
    <InlineData("mnuINDcAOpc", 0, "fInNrRlAcomp")>
    <InlineData("mnuINDcAOpc", 1, "fInNrRegImp")>
    <InlineData("mnuINDcAOpc", 2, "fInNrLayImp")>
    <InlineData("mnuINDcAOpc", 3, "fInNrEtq")>
    <InlineData("mnuOpcManad", 0, "fManadArqMg")>
    <InlineData("mnuOpcManad", 1, "fManadArqMg1002")>
    <InlineData("mnuPrGAMOpc", 0, "fPrNrArqMgFol")>
    <InlineData("mnuPrGAMOpc", 1, "fPrNrArqMgCad")>
    <InlineData("mnuPrGAMOpc", 2, "fPrNrArqMgTab")>
    <InlineData("mnuPrDcAOpc", 0, "fInNrRlAcomp")>
    <InlineData("mnuPrDcAOpc", 1, "fInNrLayImp")>
    <InlineData("mnuPrDcAOpc", 2, "fInNrEtq")>
    Public Sub CadaItemDeMenuAbreSuaTela(ByVal menu As String, ByVal indice As Integer, ByVal tela As String)
        Using d As New Dialogos
            Dim abertas = I_ProcGeracaoAtivo
            CallByName(FMDI, menu, CallType.Get)(indice).PerformClick()
            Dim f As Object = Application.OpenForms.Cast(Of Form).Single(Function(x) x.GetType().Name = tela)
            Assert.Same(FMDI, f.MdiParent)
            CType(f.CRTBAR1.Controls(0), ToolStrip).Items("SAI").PerformClick()
            Assert.True(f.IsDisposed)
            Assert.Equal(abertas, I_ProcGeracaoAtivo)
            Assert.Empty(d.Vistas)
        End Using
    End Sub

    ' Seleção de Empresa, then the company list as MDIForm_Load loads it, which picks a company: cbEmpresa_Click
    ' runs CR_f77IniciaEmpresa, whose activation-key check refuses, so the menus stay off.
    <Fact>
    Public Sub EscolhaDaEmpresaRecusaSemChaveDeAtivacao()
        Using d As New Dialogos
            FMDI.mnuArqOpc_000.PerformClick()
            Assert.True(FMDI.picSelEmp.Visible)
            Assert.True(CR_f76CarregaEmpresasUsuario())
            Assert.Contains("Seleção de Empresa (Ln): Chave de ativação da empresa inválida.", d.Vistas)
        End Using
        Assert.False(FMDI.mnuRotAnuais.Enabled)
        Assert.True(FMDI.picSelEmp.Visible)
        Sessao.SelecionaEmpresa()
    End Sub

    <Fact>
    Public Sub UsuarioSemPrivilegioDeDirfEncontraOMenuDesabilitado()
        Executa("INSERT INTO SIS_USUARIO (Codigo, Situacao, usrNvlAcesso) VALUES ('OPER', 0, 1)",
                "INSERT INTO SIS_USUARIO_RECURSO VALUES ('OPER', 13, 'ROTANUAL', '1111'), ('OPER', 13, 'DIRF', '0000')")
        Try
            Entra("OPER")
            Assert.True(FMDI.mnuRotAnuais.Enabled)
            Assert.True(FMDI.mnuRAOpc(0).Enabled)
            Assert.False(FMDI.mnuRAOpc(2).Enabled)
            Assert.False(FMDI.mnuRAOpc(3).Enabled)
            Assert.False(FMDI.Toolbar.Buttons("DIRF").Enabled)
        Finally
            Executa("DELETE FROM SIS_USUARIO WHERE Codigo = 'OPER'", "DELETE FROM SIS_USUARIO_RECURSO WHERE CodUsuario = 'OPER'")
            Entra(Sessao.Usuario)
            ' the items as a new window has them (no handler turns an item back on)
            For Each i In {1, 2, 3}
                FMDI.mnuRAOpc(i).Enabled = True
            Next
            FMDI.Toolbar.Buttons("DIRF").Enabled = True
        End Try
    End Sub

    ' While the module is locked, leaving asks the main window's QueryUnload before the forms inside it, as VB6 does:
    ' it cancels, and both the main window and the job form in it stay open.
    <Fact>
    Public Sub BloqueioManualDesabilitaEORelogin_Restaura()
        Using d As New Dialogos
            FMDI.mnuArqOpc_003.PerformClick()
            Assert.False(FMDI.mnuRotAnuais.Enabled)
            Assert.False(FMDI.mnuArqOpc(0).Enabled)
            Assert.Equal("BLOQUEADO", FMDI.stBar.Panels(3).Text)
            Dim f As New fInNrLayImp
            f.Show(0)
            FMDI.mnuArqOpc_006.PerformClick()
            Assert.Equal({True, False, True}, {FMDI.Visible, f.IsDisposed, HSIS.BDConexao.State = 1})
            f.Close()
            FMDI.mnuArqOpc_003.PerformClick()
            Assert.True(FMDI.mnuRotAnuais.Enabled)
            Assert.True(FMDI.mnuArqOpc(0).Enabled)
            Assert.Equal("ATIVO", FMDI.stBar.Panels(3).Text)
            Assert.Equal({"Aviso: Desbloqueie o Módulo para encerrar!"}, d.Vistas)
        End Using
    End Sub

    ' Timer1 as CR_f77Inicializa starts it for a restricted-hours installation: a user in a restricted hour is
    ' locked out, and the re-login (the stand-in's, at once) lets the user in again; a manual lock outlasts it.
    <Fact>
    Public Sub HorarioRestritoBloqueiaEReloginLibera()
        Executa("INSERT INTO SIS_USUARIO (Codigo, Situacao, usrNvlAcesso) VALUES ('OPER', 0, 1)",
                "INSERT INTO SIS_USUARIO_RECURSO VALUES ('OPER', 13, 'ROTANUAL', '1111')",
                "INSERT INTO SIS_PERFIL VALUES ('NOITE', 1)", "INSERT INTO SIS_USUARIO_PERFIL VALUES ('OPER', 'NOITE')",
                "INSERT INTO SIS_PERFIL_RESTRICAO VALUES ('NOITE', " & Weekday(Today) & ", '0000', '2359')")
        Const Auditoria = "SELECT COUNT(*) FROM SIS_AUDITORIA WHERE CodUsuario = 'OPER' AND Texto = "
        Try
            Entra("OPER")
            I_RestricaoHorario = 1
            FMDI.Timer1.Enabled = True
            Dim limite = Now.AddSeconds(5)
            Do While Valor(Auditoria & "'Módulo desbloqueado'") = 0 AndAlso Now < limite
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            FMDI.Timer1.Enabled = False
            Assert.Equal(1L, Valor(Auditoria & "'Módulo bloqueado por entrada em horário restrito'"))
            Assert.Equal(1L, Valor(Auditoria & "'Módulo desbloqueado'"))
            Assert.True(FMDI.mnuRotAnuais.Enabled)
            Assert.Equal("ATIVO", FMDI.stBar.Panels(3).Text)
            FMDI.mnuArqOpc_003.PerformClick()
            FMDI.Timer1.Enabled = True
            limite = Now.AddSeconds(5)
            Do While Valor(Auditoria & "'Módulo desbloqueado'") = 1 AndAlso Now < limite
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            FMDI.Timer1.Enabled = False
            Assert.Equal({False, True, "BLOQUEADO"}, {FMDI.mnuRotAnuais.Enabled, FMDI.mnuArqOpc(3).Enabled, FMDI.stBar.Panels(3).Text})
        Finally
            FMDI.Timer1.Enabled = False
            If FMDI.mnuArqOpc(3).Tag = "B" Then FMDI.mnuArqOpc_003.PerformClick()
            I_RestricaoHorario = 0
            Executa("DELETE FROM SIS_USUARIO WHERE Codigo = 'OPER'", "DELETE FROM SIS_USUARIO_RECURSO WHERE CodUsuario = 'OPER'",
                    "DELETE FROM SIS_PERFIL WHERE Codigo = 'NOITE'", "DELETE FROM SIS_USUARIO_PERFIL WHERE CodUsuario = 'OPER'",
                    "DELETE FROM SIS_PERFIL_RESTRICAO WHERE CodPerfil = 'NOITE'", "DELETE FROM SIS_AUDITORIA WHERE CodUsuario = 'OPER'")
            Entra(Sessao.Usuario)
        End Try
    End Sub

    ' A restricted hour that begins in a few minutes only warns, once for each of the user's profiles restricted
    ' from then: counting the minutes to the first start does not move the time the second one is checked against.
    <Fact>
    Public Sub HorarioRestritoProximoSoAvisa()
        If Now.AddMinutes(3).Date <> Today Then Threading.Thread.Sleep(Today.AddDays(1).AddSeconds(1) - Now)
        Dim inicio = Now.AddMinutes(3).ToString("HHmm")
        Executa("INSERT INTO SIS_USUARIO (Codigo, Situacao, usrNvlAcesso) VALUES ('OPER', 0, 1)",
                "INSERT INTO SIS_USUARIO_RECURSO VALUES ('OPER', 13, 'ROTANUAL', '1111')",
                "INSERT INTO SIS_PERFIL VALUES ('NOITE', 1), ('PLANTAO', 1)",
                "INSERT INTO SIS_USUARIO_PERFIL VALUES ('OPER', 'NOITE'), ('OPER', 'PLANTAO')",
                "INSERT INTO SIS_PERFIL_RESTRICAO VALUES ('NOITE', " & Weekday(Today) & ", '" & inicio & "', '2359'), ('PLANTAO', " & Weekday(Today) & ", '" & inicio & "', '2359')")
        Try
            Entra("OPER")
            I_RestricaoHorario = 1
            Using d As New Dialogos
                FMDI.Timer1.Enabled = True
                Dim limite = Now.AddSeconds(5)
                Do While d.Vistas.Count < 2 AndAlso Now < limite
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Loop
                FMDI.Timer1.Enabled = False
                Assert.Equal(0L, Valor("SELECT COUNT(*) FROM SIS_AUDITORIA WHERE CodUsuario = 'OPER' AND Texto = 'Módulo bloqueado por entrada em horário restrito'"))
                Assert.Equal({True, "ATIVO"}, {FMDI.mnuRotAnuais.Enabled, FMDI.stBar.Panels(3).Text})
                Assert.Equal(2, d.Vistas.Count)
                Assert.All(d.Vistas, Sub(v) Assert.StartsWith("Aviso  (", v))
            End Using
        Finally
            FMDI.Timer1.Enabled = False
            I_RestricaoHorario = 0
            Executa("DELETE FROM SIS_USUARIO WHERE Codigo = 'OPER'", "DELETE FROM SIS_USUARIO_RECURSO WHERE CodUsuario = 'OPER'",
                    "DELETE FROM SIS_PERFIL WHERE Codigo IN ('NOITE', 'PLANTAO')", "DELETE FROM SIS_USUARIO_PERFIL WHERE CodUsuario = 'OPER'",
                    "DELETE FROM SIS_PERFIL_RESTRICAO WHERE CodPerfil IN ('NOITE', 'PLANTAO')", "DELETE FROM SIS_AUDITORIA WHERE CodUsuario = 'OPER'")
            Entra(Sessao.Usuario)
        End Try
    End Sub

    ' CALC starts the calculator: calc.exe, the stand-in next to the program (the working directory). Mono gives no
    ' process a main window title, so its window is found by the process it keeps running.
    <Fact>
    Public Sub CalculadoraAbreSuaJanela()
        Dim antes = Process.GetProcesses().Select(Function(p) p.Id).ToList()
        FMDI.Toolbar_Button5.PerformClick()
        Threading.Thread.Sleep(1000)
        Dim calc = Process.GetProcesses().Where(Function(p) Not antes.Contains(p.Id) AndAlso File.Exists("/proc/" & p.Id & "/cmdline")) _
                   .Single(Function(p) File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("calc.exe"))
        calc.Kill()
    End Sub

    ' Signs in as the user of the command line and chooses the session's company.
    Private Shared Sub Entra(ByVal usuario As String)
        HConexLoginAtivo.UserID = usuario
        Assert.True(CR_f77Login(False, False, ""))
        Sessao.SelecionaEmpresa()
    End Sub

    <Fact>
    Public Sub SairPerguntaENaoMantemAJanela()
        ' the installation's setting, under the key as the program spells it (Mono keeps each spelling apart)
        Dim k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\\Mitadex\\8.0\\Aplicativo")
        k.SetValue("ConfirmaFechamModulo", "1")
        Using d As New Dialogos With {.Resposta = DialogResult.No}
            FMDI.Toolbar_Button1.PerformClick()
            k.DeleteValue("ConfirmaFechamModulo")
            k.Close()
            Assert.Single(d.Vistas, Function(v) v.StartsWith("Confirmação de Saída: Deseja encerrar o Módulo de"))
        End Using
        Assert.True(FMDI.Visible)
        Assert.True(HSIS.BDConexao.State = 1)
    End Sub

    ' The Customização menu as MDIForm_Load fills it: an item per customised program of the module, enabled
    ' when released and the user's privilege on it allows consulting.
    <Fact>
    Public Sub CustomizacoesEntramNoMenuConformeLiberadasEPermitidas()
        Executa("INSERT INTO SIS_CUSTOMIZACAO VALUES (13, 'CST_A', 'A', 'A.EXE', '', 1), (13, 'CST_B', 'B', 'B.EXE', '', 0), (13, 'CST_C', 'C', 'C.EXE', '', 1)",
                "INSERT INTO SIS_USUARIO_RECURSO VALUES ('" & Sessao.Usuario & "', 13, 'CST_C', '0000')")
        Try
            Assert.True(CR_f77CarregaCustomizacoes())
            Assert.Equal({"CST_A", "CST_B", "CST_C"}, FMDI.mnuCustomOpc.Select(Function(m) m.Text))
            Assert.Equal({True, False, False}, FMDI.mnuCustomOpc.Select(Function(m) m.Enabled))
        Finally
            Executa("DELETE FROM SIS_CUSTOMIZACAO WHERE Identificacao LIKE 'CST\_%'", "DELETE FROM SIS_USUARIO_RECURSO WHERE CodRecurso = 'CST_C'")
        End Try
    End Sub

    ' The note is saved; saved again after an edit, it stays as typed, with no blank line added at each save.
    <Fact>
    Public Sub SobreSalvaOTextoDeSuporte()
        Dim arq = HSIS.DiretorioTemp & "Suporte.txt", primeira = ""
        File.Delete(arq)
        Using d As New Dialogos With {.OutraJanela = Function(f)
                                                          Dim i = TryCast(f, f77InfoSessao)
                                                          If i Is Nothing Then Return False
                                                          i.txDados.Text = "Ramal 123"
                                                          CType(i.CRTBAR1.Controls(0), ToolStrip).Items("SALVA").PerformClick()
                                                          primeira = File.ReadAllText(arq)
                                                          i.txDados.Text = i.txDados.Text.Replace("123", "456")
                                                          CType(i.CRTBAR1.Controls(0), ToolStrip).Items("SALVA").PerformClick()
                                                          CType(i.CRTBAR1.Controls(0), ToolStrip).Items("SAI").PerformClick()
                                                          Return True
                                                      End Function}
            FMDI.mnuAjuOpc_002.PerformClick()
            Assert.Empty(d.Vistas)
        End Using
        Assert.Equal("Ramal 123", primeira.Trim())
        Assert.Equal({"Ramal 456"}, File.ReadAllLines(arq))
        File.Delete(arq)
    End Sub

    ' A database version without a service pack marker is shown, as the version of the database
    ' and among the update servers, with empty parentheses; it does not make the whole list fail.
    <Fact>
    Public Sub SobreListaVersaoDoBDSemServicePack()
        Executa("DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP01'", "INSERT INTO DB_VERSAO VALUES ('8100', CURRENT_DATE)")
        Dim linhas As New List(Of String)
        Try
            Using d As New Dialogos With {.OutraJanela = Function(f)
                                                              Dim i = TryCast(f, f77InfoSessao)
                                                              If i Is Nothing Then Return False
                                                              For Each r As DataGridViewRow In i.grDados.DataGridView.Rows
                                                                  linhas.Add(r.Cells(0).Value & "|" & r.Cells(1).Value)
                                                              Next
                                                              CType(i.CRTBAR1.Controls(0), ToolStrip).Items("SAI").PerformClick()
                                                              Return True
                                                          End Function}
                FMDI.mnuAjuOpc_002.PerformClick()
                Assert.Empty(d.Vistas)
            End Using
        Finally
            Executa("DELETE FROM DB_VERSAO WHERE dbvVersao = '8100'")
        End Try
        Dim hoje = Date.Today.ToString("dd/MM/yyyy")
        Assert.Contains("Versão do BD|8.1.00() - " & hoje, linhas)
        Assert.Contains("Serv.Atualização Princ.:|8.0.00(SP00) - " & hoje, linhas)
        Assert.Contains("|8.1.00() - " & hoje, linhas)
    End Sub

End Class
