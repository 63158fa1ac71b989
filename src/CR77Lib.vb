' Shared globals and helper routines used across the application's modules. The public fields hold
' session-wide state: company codes per table group, payroll-period values, privileges and
' parameter records. The infrastructure managers are created once, when the module is first used.
' The helpers build date fragments for SQL text, look up an address by postal code, resolve a job
' function from lotação and cargo, locate the help file and read initialization parameters. Most
' helpers read HSIS (connection, database class, company code, directories) and oModObj, so those
' must be set first. CR_f76LeParamInicializacao fills the P_Emp* codes that CR_fGetFuncao passes
' to MontaSet.
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports VBLibrary


Partial Module CR77Lib
    Public gsCommand As String
    ''' <summary>
    ''' Win32 process access right for OpenProcess; it grants the handle permission to call
    ''' TerminateProcess.
    ''' </summary>
    Private Const PROCESS_TERMINATE As Short = &H1

    Public vgTmpIni As String = ""
    Public CR_vCustom() As String
    Public CR_iCustPtr As Short
    Public CR_oRegConexao As CRCfgMgr80.CRRegConexao
    Public CR_oLicencaUso As CRLicMgr80.CRLicencaUso
    Public I_sArgRet As String = ""
    Public oModObj As o77CRLib
    Public I_lArgRet As Integer
    Public I_dArgRet As Object
    Public I_nArgRet As Double
    Public I_fArgRet As Boolean
    Public FLASH_lCodPessoa As Integer
    Public RP_iTop As Short
    Public RP_iLeft As Short
    Public RP_iHeight As Short
    Public RP_iWidth As Short
    Public PC_lCompetencia As Integer
    Public PC_dDtIniVig As String
    Public PC_dDtFimVig As String
    Public PC_dDtPagto As String
    Public PC_iFolhaComplem As Short
    Public PC_iValidade As Short
    Public PC_iTipoFlCalc As Short
    Public PC_lCompetOrig As Integer
    Public PC_dDtIniVigOrig As String
    Public PC_dDtFimVigOrig As String
    Public I_fCadEmpVazio As Boolean
    Public PC_fFolhaFechada As Boolean
    Public I_fSelEmpOK As Boolean
    Public I_lNroMatricula As Integer
    Public I_ModoArredonda As Short
    Public I_IntervArredondam As Short
    Public P_PrivFatGraus As String = ""
    Public I_PrivHistSal As String = ""
    Public I_PrivCad As String = ""
    Public I_PrivFoto As String = ""
    Public I_PrivAbaResc As String = ""
    Public I_PrivAdmCand As String = ""
    Public I_iNroFilial As Short
    Public I_iProcessoCancelado As Short
    Public PF As TD_ParamFerias
    Public HPF As TD_ParamFerias
    Public PP As TD_ParamPessoa
    Public SP As TD_Situacao
    Public PR As TD_ParamResc
    Public HPA As TD_HistAqs
    Public vT As TD_ValeTransp
    Public RF As TD_ChRubFixa
    Public PC_sTpFolha As String = ""
    Public PC_sNomeFolha As String = ""
    Public PC_sTpFolApr As String = ""
    Public PC_sNomeColab As String = ""
    Public PC_sTipoPessoa As String = ""
    ''' <summary>
    ''' Declared with upper bound 32, so the array has 33 slots, indexes 0 through 32.
    ''' </summary>
    Public CR_vModulo(32) As TD_Modulo
    Public I_fContinua As Boolean
    Public I_fContinuaCadAnt As Boolean
    Public I_fContinuaCadAntCdPes As Integer
    Public I_fContinuaCadAntDP As Boolean
    Public I_fContinuaCadAntDF As Boolean
    Public I_sNomePessoa As String = ""
    Public I_sTpPessoa As String = ""
    Public I_sProcesso As String = ""
    Public I_sCodPIS As String = ""
    Public I_sCodRG As String = ""
    Public I_dDtVigTbFaixas As String = ""
    Public I_sCodTbFaixas As String = ""
    Public P_EmpRubrica As String = ""
    Public P_EmpLotac As String = ""
    Public P_EmpCCusto As String = ""
    Public P_EmpCargo As String = ""
    Public P_EmpTabSalar As String = ""
    Public P_EmpPrest As String = ""
    Public P_EmpPlnContbl As String = ""
    Public P_EmpTpFolha As String = ""
    Public P_EmpHorar As String = ""
    Public P_EmpBenef As String = ""
    Public P_EmpEquip As String = ""
    Public P_EmpExMed As String = ""
    Public P_EmpCurso As String = ""
    Public P_InsCIPA As Short
    Public P_InsNumMatr As Short
    Public P_InsControleMatricula As Short
    Public P_InsMatriculaPorAgrupamento As Short
    Public I_AdmRecr As Boolean
    Public I_EmprSelec As String = ""
    Public M_sRdUnc As String = ""
    Public I_FilSelec As Short
    Public I_fAprovAdm As Boolean
    Public I_fAprovResc As Boolean
    Public I_fConsultaCadBasico As Boolean
    Public I_fCadFuncOK As Boolean
    Public I_fCadCandOK As Boolean
    Public IdAltStatusColab As Short
    Public I_AprovAdmissao As Short
    Public I_TempoMaxInatividade As Short
    Public I_ModBloqInatRestAcesso As Boolean
    Public I_RestricaoHorario As Short
    Public I_ProcGeracaoAtivo As Short
    Public gVersaoLicenca As String = ""
    Public I_TempoAnterior As Integer
    Public I_VincMovimQuadroVagas As Short
    Public I_UtilObrigReqPessoal As Short

    '-------- CONSTANTES PARA CT_PROCESSOS - 77LIB01.BAS ---------'
    Public Const CT_Load As Short = 0
    Public Const CT_Unload As Short = 1

    Public J_LPos As Single
    Public J_TPos As Single
    Public vIDCustomizados() As Integer
    Public I_LogrCep As TD_LogrCep
    Public I_CurriculoAberto As Boolean
    Public I_IdExisteDtFalecDepend As Boolean
    Public P_LatPartAtingida As Short
    Public I_TpMatrESocial As Short

    ''' <summary>
    ''' Win32 process functions: a handle from OpenProcess must be released with CloseHandle once
    ''' TerminateProcess has been called on it.
    ''' </summary>
    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal y As Integer, ByVal CX As Integer, ByVal CY As Integer, ByVal wFlags As Integer) As Integer
    ''' <summary>
    ''' Aliased to GetTickCount, so it returns milliseconds since system start as a 32-bit value
    ''' that wraps around; compare two readings by difference, not by magnitude.
    ''' </summary>
    Public Declare Function GetCurrentTime Lib "kernel32" Alias "GetTickCount" () As Integer

    ''' <summary>
    ''' Each manager below is created when the module is initialized and shared by every caller, so
    ''' any state set on one instance is seen by the whole application.
    ''' </summary>
    Public oEmp As CREmpMgr80.CRGerenciadorEmpresas = New CREmpMgr80.CRGerenciadorEmpresas()
    Public oErr As CRErro80.CRGerenciadorDeErros = New CRErro80.CRGerenciadorDeErros()
    Public oLib As CRLib80.CRBiblioteca = New CRLib80.CRBiblioteca()
    Public oFAD As CRLibFAD80.CRFncAccessoDados = New CRLibFAD80.CRFncAccessoDados()
    Public oSegMgr As CRSegMgr80.CRGerenciadorSeguranca = New CRSegMgr80.CRGerenciadorSeguranca()
    Public oCnxMgr As CRCnxMgr80.CRGerenciadorConexao = New CRCnxMgr80.CRGerenciadorConexao()
    Public oLicMgr As CRLicMgr80.CRGerenciadorLicenca = New CRLicMgr80.CRGerenciadorLicenca()
    Public oRegistry As CRRegMgr80.CRRegistry = New CRRegMgr80.CRRegistry()
    Public oAudit As CRAudit80.CRTrilhaAuditoria = New CRAudit80.CRTrilhaAuditoria()
    Public oSQL As CRSql80.CRSql = New CRSql80.CRSql()
    Public oCustomMgr As CRCustom80.CRGerenciadorCustomizacao = New CRCustom80.CRGerenciadorCustomizacao()
    Public oProgresso As CRProg80.CRProgresso = New CRProg80.CRProgresso()
    Public oCalend As CRCalUnv80.CRCalendarioUniversal = New CRCalUnv80.CRCalendarioUniversal()

    Public I_PacRelTime As Short = 0
    ''' <summary>
    ''' Passes HWND_TOPMOST (-1) or HWND_NOTOPMOST (-2) to SetWindowPos with flags 3 (SWP_NOSIZE or
    ''' SWP_NOMOVE), so only the Z-order changes and the zero position and size arguments are
    ''' ignored; a nonzero API result becomes True.
    ''' </summary>
    Public Function AlwaysOnTop(ByRef FrmID As VB6Form, ByVal OnTop As Boolean) As Boolean
        If OnTop Then
            AlwaysOnTop = SetWindowPos(FrmID.hWnd, -1, 0, 0, 0, 0, 3)
        Else
            AlwaysOnTop = SetWindowPos(FrmID.hWnd, -2, 0, 0, 0, 0, 3)
        End If
    End Function

    Public Function CR_fFormatDataSelectORA(ByVal pNomeCampoData As Object, ByVal pModo As Short) As String
        ' Funcao que Prepara campo data para a pesquisa
        ' Modo = 1 String formatada com o nome do campo para a pesquisa
        ' Modo = 2 String formatada com o nome do campo sem convercao

        If Trim(pNomeCampoData) = "" Then
            CR_fFormatDataSelectORA = ""
            ' The error is raised with number 22 and this source, so the caller's own error
            ' handler must deal with a blank field name; the empty result assigned above is what
            ' the caller sees if execution resumes.
            Err.Raise(22, "Lib:FormatDataORA", "", "MITADEX")
            Exit Function
        End If

        Select Case pModo
            Case 0
                ' Mode 0 treats the argument as a date value rather than a column name and wraps
                ' it in # delimiters, producing a month-first literal.
                CR_fFormatDataSelectORA = "#" & VB6Methods.Format6(pNomeCampoData, "mm/dd/yyyy", 0, 0) & "#"
            Case 1
                ' Mode 1 appends the untrimmed name after the TO_CHAR call as a column alias, e.g.
                ' "DT_ADM" gives "TO_CHAR(DT_ADM,'DD/MM/YYYY HH24:MI:SS') DT_ADM", so the result
                ' set keeps the original column name.
                CR_fFormatDataSelectORA = "TO_CHAR(" & Trim(pNomeCampoData) & ",'DD/MM/YYYY HH24:MI:SS') " & pNomeCampoData
            Case 2
                CR_fFormatDataSelectORA = Trim(pNomeCampoData)
            Case 3
                CR_fFormatDataSelectORA = Trim(pNomeCampoData)
            Case Else
                CR_fFormatDataSelectORA = Trim(pNomeCampoData)
        End Select

    End Function

    ''' <summary>
    ''' Turns a date string (and, in mode 1, a time) into a literal for INSERT/UPDATE text. Mode 0
    ''' and unknown modes quote the date with pMask, defaulting to dd/mm/yyyy. Mode 1 builds an
    ''' Oracle TO_DATE expression. Mode 2 quotes it month-first unless a mask is given. Mode 3
    ''' always quotes it day-first and ignores pMask.
    ''' </summary>
    Public Function CR_fFormatDataEditORA(ByVal pData As String, ByVal pHora As String, ByVal pModo As Short, Optional ByVal pMask As String = "") As String
        Dim pMaskDt As String

        pMaskDt = ""

        ' Errors raised while formatting do not reach the caller; execution continues and the
        ' function result may be left unassigned.
        On Error Resume Next

        If Not VB6Methods.IsDate6(pData) Then
            ' NULL is returned without quotes so it can be concatenated directly into SQL in place
            ' of a quoted date.
            CR_fFormatDataEditORA = "NULL"
        Else
            If VB6VariantMethods.IsMissing6((pMask)) Or (Trim(pMask) = "") Then
                pMaskDt = "dd/mm/yyyy"
            Else
                pMaskDt = pMask
            End If

            Select Case pModo
                Case 0
                    CR_fFormatDataEditORA = "'" & VB6Methods.Format6(pData, pMaskDt, 0, 0) & "'"
                Case 1
                    ' Time normalization: blank becomes midnight "00:00:00"; a 4-character value
                    ' goes through the "00:00" mask and gets ":00" seconds appended; a 6-character
                    ' value goes through "00:00:00"; any other length is used as given.
                    If IsDBNull(pHora) Then
                        pHora = "00:00:00"
                    ElseIf Trim(pHora) = "" Then
                        pHora = "00:00:00"
                    ElseIf VB6Methods.Len6(pHora) = 4 Then
                        pHora = VB6Methods.Format6(pHora, "00:00", 0, 0) & ":00"
                    ElseIf VB6Methods.Len6(pHora) = 6 Then
                        pHora = VB6Methods.Format6(pHora, "00:00:00", 0, 0)
                    End If
                    ' The date is re-formatted year-first so the fixed 'yyyy/mm/dd hh24:mi:ss'
                    ' mask matches regardless of the input layout or of pMask.
                    CR_fFormatDataEditORA = "TO_DATE('" & Trim(VB6Methods.Format6(pData, "yyyy/mm/dd", 0, 0) & " " & pHora) & "', 'yyyy/mm/dd hh24:mi:ss')"
                Case 2
                    If Trim(pMask) <> "" Then
                        pMaskDt = pMask
                    Else
                        ' Unlike mode 0, the fallback mask here is month-first.
                        pMaskDt = "mm/dd/yyyy"
                    End If
                    CR_fFormatDataEditORA = "'" & VB6Methods.Format6(pData, pMaskDt, 0, 0) & "'"

                Case 3
                    CR_fFormatDataEditORA = "'" & VB6Methods.Format6(pData, "dd/mm/yyyy", 0, 0) & "'"
                Case Else
                    CR_fFormatDataEditORA = "'" & VB6Methods.Format6(pData, pMaskDt, 0, 0) & "'"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Fills pLogrCep from the postal-code tables for pCEP and returns True when a row is found. On
    ''' no match or any error it returns False, with the fields cleared at the start.
    ''' </summary>
    Public Function CR_f77BuscaLogradouro(ByVal pLogr As String, ByVal pCEP As String, ByRef pLogrCep As TD_LogrCep) As Boolean
        Dim WSQL As String = ""
        Dim vRst As ADODB.Recordset

        On Error GoTo ErrorBas

        ' Fields are cleared first so a caller never sees data from a previous lookup when the
        ' function returns False.
        pLogrCep.TpLogr = ""
        pLogrCep.NoLogr = ""
        pLogrCep.Bairro = ""
        pLogrCep.Cidade = ""
        pLogrCep.UnidFed = ""
        pLogrCep.CodMun = ""

        If Trim(pLogr) <> "" Then
            CR_f77BuscaLogradouro = False
            Exit Function
        End If

        If Trim(pCEP) = "" Then
            CR_f77BuscaLogradouro = False
            Exit Function
        End If

        WSQL = "SELECT LO.TLO_TX, LO.LOG_NO, BA.BAI_NO, CI.LOC_NO, LO.UFE_SG, CI.MUN_NU"
        WSQL = WSQL & " FROM CAD_END_LOGRADOURO LO,CAD_END_BAIRRO BA, CAD_END_LOCALIDADE CI"
        WSQL = WSQL & " WHERE LO.LOC_NU = CI.LOC_NU"
        WSQL = WSQL & " AND LO.BAI_NU_INI = BA.BAI_NU"
        ' Single quotes in the CEP are doubled so the value stays inside the SQL string literal.
        WSQL = WSQL & " AND LO.CEP = '" & Replace(pCEP, "'", "''") & "'"

        vRst = HSIS.BDConexao.Execute(WSQL)

        ' Only the first row returned is read; further matches for the same CEP are ignored.
        If vRst.EOF Then
            CR_f77BuscaLogradouro = False
        Else
            pLogrCep.TpLogr = "" & vRst.Fields("TLO_TX").Value
            pLogrCep.NoLogr = "" & vRst.Fields("LOG_NO").Value
            pLogrCep.Bairro = "" & vRst.Fields("BAI_NO").Value
            pLogrCep.Cidade = "" & vRst.Fields("LOC_NO").Value
            pLogrCep.UnidFed = "" & vRst.Fields("UFE_SG").Value
            pLogrCep.CodMun = "" & vRst.Fields("MUN_NU").Value

            ' The street-type text from the address tables is replaced by its code from TPLOGRAD.
            ' If the text has no entry there, TpLogr ends up empty even though the function still
            ' returns True.
            WSQL = "SELECT cadCodDetAssunto FROM TPLOGRAD"
            WSQL = WSQL & " WHERE cadDenominacao='" & Replace(pLogrCep.TpLogr, "'", "''") & "'"
            vRst.Close()
            vRst = Nothing
            vRst = HSIS.BDConexao.Execute(WSQL)

            If Not vRst.EOF Then
                pLogrCep.TpLogr = "" & vRst.Fields("cadCodDetAssunto").Value
            Else
                pLogrCep.TpLogr = ""
            End If

            CR_f77BuscaLogradouro = True
        End If

