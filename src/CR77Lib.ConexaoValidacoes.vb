' Opens the shared database connection, validates the selected company and its activation key, and
' provides lookups, login helpers, window placement, process termination and XML value formatting.
' CR_f77AbreConexao must run first, because it fills HSIS with the connection, connection strings,
' database class and model name. Every query below runs on HSIS.BDConexao. CR_f77IniciaEmpresa
' reads HSIS.BDClasse and HSIS.BDModelo, and the model name becomes one level of its registry
' path. The ESO_ functions do not use the connection; they turn dates, decimal hours, text, phone
' numbers and amounts into strings ready for XML output.
Option Strict Off
Option Explicit On

Imports VBLibrary

Partial Module CR77Lib

    '--------------------------------------------------------------------------
    '------------ Estruturas de dados de configuração do sistema ------------
    '--------------------------------------------------------------------------
#Region "Estruturas de dados "

#End Region

    '-------------------------------------------------------------------------
    '--------- Funcoes de tratamento de processos windows/shell ------------
    '-------------------------------------------------------------------------
#Region "Funções de Tratamento de Processos Windos"

#End Region


#Region "Funções que executam processos genéricos da montagem de grades - Rotina de Colagem dos dados da grade "


#End Region

    ''' <summary>
    ''' Returns True only when the connection manager ends with a registered connection. On that
    ''' path it fills HSIS with the connection, both connection strings, the database class, method
    ''' and DSN, and a model name. Two known error codes show a specific message and return False.
    ''' Any other error is reported and the open is retried from the P1 label, for at most three
    ''' passes in total.
    ''' </summary>
    Public Function CR_f77AbreConexao(ByVal pTipoCursor As Short, Optional ByVal pLoginSilencioso As Boolean = False, _
                                                                 Optional ByVal pNroDSN As Short = 0, _
                                                                 Optional ByVal pAddonB1 As Boolean = False, _
                                                                 Optional ByVal pDirSistema As String = "", Optional pDSNRelatorios As String = "") As Boolean
        On Error GoTo CR_f77AbreConexao_Erro
        Dim vRetorno As Integer

        CR_f77AbreConexao = False
        ' Reset first, so a failed call leaves BDAberto False and no NOLOCK hint from an earlier
        ' connection.
        HSIS.BDAberto = False
        HSIS.WithNolock = ""
        CR_oRegConexao = New CRCfgMgr80.CRRegConexao

' Each retry re-enters here and increments vRetorno, and the error handler checks that counter to
' cap the attempts.
CR_f77AbreConexao_P1:
        With oCnxMgr

            .CR_Versao = HSIS.VERSAO

            vRetorno = vRetorno + 1

            .CR_NroDSNSilencioso = pNroDSN

            ' When a command line is present and the login is interactive, the data source of the
            ' active login is copied into oConexaoAtiva, so the manager opens that same source.
            If gsCommand.Trim <> "" And (Not pLoginSilencioso) Then
                If Not IsNothing(HConexLoginAtivo.FonteDados) Then
                    oConexaoAtiva.FonteDados = HConexLoginAtivo.FonteDados
                End If
            End If

            ' A system directory selects the call that also passes the report DSN; otherwise both
            ' of those arguments are dropped.
            If pDirSistema <> "" Then
                oConexaoAtiva = .CR_AbreConexao(pTipoCursor, pLoginSilencioso, oConexaoAtiva, pDirSistema, pDSNRelatorios, pAddonB1)
            Else
                oConexaoAtiva = .CR_AbreConexao(pTipoCursor, pLoginSilencioso, oConexaoAtiva, pAddonB1)
            End If

            ' Success is decided by whether the manager holds a registered connection, not by the
            ' object CR_AbreConexao returns.
            If Not .CR_BDRegConexao Is Nothing Then
                HSIS.BDAberto = True
                HSIS.BDCnxString = .CR_BDCnxString
                HSIS.BDCnxStrRelat = .CR_BDCnxStrRelats
                HSIS.BDConexao = .CR_BDConexao

                ' ADO treats a CommandTimeout of 0 as no limit, so long queries on this shared
                ' connection wait instead of timing out.
                HSIS.BDConexao.CommandTimeout = 0

                ' Cleared before the Select, so only the SQL Server branch leaves a
                ' read-uncommitted prefix set.
                M_sRdUnc = ""

                CR_oRegConexao = .CR_BDRegConexao
                HSIS.BDClasse = CR_oRegConexao.TipoBD
                HSIS.BDMetodo = CR_oRegConexao.Metodo
                HSIS.BDDSN = CR_oRegConexao.FonteDados

                ' Class codes 0 to 4 map to model names. Any other code leaves BDModelo as it was,
                ' and that value is later used as a registry key name.
                Select Case HSIS.BDClasse
                    Case 0
                        HSIS.BDModelo = "MS ACCESS"
                    Case 1
                        HSIS.BDModelo = "ORACLE"
                    Case 2


                        HSIS.BDModelo = "MS SQL SERVER"

                        HSIS.WithNolock = " WITH (NOLOCK)"
                        M_sRdUnc = "SET TRANSACTION ISOLATION LEVEL READ UNCOMMITTED;"

                        ' For providers other than SQLOLEDB.1, the connection property at index 86
                        ' must contain LANGUAGE=US_ENGLISH. Otherwise the user is warned and End
                        ' terminates the whole application rather than returning False.
                        If HSIS.BDConexao.Provider.ToUpper <> "SQLOLEDB.1" Then
                            If HSIS.BDConexao.Properties(86).Value.ToString.ToUpper.IndexOf("LANGUAGE=US_ENGLISH") = -1 Then
                                Windows.Forms.MessageBox.Show("Para o correto funcionamento do sistema é necessário ajustar o idioma informado no cadastro da ODBC para 'Inglês' (English).", "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                                End
                            End If

                        End If

                    Case 3
                        HSIS.BDModelo = "POSTGRES"

                    Case 4

                        HSIS.BDModelo = "SAP HANA"


                End Select

                CR_f77AbreConexao = True

            End If
        End With

CR_f77AbreConexao_Fim:

        Exit Function

CR_f77AbreConexao_Erro:

        ' This code is paired with the message about logons from an untrusted domain. Resuming at
        ' the exit label skips the retry and leaves the result False.
        If Err.Number = -2147217843 Then
            Windows.Forms.MessageBox.Show("O logon é de um domínio não confiável e não pode ser usado com autenticação do Windows." & vbCrLf & vbCrLf & "O usuário deve ser cadastrado no banco de dados ou a fonte de dados deve ser configurada sem autenticação integrada do Windows", "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            Resume CR_f77AbreConexao_Fim
        End If


        ' This code is paired with the message that the data source name matches no ODBC entry. It
        ' also exits without retrying.
        If Err.Number = -2147467259 Then
            Windows.Forms.MessageBox.Show("Nome da Fonte de Dados cadastrada no Mitadex não corresponde com nenhuma ODBC existente." & vbCrLf & vbCrLf & "Verifique se o nome da fonte de dados informado no cadastrado está igual a ODBC selecionada e tente novamente.", "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            Resume CR_f77AbreConexao_Fim
        End If


        Call CR_s77ExibeMsg(Err, "Abertura de Conexão")

        ' Retries only while no connection is registered. vRetorno is 1 after the first pass, so
        ' at most three passes run.
        If oCnxMgr.CR_BDRegConexao Is Nothing And vRetorno < 3 Then
            Resume CR_f77AbreConexao_P1
        End If

        Resume CR_f77AbreConexao_Fim


    End Function

    ''' <summary>
    ''' Loads company HSIS.CodEmpresa through the company manager and checks that its name matches
    ''' HSIS.NomeEmpresa. It then validates the activation key, reads the initialisation parameters
    ''' and records the selection date under the user's registry key. Returns True only when every
    ''' step passes; a rejected key also sets HSIS.NroChaveEmpresa to -1.
    ''' </summary>
    Public Function CR_f77IniciaEmpresa() As Boolean
        On Error GoTo CR_f77IniciaEmpresa_Erro
        Dim PS_oEmpresas As New CREmpMgr80.CRGerenciadorEmpresas
        Dim PS_oLic As New CRLicMgr80.CRLicencaUso
        Dim PS_sChaveLicencaUso As String
        Dim PS_dDataAliena As Date
        Dim PS_oSubRootProc As Microsoft.Win32.RegistryKey
        Dim PS_oAppRootProc As Microsoft.Win32.RegistryKey
        Dim retorno As Short


        PS_sChaveLicencaUso = ""

        CR_f77IniciaEmpresa = False

        With PS_oEmpresas
            ' The company manager is given the shared connection and the database class before the
            ' search, since the lookup runs through it.
            Call SetaConexao(.CR_BDConexao)
            .CR_BDClasse = HSIS.BDClasse
            .CR_CodEmpresa = HSIS.CodEmpresa
            .CR_TotalSet = False
            Call .CR_BuscaEmpresas()
            ' A nonzero CR_Retorno means the company was not loaded, and the function returns
            ' False without showing anything.
            If .CR_Retorno = 0 Then
                ' The comparison ignores case. A name mismatch shows message 726 and stops before
                ' any key check.
                If UCase(CStr(.CR_RazaoSocial)) <> UCase(CStr(HSIS.NomeEmpresa)) Then
                    Call oErr.CR_ExibeErros(726, "", 16, "Inicialização", 1)
                    Exit Function
                End If

                PS_sChaveLicencaUso = ""

                'Sequência de montagem da Chave 3

                With CR_oLicencaUso
                    ' Key 3 is nine characters taken from fixed positions of the license string,
                    ' in a fixed order. If the string is shorter, Mid returns empty pieces and the
                    ' key comes out shorter.
                    PS_sChaveLicencaUso = Mid(.CR_Licenca, 11, 1) & Mid(.CR_Licenca, 10, 1) & Mid(.CR_Licenca, 14, 1)
                    PS_sChaveLicencaUso = PS_sChaveLicencaUso & Mid(.CR_Licenca, 17, 1) & Mid(.CR_Licenca, 12, 1) & Mid(.CR_Licenca, 15, 1)
                    PS_sChaveLicencaUso = PS_sChaveLicencaUso & Mid(.CR_Licenca, 18, 1) & Mid(.CR_Licenca, 13, 1) & Mid(.CR_Licenca, 16, 1)
                End With

                ' The first check validates the activation key against the company name joined to
                ' key 3 with "*@".
                If Not oLib.CR_f77ValidaChaveAtivacao(.CR_RazaoSocial & "*@" & PS_sChaveLicencaUso, 77, .CR_ChaveAtivacao) Then

                    ' After the fixed cutoff date this combined form is required. Until then a key
                    ' that validates against the company name alone is still accepted. DateDiff6
                    ' with "d" counts whole days, so rejection starts the day after the cutoff.
                    PS_dDataAliena = VB6Methods.CDate6(VB6Methods.Format6("31/07/2013", "dd/mm/yyyy", 0, 0))

                    If VB6VariantMethods.DateDiff6("d", PS_dDataAliena, Today, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                        Call oErr.CR_Msg(286, 16, "Seleção de Empresa (Ln)")
                        HSIS.NroChaveEmpresa = -1
                        Exit Function
                    End If

                    If Not oLib.CR_f77ValidaChaveAtivacao(.CR_RazaoSocial, 77, .CR_ChaveAtivacao) Then
                        Call oErr.CR_Msg(286, 16, "Seleção de Empresa (La)")
                        HSIS.NroChaveEmpresa = -1
                        Exit Function
                    End If

                    ' Both accepting paths store the company's activation key number.
                    HSIS.NroChaveEmpresa = .CR_ChaveAtivacao
                Else
                    HSIS.NroChaveEmpresa = .CR_ChaveAtivacao
                End If

            Else
                Exit Function
            End If
        End With

        ' The registry is touched only after the initialisation parameters load.
        If Not CR_f76LeParamInicializacao() Then Exit Function

        ' The key is built one level at a time: SOFTWARE\Mitadex\version\database model\company.
        ' Each missing level is created from its parent, which is reopened with write access.
        PS_oSubRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        PS_oAppRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\" & "Mitadex", True)
        If IsNothing(PS_oAppRootProc) Then
            Call CR_s77FechaChave(PS_oSubRootProc.CreateSubKey("Mitadex"))
        End If
        Call CR_s77FechaChave(PS_oAppRootProc)
        Call CR_s77FechaChave(PS_oSubRootProc)

        PS_oSubRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\" & "Mitadex", True)
        PS_oAppRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\" & "Mitadex\\" & HSIS.VERSAO, True)
        If IsNothing(PS_oAppRootProc) Then
            Call CR_s77FechaChave(PS_oSubRootProc.CreateSubKey(HSIS.VERSAO))
        End If
        Call CR_s77FechaChave(PS_oAppRootProc)
        Call CR_s77FechaChave(PS_oSubRootProc)

        PS_oSubRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\" & "Mitadex\\" & HSIS.VERSAO, True)
        PS_oAppRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\" & "Mitadex\\" & HSIS.VERSAO & "\\" & HSIS.BDModelo, True)
        If IsNothing(PS_oAppRootProc) Then
            Call CR_s77FechaChave(PS_oSubRootProc.CreateSubKey(HSIS.BDModelo))
        End If
        Call CR_s77FechaChave(PS_oAppRootProc)
        Call CR_s77FechaChave(PS_oSubRootProc)

        PS_oSubRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\" & "Mitadex\\" & HSIS.VERSAO & "\\" & HSIS.BDModelo, True)
        PS_oAppRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\" & "Mitadex\\" & HSIS.VERSAO & "\\" & HSIS.BDModelo & "\\" & HSIS.CodEmpresa, True)
        If IsNothing(PS_oAppRootProc) Then
            Call CR_s77FechaChave(PS_oSubRootProc.CreateSubKey(HSIS.CodEmpresa))
        End If
        Call CR_s77FechaChave(PS_oAppRootProc)
        Call CR_s77FechaChave(PS_oSubRootProc)

        ' The last level is reopened with write access to store today as dd/mm/yyyy under
        ' DataSelecao. It stays open until the exit label closes it.
        PS_oSubRootProc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\" & "Mitadex\\" & HSIS.VERSAO & "\\" & HSIS.BDModelo & "\\" & HSIS.CodEmpresa, True)
        If Not IsNothing(PS_oSubRootProc) Then
            PS_oSubRootProc.SetValue("DataSelecao", VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0))
        End If

        With oModObj
            .CR_CodEmpresa = HSIS.CodEmpresa
        End With

        oLogin.CR_CodEmpresa = HSIS.CodEmpresa
        ' The name is replaced by the output of CR_fQuoteEmpNome only after every check, so the
        ' comparison above used the value as given.
        HSIS.NomeEmpresa = oLib.CR_fQuoteEmpNome(HSIS.NomeEmpresa)
        CR_f77IniciaEmpresa = True
' Both key variables are closed here, which also covers keys still open when an error jumped to
' the handler.
CR_f77IniciaEmpresa_Fim:
        Call CR_s77FechaChave(PS_oAppRootProc)
        Call CR_s77FechaChave(PS_oSubRootProc)
        Exit Function

CR_f77IniciaEmpresa_Erro:
        ' Error 360 resumes at the next statement. Every other error is shown and ends the
        ' function with False.
        If Err.Number = 360 Then
            Resume Next
        End If

        retorno = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Seleção de Empresa", 0)
        Resume CR_f77IniciaEmpresa_Fim
    End Function

    ''' <summary>
    ''' Closing only a non-Nothing key lets callers pass the Nothing that OpenSubKey returns for a
    ''' missing key.
    ''' </summary>
    Private Sub CR_s77FechaChave(ByVal pChave As Microsoft.Win32.RegistryKey)
        If Not IsNothing(pChave) Then
            pChave.Close()
        End If
    End Sub

    ''' <summary>
    ''' Tests for a column by selecting it from the table. If the query runs, the column counts as
    ''' present even when the table has no rows. Any error, including a missing table or an unusable
    ''' connection, gives False without a message.
    ''' </summary>
    Public Function f77ExisteColunaTabela(pTabela As String, pColuna As String) As Boolean

        Dim SQL As String
        Dim TMPFAD As ADODB.Recordset
        Dim v As Boolean

        On Error GoTo f77ExisteColunaTabela_Erro

        SQL = ""

        SQL = "SELECT " & pColuna & " FROM " & pTabela
        TMPFAD = HSIS.BDConexao.Execute(SQL, , 0)
        v = True

