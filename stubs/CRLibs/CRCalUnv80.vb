' Stands in for CRCalUnv80: the calendar dialog (CRCalendarioUniversal). CR_GetData opens on the
' given date (today when it is not one) and returns the chosen Date, or "" when cancelled.
Namespace CRCalUnv80

    Public Class CRCalendarioUniversal

        Public Function CR_GetData(ByVal DataInicial As String) As Object
            Dim oJanela As New Form With {.Text = "Calendário", .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False,
                .MinimizeBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterScreen}
            Dim oCalendario As New MonthCalendar With {.MaxSelectionCount = 1, .Location = New Point(8, 8)}
            Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cmdCancela As New Button With {.Text = "Cancela", .DialogResult = DialogResult.Cancel}

            If IsDate(DataInicial) Then oCalendario.SetDate(CDate(DataInicial))
            cmdOK.Location = New Point(8, oCalendario.Bottom + 8)
            cmdCancela.Location = New Point(cmdOK.Right + 8, cmdOK.Top)
            oJanela.Controls.AddRange({oCalendario, cmdOK, cmdCancela})
            oJanela.ClientSize = New Size(Math.Max(oCalendario.Right, cmdCancela.Right) + 8, cmdOK.Bottom + 8)
            oJanela.AcceptButton = cmdOK
            oJanela.CancelButton = cmdCancela
            Using oJanela
                If oJanela.ShowDialog() = DialogResult.OK Then Return oCalendario.SelectionStart.Date
            End Using
            Return ""
        End Function

    End Class

End Namespace