ExitHere:
        ' Single exit point: the recordset left open on either the EOF path or the success path is
        ' closed here, and the error handler also resumes here.
        If vRst IsNot Nothing Then
            vRst.Close()
        End If
        vRst = Nothing
        Exit Function

ErrorBas:
        CR_f77BuscaLogradouro = False
        Resume ExitHere
    End Function

    ''' <summary>
    ''' Reads the component directory from the registry and prepares a version-checker object.
    ''' Returns 0 on the normal path, 1 when the checker component fails (iRetError = 1 at the time
    ''' of the error) and -1 for any other error, showing a message box in both error cases.
    ''' </summary>
    Public Function CR_f77VerificaAtualizacao() As Short
        On Error GoTo ErrVer

        Dim vVerificador As CRChkVer80.CRVerificadorVersao
        vVerificador = New CRChkVer80.CRVerificadorVersao()
        Dim HKey As RegistryKey
        Dim DirComp As String = ""
        Dim i As Short
        Dim iRetError As Short

        Dim vsCaminho As String


        ' Doubled backslashes are literal in VB strings, so the subkey path actually passed to
        ' OpenSubKey contains double separators.
        vsCaminho = "SOFTWARE\\Mitadex\\8.0\\Aplicativo"

        iRetError = 0

        HKey = Registry.LocalMachine.OpenSubKey(vsCaminho, False)

        If Not IsNothing(HKey) Then
            DirComp = HKey.GetValue("DirComp")
            HKey.Close()

            ' Running inside the IDE on station 21 jumps straight to the exit with i still 0,
            ' skipping the checker configuration.
            If InIDE() AndAlso HSIS.NroEstacao = 21 Then
                GoTo LSAI
            End If


            iRetError = 0

            If (Right(DirComp, 1) <> "\" And Trim(DirComp) <> "") Then
                DirComp += "\"
            End If

        End If

        ' iRetError is raised to 1 only around the checker setup, so an error there is reported as
        ' an outdated checker component rather than as a generic error.
        iRetError = 1

        vVerificador.CR_DirRepositorio = HSIS.DiretorioRoot
        vVerificador.CR_DirRootEstacao = DirComp
        vVerificador.CR_Versao = "8.0"
        vVerificador.CR_MostraMensagem = True

        i = 0

        iRetError = 0

LSAI:
        CR_f77VerificaAtualizacao = i

        vVerificador = Nothing
        Exit Function

ErrVer:
        If iRetError = 1 Then
            VB6Methods.MsgBox6("Atualize o componente de verificação de atualização (CRChkVer80.dll) no diretório de componentes de sua estação de trabalho! Verificação não efetuada.", MsgBoxStyle.Critical, "Verificação")
            i = 1
        Else
            VB6Methods.MsgBox6(CStr(Err.Number) & "-" & Err.Description, MsgBoxStyle.Critical, "Verificação")
            i = -1
        End If

        Resume LSAI

    End Function

    ''' <summary>
    ''' Searches for the function linked to a lotação and cargo. Lotação prefixes are tried at each
    ''' configured level, first for the given filial and then for filial 0. The first MontaSet call
    ''' that returns Retorno = 0 supplies pCodFuncao and pNomeFuncao and makes the result True. If
    ''' nothing matches, or no levels are configured, the outputs stay 0 and "" and the result is
    ''' False.
    ''' </summary>
    Public Function CR_fGetFuncao(ByVal pCodEmp As String, ByVal PNroFilial As Short, ByVal pCodLotacao As String, ByVal pCodcargo As String, ByVal pCodPessoa As Integer, ByRef pCodFuncao As Short, ByRef pNomeFuncao As String) As Boolean
        Dim lInd As Short
        Dim lLinhaOK As Boolean
        Dim lNumQBrLot As Short
        Dim lSepNivl As Short
        Dim lArrayNivelQBrLot() As Short
        Dim oLotac As New o76SauLotacCargo


        On Error GoTo ErrorBas

        pCodFuncao = 0
        pNomeFuncao = ""

        With oLotac
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
            lLinhaOK = False
            lNumQBrLot = oModObj.CR_fNroQbrLot
            ' With no configured levels the function returns its default False, and the outputs
            ' keep their cleared values.
            If lNumQBrLot = 0 Then Exit Function
            ReDim lArrayNivelQBrLot(lNumQBrLot)

            '******** Monta Array de QBRs com o nro de posicoes de cada QBr

            For lInd = 1 To lNumQBrLot
                ' The array is filled in reverse: index 1 gets the position count of level
                ' lNumQBrLot and index n gets level 1. With 3 levels, the prefixes tried are the
                ' lengths for level 3, then 2, then 1.
                lArrayNivelQBrLot(lInd) = oModObj.CR_fNroPosLot(lNumQBrLot - lInd + 1)
            Next lInd

            With oLotac
                '***** For utilizando para a busca lotacao, depois filial
                For lSepNivl = 1 To 2
                    ' The first pass uses the caller's filial; the second repeats the same
                    ' prefixes with filial 0, so a filial-specific entry takes precedence over the
                    ' general one.
                    If lSepNivl = 1 Then
                        .NroFilial = PNroFilial
                    Else
                        .NroFilial = 0
                    End If

                    For lInd = 1 To lNumQBrLot

                        .CodLotacao = Left(pCodLotacao, lArrayNivelQBrLot(lInd))
                        .CodCargo = pCodcargo
                        .CodEmpresa = pCodEmp
                        .TotalSet = False
                        ' Lotação and cargo lookups are scoped by P_EmpLotac and P_EmpCargo, which
                        ' CR_f76LeParamInicializacao sets to either the shared code "000" or the
                        ' current company.
                        .MontaSet(P_EmpLotac, P_EmpCargo)

                        If .Retorno = 0 Then
                            pCodFuncao = oLotac.CodFuncao
                            pNomeFuncao = oLotac.DenominacaoFuncao
                            CR_fGetFuncao = True
                            lLinhaOK = True
                            Exit For
                        End If
                    Next lInd
                    If lLinhaOK Then
                        Exit For
                    End If
                Next lSepNivl
            End With
        End With

