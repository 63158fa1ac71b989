Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.Win32

Module CR77LibView
  ' Guarda form MDI do Sistema
  Public FMDI As MDIRotAnual
  Public FMDINroTela As Short = 0
  Public Delegate Sub CR_sExibeMsgDelegate(pModo As Short, pMsg As String)
  ''' <summary>
  ''' Fills FMDI.cbEmpresa through CR_sCarregaEmpresas and preselects the company last stored under
  ''' the current user's registry key, so FMDI must already be set by CR_s76SetMDI. It returns False
  ''' only when the combo ends up empty, after showing message 519.
  ''' </summary>
  Public Function CR_f76CarregaEmpresasUsuario() As Boolean
    On Error Resume Next
    Dim EmpresaSelecionada As String = ""
    'Carrega empresas do usuario e elege a default
    CR_f76CarregaEmpresasUsuario = True
    Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex\\" & HSIS.VERSAO & "\\UltimaSelecao", True)

    ' When the registry key is absent, EmpresaSelecionada stays empty and no company is passed as
    ' the default.
    If Not IsNothing(key) Then EmpresaSelecionada = key.GetValue("Empresa")
    If Not IsNothing(key) Then key.Close()
    CR_sCarregaEmpresas(FMDI.cbEmpresa, HSIS.UsrNome, HSIS.UsrNivel, EmpresaSelecionada)
    If FMDI.cbEmpresa.ListCount = 0 Then
      oErr.CR_Msg(519, 16, "Inicialização")
      CR_f76CarregaEmpresasUsuario = False
    End If


  End Function

  ''' <summary>
  ''' Modes 0 and 2 always report percentage 0, and mode 2 also turns off interruption; mode 1 or
  ''' any other value passes pPerc. The result is whatever oProgresso.CR_SetProgresso returns, or
  ''' False if an error is skipped.
  ''' </summary>
  Public Function CR_fSetProgresso(ByRef pCap As String, ByRef pModo As Short, ByRef pProc As String, Optional ByRef pTitulo As String = "", Optional ByRef pPerc As Short = 0) As Boolean
    'pModo = 0--> processo sem percentual / 1--> processo com percentual / 2 --> Fixa processo

    On Error Resume Next
    With oProgresso

      If pModo = 0 Or pModo = 2 Then

        .CR_iTituloJanela = pCap
        .CR_iTituloProcesso = pTitulo

        If pModo = 2 Then .CR_iPermiteInterromper = False

        CR_fSetProgresso = .CR_SetProgresso(pProc, 0)
      Else
        .CR_iTituloJanela = pCap
        .CR_iTituloProcesso = pTitulo

        CR_fSetProgresso = .CR_SetProgresso(pProc, pPerc)
      End If

    End With

  End Function
  ''' <summary>
  ''' Walks the customizations that oCustomMgr returns for the current database class, module and
  ''' user, and gives each one a menu entry in FMDI.mnuCustomOpc at the index of its order. Returns
  ''' True only when the loop ends without error; a non-zero first CR_Retorno returns False and
  ''' leaves the menu untouched.
  ''' </summary>
  Public Function CR_f77CarregaCustomizacoes() As Boolean
    On Error GoTo TrataErro
    Dim NroCustom As Short

    ReDim vIDCustomizados(0)
    CR_f77CarregaCustomizacoes = False

    CR_iCustPtr = 0
    With oCustomMgr
      .CR_ClasseBD = HSIS.BDClasse
      .CR_NroModulo = HSIS.NroModulo
      .CR_UserID = HSIS.UsrNome
      .CR_BuscaCustomizacao(True)

      If .CR_Retorno <> 0 Then Exit Function
      NroCustom = 0

      Do While .CR_Retorno = 0  'eh 0 tb (para todos)

        ReDim Preserve CR_vCustom(NroCustom)

        ' Index 0 of the menu array already exists and is reused, while each later index must be
        ' loaded before it is used.
        If NroCustom = 0 Then
          FMDI.mnuCustomOpc(0).Caption = .CR_Identificacao
          FMDI.mnuCustomOpc(0).Tag = .CR_Identificacao
        Else
          FMDI.mnuCustomOpc.Load(NroCustom)
          FMDI.mnuCustomOpc(NroCustom).Caption = .CR_Identificacao
          FMDI.mnuCustomOpc(NroCustom).Tag = .CR_Identificacao

        End If

        ' An entry is disabled when the customization is not released or its privilege string
        ' starts with "0", for example "0110".
        If (Not .CR_Liberada) Or Left(.CR_PrivilegioUsuario, 1) = "0" Then
          FMDI.mnuCustomOpc(NroCustom).Enabled = False
        Else
          FMDI.mnuCustomOpc(NroCustom).Enabled = True
        End If

        NroCustom = (NroCustom + 1)

        .CR_LeProximo()
        ' Lets the interface process messages between records while the list loads.
        System.Windows.Forms.Application.DoEvents()
      Loop

    End With

    CR_f77CarregaCustomizacoes = True