f77ExisteColunaTabela_Fim:
        f77ExisteColunaTabela = v
        If Not TMPFAD Is Nothing Then
            TMPFAD.Close()
        End If
        TMPFAD = Nothing
        Exit Function

f77ExisteColunaTabela_Erro:
        v = False
        Resume f77ExisteColunaTabela_Fim
    End Function

#Region "Funções genéricas de consulta"

    ''' <summary>
    ''' Returns prtTituloCurso from the first row that joins external courses to the provider
    ''' portfolio on company, provider and course, for the company held in P_EmpPrest. No match
    ''' gives "". Single quotes in each value are doubled before being placed in the SQL.
    ''' </summary>
    Function f77BuscaTRNCursoExternoDenom(ByVal pCodPrestador As String, pCodCurso As String) As String
        Dim SQL As String
        Dim v As String
        Dim TMPFAD As ADODB.Recordset

        On Error GoTo f77BuscaTRNCursoExternoDenom_Erro

        v = ""

        SQL = "SELECT * FROM TRN_CURSO_EXTERNO, TRN_FORNECEDOR_PORTFOLIO"
        SQL = SQL & " WHERE "

        SQL = SQL & " creCodEmpresa = prtCodEmpresa "
        SQL = SQL & " AND creCodPrestador = prtCodPrestador "
        SQL = SQL & " AND creCodCursoExterno = prtCodCurso "

        SQL = SQL & " AND creCodEmpresa = '" & Replace(P_EmpPrest, "'", "''") & "'"
        SQL = SQL & " AND creCodPrestador = '" & Replace(pCodPrestador, "'", "''") & "'"
        SQL = SQL & " AND creCodCursoExterno = '" & Replace(pCodCurso, "'", "''") & "'"

        ' An error shows a message titled with this function's name and jumps to the cleanup, past
        ' the assignment of the return value.
        TMPFAD = HSIS.BDConexao.Execute(SQL, , 0)

        If Not TMPFAD.EOF Then
            v = "" & TMPFAD.Fields("prtTituloCurso").Value
        End If

        f77BuscaTRNCursoExternoDenom = v

f77BuscaTRNCursoExternoDenom_Fim:
        If Not TMPFAD Is Nothing Then
            TMPFAD.Close()
        End If
        TMPFAD = Nothing

        Exit Function

f77BuscaTRNCursoExternoDenom_Erro:

        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "f77BuscaTRNCursoExternoDenom", 0)
        Resume f77BuscaTRNCursoExternoDenom_Fim

    End Function

    ''' <summary>
    ''' The provider code is bound to the positional ? placeholder through CR_sAddParam, while the
    ''' company code from P_EmpPrest is inlined with doubled quotes. The command runs on the shared
    ''' connection, and no match returns "".
    ''' </summary>
    Function f77BuscaTRNFornecedorExternoDenom(ByVal pCodPrestador As String) As String
        Dim SQL As String
        Dim v As String
        Dim TMPFAD As ADODB.Recordset
        Dim cmd As New ADODB.Command

        On Error GoTo f77BuscaTRNFornecedorExternoDenom_Erro

        v = ""

        SQL = "SELECT * FROM TRN_FORNECEDOR"
        SQL = SQL & " WHERE "
        ' Returns frnRazaoSocial of the provider pCodPrestador for the company in P_EmpPrest.
        SQL = SQL & " frnCodEmpresa = '" & Replace(P_EmpPrest, "'", "''") & "'"
        SQL = SQL & " AND frnCodPrestador = ?"

        cmd.ActiveConnection = HSIS.BDConexao
        cmd.CommandText = SQL
        CR_sAddParam(cmd, pCodPrestador)
        TMPFAD = cmd.Execute()

        If Not TMPFAD.EOF Then
            v = "" & TMPFAD.Fields("frnRazaoSocial").Value
        End If

        f77BuscaTRNFornecedorExternoDenom = v