ExitHere:
        oLotac = Nothing
        Exit Function

ErrorBas:
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Função")
        CR_fGetFuncao = False
        Resume ExitHere
    End Function
    ''' <summary>
    ''' Sets HSIS.DiretorioComponentes from the registry value DirComp and picks the help file: the
    ''' component directory's Help folder when the file exists there, otherwise the HELP folder
    ''' under HSIS.DiretorioRoot. Returns the chosen path, also on error.
    ''' </summary>
    Public Function CR_f76SetCaminhoAjuda(ByVal pNomeArq As String) As String

        On Error GoTo ErroCaminho

        Dim DirComp As String = ""

        Dim key As RegistryKey
        Dim i As Integer


        key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Mitadex\\8.0\\Aplicativo", False)

        If Not IsNothing(key) Then
            DirComp = key.GetValue("DirComp")
            key.Close()
        End If

        ' A trailing backslash is added only to a non-empty value, so the concatenations below
        ' produce valid paths. An empty DirComp makes the first check look for "Help\" relative to
        ' the current directory.
        If (Right(DirComp, 1) <> "\" And Trim(DirComp) <> "") Then
            DirComp += "\"
        End If

        HSIS.DiretorioComponentes = DirComp

        If VB6Methods.Dir6(HSIS.DiretorioComponentes & "Help\" & pNomeArq, FileAttribute.Normal) <> "" Then
            HSIS.HelpFile = HSIS.DiretorioComponentes & "Help\" & pNomeArq
        Else
            HSIS.HelpFile = HSIS.DiretorioRoot & "HELP\" & pNomeArq
        End If

        i = 0

        Call f76AjustaHelp(HSIS.HelpFile, "8.00", "", Windows.Forms.Application.ProductName)

ExitHere:
        CR_f76SetCaminhoAjuda = HSIS.HelpFile
        Exit Function

ErroCaminho:
        oErr.CR_TrataErros(Err.Number, Err.Description, 16, "SetCaminhoAjuda")
        Resume ExitHere
    End Function

    ''' <summary>
    ''' When the code is flagged as structured, it is right-padded with zeros up to the total
    ''' lotação length from oModObj. For example, "12" with a total of 6 becomes "120000"; codes
    ''' already that long or longer are returned unchanged, and an empty code gives "".
    ''' </summary>
    Public Function CR_f76FormataCodLotacao(ByVal pCodigo As String, ByVal pCodLotEstruturado As String) As String

        ' Retorna o Codigo da Lotacao Formatado

        Dim i As Short
        Dim vQtdPosTot As Short
        Dim vLenCodigo As Short
        Dim vCodFormatado As String

        On Error GoTo ErrorBas

        vCodFormatado = ""

        ' pCodLotEstruturado must convert with CBool (for example "True", "False" or a number);
        ' any other text raises an error and the function returns "".
        If Not CBool(pCodLotEstruturado) Then

            vCodFormatado = pCodigo

        Else

            vCodFormatado = ""
            vQtdPosTot = 0

            If pCodigo <> "" Then
                vQtdPosTot = oModObj.CR_f76LotacaoTotalPosicoes
                vLenCodigo = VB6Methods.Len6(pCodigo)
                If vLenCodigo < vQtdPosTot Then
                    vCodFormatado = pCodigo & VB6Methods.String6(vQtdPosTot - vLenCodigo, "0")
                Else
                    vCodFormatado = pCodigo
                End If
            End If

        End If

