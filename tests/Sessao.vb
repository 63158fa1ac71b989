Imports System.Reflection
Imports RotAnu.CR77Lib
Imports RotAnu.CR77LibLogin
Imports RotAnu.CR77LibView

' What the program does once its licence and key checks have passed (here they refuse, and that stays):
' RAMain.Main's steps up to the licence check (and the licence object that check leaves), then CR_f77BootUp,
' the main window object (CR_s76SetMDI and the steps of its Load after the key checks, then shown without its
' Load, which runs them), and the state CR_f77IniciaEmpresa and cbEmpresa_Click leave for the company chosen.
' The session's rows: user TESTE (level 0), company 901 with branch 1.
Public Module Sessao
    Public Const Empresa As String = "901"
    Public Const Usuario As String = "TESTE"
    Private mIniciada As Boolean

    Public Sub Inicia()
        ' the program's pt-BR settings, on the thread each test runs on
        VBLibrary.VB6SpecialMethods.InitializeLibrary()
        If mIniciada Then Return
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "rotanu-testes-registro"))
        HSIS.NroModulo = 13
        HSIS.NroChaveModKey = 0
        HSIS.VERSAO = VisualBasic6_Support.App6.Major & "." & VisualBasic6_Support.App6.Minor
        gsCommand = ""
        ' the command line /ROTANU/1/TESTE/0, as RAMain.Main reads it
        HConexLoginAtivo.FonteDados = "ROTANU"
        HConexLoginAtivo.NroEstacao = 1
        HConexLoginAtivo.UserID = Usuario
        Assert.True(CR77LibConfig.CR_f77BuscaConfiguracao(), "configuração")
        Assert.True(CR_f77AbreConexao(0, False, 0, False, "", ""), "conexão")
        Executa("DELETE FROM SIS_USUARIO WHERE Codigo = '" & Usuario & "'",
                "INSERT INTO SIS_USUARIO (Codigo, Situacao, usrNvlAcesso) VALUES ('" & Usuario & "', 0, 0)",
                "DELETE FROM EMPRESA WHERE empCodEmpresa = '" & Empresa & "'",
                "INSERT INTO EMPRESA (empCodEmpresa, empRazaoSocial) VALUES ('" & Empresa & "', 'EMPRESA DE TESTE')",
                "DELETE FROM FILIAL WHERE filCodEmpresa = '" & Empresa & "'",
                "INSERT INTO FILIAL (filCodEmpresa, filNroFilial, filNomeFilial, filHabilitado, filCGCCompleto) VALUES ('" & Empresa & "', 1, 'MATRIZ', 0, '11222333000181')")
        Assert.True(CR_f77Login(False, False, ""), "login")
        CR_oLicencaUso = oLicMgr.CR_BuscaLicenca()
        Assert.True(CR_f77BootUp(), "boot-up")
        CR_s76SetMDI(New MDIRotAnual)
        Using New Dialogos ' (a rebuilt program asks to update its registered size and date)
            Assert.True(CR_f77Inicializa(0, "", HSIS.NroModulo), "inicialização")
        End Using
        CR_f77CarregaCustomizacoes()
        VisualBasic6_Support.App6.HelpFile = CR_f76SetCaminhoAjuda("CRRot77.chm")
        FMDI.stBar.Panels(3).Text = "ATIVO"
        FMDI.mnuArqOpc(3).Tag = "D"
        ' The main window shown as after its Load (which runs the key checks, so its handler is left out):
        ' the forms its menus open show inside it.
        Const Oculto = BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
        Dim oEventos = CType(GetType(ComponentModel.Component).GetProperty("Events", Oculto).GetValue(FMDI), ComponentModel.EventHandlerList)
        Dim oLoad = GetType(Windows.Forms.Form).GetField("LoadEvent", Oculto).GetValue(Nothing)
        oEventos.RemoveHandler(oLoad, oEventos(oLoad))
        FMDI.Show()
        SelecionaEmpresa()
        mIniciada = True
    End Sub

    ' The company, as CR_f77IniciaEmpresa sets it after its activation-key check, and cbEmpresa_Click after that
    ' (up to fVerificaChaveCripto).
    Public Sub SelecionaEmpresa()
        HSIS.CodEmpresa = Empresa
        HSIS.NomeEmpresa = "EMPRESA DE TESTE"
        Assert.True(CR_f76LeParamInicializacao(), "parâmetros de inicialização")
        oModObj.CR_CodEmpresa = HSIS.CodEmpresa
        oLogin.CR_CodEmpresa = HSIS.CodEmpresa
        oModObj.CR_NroWSAtual = HSIS.NroEstacao
        oModObj.CR_TipoRestricao = oSegMgr.CR_TipoRestricao(HSIS.CodEmpresa)
        FMDI.stBar.Panels(2).Text = HSIS.CodEmpresa & "-" & HSIS.NomeEmpresa
        Status(True)
        If Not RALib.RA_fVerificaAcesso() Then Status(False)
        FMDI.picSelEmp.Visible = False
    End Sub

    ' The main window's sSetStatus: its menus and toolbar on or off.
    Private Sub Status(ByVal pModo As Boolean)
        GetType(MDIRotAnual).GetMethod("sSetStatus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(FMDI, {pModo})
    End Sub

    ' The menu item clicked, and the form it opened.
    Public Function Abre(Of T As Windows.Forms.Form)(item As Windows.Forms.ToolStripItem) As T
        item.PerformClick()
        Return Windows.Forms.Application.OpenForms.OfType(Of T).Single()
    End Function

    ' Closes every form left open but the main window.
    Public Sub FechaTelas()
        For Each f In Windows.Forms.Application.OpenForms.OfType(Of VBLibrary.VB6Form).Where(Function(x) x IsNot FMDI).ToList()
            f.Close()
        Next
    End Sub

    ' Enter pressed in the field, as the keyboard reaches its KeyPress.
    Public Sub TeclaEnter(c As Windows.Forms.Control)
        GetType(Windows.Forms.Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New Windows.Forms.KeyPressEventArgs(ChrW(13))})
    End Sub

    Public Sub Executa(ParamArray sqls As String())
        For Each s In sqls
            HSIS.BDConexao.Execute(s)
        Next
    End Sub

    ' The first field of the query's first row.
    Public Function Valor(sql As String) As Object
        Return HSIS.BDConexao.Execute(sql).Fields(0).Value
    End Function
End Module