f77BuscaTRNFornecedorExternoDenom_Fim:
        If Not TMPFAD Is Nothing Then
            TMPFAD.Close()
        End If
        TMPFAD = Nothing

        Exit Function

f77BuscaTRNFornecedorExternoDenom_Erro:

        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "f77BuscaCursoExternoDenom", 0)
        Resume f77BuscaTRNFornecedorExternoDenom_Fim

    End Function

#End Region


#Region "Funções genéricas de tratamento de posição de telas e forms"

    ''' <summary>
    ''' Cascades forms. Mode 0 moves the shared offsets J_TPos and J_LPos down and right by 240 and
    ''' places pTela there; once the top passes 5460, both reset to 240, so a form at 5460 steps to
    ''' 5700 and wraps to 240. Any other mode steps both back by 240, clamped at 240, without moving
    ''' the form.
    ''' </summary>
    Public Sub CR_s77SetLeftPos(ByRef pTela As VB6Form, pModo As Short) ' 0-Incrementa posição / 1-Diminui posição
        If pModo = 0 Then
            J_TPos = J_TPos + 240
            J_LPos = J_LPos + 240

            If J_TPos > 5460 Then
                J_TPos = 240
                J_LPos = 240
            End If

            pTela.Top = J_TPos
            pTela.Left = J_LPos
        Else
            J_TPos = J_TPos - 240
            J_LPos = J_LPos - 240

            If J_TPos < 240 Then
                J_TPos = 240
                J_LPos = 240
            End If
        End If

    End Sub