ExitHere:
        CR_f76FormataCodLotacao = vCodFormatado

        Exit Function

ErrorBas:
        i = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Formata Código Lotação", 0)
        vCodFormatado = ""
        Resume ExitHere

    End Function

    ''' <summary>
    ''' Reads every initialization parameter row and maps each parameter number onto a global.
    ''' Numbers not handled, and parameters absent from the table, leave their globals unchanged.
    ''' Returns True only when the parameter set opened; otherwise it shows error 732.
    ''' HSIS.CodEmpresa is copied at call time, so the company must already be selected.
    ''' </summary>
    Public Function CR_f76LeParamInicializacao() As Boolean
        ' Leitura de parametros de inicializacao.
        On Error GoTo ErrorBas

        Dim vOPI As o76ParametroInicializacao
        Dim i As Short

        vOPI = New o76ParametroInicializacao()
        CR_f76LeParamInicializacao = False

        With vOPI
            .BDConexao = HSIS.BDConexao
            .BDClasse = HSIS.BDClasse
            .Abre()

            If .Retorno <> 0 Then
                i = oErr.CR_ExibeErros(732, "", 16, "Parâm. de Inicialização", 1)
            Else
                ' Defaults for parameters 15 and 16, kept when those rows are missing or hold a
                ' value other than 1 or 2.
                P_InsControleMatricula = 1
                P_InsMatriculaPorAgrupamento = 1
                Do While .Retorno = 0
                    Select Case .NroParam
                        Case 1
                            ' Content "1" means the table group is shared and stored under company
                            ' "000"; any other content scopes it to the current company.
                            If .Conteudo = "1" Then
                                P_EmpLotac = "000"
                            Else
                                P_EmpLotac = HSIS.CodEmpresa
                            End If
                        Case 2
                            If .Conteudo = "1" Then
                                P_EmpCCusto = "000"
                            Else
                                P_EmpCCusto = HSIS.CodEmpresa
                            End If
                        Case 3
                            If .Conteudo = "1" Then
                                P_EmpCargo = "000"
                            Else
                                P_EmpCargo = HSIS.CodEmpresa
                            End If
                            ' The salary table always follows the cargo setting, so both use the
                            ' same company code.
                            P_EmpTabSalar = P_EmpCargo
                        Case 4
                            If .Conteudo = "1" Then
                                P_EmpCurso = "000"
                            Else
                                P_EmpCurso = HSIS.CodEmpresa
                            End If
                        Case 5
                            If .Conteudo = "1" Then
                                P_EmpPrest = "000"
                            Else
                                P_EmpPrest = HSIS.CodEmpresa
                            End If
                        Case 6
                            If .Conteudo = "1" Then
                                P_EmpPlnContbl = "000"
                            Else
                                P_EmpPlnContbl = HSIS.CodEmpresa
                            End If
                        Case 7
                            If .Conteudo = "1" Then
                                P_EmpRubrica = "000"
                            Else
                                P_EmpRubrica = HSIS.CodEmpresa
                            End If
                        Case 8
                            If .Conteudo = "1" Then
                                P_EmpTpFolha = "000"
                            Else
                                P_EmpTpFolha = HSIS.CodEmpresa
                            End If
                        Case 9
                            If .Conteudo = "1" Then
                                P_EmpHorar = "000"
                            Else
                                P_EmpHorar = HSIS.CodEmpresa
                            End If
                        Case 10
                            If .Conteudo = "1" Then
                                P_EmpBenef = "000"
                            Else
                                P_EmpBenef = HSIS.CodEmpresa
                            End If
                        Case 11
                            ' Parameters 11 and 14 are assigned directly, relying on implicit
                            ' conversion of the content to Short; non-numeric content raises an
                            ' error and ends the read.
                            P_InsCIPA = .Conteudo
                        Case 12
                            If .Conteudo = "1" Then
                                P_EmpEquip = "000"
                            Else
                                P_EmpEquip = HSIS.CodEmpresa
                            End If
                        Case 13
                            If .Conteudo = "1" Then
                                P_EmpExMed = "000"
                            Else
                                P_EmpExMed = HSIS.CodEmpresa
                            End If
                        Case 14
                            P_InsNumMatr = .Conteudo
                        Case 15
                            If Val(.Conteudo) = 1 Or Val(.Conteudo) = 2 Then
                                P_InsControleMatricula = .Conteudo
                            End If
                        Case 16
                            If Val(.Conteudo) = 1 Or Val(.Conteudo) = 2 Then
                                P_InsMatriculaPorAgrupamento = .Conteudo
                            End If
                    End Select
                    ' Advances to the next row; the loop ends when Retorno becomes nonzero, which
                    ' is also how the end of the rows is detected.
                    .LeProximo()
                Loop
                CR_f76LeParamInicializacao = True
            End If
        End With

