Imports System.Globalization
Imports System.Windows.Forms
Imports RotAnu.CR77LibLogin

' Job 2: the DIRF file, standard layout (Rotinas Anuais › DIRF em Meio Magnético – Padrão, f76Dirf2018ES), with
' its mirror (f76DirfEspImp) and the legal-entity statement (f77ComprovPJImp). Test data: year 2023 of company
' 901, rubric group 7; ANA (0561: salary, INSS, IRRF, 13th, one dependant with alimony), CARLOS (0561, March),
' SEM CPF (no CPF: an occurrence) and the external beneficiary EDU (0588, April).
Public Class DirfTests
    Implements IDisposable

    ''' <summary>
    ''' Emp is concatenated into every SQL string below, so the fixtures, the cleanup and the
    ''' expected report selections (which show it as '901') all refer to the same company.
    ''' </summary>
    Private Const Emp As String = Sessao.Empresa
    Private ReadOnly d As New Dialogos
    ''' <summary>
    ''' Per-branch generation writes Arq &amp; ".001", Arq &amp; ".002" and so on next to this path,
    ''' and Limpa deletes those too, so a leftover file from an earlier run cannot pass for this
    ''' run's output.
    ''' </summary>
    Private ReadOnly Arq As String = Path.Combine(Path.GetTempPath(), "DIRF-teste.TXT")

    ''' <summary>
    ''' Each test gets a fresh instance, so this fixture is rebuilt per test. Limpa runs first to
    ''' remove rows a crashed earlier run may have left, because most inserts below would otherwise
    ''' collide or double the totals.
    ''' </summary>
    Public Sub New()
        Sessao.Inicia()
        Limpa()
        ' EMPRESA and FILIAL rows of Emp already exist and are only updated here, which is why
        ' Limpa resets those columns to NULL instead of deleting the rows. Group 7 maps rubrics 1,
        ' 2, 3, 6, 4 and 5 to subgroups 201, 203, 205, 206, 301 and 303; group 17 maps only rubric
        ' 1. The fixed rubric 51 (189.59) feeds the dependant deduction.
        Sessao.Executa(
            "UPDATE EMPRESA SET empTipoEmpresa = '1' WHERE empCodEmpresa = '" & Emp & "'",
            "UPDATE FILIAL SET filTelefone = '11-33334444' WHERE filCodEmpresa = '" & Emp & "'",
            "INSERT INTO PARAMETRO_EMPRESA VALUES ('" & Emp & "', 25, '1')",
            "INSERT INTO PARAMETRO_FILIAL VALUES ('" & Emp & "', 1, 14, '1')",
            "INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '@@.@@@.@@@/@@@@\-@@', '##.###.###/####-##'), (6, 'global', '@@@.@@@.@@@\-@@', '###.###.###-##')",
            "INSERT INTO TIPO_PESSOA (tppCodTipoPessoa, tppCodRetencao, tppTipoFisJur) VALUES ('DF', '0561', 1)",
            "INSERT INTO TIPOFOLHA (tflCodFolha, tflCodEmpresa, tflTipoFolha) VALUES ('DF01', '" & Emp & "', 1)",
            "INSERT INTO TIPO_DEPEND VALUES ('03', 'DF')",
            "INSERT INTO RUBRICA_FIXA VALUES ('" & Emp & "', 51, '2020-01-01', '1', 189.59)",
            "INSERT INTO GRUPO VALUES (7, 'DIRF', '" & Emp & "'), (17, 'DIRF SEM PENSÃO', '" & Emp & "')",
            "INSERT INTO GRUPAMENTO VALUES ('" & Emp & "', 7, 508, '508', 'OUTROS RENDIMENTOS ISENTOS', ''), ('" & Emp & "', 17, 508, '508', 'OUTROS', '')",
            "INSERT INTO GRUPAMENTO_RUBRICA VALUES (201, 1, 1, '" & Emp & "', 7, 1), (203, 1, 1, '" & Emp & "', 7, 2), (205, 1, 1, '" & Emp & "', 7, 3), " &
                "(206, 1, 1, '" & Emp & "', 7, 6), (301, 1, 1, '" & Emp & "', 7, 4), (303, 1, 1, '" & Emp & "', 7, 5), (201, 1, 1, '" & Emp & "', 17, 1)",
            "INSERT INTO DEPENDENTE VALUES (90201, 1, 1, 'DF', 0, '33333333333', 'BIA', '2015-05-10')",
            "INSERT INTO BENEF_EXT_HEADER VALUES ('" & Emp & "', 2023, 1, '0588', 7, 'EDU EXTERNO', 1, '11144477735', '')",
            "INSERT INTO BENEF_EXT_DETALHE VALUES ('" & Emp & "', 2023, 1, '0588', 7, 4, 1, 2000), ('" & Emp & "', 2023, 1, '0588', 7, 4, 2, 150)")
        ' Codes 90201 to 90203 are the range every DELETE in Limpa covers; a person outside it
        ' would survive the cleanup.
        Pessoa(90201, "ANA", "52998224725")
        Pessoa(90202, "CARLOS", "71428793860")
        Pessoa(90203, "SEM CPF", "")
        ' ANA has one IRRF dependant in January and February, so each month carries a 189.59
        ' deduction: three payrolls give drfDedDp14 = 3 × 189.59 = 568.77.
        Folha(90201, 202301, "2023-01-31", 1, 1, 5000, 2, 520.5, 3, 600, 6, 300)
        Folha(90201, 202302, "2023-02-28", 1, 1, 5000, 2, 520.5, 3, 600, 6, 300)
        ' Competence 202313 is ANA's 13th: rubrics 4 and 5 go to subgroups 301 and 303, and they
        ' surface only in the last column of RTRT and RTIRF (500000 and 48000).
        Folha(90201, 202313, "2023-12-20", 1, 4, 5000, 5, 480)
        Folha(90202, 202303, "2023-03-31", 0, 1, 3000, 2, 100, 3, 330)
        ' SEM CPF has an empty CPF and a single salary, so the generation records him as an
        ' occurrence instead of a beneficiary.
        Folha(90203, 202303, "2023-03-31", 0, 1, 1000)
    End Sub

    ''' <summary>
    ''' Each person gets rows in four tables, and the external registration number is cod Mod 1000:
    ''' 90201 becomes 201, which reappears as drfNroMatrExterno and in the "Matr.: 201" error text.
    ''' </summary>
    Private Sub Pessoa(cod As Integer, nome As String, cpf As String)
        Sessao.Executa(
            "INSERT INTO MATRICULA_EXTERNA VALUES (" & cod & ", '1', '" & Emp & "', 1, " & cod Mod 1000 & ", '" & nome & "')",
            "INSERT INTO PESSOA_FISICA (pfiCodPessoa, pfiCPFNumeroDigito) VALUES (" & cod & ", '" & cpf & "')",
            "INSERT INTO PESSOA_PESS VALUES (" & cod & ", 'DF', " & cod Mod 1000 & ", '" & nome & "')",
            "INSERT INTO PESSOA_FUNC (pfuCodPessoa, pfuDtInicioContrato) VALUES (" & cod & ", '2020-01-01')")
    End Sub

    ' One payroll: the header, then its rubric values (rubric, value, rubric, value ...).
    Private Sub Folha(cod As Integer, compet As Integer, pagto As String, dep As Integer, ParamArray rubricas As Double())
        ' The header row also sets fihDepIRRF from dep, the dependant count that drives the
        ' fixed-rubric deduction; its key columns must match the detail rows inserted next.
        Sessao.Executa("INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihTipoPessoa, fihTipoFolhaSecund, fihCodPessoa, fihDataPagto, fihDataCompet, fihTipoFolha, fihDtInicVigencia, fihCaracFolha, fihNroFilial, fihNroMatrExterno, fihDepIRRF, fihCodAgrupMatr) " &
            "VALUES ('" & Emp & "', 'DF', 'DF01', " & cod & ", '" & pagto & "', " & compet & ", '01', '2023-01-01', 1, 1, " & cod Mod 1000 & ", " & dep & ", '1')")
        ' rubricas must hold an even number of items, alternating rubric and value; an odd count
        ' makes rubricas(i + 1) throw on the last pair.
        For i = 0 To rubricas.Length - 1 Step 2
            ' Str always writes a period as the decimal separator, so 520.5 reaches the SQL as
            ' 520.5 even under a comma-decimal culture.
            Sessao.Executa("INSERT INTO FICHAFINANC_DETALHE VALUES (" & Str(rubricas(i + 1)) & ", " & cod & ", " & compet & ", '01', 'DF01', '2023-01-01', 1, " & rubricas(i) & ", 0)")
        Next
    End Sub

    ''' <summary>
    ''' Runs both before and after each test, so every test starts with no generated files, no
    ''' report requests and none of the rows any test in this class inserts: company 972, branch 2,
    ''' parameters 30 and 39, group 17, the health-plan tables and the DIRF result tables.
    ''' </summary>
    Private Sub Limpa()
        For Each a In {Arq, Arq & ".001", Arq & ".002"}
            File.Delete(a)
        Next
        ' The branch DELETE relies on AND binding tighter than OR: it removes every branch of 972,
        ' but only branch 2 of Emp, leaving the company's own branch 1 in place.
        Sessao.Executa("DELETE FROM EMPRESA WHERE empCodEmpresa = '972'", "DELETE FROM FILIAL WHERE filCodEmpresa = '972' OR filCodEmpresa = '" & Emp & "' AND filNroFilial = 2",
            "UPDATE EMPRESA SET empTipoEmpresa = NULL WHERE empCodEmpresa = '" & Emp & "'",
            "UPDATE FILIAL SET filTelefone = NULL, filCPFNumero = NULL, filEndRua = NULL, filEndNumero = NULL, filEndComplem = NULL, filEndBairro = NULL, " &
                "filEndCEP = NULL, filEndCidade = NULL, filEndEstado = NULL WHERE filCodEmpresa = '" & Emp & "'",
            "DELETE FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa IN ('" & Emp & "', '972') AND parEmpNroSequencial IN (25, 30)",
            "DELETE FROM PARAMETRO_FILIAL WHERE parFilCodEmpresa IN ('" & Emp & "', '972') AND parFilNroSequencial IN (14, 39)",
            "DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global'",
            "DELETE FROM TIPO_PESSOA WHERE tppCodTipoPessoa = 'DF'",
            "DELETE FROM TIPOFOLHA WHERE tflCodFolha = 'DF01'",
            "DELETE FROM TIPO_DEPEND WHERE tdpTipoDepend = 'DF'",
            "DELETE FROM RUBRICA_FIXA WHERE rfxCodEmpresa = '" & Emp & "' AND rfxCodigoRubrica = 51",
            "DELETE FROM GRUPO WHERE grpCodEmpresa = '" & Emp & "' AND grpCodGrupo IN (7, 17)",
            "DELETE FROM GRUPAMENTO WHERE gsgCodEmpresa = '" & Emp & "' AND gsgCodGrupo IN (7, 17)",
            "DELETE FROM GRUPAMENTO_RUBRICA WHERE grrCodEmpresa = '" & Emp & "' AND grrCodGrupo IN (7, 17)",
            "DELETE FROM DEPENDENTE WHERE depCodPessoa = 90201",
            "DELETE FROM PRESTADOR_BENEFICIO WHERE prsCodEmpresa = '" & Emp & "'",
            "DELETE FROM FICHAFINANC_DETALHE_BENEF WHERE finCodPessoa BETWEEN 90201 AND 90203",
            "DELETE FROM FICHAFINANC_DETALHE_BENEF_CORE WHERE finCodPessoa = 90201",
            "DELETE FROM CDRETIR WHERE cadCodDetAssunto = '1708'",
            "DELETE FROM BENEF_EXT_HEADER WHERE behCodEmpresa = '" & Emp & "' AND behCodBenefExt = 7",
            "DELETE FROM BENEF_EXT_DETALHE WHERE bedCodEmpresa = '" & Emp & "' AND bedCodBenefExt = 7",
            "DELETE FROM MATRICULA_EXTERNA WHERE mteCodPessoa BETWEEN 90201 AND 90203",
            "DELETE FROM PESSOA_FISICA WHERE pfiCodPessoa BETWEEN 90201 AND 90203",
            "DELETE FROM PESSOA_PESS WHERE pesCodPessoa BETWEEN 90201 AND 90203",
            "DELETE FROM PESSOA_FUNC WHERE pfuCodPessoa BETWEEN 90201 AND 90203",
            "DELETE FROM FICHAFINANC_HEADER WHERE fihCodPessoa BETWEEN 90201 AND 90203",
            "DELETE FROM FICHAFINANC_DETALHE WHERE finCodPessoa BETWEEN 90201 AND 90203",
            "DELETE FROM DIRF WHERE drfCodEmpresa = '" & Emp & "'",
            "DELETE FROM DIRF_DETALHE WHERE drfCodEmpresa = '" & Emp & "'",
            "DELETE FROM DIRF_OCORR WHERE dfoCodEmpresa = '" & Emp & "'")
        ' These are the files the report requests are written to; deleting them keeps Relatorio
        ' from reading a request left by another test.
        For Each r In {"rrocdf", "rresdf", "rrcprdpj"}
            File.Delete(Path.Combine(Path.GetTempPath(), r & "_o.txt"))
        Next
    End Sub

    ''' <summary>
    ''' The forms are closed before the cleanup; Limpa then removes what the test inserted and
    ''' generated.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        FechaTelas()
        d.Dispose()
        Limpa()
    End Sub

    ' The user brings the control's tab to the front and clicks the control.
    Private Shared Function Na(Of T As Control)(c As T) As T
        ' Walks up the parent chain to the nearest TabPage. If there is none, the control is not
        ' on a tab and is only focused.
        Dim p = c.Parent
        Do Until p Is Nothing OrElse TypeOf p Is TabPage
            p = p.Parent
        Loop
        ' Assumes a TabPage always sits directly in a TabControl; selecting it is what lets the
        ' hidden control take the focus.
        If p IsNot Nothing Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
        c.Focus()
        Return c
    End Function

    Private Shared Sub Digita(c As Control, texto As String)
        ' Setting Text after Na means the value is entered with the field's tab showing and the
        ' control focused, the same order a user would follow.
        Na(c).Text = texto
    End Sub

    ' Opens the form from the menu and fills the fields the generation needs.
    Private Function Abre() As f76Dirf2018ES
        ' Opens the form through the menu item, so whatever the menu handler prepares before
        ' showing the form runs too; the form instance is then taken from the project's default
        ' forms.
        CR77LibView.FMDI.mnuRAOpc(2).PerformClick()
        Return Preenche(RotAnu.My.MyProject.Forms.f76Dirf2018ES)
    End Function

    ' Shows the form (also an earlier year's, which nothing in the program opens) and fills the fields the
    ' generation needs.
    Private Function Preenche(f As Object) As Object
        ' f is late bound (As Object), so the same filling works for f76Dirf2018ES and New
        ' f76Dirf2016ES without a shared type.
        f.Show()
        Digita(f.txeAnoRef, "2023")
        ' The amount uses a comma as the decimal separator, as typed on this form.
        Digita(f.txValAnualMinimo, "28559,70")
        Digita(f.txVal, "6000")
        Digita(f.txNomeResp, "RESPONSAVEL")
        Digita(f.txeCPF, "39053344705")
        ' The phone must be "DDD-number"; Cabecalho expects it split at the dash into "11" and
        ' "55556666" in the RESPO record.
        Digita(f.txTel, "11-55556666")
        Digita(f.txEmailResp, "resp@teste.com")
        Digita(f.txeCpfRespEst, "39053344705")
        Return f
    End Function

    ' Gerar, saving the file as Arq; the file's lines (Nothing when none was written).
    Private Function Gera(f As Object) As String()
        ' Gera reads back exactly Arq, so the path given to d.Arquivo must be that same string.
        d.Arquivo = Arq
        f.cmdGera.PerformClick()
        ' Nothing means no file was written at all, which is sound only because Limpa deleted Arq
        ' beforehand. Per-branch runs write Arq with a suffix, so their callers read those files
        ' directly.
        Return If(File.Exists(Arq), File.ReadAllLines(Arq), Nothing)
    End Function

    ' The rows of a query, one "a;b;c" line per row.
    Private Shared Function Linhas(sql As String) As List(Of String)
        Dim l As New List(Of String)
        ' Converting each field with the invariant culture keeps decimals with a period, so
        ' expectations such as 568.77 do not depend on the machine's culture.
        Dim rs = HSIS.BDConexao.Execute(sql)
        Do While Not rs.EOF
            l.Add(String.Join(";", Enumerable.Range(0, rs.Fields.Count).Select(Function(i) Convert.ToString(rs.Fields(i).Value, CultureInfo.InvariantCulture))))
            rs.MoveNext()
        Loop
        Return l
    End Function

    Private Shared Sub Clica(barra As Control, tecla As String)
        ' Assumes the bar's first child control is its ToolStrip and finds the button by its key,
        ' such as "SAI" or "IMPRIME".
        CType(barra.Controls(0), ToolStrip).Items(tecla).PerformClick()
    End Sub

    ' The request the report stand-in wrote for the report.
    Private Shared Function Relatorio(nome As String) As String
        Dim a = Path.Combine(Path.GetTempPath(), nome & "_o.txt")
        ' Returns an empty string when no request was written, so the Assert.Contains calls fail
        ' with a readable message instead of a file exception.
        Return If(File.Exists(a), File.ReadAllText(a), "")
    End Function

    ' Picks row n of the next pick list.
    Private Sub Escolhe(n As Integer)
        ' The handler is only registered here and takes effect when the next window opens; n is
        ' zero-based, so Escolhe(1) picks the second row.
        d.OutraJanela = Function(j)
                            j.Controls.OfType(Of ListView).First().Items(n).Selected = True
                            j.DialogResult = DialogResult.OK
                            Return True
                        End Function
    End Sub

    ''' <summary>
    ''' The first two lines of every file in these tests: the year after the reference (2024), the
    ''' reference year 2023, N with an empty receipt field for an original declaration, then the
    ''' responsible person's CPF, name, split phone and e-mail.
    ''' </summary>
    Private Shared ReadOnly Cabecalho As String() = {
        "Dirf|2024|2023|N||VR4QLM8|",
        "RESPO|39053344705|RESPONSAVEL|11|55556666|||resp@teste.com|"}

    <Fact>
    Public Sub GeraOArquivoDoAnoComOsColaboradoresEOBeneficiarioExterno()
        ' Uses the default fixture only, so each expected line below can be traced from the
        ' constructor's data.
        Dim f = Abre()
        ' Amounts are written in cents with no separator: ANA's 5000 salary becomes 500000 in the
        ' January and February columns, 520.5 of IRRF becomes 52050, 600 of INSS becomes 60000,
        ' and 189.59 of deduction becomes 18959. CARLOS's March values sit in the third column;
        ' EDU's April values in the fourth.
        Assert.Equal(Cabecalho.Concat({
            "DECPJ|11222333000181|EMPRESA DE TESTE|0|39053344705|N|N|N|N|N|N|N|N||",
            "IDREC|0561|",
            "BPFDEC|52998224725|ANA||S|N|",
            "RTRT|500000|500000|||||||||||500000|",
            "RTPO|60000|60000||||||||||||",
            "RTDP|18959|18959|||||||||||18959|",
            "RTIRF|52050|52050|||||||||||48000|",
            "INFPA|33333333333|20150510|BIA|03|",
            "RTPA|30000|30000||||||||||||",
            "BPFDEC|71428793860|CARLOS||S|N|",
            "RTRT|||300000|||||||||||",
            "RTPO|||33000|||||||||||",
            "RTIRF|||10000|||||||||||",
            "IDREC|0588|",
            "BPFDEC|11144477735|EDU EXTERNO||S|N|",
            "RTRT||||200000||||||||||",
            "RTIRF||||15000||||||||||",
            "FIMDirf|"}), Gera(f))
        ' SEM CPF does not produce a dialog entry, so d.Vistas stays empty; he appears only in
        ' DIRF_OCORR.
        Assert.Empty(d.Vistas)
        ' Annual totals add up the months: drfRend14 = 5000 + 5000 + 5000 = 15000, drfIR14 = 520.5
        ' + 520.5 + 480 = 1521, drfDedPrevOfic14 = 600 + 600 = 1200. EDU's row uses the external
        ' beneficiary code 7 in both person columns.
        Assert.Equal({"1;0561;1;52998224725;ANA;15000;1521;1200;568.77;600;90201;201",
                      "1;0561;1;71428793860;CARLOS;3000;100;330;0;0;90202;202",
                      "1;0588;1;11144477735;EDU EXTERNO;2000;150;0;0;0;7;7"},
            Linhas("SELECT drfNroFilial, drfCodRetencao, drfTipoPessoa, drfIdentificacao, drfNomeBenef, drfRend14, drfIR14, drfDedPrevOfic14, drfDedDp14, drfDedPensaoAl14, drfCodPessoa, drfNroMatrExterno FROM DIRF ORDER BY drfCodRetencao, drfNomeBenef"))
        ' The dependant's alimony is kept per month as well: 300 in January plus 300 in February
        ' gives 600 for drfRTPA14.
        Assert.Equal({"52998224725;1;1;BIA;33333333333;03;300;300;600"},
            Linhas("SELECT drfIdentificacao, drfTpDet, drfNrOcr, drfNomeBenef, drfDepCPF, drfDepRelacao, drfRTPA01, drfRTPA02, drfRTPA14 FROM DIRF_DETALHE"))
        ' SEM CPF: an occurrence, and its report
        Assert.Equal({"90203;203;SEM CPF;CPF Inválido - Colaborador"}, Linhas("SELECT dfoCodPessoa, dfoNroMatrExterno, dfoNomeBenef, dfoOcorrencia FROM DIRF_OCORR"))
        ' The occurrence report is requested automatically and selected by company.
        Assert.Contains("rrocdf_o.rpt", Relatorio("rrocdf"))
        Assert.Contains("Seleção: {DIRF_OCORR.dfoCodEmpresa} = '901'", Relatorio("rrocdf"))
        ' Closing through the toolbar's SAI key must dispose the form, not just hide it.
        Clica(f.CRTBAR1, "SAI")
        Assert.True(f.IsDisposed)
    End Sub

    ' What the code checks stops the generation with its message, before the file and the tables are touched.
    <Theory>
    <InlineData("txeCPF", "", "CPF inválido. Deseja continuar assim mesmo?")>
    <InlineData("txTel", "55556666", "O telefone deve estar no formato DDD-número.")>
    <InlineData("txeAnoRef", "2009", "Conteúdo inválido ou não informado.")>
    Public Sub UmCampoInvalidoParaAGeracaoSemGravarNada(campo As String, valor As String, mensagem As String)
        ' A row from an earlier generation; if the checks let the generation start, the DIRF table
        ' would be rebuilt and this row would disappear.
        Sessao.Executa("INSERT INTO DIRF (drfCodEmpresa, drfNroFilial, drfCodRetencao, drfIdentificacao) VALUES ('" & Emp & "', 1, '0561', 'ANTERIOR')")
        Dim f = Abre()
        ' Controls6 is indexed by control name, so each case of the theory reaches its own field
        ' through the same line.
        Digita(CType(f.Controls6(campo), Control), valor)
        ' Answers the CPF question with No, so that case also stops; the other two cases fail
        ' validation outright.
        d.Resposta = DialogResult.No
        Assert.Null(Gera(f))
        Assert.EndsWith(mensagem, d.Vistas.Last())
        ' Only the earlier row remains, showing the checks run before the tables are cleared.
        Assert.Equal({"ANTERIOR"}, Linhas("SELECT drfIdentificacao FROM DIRF"))
    End Sub

    <Fact>
    Public Sub PlanoDeSaudeGeraAOperadoraOTitularEOsDependentes()
        ' Two months of ANA's own plan (200 each, plus a 20 copay in January), one month for
        ' dependant 1, and one health-service row for her.
        Sessao.Executa("INSERT INTO PRESTADOR_BENEFICIO VALUES ('33444555000166', 'P1', '" & Emp & "', 'SAUDE LTDA', '123456')",
            "INSERT INTO FICHAFINANC_DETALHE_BENEF (finCodFornecedor, finBenefCPFTitular, finBenefCPF, finBenefDataNascimento, finCodPessoa, finNroDependente, finValorMonetario, finVlrCoparticipacao, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finDataPagto, finCodigoRubrica) VALUES " &
                "('P1', '52998224725', '52998224725', '1980-01-01', 90201, 0, 200, 20, 202301, '01', 'DF01', '2023-01-01', 1, '2023-01-31', 9), " &
                "('P1', '52998224725', '52998224725', '1980-01-01', 90201, 0, 200, 0, 202302, '01', 'DF01', '2023-01-01', 1, '2023-02-28', 9), " &
                "('P1', '52998224725', '', '2015-05-10', 90201, 1, 100, 0, 202301, '01', 'DF01', '2023-01-01', 1, '2023-01-31', 9)",
            "INSERT INTO FICHAFINANC_DETALHE_BENEF_CORE VALUES (1, '99888777000155', 'CLINICA X', 50, 10, 90201, 0, 202301, '01', 'DF01', '2023-01-01', 1, 9, 1)")
        Dim f = Abre()
        ' Health-plan records are written only when this box is checked; the tenth flag of DECPJ
        ' then changes from N to S.
        f.chkIdPlanoPrivAssistSaude.Value = 1
        Dim l = Gera(f)
        Assert.Equal("DECPJ|11222333000181|EMPRESA DE TESTE|0|39053344705|N|N|N|N|S|N|N|N||", l(2))
        ' TPSE adds ANA's values: 200 + 200 + 20 = 420, written as 42000. The dependant line has
        ' no CPF because finBenefCPF is empty, and takes BIA's birth date and relation 03 from
        ' DEPENDENTE. The clinic's 50 and 10 become 5000 and 1000.
        Assert.Equal({"PSE|", "OPSE|33444555000166|SAUDE LTDA|123456|", "TPSE|52998224725|ANA|42000|",
                      "RTPSE|99888777000155|CLINICA X|5000|1000|", "DTPSE||20150510|BIA|03|10000|", "FIMDirf|"}, l.Skip(l.Length - 6))
    End Sub

    ' Profit sharing (subgroups 4xx) is declared under 3562, its alimony per dependant too; alimony with no
    ' dependant marked for it is an occurrence.
    <Fact>
    Public Sub ParticipacaoNosLucrosEPensaoSemDependente()
        ' Rubrics 10, 11 and 12 map to subgroups 401, 403 and 406. The extra 250 on rubric 6
        ' (subgroup 206, alimony) goes on CARLOS's March payroll, although he has no dependant.
        Sessao.Executa("INSERT INTO GRUPAMENTO_RUBRICA VALUES (401, 1, 1, '" & Emp & "', 7, 10), (403, 1, 1, '" & Emp & "', 7, 11), (406, 1, 1, '" & Emp & "', 7, 12)",
            "INSERT INTO FICHAFINANC_DETALHE VALUES (250, 90202, 202303, '01', 'DF01', '2023-01-01', 1, 6, 0)")
        ' A July payroll, so every 3562 amount lands in the seventh monthly column.
        Folha(90201, 202307, "2023-07-31", 1, 10, 3000, 11, 100, 12, 150)
        Dim l = Gera(Abre())
        ' 3000 of profit sharing becomes 300000 and 100 of IRRF becomes 10000; ANA's 150 alimony
        ' goes to BIA under RTPA.
        Assert.Equal({"IDREC|3562|", "BPFDEC|52998224725|ANA||S|N|", "RTRT|||||||300000|||||||", "RTIRF|||||||10000|||||||",
                      "INFPA|33333333333|20150510|BIA|03|", "RTPA|||||||15000|||||||", "FIMDirf|"}, l.Skip(l.Length - 7))
        ' drfTpDet is 2 for the 3562 dependant detail, while the 0561 detail in the first test has
        ' 1.
        Assert.Equal({"3562;2;BIA;150;150"}, Linhas("SELECT drfCodRetencao, drfTpDet, drfNomeBenef, drfRTPA07, drfRTPA14 FROM DIRF_DETALHE WHERE drfCodRetencao = '3562'"))
        Assert.Equal({"CARLOS;Colaborador com Pensão Alimentícia mas sem dependente identificado."},
                     Linhas("SELECT dfoNomeBenef, dfoOcorrencia FROM DIRF_OCORR WHERE dfoCodPessoa = 90202"))
    End Sub

    ' Unified processing takes the payroll of the companies that name this one in their parameter 30 (their
    ' branches mapped by parameter 39); one file per branch puts each branch in a volume of its own. The
    ' mirror opened afterwards still lists this company's branches.
    <Fact>
    Public Sub ProcessamentoUnificadoEPorFilial()
        ' Company 972 branch 5 holds SEM CPF's payroll, now with a valid CPF and a salary. Emp's
        ' branch 2 holds CARLOS, and its parameter 14 is '2', while branch 1's is '1'.
        Sessao.Executa("INSERT INTO EMPRESA (empCodEmpresa, empRazaoSocial) VALUES ('972', 'SEGUNDA')",
            "INSERT INTO FILIAL (filCodEmpresa, filNroFilial, filNomeFilial, filCGCCompleto, filTelefone) VALUES ('972', 5, 'UNICA', '55666777000188', '11-2222'), ('" & Emp & "', 2, 'FILIAL 2', '11222333000262', '11-3333')",
            "INSERT INTO PARAMETRO_FILIAL VALUES ('" & Emp & "', 2, 14, '2'), ('972', 5, 14, '1')",
            "UPDATE FICHAFINANC_HEADER SET fihNroFilial = 2 WHERE fihCodPessoa = 90202",
            "UPDATE FICHAFINANC_HEADER SET fihCodEmpresa = '972', fihNroFilial = 5 WHERE fihCodPessoa = 90203",
            "UPDATE PESSOA_FISICA SET pfiCPFNumeroDigito = '86288366757' WHERE pfiCodPessoa = 90203",
            "INSERT INTO FICHAFINANC_DETALHE VALUES (10, 90203, 202303, '01', 'DF01', '2023-01-01', 1, 2, 0)")
        Dim f = Abre()
        ' opTpProc(1) selects one file per branch, hence the .001 and .002 suffixes.
        f.opTpProc(1).Value = True
        f.chkProcUnif.Value = 1
        Gera(f)
        ' Without parameter 30 the unified run stops with its message but leaves an empty
        ' first-volume file.
        Assert.Equal(0, New FileInfo(Arq & ".001").Length)
        Assert.Equal("Crítica: Parâmentro de Empresa 30 inexistente!", d.Vistas.Single())
        ' Both companies point their parameter 30 at Emp, and parameter 39 maps Emp branch 1 and
        ' 972 branch 5 onto branch 1, so 972's payroll joins the first volume.
        Sessao.Executa("INSERT INTO PARAMETRO_EMPRESA VALUES ('" & Emp & "', 30, '" & Emp & "'), ('972', 30, '" & Emp & "')",
            "INSERT INTO PARAMETRO_FILIAL VALUES ('" & Emp & "', 1, 39, '1'), ('972', 5, 39, '1')")
        Gera(f)
        ' The second Gera returns Nothing here, since only the suffixed volumes are written, so
        ' the lines are read straight from disk.
        Dim l = File.ReadAllLines(Arq & ".001")
        Assert.Equal("DECPJ|11222333000181|MATRIZ|0||N|N|N|N|N|N|N|N||", l(2))
        ' SEM CPF comes from company 972 but is declared in Emp's first branch, together with ANA
        ' and EDU.
        Assert.Equal({"BPFDEC|52998224725|ANA||S|N|", "BPFDEC|86288366757|SEM CPF||S|N|", "BPFDEC|11144477735|EDU EXTERNO||S|N|"}, l.Where(Function(x) x.StartsWith("BPFDEC")))
        ' Skip(2) drops the Dirf and RESPO lines; CARLOS, on branch 2, is alone in the second
        ' volume.
        Assert.Equal({"DECPJ|11222333000262|FILIAL 2|0||N|N|N|N|N|N|N|N||", "IDREC|0561|", "BPFDEC|71428793860|CARLOS||S|N|",
                      "RTRT|||300000|||||||||||", "RTPO|||33000|||||||||||", "RTIRF|||10000|||||||||||", "FIMDirf|"}, File.ReadAllLines(Arq & ".002").Skip(2))
        f.cmdRelEsp.PerformClick()
        ' The mirror's branch list shows this company's branches 1 and 2 after a unified run that
        ' also read company 972.
        Assert.Equal({"0001", "0002"}, RotAnu.My.MyProject.Forms.f76DirfEspImp.cbFilial.Items.Cast(Of Object).Select(Function(x) x.ToString()))
    End Sub

    ' The declarant's options enable their fields and reach the header records; a group picked in the list
    ' replaces group 7.
    <Fact>
    Public Sub OpcoesDoDeclaranteEGrupoEscolhido()
        Dim f = Abre()
        ' The event date stays disabled until the declarant's situation option 2 is chosen.
        Assert.False(f.txeDataEvento.Enabled)
        f.opSitDecl(2).Value = True
        ' Typed as dd/MM/yyyy, it reaches DECPJ as 20230615.
        Digita(f.txeDataEvento, "15/06/2023")
        Assert.False(f.txeDtObito.Enabled)
        f.chkIndDeclFalec.Value = 1
        Assert.True(f.txeDtObito.Enabled)
        ' Nature option 3 becomes the 3 in DECPJ's fourth field, and the checked deceased
        ' indicator becomes the last S flag.
        f.opNatDecl(3).Value = True
        f.opSitEst(1).Value = True
        ' With opSitEst(1) and this receipt number, the Dirf line reads S and the receipt instead
        ' of N and an empty field.
        Digita(f.txNroRecibo, "1234567890")
        ' Group 17 now maps rubric 1 (subgroup 201) and rubric 2 (subgroup 203), but not 205, 206,
        ' 301 or 303.
        Sessao.Executa("INSERT INTO GRUPAMENTO_RUBRICA VALUES (203, 1, 1, '" & Emp & "', 17, 2)")
        Escolhe(1)
        ' The pick button sits on a tab, so Na brings that tab forward before the click; Escolhe
        ' then takes row 1, group 17.
        Na(f.cmdPLst(4)).PerformClick()
        Assert.True(f.opGrupo(1).Value)
        Assert.Equal("DIRF SEM PENSÃO", f.txDenomGrupo.Text)
        ' With group 17, ANA has no RTPO or RTPA lines and no 13th-salary column, while RTDP stays
        ' because the deduction comes from the fixed rubric. CARLOS keeps only salary and IRRF.
        Assert.Equal({"Dirf|2024|2023|S|1234567890|VR4QLM8|", Cabecalho(1),
                      "DECPJ|11222333000181|EMPRESA DE TESTE|3|39053344705|N|N|N|N|N|N|N|S|20230615|", "IDREC|0561|",
                      "BPFDEC|52998224725|ANA||S|N|", "RTRT|500000|500000||||||||||||", "RTDP|18959|18959||||||||||||", "RTIRF|52050|52050||||||||||||",
                      "BPFDEC|71428793860|CARLOS||S|N|", "RTRT|||300000|||||||||||", "RTIRF|||10000|||||||||||",
                      "IDREC|0588|", "BPFDEC|11144477735|EDU EXTERNO||S|N|", "RTRT||||200000||||||||||", "RTIRF||||15000||||||||||", "FIMDirf|"}, Gera(f))
        ' Returning to situation 0 disables the date again and clears its text.
        f.opSitDecl(0).Value = True
        Assert.False(f.txeDataEvento.Enabled)
        Assert.Equal("", f.txeDataEvento.ClipText)
    End Sub

    <Fact>
    Public Sub EspelhoImprimeRresdfDoBeneficiario()
        Dim f = Abre()
        Dim e = RotAnu.My.MyProject.Forms.f76DirfEspImp
        ' The mirror is opened from the DIRF form, and Frame4 must already be visible.
        f.cmdRelEsp.PerformClick()
        Assert.True(e.Frame4.Visible)
        ' Option 2 filters by beneficiary, so the selection adds drfIdentificacao to company and
        ' branch.
        e.optOpc(2).Value = True
        Digita(e.txeIdentificacao, "52998224725")
        Clica(e.CRTBAR1, "IMPRIME")
        Dim r = Relatorio("rresdf")
        Assert.Contains("Seleção: {DIRF.drfCodEmpresa} = '901' AND {DIRF.drfNroFilial} = 1 AND {DIRF.drfIdentificacao} = '52998224725'", r)
        ' The mask formula comes from the CPF edit mask (id 6) inserted by the constructor.
        Assert.Contains("Fórmula 1: maskImpCPF= 'XXX.XXX.XXX-XX'", r)
    End Sub

    <Fact>
    Public Sub ComprovantePJImprimeRrcprdpjDoBeneficiarioEscolhido()
        ' A ready-made legal-entity DIRF row under retention code 1708; the comprovante reads it
        ' directly, with no generation run.
        Sessao.Executa("INSERT INTO CDRETIR VALUES ('1708', 'SERVIÇOS PJ')",
            "INSERT INTO DIRF (drfCodEmpresa, drfNroFilial, drfCodRetencao, drfTipoPessoa, drfIdentificacao, drfNomeBenef) VALUES ('" & Emp & "', 1, '1708', 2, '33000167000101', 'ASSESSORIA PJ')")
        Dim f = Abre()
        Dim c = RotAnu.My.MyProject.Forms.f77ComprovPJImp
        f.cmdComprovPJ.PerformClick()
        ' Registered before cmdPLst(1) opens its list, so the first row is picked.
        Escolhe(0)
        c.cmdPLst(1).PerformClick()
        Assert.True(c.optRel(0).Value)
        ' Branch index 0 must be set before cmdPLst(0) looks up the beneficiary, whose name then
        ' shows in lblNomeColab.
        c.cbFilial.ListIndex = 0
        c.cmdPLst(0).PerformClick()
        Assert.Equal("ASSESSORIA PJ", c.lblNomeColab.Text)
        Digita(c.txeAnoRef, "2023")
        Digita(c.txeDtEmissao, "28/02/2024")
        Digita(c.txNomFuncResp, "FULANO")
        Clica(c.CRTBAR1, "IMPRIME")
        Dim r = Relatorio("rrcprdpj")
        ' The selection combines company, branch, beneficiary and retention code, and the emission
        ' date reaches formula 2 as typed.
        Assert.Contains("Seleção: {DIRF.drfCodEmpresa} = '901' AND {DIRF.drfNroFilial} = 1 AND {DIRF.drfIdentificacao} = '33000167000101' AND {DIRF.drfCodRetencao} = '1708'", r)
        Assert.Contains("Fórmula 2: DtEmissao= '28/02/2024'", r)
    End Sub

    ' A company name with an apostrophe reaches the mirror's NomEmpr formula with the quote doubled.
    <Fact>
    Public Sub EspelhoComApostrofoNoNomeDaEmpresa()
        Dim f = Abre()
        Dim e = RotAnu.My.MyProject.Forms.f76DirfEspImp
        f.cmdRelEsp.PerformClick()
        ' Changed only around the print and restored in Finally, so a failure here does not leak
        ' the apostrophe into later tests.
        HSIS.NomeEmpresa = "D'AVILA LTDA"
        Try
            Clica(e.CRTBAR1, "IMPRIME")
        Finally
            HSIS.NomeEmpresa = "EMPRESA DE TESTE"
        End Try
        ' The single quote is doubled inside the quoted formula value.
        Assert.Contains("Fórmula 0: NomEmpr= 'D''AVILA LTDA'", Relatorio("rresdf"))
    End Sub

    ' A dependant already listed who comes back under another provider code of the same operator keeps
    ' its entry, and the dependants listed after it keep theirs.
    <Fact>
    Public Sub PlanoDeSaudeDependenteRepetidoEmOutroPrestadorDaOperadora()
        ' The same operator under two provider codes. Dependant 2 (CAIO) has charges under both,
        ' and DUDA only under P2.
        Sessao.Executa("INSERT INTO PRESTADOR_BENEFICIO VALUES ('33444555000166', 'P1', '" & Emp & "', 'SAUDE LTDA', '123456'), ('33444555000166', 'P2', '" & Emp & "', 'SAUDE LTDA', '123456')",
            "INSERT INTO DEPENDENTE VALUES (90201, 0, 2, 'DF', 0, '', 'CAIO', '2012-01-01'), (90201, 0, 3, 'DF', 0, '', 'DUDA', '2016-01-01')",
            "INSERT INTO FICHAFINANC_DETALHE_BENEF (finCodFornecedor, finBenefCPFTitular, finBenefCPF, finBenefDataNascimento, finCodPessoa, finNroDependente, finValorMonetario, finVlrCoparticipacao, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finDataPagto, finCodigoRubrica) VALUES " &
                "('P1', '52998224725', '52998224725', '1980-01-01', 90201, 0, 200, 0, 202301, '01', 'DF01', '2023-01-01', 1, '2023-01-31', 9), " &
                "('P1', '52998224725', '', '2012-01-01', 90201, 2, 60, 0, 202301, '01', 'DF01', '2023-01-01', 1, '2023-01-31', 9), " &
                "('P1', '52998224725', '', '2015-05-10', 90201, 1, 100, 0, 202301, '01', 'DF01', '2023-01-01', 1, '2023-01-31', 9), " &
                "('P2', '52998224725', '', '2012-01-01', 90201, 2, 40, 0, 202301, '01', 'DF01', '2023-01-01', 1, '2023-01-31', 9), " &
                "('P2', '52998224725', '', '2016-01-01', 90201, 3, 30, 0, 202301, '01', 'DF01', '2023-01-01', 1, '2023-01-31', 9)")
        Dim f = Abre()
        f.chkIdPlanoPrivAssistSaude.Value = 1
        Dim l = Gera(f)
        ' CAIO's two charges are added, 60 + 40 = 100, written as 10000, and he keeps his first
        ' position. BIA (100) and DUDA (30, written as 3000) follow in order.
        Assert.Equal({"TPSE|52998224725|ANA|20000|", "DTPSE||20120101|CAIO|03|10000|", "DTPSE||20150510|BIA|03|10000|",
                      "DTPSE||20160101|DUDA|03|3000|", "FIMDirf|"}, l.Skip(l.Length - 5))
    End Sub

    ' A private-pension nature other than 1 to 4 (grouping 207) has no record code: the generation stops
    ' with the error naming the beneficiary instead of writing a malformed line; so does the 2016 form's
    ' (which reads the branch's address too).
    <Theory, InlineData(2016), InlineData(2018)>
    Public Sub PrevidenciaPrivadaDeNaturezaSemCodigoParaAGeracao(ano As Integer)
        ' The branch's address is filled because the 2016 form reads it too.
        Sessao.Executa("UPDATE FILIAL SET filCPFNumero = '', filEndRua = 'RUA A', filEndNumero = '10', filEndComplem = '', filEndBairro = 'CENTRO', " &
                "filEndCEP = '01001000', filEndCidade = 'SAO PAULO', filEndEstado = 'SP' WHERE filCodEmpresa = '" & Emp & "'",
            "INSERT INTO GRUPAMENTO VALUES ('" & Emp & "', 7, 207, '207', 'PREVIDENCIA PRIVADA', '5#045#PLANO X')",
            "INSERT INTO GRUPAMENTO_RUBRICA VALUES (207, 1, 1, '" & Emp & "', 7, 7)",
            "INSERT INTO FICHAFINANC_DETALHE VALUES (100, 90201, 202301, '01', 'DF01', '2023-01-01', 1, 7, 0)")
        ' Abort answers the error dialog, so the generation stops there.
        d.Resposta = DialogResult.Abort
        ' The 2016 form is created directly and filled through Preenche; the 2018 one comes
        ' through the menu.
        Dim l = Gera(If(ano = 2016, Preenche(New f76Dirf2016ES), Abre()))
        Assert.DoesNotContain(l, Function(x) x.StartsWith("INFPC|045|PLANO X||"))
        ' The single message names the branch CNPJ and matrícula 201, ANA's record.
        Assert.StartsWith("Geração DIRF - Reg2 -11222333000181 Matr.: 201: Erro nº 5", d.Vistas.Single())
    End Sub

    ' In unified processing a branch whose parameter 39 is empty is named by its company and number.
    <Fact>
    Public Sub ProcessamentoUnificadoNomeiaAFilialSemParametro39()
        ' Unified processing is on, but Emp branch 1 has parameter 39 stored as an empty string.
        Sessao.Executa("INSERT INTO PARAMETRO_EMPRESA VALUES ('" & Emp & "', 30, '" & Emp & "')",
            "INSERT INTO PARAMETRO_FILIAL VALUES ('" & Emp & "', 1, 39, '')")
        Dim f = Abre()
        f.chkProcUnif.Value = 1
        Gera(f)
        ' The message identifies the branch as company '901' and number 1.
        Assert.Equal("Crítica ('901'-1): Parâmentro de Filial 39 inexistente!", d.Vistas.Single())
    End Sub

    ' Alimony with no dependant marked for it is an occurrence, and the person's later records are still
    ' written: CARLOS (alimony on his salary) keeps his profit sharing under 3562, SEM CPF (alimony on his
    ' profit sharing) keeps his other income (subgroup 519) under 5952.
    <Fact>
    Public Sub PensaoSemDependenteMantemOsOutrosRegistrosDaPessoa()
        ' Rubrics 10, 12 and 13 map to subgroups 401, 406 and 519. CARLOS gets 250 of alimony in
        ' March, and SEM CPF gets a valid CPF so he can be declared.
        Sessao.Executa("INSERT INTO GRUPAMENTO_RUBRICA VALUES (401, 1, 1, '" & Emp & "', 7, 10), (406, 1, 1, '" & Emp & "', 7, 12), (519, 1, 1, '" & Emp & "', 7, 13)",
            "INSERT INTO FICHAFINANC_DETALHE VALUES (250, 90202, 202303, '01', 'DF01', '2023-01-01', 1, 6, 0)",
            "UPDATE PESSOA_FISICA SET pfiCPFNumeroDigito = '86288366757' WHERE pfiCodPessoa = 90203")
        Folha(90202, 202307, "2023-07-31", 0, 10, 3000)
        ' SEM CPF's July payroll carries profit sharing, alimony (150) with no dependant, and 1000
        ' of other income on rubric 13.
        Folha(90203, 202307, "2023-07-31", 0, 10, 3000, 12, 150, 13, 1000)
        Dim l = Gera(Abre())
        ' Both men keep their 3000 of profit sharing (300000) under 3562, and SEM CPF's 1000
        ' (100000) is declared separately under 5952.
        Assert.Equal({"IDREC|3562|", "BPFDEC|71428793860|CARLOS||S|N|", "RTRT|||||||300000|||||||", "BPFDEC|86288366757|SEM CPF||S|N|", "RTRT|||||||300000|||||||",
                      "IDREC|5952|", "BPFDEC|86288366757|SEM CPF||S|N|", "RTRT|||||||100000|||||||", "FIMDirf|"}, l.Skip(l.Length - 9))
    End Sub

    ' In unified processing a parameter 39 naming a branch the unified company does not have stops the
    ' generation with an empty file.
    <Fact>
    Public Sub ProcessamentoUnificadoComParametro39DeFilialInexistente()
        ' Parameter 39 points Emp branch 1 at branch 7, which the fixtures never create.
        Sessao.Executa("INSERT INTO PARAMETRO_EMPRESA VALUES ('" & Emp & "', 30, '" & Emp & "')",
            "INSERT INTO PARAMETRO_FILIAL VALUES ('" & Emp & "', 1, 39, '7')")
        Dim f = Abre()
        f.chkProcUnif.Value = 1
        ' A file is still written, but it has no lines at all.
        Assert.Empty(Gera(f))
        Assert.Equal("Crítica ('901'-1): Filial indicada pelo Parâmentro de Filial 39 inexistente!", d.Vistas.Single())
    End Sub

End Class