#End Region

    '------------------------------------------------------------------------
    '----------- Rotinas que validar os dados do Sistema -------------------
    '------------------------------------------------------------------------
#Region "Validar os dados do Sistema"

    ''' <summary>
    ''' Finds an active user: the code must match SIS_USUARIO.Codigo and Situacao must not be 1. On
    ''' a match, rRetorno gets the stored code and the result is True. No match, or any error,
    ''' returns False with rRetorno empty and no message.
    ''' </summary>
    Public Function CR_fGetUsuarioSistema(ByVal pUserID As String, ByRef rRetorno As String) As Boolean

        On Error GoTo CR_fGetUsuarioSistema_Erro

        Dim PL_sSQL As String
        Dim PL_oTMPFAD As ADODB.Recordset
        Dim vRetorno As Boolean

        vRetorno = False
        rRetorno = ""

        PL_sSQL = "SELECT U.Codigo "
        PL_sSQL = PL_sSQL & " FROM  SIS_USUARIO U"
        PL_sSQL = PL_sSQL & " WHERE U.Codigo='" & Replace(pUserID, "'", "''") & "'"
        PL_sSQL = PL_sSQL & " AND U.Situacao <> 1"

        PL_oTMPFAD = HSIS.BDConexao.Execute(PL_sSQL, , 0)

        If Not PL_oTMPFAD.EOF Then
            rRetorno = "" & PL_oTMPFAD.Fields("Codigo").Value
            vRetorno = True
        Else
            rRetorno = ""
            vRetorno = False
        End If

CR_fGetUsuarioSistema_Fim:
        CR_fGetUsuarioSistema = vRetorno
        If Not PL_oTMPFAD Is Nothing Then
            PL_oTMPFAD.Close()
        End If
        PL_oTMPFAD = Nothing
        Exit Function

CR_fGetUsuarioSistema_Erro:
        Resume CR_fGetUsuarioSistema_Fim

    End Function

    ''' <summary>
    ''' Returns the workstation number for a login. When module option 9, 11 is "1", the number is
    ''' the hash of the user code and the station name is ignored. Otherwise a blank station name
    ''' shows error 306 and returns -1.
    ''' </summary>
    Public Function CR_f77GetIDEstacao(ByVal pCodUsuario As String, ByVal pEstacao As String) As Short

        On Error GoTo CR_f77GetIDEstacao_Erro

        Dim PL_RS As ADODB.Recordset
        Dim PL_SQL As String

        Dim PL_nIDEstacao As Short

        Dim pOpcao As String
        pOpcao = ""

        CR_f77GetIDEstacao = -1

        PL_SQL = ""

        PL_nIDEstacao = -1

        If oFAD.CR_fGetOpcaoModulo(9, 11, pOpcao) Then
            If pOpcao = "1" Then
                PL_nIDEstacao = CR_f77CalculaHashUsuario(pCodUsuario)
                CR_f77GetIDEstacao = PL_nIDEstacao
                Exit Function
            End If
        End If

        If Trim(pEstacao) = "" Then
            Call oErr.CR_ExibeErros(306, "", 16, "Login: GetIDEstacao", 0)
            Exit Function
        End If

        PL_SQL = "SELECT NomeEstacao, NroEstacao"
        PL_SQL = PL_SQL & " FROM SIS_ESTACAO_TRABALHO "
        PL_SQL = PL_SQL & " WHERE NomeEstacao='" & Replace(pEstacao, "'", "''") & "'"

        PL_RS = HSIS.BDConexao.Execute(PL_SQL, , 0)

        ' A known station name returns its stored number. An unknown name is registered with the
        ' next number, MAX plus 1, or 1 when the table is empty.
        If Not PL_RS.EOF Then
            PL_nIDEstacao = PL_RS.Fields("NroEstacao").Value
        Else
            PL_RS.Close()
            PL_RS = Nothing

            PL_SQL = "SELECT MAX(NroEstacao) as MWS"
            PL_SQL = PL_SQL & " FROM SIS_ESTACAO_TRABALHO "
            PL_RS = HSIS.BDConexao.Execute(PL_SQL, , 0)

            If Not IsDBNull(PL_RS.Fields("MWS").Value) Then
                PL_nIDEstacao = PL_RS.Fields("MWS").Value + 1
            Else
                PL_nIDEstacao = 1
            End If

            ' The INSERT names no columns, so it depends on the table having exactly the name and
            ' number columns, in that order.
            PL_SQL = "INSERT INTO SIS_ESTACAO_TRABALHO"
            PL_SQL = PL_SQL & " VALUES ('" & Replace(pEstacao, "'", "''") & "'," & PL_nIDEstacao & ")"
            HSIS.BDConexao.Execute(PL_SQL)

        End If

