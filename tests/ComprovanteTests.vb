Imports System.Windows.Forms
Imports RotAnu.CR77LibLogin

' Jobs 6 and 7: the income and withholding statements (Rotinas Anuais › Comprovante … Padrão / … Contempla RRA),
' opened from the main window's menu, run by IMPRIME. Test data: year 2023 of company 901, retention code 0561,
' rubric group 6; two employees (ANA with a dependant and a health plan, CARLOS) and one external beneficiary.
Public Class ComprovanteTests
    Implements IDisposable

    ''' <summary>
    ''' Every insert of the fixture and most of Dispose's deletes are keyed on this company code.
    ''' The few shared rows (masks, person type 'CR', the '000' RRA grouping) are removed by their
    ''' own keys.
    ''' </summary>
    Private Const Emp As String = Sessao.Empresa

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so each test starts from this same data set and
    ''' ends with Dispose.
    ''' </summary>
    Public Sub New()
        Sessao.Inicia()
        ' Rows left behind by a run that stopped before its Dispose are cleared first, so the
        ' inserts below don't meet rows already there.
        Dispose()
        ' The GRUPAMENTO_RUBRICA rows map payroll rubrics to statement subgroups: rubric 1 to 401,
        ' 2 to 402, 3 to 406, 4 to 601, 5 to 602. RUBRICA_FIXA rubric 51 holds the 189.59 per
        ' dependant, which the expected rows use twice: 405 is 2 × 189.59 = 379.18, and the 13th
        ' is 3000 − 189.59 = 2810.41. The external beneficiary's two 1500 rows add up to its 3000
        ' total, and 22.5 is its tax.
        Sessao.Executa(
            "INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '@@\-@@@', '##-###'), (6, 'global', '@@@.@@@.@@@\-@@', '###.###.###-##')",
            "INSERT INTO TIPO_PESSOA (tppCodTipoPessoa, tppCodRetencao, tppTipoFisJur) VALUES ('CR', '0561', 1)",
            "INSERT INTO TIPOFOLHA (tflCodFolha, tflCodEmpresa, tflTipoFolha) VALUES ('CR01', '" & Emp & "', 1)",
            "INSERT INTO RUBRICA_FIXA VALUES ('" & Emp & "', 51, '2020-01-01', '1', 189.59)",
            "INSERT INTO GRUPAMENTO VALUES ('" & Emp & "', 6, 401, '001', 'Total dos rendimentos', ''), ('" & Emp & "', 6, 402, '000', 'Previdência oficial', ''), " &
                "('" & Emp & "', 6, 405, '000', 'Dependentes', ''), ('" & Emp & "', 6, 406, '001', 'Imposto retido', ''), " &
                "('" & Emp & "', 6, 601, '000', '13º salário', ''), ('" & Emp & "', 6, 602, '000', 'IRRF sobre 13º', '')",
            "INSERT INTO GRUPAMENTO_RUBRICA VALUES (401, 1, 1, '" & Emp & "', 6, 1), (402, 1, 1, '" & Emp & "', 6, 2), (406, 1, 1, '" & Emp & "', 6, 3), " &
                "(601, 1, 1, '" & Emp & "', 6, 4), (602, 1, 1, '" & Emp & "', 6, 5)",
            "INSERT INTO PRESTADOR_BENEFICIO VALUES ('33444555000166', 'P1', '" & Emp & "', 'SAUDE LTDA', '')",
            "INSERT INTO EMPRESA_DESCRITOR VALUES ('" & Emp & "', '" & Emp & "', '" & Emp & "')",
            "INSERT INTO DEPENDENTE (depCodPessoa, depBenefPenJudic, depNroDepend, depCPFNumeroDigito, depNomeDepend) VALUES (90101, 0, 1, '33333333333', 'BIA')",
            "INSERT INTO BENEF_EXT_HEADER VALUES ('" & Emp & "', 2023, 1, '0561', 7, 'EDU EXTERNO', 1, '44444444444', '')",
            "INSERT INTO BENEF_EXT_DETALHE VALUES ('" & Emp & "', 2023, 1, '0561', 7, 3, 1, 1500), ('" & Emp & "', 2023, 1, '0561', 7, 3, 3, 22.5), ('" & Emp & "', 2023, 1, '0561', 7, 4, 1, 1500)")
        ' cod Mod 1000 gives the registration number, 101 for ANA and 102 for CARLOS. Typing "102"
        ' in the registration box is how a later test picks CARLOS.
        Pessoa(90101, "ANA", "11111111111")
        Pessoa(90102, "CARLOS", "22222222222")
        ' ANA: January and February salaries, the 13th in December, one dependant for IRRF; CARLOS: March
        Folha(90101, 202301, "2023-01-31", 1, 1, 3000, 2, 300, 3, 100)
        Folha(90101, 202302, "2023-02-28", 1, 1, 3000, 2, 300, 3, 100)
        ' The 13th payroll carries rubrics 4 and 5, so it feeds only subgroups 601 and 602.
        Folha(90101, 202313, "2023-12-20", 1, 4, 3000, 5, 50)
        ' CARLOS has no rubric 3 and no dependant. His withholding row is therefore 0,00, and the
        ' "only with withholding" option leaves him out.
        Folha(90102, 202303, "2023-03-31", 0, 1, 2000, 2, 150)
        ' ANA's titular line is 200 plus 20 co-payment, giving the 220,00 of 998/1. BIA's 100
        ' under the same provider becomes 998/2.
        Sessao.Executa("INSERT INTO FICHAFINANC_DETALHE_BENEF (finCodFornecedor, finBenefCPFTitular, finBenefCPF, finBenefDataNascimento, finCodPessoa, finNroDependente, finValorMonetario, finVlrCoparticipacao, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finDataPagto) VALUES " &
            "('P1', '11111111111', '11111111111', '1980-01-01', 90101, 0, 200, 20, 202301, '01', 'CR01', '2023-01-01', 1, '2023-01-31'), " &
            "('P1', '11111111111', '33333333333', '2015-05-10', 90101, 1, 100, 0, 202301, '01', 'CR01', '2023-01-01', 1, '2023-01-31')")
    End Sub

    ''' <summary>
    ''' Writes the four rows a collaborator needs. A Nothing cpf stores NULL, which is how DINO ends
    ''' up in the occurrences.
    ''' </summary>
    Private Sub Pessoa(cod As Integer, nome As String, cpf As String)
        Sessao.Executa(
            "INSERT INTO MATRICULA_EXTERNA VALUES (" & cod & ", '1', '" & Emp & "', 1, " & cod Mod 1000 & ", '" & nome & "')",
            "INSERT INTO PESSOA_FISICA (pfiCodPessoa, pfiCPFNumeroDigito) VALUES (" & cod & ", " & If(cpf Is Nothing, "NULL", "'" & cpf & "'") & ")",
            "INSERT INTO PESSOA_PESS VALUES (" & cod & ", 'CR', " & cod Mod 1000 & ", '" & nome & "')",
            "INSERT INTO PESSOA_FUNC (pfuCodPessoa, pfuDtInicioContrato) VALUES (" & cod & ", '2020-01-01')")
    End Sub

    ' One payroll (header and rubric values: rubric, value, rubric, value ...).
    Private Sub Folha(cod As Integer, compet As Integer, pagto As String, dep As Integer, ParamArray rubricas As Double())
        ' dep goes to fihDepIRRF, the dependant count that drives the 189.59 deduction in the
        ' expected rows.
        Sessao.Executa("INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihTipoPessoa, fihTipoFolhaSecund, fihCodPessoa, fihDataPagto, fihDataCompet, fihTipoFolha, fihDtInicVigencia, fihCaracFolha, fihNroFilial, fihNroMatrExterno, fihDepIRRF, fihCodAgrupMatr) " &
            "VALUES ('" & Emp & "', 'CR', 'CR01', " & cod & ", '" & pagto & "', " & compet & ", '01', '2023-01-01', 1, 1, " & cod Mod 1000 & ", " & dep & ", '1')")
        ' Reads rubricas as (rubric, value) pairs. An odd count raises IndexOutOfRangeException at
        ' rubricas(i + 1).
        For i = 0 To rubricas.Length - 1 Step 2
            ' Str always writes a period as the decimal separator, whatever the culture, so a
            ' value such as 22.5 stays one SQL literal.
            Sessao.Executa("INSERT INTO FICHAFINANC_DETALHE VALUES (" & Str(rubricas(i + 1)) & ", " & cod & ", " & compet & ", '01', 'CR01', '2023-01-01', 1, " & rubricas(i) & ", 0)")
        Next
    End Sub

    ''' <summary>
    ''' Person rows are removed by the code range 90100–90199. The '000' grouping of subgroup 800 is
    ''' deleted by its own key because it isn't under the test company.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Sessao.Executa(
            "DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global' AND masNroCampo IN (4, 6)",
            "DELETE FROM TIPO_PESSOA WHERE tppCodTipoPessoa = 'CR'",
            "DELETE FROM TIPOFOLHA WHERE tflCodEmpresa = '" & Emp & "'",
            "DELETE FROM RUBRICA_FIXA WHERE rfxCodEmpresa = '" & Emp & "'",
            "DELETE FROM GRUPAMENTO WHERE gsgCodEmpresa = '" & Emp & "' OR (gsgCodEmpresa = '000' AND gsgCodGrupo = 6 AND gsgCodSubGrupo = 800)",
            "DELETE FROM GRUPAMENTO_RUBRICA WHERE grrCodEmpresa = '" & Emp & "'",
            "DELETE FROM PRESTADOR_BENEFICIO WHERE prsCodEmpresa = '" & Emp & "'",
            "DELETE FROM EMPRESA_DESCRITOR WHERE dcrCodEmpresa = '" & Emp & "'",
            "DELETE FROM DEPENDENTE WHERE depCodPessoa BETWEEN 90100 AND 90199",
            "DELETE FROM BENEF_EXT_HEADER WHERE behCodEmpresa = '" & Emp & "'",
            "DELETE FROM BENEF_EXT_DETALHE WHERE bedCodEmpresa = '" & Emp & "'",
            "DELETE FROM MATRICULA_EXTERNA WHERE mteCodEmpresa = '" & Emp & "'",
            "DELETE FROM PESSOA_FISICA WHERE pfiCodPessoa BETWEEN 90100 AND 90199",
            "DELETE FROM PESSOA_PESS WHERE pesCodPessoa BETWEEN 90100 AND 90199",
            "DELETE FROM PESSOA_FUNC WHERE pfuCodPessoa BETWEEN 90100 AND 90199",
            "DELETE FROM FICHAFINANC_HEADER WHERE fihCodEmpresa = '" & Emp & "'",
            "DELETE FROM FICHAFINANC_DETALHE WHERE finCodPessoa BETWEEN 90100 AND 90199",
            "DELETE FROM FICHAFINANC_DETALHE_BENEF WHERE finCodPessoa BETWEEN 90100 AND 90199",
            "DELETE FROM COMPR_REND_PAGOS WHERE cprCodEmpresa = '" & Emp & "'",
            "DELETE FROM COMPR_REND_PAGOS_RRA WHERE cprCodEmpresa = '" & Emp & "'",
            "DELETE FROM COMPR_REND_OCORR WHERE cpoCodEmpresa = '" & Emp & "'")
    End Sub

    ' Opens the job from the main window's menu (Rotinas Anuais, item indice), fills the form, clicks IMPRIME
    ' and closes it with SAI; returns the messages shown. A pick list opened meanwhile gets the row whose first
    ' column is the next of escolhas.
    Private Function Imprime(indice As Short, preenche As Action(Of Object), ParamArray escolhas As String()) As List(Of String)
        ' Each pick list that opens takes the next choice in order. A list opening after the
        ' choices run out makes Dequeue throw InvalidOperationException.
        Dim fila As New Queue(Of String)(escolhas)
        Using d As New Dialogos
            ' The handler expects exactly one ListView in the other window and a row whose text
            ' equals the choice. Single and First throw otherwise, which fails the test. Setting
            ' DialogResult OK accepts the selected row.
            d.OutraJanela = Function(j)
                                Dim l = j.Controls.OfType(Of ListView).Single()
                                Dim escolha = fila.Dequeue()
                                l.Items.Cast(Of ListViewItem).First(Function(i) i.Text = escolha).Selected = True
                                j.DialogResult = DialogResult.OK
                                Return True
                            End Function
            ' Item 5 opens the standard statement and item 6 the RRA one, matching the reports
            ' rrcprd and rrcprr that the tests read.
            CR77LibView.FMDI.mnuRAOpc(indice).PerformClick()
            ' The job's form is taken as the last open form. The RRA test shows that clicking item
            ' 5 while that form is already open gives back the same instance.
            Dim f As Object = Application.OpenForms.Cast(Of Form).Last()
            ' The form is reached late-bound through Object, so its controls are found by name at
            ' run time. These defaults are set before preenche, so a test can still override them
            ' (an empty year, 2022).
            f.txeAnoRef.Text = "2023"
            f.txeDtEmissao.Text = "28/02/2024"
            f.txCdRetIR.Text = "0561"
            f.txNomFuncResp.Text = "ZECA"
            preenche(f)
            ' The toolbar is the first control inside CRTBAR1, and its buttons are found by their
            ' keys.
            Dim barra As ToolStrip = f.CRTBAR1.Controls(0)
            barra.Items("IMPRIME").PerformClick()
            ' SAI is clicked after IMPRIME, so the form is closed before the messages are
            ' returned.
            barra.Items("SAI").PerformClick()
            Return d.Vistas
        End Using
    End Function

    ' The report stand-in's text file for a report (the program names the report <name>_o).
    Private Function Relatorio(nome As String) As String
        ' The report file lands in the temp folder; tests delete it beforehand so they read only
        ' what this run wrote.
        Return Path.Combine(Path.GetTempPath(), nome & "_o.txt")
    End Function

    ' The statement rows: "CPF group/subgroup value [deduction] name".
    Private Function Linhas() As List(Of String)
        Dim l As New List(Of String)
        ' The ORDER BY fixes the row order that the tests compare with Assert.Equal.
        Dim rs = HSIS.BDConexao.Execute("SELECT * FROM COMPR_REND_PAGOS WHERE cprCodEmpresa = '" & Emp & "' ORDER BY cprCPF, cprCodGrupo, cprCodSubGrupo")
        Do While Not rs.EOF
            ' Format follows the current culture, so the expected rows carry a comma decimal. The
            ' bracketed deduction appears only when cprDedDep isn't zero.
            l.Add(rs("cprCPF").Value & " " & rs("cprCodGrupo").Value & "/" & rs("cprCodSubGrupo").Value & " " & Format(rs("cprValor").Value, "0.00") &
                  If(rs("cprDedDep").Value <> 0, " [" & Format(rs("cprDedDep").Value, "0.00") & "]", "") & " " & rs("cprNomeSubGrupo").Value)
            rs.MoveNext()
        Loop
        Return l
    End Function

    <Fact>
    Public Sub PadraoGravaOsComprovantesDosColaboradoresEDoBeneficiarioExternoEImprimeRrcprd()
        File.Delete(Relatorio("rrcprd"))
        ' Ticking the health-plan box adds the group 998 lines: one for the titular and one for
        ' each dependant.
        Dim vistas = Imprime(5, Sub(f) f.chkIdPlanoPrivAssistSaude.Value = 1)
        Assert.Empty(vistas)
        ' The worked sums are ANA's two months: 6000 = 2 × 3000, 600 = 2 × 300, 200 = 2 × 100.
        Assert.Equal({
            "11111111111 6/401 6000,00 Total dos rendimentos",
            "11111111111 6/402 600,00 Previdência oficial",
            "11111111111 6/405 379,18 Dependentes",
            "11111111111 6/406 200,00 Imposto retido",
            "11111111111 6/601 2810,41 [189,59] 13º salário",
            "11111111111 6/602 50,00 IRRF sobre 13º",
            "11111111111 998/1 220,00 [1,00] SAUDE LTDA  CNPJ: 33.444.555/0001-66   ANA  CPF: 111.111.111-11",
            "11111111111 998/2 100,00 [1,00] SAUDE LTDA  CNPJ: 33.444.555/0001-66   BIA  CPF: 333.333.333-33",
            "22222222222 6/401 2000,00 Total dos rendimentos",
            "22222222222 6/402 150,00 Previdência oficial",
            "22222222222 6/406 0,00 Imposto retido"}, Linhas())
        Dim rel = File.ReadAllText(Relatorio("rrcprd"))
        Assert.Contains("Seleção:  {COMPR_REND_PAGOS.cprCodRetencao} = '0561'  And {COMPR_REND_PAGOS.cprCodEmpresa} = '901'", rel)
        Assert.Contains("AnoBase= '2023'", rel)

        ' opBenImp(1) switches to external beneficiaries. The collaborators' rows are gone
        ' afterwards, leaving only EDU's 3000,00 and 22,50.
        vistas = Imprime(5, Sub(f) f.opBenImp(1).Value = True)
        Assert.Empty(vistas)
        Assert.Equal({
            "44444444444 6/401 3000,00 Total dos rendimentos",
            "44444444444 6/406 22,50 Imposto retido"}, Linhas())
    End Sub

    ' A dependant who comes back under another provider code of the same operator keeps its own line, and
    ' the next new dependant gets a line of its own.
    <Fact>
    Public Sub PlanoDeSaudeDependenteRepetidoEmOutroPrestadorDaOperadora()
        ' P2 shares P1's CNPJ. BIA comes back under P2 with 40, so her line becomes 100 + 40 =
        ' 140,00. CAIO (P1) and DUDA (P2) follow as 998/3 and 998/4.
        Sessao.Executa("INSERT INTO PRESTADOR_BENEFICIO VALUES ('33444555000166', 'P2', '" & Emp & "', 'SAUDE LTDA', '')",
            "INSERT INTO DEPENDENTE (depCodPessoa, depBenefPenJudic, depNroDepend, depCPFNumeroDigito, depNomeDepend) VALUES (90101, 0, 2, '55555555555', 'CAIO'), (90101, 0, 3, '66666666666', 'DUDA')",
            "INSERT INTO FICHAFINANC_DETALHE_BENEF (finCodFornecedor, finBenefCPFTitular, finBenefCPF, finBenefDataNascimento, finCodPessoa, finNroDependente, finValorMonetario, finVlrCoparticipacao, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finDataPagto) VALUES " &
                "('P1', '11111111111', '55555555555', '2016-01-01', 90101, 2, 60, 0, 202301, '01', 'CR01', '2023-01-01', 1, '2023-01-31'), " &
                "('P2', '11111111111', '33333333333', '2015-05-10', 90101, 1, 40, 0, 202301, '01', 'CR01', '2023-01-01', 1, '2023-01-31'), " &
                "('P2', '11111111111', '66666666666', '2017-01-01', 90101, 3, 30, 0, 202301, '01', 'CR01', '2023-01-01', 1, '2023-01-31')")
        Assert.Empty(Imprime(5, Sub(f) f.chkIdPlanoPrivAssistSaude.Value = 1))
        ' The titular's 998/1 line is filtered out, leaving only the dependants' lines to compare.
        Assert.Equal({
            "11111111111 998/2 140,00 [1,00] SAUDE LTDA  CNPJ: 33.444.555/0001-66   BIA  CPF: 333.333.333-33",
            "11111111111 998/3 60,00 [1,00] SAUDE LTDA  CNPJ: 33.444.555/0001-66   CAIO  CPF: 555.555.555-55",
            "11111111111 998/4 30,00 [1,00] SAUDE LTDA  CNPJ: 33.444.555/0001-66   DUDA  CPF: 666.666.666-66"},
            Linhas().Where(Function(l) l.StartsWith("11111111111 998/") AndAlso Not l.StartsWith("11111111111 998/1 ")))
    End Sub

    ' The pick lists (retention code and rubric group by their buttons, the registration by Enter in its box)
    ' choose the code, the group and the one collaborator; processing by branch forces the original CNPJ.
    <Fact>
    Public Sub ListasEscolhemCodigoEMatriculaEFilialEmpresaUsaOCNPJOriginal()
        ' The two prior COMPR_REND_PAGOS rows show that processing only CARLOS replaces his 999
        ' row and leaves ANA's "antigo" row as it was.
        Sessao.Executa("INSERT INTO CDRETIR VALUES ('0561', 'Trabalho assalariado'), ('0588', 'Trabalho sem vínculo')",
            "INSERT INTO GRUPO VALUES (5, 'Outro', '" & Emp & "'), (6, 'Comprovante', '" & Emp & "')",
            "INSERT INTO COMPR_REND_PAGOS (cprCodEmpresa, cprNroFilial, cprCodRetencao, cprCPF, cprCodPessoa, cprCodGrupo, cprCodSubGrupo, cprValor, cprDedDep, cprNomeSubGrupo) VALUES " &
            "('" & Emp & "', 1, '0561', '22222222222', 90102, 6, 401, 999, 0, 'antigo'), ('" & Emp & "', 1, '0561', '11111111111', 90101, 6, 401, 1, 0, 'antigo')")
        ' unifica and outra start True, so the asserts below fail unless preenche reached the
        ' lines that read the form.
        Dim unifica As Boolean = True, outra As Boolean = True, grupo As Boolean
        Try
            File.Delete(Relatorio("rrcprd"))
            ' The choices are consumed in the order the lists open: "0561" by cmdPLst(1), "6" by
            ' cmdPLst(4), "90102" by Enter in the registration box.
            Dim vistas = Imprime(5, Sub(f)
                                        f.txCdRetIR.Text = ""
                                        f.cmdPLst(1).PerformClick()
                                        f.cmdPLst(4).PerformClick()
                                        grupo = f.opGrupo(1).Value And f.txDenomGrupo.Text = "Comprovante"
                                        f.txNroMatric.Text = "102"
                                        TeclaEnter(f.txNroMatric)
                                        ' Choosing processing by branch is expected to disable and
                                        ' clear the unification box and to fix the branch option
                                        ' on its first choice.
                                        f.opTpProc(1).PerformClick()
                                        unifica = f.chkUnifCompr.Enabled Or f.chkUnifCompr.Value <> 0
                                        outra = f.opIdFilial(1).Enabled Or Not f.opIdFilial(0).Value
                                    End Sub, "0561", "6", "90102")
            Assert.Empty(vistas)
        Finally
            ' The lookup tables aren't covered by Dispose, so they are removed here even if
            ' Imprime throws.
            Sessao.Executa("DELETE FROM CDRETIR WHERE cadCodDetAssunto IN ('0561', '0588')", "DELETE FROM GRUPO WHERE grpCodEmpresa = '" & Emp & "'")
        End Try
        Assert.True(grupo)
        Assert.False(unifica)
        Assert.False(outra)
        Assert.Equal({"11111111111 6/401 1,00 antigo", "22222222222 6/401 2000,00 Total dos rendimentos", "22222222222 6/402 150,00 Previdência oficial",
                      "22222222222 6/406 0,00 Imposto retido"}, Linhas())
        ' The branch processing has to leave CARLOS's rows with central branch 1.
        Dim rs = HSIS.BDConexao.Execute("SELECT DISTINCT cprNroFilialCentral FROM COMPR_REND_PAGOS WHERE cprCPF = '22222222222'")
        Assert.Equal(1, CInt(rs("cprNroFilialCentral").Value))
        Dim rel = File.ReadAllText(Relatorio("rrcprd"))
        Assert.Contains("AND ({COMPR_REND_PAGOS.cprCodPessoa} = 90102 OR {COMPR_REND_PAGOS.cprCPF} = '22222222222')", rel)
        Assert.Contains("NatRend= '0561 - Trabalho assalariado'", rel)
        Assert.Contains("IdFilial= 2", rel)
    End Sub

    ' A year with no payroll, or none given, stops with the program's message, and nothing is printed.
    <Fact>
    Public Sub AnoSemFolhaOuSemAnoParaComAMensagem()
        File.Delete(Relatorio("rrcprd"))
        ' Year 2022 has no payroll for company 901, and an empty year fails validation. Neither
        ' run may create the report file.
        Assert.Equal({"Crítica (Empresa 901): Não há registros para processar."}, Imprime(5, Sub(f) f.txeAnoRef.Text = "2022"))
        Assert.Equal({"Crítica: Conteúdo inválido ou não informado."}, Imprime(5, Sub(f) f.txeAnoRef.Text = ""))
        Assert.False(File.Exists(Relatorio("rrcprd")))
    End Sub

    ' A responsible employee whose name has an apostrophe: the report formula doubles it, so the name stays one
    ' literal, in both statements.
    <Fact>
    Public Sub NomeDoResponsavelComApostrofoFicaInteiroNaFormulaDoRelatorio()
        File.Delete(Relatorio("rrcprd"))
        File.Delete(Relatorio("rrcprr"))
        Assert.Empty(Imprime(5, Sub(f) f.txNomFuncResp.Text = "JOANA D'ARC"))
        ' The apostrophe is doubled inside the single-quoted formula value, so "JOANA D'ARC" stays
        ' one literal.
        Assert.Contains("FuncResp= 'JOANA D''ARC'", File.ReadAllText(Relatorio("rrcprd")))
        Assert.Empty(Imprime(6, Sub(f) f.txNomFuncResp.Text = "JOANA D'ARC"))
        Assert.Contains("FuncResp= 'JOANA D''ARC'", File.ReadAllText(Relatorio("rrcprr")))
    End Sub

    ' A collaborator without CPF goes to the occurrences and rroccp is printed; "only with withholding" leaves
    ' out CARLOS, who had none.
    <Fact>
    Public Sub SemCPFVaiParaAsOcorrenciasESoComRetencaoDeixaDeForaQuemNaoTeveIRRF()
        ' DINO has no CPF and no rubric 3, so he goes to the occurrences and not to the statement.
        Pessoa(90103, "DINO", Nothing)
        Folha(90103, 202304, "2023-04-28", 0, 1, 1000)
        File.Delete(Relatorio("rroccp"))
        ' opIndRet(1) is "only with withholding". Of the collaborators only ANA had tax, so only
        ' her CPF remains.
        Assert.Empty(Imprime(5, Sub(f) f.opIndRet(1).PerformClick()))
        Assert.Equal({"11111111111"}, Linhas().Select(Function(l) l.Substring(0, 11)).Distinct().ToArray())
        Dim rs = HSIS.BDConexao.Execute("SELECT * FROM COMPR_REND_OCORR WHERE cpoCodEmpresa = '" & Emp & "'")
        Assert.Equal("90103 DINO CPF Inválido - Colaborador", rs("cpoCodPessoa").Value & " " & rs("cpoNomeBenef").Value & " " & rs("cpoOcorrencia").Value)
        Assert.Contains("Seleção: {COMPR_REND_OCORR.cpoCodEmpresa} = '901'", File.ReadAllText(Relatorio("rroccp")))
    End Sub

    ' One RRA payment (CARLOS, May: 10 months, 12000 taxable, 900 withheld; the process in the '000' grouping's
    ' expression): its RRA row and its observation line; ANA, with no RRA, gets the blank first RRA row under
    ' code 1889. The standard statement, opened before it, stays open when the RRA one is closed, and prints.
    <Fact>
    Public Sub RRAGravaOProcessoEOsValoresDoPagamentoEImprimeRrcprr()
        ' The '#' fields of the expression line up with the expected RRA row: 1889 as retention
        ' code, then 1, the process number, 1, the inscription, the lawyer's name and the nature.
        Sessao.Executa("INSERT INTO GRUPAMENTO VALUES ('000', 6, 800, '000', 'RRA', '1889#1#0001234-56.2020#1#12345678901#DR ADVOGADO#Trabalhista')",
            "INSERT INTO GRUPAMENTO_RUBRICA VALUES (800, 1, 1, '" & Emp & "', 6, 12), (810, 1, 1, '" & Emp & "', 6, 10), (840, 1, 1, '" & Emp & "', 6, 11)")
        ' The May payroll gives the expected RRA values: rubric 12 gives 10 months, rubric 10
        ' gives 12000 taxable and rubric 11 gives 900 withheld.
        Folha(90102, 202305, "2023-05-31", 0, 10, 12000, 11, 900, 12, 10)
        ' The standard statement is opened first, so the test can check that closing the RRA job
        ' leaves it alone.
        Dim padrao = Sessao.Abre(Of f77ComprovRendimentos2013)(CR77LibView.FMDI.mnuRAOpc(5))
        File.Delete(Relatorio("rrcprr"))
        ' The RRA job runs with the common defaults only.
        Assert.Empty(Imprime(6, Sub(f) Return))
        Dim l As New List(Of String)
        Dim rs = HSIS.BDConexao.Execute("SELECT * FROM COMPR_REND_PAGOS_RRA WHERE cprCodEmpresa = '" & Emp & "' ORDER BY cprCPF, cprNrRRA")
        Do While Not rs.EOF
            l.Add(String.Join("|", {"cprCPF", "cprCodRetencao", "cprNrRRA", "cprDeclPagador", "cprNroProcesso", "cprIdTpAdv", "cprInscrAdv", "cprNomeAdv", "cprNatureza",
                                    "cprObservacao", "cprQTMESES", "cprRTRT", "cprRTIRF", "cprDAJUD"}.Select(Function(c) CStr(rs(c).Value))))
            rs.MoveNext()
        Loop
        ' ANA has no RRA payment, yet she still gets row 0 under 1889 with every value zero or
        ' empty.
        Assert.Equal({"11111111111|1889|0|0||0|||||0|0|0|0",
                      "22222222222|1889|0|1|0001234-56.2020|1|12345678901|DR ADVOGADO|Trabalhista|RRA Processo: 0001234-56.2020  Mês/Meses de Pagamento: 5|10|12000|900|0"}, l)
        Assert.Contains("22222222222 997/0 0,00 RRA Processo: 0001234-56.2020  Mês/Meses de Pagamento: 5", Linhas())
        Assert.Contains("Seleção:  {COMPR_REND_PAGOS.cprCodRetencao} = '0561'  And {COMPR_REND_PAGOS.cprCodEmpresa} = '901'", File.ReadAllText(Relatorio("rrcprr")))
        ' Closing the RRA form with SAI must not dispose the standard form. Reopening item 5 must
        ' return that same form and print without messages.
        Assert.False(padrao.IsDisposed)
        Assert.Empty(Imprime(5, Sub(f) Assert.Same(padrao, f)))
    End Sub

End Class
