Option Strict Off
Option Explicit On

Imports VBLibrary
Imports CR77Lib
Imports CR77LibLogin
Imports CR77LibView
Imports CR77LibConfig

Imports CR77IntDB
Module RAMain

    <STAThread()>
    Public Sub Main()

        VB6SpecialMethods.InitializeLibrary()

        ' From here on, a failing statement is skipped, for example a command-line number that
        ' CShort cannot convert.
        On Error Resume Next

        ' RA_fVerificaAcesso passes this module number to the security lookup.
        HSIS.NroModulo = 13

        HSIS.NroChaveModKey = 0 'IDENTIFICAÇÃO UNICA DO MODULO PARA TESTA CHAVE KEY

        HSIS.VERSAO = App6.Major & "." & App6.Minor

        VisualBasic6_Support.EnsureVB6LibraryInitialization()
        Windows.Forms.Application.EnableVisualStyles()

        Dim asCommand() As String
        Dim sComCommand As String

        ' Without a "\" or "/" in the command line, the array keeps this single element and no
        ' login fields are taken from it.
        ReDim asCommand(0)

        sComCommand = Command()
        gsCommand = sComCommand

        If InStr(sComCommand, "\") > 0 Then
            asCommand = sComCommand.Split("\")
        ElseIf InStr(sComCommand, "/") > 0 Then
            asCommand = sComCommand.Split("/")
        End If

        If Not IsNothing(asCommand) Then
            If UBound(asCommand) > 0 Then
                ' Padding to index 4 makes positions 1 to 4 readable. Example: "/DS/3" splits to
                ' "", "DS" and "3", and positions 3 and 4 become Nothing.
                If UBound(asCommand) < 4 Then ReDim Preserve asCommand(4)


                HConexLoginAtivo.FonteDados = IIf(Not asCommand(1) Is Nothing, asCommand(1), System.String.Empty)
                ' The "0" prefix turns an empty or missing part into 0, and "3" becomes "03",
                ' which converts to 3.
                HConexLoginAtivo.NroEstacao = CShort("0" & asCommand(2))
                HConexLoginAtivo.UserID = IIf(Not asCommand(3) Is Nothing, asCommand(3), System.String.Empty)
                HConexLoginAtivo.UsrNivel = CShort("0" & asCommand(4))
            End If
        End If

        ' Each startup step must return True, and the first one that fails ends Main before the
        ' main form is loaded.
        If Not CR_f77BuscaConfiguracao() Then Exit Sub
        If Not CR_f77AbreConexao(0, False, 0, False, "", "") Then Exit Sub
        If Not CR_f77Login(False, False, "") Then Exit Sub

        If Not CR_f77VerificaLicenca(0, 0) Then Exit Sub
        If Not CR_f77BootUp() Then Exit Sub

        VB6Methods.Load6(MDIRotAnual)

    End Sub

End Module