' After an error the exit still returns PL_nIDEstacao, which is -1 if the failure came before a
' number was found.
CR_f77GetIDEstacao_Fim:
        CR_f77GetIDEstacao = PL_nIDEstacao
        If Not PL_RS Is Nothing Then
            PL_RS.Close()
        End If
        PL_RS = Nothing
        Exit Function

CR_f77GetIDEstacao_Erro:
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Login: GetIDEstacao", 0)
        Resume CR_f77GetIDEstacao_Fim

    End Function

    ''' <summary>
    ''' Pads the code with "z" to 15 characters, then sums each character code minus 33, weighted by
    ''' its position from 1 to 15. For "AB": A gives 32×1 and B gives 33×2, and the thirteen z
    ''' characters give 89 times positions 3 to 15 (sum 117), so 32+66+10413 = 10511. An empty code
    ''' returns -1.
    ''' </summary>
    Private Function CR_f77CalculaHashUsuario(ByVal pUsrID As String) As Short
        Dim PH_iConta As Short
        Dim PH_iRet As Short
        Dim PH_sNomeUsr As String

        On Error GoTo CR_f77CalculaHashUsuario_Erro

        PH_sNomeUsr = ""

        If pUsrID = "" Then
            PH_iRet = -1
        Else

            ' Usa somente os 15 primeiros digitos do UsrID
            If VB6Methods.Len6(pUsrID) > 15 Then
                PH_sNomeUsr = Left(pUsrID, 15)
            Else
                PH_sNomeUsr = pUsrID & VB6Methods.String6(15 - VB6Methods.Len6(pUsrID), "z")
            End If

            PH_iRet = 0

            For PH_iConta = 1 To 15
                PH_iRet = PH_iRet + (Asc(Mid(PH_sNomeUsr, PH_iConta, 1)) - 33) * PH_iConta
                VB6Methods.DoEvents6()
            Next
        End If

