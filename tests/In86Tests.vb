Imports System.Windows.Forms
Imports RotAnu.CR77LibLogin

' Jobs 11 to 20: the IN SRF 086 and Portaria INSS 42 files (menus IN SRF 086 and Portaria INSS 42 › Geração) and
' their accompanying documents. Test data, company 901: ANA (86001) has a MENSAL payroll for January 2023, paid
' 05/02 (salary 3000, INSS 330, one IR dependant), and a FERIAS payroll from 16/01, paid 14/01 (1500, two IR
' dependants); BRUNO (86002, dismissed 01/01/2023) a MENSAL one (2000,50). Rubric 900 (group 5.1, the IRRF base)
' takes rubric 1 less rubric 500; rubric 901 (group 5.2, the INSS base) takes rubric 1.
Public Class In86Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test queues the file names that `d.Arquivos` hands out when a job asks where to save,
    ''' and reads `d.Vistas` for the messages shown; an empty `d.Vistas` means the job raised no
    ''' message.
    ''' </summary>
    Private ReadOnly d As New Dialogos
    ''' <summary>
    ''' `GetTempPath` ends with a directory separator, so every path below is built by plain
    ''' concatenation, as in Temp &amp; "FOLPAGTO".
    ''' </summary>
    Private Shared ReadOnly Temp As String = Path.GetTempPath()

    Public Sub New()
        Sessao.Inicia()
        ' Cleaning before inserting means rows or files left by an interrupted earlier run cannot
        ' duplicate keys or satisfy a `File.Exists` check.
        Limpa()
        Sessao.Executa(
            "INSERT INTO TIPOFOLHA (tflCodEmpresa, tflCodFolha, tflTipoFolha, tflDenominRotina) VALUES ('901', '0101', 0, 'MENSAL'), ('901', '0201', 1, 'FERIAS')",
            "INSERT INTO RUBRICA (rubCodEmpresa, rubCodigoRubrica, rubDenominacao, rubTipo) VALUES ('901', 1, 'SALÁRIO', 'P'), ('901', 500, 'INSS', 'D'), " &
                "('901', 900, 'BASE IR', 'B'), ('901', 901, 'BASE INSS', 'B')",
            "INSERT INTO GRUPAMENTO_RUBRICA (grrCodEmpresa, grrCodGrupo, grrCodSubGrupo, grrCodigoRubrica) VALUES ('901', 5, 1, 900), ('901', 5, 2, 901)",
            "INSERT INTO BASE (basCodEmpresa, basCodigoRubricaBase, basCodigoRubricaIncid, basOperacao) VALUES ('901', 900, 1, 0), ('901', 900, 500, 1), ('901', 901, 1, 0)",
            "INSERT INTO PESSOA_PESS VALUES (86001, '01', 11, 'ANA ARAÚJO'), (86002, '01', 12, 'BRUNO')",
            "INSERT INTO PESSOA_FISICA (pfiCodPessoa, pfiCPFNumeroDigito, pfiPISNumeroDigito, pfiDataNascim) VALUES " &
                "(86001, '52998224725', '12345678901', '1980-05-10'), (86002, '11144477735', '10987654321', '1990-07-20')",
            "INSERT INTO PESSOA_FUNC VALUES (86001, '2010-03-01', '1', '0'), (86002, '2015-06-01', '1', '0')",
            "INSERT INTO PESSOA_FIS_FUNC (pffCodPessoa, pffDtRescisao) VALUES (86001, NULL), (86002, '2023-01-01')",
            "INSERT INTO CES_CARGO VALUES ('C1', '901', 'ANALISTA', '252105', '')", "INSERT INTO EMPRESA_DESCRITOR VALUES ('901', '901', '901')",
            "INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihTipoFolhaSecund, fihCodPessoa, fihDataPagto, fihDataCompet, fihTipoFolha, fihDtInicVigencia, " &
                "fihDtFimVigencia, fihCaracFolha, fihNroFilial, fihNroMatrExterno, fihCodCargo, fihDepIRRF, fihDepSalFamilia) VALUES " &
                "('901', '0101', 86001, '2023-02-05', 202301, '01', '2023-01-01', '2023-01-31', 0, 1, 11, 'C1', 1, 2), " &
                "('901', '0201', 86001, '2023-01-14', 202301, '02', '2023-01-16', '2023-01-31', 0, 1, 11, 'C1', 2, 2), " &
                "('901', '0101', 86002, '2023-02-05', 202301, '01', '2023-01-01', '2023-01-31', 0, 1, 12, 'C1', 0, 0)")
        ' Person 86001's MENSAL payroll is rubric 1 = 3000 and rubric 500 = 330, so its IRRF base
        ' (900 = 1 − 500) is 2670 and its INSS base (901 = 1) is 3000.
        Detalhe(86001, "0101", "2023-01-01", 1, 3000, 500, 330)
        ' The FERIAS payroll has only rubric 1, so both of its bases equal 1500.
        Detalhe(86001, "0201", "2023-01-16", 1, 1500)
        Detalhe(86002, "0101", "2023-01-01", 1, 2000.5)
    End Sub

    ' A payroll's rubric values (rubric, value, rubric, value ...).
    Private Shared Sub Detalhe(cod As Integer, folha As String, vigencia As String, ParamArray rubricas As Double())
        ' The array is read in pairs: even positions hold the rubric code and odd positions its
        ' value, so (1, 3000, 500, 330) inserts two detail rows.
        For i = 0 To rubricas.Length - 1 Step 2
            ' `Left(folha, 2)` turns "0101" into the finTipoFolha "01" that matches the header's
            ' fihTipoFolha. `Str` writes the value with a point as decimal separator whatever the
            ' culture, so 2000.5 reaches SQL as " 2000.5".
            Sessao.Executa("INSERT INTO FICHAFINANC_DETALHE (finCodPessoa, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, " &
                "finCodigoRubrica, finValorMonetario) VALUES (" & cod & ", 202301, '" & Left(folha, 2) & "', '" & folha & "', '" & vigencia & "', 0, " & rubricas(i) & ", " & Str(rubricas(i + 1)) & ")")
        Next
    End Sub

    Private Sub Limpa()
        ' These are the generated files and the report outputs. `File.Delete` does nothing for a
        ' missing file, so the loop works on a clean folder too.
        For Each a In {"FOLPAGTO", "CADCOLAB", "TABCODIG", "FOLPGHED", "FOLPGDET", "rrinra_o.txt", "rrinfu_o.txt", "rrinlf_o.txt", "rrinet_o.txt"}
            File.Delete(Temp & a)
        Next
        ' The MASCARA_EDICAO 'global' rows are removed because only the documents test inserts
        ' them. The INSTRNR* tables are emptied so each test sees only the control rows its own
        ' run writes.
        Sessao.Executa("DELETE FROM TIPOFOLHA WHERE tflCodEmpresa = '901'", "DELETE FROM RUBRICA WHERE rubCodEmpresa = '901'",
            "DELETE FROM GRUPAMENTO_RUBRICA WHERE grrCodEmpresa = '901'", "DELETE FROM BASE WHERE basCodEmpresa = '901'",
            "DELETE FROM PESSOA_PESS WHERE pesCodPessoa IN (86001, 86002)", "DELETE FROM PESSOA_FISICA WHERE pfiCodPessoa IN (86001, 86002)",
            "DELETE FROM PESSOA_FUNC WHERE pfuCodPessoa IN (86001, 86002)", "DELETE FROM PESSOA_FIS_FUNC WHERE pffCodPessoa IN (86001, 86002)",
            "DELETE FROM CES_CARGO WHERE CodEmpresa = '901'", "DELETE FROM EMPRESA_DESCRITOR WHERE dcrCodEmpresa = '901'",
            "DELETE FROM FICHAFINANC_HEADER WHERE fihCodEmpresa = '901'", "DELETE FROM FICHAFINANC_DETALHE WHERE finCodPessoa IN (86001, 86002)",
            "DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global'",
            "DELETE FROM INSTRNRFOL WHERE infCodEmpresa = '901'", "DELETE FROM INSTRNRCAD WHERE incCodEmpresa = '901'", "DELETE FROM INSTRNRTAB WHERE intCodEmpresa = '901'")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are closed before the dialogs and data go away, so the next test opens fresh form
        ' instances rather than ones holding this test's choices.
        FechaTelas()
        d.Dispose()
        Limpa()
    End Sub

    ' The user clicks the field and types.
    Private Shared Sub Digita(c As Control, texto As String)
        ' Focusing before setting the text lets any focus-driven handler on the field run as it
        ' would for a real user.
        c.Focus()
        c.Text = texto
    End Sub

    Private Shared Sub Periodo(f As Form, inicio As String, fim As String)
        ' `Find` searches nested containers and takes the first match. Every period form names its
        ' fields txeDataInicio and txeDataFinal, which lets the Theory use this with a form known
        ' only by name.
        Digita(f.Controls.Find("txeDataInicio", True)(0), inicio)
        Digita(f.Controls.Find("txeDataFinal", True)(0), fim)
    End Sub

    ' Clicks the button, saving the files the job asks for under the names given (in the temp folder); their lines.
    Private Function Gera(botao As Button, ParamArray arqs As String()) As String()()
        ' Names left in the queue by an earlier click, for example after a cancel, are dropped so
        ' the job takes exactly the names given here, in order.
        d.Arquivos.Clear()
        For Each a In arqs
            d.Arquivos.Enqueue(Temp & a)
        Next
        botao.PerformClick()
        ' The result has one entry per name, in argument order. A file the job never wrote gives
        ' Nothing, which tests assert with `Assert.Null`; a file written with no lines gives an
        ' empty array.
        Return arqs.Select(Function(a) If(File.Exists(Temp & a), File.ReadAllLines(Temp & a), Nothing)).ToArray()
    End Function

    ' The table's rows of the company: type|number|text.
    Private Shared Function Tabela(nome As String, pre As String, Optional texto As String = "Texto") As List(Of String)
        ' `pre` is the column prefix of the control table ("inf", "inc", "int"). Rows come ordered
        ' by type then record number, so A rows precede B and C, and the comparison is
        ' order-sensitive.
        Dim l As New List(Of String), rs = HSIS.BDConexao.Execute("SELECT * FROM " & nome & " WHERE " & pre & "CodEmpresa = '901' ORDER BY " & pre & "Tipo, " & pre & "NroReg")
        Do Until rs.EOF
            l.Add(rs.Fields(pre & "Tipo").Value & "|" & rs.Fields(pre & "NroReg").Value & "|" & rs.Fields(pre & texto).Value)
            rs.MoveNext()
        Loop
        Return l
    End Function

    Private Shared Sub Clica(f As Form, tecla As String)
        ' The toolbar's first child control is cast to `ToolStrip` and its item is picked by key,
        ' as in "IMPRIME".
        CType(f.Controls.Find("CRTBAR1", True)(0).Controls(0), ToolStrip).Items(tecla).PerformClick()
    End Sub

    <Fact>
    Public Sub FolhaIN86GeraOArquivoDosLancamentosEATabela()
        CR77LibView.FMDI.mnuINGAMOpc(0).PerformClick()
        ' The My.Forms default instance is the same form the menu click opened, so its controls
        ' can be driven directly.
        Dim f = RotAnu.My.MyProject.Forms.fInNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.cmdSelTodos.PerformClick()
        ' In the expected lines, the value is written with two implied decimals: 3000 becomes
        ' 300000 and 2000.50 becomes 200050. The final S marks rubrics 1 and 500, both taken into
        ' base 900.
        Dim l = Gera(f.cmdGeraAMFol, "FOLPAGTO")(0)
        Assert.Empty(d.Vistas)
        ' type, person, competence, payment, rubric, value (2 decimals), P/D, in the IRRF base
        Assert.Equal({"386001       160120231401202300100000000000150000PS",
                      "186001       010120230502202300100000000000300000PS",
                      "186001       010120230502202350000000000000033000DS",
                      "186002       010120230502202300100000000000200050PS"}, l)
        ' The four records go in as both the A and the B rows, since four is fewer than thirty.
        ' C|4|1 carries the record count.
        Assert.Equal({"A|1|" & l(0), "A|2|" & l(1), "A|3|" & l(2), "A|4|" & l(3), "B|1|" & l(0), "B|2|" & l(1), "B|3|" & l(2), "B|4|" & l(3), "C|4|1"},
                     Tabela("INSTRNRFOL", "inf"))
    End Sub

    <Fact>
    Public Sub FolhaIN86ComTiposDeFolhaEscolhidosECriterioDeCaixa()
        CR77LibView.FMDI.mnuINGAMOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fInNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.cmdSelTodos.PerformClick()
        ' Deselecting every type leaves the job with nothing to choose, so it refuses before
        ' asking for a file name and `Gera` returns Nothing.
        f.cmdDesmTodos.PerformClick()
        Assert.Null(Gera(f.cmdGeraAMFol, "FOLPAGTO")(0))
        Assert.Equal({"Crítica: Selecione ao menos um tipo de folha."}, d.Vistas)
        ' Only the first entry (MENSAL) is selected, so the FERIAS line of 86001 drops out of the
        ' output.
        f.lstTpFol.Selected(0) = True
        Dim mensal = {"186001       010120230502202300100000000000300000PS", "186001       010120230502202350000000000000033000DS",
                      "186002       010120230502202300100000000000200050PS"}
        Assert.Equal(mensal, Gera(f.cmdGeraAMFol, "FOLPAGTO")(0))
        ' by competence, February has no payroll; by cash, the competences around it paid in February count
        Periodo(f, "01/02/2023", "28/02/2023")
        ' The file is still created but has no lines, which `Assert.Empty` checks (it would fail
        ' on Nothing); a message is shown as well.
        Assert.Empty(Gera(f.cmdGeraAMFol, "FOLPAGTO")(0))
        Assert.Equal("Crítica: Não há registros para processar.", d.Vistas.Last())
        ' With the cash criterion, the MENSAL payrolls of competence January paid on 05/02 fall
        ' inside February, giving the same three lines. The payroll-enrollment frame and its first
        ' option are disabled and cleared.
        f.opCrIdent(1).PerformClick()
        Assert.False(f.frEnqFol.Enabled Or f.opEnqFol(0).Enabled Or f.opEnqFol(0).Value)
        Assert.Equal(mensal, Gera(f.cmdGeraAMFol, "FOLPAGTO")(0))
        f.opCrIdent(0).PerformClick()
        ' Going back to the competence criterion re-enables the first enrollment option and
        ' selects it again.
        Assert.True(f.opEnqFol(0).Enabled And f.opEnqFol(0).Value)
    End Sub

    ' The table keeps the first 30 records (A) and the last 30 (B) for the documents.
    <Fact>
    Public Sub FolhaIN86GuardaOsTrintaPrimeirosEOsTrintaUltimos()
        ' This adds 35 rubrics (1001 to 1035), each worth 1 for person 86002, so the file holds 4
        ' + 35 = 39 records.
        Sessao.Executa("INSERT INTO RUBRICA (rubCodEmpresa, rubCodigoRubrica, rubTipo) SELECT '901', g, 'P' FROM generate_series(1001, 1035) g",
            "INSERT INTO FICHAFINANC_DETALHE (finCodPessoa, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finCodigoRubrica, finValorMonetario) " &
                "SELECT 86002, 202301, '01', '0101', '2023-01-01', 0, g, 1 FROM generate_series(1001, 1035) g")
        CR77LibView.FMDI.mnuINGAMOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fInNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.cmdSelTodos.PerformClick()
        Dim l = Gera(f.cmdGeraAMFol, "FOLPAGTO")(0)
        Assert.Equal(39, l.Length)
        ' A keeps records 1 to 30. B keeps the last 30, which are records 10 to 39: `Skip(9)`
        ' drops the first nine and the index is offset by 10. C|39|1 holds the total.
        Assert.Equal(l.Take(30).Select(Function(x, i) "A|" & i + 1 & "|" & x).Concat(l.Skip(9).Select(Function(x, i) "B|" & i + 10 & "|" & x)).Append("C|39|1"),
                     Tabela("INSTRNRFOL", "inf"))
    End Sub

    ' Rubric 650 (the IRRF base) net of rubric 425 goes out twice, under the Desconto and the Provento codes picked from
    ' the rubric lists; the code table names them with the descriptions picked.
    <Fact>
    Public Sub Rubrica650SaiComoDescontoEProventoEscolhidos()
        Sessao.Executa("INSERT INTO RUBRICA (rubCodEmpresa, rubCodigoRubrica, rubDenominacao, rubTipo) VALUES ('901', 425, 'DEDUÇÃO', 'D'), ('901', 650, 'BASE IRRF', 'B'), " &
            "('901', 651, 'IRRF PROVENTO', 'A'), ('901', 652, 'IRRF DESCONTO', 'A')")
        ' Rubric 650 is 1000 and rubric 425 is 300, so the net value written is 700, which appears
        ' as 70000.
        Detalhe(86002, "0101", "2023-01-01", 425, 300, 650, 1000)
        CR77LibView.FMDI.mnuINGAMOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fInNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.lstTpFol.Selected(0) = True
        ' The frame for the rubric 650 picks is enabled only while the checkbox is ticked.
        Assert.False(f.frRub650.Enabled)
        f.chkProcRub650.Value = 1
        Assert.True(f.frRub650.Enabled)
        Gera(f.cmdGeraAMFol, "FOLPAGTO")
        Assert.Equal({"Crítica: Informe as rubricas de provento e de desconto."}, d.Vistas)
        ' `Escolhe` sets the code the list dialog returns. Button 0 picks the Provento (651) and
        ' button 1 the Desconto (652).
        d.Escolhe("651") : f.cmdPlst(0).PerformClick()
        d.Escolhe("652") : f.cmdPlst(1).PerformClick()
        ' `Skip(3)` passes over the three MENSAL lines seeded in the constructor. The trailing N
        ' marks rubrics outside base 900; 652 (D) comes before 651 (P), each carrying 700.
        Assert.Equal({"186002       010120230502202342500000000000030000DN", "186002       010120230502202365200000000000070000DN",
                      "186002       010120230502202365100000000000070000PN"}, Gera(f.cmdGeraAMFol, "FOLPAGTO")(0).Skip(3))

        CR77LibView.FMDI.mnuINGAMOpc(2).PerformClick()
        Dim t = RotAnu.My.MyProject.Forms.fInNrArqMgTab
        ' The generation date typed here leads every table line as 15032023, followed by the
        ' three-digit rubric and its description without accents.
        Digita(t.txeDtGeracao, "15/03/2023")
        d.Escolhe("651") : t.cmdPlst(0).PerformClick()
        d.Escolhe("652") : t.cmdPlst(1).PerformClick()
        ' (the rubrics in the table's order; 650 as the Desconto, then the Provento)
        Dim l = Gera(t.cmdGeraAMTab, "TABCODIG")(0).Select(Function(x) x.TrimEnd()).ToList()
        ' Base rubrics 650, 900 and 901 are absent; 651 and 652 appear with their descriptions.
        ' Sorting makes the check independent of output order, and the next line checks the one
        ' order that matters.
        Assert.Equal({"15032023001SALARIO", "15032023425DEDUCAO", "15032023500INSS", "15032023651IRRF PROVENTO", "15032023652IRRF DESCONTO"}, l.OrderBy(Function(x) x))
        Assert.Equal(l.IndexOf("15032023652IRRF DESCONTO") + 1, l.IndexOf("15032023651IRRF PROVENTO"))
        ' C|5|1 counts the five table lines.
        Assert.Equal("C|5|1", Tabela("INSTRNRTAB", "int").Last())
    End Sub

    ' A company with no rubric in group 5.1 (the IRRF base) still gets its file, every rubric out of the base.
    <Fact>
    Public Sub FolhaIN86SemRubricaNaBaseDoIRRF()
        ' With no rubric in group 5.1 there is no IRRF base, so the file is still produced and
        ' every line ends in N instead of S.
        Sessao.Executa("DELETE FROM GRUPAMENTO_RUBRICA WHERE grrCodEmpresa = '901' AND grrCodGrupo = 5 AND grrCodSubGrupo = 1")
        CR77LibView.FMDI.mnuINGAMOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fInNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.cmdSelTodos.PerformClick()
        Assert.Equal({"386001       160120231401202300100000000000150000PN",
                      "186001       010120230502202300100000000000300000PN",
                      "186001       010120230502202350000000000000033000DN",
                      "186002       010120230502202300100000000000200050PN"}, Gera(f.cmdGeraAMFol, "FOLPAGTO")(0))
        Assert.Empty(d.Vistas)
    End Sub

    ' One record per person, and one more when the dismissal, the job or the IR dependants change.
    <Fact>
    Public Sub CadastroIN86GeraOArquivoEATabela()
        CR77LibView.FMDI.mnuINGAMOpc(1).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.f76IN086Cad
        Periodo(f, "01/01/2023", "31/01/2023")
        Dim l = Gera(f.cmdGeraAMCad, "CADCOLAB")(0)
        ' date, person, CPF, name, birth, admission, dismissal, job, IR dependants
        Assert.Equal({"0101202386001          52998224725ANA ARAUJO" & Space(60) & "100519800103201000000000ANALISTA" & Space(12) & "001",
                      "1601202386001          52998224725ANA ARAUJO" & Space(60) & "100519800103201000000000ANALISTA" & Space(12) & "002",
                      "0101202386002          11144477735BRUNO" & Space(65) & "200719900106201501012023ANALISTA" & Space(12) & "000"}, l)
        ' Each cadastro control row keeps only the first 100 characters of its record, in column
        ' Texto1.
        Assert.Equal({"A|1|" & l(0).Substring(0, 100), "A|2|" & l(1).Substring(0, 100), "A|3|" & l(2).Substring(0, 100)}, Tabela("INSTRNRCAD", "inc", "Texto1").Take(3))
        Assert.Equal("C|3|1", Tabela("INSTRNRCAD", "inc", "Texto1").Last())
    End Sub

    <Fact>
    Public Sub TabelasIN86GeraOArquivoDasRubricas()
        CR77LibView.FMDI.mnuINGAMOpc(2).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fInNrArqMgTab
        Digita(f.txeDtGeracao, "15/03/2023")
        ' With the rubric 650 option off, only the P and D rubrics (1 and 500) reach the table.
        f.chkProcRub650.Value = 0
        Dim l = Gera(f.cmdGeraAMTab, "TABCODIG")(0)
        ' Each line is padded to 56 characters: 18 + 38 and 15 + 41.
        Assert.Equal({"15032023001SALARIO" & Space(38), "15032023500INSS" & Space(41)}, l.OrderBy(Function(x) x))
        Assert.Equal({"A|1|" & l(0), "A|2|" & l(1), "B|1|" & l(0), "B|2|" & l(1), "C|2|1"}, Tabela("INSTRNRTAB", "int"))
    End Sub

    ' With the auxiliary rubrics included, rubric 800 (in no base) is left out, and out of the count.
    <Fact>
    Public Sub FolhaPortaria42GeraMestreEItens()
        Sessao.Executa("INSERT INTO RUBRICA (rubCodEmpresa, rubCodigoRubrica, rubDenominacao, rubTipo) VALUES ('901', 800, 'AUXILIAR', 'A')")
        ' Rubric 800 (type A, value 50) belongs to neither base 900 nor base 901.
        Detalhe(86002, "0101", "2023-01-01", 800, 50)
        CR77LibView.FMDI.mnuPrGAMOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fPrNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.cmdSelTodos.PerformClick()
        ' The first file gets the header records (`a(0)`) and the second the item records
        ' (`a(1)`).
        Dim a = Gera(f.cmdGeraAMFol, "FOLPGHED", "FOLPGDET")
        Assert.Empty(d.Vistas)
        ' type, person, competence, payment, CBO, IR and family-allowance dependants, IRRF base, INSS base
        Assert.Equal({"386001       16012023140120230252105002002" & "00000000000150000" & "00000000000150000",
                      "186001       01012023050220230252105001002" & "00000000000267000" & "00000000000300000",
                      "186002       01012023050220230252105000000" & "00000000000200050" & "00000000000200050"}, a(0))
        ' type, person, competence, rubric, value, P/D, in the IRRF base, in the INSS base
        Assert.Equal({"386001       1601202300100000000000150000PSS", "186001       0101202300100000000000300000PSS",
                      "186001       0101202350000000000000033000DSN", "186002       0101202300100000000000200050PSS"}, a(1))
        ' D|4|1 and H|3|1 carry the item and header counts; rubric 800 is counted in neither.
        Assert.Equal({"D|4|1", "E|1|1", "G|1|1", "H|3|1"}, Tabela("INSTRNRFOL", "inf"))
        f.chkInclAux.Value = 1
        ' Including auxiliary rubrics still leaves out 800 because it is in no base, so the items
        ' and the counts stay the same.
        Assert.Equal(a(1), Gera(f.cmdGeraAMFol, "FOLPGHED", "FOLPGDET")(1))
        Assert.Equal({"D|4|1", "E|1|1", "G|1|1", "H|3|1"}, Tabela("INSTRNRFOL", "inf"))
    End Sub

    ' Portaria 42: rubric 650 net of rubric 425 goes out as the Desconto and as the Provento picked, in the payroll
    ' items and in the code table, also when the rubrics picked have codes of two digits.
    <Fact>
    Public Sub Rubrica650DaPortaria42ComRubricasDeDoisDigitos()
        Sessao.Executa("INSERT INTO RUBRICA (rubCodEmpresa, rubCodigoRubrica, rubDenominacao, rubTipo) VALUES ('901', 425, 'DEDUÇÃO', 'D'), ('901', 650, 'BASE IRRF', 'B'), " &
            "('901', 51, 'IRRF PROVENTO', 'A'), ('901', 52, 'IRRF DESCONTO', 'A')")
        Detalhe(86002, "0101", "2023-01-01", 425, 300, 650, 1000)
        CR77LibView.FMDI.mnuPrGAMOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fPrNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.lstTpFol.Selected(0) = True
        f.chkProcRub650.Value = 1
        d.Escolhe("51") : f.cmdPlst(0).PerformClick()
        d.Escolhe("52") : f.cmdPlst(1).PerformClick()
        ' The two-digit picks are zero-padded to three positions (052, 051). The trailing NN marks
        ' that 425, 51 and 52 are in neither base; the net value is again 1000 − 300 = 700.
        Assert.Equal({"186002       0101202342500000000000030000DNN", "186002       0101202305200000000000070000DNN",
                      "186002       0101202305100000000000070000PNN"}, Gera(f.cmdGeraAMFol, "FOLPGHED", "FOLPGDET")(1).Skip(3))

        CR77LibView.FMDI.mnuPrGAMOpc(2).PerformClick()
        Dim t = RotAnu.My.MyProject.Forms.fPrNrArqMgTab
        Digita(t.txeDtGeracao, "15/03/2023")
        t.chkProcRub650.Value = 1
        d.Escolhe("51") : t.cmdPlst(0).PerformClick()
        d.Escolhe("52") : t.cmdPlst(1).PerformClick()
        ' The codes 051 and 052 sort among the others and 650 itself never appears.
        Assert.Equal({"15032023001SALARIO", "15032023051IRRF PROVENTO", "15032023052IRRF DESCONTO", "15032023425DEDUCAO", "15032023500INSS"},
                     Gera(t.cmdGeraAMTab, "TABCODIG")(0).Select(Function(x) x.TrimEnd()).OrderBy(Function(x) x))
        Assert.Empty(d.Vistas)
    End Sub

    ' A payroll with no items (BRUNO's FERIAS, between two MENSAL ones) leaves the type of the next MENSAL items as it is.
    <Fact>
    Public Sub FolhaSemItensDaPortaria42NaoMudaOTipoDosItensSeguintes()
        ' This adds a FERIAS header for 86002 with no detail rows. The expected items equal the
        ' base run's, so 86002's MENSAL rubric 1 still goes out as type 1.
        Sessao.Executa("INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihTipoFolhaSecund, fihCodPessoa, fihDataPagto, fihDataCompet, fihTipoFolha, fihDtInicVigencia, " &
            "fihDtFimVigencia, fihCaracFolha, fihNroFilial, fihNroMatrExterno, fihCodCargo, fihDepIRRF, fihDepSalFamilia) VALUES " &
            "('901', '0201', 86002, '2023-01-20', 202301, '02', '2023-01-16', '2023-01-31', 0, 1, 12, 'C1', 0, 0)")
        CR77LibView.FMDI.mnuPrGAMOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fPrNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.cmdSelTodos.PerformClick()
        Assert.Equal({"386001       1601202300100000000000150000PSS", "186001       0101202300100000000000300000PSS",
                      "186001       0101202350000000000000033000DSN", "186002       0101202300100000000000200050PSS"}, Gera(f.cmdGeraAMFol, "FOLPGHED", "FOLPGDET")(1))
        Assert.Empty(d.Vistas)
    End Sub

    ' Cancelling the items file once the master file is chosen leaves no file open, and the next run writes both.
    <Fact>
    Public Sub ItensCanceladosDaPortaria42NaoPrendemOArquivoMestre()
        CR77LibView.FMDI.mnuPrGAMOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fPrNrArqMgFol
        Periodo(f, "01/01/2023", "31/01/2023")
        f.cmdSelTodos.PerformClick()
        ' The header file gets a name but the items file is cancelled (Nothing), so this click
        ' writes no complete output.
        d.Arquivos.Enqueue(Temp & "FOLPGHED") : d.Arquivos.Enqueue(Nothing)
        f.cmdGeraAMFol.PerformClick()
        Dim a = Gera(f.cmdGeraAMFol, "FOLPGHED", "FOLPGDET")
        Assert.Empty(d.Vistas)
        ' The second run still writes all three headers and four items; `Gera` first clears the
        ' queue, so the cancel leaves nothing behind.
        Assert.Equal({3, 4}, a.Select(Function(x) x.Length))
    End Sub

    ' One record per person, and one more only when the dismissal or the GFIP category changes.
    <Fact>
    Public Sub CadastroETabelasPortaria42()
        CR77LibView.FMDI.mnuPrGAMOpc(1).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fPrNrArqMgCad
        Periodo(f, "01/01/2023", "31/01/2023")
        ' date, person, CPF, PIS, category, name, birth, admission, dismissal
        Assert.Equal({"0101202386001          529982247251234567890101ANA ARAUJO" & Space(60) & "100519800103201000000000",
                      "0101202386002          111444777351098765432101BRUNO" & Space(65) & "200719900106201501012023"},
                     Gera(f.cmdGeraAMCad, "CADCOLAB")(0))
        CR77LibView.FMDI.mnuPrGAMOpc(2).PerformClick()
        Dim t = RotAnu.My.MyProject.Forms.fPrNrArqMgTab
        Digita(t.txeDtGeracao, "15/03/2023")
        Assert.Equal({"15032023001SALARIO", "15032023500INSS"}, Gera(t.cmdGeraAMTab, "TABCODIG")(0).Select(Function(x) x.TrimEnd()))
        Assert.Empty(d.Vistas)
        ' D|2|1 counts the two cadastro records and E|1|1 closes the table.
        Assert.Equal({"D|2|1", "E|1|1"}, Tabela("INSTRNRCAD", "inc", "Texto1"))
        Assert.Equal({"D|2|1", "E|1|1"}, Tabela("INSTRNRTAB", "int"))
    End Sub

    <Theory>
    <InlineData(0, "mnuINGAMOpc", "fInNrArqMgFol", "cmdGeraAMFol")>
    <InlineData(1, "mnuINGAMOpc", "f76IN086Cad", "cmdGeraAMCad")>
    <InlineData(0, "mnuPrGAMOpc", "fPrNrArqMgFol", "cmdGeraAMFol")>
    <InlineData(1, "mnuPrGAMOpc", "fPrNrArqMgCad", "cmdGeraAMCad")>
    Public Sub PeriodoQueTerminaAntesDeComecarERecusado(indice As Integer, menu As String, nome As String, botao As String)
        ' Reflection fetches the menu array field by its name from `MDIRotAnual`, so one Theory
        ' drives four different menus.
        CType(GetType(MDIRotAnual).GetField(menu).GetValue(CR77LibView.FMDI), VBLibrary.VB6ControlArray(Of VBLibrary.VB6Menu))(indice).PerformClick()
        Dim f = Application.OpenForms(nome)
        Periodo(f, "31/01/2023", "01/01/2023")
        ' Only the payroll forms have cmdSelTodos. For the cadastro forms `FirstOrDefault` yields
        ' Nothing and `?.` skips the click.
        CType(f.Controls.Find("cmdSelTodos", True).FirstOrDefault(), Button)?.PerformClick()
        ' The reversed period is refused before any file name is asked, so no file exists whatever
        ' name is queued.
        Assert.Null(Gera(CType(f.Controls.Find(botao, True)(0), Button), "FOLPAGTO")(0))
        Assert.Equal({"Crítica: A data final é anterior à data inicial."}, d.Vistas)
        ' The refusal writes no payroll control rows either.
        Assert.Empty(Tabela("INSTRNRFOL", "inf"))
    End Sub

    ' The accompanying documents print from the control rows the payroll file left, for the file type chosen.
    <Fact>
    Public Sub DocumentosDeAcompanhamentoDaFolhaGerada()
        ' These masks appear in the printed formulas with X in place of each #, as the later
        ' asserts expect.
        Sessao.Executa("INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '@@.@@@.@@@/@@@@\-@@', '##.###.###/####-##'), (6, 'global', '@@@.@@@.@@@\-@@', '###.###.###-##'), " &
            "(7, 'global', '@@.@@@.@@@@@/@@', '##.###.#####/##')")
        CR77LibView.FMDI.mnuINGAMOpc(0).PerformClick()
        Dim g = RotAnu.My.MyProject.Forms.fInNrArqMgFol
        Periodo(g, "01/01/2023", "31/01/2023")
        g.cmdSelTodos.PerformClick()
        ' Generating the IN86 payroll leaves the four control records that the documents read.
        Gera(g.cmdGeraAMFol, "FOLPAGTO")

        CR77LibView.FMDI.mnuINDcAOpc(0).PerformClick()
        Dim f = RotAnu.My.MyProject.Forms.fInNrRlAcomp
        Digita(f.txeDtGeracao, "15/03/2023")
        Digita(f.txeDtEntrega, "20/03/2023")
        Digita(f.txTamArq, "1 KB")
        Digita(f.txNomFuncResp, "FULANO")
        Digita(f.txeCPF, "52998224725")
        Digita(f.txNomAnalistResp, "BELTRANO")
        Digita(f.txeCPFAnalistResp, "11144477735")
        ' Choosing the last medium option enables the free-text field, and printing with it empty
        ' gives the first message.
        f.opTpMagto(4).PerformClick()
        Assert.True(f.txOutrMagto.Enabled)
        Clica(f, "IMPRIME")
        Digita(f.txOutrMagto, "PEN DRIVE")
        ' The first document type finds no control record for the company, so printing gives the
        ' second message and writes no report.
        f.opTpAcomp(0).PerformClick()
        Clica(f, "IMPRIME")
        Assert.Equal({"Crítica: Conteúdo inválido ou não informado.", "Crítica: Não há arquivo gerado (registro de controle) para a empresa."}, d.Vistas)
        Assert.False(File.Exists(Temp & "rrinra_o.txt"))
        ' The second type matches the generated file. The formulas show the option indexes plus
        ' one (TpAcomp 2, TpMagto 5) and QtdeReg 4 for the four records.
        f.opTpAcomp(1).PerformClick()
        Clica(f, "IMPRIME")
        Dim r = File.ReadAllLines(Temp & "rrinra_o.txt")
        For Each s In {"Seleção: {EMPRESA.empCodEmpresa} = '901'", "Fórmula 4: TpAcomp= 2", "Fórmula 7: TpMagto= 5", "Fórmula 13: OutrMagto= 'PEN DRIVE'",
                       "Fórmula 20: QtdeVol= 1", "Fórmula 21: QtdeReg= 4", "Fórmula 8: CPFAux= '52998224725'", "Fórmula 1: maskImpCPF= 'XXX.XXX.XXX-XX'"}
            Assert.Contains(s, r)
        Next
        f.opTpMagto(0).PerformClick()
        ' Choosing the first medium option disables the free-text field again.
        Assert.False(f.txOutrMagto.Enabled)

        CR77LibView.FMDI.mnuINDcAOpc(1).PerformClick()
        Dim i = RotAnu.My.MyProject.Forms.fInNrRegImp
        i.opTpAcomp(1).PerformClick()
        ' The register report selects the company's INSTRNRFOL rows.
        i.opRegImp(1).PerformClick()
        Clica(i, "IMPRIME")
        Assert.Contains("Seleção: {INSTRNRFOL.infCodEmpresa} = '901'", File.ReadAllLines(Temp & "rrinfu_o.txt"))

        CR77LibView.FMDI.mnuPrDcAOpc(1).PerformClick()
        Dim y = RotAnu.My.MyProject.Forms.fInNrLayImp
        y.opTpAcomp(1).PerformClick()
        Clica(y, "IMPRIME")
        Assert.Contains("Fórmula 0: NomEmpr= 'EMPRESA DE TESTE'", File.ReadAllLines(Temp & "rrinlf_o.txt"))

        ' The labels select A rows up to NroEtq, here 1, for the responsible branch, with the
        ' branch mask applied.
        CR77LibView.FMDI.mnuINDcAOpc(3).PerformClick()
        Dim e = RotAnu.My.MyProject.Forms.fInNrEtq
        e.opTpAcomp(1).PerformClick()
        Clica(e, "IMPRIME")
        r = File.ReadAllLines(Temp & "rrinet_o.txt")
        Assert.Contains("Seleção: {EMPRESA.empCodEmpresa} = '901' AND {INSTRNRFOL.infTipo} = 'A'  and {INSTRNRFOL.infNroReg} <= {@NroEtq} and {FILIAL.filNroFilial} = {@FilialResp}", r)
        Assert.Contains("Fórmula 3: NroEtq= 1", r)
        Assert.Contains("Fórmula 0: maskImpFilial= 'XX.XXX.XXX/XXXX-XX'", r)
    End Sub
End Class
