Option Strict Off
Option Explicit On

Imports CRCustom80.CRGerenciadorCustomizacao
Imports CRLgnMgr80.CRGerenciadorLogin
Imports Microsoft.Win32
Module CR77LibLogin
  Public oLogin As New CRLgnMgr80.CRGerenciadorLogin
  Public HSIS As TD_MITADEX
  ' ZENTATRA is the name some pieces use for HSIS; ZENTATRAOrigem* are its BDClasse values.
  Public ReadOnly Property ZENTATRA As TD_MITADEX
    Get
      Return HSIS
    End Get
  End Property
  Public Const ZENTATRAOrigemOracle As Short = 1, ZENTATRAOrigemSQLServer As Short = 2, ZENTATRAOrigemMySQLServer As Short = 3, ZENTATRAOrigemPLUSServer As Short = 4
  Public oConexaoAtiva As CRCnxMgr80.TD_ConexaoAtiva

  Public HConexLoginAtivo As CRLgnMgr80.CRGerenciadorLogin.TD_ConexLoginAtivo


  Public Structure TD_ConexLoginAtivo
    Dim CodEmpresa As String
    Dim FonteDados As String
    Dim NroEstacao As Short
    Dim UserID As String
    Dim UsrNivel As Short
  End Structure

  Public Function CR_f77Login(ByVal pGerenciador As Boolean, Optional ByVal pLoginSilencioso As Boolean = False, Optional ByRef pComando As String = "") As Boolean
    ' pGerenciador = True --> Verifica se usuario tem mais de 1 nivel de acesso
    ' pComando = Linha de comando a ser tomada como login (pode ser string vazia)

    ' pLoginSilencioso = True --> perde o login usando o nivel default em vez de estação
    ' pLoginSilencioso tem precedencia sobre opcao de login ativa ou nao no banco

    ' Devolve
    '    True --> Login Feito
    '    False --> Login Rejeitado
    On Error GoTo TrataErro
    Dim NroEstacao As Short
    Dim UserID As String = ""
    Dim wkStr As String = ""
    Dim LoginAtivo As Short


    'Busca Parametro SO (SG- Tipo sistema (CS/SO), Parametro 12 Login Ativo)
    oFAD.CR_ClasseBD = HSIS.BDClasse
    oFAD.CR_StrConexao = HSIS.BDCnxString
    oFAD.CR_fGetOpcaoModulo(9, 12, wkStr)
    If Trim(wkStr) = "1" And pLoginSilencioso = False Then
      LoginAtivo = 1
    Else
      LoginAtivo = 0
    End If



    Dim RetPerfil As CRLgnMgr80.CRPerfil
    CR_f77Login = False

    HSIS.NomeEstacao = CR_fGetNomeComputador()

    With oLogin

      ' Passa informações do sistema
      .CR_BDClasse = HSIS.BDClasse
      .CR_BDCnxStr = HSIS.BDCnxString
      .CR_NomeEstacao = HSIS.NomeEstacao
      .CR_NroModulo = HSIS.NroModulo

      ' Passa o Default User Name (que soh serah utilizado
      ' em caso de usio de login silencioso
      .CR_DefUserID = HSIS.DefaultUserName


      If LoginAtivo = 1 Then
        If VBLibrary.VB6VariantMethods.IsMissing6(pComando) Then pComando = ""

        If Trim(pComando) = "" Then
          ' Identifica o Sistema Operacional / User_Nome para login por estação
          If Environment.UserName <> "" Then
            UserID = UCase(Environment.UserName)

            ' Busca se este usuario eh um usuario do MITADEX
            ' Se nao for, serah identificado como guest (id = "")
            CR_fGetUsuarioSistema(UserID, wkStr)

            If Trim(wkStr) = "" Then UserID = ""
          Else
            UserID = ""
          End If
        Else
          UserID = pComando
          CR_fGetUsuarioSistema(UserID, wkStr)
          If Trim(wkStr) = "" Then UserID = ""
        End If

        ' Cria conexão e login com o BD
        If pGerenciador Then
          .CR_NroModulo = 9
          RetPerfil = .CR_LoginGerenciador()
        ElseIf UserID <> "" Then
          NroEstacao = (CR_f77GetIDEstacao(UserID, HSIS.NomeEstacao))
          RetPerfil = .CR_BuscaPrivPerfil(UserID)
        Else
          .CR_NroModulo = HSIS.NroModulo
          If Not IsNothing(HConexLoginAtivo.FonteDados) Then
            RetPerfil = .CR_LoginOperador(HConexLoginAtivo)
          Else
            RetPerfil = .CR_LoginOperador()
          End If
        End If

      Else

        If pLoginSilencioso Then
          ' Efetua um login silecioso com o HSIS.DefaultUserName
          ' Tem ph=recedencia sobre o resto
          .CR_NroModulo = HSIS.NroModulo

          RetPerfil = .CR_BuscaPrivPerfil(HSIS.DefaultUserName)

        ElseIf pGerenciador Then
          .CR_NroModulo = 9
          RetPerfil = .CR_LoginGerenciador()
        Else
          .CR_NroModulo = HSIS.NroModulo
          If Not IsNothing(HConexLoginAtivo.FonteDados) Then
            RetPerfil = .CR_LoginOperador(HConexLoginAtivo)
          Else
            RetPerfil = .CR_LoginOperador()
          End If
        End If
      End If

      If Not IsNothing(RetPerfil) Then
        If IsNothing(HConexLoginAtivo.FonteDados) Then
          HConexLoginAtivo.FonteDados = HSIS.BDDSN
          HConexLoginAtivo.NroEstacao = .CR_NroEstacao
          HConexLoginAtivo.UserID = RetPerfil.CR_UserID
          HConexLoginAtivo.UsrNivel = RetPerfil.CR_UserNivel
          HConexLoginAtivo.CodEmpresa = HSIS.CodEmpresa
        End If
      End If

      If IsNothing(RetPerfil) Then
        Exit Function
      Else
        If RetPerfil.CR_UserID = "" Then
          Exit Function
        End If
      End If

      ' Carrega Informações do Login
      HSIS.UsrNivel = RetPerfil.CR_UserNivel
      HSIS.UsrNome = RetPerfil.CR_UserID
      HSIS.UsrNomeNivel = RetPerfil.CR_UserNomeNivel
      HSIS.UsrPrivilegioNivel = RetPerfil.CR_UserPrivilegioNivel
      HSIS.SysAdmin = RetPerfil.CR_SysAdmin

      If LoginAtivo = 1 And UserID <> "" And Not pGerenciador Then
        HSIS.NroEstacao = NroEstacao
        HSIS.PrimeiroLogin = True
      Else
        HSIS.NroEstacao = .CR_NroEstacao
        HSIS.PrimeiroLogin = .CR_PrimeiroLogin
      End If

    End With

    If HSIS.UsrNivel = 0 Then
      HSIS.UsrPrivilegioNivel = "1111"
      HSIS.UsrNomeNivel = "Supervisor"
    End If


    CR_f77Login = True

    Exit Function

