Imports System.Windows.Forms
Imports RotAnu.CR77LibView

' DIRF com RRA (Rotinas Anuais › DIRF em Meio Magnético – Contempla RRA, f76Dirf2018RRA): a year's
' payroll of company 901 with an ordinary employee with other exempt income (9101), an accumulated-income
' (RRA) payment of 24 months with judicial expenses and alimony to a son (9102) and a small payment (9103).
Public Class DirfRRATests
    Implements IDisposable

    ''' <summary>
    ''' Path that Dialogos gives the Save dialog; Limpa deletes it before and after each test.
    ''' </summary>
    Private ReadOnly Arq As String = Path.Combine(Path.GetTempPath(), "DIRFRRA.TXT")

    ''' <summary>
    ''' Limpa runs first so leftovers of an interrupted run do not break the inserts. Grupamento 801
    ''' of company 000 carries the RRA's data in a '#'-separated reserva: code, process number,
    ''' lawyer, nature and the amount paid to the lawyer.
    ''' </summary>
    Public Sub New()
        Sessao.Inicia()
        Limpa()
        Sessao.Executa(
            "UPDATE EMPRESA SET empTipoEmpresa = '1' WHERE empCodEmpresa = '901'",
            "UPDATE FILIAL SET filTelefone = '11-33334444' WHERE filCodEmpresa = '901'",
            "INSERT INTO MASCARA_EDICAO VALUES (6, 'global', '@@@.@@@.@@@-@@', '###.###.###-##'), (4, 'global', '@@.@@@.@@@/@@@@-@@', '##.###.###/####-##')",
            "INSERT INTO GRUPO VALUES (7, 'DIRF RRA', '901')",
            "INSERT INTO CDRETIR VALUES ('0561', 'TRABALHO ASSALARIADO'), ('1889', 'RRA')",
            "INSERT INTO PARAMETRO_EMPRESA VALUES ('901', 25, '1')",
            "INSERT INTO PARAMETRO_FILIAL VALUES ('901', 1, 14, '1')",
            "INSERT INTO RUBRICA_FIXA VALUES ('901', 51, '2010-01-01', '1', 189.59)",
            "INSERT INTO GRUPAMENTO (gsgCodEmpresa, gsgCodGrupo, gsgCodSubGrupo, gsgDenomGrupamento) VALUES ('901', 7, 508, 'OUTROS ISENTOS')",
            "INSERT INTO GRUPAMENTO (gsgCodEmpresa, gsgCodGrupo, gsgCodGrupamento, gsgReserva) VALUES ('000', 7, '801', '1889#1#00012345620175020001#1#12345678000195#ADVOGADOS ASSOCIADOS#RECLAMATORIA TRABALHISTA#1500,00')",
            "INSERT INTO GRUPAMENTO_RUBRICA SELECT s, 1, 1, '901', 7, s FROM unnest(ARRAY[201, 203, 508, 801, 811, 831, 841, 861]) s",
            "INSERT INTO DEPENDENTE VALUES (9102, 1, 1, 'F', 0, '71428793860', 'FILHO DA MARIA', '2010-05-03')",
            "INSERT INTO TIPO_DEPEND VALUES ('3', 'F')",
            "INSERT INTO TIPO_PESSOA (tppCodTipoPessoa, tppCodRetencao, tppTipoFisJur) VALUES ('01', '0561', 1)",
            "INSERT INTO TIPOFOLHA (tflCodFolha, tflCodEmpresa, tflTipoFolha) VALUES ('0001', '901', 1)",
            "INSERT INTO PESSOA_PESS (pesCodPessoa, pesNomeExtenso) VALUES (9101, 'JOSE ORDINARIO'), (9102, 'MARIA RECLAMANTE'), (9103, 'ANA ISENTA')",
            "INSERT INTO PESSOA_FISICA (pfiCodPessoa, pfiCPFNumeroDigito) VALUES (9101, '52998224725'), (9102, '39053344705'), (9103, '86288366757')",
            "INSERT INTO PESSOA_FUNC (pfuCodPessoa, pfuDtInicioContrato) VALUES (9101, '2010-01-01'), (9102, '2010-01-01'), (9103, '2010-01-01')",
            "INSERT INTO MATRICULA_EXTERNA (mteCodPessoa, mteCodEmpresa, mteNroFilial, mteNroMatrExterno, mteNomeExtenso) VALUES (9101, '901', 1, 1, 'JOSE ORDINARIO'), (9102, '901', 1, 2, 'MARIA RECLAMANTE'), (9103, '901', 1, 3, 'ANA ISENTA')",
            "INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihTipoPessoa, fihTipoFolhaSecund, fihCodPessoa, fihDataPagto, fihDataCompet, fihTipoFolha, fihDtInicVigencia, fihCaracFolha, fihNroFilial, fihDepIRRF) " &
            "SELECT '901', '01', '0001', 9101, make_date(2018, m, 5), 201800 + m, '1', DATE '2018-01-01', 1, 1, 0 FROM generate_series(1, 12) m UNION ALL " &
            "SELECT '901', '01', '0001', p, DATE '2018-06-20', 201806, '1', DATE '2018-01-01', 1, 1, 0 FROM unnest(ARRAY[9102, 9103]) p",
            "INSERT INTO FICHAFINANC_DETALHE (finCodPessoa, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finCodigoRubrica, finValorMonetario) " &
            "SELECT 9101, 201800 + m, '1', '0001', DATE '2018-01-01', 1, r, v FROM generate_series(1, 12) m, (VALUES (201, 5000.00), (203, 450.50)) x(r, v) UNION ALL SELECT 9101, 201812, '1', '0001', DATE '2018-01-01', 1, 508, 30000.00 UNION ALL " &
            "SELECT p, 201806, '1', '0001', DATE '2018-01-01', 1, r, v FROM (VALUES (9102, 801, 24), (9102, 811, 30000.00), (9102, 831, 1000.00), (9102, 841, 2100.00), (9102, 861, 3000.00), (9103, 201, 1000.00)) x(p, r, v)")
    End Sub

    ''' <summary>
    ''' All three forms a test can open are closed, even after a failed assertion, before the rows
    ''' are removed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each j In Application.OpenForms.OfType(Of Form).Where(Function(x) TypeOf x Is f76Dirf2018RRA OrElse TypeOf x Is f76DirfEspRRAImp OrElse TypeOf x Is f77ComprovPJImp).ToList()
            j.Close()
        Next
        Limpa()
    End Sub

    ''' <summary>
    ''' Also clears what single tests add (DEPENDENTE, PRESTADOR_BENEFICIO,
    ''' FICHAFINANC_DETALHE_BENEF, grupamentos of company 000) and the tables the generation fills:
    ''' DIRF, DIRF_RRA, DIRF_DETALHE and DIRF_OCORR.
    ''' </summary>
    Private Sub Limpa()
        Sessao.Executa(
            "UPDATE EMPRESA SET empTipoEmpresa = NULL WHERE empCodEmpresa = '901'",
            "UPDATE FILIAL SET filTelefone = NULL, filCPFNumero = NULL, filEndRua = NULL, filEndNumero = NULL, filEndComplem = NULL, filEndBairro = NULL, " &
            "filEndCEP = NULL, filEndCidade = NULL, filEndEstado = NULL WHERE filCodEmpresa = '901'",
            "DELETE FROM MASCARA_EDICAO WHERE masNroCampo IN (4, 6)",
            "DELETE FROM CDRETIR WHERE cadCodDetAssunto IN ('0561', '1889')",
            "DELETE FROM GRUPO WHERE grpCodEmpresa = '901'",
            "DELETE FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '901'",
            "DELETE FROM PARAMETRO_FILIAL WHERE parFilCodEmpresa = '901'",
            "DELETE FROM RUBRICA_FIXA WHERE rfxCodEmpresa = '901'",
            "DELETE FROM GRUPAMENTO WHERE gsgCodGrupo = 7 AND gsgCodEmpresa IN ('000', '901')",
            "DELETE FROM GRUPAMENTO_RUBRICA WHERE grrCodEmpresa = '901'",
            "DELETE FROM TIPO_PESSOA WHERE tppCodTipoPessoa IN ('01', '02')",
            "DELETE FROM TIPOFOLHA WHERE tflCodEmpresa = '901'",
            "DELETE FROM DEPENDENTE WHERE depCodPessoa IN (9101, 9102)",
            "DELETE FROM PRESTADOR_BENEFICIO WHERE prsCodEmpresa = '901'",
            "DELETE FROM FICHAFINANC_DETALHE_BENEF WHERE finCodPessoa = 9101",
            "DELETE FROM TIPO_DEPEND WHERE tdpTipoDepend = 'F'",
            "DELETE FROM PESSOA_PESS WHERE pesCodPessoa IN (9101, 9102, 9103)",
            "DELETE FROM PESSOA_FISICA WHERE pfiCodPessoa IN (9101, 9102, 9103)",
            "DELETE FROM PESSOA_FUNC WHERE pfuCodPessoa IN (9101, 9102, 9103)",
            "DELETE FROM MATRICULA_EXTERNA WHERE mteCodEmpresa = '901'",
            "DELETE FROM FICHAFINANC_HEADER WHERE fihCodEmpresa = '901'",
            "DELETE FROM FICHAFINANC_DETALHE WHERE finCodPessoa IN (9101, 9102, 9103)",
            "DELETE FROM DIRF WHERE drfCodEmpresa = '901'",
            "DELETE FROM DIRF_RRA WHERE drfCodEmpresa = '901'",
            "DELETE FROM DIRF_DETALHE WHERE drfCodEmpresa = '901'",
            "DELETE FROM DIRF_OCORR WHERE dfoCodEmpresa = '901'")
        File.Delete(Arq)
    End Sub

    ' Opens the form and fills the fields a user must fill.
    Private Function Preenchido(d As Dialogos) As f76Dirf2018RRA
        ' Opened through its menu item, unlike the earlier years' forms.
        Dim f = Abre(Of f76Dirf2018RRA)(FMDI.mnuRAOpc(3))
        f.txeAnoRef.Focus()
        f.txeAnoRef.Text = "2018"
        f.txNomeResp.Focus()
        f.txNomeResp.Text = "RESPONSAVEL"
        f.txeCPF.Text = "11144477735"
        f.txTel.Text = "11-55556666"
        f.txeCpfRespEst.Text = "11144477735"
        ' Values use a decimal comma. With an annual minimum of 28559,70, person 9103's 1000.00,
        ' with no tax, stays below it.
        f.txVal.Text = "1903,98"
        f.txValAnualMinimo.Text = "28559,70"
        ' The Save dialog is answered only when a generation actually runs.
        d.Arquivo = Arq
        Return f
    End Function

    ''' <summary>
    ''' The form is returned open, so the caller can check it or close it.
    ''' </summary>
    Private Function Gera(d As Dialogos) As f76Dirf2018RRA
        Dim f = Preenchido(d)
        f.cmdGera.PerformClick()
        Return f
    End Function

    ' One row of a query, its columns joined by "|".
    Private Shared Function Linha(sql As String) As String
        ' Reads only the first row; an empty result gives "", which lets a missing row fail an
        ' equality check instead of throwing.
        Dim rs = HSIS.BDConexao.Execute(sql)
        If rs.EOF Then Return ""
        Return String.Join("|", Enumerable.Range(0, rs.Fields.Count).Select(Function(i) CStr(rs.Fields(i).Value)))
    End Function

    ''' <summary>
    ''' Amounts are written in cents: 9101's 5000.00 and 450.50 a month become 500000 and 45050, and
    ''' rubric 508's 30000.00 becomes 3000000. The RRA lines sit in column 6, June, and 24 months is
    ''' written as 240.
    ''' </summary>
    <Fact>
    Public Sub GeraArquivoComRRAEOrdinario()
        Using d As New Dialogos
            Gera(d).Close()
            Assert.Empty(d.Vistas)
        End Using
        ' ANA ISENTA (1,000.00, no tax, below the annual minimum) stays out, even after an RRA.
        Assert.Equal({"Dirf|2019|2018|N||VR4QLM8|",
                      "RESPO|11144477735|RESPONSAVEL|11|55556666||||",
                      "DECPJ|11222333000181|EMPRESA DE TESTE|0|11144477735|N|N|N|N|N|N|N|N||",
                      "IDREC|0561|",
                      "BPFDEC|52998224725|JOSE ORDINARIO||S|N|",
                      "RTRT|500000|500000|500000|500000|500000|500000|500000|500000|500000|500000|500000|500000||",
                      "RTIRF|45050|45050|45050|45050|45050|45050|45050|45050|45050|45050|45050|45050||",
                      "RIO|3000000|OUTROS ISENTOS|",
                      "RRA|1|00012345620175020001|1|12345678000195|ADVOGADOS ASSOCIADOS|150000|",
                      "IDREC|1889|",
                      "BPFRRA|39053344705|MARIA RECLAMANTE|RECLAMATORIA TRABALHISTA||S|",
                      "RTRT||||||3000000||||||||",
                      "RTIRF||||||210000||||||||",
                      "INFPA|71428793860|20100503|FILHO DA MARIA|3|",
                      "RTPA||||||100000||||||||",
                      "DAJUD||||||300000||||||||",
                      "QTMESES||||||240|||||||",
                      "FIMDirf|"}, File.ReadAllLines(Arq))
        ' From the June sheet: 811 gives 30000, 841 gives 2100, 861 gives 3000 and 801 gives 24;
        ' the process, lawyer, nature and 1500 come from grupamento 801's reserva.
        Assert.Equal("1889|1|9102|2|1|1|00012345620175020001|1|12345678000195|ADVOGADOS ASSOCIADOS|RECLAMATORIA TRABALHISTA|30000|2100|3000|24|1500",
                     Linha("SELECT drfCodRetencao, drfNroFilial, drfCodPessoa, drfNroMatrExterno, drfNrRRA, drfDeclPagador, drfNroProcesso, drfIdTpAdv, drfInscrAdv, drfNomeAdv, drfNatureza, " &
                           "drfRTRT06::float8, drfRTIRF06::float8, drfDAJUD06::float8, drfQTMESES06::float8, drfVrPgAdv::float8 FROM DIRF_RRA WHERE drfIdentificacao = '39053344705'"))
        ' The alimony to the dependant: 1000 from rubric 831, under RRA 1 with detail type 3.
        Assert.Equal("1889|3|1|71428793860|1000", Linha("SELECT drfCodRetencao, drfTpDet, drfNrRRA, drfDepCPF, drfRTPA06::float8 FROM DIRF_DETALHE"))
        ' Both 9101 and 9102 get a 0561 row in DIRF, though only 9101 appears under IDREC 0561 in
        ' the file.
        Assert.Equal("2", Linha("SELECT count(*) FROM DIRF WHERE drfCodRetencao = '0561' AND drfIdentificacao IN ('39053344705', '52998224725')"))
        ' Column 14 holds the year's totals: 12 × 5000.00 = 60000 and 12 × 450.50 = 5406.
        Assert.Equal("60000|5406", Linha("SELECT drfRend14::float8, drfIR14::float8 FROM DIRF WHERE drfIdentificacao = '52998224725'"))
    End Sub

    ' The months subgroup (801) carries the RRA's process data: without it the payment is not declared.
    <Fact>
    Public Sub RRASemNumeroDeMesesNaoEDeclarado()
        ' Removing rubric 801 leaves 9102's other RRA rubrics in place, so only the missing months
        ' rubric keeps the payment out.
        Sessao.Executa("DELETE FROM FICHAFINANC_DETALHE WHERE finCodigoRubrica = 801")
        Using d As New Dialogos
            Gera(d).Close()
            Assert.Empty(d.Vistas)
        End Using
        Dim linhas = File.ReadAllLines(Arq)
        Assert.Contains("BPFDEC|52998224725|JOSE ORDINARIO||S|N|", linhas)
        ' Person 9102's CPF is absent from every line, including as a 0561 beneficiary.
        Assert.DoesNotContain(linhas, Function(l) l.StartsWith("RRA|") OrElse l.Contains("39053344705"))
        Assert.Equal("0", Linha("SELECT count(*) FROM DIRF_RRA"))
    End Sub

    ' Espelho DIRF RRA: code 1889 picked from its list, one beneficiary by CPF; then the PJ statement opens.
    <Fact>
    Public Sub EspelhoImprimeRresrrDeUmBeneficiario()
        ' Report output checked at the end; deleted first so a file from an earlier run cannot
        ' satisfy the check.
        Dim rel = Path.Combine(Path.GetTempPath(), "rresrr_o.txt")
        File.Delete(rel)
        Dim f = Abre(Of f76Dirf2018RRA)(FMDI.mnuRAOpc(3))
        ' The statement form opens without blocking, so the test finds it among the open forms.
        f.cmdRelEsp.PerformClick()
        Dim m = Application.OpenForms.OfType(Of f76DirfEspRRAImp).Single()
        ' Dialogos is created after both forms are open, so only the pick lists, the printing and
        ' the PJ statement are answered by it.
        Using d As New Dialogos
            d.Escolhe("1889")
            m.optOpc(2).PerformClick()
            m.cbFilial.SelectedIndex = 0
            m.txeIdentificacao.Focus()
            m.txeIdentificacao.Text = "39053344705"
            ' The pick list this opens is answered by Escolhe with the row whose code is 1889.
            m.cmdPLst.PerformClick()
            ' Printing goes through the toolbar's IMPRIME item, the same route a user's click
            ' takes.
            CType(m.CRTBAR1.Controls(0), ToolStrip).Items("IMPRIME").PerformClick()
            m.Close()
            f.cmdComprovPJ.PerformClick()
            Application.OpenForms.OfType(Of f77ComprovPJImp).Single().Close()
            f.Close()
            Assert.Empty(d.Vistas)
        End Using
        Dim texto = File.ReadAllText(rel)
        ' The printed selection combines the company, branch 1 chosen in cbFilial and the typed
        ' CPF.
        Assert.Contains("{DIRF_RRA.drfCodEmpresa} = '901' AND {DIRF_RRA.drfNroFilial} = 1 AND {DIRF_RRA.drfIdentificacao} = '39053344705'", texto)
    End Sub

    ' Grupo selecionado needs a group from its list; a declaration other than the normal one needs
    ' the event date, which goes into the declarant's record.
    <Fact>
    Public Sub GrupoDaListaEDataDoEvento()
        ' Escolhe makes the group pick list choose the row with code 7.
        Using d As New Dialogos
            d.Escolhe("7")
            Dim f = Preenchido(d)
            ' Option 2 is a declaration other than the normal one, and it must enable the event
            ' date.
            f.opSitDecl(2).PerformClick()
            Assert.True(f.txeDataEvento.Enabled)
            f.opGrupo(1).PerformClick()
            ' With "group selected" and no group chosen, the generation is refused with the first
            ' message.
            f.cmdGera.PerformClick()
            ' Picking group 7 fills its denomination from GRUPO.
            f.cmdPLst(4).PerformClick()
            Assert.Equal("DIRF RRA", f.txDenomGrupo.Text)
            ' The event date is still empty, so this attempt is refused with "Data inválida" and
            ' writes no file.
            f.cmdGera.PerformClick()
            Assert.False(File.Exists(Arq))
            ' The date is typed as day, month and year and is written year first, 20180315, in the
            ' declarant's record.
            f.txeDataEvento.Text = "15032018"
            f.cmdGera.PerformClick()
            f.Close()
            ' Exactly two messages, in the order the two refused attempts raised them.
            Assert.Equal({"Crítica: Conteúdo inválido ou não informado.", "Crítica: Data inválida."}, d.Vistas)
        End Using
        Dim linhas = File.ReadAllLines(Arq)
        Assert.Equal("DECPJ|11222333000181|EMPRESA DE TESTE|0|11144477735|N|N|N|N|N|N|N|S|20180315|", linhas(2))
        Assert.Contains("RRA|1|00012345620175020001|1|12345678000195|ADVOGADOS ASSOCIADOS|150000|", linhas)
    End Sub

    ' An earlier year's form (nothing in the program opens it), filled and run as a user would; the branch
    ' gets the address these forms write.
    Private Function GeraAnoAnterior(f As Object) As String()
        ' Earlier years' forms write the branch address, so it is filled here; Limpa clears these
        ' columns again.
        Sessao.Executa("UPDATE FILIAL SET filCPFNumero = '', filEndRua = 'RUA A', filEndNumero = '10', filEndComplem = '', filEndBairro = 'CENTRO', " &
                       "filEndCEP = '01001000', filEndCidade = 'SAO PAULO', filEndEstado = 'SP' WHERE filCodEmpresa = '901'")
        Using d As New Dialogos
            ' f is Object, so every member below is bound at run time; each year's form must
            ' expose these names.
            f.Show()
            f.txeAnoRef.Focus()
            f.txeAnoRef.Text = "2018"
            f.txNomeResp.Focus()
            f.txNomeResp.Text = "RESPONSAVEL"
            f.txeCPF.Text = "11144477735"
            f.txTel.Text = "11-55556666"
            f.txVal.Text = "1903,98"
            f.txValAnualMinimo.Text = "28559,70"
            d.Arquivo = Arq
            f.cmdGera.PerformClick()
            f.Close()
        End Using
        ' Returns the lines of the file just written; a second call in the same test reads the new
        ' file.
        Return File.ReadAllLines(Arq)
    End Function

    ' The 2015 and 2016 forms' health plan: each of a titular's dependants keeps its own line, also when a
    ' row of an earlier one (LUIZ again, under another number) comes between them.
    <Theory, InlineData(2015), InlineData(2016)>
    Public Sub PlanoDeSaudeAnoAnteriorCadaDependenteEmSuaLinha(ano As Integer)
        ' Dependants 1 and 3 share the name and birth date. The benefit rows give the titular 400
        ' and dependants 1 to 4 give 100, 200, 50 and 300, so the expected line for dependant 1
        ' sums 100 + 50 = 150.00, written as 15000.
        Sessao.Executa("INSERT INTO DEPENDENTE VALUES (9101, 0, 1, 'F', 0, '', 'LUIZ', '2010-01-01'), (9101, 0, 2, 'F', 0, '', 'RITA', '2010-01-01'), " &
            "(9101, 0, 3, 'F', 0, '', 'LUIZ', '2010-01-01'), (9101, 0, 4, 'F', 0, '', 'CAIO', '2012-01-01')",
            "INSERT INTO PRESTADOR_BENEFICIO VALUES ('33444555000166', 'P1', '901', 'SAUDE LTDA', '123456')",
            "INSERT INTO FICHAFINANC_DETALHE_BENEF (finCodFornecedor, finBenefCPFTitular, finBenefCPF, finBenefDataNascimento, finCodPessoa, finNroDependente, finValorMonetario, finVlrCoparticipacao, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finDataPagto, finCodigoRubrica) " &
            "SELECT 'P1', '52998224725', c, n, 9101, d, v, 0, 201801, '1', '0001', DATE '2018-01-01', 1, DATE '2018-01-05', 9 FROM (VALUES ('52998224725', DATE '1980-01-01', 0, 400), " &
            "('', DATE '2010-01-01', 1, 100), ('', DATE '2010-01-01', 2, 200), ('', DATE '2010-01-01', 3, 50), ('', DATE '2012-01-01', 4, 300)) x(c, n, d, v)")
        Dim f As Object = If(ano = 2015, CObj(New f76Dirf2015RRA), New f76Dirf2016RRA)
        ' The health plan lines are written only with this box checked.
        f.chkIdPlanoPrivAssistSaude.Value = 1
        Dim linhas = GeraAnoAnterior(f)
        ' The last five lines: the titular's 400.00 as 40000, then one line per dependant in
        ' number order, with no separate line for dependant 3.
        Assert.Equal({"TPSE|52998224725|JOSE ORDINARIO|40000|", "DTPSE||20100101|LUIZ|3|15000|", "DTPSE||20100101|RITA|3|20000|",
                      "DTPSE||20120101|CAIO|3|30000|", "FIMDirf|"}, linhas.Skip(linhas.Length - 5))
    End Sub

    ' The 2015 and 2016 forms: ANA ISENTA's small payment stays out after MARIA's RRA; with only exempt
    ' income she is declared, her exempt line after her own identification line.
    <Theory, InlineData(2015), InlineData(2016)>
    Public Sub AnoAnteriorIsentoDeclaradoEPequenoPagamentoFora(ano As Integer)
        Dim linhas = GeraAnoAnterior(If(ano = 2015, CObj(New f76Dirf2015RRA), New f76Dirf2016RRA))
        ' The RRA is still declared, with 24 months written as 240.
        Assert.Contains("QTMESES||||||240|||||||", linhas)
        ' The first run must not mention person 9103's CPF at all.
        Assert.DoesNotContain(linhas, Function(l) l.Contains("86288366757"))
        ' Person 9103's only payment becomes 30000.00 of exempt rubric 508, which puts her into
        ' the declaration.
        Sessao.Executa("UPDATE FICHAFINANC_DETALHE SET finCodigoRubrica = 508, finValorMonetario = 30000.00 WHERE finCodPessoa = 9103")
        linhas = GeraAnoAnterior(If(ano = 2015, CObj(New f76Dirf2015RRA), New f76Dirf2016RRA))
        ' Her exempt income line must come right after her own identification line.
        Assert.Equal("RIO|3000000|OUTROS ISENTOS|", linhas(Array.IndexOf(linhas, "BPFDEC|86288366757|ANA ISENTA||") + 1))
    End Sub

    ' Every year's form: an RRA paid free of tax for a serious illness (subgroup 851, no taxable part) still
    ' gets its beneficiary header before its lines.
    <Theory, InlineData(2015), InlineData(2016), InlineData(2017), InlineData(2018)>
    Public Sub RRAIsentoPorMolestiaGraveTemCabecalho(ano As Integer)
        ' The RRA's taxable rubric 811 becomes 851 and its tax 841 is removed, so the RRA has only
        ' exempt income.
        Sessao.Executa("UPDATE FICHAFINANC_DETALHE SET finCodigoRubrica = 851 WHERE finCodigoRubrica = 811",
                       "DELETE FROM FICHAFINANC_DETALHE WHERE finCodigoRubrica = 841",
                       "INSERT INTO GRUPAMENTO_RUBRICA VALUES (851, 1, 1, '901', 7, 851)")
        Dim f As Object = If(ano = 2015, CObj(New f76Dirf2015RRA), If(ano = 2016, CObj(New f76Dirf2016RRA), If(ano = 2017, CObj(New f76Dirf2017RRA), New f76Dirf2018RRA)))
        ' Every form is set to its first tab before generating.
        f.SSTab1.Tab = 0 ' (the 2017 form opens on its second tab)
        Dim linhas = GeraAnoAnterior(f)
        ' The 30000.00 of rubric 851 appears in June as 3000000.
        Assert.Contains("RIMOG||||||3000000||||||||", linhas)
        ' The beneficiary header must follow the code's identification line directly.
        Assert.StartsWith("BPFRRA|39053344705|MARIA RECLAMANTE|", linhas(Array.IndexOf(linhas, "IDREC|1889|") + 1))
    End Sub

    ' The 2016 form: MARIA, after her RRA, is also paid under code 0588 with alimony to her son (subgroup 206);
    ' that alimony detail stays stored next to the RRA's own.
    <Fact>
    Public Sub PensaoEmOutroCodigoAposRRAFicaGravada2016()
        ' Type 02 maps to code 0588 for person 9102's July sheet, where rubric 206 pays 500.00 of
        ' alimony.
        Sessao.Executa("INSERT INTO TIPO_PESSOA (tppCodTipoPessoa, tppCodRetencao, tppTipoFisJur) VALUES ('02', '0588', 1)",
            "INSERT INTO GRUPAMENTO_RUBRICA VALUES (206, 1, 1, '901', 7, 206)",
            "INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihTipoPessoa, fihTipoFolhaSecund, fihCodPessoa, fihDataPagto, fihDataCompet, fihTipoFolha, fihDtInicVigencia, fihCaracFolha, fihNroFilial, fihDepIRRF) " &
            "VALUES ('901', '02', '0001', 9102, DATE '2018-07-20', 201807, '1', DATE '2018-01-01', 1, 1, 0)",
            "INSERT INTO FICHAFINANC_DETALHE (finCodPessoa, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finCodigoRubrica, finValorMonetario) " &
            "SELECT 9102, 201807, '1', '0001', DATE '2018-01-01', 1, r, v FROM (VALUES (201, 5000.00), (203, 100.00), (206, 500.00)) x(r, v)")
        GeraAnoAnterior(New f76Dirf2016RRA)
        ' Ordered by code: 500 under 0588 with detail type 1, then the RRA's 1000 under 1889 with
        ' type 3; neither replaces the other.
        Assert.Equal("0588/1/500|1889/3/1000", Linha("SELECT string_agg(drfCodRetencao || '/' || drfTpDet || '/' || drfRTPA14::float8, '|' ORDER BY drfCodRetencao) FROM DIRF_DETALHE"))
    End Sub

    ' The 2016 form: a private-pension type other than 1 to 4 (subgroup 207) has no record name, so the
    ' generation stops with the error naming the beneficiary instead of writing a malformed line.
    <Fact>
    Public Sub PrevidenciaPrivadaDeTipoSemCodigoParaAGeracao2016()
        ' The reserva of subgroup 207 starts with type 5, outside 1 to 4.
        Sessao.Executa("INSERT INTO GRUPAMENTO VALUES ('901', 7, 207, '207', 'PREVIDENCIA PRIVADA', '5#045#PLANO X')",
            "INSERT INTO GRUPAMENTO_RUBRICA VALUES (207, 1, 1, '901', 7, 207)",
            "INSERT INTO FICHAFINANC_DETALHE (finCodPessoa, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finCodigoRubrica, finValorMonetario) " &
            "VALUES (9101, 201801, '1', '0001', DATE '2018-01-01', 1, 207, 100.00)")
        ' Only the absence of the plan's INFPC line is checked here.
        Assert.DoesNotContain(GeraAnoAnterior(New f76Dirf2016RRA), Function(l) l.StartsWith("INFPC|045|PLANO X||"))
    End Sub

    ' A payee whose only income is exempt (a resident doctor's grant, subgroup 509) is declared
    ' under its own header.
    <Fact>
    Public Sub SoRendimentoIsentoTemCabecalho()
        ' Person 9103's 1000.00, below the annual minimum, moves to exempt subgroup 509.
        Sessao.Executa("UPDATE FICHAFINANC_DETALHE SET finCodigoRubrica = 509 WHERE finCodPessoa = 9103",
                       "INSERT INTO GRUPAMENTO_RUBRICA VALUES (509, 1, 1, '901', 7, 509)")
        Using d As New Dialogos
            Gera(d).Close()
            Assert.Empty(d.Vistas)
        End Using
        Dim linhas = File.ReadAllLines(Arq).ToList()
        Dim i = linhas.FindIndex(Function(l) l.StartsWith("RIBMR|"))
        ' Her header and, right after it, 1000.00 in June as 100000.
        Assert.Equal({"BPFDEC|86288366757|ANA ISENTA||S|N|", "RIBMR||||||100000||||||||"}, linhas.Skip(i - 1).Take(2))
    End Sub

    ' A person's second RRA process is still stored when the first one's alimony has no flagged
    ' dependant, and each process keeps its own yearly month count.
    <Fact>
    Public Sub SegundoRRAComPensaoSemDependente()
        ' No dependant is flagged for judicial alimony anymore. A second RRA (grupamento 802) adds
        ' 12 months and 5000.00 of rubric 812 to 9102's June sheet.
        Sessao.Executa("UPDATE DEPENDENTE SET depBenefPenJudic = 0 WHERE depCodPessoa = 9102",
            "INSERT INTO GRUPAMENTO (gsgCodEmpresa, gsgCodGrupo, gsgCodGrupamento, gsgReserva) VALUES ('000', 7, '802', '1889#1#00054321020175020002#1#12345678000195#ADVOGADOS ASSOCIADOS#RECLAMATORIA TRABALHISTA#500,00')",
            "INSERT INTO GRUPAMENTO_RUBRICA VALUES (802, 1, 1, '901', 7, 802), (812, 1, 1, '901', 7, 812)",
            "INSERT INTO FICHAFINANC_DETALHE (finCodPessoa, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finCodigoRubrica, finValorMonetario) " &
            "VALUES (9102, 201806, '1', '0001', DATE '2018-01-01', 1, 802, 12), (9102, 201806, '1', '0001', DATE '2018-01-01', 1, 812, 5000.00)")
        Using d As New Dialogos
            Gera(d).Close()
            Assert.Empty(d.Vistas)
        End Using
        ' Both processes are stored: RRA 1 keeps its 24 months and RRA 2 its 12.
        Assert.Equal("1|24|2|12", Linha("SELECT string_agg(drfNrRRA || '|' || drfQTMESES14::float8, '|' ORDER BY drfNrRRA) FROM DIRF_RRA"))
    End Sub

End Class
