Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the modal windows a job opens, as a user would: message boxes (their text is kept in Vistas),
''' the Save As / Open dialogs (the file name given in Arquivo, or the next one queued in Arquivos) and any
''' other modal form (handed to OutraJanela, or closed). Runs on a WinForms timer, so it works inside the job's own modal loops.
''' </summary>
Public Class Dialogos
    Implements IDisposable

    Public ReadOnly Vistas As New List(Of String)
    Public Resposta As DialogResult = DialogResult.Yes
    Public Arquivo As String
    Public Arquivos As New Queue(Of String)
    Public OutraJanela As Func(Of Form, Boolean)
    Private WithEvents oTimer As New Timer With {.Interval = 100}

    Public Sub New()
        oTimer.Start()
    End Sub

    Private Sub oTimer_Tick(sender As Object, e As EventArgs) Handles oTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse Not f.Visible Then Continue For
            Dim nome = f.GetType().FullName
            If nome.EndsWith("MessageBoxForm") Then
                Dim t = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Vistas.Add(f.Text & ": " & CStr(t?.GetValue(f)))
                f.DialogResult = Resposta
            ElseIf nome.EndsWith("CommonDialog+DialogForm") Then
                If Arquivos.Count > 0 Then Arquivo = Arquivos.Dequeue()
                If Arquivo Is Nothing Then
                    f.DialogResult = DialogResult.Cancel
                Else
                    Dim nomeArq = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.Visible AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                    If nomeArq IsNot Nothing Then nomeArq.Text = Arquivo
                    f.AcceptButton.PerformClick()
                End If
            ElseIf OutraJanela Is Nothing OrElse Not OutraJanela(f) Then
                Vistas.Add("janela: " & f.Text)
                f.DialogResult = DialogResult.Cancel
            End If
            Exit For
        Next
    End Sub

    ' The next pick lists are answered with the row of this code.
    Public Sub Escolhe(codigo As String)
        OutraJanela = Function(j)
                          j.Controls.OfType(Of ListView).First().Items.Cast(Of ListViewItem).First(Function(i) i.Text = codigo).Selected = True
                          j.DialogResult = DialogResult.OK
                          Return True
                      End Function
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oTimer.Stop()
        oTimer.Dispose()
    End Sub
End Class