CR_f77CalculaHashUsuario_Fim:
        CR_f77CalculaHashUsuario = PH_iRet
        Exit Function

CR_f77CalculaHashUsuario_Erro:
        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Login: Calcula Hash do Usuario", 0)
        Resume CR_f77CalculaHashUsuario_Fim

    End Function

#End Region


#Region "Funções Shell"
    Public Function ProcessTerminate(Optional ByVal lProcessID As Integer = 0) As Boolean
        'Synopsis:  Termina o processo que tem o ID passado
        'Argumentos: lProcessID - ProcessID do processo a ser terminado. Se não fornecido,
        '                          nenhum processo é terminado
        'Retornos:    Em caso de sucesso, True
        'Resumo:
        '            Isso é considerado um "chute" no processo relevante. é fornecido para o caso de um application ter o foco e não aceita
        '            fechar normalmente. Em caso algum, isso deve ser usado para fechar aplicações
        '            normalmente.
        Dim lProcessHandle As Integer
        Dim lExitCode As Integer

        ' Errors from the Win32 calls are ignored. A zero ID or a zero handle from OpenProcess
        ' skips termination and returns False.
        On Error Resume Next
        Const PROCESS_TERMINATE As Integer = 1

        If lProcessID Then
            ' Access right 1 asks only for terminate permission. The handle is closed after the
            ' attempt whether or not it succeeded.
            lProcessHandle = OpenProcess(PROCESS_TERMINATE, 0, lProcessID)
            If lProcessHandle Then
                ProcessTerminate = TerminateProcess(lProcessHandle, lExitCode)
                CloseHandle(lProcessHandle)
            End If
        End If
    End Function
