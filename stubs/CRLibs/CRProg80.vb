' Stands in for CRProg80: the progress window (CRProgresso) the generation loops update. It opens
' on the first CR_SetProgresso, shows the process and its percentage, offers Cancel while
' CR_iPermiteInterromper holds (CR_SetProgresso then returns False), and closes on CR_Termina.
Namespace CRProg80

    Public Class CRProgresso

        Public Property CR_iTituloJanela As String = ""
        Public Property CR_iTituloProcesso As String = ""
        Public Property CR_iPermiteInterromper As Boolean = True

        Private mJanela As Form
        Private mProcesso As Label
        Private mBarra As ProgressBar
        Private mCancela As Button
        Private mCancelado As Boolean

        Public Function CR_SetProgresso(ByVal Processo As String, ByVal Percentual As Short) As Boolean
            If mJanela Is Nothing Then
                mJanela = New Form With {.Size = New Size(420, 150), .FormBorderStyle = FormBorderStyle.FixedDialog, .ControlBox = False,
                    .StartPosition = FormStartPosition.CenterScreen, .ShowInTaskbar = False, .TopMost = True}
                mProcesso = New Label With {.Dock = DockStyle.Top, .Height = 40}
                mBarra = New ProgressBar With {.Dock = DockStyle.Top}
                mCancela = New Button With {.Text = "Cancela", .Dock = DockStyle.Bottom}
                AddHandler mCancela.Click, Sub() mCancelado = True
                mJanela.Controls.AddRange({mCancela, mBarra, mProcesso})
                mCancelado = False
                mJanela.Show()
            End If
            mJanela.Text = CR_iTituloJanela
            mProcesso.Text = CR_iTituloProcesso & vbCrLf & Processo
            mBarra.Value = Math.Max(0, Math.Min(100, Percentual))
            mCancela.Visible = CR_iPermiteInterromper
            Application.DoEvents()
            Return Not mCancelado
        End Function

        Public Sub CR_Termina()
            If mJanela IsNot Nothing Then mJanela.Dispose()
            mJanela = Nothing
        End Sub

    End Class

End Namespace