TrataErro:
    oErr.CR_TrataErros(Err.Number, Err.Description, 16, "LoginIn")
    Resume SaiFora
SaiFora:
    CR_f77Login = False
    HSIS.BDConexao = Nothing
  End Function

  Public Sub CR_s77LogOut()
    On Error GoTo TrataErro
    If HSIS.BDAberto Then
      oLicMgr.CR_BDClasse = HSIS.BDClasse
      SetaConexao(oLicMgr.CR_BDConexao)
      oLicMgr.LogOutEstacao(HSIS.NroEstacao)
      oLogin.CR_EfetuaLogout()
    End If
    HSIS.UsrNivel = -1
    HSIS.UsrNome = ""
    HSIS.UsrNomeNivel = ""
    HSIS.UsrPrivilegioNivel = ""
    HSIS.SysAdmin = False

SaiFora:
    Exit Sub

TrataErro:
    oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "LogOut", 1)
    Resume Next
End Sub

  Public Sub SetaConexaoNova(ByRef pBDConexaoDestino As ADODB.Connection)
    fSetaConexao(pBDConexaoDestino, True)
  End Sub

  Public Sub SetaConexao(ByRef pBDConexaoDestino As ADODB.Connection)
    fSetaConexao(pBDConexaoDestino, False)
  End Sub

  Private Sub fSetaConexao(ByRef pBDConexaoDestino As ADODB.Connection, pNova As Boolean)
    If pNova Then
      If IsNothing(pBDConexaoDestino) Then pBDConexaoDestino = New ADODB.Connection
      With pBDConexaoDestino
        If .State <> ADODB.ObjectStateEnum.adStateOpen Then
          .ConnectionTimeout = 300
          .CursorLocation = ADODB.CursorLocationEnum.adUseClient
          .Open(HSIS.BDCnxString)
        End If
        If HSIS.BDClasse = 1 Then .Execute("ALTER SESSION SET NLS_DATE_FORMAT='DD/MM/YYYY'")
      End With
    Else
      pBDConexaoDestino = HSIS.BDConexao
    End If
  End Sub


End Module
