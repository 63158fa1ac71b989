Imports System.Reflection
Imports System.Windows.Forms
Imports RotAnu.CR77LibLogin

' Job 1 and 1a: the external beneficiaries' register (fBenefExt, Rotinas Anuais › Beneficiários Externos)
' and its print (fBenefExtImp), driven through the forms' own controls. Retention code 0588, rubrics 10
' and 20 of company 901, the CNPJ and CPF masks.
Public Class BenefExtTests
    Implements IDisposable

    ''' <summary>
    ''' The test deletes this file before printing and reads it afterwards, so the text it checks
    ''' can only come from that print.
    ''' </summary>
    Private ReadOnly Relatorio As String = Path.Combine(Path.GetTempPath(), "rrbnex_o.txt")

    ''' <summary>
    ''' Each test starts from a clean company 901. Limpa first removes leftovers of an earlier run,
    ''' then the retention code, the two rubrics and the CNPJ (field 4) and CPF (field 6) masks are
    ''' inserted.
    ''' </summary>
    Public Sub New()
        Sessao.Inicia()
        Limpa()
        Executa("INSERT INTO CDRETIR VALUES ('0588', 'TRABALHO SEM VÍNCULO')",
                "INSERT INTO RUBRICA (rubCodEmpresa, rubCodigoRubrica, rubDenominacao) VALUES ('901', 10, 'HONORÁRIOS'), ('901', 20, 'IRRF')",
                "INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '@@.@@@.@@@/@@@@-@@', '##.###.###/####-##'), (6, 'global', '@@@.@@@.@@@-@@', '###.###.###-##')")
    End Sub

    ''' <summary>
    ''' Deletes only the rows keyed to what this class inserts (company 901, code 0588, rubrics 10
    ''' and 20, mask fields 4 and 6), so other data in the database stays.
    ''' </summary>
    Private Sub Limpa()
        Executa("DELETE FROM BENEF_EXT_DETALHE WHERE bedCodEmpresa = '901'", "DELETE FROM BENEF_EXT_HEADER WHERE behCodEmpresa = '901'",
                "DELETE FROM CDRETIR WHERE cadCodDetAssunto = '0588'", "DELETE FROM RUBRICA WHERE rubCodEmpresa = '901' AND rubCodigoRubrica IN (10, 20)",
                "DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global' AND masNroCampo IN (4, 6)")
    End Sub

    ''' <summary>
    ''' The windows are collected with ToList before closing them, because closing a form removes it
    ''' from OpenForms while it is being walked. The privilege string one test sets is then cleared.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each j In Application.OpenForms.OfType(Of Form).Where(Function(x) TypeOf x Is fBenefExt OrElse TypeOf x Is fBenefExtImp).ToList()
            j.Close()
        Next
        RALib.PE_Priv.BenefExt = ""
        Limpa()
    End Sub

    ' As the main window's menu opens it; the year typed and the retention code picked from its list.
    Private Function Abre(d As Dialogos) As fBenefExt
        ' Single makes the test fail unless exactly one register window is open after the menu
        ' click.
        CR77LibView.FMDI.mnuRAOpc(0).PerformClick()
        Dim f = Application.OpenForms.OfType(Of fBenefExt).Single()
        f.txeAnoRef.Text = "2023"
        ' The pick is set before cmdPLst(0) opens the retention-code list, the same order every
        ' use of Escolhe here follows.
        d.Escolhe("0588")
        f.cmdPLst(0).PerformClick()
        Return f
    End Function

    ''' <summary>
    ''' Presses a button of the bar's first child ToolStrip by its item key, such as INCLUI, SALVA,
    ''' CANCELA, IMPRIME, EXCLUI or SAI.
    ''' </summary>
    Private Shared Sub Clica(barra As Control, tecla As String)
        CType(barra.Controls(0), ToolStrip).Items(tecla).PerformClick()
    End Sub

    ''' <summary>
    ''' OnCellClick is protected, so it is invoked by reflection on column 1 of the given row, as a
    ''' user's click there would raise it.
    ''' </summary>
    Private Shared Sub ClicaLinha(g As VBLibrary.VB6MSFlexGrid, linha As Integer)
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g.DataGridView, {New DataGridViewCellEventArgs(1, linha)})
    End Sub

    ''' <summary>
    ''' Skips the grid's first row, joins each other row's cell values with spaces and drops blank
    ''' rows. A detail line thus reads "03 010 HONORÁRIOS 1.234,56".
    ''' </summary>
    Private Shared Function Linhas(g As VBLibrary.VB6MSFlexGrid) As String()
        Return g.DataGridView.Rows.Cast(Of DataGridViewRow).Skip(1).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).Where(Function(s) s.Trim() <> "").ToArray()
    End Function

    <Fact>
    Public Sub BeneficiarioComDuasLinhasIncluidoMostradoImpressoEExcluido()
        Using d As New Dialogos
            Dim f = Abre(d)
            Assert.Equal("0588", f.txCdRetIR.Text)
            Clica(f.CRTBAR1, "INCLUI")
            f.txNroMatric.Text = "7" : f.txNomeBenef.Text = "FULANO DE TAL" : f.txeCPF.Text = "52998224725"
            Clica(f.CRTBAR1, "SALVA")
            ' PostgreSQL's || gives NULL if any part is NULL, so the match shows behCGC was saved
            ' as an empty string and the person type as 1.
            Assert.Equal("FULANO DE TAL|1|52998224725|", Valor("SELECT behNomeBenef || '|' || behTipoPessoa || '|' || behCPF || '|' || behCGC FROM BENEF_EXT_HEADER" &
                " WHERE behCodEmpresa = '901' AND behAnoRef = 2023 AND behNroFilial = 1 AND behCodRetencao = '0588' AND behCodBenefExt = 7"))
            ' After the insert is saved, a change of the name is an edit: save turns on, and cancel brings back the saved name.
            f.txNomeBenef.Text = "FULANO"
            Assert.True(CType(f.CRTBAR1.Controls(0), ToolStrip).Items("SALVA").Enabled)
            Clica(f.CRTBAR1, "CANCELA")
            Assert.Equal("FULANO DE TAL", f.txNomeBenef.Text)

            ' The value 1.234,56 is typed in pt-BR form, and the whole 100 later shows in the grid
            ' as 100,00.
            f.txMesRef.Text = "3" : f.txRub.Text = "10" : f.txVal.Text = "1.234,56" : f.cmdGrava.PerformClick()
            f.txMesRef.Text = "4" : f.txRub.Text = "20" : f.txVal.Text = "100" : f.cmdGrava.PerformClick()
            ' Clearing the number empties the grid. Picking 7 from the beneficiary list then
            ' reloads both the header and its detail lines from the table.
            f.txNroMatric.Text = ""
            Assert.Empty(Linhas(f.grCot))
            d.Escolhe("7")
            f.cmdPLst(1).PerformClick()
            Assert.Equal("FULANO DE TAL", f.txNomeBenef.Text)
            Assert.Equal({"03 010 HONORÁRIOS 1.234,56", "04 020 IRRF 100,00"}, Linhas(f.grCot))

            File.Delete(Relatorio)
            Clica(f.CRTBAR1, "IMPRIME")
            Dim imp = Application.OpenForms.OfType(Of fBenefExtImp).Single()
            imp.optOpc(2).Value = True
            Clica(imp.CRTBAR1, "IMPRIME")
            ' The selection formula ends with a line feed, and rubrics are taken from company 901
            ' or from the blank company '   '.
            Assert.Contains("Seleção: {BENEF_EXT_HEADER.behCodEmpresa} = '901' and {BENEF_EXT_HEADER.behAnoRef} = 2023 and {BENEF_EXT_HEADER.behCodRetencao} = '0588'" &
                " and {RUBRICA.rubCodEmpresa} in ['901', '   '] and {BENEF_EXT_HEADER.behNroFilial} = 1 and {BENEF_EXT_HEADER.behCodBenefExt} = 7" & vbLf, File.ReadAllText(Relatorio))
            Clica(imp.CRTBAR1, "SAI")

            ' Linhas skips row 0, so row 2 is the second detail line. Clicking it loads month 04
            ' into the fields, and cmdExclui then deletes that line only.
            ClicaLinha(f.grCot, 2)
            Assert.Equal("04", f.txMesRef.Text)
            f.cmdExclui.PerformClick()
            Assert.Equal({"03 010 HONORÁRIOS 1.234,56"}, Linhas(f.grCot))
            ' The toolbar's EXCLUI removes the beneficiary together with its remaining line; the
            ' count adds both tables.
            Clica(f.CRTBAR1, "EXCLUI")
            Assert.Equal(0L, Valor("SELECT (SELECT count(*) FROM BENEF_EXT_HEADER) + (SELECT count(*) FROM BENEF_EXT_DETALHE)"))
            ' Each delete asked for confirmation in order: first the line's, then the
            ' beneficiary's.
            Assert.Equal({"Exclusão de Ocorrência: Confirma a exclusão?", "Exclusão: Confirma a exclusão?"}, d.Vistas)
        End Using
    End Sub

    ' SALVA's checks: a name, and a CPF with valid check digits unless the user confirms it; a user
    ' without the delete privilege can't delete.
    <Fact>
    Public Sub SalvaRecusaNomeVazioECpfInvalidoNaoConfirmado()
        ' With this privilege string, the toolbar's EXCLUI is refused, as the last message shows;
        ' Dispose clears it.
        RALib.PE_Priv.BenefExt = "1110"
        Using d As New Dialogos
            Dim f = Abre(d)
            Clica(f.CRTBAR1, "INCLUI")
            f.txNroMatric.Text = "8" : f.txeCPF.Text = "52998224725"
            ' This first SALVA has no name, so it is refused with the "Crítica" message.
            ' 52998224725 passes the check digits and 52998224700 doesn't.
            Clica(f.CRTBAR1, "SALVA")
            f.txNomeBenef.Text = "BELTRANO" : f.txeCPF.Text = "52998224700"
            ' Answering No to the invalid-CPF question keeps the row out of the table, and Yes
            ' then saves the CPF as typed.
            d.Resposta = DialogResult.No
            Clica(f.CRTBAR1, "SALVA")
            Assert.Equal(0L, Valor("SELECT count(*) FROM BENEF_EXT_HEADER WHERE behCodEmpresa = '901'"))
            d.Resposta = DialogResult.Yes
            Clica(f.CRTBAR1, "SALVA")
            Assert.Equal("52998224700", Valor("SELECT behCPF FROM BENEF_EXT_HEADER WHERE behCodEmpresa = '901' AND behCodBenefExt = 8"))
            Clica(f.CRTBAR1, "EXCLUI")
            Assert.Equal(1L, Valor("SELECT count(*) FROM BENEF_EXT_HEADER WHERE behCodEmpresa = '901'"))
            Assert.Equal({"Crítica: Conteúdo inválido ou não informado.", "Confirmação de Parâmetros: CPF inválido. Deseja continuar assim mesmo?",
                          "Confirmação de Parâmetros: CPF inválido. Deseja continuar assim mesmo?", "Exclusão: Usuário sem privilégio para esta operação."}, d.Vistas)
        End Using
    End Sub

    ' A legal person's CNPJ, shown again in a new window through the beneficiary pick list; the rubric
    ' list, a line saved again over itself, and the checks of month, rubric and value (cmdGrava, and Enter on
    ' the value); an unknown number isn't found.
    <Fact>
    Public Sub LinhaGravadaDeNovoSubstituiAAnteriorEMesRubricaOuValorInvalidosSaoRecusados()
        Using d As New Dialogos
            Dim f = Abre(d)
            Clica(f.CRTBAR1, "INCLUI")
            ' opTpPess(1) makes it a legal person, which disables the CPF field so a CNPJ is typed
            ' instead.
            f.opTpPess(1).Value = True
            Assert.False(f.txeCPF.Enabled)
            f.txNroMatric.Text = "9" : f.txNomeBenef.Text = "EMPRESA PRESTADORA" : f.txeCGC.Text = "11222333000181"
            Clica(f.CRTBAR1, "SALVA")
            ' Closing and reopening shows that the CNPJ and the person type are read back from the
            ' table, not kept by the window.
            f.Close()
            f = Abre(d)
            d.Escolhe("9")
            f.cmdPLst(1).PerformClick()
            Assert.Equal("11222333000181", f.txeCGC.Text)
            Assert.True(f.opTpPess(1).Value)

            ' Month 13 and the unknown rubric 30 are refused. Picking 10 from the rubric list
            ' through cmdPLst(2) gives the rubric the later lines use.
            f.txMesRef.Text = "13" : f.txRub.Text = "10" : f.cmdGrava.PerformClick()
            f.txMesRef.Text = "5" : f.txRub.Text = "30" : f.cmdGrava.PerformClick()
            d.Escolhe("10")
            f.cmdPLst(2).PerformClick()
            f.txMesRef.Text = "5" : f.txVal.Text = "abc" : f.cmdGrava.PerformClick()
            ' Enter in the value field checks "abc" again, which gives the fourth "Conteúdo
            ' inválido" message.
            TeclaEnter(f.txVal)
            f.txMesRef.Text = "5" : f.txVal.Text = "50" : f.cmdGrava.PerformClick()
            ' After its line is selected, month 5 with rubric 10 saved again replaces the 50 with
            ' 75,5 instead of adding a line: the grid and the sum both hold 75,50.
            ClicaLinha(f.grCot, 1)
            f.txVal.Text = "75,5" : f.cmdGrava.PerformClick()
            Assert.Equal({"05 010 HONORÁRIOS 75,50"}, Linhas(f.grCot))
            Assert.Equal(75.5D, Valor("SELECT sum(bedValor) FROM BENEF_EXT_DETALHE WHERE bedCodEmpresa = '901' AND bedCodBenefExt = 9 AND bedMesRef = 5"))

            ' The unknown number 99 brings "Registro não encontrado", and the detail frame stays
            ' disabled.
            f.txNroMatric.Text = "99"
            f.cmdMostra.PerformClick()
            Assert.False(f.frBenefDet.Enabled)
            Assert.Equal({"Crítica: Conteúdo inválido ou não informado.", "Crítica: Rubrica não cadastrada.", "Crítica: Conteúdo inválido ou não informado.",
                          "Crítica: Conteúdo inválido ou não informado.", "Crítica: Registro não encontrado."}, d.Vistas)
        End Using
    End Sub
End Class
