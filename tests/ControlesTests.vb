Imports System.Reflection
Imports System.Windows.Forms
Imports RotAnu.CR77LibView

' Issue 6: the company controls on the program's forms.
Public Class ControlesTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts a session and adds global edit masks for field numbers 4 and 6; Dispose
    ''' deletes exactly these two rows, so the table is left as it was found.
    ''' </summary>
    Public Sub New()
        Sessao.Inicia()
        Executa("INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '@@.@@@.@@@/@@@@-@@', '##.###.###/####-##'), (6, 'global', '@@@.@@@.@@@-@@', '###.###.###-##')")
    End Sub

    ''' <summary>
    ''' Open forms are closed first, then the two mask rows the constructor added are deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        FechaTelas()
        Executa("DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global' AND masNroCampo IN (4, 6)")
    End Sub

    ' fBenefExt's toolbar shows the buttons its Load and handlers ask for ("-" disabled); a disabled button raises no
    ' Clicado; INCLUI, SAI (refused while the insert is pending) and CANCELA reach CRTBAR1_Clicado by their keys.
    <Fact>
    Public Sub BarraMostraOsBotoesDaTelaESoOsHabilitadosChegamAoClicado()
        ' Dialogos answers the message box raised by the refused exit and keeps its text in Vistas
        ' for the last assertion.
        Using d As New Dialogos
            Dim f = Abre(Of fBenefExt)(FMDI.mnuRAOpc(0))
            Dim b = CType(f.CRTBAR1.Controls(0), ToolStrip)
            ' Lists only available items, in toolbar order, each name followed by "-" when
            ' disabled; a hidden item does not appear at all.
            Dim estado = Function() String.Join(" ", b.Items.Cast(Of ToolStripItem).Where(Function(i) i.Available).Select(Function(i) i.Name & If(i.Enabled, "", "-")))
            Assert.Equal("INCLUI ALTERA- EXCLUI- SALVA- CANCELA- IMPRIME- SAI", estado())
            ' SALVA is disabled at this point, so this click must change nothing: the next state
            ' differs from the first only by what INCLUI does.
            b.Items("SALVA").PerformClick()
            b.Items("INCLUI").PerformClick()
            Assert.Equal("INCLUI- ALTERA- EXCLUI- SALVA CANCELA IMPRIME- SAI", estado())
            ' While the insert is pending the exit is refused with a message box, so the form must
            ' still be alive afterwards.
            b.Items("SAI").PerformClick()
            Assert.False(f.IsDisposed)
            b.Items("CANCELA").PerformClick()
            b.Items("SAI").PerformClick()
            Assert.True(f.IsDisposed)
            Assert.Equal({"Crítica: Conclua ou cancele a operação em andamento."}, d.Vistas)
        End Using
    End Sub

    ' fInNrArqMgTab's rubric lists: the company's enabled rubrics by code, by name after a click on that column;
    ' the chosen row's code goes to the field; Cancel leaves the other field empty.
    <Fact>
    Public Sub ListaDeRubricasOrdenaPelaColunaEDevolveOCodigoEscolhido()
        ' Codes 610 and 620 (rubHabilitada 0 and NULL) are expected in the list and 630
        ' (rubHabilitada 1) is not; the Finally block removes the rows even when an assertion
        ' fails.
        Executa("INSERT INTO RUBRICA (rubCodEmpresa, rubCodigoRubrica, rubDenominacao, rubHabilitada) VALUES ('901', 610, 'SALÁRIO', 0), ('901', 620, 'ADICIONAL', NULL), ('901', 630, 'ANTIGA', 1)")
        Dim vistas As New List(Of String)
        Try
            ' The first pick list is recorded, sorted by its name column, recorded again and
            ' accepted; any later one is recorded and cancelled. Returning True keeps Dialogos
            ' from logging the window in Vistas.
            Using d As New Dialogos With {.OutraJanela = Function(j)
                                                             Dim l = j.Controls.OfType(Of ListView).Single()
                                                             Dim linhas = Function() String.Join(", ", l.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text))
                                                             vistas.Add(j.Text & ": " & linhas())
                                                             ' The first window leaves one entry here, so it goes
                                                             ' on to sort; the second window brings the count to
                                                             ' three and is cancelled.
                                                             If vistas.Count > 1 Then
                                                                 j.DialogResult = DialogResult.Cancel
                                                                 Return True
                                                             End If
                                                             ' OnColumnClick is protected, so reflection invokes
                                                             ' it to raise ColumnClick for column 1 as a header
                                                             ' click would.
                                                             GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(l, {New ColumnClickEventArgs(1)})
                                                             vistas.Add(linhas())
                                                             ' The field is expected to get 620, which is the top
                                                             ' row once the list is sorted by name.
                                                             j.DialogResult = DialogResult.OK
                                                             Return True
                                                         End Function}
                Dim f = Abre(Of fInNrArqMgTab)(FMDI.mnuINGAMOpc(2))
                f.cmdPlst(0).PerformClick()
                ' The second button's list is cancelled, so its field must stay empty.
                f.cmdPlst(1).PerformClick()
                Assert.Equal({"620", ""}, {f.txProv.Text, f.txDesc.Text})
                ' OutraJanela handled both windows, so nothing reached Vistas.
                Assert.Empty(d.Vistas)
            End Using
        Finally
            Executa("DELETE FROM RUBRICA WHERE rubCodEmpresa = '901' AND rubCodigoRubrica IN (610, 620, 630)")
        End Try
        ' The third entry shows the second list in code order again: the first window's name sort
        ' does not carry over to a new opening.
        Assert.Equal({"Rubricas: 610 SALÁRIO, 620 ADICIONAL", "620 ADICIONAL, 610 SALÁRIO", "Rubricas: 610 SALÁRIO, 620 ADICIONAL"}, vistas)
    End Sub

End Class
