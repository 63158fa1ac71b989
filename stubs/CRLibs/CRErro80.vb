' Stand-in for the company library CRErro80 (CRGerenciadorDeErros): shows the program's messages
' and errors in message boxes and returns the button chosen. The texts of the message codes come
' from CRErro80.txt, shipped next to the program (one "code=text" per line).
Imports CRCfgMgr80

Namespace CRErro80

    Public Class CRGerenciadorDeErros

        Public Const CRShowMsg As Integer = MsgBoxStyle.Critical

        Private Shared mTextos As Dictionary(Of String, String)
        Private mAviso As Form

        ' The text of a message code, or "Mensagem nº n" for a code the file does not hold.
        Friend Shared Function Texto(ByVal Codigo As Integer) As String
            If mTextos Is Nothing Then mTextos = If(LeArquivo("CRErro80.txt"), New Dictionary(Of String, String))
            Return If(mTextos.ContainsKey(CStr(Codigo)), mTextos(CStr(Codigo)), "Mensagem nº " & Codigo)
        End Function

        Public Function CR_Msg(ByVal CodMsg As Integer, Optional ByVal Estilo As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Titulo As String = "") As Short
            Return MsgBox(Texto(CodMsg), Estilo, Titulo)
        End Function

        ' An error with its own description (TipoErro 0) shows its number and that description;
        ' otherwise the text of the code is shown, followed by the extra text.
        Public Function CR_ExibeErros(ByVal CodErro As Integer, ByVal MsgErro As String, ByVal Estilo As MsgBoxStyle, Optional ByVal Onde As String = "", Optional ByVal TipoErro As Integer = 0) As Short
            Dim s As String = If(TipoErro = 0 AndAlso MsgErro <> "", "Erro nº " & CodErro, Texto(CodErro))
            If MsgErro <> "" Then s &= vbNewLine & MsgErro
            Return MsgBox(s, Estilo, Onde)
        End Function

        ' Asks what to do about a run-time error: 3 abort, 4 retry, 5 ignore.
        Public Function CR_TrataErros(ByVal NroErro As Integer, ByVal Descricao As String, Optional ByVal Estilo As Integer = 0, Optional ByVal Onde As String = "") As Short
            Return MsgBox("Erro nº " & NroErro & vbNewLine & Descricao, MsgBoxStyle.AbortRetryIgnore Or CType(Estilo And &HF0, MsgBoxStyle), Onde)
        End Function

        ' A "please wait" window without buttons, on a thread of its own until CR_HideStaticMsg.
        Public Function CR_ShowStaticMsg(ByVal Msg As String) As Threading.Thread
            Dim t As New Threading.Thread(
                Sub()
                    mAviso = New Form With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .ControlBox = False, .StartPosition = FormStartPosition.CenterScreen, .Size = New Size(360, 100), .TopMost = True}
                    mAviso.Controls.Add(New Label With {.Text = Msg, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
                    Application.Run(mAviso)
                End Sub)
            t.SetApartmentState(Threading.ApartmentState.STA)
            t.IsBackground = True
            t.Start()
            Return t
        End Function

        Public Sub CR_HideStaticMsg(ByVal Msg As String)
            If mAviso IsNot Nothing Then mAviso.Invoke(New MethodInvoker(AddressOf mAviso.Close))
            mAviso = Nothing
        End Sub

    End Class

End Namespace
