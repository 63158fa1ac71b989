''' <summary>
''' Shows a form that prints one of three report layouts, chosen by the option buttons, through a
''' report manager created on load. The toolbar's exit key unloads the form, and its print key runs
''' the print routine.
''' </summary>
Friend Class fInNrLayImp
	Inherits VBLibrary.VB6Form

    Private Report1 As New CRRelMgr80.CRGerenciadorRelatorios

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        opTpAcomp = New VBLibrary.VB6ControlArray(Of VBLibrary.VB6OptionButton)(New VBLibrary.VB6OptionButton() {opTpAcomp_000, opTpAcomp_001, opTpAcomp_002})
        MyBase.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Logs the report manager on with the stored connection data, picks the layout, passes the
    ''' company name as a formula and runs the report. The hourglass shows meanwhile.
    ''' </summary>
    Private Sub sImprime()

        On Error GoTo LabelErro
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
    Report1.LogOnServer(CR77Lib.CR_oRegConexao.FonteDados, CR77Lib.CR_oRegConexao.UserID, CR77Lib.CR_oRegConexao.UserPWD)
	  ' Option 0 picks "rrinlc" and option 1 picks "rrinlf". Any other state, including option 2,
	  ' falls to "rrinlt".
	  If opTpAcomp(0).Value = True Then
        Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrinlc", False, 0)
      ElseIf opTpAcomp(1).Value = True Then
        Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrinlf", False, 0)
	  Else
        Report1.ReportFileName = CR77Lib.CR_f76MontaNomeExterno("rrinlt", False, 0)
    End If
    ' Single quotes are doubled so the name stays inside the quoted formula, e.g. A'B becomes
    ' 'A''B'.
    Report1.SetFormula("NomEmpr= '" & Replace(CR77LibLogin.HSIS.NomeEmpresa, "'", "''") & "'", 0)
    ' A failed action shows the manager's own error code and message, not Err.
    If Report1.Action(1) = False Then
          Dim i_retCR750 As Short
          
          i_retCR750 = CR77Lib.oErr.CR_ExibeErros((Report1.CodErro), (Report1.MsgErro), 16, "Impressão", 0)
	  End If

LabelSai:

    Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbDefault

    Exit Sub

' Resume clears the error and rejoins the exit path, so the pointer is reset.
LabelErro:

  Dim i_ret77 As Short

  i_ret77 = CR77Lib.oErr.CR_ExibeErros((Err.Number), (Err.Description), 16, "Impressão", 0)

  Resume LabelSai

End Sub
Private Sub cmdTelaOK_Click()
	VBLibrary.VB6Methods.Unload6(Me)
End Sub

	
Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado

    On Error GoTo LabelErro

    Select Case button.Key
                Case "SAI"
          VBLibrary.VB6Methods.Unload6(Me)

                Case "IMPRIME"
              sImprime()
    End Select


LabelSai:

    Exit Sub

LabelErro:

  Dim i_ret77 As Short

  i_ret77 = CR77Lib.oErr.CR_ExibeErros((Err.Number), (Err.Description), 16, "Operação", 0)

  Resume LabelSai

End Sub
Private Sub Form_Load() Handles MyBase.Load
    CR77Lib.setaHelpContextID(Me)
    CR77LibView.CR_s76CenterForm(Me)
    ' mostra título do toolbar

  CRTBAR1.CR_MostraTitulo(CR77LibLogin.HSIS.MostraTituloTBar)
  
  'seta configuração do toolbar
  CRTBAR1.CR_SetBarra("0000001")

  ' Replaces the field's instance, so the preview setting below applies to the object that
  ' sImprime uses.
  Report1 = New CRRelMgr80.CRGerenciadorRelatorios
  
  'modifica dimensões da result windows
    CR77LibRelats.CR_s77SetRPreviewDim(Report1, "Emissão Estrutura Física (Lay-out)")

End Sub
Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
End Sub
End Class
