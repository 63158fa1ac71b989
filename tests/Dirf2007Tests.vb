Imports System.Windows.Forms

' DIRF 2007 (f76Dirf2007, an older-year form nothing in the program opens): a year's payroll of company
' 901 for an employee with withholding, official pension and a dependant (9101) and a payment to a
' company (9102); an external beneficiary (7) and one without CPF (8).
Public Class Dirf2007Tests
    Implements IDisposable

    ''' <summary>
    ''' Path that Dialogos types into the Save dialog; Limpa deletes it before and after each test,
    ''' and File.Delete does not fail when the file is absent.
    ''' </summary>
    Private ReadOnly Arq As String = Path.Combine(Path.GetTempPath(), "DIRF2007")

    ''' <summary>
    ''' Limpa runs first so rows left by an interrupted run do not break the inserts below.
    ''' </summary>
    Public Sub New()
        Sessao.Inicia()
        Limpa()
        ' Person 9101 gets twelve monthly sheets with fihDepIRRF 1 and rubrics 201, 203 and 205
        ' each month; 9102 gets one June sheet with 201 and 203. TIPO_PESSOA ties type 01 to code
        ' 0561 with flag 1 and type 02 to code 1708 with flag 2. Beneficiary 8 has no CPF and no
        ' detail rows.
        Sessao.Executa(
            "UPDATE EMPRESA SET empTipoEmpresa = '1' WHERE empCodEmpresa = '901'",
            "UPDATE FILIAL SET filTelefone = '11-33334444', filCPFNumero = '', filEndRua = 'RUA A', filEndNumero = '10', filEndComplem = '', filEndBairro = 'CENTRO', " &
            "filEndCEP = '01001000', filEndCidade = 'SAO PAULO', filEndEstado = 'SP' WHERE filCodEmpresa = '901'",
            "INSERT INTO MASCARA_EDICAO VALUES (6, 'global', '@@@.@@@.@@@-@@', '###.###.###-##')",
            "INSERT INTO PARAMETRO_EMPRESA VALUES ('901', 25, '1')",
            "INSERT INTO PARAMETRO_FILIAL VALUES ('901', 1, 14, '1')",
            "INSERT INTO RUBRICA_FIXA VALUES ('901', 51, '2000-01-01', '1', 132.05)",
            "INSERT INTO GRUPAMENTO_RUBRICA SELECT s, 1, 1, '901', 7, s FROM unnest(ARRAY[201, 203, 205]) s",
            "INSERT INTO TIPO_PESSOA (tppCodTipoPessoa, tppCodRetencao, tppTipoFisJur) VALUES ('01', '0561', 1), ('02', '1708', 2)",
            "INSERT INTO TIPOFOLHA (tflCodFolha, tflCodEmpresa, tflTipoFolha) VALUES ('0001', '901', 1)",
            "INSERT INTO PESSOA_PESS (pesCodPessoa, pesNomeExtenso) VALUES (9101, 'JOSE DA SILVA'), (9102, 'CONSULTORIA LTDA')",
            "INSERT INTO PESSOA_FISICA (pfiCodPessoa, pfiCPFNumeroDigito) VALUES (9101, '52998224725')",
            "INSERT INTO PESSOA_JURIDICA VALUES (9102, '12345678000195')",
            "INSERT INTO PESSOA_FUNC (pfuCodPessoa, pfuDtInicioContrato) VALUES (9101, '2000-01-01'), (9102, '2000-01-01')",
            "INSERT INTO MATRICULA_EXTERNA (mteCodPessoa, mteCodEmpresa, mteNroFilial, mteNroMatrExterno, mteNomeExtenso) VALUES (9101, '901', 1, 1, 'JOSE DA SILVA'), (9102, '901', 1, 2, 'CONSULTORIA LTDA')",
            "INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihTipoPessoa, fihTipoFolhaSecund, fihCodPessoa, fihDataPagto, fihDataCompet, fihTipoFolha, fihDtInicVigencia, fihCaracFolha, fihNroFilial, fihDepIRRF) " &
            "SELECT '901', '01', '0001', 9101, make_date(2007, m, 5), 200700 + m, '1', DATE '2007-01-01', 1, 1, 1 FROM generate_series(1, 12) m UNION ALL " &
            "SELECT '901', '02', '0001', 9102, DATE '2007-06-20', 200706, '1', DATE '2007-01-01', 1, 1, 0",
            "INSERT INTO FICHAFINANC_DETALHE (finCodPessoa, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finCodigoRubrica, finValorMonetario) " &
            "SELECT 9101, 200700 + m, '1', '0001', DATE '2007-01-01', 1, r, v FROM generate_series(1, 12) m, (VALUES (201, 3000.00), (203, 150.25), (205, 330.00)) x(r, v) UNION ALL " &
            "SELECT 9102, 200706, '1', '0001', DATE '2007-01-01', 1, r, v FROM (VALUES (201, 5000.00), (203, 75.00)) x(r, v)",
            "INSERT INTO BENEF_EXT_HEADER VALUES ('901', 2007, 1, '0588', 7, 'ANA AUTONOMA', 1, '86288366757', NULL), ('901', 2007, 1, '0588', 8, 'SEM CPF', 1, NULL, NULL)",
            "INSERT INTO BENEF_EXT_DETALHE VALUES ('901', 2007, 1, '0588', 7, 3, 201, 2000.00), ('901', 2007, 1, '0588', 7, 3, 203, 100.00)")
    End Sub

    ''' <summary>
    ''' Closes any DIRF form still open, also after a failed assertion, before the rows are removed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each j In Application.OpenForms.OfType(Of f76Dirf2007).ToList()
            j.Close()
        Next
        Limpa()
    End Sub

    ''' <summary>
    ''' Undoes the constructor's setup and also clears DIRF and DIRF_OCORR, which the generation
    ''' fills.
    ''' </summary>
    Private Sub Limpa()
        Sessao.Executa(
            "UPDATE EMPRESA SET empTipoEmpresa = NULL WHERE empCodEmpresa = '901'",
            "UPDATE FILIAL SET filTelefone = NULL, filCPFNumero = NULL, filEndRua = NULL, filEndNumero = NULL, filEndComplem = NULL, filEndBairro = NULL, " &
            "filEndCEP = NULL, filEndCidade = NULL, filEndEstado = NULL WHERE filCodEmpresa = '901'",
            "DELETE FROM MASCARA_EDICAO WHERE masNroCampo = 6",
            "DELETE FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '901'",
            "DELETE FROM PARAMETRO_FILIAL WHERE parFilCodEmpresa = '901'",
            "DELETE FROM RUBRICA_FIXA WHERE rfxCodEmpresa = '901'",
            "DELETE FROM GRUPAMENTO_RUBRICA WHERE grrCodEmpresa = '901'",
            "DELETE FROM TIPO_PESSOA WHERE tppCodTipoPessoa IN ('01', '02')",
            "DELETE FROM TIPOFOLHA WHERE tflCodEmpresa = '901'",
            "DELETE FROM PESSOA_PESS WHERE pesCodPessoa IN (9101, 9102)",
            "DELETE FROM PESSOA_FISICA WHERE pfiCodPessoa = 9101",
            "DELETE FROM PESSOA_JURIDICA WHERE pjuCodPessoa = 9102",
            "DELETE FROM PESSOA_FUNC WHERE pfuCodPessoa IN (9101, 9102)",
            "DELETE FROM MATRICULA_EXTERNA WHERE mteCodEmpresa = '901'",
            "DELETE FROM FICHAFINANC_HEADER WHERE fihCodEmpresa = '901'",
            "DELETE FROM FICHAFINANC_DETALHE WHERE finCodPessoa IN (9101, 9102)",
            "DELETE FROM BENEF_EXT_HEADER WHERE behCodEmpresa = '901'",
            "DELETE FROM BENEF_EXT_DETALHE WHERE bedCodEmpresa = '901'",
            "DELETE FROM DIRF WHERE drfCodEmpresa = '901'",
            "DELETE FROM DIRF_OCORR WHERE dfoCodEmpresa = '901'")
        File.Delete(Arq)
    End Sub

    ' Opened as a user of the form would; the beneficiary without CPF is logged and printed in rrocdf.
    <Fact>
    Public Sub GeraArquivoDoAno()
        ' Report output read at the end; it is deleted first so the check cannot pass on a file
        ' from an earlier run.
        Dim rel = Path.Combine(Path.GetTempPath(), "rrocdf_o.txt")
        File.Delete(rel)
        Using d As New Dialogos
            Dim f As New f76Dirf2007
            ' The form is created and shown directly, not through a menu item.
            f.Show()
            ' Each field gets the focus before its text is set, and moving the focus on lets the
            ' year field's leave handling run as it would for a user.
            f.txeAnoRef.Focus()
            f.txeAnoRef.Text = "2007"
            f.txNomeResp.Focus()
            f.txNomeResp.Text = "RESPONSAVEL"
            f.txeCPF.Text = "11144477735"
            f.txTel.Text = "11-55556666"
            f.txeCpfRespEst.Text = "11144477735"
            f.txVal.Text = "1000"
            ' Dialogos types this path into the Save dialog and accepts it.
            d.Arquivo = Arq
            f.cmdGera.PerformClick()
            f.Close()
            ' Any message box or unexpected modal window would have been logged in Vistas, so the
            ' run raised none.
            Assert.Empty(d.Vistas)
        End Using
        Dim l = File.ReadAllLines(Arq)
        ' Records of 730 characters, typed in the 9th: the branch (1), a beneficiary (2), the close of
        ' each retention code (3) and the trailer (9). Amounts are in cents, per month income,
        ' deduction and tax; the employee's second record holds pension, dependants and alimony.
        Assert.Equal("122323239", String.Concat(l.Select(Function(x) x(8))))
        Assert.All(l, Sub(x) Assert.Equal(730, x.Length))
        ' Sequence 00000001, type 1, the branch's CNPJ, then the DIRF2007 header text.
        Assert.StartsWith("00000001111222333000181DIRF2007O", l(0))
        ' After code 0561 comes 1, the flag of person type 01, then the CPF padded to 14 digits.
        Assert.StartsWith("000000022112223330001810561100052998224725JOSE DA SILVA", l(1))
        ' Offset 102 is January: 3000.00 of rubric 201 as 300000 cents, no deduction, and 150.25
        ' of rubric 203 as 15025.
        Assert.Equal("000000000300000000000000000000000000000015025", l(1).Substring(102, 45))
        ' The second record's January: 330.00 of rubric 205 as 33000, then 13205, the 132.05 of
        ' RUBRICA_FIXA 51 for the one dependant of fihDepIRRF, and no alimony.
        Assert.Equal("000000000033000000000000013205000000000000000", l(2).Substring(102, 45))
        ' Record 4 closes code 0561 after its two beneficiary records.
        Assert.StartsWith("00000004311222333000181056100000002", l(3))
        ' External beneficiary 7 is paid in month 3 of BENEF_EXT_DETALHE, so its fields start at
        ' 102 + 2 × 45 = 192: 2000.00 as 200000 and 100.00 as 10000.
        Assert.Equal("000000000200000000000000000000000000000010000", l(4).Substring(192, 45))
        ' The legal person under code 1708 carries flag 2 from TIPO_PESSOA, then its 14-digit
        ' CNPJ.
        Assert.StartsWith("000000072112223330001811708212345678000195CONSULTORIA LTDA", l(6))
        ' The June payment starts at 102 + 5 × 45 = 327: 5000.00 as 500000 and 75.00 as 7500.
        Assert.Equal("000000000500000000000000000000000000000007500", l(6).Substring(327, 45))
        Assert.Equal(New String("9"c, 730), l(8))
        ' The occurrence report is printed with company 901's selection, which shows the run
        ' reached the printing step.
        Assert.Contains("Seleção: {DIRF_OCORR.dfoCodEmpresa} = '901'", File.ReadAllText(rel))
    End Sub

End Class
