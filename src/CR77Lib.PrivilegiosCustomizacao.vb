' Support routines for payroll screens: translating sheet character codes between numbers and
' labels, saving and reloading the current calculation parameters (the PC_ globals) in a
' current-user registry key, privilege and restriction checks handed to oSegMgr, license
' validation through oLicMgr, and launching and closing external customization programs.
' CR_sSetIniParamCalc writes the key tree that CR_sGetIniParamCalc reads, so both depend on
' HSIS.VERSAO, HSIS.BDModelo and HSIS.CodEmpresa holding the same values at both times.
' CR_s77ExecutaCustomizacao records each launched title in CR_vCustom and its process ID in
' vIDCustomizados, and CR_s77FechaCustomizacoes later walks both lists to close them. Most
' failures are shown through oErr.CR_ExibeErros and turned into a return value rather than
' rethrown.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Win32
Imports System.Reflection
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Imports VBLibrary.VB6VariantMethods
Imports VisualBasic6_Support

Partial Module CR77Lib
	
    ''' <summary>
    ''' For tipo 1, 3, 4, 5 or 6, code 0 gives "Normal" and any other code "Compl."; for tipo 2,
    ''' code 3 gives "Normal" and any other "Colet.". Any other tipo matches no case, so the
    ''' function returns Nothing.
    ''' </summary>
    Public Function CR_fCaracFolhaLit(ByVal pCarac As Short, ByVal pTipo As Short) As String
        Select Case pTipo
            Case 1, 3, 4, 5, 6
                If pCarac = 0 Then
                    CR_fCaracFolhaLit = "Normal"
                Else
                    CR_fCaracFolhaLit = "Compl."
                End If
            Case 2
                If pCarac = 3 Then
                    CR_fCaracFolhaLit = "Normal"
                Else
                    CR_fCaracFolhaLit = "Colet."
                End If
        End Select
    End Function

    ''' <summary>
    ''' Reverse of CR_fCaracFolhaLit, where any label other than "Normal" counts as the non-normal
    ''' code. Tipo 6 is not listed here, so it falls to Case Else: ("Compl.", 6) returns 0, while
    ''' ("Compl.", 1) returns 1 and ("Compl.", 2) returns 4.
    ''' </summary>
    Public Function CR_fCaracFolhaNum(ByVal pCarac As String, ByVal pTipo As Short) As Short
        Select Case pTipo
            Case 1, 3, 4, 5
                If pCarac = "Normal" Then
                    CR_fCaracFolhaNum = 0
                Else
                    CR_fCaracFolhaNum = 1
                End If
            Case 2
                If pCarac = "Normal" Then
                    CR_fCaracFolhaNum = 3
                Else
                    CR_fCaracFolhaNum = 4
                End If
            Case Else
                CR_fCaracFolhaNum = 0
        End Select
    End Function

    ''' <summary>
    ''' Returns False only when the key exists but DataSelecao is empty. When the key cannot be
    ''' opened it returns True and every PC_ global keeps its previous value.
    ''' </summary>
    Public Function CR_sGetIniParamCalc() As Boolean
        ' Any failing read or conversion is skipped and execution continues with the next value,
        ' so one bad entry does not stop the rest from loading.
        On Error Resume Next
        Dim sData As String = ""
        Dim rkRoot As RegistryKey
        CR_sGetIniParamCalc = True

        rkRoot = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex\\" & HSIS.VERSAO & "\\" & HSIS.BDModelo & "\\" & HSIS.CodEmpresa, True)
        If Not IsNothing(rkRoot) Then
            sData = rkRoot.GetValue("DataSelecao")
            ' CR_sSetIniParamCalc always stamps DataSelecao, so an empty value here means no
            ' parameters were saved for this company.
            If sData = "" Then
                rkRoot.Close()
                Return False
            End If
            sData = rkRoot.GetValue("Competencia")
            PC_lCompetencia = Val(sData)
            sData = rkRoot.GetValue("TipoDeFolha")
            PC_sTpFolha = sData
            sData = rkRoot.GetValue("NomeFolha")
            PC_sNomeFolha = sData
            sData = rkRoot.GetValue("TipoDeFolhaAprop")
            PC_sTpFolApr = sData
            sData = rkRoot.GetValue("FolhaComplementar")
            PC_iFolhaComplem = Val(sData)
            sData = rkRoot.GetValue("DataInicioVigencia")
            PC_dDtIniVig = sData
            sData = rkRoot.GetValue("DataFinalVigencia")
            PC_dDtFimVig = sData
            sData = rkRoot.GetValue("DataPagamento")
            PC_dDtPagto = sData
            sData = rkRoot.GetValue("DataInicioVigOrig")
            PC_dDtIniVigOrig = sData
            sData = rkRoot.GetValue("Validade")
            PC_iValidade = Val(sData)

            sData = rkRoot.GetValue("Filial")
            ' Filial is saved zero-padded; Val drops the padding, so "0012" becomes 12.
            I_iNroFilial = Val(sData)

            sData = rkRoot.GetValue("TipoInterno")
            PC_iTipoFlCalc = Val(sData)

            sData = rkRoot.GetValue("Status")
            PC_fFolhaFechada = (CBool(Val(sData) = 1))
            rkRoot.Close()

        End If
    End Function

    ''' <summary>
    ''' The mask is saved, cleared, the text emptied with no mask active, and then the same mask is
    ''' restored, so the box ends empty but keeps its input format.
    ''' </summary>
    Public Sub CR_sLimpaMaskEdit(ByRef pObj As VBLibrary.VB6MaskEdBox)
        Dim sType As String = ""

        sType = pObj.Mask
        pObj.Mask = ""
        pObj.Text = ""
        pObj.Mask = sType

    End Sub

    ''' <summary>
    ''' Does nothing while PC_dDtIniVig is empty. Otherwise it walks the path vendor key, VERSAO,
    ''' BDModelo, CodEmpresa under HKEY_CURRENT_USER\SOFTWARE, creating each missing level, then
    ''' writes every parameter as a string value.
    ''' </summary>
    Public Sub CR_sSetIniParamCalc()
        Dim rkRoot As RegistryKey
        If PC_dDtIniVig <> "" Then

            rkRoot = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex", True)
            If IsNothing(rkRoot) Then
                rkRoot = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                rkRoot.CreateSubKey("Mitadex")
            End If

            ' The key returned by CreateSubKey is discarded, so each level is opened again with
            ' write access before the next step goes down from it.
            rkRoot = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex\\" & HSIS.VERSAO, True)
            If IsNothing(rkRoot) Then
                rkRoot = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex", True)
                rkRoot.CreateSubKey(HSIS.VERSAO)
            End If

            rkRoot = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex\\" & HSIS.VERSAO, True)
            If Not IsNothing(rkRoot) Then
                rkRoot = rkRoot.OpenSubKey(HSIS.BDModelo, True)

                If IsNothing(rkRoot) Then
                    rkRoot = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex\\" & HSIS.VERSAO, True)
                    rkRoot.CreateSubKey(HSIS.BDModelo)

                    rkRoot = rkRoot.OpenSubKey(HSIS.BDModelo, True)
                End If

                rkRoot = rkRoot.OpenSubKey(HSIS.CodEmpresa, True)
                If IsNothing(rkRoot) Then
                    rkRoot = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex\\" & HSIS.VERSAO & "\\" & HSIS.BDModelo, True)
                    rkRoot.CreateSubKey(HSIS.CodEmpresa)

                    rkRoot = rkRoot.OpenSubKey(HSIS.CodEmpresa, True)
                End If
                If Not IsNothing(rkRoot) Then
                    ' Today's date written here is what the reader tests to decide whether saved
                    ' parameters exist.
                    rkRoot.SetValue("DataSelecao", Format6(Today, "dd/mm/yyyy", 0, 0))
                    rkRoot.SetValue("Competencia", Trim(Str6(PC_lCompetencia)))
                    rkRoot.SetValue("TipoDeFolha", PC_sTpFolha)
                    rkRoot.SetValue("NomeFolha", PC_sNomeFolha)
                    rkRoot.SetValue("TipoDeFolhaAprop", PC_sTpFolApr)
                    rkRoot.SetValue("FolhaComplementar", Trim(Str6(PC_iFolhaComplem)))
                    rkRoot.SetValue("DataInicioVigencia", PC_dDtIniVig)
                    rkRoot.SetValue("DataFinalVigencia", PC_dDtFimVig)
                    rkRoot.SetValue("DataPagamento", PC_dDtPagto)
                    rkRoot.SetValue("DataInicioVigOrig", PC_dDtIniVigOrig)
                    rkRoot.SetValue("Validade", Trim(Str6(PC_iValidade)))

                    ' The branch number goes through oLib.CR_fAjustaDireita with width 4 and fill
                    ' "0", e.g. 12 is stored as "0012".
                    rkRoot.SetValue("Filial", Trim(oLib.CR_fAjustaDireita(CStr(I_iNroFilial), 4, "0")))

                    rkRoot.SetValue("TipoInterno", CStr(PC_iTipoFlCalc))
                    rkRoot.SetValue("Status", If(PC_fFolhaFechada, "1", "0"))
                    rkRoot.Close()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the privilege string that CRSegMgr80.Usuario.TemAcesso gives for the current user
    ''' and resource. A user whose level is 0 gets "" with no lookup. A blank resource code (after
    ''' error 403 is shown), an empty privilege or any runtime error all yield "**". pModulo does
    ''' not affect the result.
    ''' </summary>
    Public Function CR_f76BuscaPrivilegios(ByVal pModulo As Short, ByVal pCdRec As String, Optional ByVal pQuieto As Short = 0) As String
        On Error GoTo L1
        Dim sPriv As String = ""
        Dim oUser As New CRSegMgr80.Usuario
        Dim Ret As Short

        CR_f76BuscaPrivilegios = ""

        If HSIS.UsrNivel = 0 Then
            Exit Function
        End If

        If Trim(pCdRec) = "" Then
            Ret = oErr.CR_ExibeErros(403, "", 16, "Busca Privilégios", 1)
            CR_f76BuscaPrivilegios = "**"
            Exit Function
        End If

        If IsMissing6(pQuieto) Then
            pQuieto = 0
        End If

        sPriv = oUser.TemAcesso(HSIS.UsrNome, pCdRec)

        If sPriv = "" Then
            CR_f76BuscaPrivilegios = "**"
        Else
            CR_f76BuscaPrivilegios = sPriv
        End If

L0:
        Exit Function

L1:
        Ret = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Privilégios", 0)
        CR_f76BuscaPrivilegios = "**"
        Resume L0

    End Function

    ''' <summary>
    ''' Both restriction helpers pass their arguments straight to oSegMgr and return its string
    ''' unchanged.
    ''' </summary>
    Public Function CR_GetSqlAplRestricao(ByVal pEmp As String, ByVal pTxFilial As String, ByVal pTxLotacao As String, ByVal pTipo As crEnumTipoRestricao) As String

        CR_GetSqlAplRestricao = oSegMgr.CR_GetSqlAplRestricao(pEmp, pTxFilial, pTxLotacao, pTipo)

    End Function

    Public Function CR_GetSqlRelRestricao(ByVal pEmp As String, ByVal pTxFilial As String, ByVal pTxLotacao As String, ByVal pTipo As crEnumTipoRestricao) As String

        CR_GetSqlRelRestricao = oSegMgr.CR_GetSqlRelRestricao(pEmp, pTxFilial, pTxLotacao, pTipo)

    End Function

    ''' <summary>
    ''' When oSegMgr rejects pOper for pUsrPriv, message 470 is shown, captioned with the privilege
    ''' name, unless pQuieto is exactly 1; with the default 0 the message always appears.
    ''' </summary>
    Public Function CR_f76ChecaUsrPriv(ByVal pUsrPriv As String, ByVal pOper As CRSegMgr80.crEnumPrivilegios, Optional ByVal pQuieto As Short = 0) As Boolean
        Dim Ret As Short

        With oSegMgr
            If Not .CR_ValidaPrivilegioUsuario(pUsrPriv, pOper) Then
                CR_f76ChecaUsrPriv = False
                If pQuieto <> 1 Then
                    Ret = oErr.CR_ExibeErros(470, "", 16, .CR_NomePrivilegio(pOper), 1)
                End If
            Else
                CR_f76ChecaUsrPriv = True
            End If

        End With
    End Function

    ''' <summary>
    ''' oSegMgr reports access as a status code: 0 means allowed and becomes True, any other value
    ''' becomes False. CR_GetAcessoTipoPessoa maps its code the same way.
    ''' </summary>
    Public Function CR_GetAcessoLotacao(ByVal pEmp As String, ByVal pTxFilial As String, ByVal pTxLotacao As String, ByVal pTipo As crEnumTipoRestricao) As Boolean

        If oSegMgr.CR_GetAcesso(pEmp, pTxFilial, pTxLotacao, pTipo) = 0 Then
            CR_GetAcessoLotacao = True
        Else
            CR_GetAcessoLotacao = False
        End If

    End Function

    Public Function CR_GetAcessoTipoPessoa(ByVal pTipoPessoa As String, ByVal pTipo As crEnumTipoRestricao) As Boolean

        If oSegMgr.CR_GetAcessoTipoPessoa(pTipoPessoa, pTipo) = 0 Then
            CR_GetAcessoTipoPessoa = True
        Else
            CR_GetAcessoTipoPessoa = False
        End If

    End Function

    ''' <summary>
    ''' Puts the executable's size and timestamp in HSIS.DadosPrograma and checks them against the
    ''' stored o76VersaoPrograma record. A customized install or a missing file skips all of this
    ''' and returns True with DadosPrograma empty. On a mismatch the user is asked; only a return of
    ''' 6 (the Yes result of VB message boxes) continues, otherwise False is returned without
    ''' saving. Retorno 2 ends without saving; other results save the new size, date and version.
    ''' </summary>
    Public Function CR_f76GetDadosPrograma(ByVal pPath As String, ByVal pProgEXE As String) As Boolean
        On Error GoTo L3
        Dim sDataHora As String = ""
        Dim sHora As String = ""
        Dim lTamanho As Integer
        Dim sDatPrg As String = ""
        Dim oVerPrg As o76VersaoPrograma
        Dim sTamPrg As String = ""

        oVerPrg = New o76VersaoPrograma
        CR_f76GetDadosPrograma = True

        HSIS.DadosPrograma = ""

        If Not HSIS.Custom Then
            If Dir6(pPath & "\" & pProgEXE & ".exe", FileAttribute.Normal) <> "" Then
                sDataHora = Format6(FileDateTime6(pPath & "\" & pProgEXE & ".exe"), "dd/mm/yyyy hh:mm:ss", 0, 0)

                lTamanho = FileLen(pPath & "\" & pProgEXE & ".exe")
                sTamPrg = Format6(lTamanho, "#,##0", 0, 0)

                ' The parts are joined with no separator, e.g. Major 1, Minor 2, Revision 15 gives
                ' "1215".
                sDatPrg = App6.Major & App6.Minor & App6.Revision

                HSIS.DadosPrograma = sTamPrg & " - " & sDataHora

                With oVerPrg
                    SetaConexao(.BD)
                    ' The lookup key is the first eight characters of the program name, so longer
                    ' names sharing a prefix share one record.
                    .NomePrograma = Left(pProgEXE, 8)
                    .MontaSet()

                    If .Retorno = 0 Then
                        sHora = Left(.DataHora, 10)
                        ' Only the dd/mm/yyyy part is compared, so a rebuild on the same day with
                        ' the same size raises no prompt.
                        If (Left(sDataHora, 10) <> sHora) Or (lTamanho <> .Tamanho) Then
                            If oErr.CR_Msg(573, 36, "Alerta") <> 6 Then
                                CR_f76GetDadosPrograma = False
                                GoTo L2
                            End If
                        End If
                    ElseIf .Retorno = 2 Then
                        GoTo L2
                    End If
                    .Tamanho = lTamanho
                    .DataHora = sDataHora
                    .VERSAO = sDatPrg
                    .Salva()
                End With
            End If
        End If

L2:
        oVerPrg = Nothing
        Exit Function

L3:
        ' Error 53 (file not found) ends quietly with the result still True; any other error is
        ' shown and returns False.
        If Err.Number = 53 Then
            Resume L2
        End If

        Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca dados do Programa", 0)
        HSIS.DadosPrograma = ""

        CR_f76GetDadosPrograma = False

        Resume L2

    End Function

    Public Function CR_f76ExisteModulo(ByVal pNroModulo As Short) As String

        ' The Dir6 result is the file name when the module's executable exists under the root
        ' directory, and an empty string when it does not.
        CR_f76ExisteModulo = Dir6(HSIS.DiretorioRoot & CR_vModulo(pNroModulo).Exec, FileAttribute.Normal)

    End Function

    Public Sub CR_sResetProgresso()
        On Error Resume Next

        oProgresso.CR_Termina()

    End Sub

    ''' <summary>
    ''' Mode 0 shows the static message, returns the thread from CR_ShowStaticMsg and then blocks
    ''' the caller for one second; any other mode hides the message and returns Nothing. Errors are
    ''' ignored.
    ''' </summary>
    <STAThread>
    Public Function CR_sExibeMsg(ByVal pModo As Short, Optional ByVal pMsg As String = "") As System.Threading.Thread
        On Error Resume Next
        With oErr
            If pModo = 0 Then
                CR_sExibeMsg = .CR_ShowStaticMsg(pMsg)
                Threading.Thread.Sleep(1000)
            Else
                .CR_HideStaticMsg("")
                CR_sExibeMsg = Nothing
            End If

        End With

    End Function

    ''' <summary>
    ''' Returns 0 when Vigencia is not a date, when CR_f76GetValorNivel returns False, or after
    ''' showing an error; otherwise it returns the value the lookup left in dSalario.
    ''' </summary>
    Public Function CR_f76GetSalario(ByVal IC As TD_InfoCargo) As Double
        Dim dSalario As Double
        On Error GoTo L1
        Dim dValor As Double = 0

        CR_f76GetSalario = 0

        If Not IsDate6(IC.Vigencia) Then
            Exit Function
        End If

        With IC
            If oModObj.CR_f76GetValorNivel(IC.Grupo, IC.tabela, IC.Vigencia, IC.Classe, IC.Nivel, dSalario, 0, "") Then
                dValor = dSalario
            End If
        End With

        CR_f76GetSalario = dValor

L0:
        Exit Function

L1:
        Dim Ret As Short
        Ret = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Nível Salarial", 0)
        Resume L0

    End Function

    ''' <summary>
    ''' Loads and decodes the license, then works in one of two modes. With pNroModulo &gt; 0 it
    ''' checks only that module: when pNroChaveModKey &gt; 0 the key must equal Int(iLicenca /
    ''' module + key), e.g. 100 / 3 + 3 = 36.33 gives 36, which must match iChave; it then returns
    ''' True. With no module it stores the current module's key in HSIS, checks it outside the IDE,
    ''' and on first login asks oLicMgr to validate station and headcount.
    ''' </summary>
    Public Function CR_f77VerificaLicenca(Optional ByVal pNroModulo As Long = 0, Optional ByVal pNroChaveModKey As Long = 0) As Boolean
        Dim iChave As Integer
        On Error GoTo L2
        Dim iLicenca As Integer

        CR_oLicencaUso = New CRLicMgr80.CRLicencaUso

        CR_f77VerificaLicenca = False

        With oLicMgr
            .CR_BDClasse = HSIS.BDClasse
            SetaConexao(.CR_BDConexao)

            CR_oLicencaUso = oLicMgr.CR_BuscaLicenca()
            CR_oLicencaUso.CR_Decodifica(CR_oLicencaUso.CR_Licenca)

            If pNroModulo > 0 Then
                iChave = .CR_ModuloLiberado(pNroModulo)
            Else
                HSIS.NroChaveModulo = .CR_ModuloLiberado(HSIS.NroModulo)
            End If

            ' The first eight characters of the license string, converted by
            ' oLib.CR_fCHex2Decimal, give the iLicenca value used by both key formulas.
            iLicenca = oLib.CR_fCHex2Decimal(Left(CR_oLicencaUso.CR_Licenca, 8))

            HSIS.NroPessoasCadastradas = .CR_PessoasCadastradas()
            HSIS.NroPessoasContratadas = CR_oLicencaUso.CR_NroColaboradores
            HSIS.TipoLicenca = CR_oLicencaUso.CR_Modo

        End With

        If pNroModulo > 0 Then
            If pNroChaveModKey > 0 Then
                If Int(iLicenca / pNroModulo + pNroChaveModKey) <> iChave Then
                    Exit Function
                End If
            End If
            GoTo L0
        End If

        If Not InIDE() Then
            'Aplicativo Compilado
            If HSIS.NroChaveModKey > 0 Then
                ' A key of 0 for the current module stops startup with error 1039 and returns
                ' False.
                If HSIS.NroChaveModulo = 0 Then
                    oErr.CR_ExibeErros(1039, "", 16, "Inicialização", 1)
                    Exit Function
                End If
                If Int(iLicenca / HSIS.NroModulo + HSIS.NroChaveModKey) <> HSIS.NroChaveModulo Then
                    oErr.CR_ExibeErros(1040, "", 16, "Inicialização: Chave = " & HSIS.NroChaveModulo, 1)
                    Exit Function
                End If
            End If
        End If

L0:
        ' Module-specific checks return here, so they never reach the first-login headcount and
        ' station validation.
        If pNroModulo > 0 Then
            CR_f77VerificaLicenca = True
            Exit Function
        End If

        If Not InIDE() Then
            'Aplicativo Compilado
            If HSIS.PrimeiroLogin Then
                If Not oLicMgr.CR_VerificaLicenca(HSIS.NroPessoasCadastradas, HSIS.NroEstacao, CR_oLicencaUso) Then Exit Function
            End If
        End If

        CR_f77VerificaLicenca = True

L1:

        Exit Function

L2:
        Call CR_s77ExibeMsg(Err, "Valida Licença")
        ' Error 1052 and any error while running in the IDE still return True; other errors return
        ' False after the message is shown.
        If Err.Number = 1052 Then
            CR_f77VerificaLicenca = True
        ElseIf InIDE() Then
            CR_f77VerificaLicenca = True
        Else
            CR_f77VerificaLicenca = False
        End If

        Resume L1
        Resume

    End Function

    ''' <summary>
    ''' True when at least one MATRICULA_EXTERNA row for the person has mteCandidato 0 and
    ''' mteUltSituacao other than '3'.
    ''' </summary>
    Public Function CR_f77VerificaSeColabAtivo(ByVal pCodPessoa As Integer) As Boolean
        Dim SQL As String = ""
        Dim rsRs As ADODB.Recordset

        CR_f77VerificaSeColabAtivo = False

        SQL = "SELECT mteCodPessoa FROM MATRICULA_EXTERNA"
        SQL = SQL & " WHERE mteCandidato = 0 AND mteUltSituacao <> '3'"
        SQL = SQL & " AND mteCodPessoa = " & pCodPessoa
        rsRs = HSIS.BDConexao.Execute(SQL, , 0)

        If Not rsRs.EOF Then
            CR_f77VerificaSeColabAtivo = True
        End If

        If Not rsRs Is Nothing Then rsRs.Close()
        rsRs = Nothing

    End Function

    Public Function CR_f77PessoasCadastradas() As Integer
        Dim SQL As String = ""
        Dim rsRs As ADODB.Recordset

        SQL = "SELECT Count(mteCodPessoa) as NP FROM MATRICULA_EXTERNA"
        SQL = SQL & " WHERE mteCandidato = 0 AND mteUltSituacao <> '3'"
        rsRs = HSIS.BDConexao.Execute(SQL, , 0)

        If Not rsRs.EOF Then
            ' Concatenating with 0 turns a NULL count into "0"; otherwise a value such as 42
            ' becomes "042", converted back to 42. With no row the result stays 0.
            CR_f77PessoasCadastradas = 0 & rsRs.Fields.Item("NP").Value
        End If

        If Not rsRs Is Nothing Then rsRs.Close()
        rsRs = Nothing

    End Function

    ''' <summary>
    ''' Looks up the customization for module and identifier; on success it records the title at
    ''' CR_iCustPtr, advances the pointer, launches the program and stores the returned process ID.
    ''' A blank identifier does nothing; a failed lookup shows message 254 and launches nothing.
    ''' </summary>
    Public Sub CR_s77ExecutaCustomizacao(ByVal pModulo As Short, ByVal pIdent As String)
        Dim Ret As Integer
        On Error GoTo L2
        Dim sExec As String = ""
        Dim sParam As String = ""
        Dim sTit As String = ""

        If Trim(pIdent) = "" Then
            Exit Sub
        End If

        ' The array is grown so index CR_iCustPtr exists before the title is stored there.
        ReDim Preserve CR_vCustom(CR_iCustPtr)

        Screen6.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        With oCustomMgr
            .CR_NroModulo = pModulo
            .CR_Identificacao = pIdent
            .CR_BuscaCustomizacao(False)

            If .CR_Retorno = 0 Then
                sTit = .CR_Titulo
                sExec = .CR_Executavel
                CR_vCustom(CR_iCustPtr) = sTit

                If .CR_LinhaComando = "" Then
                    sParam = ""
                Else
                    sParam = " " & .CR_LinhaComando
                End If
                CR_iCustPtr = CR_iCustPtr + 1
            Else
                Ret = oErr.CR_Msg(254, 16, "Execução")
                GoTo L1
            End If

        End With

        Ret = sAbreCustom(sTit, sExec, sParam)

        DoEvents6()

        ' A 0 in slot 0 marks an empty list, so the first ID overwrites it instead of appending:
        ' {0} becomes {1234}, then {1234, 5678}. A failed launch returns 0 and is stored like any
        ' ID.
        If vIDCustomizados(0) = 0 Then
            vIDCustomizados(UBound6(vIDCustomizados, 1)) = Ret
        Else
            ReDim Preserve vIDCustomizados(UBound6(vIDCustomizados, 1) + 1)
            vIDCustomizados(UBound6(vIDCustomizados, 1)) = Ret
        End If

L1:
        ' Every exit path, including errors, passes here so the hourglass pointer is always reset.
        Screen6.MousePointer = VBRUN.MousePointerConstants.vbDefault
        Exit Sub

L2:
        ' Errors 53 and 76 (file or path not found) show a plain message naming the option and
        ' program instead of the generic error box.
        If Err.Number = 53 Or Err.Number = 76 Then
            MsgBox6("Opção: " & sTit & vbCrLf & "Programa '" & sExec & "' não responde!", MsgBoxStyle.Information, "Execução de Programa")
        Else
            Ret = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Execução de Programa", 0)
        End If

        Resume L1

    End Sub

    ''' <summary>
    ''' Passes the active connection's data source, station, user ID and level, each after " /",
    ''' followed by param, which already begins with a space when present. Returns the new process
    ''' ID, or 0 when starting fails and the exception is shown.
    ''' </summary>
    Private Function sAbreCustom(ByVal Tit As String, ByVal EXE As String, ByVal param As String) As Integer

        Try
            Dim oConexao As ADODB.Connection = oConexaoAtiva
            Dim sParams As String
            Dim arrPath() As String
            Dim psi As Diagnostics.ProcessStartInfo

            sParams = " /" & HConexLoginAtivo.FonteDados
            sParams = sParams & " /" & HConexLoginAtivo.NroEstacao
            sParams = sParams & " /" & HConexLoginAtivo.UserID
            sParams = sParams & " /" & HConexLoginAtivo.UsrNivel
            sParams = sParams & " " & param

            arrPath = EXE.Split("\")
            ' A name with no backslash is resolved under HSIS.DiretorioRoot\Bin; the Replace
            ' collapses the doubled separator when the root ends with "\", e.g. "C:\App\" gives
            ' "C:\App\Bin\".
            If UBound(arrPath) = 0 Then
                psi = New Diagnostics.ProcessStartInfo((HSIS.DiretorioRoot & "\Bin\").Replace("\\Bin\", "\Bin\") & arrPath(UBound(arrPath)))
            Else
                psi = New Diagnostics.ProcessStartInfo(EXE)
            End If

            psi.WindowStyle = ProcessWindowStyle.Maximized
            psi.UseShellExecute = False

            psi.Arguments = sParams

            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True

            Dim p As Process = Process.Start(psi)
            Dim sOutput As IntPtr = p.Handle
            sAbreCustom = p.Id
            ' Both redirected streams are read asynchronously so the child's output does not fill
            ' the pipes.
            p.BeginOutputReadLine()
            p.BeginErrorReadLine()

            Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Closes each recorded customization window by title, terminates every stored process ID, then
    ''' removes this user's module entry. The station name gets the station number as five digits,
    ''' e.g. 7 becomes "00007", only when option 9/11 reads "1".
    ''' </summary>
    Public Sub CR_s77FechaCustomizacoes()
        On Error Resume Next
        Dim Idx As Short
        Dim sIdent As String = ""
        Dim sCP As String = ""
        Dim H As Short

        H = UBound6(CR_vCustom, 1)

        If IsNothing(CR_vCustom) Then Exit Sub

        For Idx = 0 To H
            If CR_vCustom(Idx) <> "" Then
                CR_sFechaModulo(CR_vCustom(Idx))
            End If

            DoEvents6()
        Next Idx

        For Idx = 0 To UBound6(vIDCustomizados, 1)
            ProcessTerminate(vIDCustomizados(Idx))
        Next Idx

        oFAD.CR_fGetOpcaoModulo(9, 11, sIdent)
        If Trim(sIdent) = "1" Then
            sCP = Format6(HSIS.NroEstacao, "00000", 0, 0)
        Else
            sCP = ""
        End If

        oModObj.CR_f77RemoveEntradaModulo(HSIS.UsrNome, HSIS.NomeEstacao & sCP, HSIS.NroModulo)
    End Sub

    ''' <summary>
    ''' The caption is the title followed by the error source in brackets, e.g. "Valida Licença
    ''' [source]"; the code returned by CR_ExibeErros is not used.
    ''' </summary>
    Public Sub CR_s77ExibeMsg(ByVal objErr As ErrObject, ByVal Titulo As String)
        Dim bNoDB As Short
        Dim sCab As String = ""

        ' Errors carrying help file MITADEX are shown with flag 1, the flag used elsewhere here
        ' for the program's own message codes. All other errors use 0.
        If objErr.HelpFile = "MITADEX" Then
            bNoDB = 1
        Else
            bNoDB = 0
        End If

        sCab = Titulo & " [" & objErr.Source & "]"

        Dim Cod As Short
        Cod = oErr.CR_ExibeErros(objErr.Number, objErr.Description, 16, sCab, bNoDB)

    End Sub

End Module
