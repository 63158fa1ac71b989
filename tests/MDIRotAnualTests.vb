Imports System.Windows.Forms
Imports RotAnu.CR77Lib
Imports RotAnu.CR77LibLogin
Imports RotAnu.CR77LibView

' The main window behind the licence and key checks, worked through its own menus.
Public Class MDIRotAnualTests
    Implements IDisposable

    Public Sub New()
        Sessao.Inicia()
        Executa("INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '@@.@@@.@@@/@@@@-@@', '##.###.###/####-##'), (6, 'global', '@@@.@@@.@@@-@@', '###.###.###-##'), " &
                "(5, 'global', '@@.@@@.@@@@@/@@', '##.###.#####/##'), (20, 'global', '@@@.@@@.@@@/@@@-@@', '###.###.###/###-##'), (12, 'global', '@@@@@@@', '#######')",
                "INSERT INTO DB_VERSAO VALUES ('7700SP01', CURRENT_DATE)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Executa("DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global'", "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP01'")
    End Sub

    Private Shared Function Aberta(ByVal nome As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = nome AndAlso f.Visible)
    End Function

    <Theory>
    <InlineData("mnuRAOpc", 0, "fBenefExt")>
    <InlineData("mnuRAOpc", 2, "f76Dirf2018ES")>
    <InlineData("mnuRAOpc", 3, "f76Dirf2018RRA")>
    <InlineData("mnuRAOpc", 5, "f77ComprovRendimentos2013")>
    <InlineData("mnuRAOpc", 6, "f77ComprovRendimentosRRA2013")>
    <InlineData("mnuRAOpc", 9, "f77Rais2018AvPrj")>
    <InlineData("mnuINGAMOpc", 0, "fInNrArqMgFol")>
    <InlineData("mnuINGAMOpc", 1, "f76IN086Cad")>
    <InlineData("mnuINGAMOpc", 2, "fInNrArqMgTab")>
    <InlineData("mnuINDcAOpc", 0, "fInNrRlAcomp")>
    <InlineData("mnuINDcAOpc", 1, "fInNrRegImp")>
    <InlineData("mnuINDcAOpc", 2, "fInNrLayImp")>
    <InlineData("mnuINDcAOpc", 3, "fInNrEtq")>
    <InlineData("mnuOpcManad", 0, "fManadArqMg")>
    <InlineData("mnuOpcManad", 1, "fManadArqMg1002")>
    <InlineData("mnuPrGAMOpc", 0, "fPrNrArqMgFol")>
    <InlineData("mnuPrGAMOpc", 1, "fPrNrArqMgCad")>
    <InlineData("mnuPrGAMOpc", 2, "fPrNrArqMgTab")>
    <InlineData("mnuPrDcAOpc", 0, "fInNrRlAcomp")>
    <InlineData("mnuPrDcAOpc", 1, "fInNrLayImp")>
    <InlineData("mnuPrDcAOpc", 2, "fInNrEtq")>
    Public Sub CadaItemDeMenuAbreSuaTela(ByVal menu As String, ByVal indice As Integer, ByVal tela As String)
        Using d As New Dialogos
            CallByName(FMDI, menu, CallType.Get)(indice).PerformClick()
            Dim f = Aberta(tela)
            Assert.NotNull(f)
            VBLibrary.VB6Methods.Unload6(f)
            Assert.Empty(d.Vistas)
        End Using
    End Sub

End Class