SaiFora:
    Exit Function

' Any error shows a message and leaves through SaiFora, so the function returns False.
TrataErro:
    oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga de Customizações", 0)
    Resume SaiFora
    Resume
  End Function


  Public Sub CR_s76SetMDI(pMDI As VBLibrary.VB6MdiForm)
    On Error Resume Next
    ' Disponibiliza MDI globalmente
    FMDI = pMDI

    ' Seta dimensões do MDI 
    FMDI.Top = (120)
    FMDI.Left = (120)
    ' The MDI window takes 95% of the screen height and width, offset 120 units from the top-left
    ' corner.
    FMDI.Height = (VisualBasic6_Support.Screen6.Height) * 0.95
    FMDI.Width = (VisualBasic6_Support.Screen6.Width) * 0.95

    ' Carrega o fonte de dados atual
    FMDI.stBar_Panel1.Text = HSIS.BDDSN

    'Seta imagem de fundo
    Dim psParamImg As String
    oFAD.CR_fGetParamGEF(0, 0, 0, 6, psParamImg)
    ' A blank or whitespace-only parameter is passed as "", so the background search then tries
    ' names ending in "_" before the names with no suffix.
    CR_s76SetaImgFundo(IIf(Trim(psParamImg) <> "", psParamImg, ""))

  End Sub

  ''' <summary>
  ''' Builds the image name from the directory, the screen ratio and pCST, and tries JPG, GIF, BMP
  ''' and PNG with pCST first, then the same four without it; the first file found wins. For a
  ''' 1920x1080 screen and pCST "A", the first candidate is MITADEX_16.9_A.JPG.
  ''' </summary>
  Public Function CR_s76SetaImgFundo(Optional ByVal pCST As String = "") As Object
    On Error Resume Next
    Dim ArqImagem As String = ""
    Dim DirImagem As String = ""
    Dim Aspecto As String = ""

    If HSIS.DiretorioRoot = "" Then
      DirImagem = VisualBasic6_Support.App6.Path & "\"
    Else
      DirImagem = HSIS.DiretorioRoot & "BIN\"
    End If

    Aspecto = "_" & GetAspectRatio()
    ' 5:4 screens share the 16:9 images, e.g. 1280x1024 gives "_5:4", then "_16:9", then "_16.9".
    Aspecto = Aspecto.Replace("5:4", "16:9")
    Aspecto = Aspecto.Replace("5:4", "16:9")
    Aspecto = Aspecto.Replace(":", ".")

    ArqImagem = ""
    If Dir(DirImagem & "MITADEX" & Aspecto & "_" & pCST & ".JPG", FileAttribute.Normal) <> "" Then
      ArqImagem = DirImagem & "MITADEX" & Aspecto & "_" & pCST & ".JPG"
    ElseIf Dir(DirImagem & "MITADEX" & Aspecto & "_" & pCST & ".GIF", FileAttribute.Normal) <> "" Then
      ArqImagem = DirImagem & "MITADEX" & Aspecto & "_" & pCST & ".GIF"
    ElseIf Dir(DirImagem & "MITADEX" & Aspecto & "_" & pCST & ".BMP", FileAttribute.Normal) <> "" Then
      ArqImagem = DirImagem & "MITADEX" & Aspecto & "_" & pCST & ".BMP"
    ElseIf Dir(DirImagem & "MITADEX" & Aspecto & "_" & pCST & ".PNG", FileAttribute.Normal) <> "" Then
      ArqImagem = DirImagem & "MITADEX" & Aspecto & "_" & pCST & ".PNG"
    ElseIf Dir(DirImagem & "MITADEX" & Aspecto & ".JPG", FileAttribute.Normal) <> "" Then
      ArqImagem = DirImagem & "MITADEX" & Aspecto & ".JPG"
    ElseIf Dir(DirImagem & "MITADEX" & Aspecto & ".GIF", FileAttribute.Normal) <> "" Then
      ArqImagem = DirImagem & "MITADEX" & Aspecto & ".GIF"
    ElseIf Dir(DirImagem & "MITADEX" & Aspecto & ".BMP", FileAttribute.Normal) <> "" Then
      ArqImagem = DirImagem & "MITADEX" & Aspecto & ".BMP"
    ElseIf Dir(DirImagem & "MITADEX" & Aspecto & ".PNG", FileAttribute.Normal) <> "" Then
      ArqImagem = DirImagem & "MITADEX" & Aspecto & ".PNG"
    End If

    Dim Achou As Boolean
    Dim oCtrl As Object = Nothing
    If Trim(ArqImagem) <> "" Then
      ' The image goes on every control named PicFundo; only when there is none is it stretched
      ' over the MDI background.
      For Each oCtrl In FMDI.Controls6
        If oCtrl.Name = "PicFundo" Then
          oCtrl.BackgroundImage = VBLibrary.VB6Methods.LoadPicture6(ArqImagem, Nothing, Nothing, Nothing, Nothing)
          Achou = True
        End If
      Next

      If Not Achou Then
        FMDI.BackgroundImage = VBLibrary.VB6Methods.LoadPicture6(ArqImagem, Nothing, Nothing, Nothing, Nothing)
        FMDI.BackgroundImageLayout = Windows.Forms.ImageLayout.Stretch
      End If
    End If
  End Function

  ''' <summary>
  ''' Returns width/gcd and height/gcd as "W:H" by counting divisors of the LCM. For 1920x1080 the
  ''' LCM is 17280, 17280/9 = 1920 and 17280/16 = 1080, giving "16:9".
  ''' </summary>
  Private Function GetAspectRatio() As String
    Dim Largura, Altura As Integer
    If Windows.Forms.Screen.PrimaryScreen.Primary Then
      Largura = Windows.Forms.Screen.PrimaryScreen.Bounds.Width
      Altura = Windows.Forms.Screen.PrimaryScreen.Bounds.Height
    Else
      Largura = Windows.Forms.Screen.AllScreens(1).Bounds.Width
      Altura = Windows.Forms.Screen.AllScreens(1).Bounds.Height
    End If

    Dim Mmc As Long = LCM(Altura, Largura)
    Dim Divisor As Integer = 0
    Dim PropLargura As Integer = 0
    Dim PropAltura As Integer = 0

    ' Divisor starts at 0, and Mmc/0 under "/" is Double infinity rather than an exception, so the
    ' first test just fails.
    While Mmc / Divisor <> Largura
      PropLargura += 1
      Divisor += 1
    End While

    Divisor = 0
    While Mmc / Divisor <> Altura
      PropAltura += 1
      Divisor += 1
    End While

    Return CStr(PropAltura) & ":" & CStr(PropLargura)
  End Function

  ''' <summary>
  ''' Euclid's method: swapping keeps n1 the larger value, and when the remainder reaches 0, n2
  ''' holds the GCD. For 1080 and 1920 the GCD is 120 and the result is 2073600\120 = 17280. A zero
  ''' argument ends in Mod by zero, which throws.
  ''' </summary>
  Public Function LCM(ByVal n1 As Long, ByVal n2 As Long) As Long
    Dim Produto As Long = n1 * n2
    Do
      If n1 <= n2 Then
        Dim Temp As Long = n1
        n1 = n2
        n2 = Temp
      End If
      n1 = n1 Mod n2
    Loop While n1 <> 0
    LCM = Produto \ n2
  End Function

  Public Sub CR_s76CenterForm(ByRef pForm As VBLibrary.VB6Form)
    On Error Resume Next
    pForm.Top = 0
    ' Centers the form horizontally within the MDI width, keeps it at the top, and gives it the
    ' MDI icon.
    pForm.Left = FMDI.Width / 2 - pForm.Width / 2
    pForm.Icon = FMDI.Icon
  End Sub

  ''' <summary>
  ''' Makes sure BIN\stg.bat exists and then runs it hidden without the shell; if the batch cannot
  ''' be ensured, it only shows a notice.
  ''' </summary>
  Public Sub sAbreGravador()
    Dim exe = "BIN\stg.bat"

    If Not fCriaVerificaInic() Then
      Windows.Forms.MessageBox.Show("Gravador de tela não está disponível no momento! Contate o suporte.", "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
      Exit Sub
    End If


    Dim tProcess As New System.Diagnostics.ProcessStartInfo _
        (HSIS.DiretorioRoot + exe)
    tProcess.CreateNoWindow = True
    tProcess.WindowStyle = ProcessWindowStyle.Hidden
    tProcess.UseShellExecute = False
    tProcess.Arguments = ""
    ' Disposing the Process object releases its handle but does not end the started batch.
    Using oProc As System.Diagnostics.Process = System.Diagnostics.Process.Start(tProcess)
      Dim pHand As Integer = oProc.Handle()
    End Using

  End Sub

  ''' <summary>
  ''' Writes Bin\stg.bat once, when it is absent, and returns True when the file already exists or
  ''' was written. Any exception returns False after the writer is disposed.
  ''' </summary>
  Private Function fCriaVerificaInic() As Boolean
    Dim oFile As StreamWriter = Nothing

    Try
      If Not File.Exists(HSIS.DiretorioRoot + "Bin\stg.bat") Then

        oFile = My.Computer.FileSystem.OpenTextFileWriter(HSIS.DiretorioRoot + "Bin\stg.bat", True)
        ' The written line is: start /b /d "%CD%\" HGravaTela.exe. %CD% expands to the batch's
        ' current directory, which the launcher inherits because no working directory is set.
        oFile.WriteLine("start /b /d ""%CD%\"" HGravaTela.exe".Replace("\\", "\"))
        oFile.Close()
      End If

      Return True

    Catch ex As Exception
      If oFile IsNot Nothing Then oFile.Dispose()
      oFile = Nothing
    End Try

  End Function

End Module
