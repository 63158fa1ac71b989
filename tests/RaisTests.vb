Imports System.Windows.Forms
Imports RotAnu.CR77LibLogin

' Job 9 (RAIS file, f77Rais2018AvPrj) and job 10 (its mirror f76RaisEspImp), opened from the main
' window's menu Rotinas Anuais › RAIS em Meio Magnético. The year 2018 of company 901: Ana, admitted
' on 15/10/2018 (part-time), and Bruno, admitted in 2015, away from 05/02 to 20/02 and dismissed on
' 30/04/2018 (telework); their pay comes through rubric group 9, chosen on the form.
Public Class RaisTests
    Implements IDisposable

    ''' <summary>
    ''' Each generating test hands this path to Dialogos and reads the file back. Limpa deletes it
    ''' before and after every test, so a file from an earlier run can neither satisfy the reads nor
    ''' break the assertion that a rejected run writes nothing.
    ''' </summary>
    Private ReadOnly Arquivo As String = Path.Combine(Path.GetTempPath(), "RAIS2018-teste.txt")
    ''' <summary>
    ''' Only the mirror test reads this file. It expects to find the report name, the selection
    ''' formula and the year in it. Limpa deletes it along with the RAIS file.
    ''' </summary>
    Private ReadOnly Espelho As String = Path.Combine(Path.GetTempPath(), "rresra_o.txt")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from Limpa's empty state
    ''' plus this fixture. Dispose removes both again.
    ''' </summary>
    Public Sub New()
        ' Must come first because Executa uses the connection Inicia opens. Its full setup runs
        ' once per process; later calls only reapply the library settings on the current thread.
        Sessao.Inicia()
        ' Clears rows an interrupted earlier run may have left, so the inserts below start from
        ' nothing and the counted RAIS_TRAB rows are only this run's.
        Limpa()
        ' EMPRESA and FILIAL are updated rather than inserted because Sessao.Inicia already
        ' created 901 and branch 1. Several codes here are the answers Abre gives the form: group
        ' 9, race R98, state SP and person type R9, shown in the list as "R9-EMPREGADO".
        ' GRUPAMENTO_RUBRICA ties rubrics 9101 and 9113, used by the payroll below, to group 9.
        Sessao.Executa(
            "UPDATE EMPRESA SET empTipoEmpresa = '1' WHERE empCodEmpresa = '901'",
            "UPDATE FILIAL SET filCodTipoLogradouro = 'R9', filEndRua = 'DAS FLORES', filEndNumero = '120', filEndComplem = 'SALA 3', filEndBairro = 'CENTRO', filEndCEP = '01310100', filCodMunIBGE = '3550308', filEndCidade = 'SÃO PAULO', filEndEstado = 'SP', filTelefone = '11-32145678' WHERE filCodEmpresa = '901'",
            "INSERT INTO TPLOGRAD VALUES ('R9', 'RUA')",
            "INSERT INTO ESTADO VALUES ('R9', 'ESTADO DE TESTE'), ('SP', 'SÃO PAULO')",
            "INSERT INTO RACACOR VALUES ('R98', 'PARDA')",
            "INSERT INTO GRUPO VALUES (9, 'BASE RAIS', '901')",
            "INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '', '##############'), (5, 'global', '', '############'), (6, 'global', '', '###########'), (20, 'global', '', '##############'), (12, 'global', '', '#######')",
            "INSERT INTO TIPO_PESSOA (tppCodTipoPessoa, tppTipoFisJur, tppPesFisCadastro, tppDenominacao) VALUES ('R9', 1, 1, 'EMPREGADO')",
            "INSERT INTO PARAMETRO_FILIAL VALUES ('901', 1, 20, '2062'), ('901', 1, 21, '4712100'), ('901', 1, 22, '1'), ('901', 1, 23, '5'), ('901', 1, 25, 'rh@teste.com.br'), ('901', 1, 28, 'S'), ('901', 1, 29, 'S')",
            "INSERT INTO RGL_HORARIO VALUES ('R91', '000', 'R9', 0), ('R91', '901', 'R9', 1), ('R92', '000', 'R9', 0)",
            "INSERT INTO RGL_GRUPO_HORARIO VALUES ('000', 'R9', 44)",
            "INSERT INTO TIPOFOLHA (tflCodFolha, tflCodEmpresa, tflTipoFolha) VALUES ('R91', '000', 1)",
            "INSERT INTO GPRS (grpCodEmpresa, grpCodGrps, grpTipoRecolhimento) VALUES ('901', 1, '1')",
            "INSERT INTO GRUPAMENTO_RUBRICA VALUES (1, 1, 1, '901', 9, 9101), (13, 1, 1, '901', 9, 9113)",
            "INSERT INTO SINDICATO VALUES ('R9', '12345678000195')",
            "INSERT INTO CES_CARGO VALUES ('R9A', '901', 'ANALISTA', '252105'), ('R9B', '901', 'AUXILIAR', '411005')",
            "INSERT INTO TPADRAIS VALUES ('R9', '2')", "INSERT INTO TPSLRAIS VALUES ('R9', '1')",
            "INSERT INTO VINCRAIS VALUES ('R9', '10')", "INSERT INTO RACAURES VALUES ('R9', '11')",
            "INSERT INTO TIPO_AFASTAMENTO VALUES ('R9', 1)",
            "INSERT INTO PESSOA_PESS VALUES (90101, 'R9', 11, 'ANA LÚCIA'), (90102, 'R9', 12, 'BRUNO')",
            "INSERT INTO MATRICULA_EXTERNA (mteCodPessoa, mteCodEmpresa, mteNroFilial, mteNroMatrExterno) VALUES (90101, '901', 1, 11), (90102, '901', 1, 12)",
            "INSERT INTO PESSOA_FUNC (pfuCodPessoa, pfuDtInicioContrato) VALUES (90101, '2018-10-15'), (90102, '2015-02-01')",
            "INSERT INTO PESSOA_FIS_FUNC (pffCodPessoa, pffRAISPartcipa, pffDtRescisao, pffCodHorario, pffRAISComissao, pffRAISTpAdmissao, pffRAISTpSalario, pffRAISTpVinculo, pffRAISCausaResc, pffRacaCor, pffESTpRegimeJor) VALUES (90101, 1, NULL, 'R91', 0, 'R9', 'R9', 'R9', NULL, '2', '1'), (90102, 1, '2018-04-30', 'R92', 0, NULL, 'R9', 'R9', 'R9', NULL, '4')",
            "INSERT INTO PESSOA_FISICA (pfiCodPessoa, pfiCPFNumeroDigito, pfiPISNumeroDigito, pfiDataNascim, pfiCTPSNumero, pfiCTPSSerie, pfiNacionalidade, pfiDeficFisico, pfiSexo) VALUES (90101, '52998224725', '12056412547', '1990-03-05', '12345', '12', '10', 0, 0), (90102, '11144477735', '17033259504', '1985-07-21', '654321', '7', '10', 0, 1)",
            "INSERT INTO SELECAO_RESCISAO VALUES (90102, '2018-04-30', 0, 30)",
            "INSERT INTO HIST_AFASTAMENTO VALUES ('R9', 90102, '2018-02-05', '2018-02-20', '40')",
            "INSERT INTO RGL_HISTORICO_SALARIAL VALUES (90102, '2017-05-01', 3000, 'R9B', '901')")
        ' Payroll (group 9): Bruno 3000 a month from January to April, union dues of 100 in March; Ana 1250 in
        ' October, 2500 in November and December.
        For m = 1 To 12
            ' Months 10 to 12 belong to Ana (90101) and the rest to Bruno (90102). d is the
            ' month's first day as an SQL date literal, so m = 3 gives '2018-03-01'.
            Dim pessoa = If(m > 9, 90101, 90102), d = "'2018-" & m.ToString("00") & "-01'"
            ' May to September are skipped: Bruno has left by then and Ana has not yet started, so
            ' those months get no payroll rows.
            If m > 4 And m < 10 Then Continue For
            ' Each month gets one header and two detail rows, with competence 201800 + m (for
            ' example 201803). Rubric 9101 carries the pay: 3000, or 1250 in October and 2500 in
            ' November and December. Rubric 9113 carries 100 in March and 0 otherwise. The
            ' header's 2500 and post R9A are written for both people. Bruno's expected record
            ' still shows 3000 and CBO 411005, which come from RGL_HISTORICO_SALARIAL.
            Sessao.Executa(
                "INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihNroFilial, fihCodPessoa, fihDataCompet, fihTipoFolha, fihTipoFolhaSecund, fihDtInicVigencia, fihDataPagto, fihCaracFolha, fihCodGRPS, fihCodSindicato, fihCodHorario, fihHorasDia, fihTipoSalario, fihCodCargo, fihSalario) VALUES ('901', 1, " & pessoa & ", " & (201800 + m) & ", '1', 'R91', " & d & ", " & d & ", 1, 1, 'R9', 'R91', 8, '1', 'R9A', 2500)",
                "INSERT INTO FICHAFINANC_DETALHE VALUES (" & If(m = 10, 1250, If(m > 10, 2500, 3000)) & ", " & pessoa & ", " & (201800 + m) & ", '1', 'R91', " & d & ", 1, 9101, 0)",
                "INSERT INTO FICHAFINANC_DETALHE VALUES (" & If(m = 3, 100, 0) & ", " & pessoa & ", " & (201800 + m) & ", '1', 'R91', " & d & ", 1, 9113, 0)")
        Next
    End Sub

    ''' <summary>
    ''' Undoes everything the fixture and a run add, keyed by company 901, persons 90101/90102 or
    ''' code R9. EMPRESA and FILIAL fields are set back to NULL instead of deleted because Sessao
    ''' owns those rows. RAIS and RAIS_TRAB are included because generation writes them.
    ''' </summary>
    Private Sub Limpa()
        Sessao.Executa(
            "UPDATE EMPRESA SET empTipoEmpresa = NULL WHERE empCodEmpresa = '901'",
            "UPDATE FILIAL SET filCodTipoLogradouro = NULL, filEndRua = NULL, filEndNumero = NULL, filEndComplem = NULL, filEndBairro = NULL, filEndCEP = NULL, filCodMunIBGE = NULL, filEndCidade = NULL, filEndEstado = NULL, filTelefone = NULL WHERE filCodEmpresa = '901'",
            "DELETE FROM ESTADO WHERE cadCodDetAssunto IN ('R9', 'SP')",
            "DELETE FROM RACACOR WHERE cadCodDetAssunto = 'R98'",
            "DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global'",
            "DELETE FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '901'",
            "DELETE FROM PARAMETRO_FILIAL WHERE parFilCodEmpresa = '901'",
            "DELETE FROM PARAMETRO_GRPS WHERE parGrpCodEmpresa = '901'",
            "DELETE FROM RGL_GRUPO_HORARIO WHERE CodGrupo = 'R9'",
            "DELETE FROM TIPOFOLHA WHERE tflCodFolha = 'R91'",
            "DELETE FROM FICHAFINANC_DETALHE WHERE finCodPessoa IN (90101, 90102)",
            "DELETE FROM RGL_HISTORICO_SALARIAL WHERE CodPessoa = 90102")
        ' Builds, for example, "DELETE FROM TPLOGRAD WHERE cadCodDetAssunto = 'R9'".
        For Each t In {"TPLOGRAD", "TPADRAIS", "TPSLRAIS", "VINCRAIS", "RACAURES"}
            Sessao.Executa("DELETE FROM " & t & " WHERE cadCodDetAssunto = 'R9'")
        Next
        ' Every entry has exactly one space, and Replace turns it into " WHERE ". So "GRUPO grp"
        ' becomes "DELETE FROM GRUPO WHERE grpCodEmpresa = '901'". "CES_CARGO " has no prefix,
        ' giving a plain CodEmpresa column.
        For Each t In {"GRUPO grp", "GPRS grp", "GRUPAMENTO_RUBRICA grr", "CES_CARGO ", "FICHAFINANC_HEADER fih", "MATRICULA_EXTERNA mte", "RAIS rai", "RAIS_TRAB rat"}
            Sessao.Executa("DELETE FROM " & Replace(t, " ", " WHERE ") & "CodEmpresa = '901'")
        Next
        ' "TIPO_PESSOA tppCodTipoPessoa" becomes "DELETE FROM TIPO_PESSOA WHERE tppCodTipoPessoa =
        ' 'R9'".
        For Each t In {"TIPO_PESSOA tppCodTipoPessoa", "TIPO_AFASTAMENTO tafTipoAfastamento", "RGL_HORARIO CodGrupo", "SINDICATO sinCodSindicato"}
            Sessao.Executa("DELETE FROM " & Replace(t, " ", " WHERE ") & " = 'R9'")
        Next
        ' "PESSOA_PESS pes" becomes "DELETE FROM PESSOA_PESS WHERE pesCodPessoa IN (90101,
        ' 90102)".
        For Each t In {"PESSOA_PESS pes", "PESSOA_FUNC pfu", "PESSOA_FIS_FUNC pff", "PESSOA_FISICA pfi", "SELECAO_RESCISAO rsc", "HIST_AFASTAMENTO haf"}
            Sessao.Executa("DELETE FROM " & Replace(t, " ", " WHERE ") & "CodPessoa IN (90101, 90102)")
        Next
        For Each a In {Arquivo, Espelho}
            If File.Exists(a) Then File.Delete(a)
        Next
    End Sub

    ''' <summary>
    ''' xUnit calls this after each test. Forms are closed first because Abre finds its form with
    ''' Single(), which throws if a previous test's form is still open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        FechaTelas()
        ' The mirror test sets CST0004; clearing it keeps the other tests on the default
        ' behaviour.
        HSIS.CustomID = ""
        Limpa()
    End Sub

    ' Opens the form from the menu and fills it as a user would: the year typed and left, the
    ' rubric group, race/colour and state taken from their pick lists.
    Private Function Abre(ByVal d As Dialogos, ByVal ano As String, ByVal cpfResp As String) As f77Rais2018AvPrj
        ' Single() requires exactly one such form, which FechaTelas in the previous test's Dispose
        ' provides.
        CR77LibView.FMDI.mnuRAOpc(9).PerformClick()
        Dim f = Application.OpenForms.OfType(Of f77Rais2018AvPrj).Single()
        ' Focusing the next control after typing makes the year field lose focus as a user's Tab
        ' would, so the form's handling of that runs with the year in place.
        f.txeAnoRef.Focus()
        f.txeAnoRef.Text = ano
        f.txVal.Focus()
        ' The comma decimal matches the pt-BR settings Sessao.Inicia applies to the thread.
        f.txVal.Text = "500,00"
        f.opPartPAT(0).Value = True
        ' Each Escolhe precedes the cmdPLst click it belongs to: "9" is the GRUPO row, "R98" the
        ' RACACOR row and "SP" an ESTADO row of the fixture.
        d.Escolhe("9")
        f.cmdPLst(4).PerformClick()
        ' The tab is switched before its controls are used, the same order a user follows.
        f.SSTab1.Tab = 1
        d.Escolhe("R98")
        f.cmdPLst(0).PerformClick()
        f.lstTpPes.Selected(f.lstTpPes.Items.IndexOf("R9-EMPREGADO")) = True
        f.txeDtGeracao.Text = "15/01/2019"
        f.SSTab1.Tab = 2
        d.Escolhe("SP")
        f.cmdPLst(1).PerformClick()
        ' This CNPJ equals filCGCCompleto from Sessao's FILIAL row. It appears as the second field
        ' of every record.
        f.txeCGC.Text = "11222333000181"
        f.txNomeResp.Text = "JOSÉ DA SILVA"
        f.txEndRua.Text = "RUA DAS FLORES"
        f.txEndNumero.Text = "120"
        f.txEndBairro.Text = "CENTRO"
        f.txEndCidade.Text = "SÃO PAULO"
        f.txeEndCep.Text = "01310100"
        f.txeCodMunIBGE.Text = "3550308"
        f.txTelefone.Text = "11-32145678"
        f.txEmailResp.Text = "jose@teste.com.br"
        ' The theory passes an empty CPF here to make the form refuse on tab 2.
        f.txeCpfRespEntrega.Text = cpfResp
        f.txeDtNascResp.Text = "10/05/1970"
        ' Moving focus to the button makes the last field lose focus before the click.
        f.cmdGeraRAIS.Focus()
        Return f
    End Function

    ' The record's fields, cut at the widths given and trimmed on the right, joined by "|".
    Private Shared Function Campos(ByVal registro As String, ByVal larguras As String) As String
        ' p is the running offset into the record. For widths "6 14 2", the first fields are
        ' characters 0–5, 6–19 and 20–21.
        Dim p = 0, s As New List(Of String)
        For Each w In larguras.Split(" "c).Select(Function(x) CInt(x))
            s.Add(registro.Substring(p, w).TrimEnd())
            p += w
        Next
        ' All layouts must cover exactly 584 characters. A width list missing or adding a field
        ' fails here instead of silently shifting every later field.
        Assert.Equal(584, p)
        Return String.Join("|", s)
    End Function

    ''' <summary>
    ''' Widths of the worker record after its first 22 fields, whose widths sum to 162; these sum to
    ''' 422, giving 584. Money fields are 9 digits in cents, so 2500 appears as 000250000 and 1250
    ''' as 000125000.
    ''' </summary>
    Private Const Pagas As String = "9 9 9 9 9 9 9 9 9 9 9 9 9 2 9 2 1 1 1 1 9 1 2 4 4 2 4 4 2 4 4 3 8 8 2 8 2 8 2 8 14 8 14 8 14 8 14 8 14 8 7 3 3 3 3 3 3 3 3 3 3 3 3 1 1 1 1 1 1 39 1"
    ''' <summary>
    ''' Res is the zero fields after the 3-digit leave-day count, which is why it starts with "|".
    ''' Par is one 14/8 pair of those widths. Bruno's third pair becomes the union's CNPJ and
    ''' 00010000, his 100 of dues in cents.
    ''' </summary>
    Private Const Res As String = "|00000000|00000000|00|00000000|00|00000000|00|00000000|", Par As String = "00000000000000|00000000|"
    ''' <summary>
    ''' The fields shared unchanged by both worker records: a 7-wide field, twelve 3-wide fields and
    ''' two 1-wide fields.
    ''' </summary>
    Private Const Horas As String = "0000000|000|000|000|000|000|000|000|000|000|000|000|000|1|2|"

    ' Unified: company 901 gathers itself (its branch 1 as 1); the global option excludes it.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub GeraOArquivoDoAnoComOsDoisColaboradores(ByVal unificada As Boolean)
        Using d As New Dialogos With {.Arquivo = Arquivo}
            Dim f = Abre(d, "2018", "52998224725")
            ' Option 3 must show the CAEPF frame and hide the CNPJ one. Option 0 is restored
            ' before generating because the expected records carry the CNPJ.
            f.opTpPess(3).Value = True
            Assert.True(f.frCAEPF.Visible And Not f.frCNPJ.Visible)
            f.opTpPess(0).Value = True
            Assert.True(f.frCNPJ.Visible And Not f.frCAEPF.Visible)
            ' Checking global with unified must raise the critique and leave chkProcUnif at 0.
            ' Vistas is then cleared so the Assert.Empty after generation sees only the run's
            ' messages.
            If unificada Then
                ' Inserted only in the unified case, after the form is open. Limpa's
                ' PARAMETRO_EMPRESA and PARAMETRO_FILIAL deletes remove them.
                Sessao.Executa("INSERT INTO PARAMETRO_EMPRESA VALUES ('901', 30, '901')", "INSERT INTO PARAMETRO_FILIAL VALUES ('901', 1, 39, '1')")
                f.chkGlobal.Value = 1
                f.chkProcUnif.Value = 1
                Assert.Equal({"Crítica: As opções global e de processamento unificado não podem ser marcadas juntas."}, d.Vistas)
                Assert.Equal(0, CInt(f.chkProcUnif.Value))
                f.chkGlobal.Value = 0
                f.chkProcUnif.Value = 1
                d.Vistas.Clear()
            End If
            f.cmdGeraRAIS.PerformClick()
            Assert.Empty(d.Vistas)
        End Using
        ' Both theory cases must produce the same five records: header (type 0), establishment
        ' (1), two workers (2) and trailer (9).
        Dim r = File.ReadAllLines(Arquivo)
        Assert.Equal(5, r.Length)
        ' Accents are dropped (JOSÉ becomes JOSE, SÃO becomes SAO). The phone "11-32145678" splits
        ' into "11" and "032145678". 15/01/2019 becomes 15012019 and the number 120 becomes
        ' 000120.
        Assert.Equal("000001|11222333000181|00|0|1|11222333000181|1|JOSE DA SILVA|RUA DAS FLORES|000120||CENTRO|01310100|3550308|SAO PAULO|SP|11|032145678|2|00000000|15012019|jose@teste.com.br|JOSE DA SILVA||52998224725|000000000000|10051970||1",
                     Campos(r(0), "6 14 2 1 1 14 1 40 40 6 21 19 8 7 30 2 2 9 1 8 8 45 52 24 11 12 8 191 1"))
        Assert.Equal("000002|11222333000181|00|1|EMPRESA DE TESTE|RUA DAS FLORES|000120|SALA 3|CENTRO|01310100|3550308|SAO PAULO|SP|11|032145678|rh@teste.com.br|4712100|2062|0001|05|1|0|00|000000000000|2018|3|2|1|000001|000001|000|000|000|000|000|000|2|00000000|00000000000000|000000000|00000000000000|000000000|00000000000000|000000000|00000000000000|000000000|2|2|00000000000000|||||1",
                     Campos(r(1), "6 14 2 1 52 40 6 21 19 8 7 30 2 2 9 45 7 4 4 2 1 1 2 12 4 1 1 1 6 6 3 3 3 3 3 3 1 8 14 9 14 9 14 9 14 9 1 1 14 1 2 85 44 1"))
        ' Ana: admitted 15/10/2018 (type 2), contract 2500 from the payroll, CBO of her post, paid from October.
        Assert.Equal("000003|11222333000181|00|2|12056412547|ANA LUCIA|05031990|10|0000|00|52998224725|00012345|00012|15102018|02|000250000|1|44|252105|10|00|0000|" &
                     "000000000|000000000|000000000|000000000|000000000|000000000|000000000|000000000|000000000|000125000|000250000|000250000|000000000|00|000000000|00|2|2|0|2|000000000|2|00|0000|0000|00|0000|0000|00|0000|0000|000" & Res & Par & Par & Par & Par & Par & Horas & "1|2|2|||1",
                     Campos(r(2), "6 14 2 1 11 52 8 2 4 2 11 8 5 8 2 9 1 2 6 2 2 4 " & Pagas))
        ' Bruno: dismissed 30/04 (cause 11), away 05/02 to 20/02 (16 days), contract 3000 from the salary history,
        ' union dues of 100 in March.
        Assert.Equal("000004|11222333000181|00|2|17033259504|BRUNO|21071985|10|0000|00|11144477735|00654321|00007|01022015|00|000300000|1|44|411005|10|11|3004|" &
                     "000300000|000300000|000300000|000300000|000000000|000000000|000000000|000000000|000000000|000000000|000000000|000000000|000000000|00|000000000|00|8|2|0|2|000000000|1|40|0502|2002|00|0000|0000|00|0000|0000|016" & Res & Par & Par & "12345678000195|00010000|" & Par & Par & Horas & "2|1|2|||1",
                     Campos(r(3), "6 14 2 1 11 52 8 2 4 2 11 8 5 8 2 9 1 2 6 2 2 4 " & Pagas))
        ' Here the two counts are 000001 and 000002, matching the one type-1 record and the two
        ' type-2 records before it. The 548 blank characters complete the 584.
        Assert.Equal("000005|11222333000181|00|9|000001|000002||1", Campos(r(4), "6 14 2 1 6 6 548 1"))
        ' Generation must also store both workers in RAIS_TRAB with origin 'C' and a matching RAIS
        ' row. COUNT is converted with CLng for the comparison with 2L.
        Dim rs = HSIS.BDConexao.Execute("SELECT COUNT(*) AS n FROM RAIS_TRAB, RAIS WHERE ratCodEmpresa = '901' AND ratOrigem = 'C' AND raiCodEmpresa = ratCodEmpresa AND raiCodPessoa = ratCodPessoa")
        Assert.Equal(2L, CLng(rs.Fields("n").Value))
    End Sub

    ' Ana's nationality unknown; Bruno's January and February paid under GPS 2, a lower CEI (a link of its
    ' own, ending in February, with no department history after it), and his leave kept as 05/02 to 20/02 and
    ' 21/02 to 28/02 under a reason stored with trailing spaces.
    <Fact>
    Public Sub NacionalidadeNulaVinculoDoCEIEAfastamentoEmDoisTrechos()
        ' fihDataCompet < 201803 moves only 201801 and 201802 to GPS 2. Both leave rows store the
        ' reason as '40 '.
        Sessao.Executa("UPDATE PESSOA_FISICA SET pfiNacionalidade = NULL WHERE pfiCodPessoa = 90101",
                       "INSERT INTO GPRS VALUES ('901', 2, 'OBRA', '2', 'OBRA', '1', '', '', '1', '123456789012', '155', 'RUA DA OBRA', '10', '', 'CENTRO', '01310100', '3550308', 'SAO PAULO', 'SP', '11-32145678')",
                       "UPDATE FICHAFINANC_HEADER SET fihCodGRPS = 2 WHERE fihCodPessoa = 90102 AND fihDataCompet < 201803",
                       "UPDATE HIST_AFASTAMENTO SET hafCodAfastRais = '40 ' WHERE hafCodPessoa = 90102",
                       "INSERT INTO HIST_AFASTAMENTO VALUES ('R9', 90102, '2018-02-21', '2018-02-28', '40 ')")
        Using d As New Dialogos With {.Arquivo = Arquivo}
            Dim f = Abre(d, "2018", "52998224725")
            ' With this grouping the file has seven records: Ana at r(2), Bruno at r(3), the CEI
            ' establishment at r(4) and Bruno's CEI link at r(5).
            f.opAgrupColab(1).Value = True
            f.cmdGeraRAIS.PerformClick()
            Assert.Empty(d.Vistas)
        End Using
        Dim r = File.ReadAllLines(Arquivo), Trab = "6 14 2 1 11 52 8 2 4 2 11 8 5 8 2 9 1 2 6 2 2 4 " & Pagas
        Assert.Equal(7, r.Length)
        ' Ana: nationality 00 and no arrival year. Bruno: the CEI link ends on the last day of its own last month
        ' (cause 31), and the two spans make one leave of 24 days.
        Assert.Contains("|ANA LUCIA|05031990|00|0000|", Campos(r(2), Trab))
        ' February 2018 has 28 days, so the CEI link ends at 2802.
        Assert.Contains("|411005|10|31|2802|", Campos(r(5), Trab))
        ' 05/02 to 20/02 is 16 days and 21/02 to 28/02 is 8. The contiguous spans appear as one
        ' leave, 0502 to 2802, of 24 days.
        Assert.Contains("|1|40|0502|2802|00|0000|0000|00|0000|0000|024|", Campos(r(3), Trab))
    End Sub

    ' Bruno's January and February under GPS 2, a CEI of its own whose parameters give the five-wage counts
    ' (7 and 9), PAT "S", not closed but active, and one stored empty (NULL): the parameters load and its
    ' establishment record carries those counts and flags.
    <Fact>
    Public Sub EstabelecimentoDoCEIComOsParametrosDoGrupo()
        Sessao.Executa("INSERT INTO GPRS VALUES ('901', 2, 'OBRA', '2', 'OBRA', '1', '', '', '1', '123456789012', '155', 'RUA DA OBRA', '10', '', 'CENTRO', '01310100', '3550308', 'SAO PAULO', 'SP', '11-32145678')",
                       "UPDATE FICHAFINANC_HEADER SET fihCodGRPS = 2 WHERE fihCodPessoa = 90102 AND fihDataCompet < 201803",
                       "INSERT INTO PARAMETRO_GRPS VALUES ('901', 2, 29, 'S'), ('901', 2, 50, '7'), ('901', 2, 51, '9'), ('901', 2, 58, 'N'), ('901', 2, 60, NULL), ('901', 2, 68, 'S')")
        Using d As New Dialogos With {.Arquivo = Arquivo}
            Dim f = Abre(d, "2018", "52998224725")
            f.opAgrupColab(1).Value = True
            f.cmdGeraRAIS.PerformClick()
            Assert.Empty(d.Vistas)
        End Using
        Dim r = File.ReadAllLines(Arquivo)
        Assert.Equal(7, r.Length)
        ' The same establishment layout as the first test's record 2, applied to the CEI's record
        ' at r(4).
        Dim c = Campos(r(4), "6 14 2 1 52 40 6 21 19 8 7 30 2 2 9 45 7 4 4 2 1 1 2 12 4 1 1 1 6 6 3 3 3 3 3 3 1 8 14 9 14 9 14 9 14 9 1 1 14 1 2 85 44 1")
        ' The values 7 and 9 of parameters 50 and 51 appear zero-padded to six digits.
        Assert.Contains("|2018|3|2|1|000007|000009|", c)
        ' not closed (58 N) but active (68 S)
        Assert.Equal({"2", "1"}, {c.Split("|"c)(36), c.Split("|"c)(46)})
    End Sub

    ' The branch has no phone: the run stops at its establishment record with the phone message.
    <Fact>
    Public Sub FilialSemTelefoneParaComAMensagemDoTelefone()
        ' Only the phone is cleared; every other field the form checks stays filled.
        Sessao.Executa("UPDATE FILIAL SET filTelefone = NULL WHERE filCodEmpresa = '901'")
        Using d As New Dialogos With {.Arquivo = Arquivo}
            Abre(d, "2018", "52998224725").cmdGeraRAIS.PerformClick()
            ' The single message names branch 1, the establishment being written when the run
            ' stops.
            Assert.Equal({"RAIS Filial: 1: O telefone deve estar no formato DDD-número."}, d.Vistas)
        End Using
    End Sub

    ''' <summary>
    ''' "2018" with an empty responsible CPF must stop on tab 2, where the CPF is typed. "2011" with
    ''' a valid CPF must stop on tab 0, where the year is.
    ''' </summary>
    <Theory>
    <InlineData("2018", "", 2)>
    <InlineData("2011", "52998224725", 0)>
    Public Sub DadoFaltandoOuAnoInvalidoParamComAMensagem(ByVal ano As String, ByVal cpfResp As String, ByVal aba As Short)
        Using d As New Dialogos With {.Arquivo = Arquivo}
            Dim f = Abre(d, ano, cpfResp)
            f.cmdGeraRAIS.PerformClick()
            Assert.Equal({"Crítica: Conteúdo inválido ou não informado."}, d.Vistas)
            Assert.Equal(aba, f.SSTab1.Tab)
        End Using
        ' Neither refusal may leave a RAIS file behind; Limpa deleted any earlier one in the
        ' constructor.
        Assert.False(File.Exists(Arquivo))
    End Sub

    <Fact>
    Public Sub EspelhoImprimeRresraComOAnoDoFormulario()
        ' Set before the form opens; Dispose resets it to empty.
        HSIS.CustomID = "CST0004"
        ' No Arquivo is given because this path writes the mirror, not the RAIS file.
        Using d As New Dialogos
            Abre(d, "2018", "52998224725").cmdRelEsp.PerformClick()
            ' cmdRelEsp opens the f76RaisEspImp form, whose print button produces the file read
            ' below.
            Application.OpenForms.OfType(Of f76RaisEspImp).Single().cmdImprime.PerformClick()
            Assert.Empty(d.Vistas)
        End Using
        Dim r = File.ReadAllText(Espelho)
        Assert.Contains("rresra_o.rpt", r)
        ' The selection is limited to company 901 and branch 1, and AnoBase carries the year typed
        ' into the RAIS form.
        Assert.Contains("Seleção: {RAIS.raiCodEmpresa} = '901' AND {RAIS.raiNroFilial} = 1", r)
        Assert.Contains("AnoBase= '2018'", r)
    End Sub

End Class
