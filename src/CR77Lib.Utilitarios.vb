' Checks the running program against the licence key stored for the current company and handles
' the setup it depends on. That setup covers loading configuration into the shared HSIS object,
' turning mapped drive paths into UNC paths, wiring forms to a help file, and small helpers for
' database nulls, SQL dialects and arrays. VersaoAtualModulos must fill gVersaoLicenca before
' fVerificaChaveCripto runs, because a blank system version skips the whole licence check. Most
' database helpers build SQL by hand, doubling single quotes, and run it on HSIS.BDConexao.
Imports ADODB
Imports CRCalUnv80.CR_UniCalendar
Imports CRLicMgr80.CRLicenseManager
Imports CRCfgMgr80
Imports System.Net
Imports System.Management
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods
Imports VisualBasic6_Support

Partial Module CR77Lib

    ''' <summary>
    ''' Reads the encrypted key from the EMPRESA row of HSIS.CodEmpresa, decrypts it and slices
    ''' fixed fields out of it. It rewrites global parameter 6 when that differs from the key's
    ''' code, and ends the process when the key is missing or older than the system. Every failure
    ''' path calls ApplicationExit6 and then End, so callers never see a failure return.
    ''' </summary>
    Public Function fVerificaChaveCripto()
        Dim sSQL As String = ""
        Dim oRs As ADODB.Recordset
        Dim sVersaoLicenca As String = ""
        Dim sChave As String = ""
        Dim sSeg As Object = ""
        Dim sModulo As String = ""
        Dim sComentario As Double
        Dim sCodcustom As String = ""

        ' Nothing is checked when running inside the IDE, or when the system version is blank,
        ' below 777, or below 34 in its last four characters.
        If Not InIDE() Then
            If Trim(gVersaoLicenca) <> "" Then
                ' With "777.0039", Left gives 777 and Right gives "0039", so Val gives 39 and the
                ' check runs.
                If Val(Left(gVersaoLicenca, 3)) >= 777 Then
                    If Val(Right(gVersaoLicenca, 4)) >= 34 Then
                        'traz todas as licenças locais
                        If oModObj.CR_fGetExisteTabela("EMPRESA", "empChave") = False Then
                            ' A database without the empChave column cannot hold a key, so the
                            ' program stops instead of continuing unlicensed.
                            MsgBox6("Por favor, execute o serviço de atualização número 807!", vbCritical, "Crítica")
                            ApplicationExit6()
                            End
                        End If

                        If oModObj.CR_fGetExisteTabela("EMPRESA", "empChave") = True Then
                            sSQL = ""
                            ' The company code has its quotes doubled so it can sit inside the SQL
                            ' literal.
                            sSQL = sSQL & "SELECT * FROM EMPRESA WHERE empCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
                            sSQL = sSQL & " AND empChave IS NOT NULL"
                            If HSIS.BDClasse <> 1 Then
                                sSQL = sSQL & " OR empChave <> '' "
                            End If
                            oRs = HSIS.BDConexao.Execute(sSQL)

                            sChave = ""
                            sVersaoLicenca = ""
                            sModulo = ""
                            sSeg = Null6
                            sCodcustom = ""

                            ' No matching row means no key, so the program ends here.
                            If oRs.EOF Then
                                MsgBox6("Não foi possível localizar a chave local para a licença da empresa: " & HSIS.CodEmpresa & ", Contate o Suporte Mitadex!", vbInformation + vbOKOnly)
                                ApplicationExit6()
                                End
                            End If

                            If oRs.EOF = False Then
                                ' Prefixing an empty string turns a Null field into "" rather than
                                ' raising an error.
                                sChave = Trim(CStr("") & oRs("empChave").Value)
                                If sChave = "" Then
                                    MsgBox6("Não foi possível localizar a chave local para a licença " & oRs("empNroLicenca").Value & ", Contate o Suporte Mitadex!", vbInformation + vbOKOnly)
                                    ApplicationExit6()
                                    End
                                End If
                                sChave = fDecriptografar(sChave)

                                ' The first three characters give the length N of the module name,
                                ' which follows from position 4. The remaining fields sit at fixed
                                ' offsets from N. With "005…", the module is characters 4–8, sSeg
                                ' is 14 characters from 9, and the version is characters 34–41.
                                sModulo = UCase(Mid(sChave, 4, Val(Left(sChave, 3))))

                                sSeg = Mid(sChave, (Val(Len6(Mid(sChave, 4, Val(Left(sChave, 3)))) + 4)), 14)
                                ' The licence version is eight characters from position N+29, in
                                ' the same "777.0039" shape as gVersaoLicenca, so the Left 3 /
                                ' Right 4 comparison below lines up.
                                sVersaoLicenca = Mid(sChave, (Val(Left(sChave, 3))) + 29, 8)
                                sComentario = Mid(sChave, (Val(Left(sChave, 3))) + 18, 1)
                                sCodcustom = Mid(sChave, (Val(Left(sChave, 3))) + 19, 10)
                                sCodcustom = Mid(sChave, (Val(Left(sChave, 3))) + 37, 8)
                                sCodcustom = Mid(sChave, (Val(Left(sChave, 3))) + 45, 1)
                                sCodcustom = Mid(sChave, (Val(Left(sChave, 3))) + 53, 8)

                                ' Seven characters from N+46 hold the custom code. When they equal
                                ' the fixed marker, the code becomes empty; otherwise it is
                                ' upper-cased.
                                If UCase(Mid(sChave, (Val(Left(sChave, 3))) + 46, 7)) = "XYZ1234" Then
                                    sCodcustom = ""
                                Else
                                    sCodcustom = UCase(Mid(sChave, (Val(Left(sChave, 3))) + 46, 7))
                                End If
                            End If

                            'alterando o codcustom no banco de acordo com o que foi setado lá em cima
                            sSQL = ""
                            If sSQL <> "" Then
                                If sSQL <> "ACCESS" Then
                                    oRs = HSIS.BDConexao.Execute(sSQL)

                                    If oRs(0).Value <> "SRV-APP.example" And oRs(0).Value <> "SRV-BD.example" And oRs(0).Value <> "ESTACAO1.example" Then

                                        If oModObj.CR_fGetParamGlobal(6) <> sCodcustom Then
                                            MsgBox6("ATENÇÃO - O Código " & oModObj.CR_fGetParamGlobal(6) & " não está cadastrado corretamente e será ajustado automaticamente para " & sCodcustom & "!", vbInformation + vbOKOnly)
                                            oAudit.CR_Registra("Substituição automática do CodCustom de " & Trim(oModObj.CR_fGetParamGlobal(6)) & " para " & sCodcustom)
                                            sSQL = "Update PARAMETRO_GLOBAL set parGloConteudoParam = '" & Replace(sCodcustom, "'", "''") & "' where parGloNroSequencial = 6"
                                            oRs = HSIS.BDConexao.Execute(sSQL, , -1)
                                        End If
                                    End If
                                End If
                            Else
                                ' Global parameter 6 is made to match the code taken from the key.
                                ' The user is told, the change is audited, and the parameter row
                                ' is updated.
                                If oModObj.CR_fGetParamGlobal(6) <> sCodcustom Then
                                    MsgBox6("ATENÇÃO - O Código " & oModObj.CR_fGetParamGlobal(6) & " não está cadastrado corretamente e será ajustado automaticamente para " & sCodcustom & "!", vbInformation + vbOKOnly)
                                    oAudit.CR_Registra("Substituição automática do CodCustom de " & Trim(oModObj.CR_fGetParamGlobal(6)) & " para " & sCodcustom)
                                    sSQL = "Update PARAMETRO_GLOBAL set parGloConteudoParam = '" & Replace(sCodcustom, "'", "''") & "' where parGloNroSequencial = 6"
                                    oRs = HSIS.BDConexao.Execute(sSQL, , -1)
                                End If
                            End If

                            ' Major and minor parts are compared separately, and either one being
                            ' higher on the system side ends the program. A system at 777.0039
                            ' with a licence at 777.0035 stops, because 39 > 35.
                            If (Val(Left(gVersaoLicenca, 3)) > Val(Left(sVersaoLicenca, 3))) OrElse (Val(Right(gVersaoLicenca, 4)) > Val(Right(sVersaoLicenca, 4))) Then
                                MsgBox6("A versão do sistema é SUPERIOR à versão da licença liberada! Sistema: " & gVersaoLicenca & " - Licença: " & sVersaoLicenca & ". Contate o suporte Mitadex!", vbCritical + vbOKOnly)
                                ApplicationExit6()
                                End
                            End If
                        End If

                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Sets the system version that fVerificaChaveCripto compares against the licence. It must run
    ''' before that check.
    ''' </summary>
    Public Sub VersaoAtualModulos()

        gVersaoLicenca = "777.0039"

    End Sub

    ''' <summary>
    ''' DBNull and blank or whitespace text both become 0; anything else goes through CDbl, which
    ''' raises on non-numeric text.
    ''' </summary>
    Public Function IsDBNullToDouble(ByVal value As Object) As Double

        If IsDBNull(value) Then
            Return 0
        ElseIf Trim(value) = "" Then
            Return 0
        End If

        Return CDbl(value)

    End Function

    ''' <summary>
    ''' Same rule as IsDBNullToDouble but for text: DBNull and blank become "", and other values are
    ''' returned converted to String.
    ''' </summary>
    Public Function IsDBNullToText(ByVal value As Object) As String

        If IsDBNull(value) Then
            Return ""
        ElseIf Trim(value) = "" Then
            Return ""
        End If

        Return value

    End Function

    ''' <summary>
    ''' The process list by name includes the current process, so an upper bound above 0 means at
    ''' least two are running. It returns 1 in that case, else 0.
    ''' </summary>
    Public Function PrevInstance() As Short

        If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            PrevInstance = 1
        Else
            PrevInstance = 0
        End If

    End Function

    '''<summary>
    ''' Retornar caminhos UNC quando os mesmos forem referenciados por um caminho mapeado. 
    ''' Exemplo: "H:\file2" para - "\\Servidor1\file2"
    ''' </summary>
    ''' <param name="pCaminho"></param>
    ''' <returns></returns>
    ''' <remarks>A verificação para os processos MitadexConsig e Hum
    '''quando retornam dados para arquivo.</remarks>
    Public Function setRealPath(ByVal pCaminho As String) As String

        Dim sServer As String = ""
        Dim sCaminho = ""
        Dim sPath = ""

        ' For "H:\file2" mapped to "\\Servidor1\share": sDrive becomes "\\Servidor1\share",
        ' letters are found, and the path becomes "Servidor1\share\file2" after removing "\\". The
        ' final line then prefixes "\\" again. For "C:\x", ConvertToUncPath returns "C:", so the
        ' path comes back unchanged.
        Try
            Dim sDrive = ""

            '--valor default
            sCaminho = pCaminho

            '--iniciando regras
            If pCaminho.IndexOf(":") > 0 Then
                '--verificar se o processo passou o drive. Ex: "F:\pasta ..."
                sPath = pCaminho.Substring(0, pCaminho.IndexOf(":") + 1)
                ' Only the drive part, such as "F:", is converted; a colon at index 0 or no colon
                ' at all leaves the path as given.
                sDrive = trataPathServer(sPath)
                If sDrive.Trim <> "" Then
                    ' Letters are looked for in the server part of the converted text. When
                    ' found, sDrive is used as the server name without a DNS lookup.
                    Dim isIp As Boolean = Regex.IsMatch(sDrive.TrimStart("\"c).Split("\"c)(0), "[A-Za-z]")
                    sCaminho = pCaminho.Replace(sPath, sDrive)
                    sCaminho = sCaminho.Replace("\\", "")
                    If isIp = False Then
                        sDrive = sCaminho.Substring(0, sCaminho.IndexOf("\"))
                        ' Without letters the server part is looked up in DNS and replaced by the
                        ' returned host name.
                        sServer = Dns.GetHostEntry(sDrive).HostName
                    Else
                        sServer = sDrive
                    End If
                    ' "\\" is restored only when no drive colon remains, so local paths stay in
                    ' drive form.
                    sCaminho = IIf(sCaminho.IndexOf(":") < 0, "\\", "") & sCaminho.Replace(sDrive, sServer)
                End If
            End If
        Catch ex As Exception
            '--por enquanto deixar passar
            sCaminho = pCaminho
        End Try

        ' Any failure in conversion or DNS lookup falls back to the caller's original path.
        Return sCaminho

    End Function

    Private Function trataPathServer(filePath As String) As String
        Dim convPath As String = ConvertToUncPath(filePath)
        ' Comparing a String with Nothing is also true for "", so an empty conversion keeps the
        ' input path.
        If convPath = Nothing Then
            Return filePath
        End If
        Return convPath
    End Function

    Private Function ConvertToUncPath(filePath As String) As String
        Try
            ' GetPathRoot of "H:" or "H:\dir" yields the drive, and removing the backslash gives
            ' "H:" to match the WMI Caption.
            Dim root = Path.GetPathRoot(filePath).Replace("\", "")
            ' The C: drive is returned as is, without a WMI query.
            If root = "C:" Then Return root
            Dim uncRoot = root
            Using searcher = New ManagementObjectSearcher(New ObjectQuery("select * from Win32_LogicalDisk"))
                For Each item As ManagementObject In searcher.Get()
                    ' DriveType 4 is a network drive in Win32_LogicalDisk, and its ProviderName
                    ' holds the UNC share. The caption is compared case-insensitively.
                    If (item("DriveType").ToString() = "4") AndAlso (UCase(root) = UCase(item("Caption").ToString)) Then
                        uncRoot = item("ProviderName").ToString()
                        Exit For
                    End If
                Next
            End Using
            ' A drive that is not a mapped network drive keeps uncRoot equal to root, so the path
            ' is returned unchanged.
            Return filePath.Replace(root, uncRoot)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Attaches a HelpProvider so pressing F1 on the form opens the topic numbered by its
    ''' HelpContextID. This happens only when a help file is configured and exists on disk.
    ''' </summary>
    Public Sub setaHelpContextID(ByRef pForm As VBLibrary.VB6Form)
        If App6.HelpFile.Trim() <> "" Then
            If System.IO.File.Exists(App6.HelpFile) Then
                Dim hlpProvider As New System.Windows.Forms.HelpProvider()
                hlpProvider.HelpNamespace = App6.HelpFile
                hlpProvider.SetHelpKeyword(pForm, pForm.HelpContextID)
                hlpProvider.SetHelpNavigator(pForm, Windows.Forms.HelpNavigator.TopicId)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the form's help topic at once, under the same file-exists condition as
    ''' setaHelpContextID.
    ''' </summary>
    Public Sub ShowHelp(ByRef pForm As VBLibrary.VB6Form)
        If App6.HelpFile.Trim() <> "" Then
            If System.IO.File.Exists(App6.HelpFile) = True Then
                Dim hNavigator As Windows.Forms.HelpNavigator
                hNavigator = Nothing
                hNavigator = Windows.Forms.HelpNavigator.TopicId
                Windows.Forms.Help.ShowHelp(pForm, App6.HelpFile, hNavigator, pForm.HelpContextID & "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the substring function name with a leading space, ready to concatenate into SQL: 0
    ''' gives MID, 1 gives SUBSTR, and any other type gives SUBSTRING.
    ''' </summary>
    Public Function GetFormatoSubstring(pTipoBD As Short) As String

        Select Case pTipoBD
            Case 0 'Access
                GetFormatoSubstring = " MID"
            Case 1 '14/03/2011 Oracle
                GetFormatoSubstring = " SUBSTR"
            Case Else
                GetFormatoSubstring = " SUBSTRING"
        End Select
    End Function

    ''' <summary>
    ''' A positive routine asks whether WEB_APROVACAO has a row for it with Habilitado other than 1.
    ''' Zero or less asks whether the table has any row at all.
    ''' </summary>
    Public Function ExisteRotina(pRotina As hTipoRotina) As Boolean
        Dim sSql As String = ""
        Dim xRs As ADODB.Recordset = Nothing

        Try
            ExisteRotina = False

            sSql = "SELECT * FROM WEB_APROVACAO"
            If pRotina > 0 Then
                sSql = sSql & " WHERE "
                sSql = sSql & " Rotina =" & CInt(pRotina)
                sSql = sSql & " AND Habilitado <> 1"
            Else
                sSql = sSql & " ORDER BY Rotina ASC"
            End If

            xRs = HSIS.BDConexao.Execute(sSql)

            If xRs.EOF = False Then
                ExisteRotina = True
            End If

        Catch ex As Exception
            ' Any error, including a missing table, reports False, and Finally still closes the
            ' recordset when one was opened.
            ExisteRotina = False
        Finally
            If xRs IsNot Nothing Then xRs.Close()
            xRs = Nothing
        End Try

    End Function

#Region "Verificar se Ocorrencia 602 - Diferença Rescisão está habilitada"
    ''' <summary>
    ''' Reads the Opcional flag of occurrence 602 for this station, union and person type. It
    ''' returns 0 when no row exists.
    ''' </summary>
    Function fVerifica602Habilitada(pSind As String, pTpPes As String) As Integer
        Dim xRs As ADODB.Recordset
        Dim oSql As String

        oSql = String.Format("select Opcional from CPA_OCORRENCIA_TMP where Codigo=602 and NroEstacao={0} and Sindicato='{1}' and TpPessoa='{2}'", HSIS.NroEstacao, Replace(pSind, "'", "''"), Replace(pTpPes, "'", "''"))
        xRs = HSIS.BDConexao.Execute(oSql)
        If Not xRs.EOF Then
            ' Concatenating with "" lets a Null flag pass through Val as 0.
            fVerifica602Habilitada = Val("" & xRs.Fields("Opcional").Value)
        Else
            fVerifica602Habilitada = 0
        End If
        xRs.Close()

    End Function
#End Region
End Module

Module CR77LibConfig

    ''' <summary>
    ''' Shared across the program and created once when the module is first used.
    ''' </summary>
    Public oCfgMgr As CRGerenciadorConfiguracao = New CRGerenciadorConfiguracao
    Public oCmdDialog As VBLibrary.VB6CommonDialog = New VBLibrary.VB6CommonDialog

    ''' <summary>
    ''' Copies application and connection settings for HSIS.VERSAO into HSIS, fills in default
    ''' directories, and checks for the security file. It returns True only on reaching
    ''' Fim_Busca_Config. A missing configuration goes through Err_Config and returns False.
    ''' </summary>
    Public Function CR_f77BuscaConfiguracao() As Boolean
        Dim xCfgApl As CRCfgAplicativo = New CRCfgAplicativo
        Dim xCfgCon As CRCfgConexao = New CRCfgConexao

        On Error GoTo Err_Config

        CR_f77BuscaConfiguracao = False
        HSIS.MostraTituloTBar = False

        With oCfgMgr
            '-- Busca configuracoes de aplicativo
            xCfgApl = .CR_CarregaCfgAplicativo(HSIS.VERSAO)

            ' Only a toolbar setting of exactly "1" turns the title on; it was reset to False
            ' above.
            If Not xCfgApl Is Nothing Then
                With xCfgApl
                    HSIS.DiretorioRoot = .CR_DirSistema
                    HSIS.DiretorioTemp = .CR_DirTemp
                    HSIS.TipoPessoaPadrao = .CR_TipoPessoaDefault
                    HSIS.ConfEncModulo = .CR_ConfEncerraModulo
                    If .CR_MostraTituloToolbar = "1" Then
                        HSIS.MostraTituloTBar = True
                    End If
                End With
            Else
                Err.Raise(1005, , "Busca Configurações", "MITADEX", )
                GoTo Erro_Busca_Config
            End If

            '-- Busca Configuracoes de conexao

            xCfgCon = .CR_CarregaCfgConexao(HSIS.VERSAO)

            If Not xCfgCon Is Nothing Then
                HSIS.DefaultUserName = xCfgCon.CR_DefaultUserID
            Else
                Err.Raise(1005, , "Busca Configurações", "MITADEX", )
                GoTo Erro_Busca_Config
            End If
        End With

        '-- Verificando inconsitencias nas configuracoes

        If HSIS.DiretorioRoot = "" Then
            ' An empty system directory defaults to the application folder, and the temp directory
            ' then defaults to that.
            HSIS.DiretorioRoot = App6.Path & "\"
        End If
        If HSIS.DiretorioTemp = "" Then
            HSIS.DiretorioTemp = HSIS.DiretorioRoot
        End If

        '--- Pesquisando o arquivo de senha ---
        If Dir6(HSIS.DiretorioRoot & "Bin\HSeg" & IIf(HSIS.VERSAO = "7.7", "77", "80") & ".cnx") = "" Then
            ' Version "7.7" looks for Bin\HSeg77.cnx and any other version for Bin\HSeg80.cnx.
            ' Without it the function returns False.
            Windows.Forms.MessageBox.Show("Arquivo de segurança não encontrado" & vbCrLf & vbCrLf & "Caminho do arquivo de segurança: " & vbCrLf & HSIS.DiretorioRoot & "Bin\HSeg" & IIf(HSIS.VERSAO = "7.7", "77", "80") & ".cnx", "Busca Configurações", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            Exit Function
        End If
        '------------------------------------------------

        With HSIS
            .DiretorioWindows = CR_fGetWindowsDir()
            .Drive = Left(App6.Path, 1) & ":"
            ' An application started from a UNC path gives "\:", so the drive falls back to that
            ' of the Windows directory, for example "C:".
            If .Drive = "\:" Then
                .Drive = Left(.DiretorioWindows, 1) & ":"
            End If
        End With

Fim_Busca_Config:
        CR_f77BuscaConfiguracao = True
        Exit Function

Err_Config:

        CR_s77ExibeMsg(Err, "Busca Configurações")
        ' After the error is shown, execution resumes at Erro_Busca_Config, so the function
        ' returns False.
        Resume Erro_Busca_Config

Erro_Busca_Config:
        Exit Function

    End Function

End Module

Module CR77LibHHelp

    ''' <summary>
    ''' Calls the ANSI HtmlHelpA entry of hhctrl.ocx, passing the file name as a by-reference VB
    ''' string.
    ''' </summary>
    Public Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer

    Public Const HH_DISPLAY_TOPIC As Short = &H0
    Public Const HH_SET_WIN_TYPE As Short = &H4
    Public Const HH_GET_WIN_TYPE As Short = &H5
    Public Const HH_GET_WIN_HANDLE As Short = &H6
    Public Const HH_DISPLAY_TEXT_POPUP As Short = &HE    ' display string resource id or text in a popup window
    Public Const HH_HELP_CONTEXT As Short = &HF    ' display mapped numeric value in dwData
    Public Const HH_TP_HELP_CONTEXTMENU As Short = &H10   ' text popup help, same as WinHelp HELP_CONTEXTMENU
    Public Const HH_TP_HELP_WM_HELP As Short = &H11   ' text popup help, same as WinHelp HELP_WM_HELP

    ''' <summary>
    ''' Opens pHelpFile at the topic mapped to the main MDI form's HelpContextID, using
    ''' HH_HELP_CONTEXT.
    ''' </summary>
    Public Sub CR_s77ObtemAjuda(ByVal pHelpFile As String)
        Dim RetVal As Short

        ' Any failure opening help is ignored.
        On Error Resume Next
        RetVal = HtmlHelp(CR77LibView.FMDI.hWnd, pHelpFile, HH_HELP_CONTEXT, CR77LibView.FMDI.HelpContextID)

    End Sub

End Module

'''<summary>
''' Descrição: Adicionar um item no array.
''' Exemplo de uso:
''' Dim arr() As String 
''' Add(arr, "valor") 
''' </summary>
''' <typeparam name="T"></typeparam>
''' <param name="arr">Array</param>
''' <param name="item">Valor a ser acrescentado no array</param>
Public Module MyExtensions
    ''' <summary>
    ''' A Nothing array is treated as empty. Each call copies the array into one a slot longer, so
    ''' repeated appends cost time in proportion to the length.
    ''' </summary>
    Public Sub Add(Of T)(ByRef arr As T(), item As T)
        If IsNothing(arr) Then
            ' ReDim with upper bound -1 gives a zero-length array, so the resize below yields
            ' exactly one element.
            ReDim arr(-1)
        End If
        Array.Resize(arr, arr.Length + 1)
        arr(arr.Length - 1) = item
    End Sub
End Module