ExitHere:
        vOPI = Nothing
        Exit Function

ErrorBas:
        i = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Parâm. de Inicialização", 0)
        Resume ExitHere
        Resume
        Exit Function
    End Function

    ''' <summary>
    ''' Looks up the absence type pCodAfast. Returns 0 and sets IA.Denom to its denomination when it
    ''' is found, or -1 and an empty Denom when MontaSet reports a nonzero Retorno.
    ''' </summary>
    Public Function CR_fGetTipoAfastam(ByVal pCodAfast As String, ByRef IA As TD_TipoAfast) As Short

        Dim oTipoAfast1 As oTipoAfast

        On Error GoTo ErrorBas
        oTipoAfast1 = New oTipoAfast
        With oTipoAfast1
            .BD = HSIS.BDConexao
            .TipoBanco = HSIS.BDClasse
            .TipoAfastamento = pCodAfast
            .TotalSet = False
            .MontaSet()
            If .Retorno <> 0 Then
                IA.Denom = ""
                CR_fGetTipoAfastam = -1
            Else
                IA.Denom = .Denominacao
                CR_fGetTipoAfastam = 0
            End If
        End With

ExitHere:
        Exit Function

ErrorBas:
        ' On a runtime error the result is -1, but IA.Denom is not cleared and keeps whatever it
        ' held before the call.
        CR_fGetTipoAfastam = -1
        Resume ExitHere
    End Function

End Module