#End Region

#Region "Funções genéricas de tratamento de dados em XML "

    ''' <summary>
    ''' Any string IsDate6 accepts becomes yyyy-mm-dd; anything else returns "".
    ''' </summary>
    Function ESO_Valida_Data(ByVal pData As String) As String

        Dim xRet As String = VB6VariantMethods.Empty6
        If VB6Methods.IsDate6(pData) = True Then
            xRet = VB6Methods.Format6(pData, "yyyy-mm-dd", 0, 0)
        Else
            xRet = ""
        End If
        Return xRet
    End Function

    ''' <summary>
    ''' Treats the value as decimal hours and returns HHmm. The text formatted as 00.00 gives the
    ''' hour from its first two characters and the minutes from its last two, read as hundredths of
    ''' an hour. For 8.5, "08.50" gives "08" and 50/100×60 = 30, so the result is "0830".
    ''' </summary>
    Function ESO_Converte_Hora(ByVal pHora As Object) As String
        Dim vRetHoraF As String
        Dim vRetMinutoF As String
        Dim vRetHora As String


        vRetHoraF = Microsoft.VisualBasic.Left(VB6Methods.Format6(pHora, "00.00", 0, 0), 2)
        vRetMinutoF = VB6Methods.Format6(((Val(Microsoft.VisualBasic.Right(VB6Methods.Format6(pHora, "00.00", 0, 0), 2))) / 100) * 60, "00", 0, 0)
        vRetHora = vRetHoraF & vRetMinutoF

        Return vRetHora
    End Function

    ''' <summary>
    ''' Cuts the text to pTamanhoCampo and escapes the five XML special characters. If escaping
    ''' makes it longer than the limit, the loop shortens the original until the escaped form fits.
    ''' The result is trimmed, so it can end up shorter than the limit.
    ''' </summary>
    Function ESO_Valida_Texto(ByVal ptexto As String, ByVal pTamanhoCampo As Integer) As String

        Dim vTamTele As Integer
        Dim vQtdACortar As Integer
        Dim vResultado As String

        vResultado = ptexto
        vTamTele = VB6Methods.Len6(vResultado)
        If vTamTele > pTamanhoCampo Then
            ptexto = Microsoft.VisualBasic.Left(ptexto, pTamanhoCampo)
        End If

        ' The ampersand is replaced first, so the ampersands the later entities introduce are not
        ' escaped a second time.
        ptexto = Replace(ptexto, "&", "&amp;")
        ptexto = Replace(ptexto, ">", "&gt;")
        ptexto = Replace(ptexto, "<", "&lt;")
        ptexto = Replace(ptexto, "'", "&#39;")
        ptexto = Replace(ptexto, """", "&quot;")


        vTamTele = VB6Methods.Len6(ptexto)
        vQtdACortar = 0
        Do While vTamTele > pTamanhoCampo
            ' Escaping can push the text past the field size. The original is then cut by the
            ' overflow and escaped again, so entities are never split. For example, with a limit
            ' of 10, "AB&CDEFGHI" escapes to 14 characters. Cutting the original to 6 gives
            ' "AB&CDE", which escapes to "AB&amp;CDE", exactly 10 characters.
            vQtdACortar = vQtdACortar + vTamTele - pTamanhoCampo


            ' Math.Max keeps the cut length from going negative when the overflow exceeds the
            ' limit; in that case the text becomes "".
            ptexto = Microsoft.VisualBasic.Left(vResultado, Math.Max(pTamanhoCampo - vQtdACortar, 0))

            ptexto = Replace(ptexto, "&", "&amp;")
            ptexto = Replace(ptexto, ">", "&gt;")
            ptexto = Replace(ptexto, "<", "&lt;")
            ptexto = Replace(ptexto, "'", "&#39;")
            ptexto = Replace(ptexto, """", "&quot;")

            vTamTele = VB6Methods.Len6(ptexto)
        Loop


        Return Trim(ptexto)

    End Function

    ''' <summary>
    ''' Removes parentheses, hyphens, spaces and dots, so "(12) 345-6.7" becomes "1234567". Every
    ''' other character is kept.
    ''' </summary>
    Function ESO_Valida_Fone(ByVal pFone As String) As String
        pFone = Replace(pFone, "(", "")
        pFone = Replace(pFone, ")", "")
        pFone = Replace(pFone, "-", "")
        pFone = Replace(pFone, " ", "")
        pFone = Replace(pFone, ".", "")
        Return pFone
    End Function


    ''' <summary>
    ''' Truncates the value to plNrCasasDecimais places through CR_fTrunca, then formats it with a
    ''' thousands-grouped mask that shows negatives in parentheses. From three decimals up, the mask
    ''' fixes two places and makes the rest optional (#). A count outside 0 to 10 leaves the mask
    ''' empty.
    ''' </summary>
    Function ESO_Valida_Valor(ByVal plValor As String, Optional ByVal plNrCasasDecimais As Integer = 0) As String
        Dim vMaskString As String = ""

        If Not IsDBNull(plValor) Then

            plValor = oLib.CR_fTrunca(plValor, plNrCasasDecimais)

            ' The integer is compared with string labels. Under Option Strict Off they are
            ' converted, so 2 matches "2".
            Select Case plNrCasasDecimais
                Case "0"
                    vMaskString = "#,##0;(#,##0)"
                Case "1"
                    vMaskString = "#,##0.0;(#,##0.0)"
                Case "2"
                    vMaskString = "#,##0.00;(#,##0.00)"
                Case "3"
                    vMaskString = "#,##0.00#;(#,##0.00#)"
                Case "4"
                    vMaskString = "#,##0.00##;(#,##0.00##)"
                Case "5"
                    vMaskString = "#,##0.00###;(#,##0.00###)"
                Case "6"
                    vMaskString = "#,##0.00####;(#,##0.00####)"
                Case "7"
                    vMaskString = "#,##0.00#####;(#,##0.00#####)"
                Case "8"
                    vMaskString = "#,##0.00######;(#,##0.00######)"
                Case "9"
                    vMaskString = "#,##0.00#######;(#,##0.00#######)"
                Case "10"
                    vMaskString = "#,##0.00########;(#,##0.00########)"
            End Select

            plValor = Replace(plValor, ".", "")

            Return VB6Methods.Format6(plValor, vMaskString, 0, 0)

        End If

    End Function

#End Region

End Module
