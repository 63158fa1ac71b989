Imports System.Windows.Forms
Imports RotAnu.CR77LibLogin

' MANAD › Geração MANAD, versions 1.0.0.1 (fManadArqMg) and 1.0.0.2/1.0.0.3 (fManadArqMg1002), opened from the
' main window's menu: January 2023's payroll of two employees (ANA with a job and user fields for K050, BRUNO
' dismissed on the 20th), rubric group 1 (IRRF base 900, INSS base 901) and accounting group 2 (plan P1, account 3101).
Public Class ManadTests
    Implements IDisposable

    ''' <summary>
    ''' Path of the generated MANAD file in the system temp folder. Gera names it as the save
    ''' dialog's answer and deletes it before each generation, Linhas reads it, and Limpa removes
    ''' it. Every test uses the same name, so each one reads the file right after its own
    ''' generation.
    ''' </summary>
    Private ReadOnly Arq As String = Path.Combine(Path.GetTempPath(), "MANAD-teste.txt")

    Public Sub New()
        ' The session is started before Limpa and the inserts, because Limpa and Executa both go
        ' through the session's database connection.
        Sessao.Inicia()
        ' Clearing first means rows left by a run that stopped before Dispose do not collide with
        ' the inserts below.
        Limpa()
        ' Every row is keyed by company '901' or persons 90101/90102, which are the keys Limpa
        ' deletes by. PARAMETRO_GLOBAL 40, 42 and 43 point at user fields 7, 8 and 9. ANA's values
        ' for those fields (2, 'PORTARIA 12', 2010-02-15) end her K050 line as "2||PORTARIA
        ' 12|15022010".
        Executa("INSERT INTO MASCARA_EDICAO VALUES (4, 'global', '', '##############'), (6, 'global', '', '###########')",
                "INSERT INTO TIPOFOLHA (tflCodEmpresa, tflCodFolha, tflTipoFolha, tflDenominRotina, tflIdFolha3) VALUES ('901', '0101', 0, 'MENSAL', '6')",
                "INSERT INTO TIPO_PESSOA (tppCodTipoPessoa, tppDenominacao) VALUES ('91', 'EMPREGADO')",
                "INSERT INTO RUBRICA (rubCodEmpresa, rubCodigoRubrica, rubDenominacao, rubTipo) VALUES ('901', 1, 'SALARIO', 'P'), ('901', 425, 'FERIAS PAGAS', 'D'), " &
                    "('901', 500, 'INSS', 'D'), ('901', 650, 'PROV FERIAS', 'A'), ('901', 651, 'PROVISAO', 'P'), ('901', 652, 'DESCONTO', 'D'), ('901', 900, 'BASE IR', 'B'), ('901', 901, 'BASE INSS', 'B')",
                "INSERT INTO GRUPO (grpCodEmpresa, grpCodGrupo, grpDenominacao) VALUES ('901', 1, 'MANAD'), ('901', 2, 'CONTABIL')",
                "INSERT INTO GRUPAMENTO_RUBRICA (grrCodEmpresa, grrCodGrupo, grrCodSubGrupo, grrCodigoRubrica) VALUES ('901', 1, 11, 900), ('901', 1, 21, 901), ('901', 2, 1, 1)",
                "INSERT INTO BASE VALUES ('901', 900, 1, 0, 1), ('901', 900, 500, 1, 1), ('901', 901, 1, 0, 1)",
                "INSERT INTO TIPO_PLANO (tplCodEmpresa, tplCodPlanoContas, tplDenominacao) VALUES ('901', 'P1', 'PLANO')",
                "INSERT INTO GRUPAMENTO_CONTABILIZACAO VALUES ('901', 2, 1, 'P1', '3101')",
                "INSERT INTO CONTA_ESTRUTURA VALUES ('3101', '901', 'P1', NULL, 0, 0, 0, 0, 0)",
                "INSERT INTO CONTA_CONTABIL VALUES ('901', 'P1', '3101', '000', 0, 'XXXXXXXXXXXXXXXXX', 'X', 'X', 'XX', 'XX', '31010001', '3.1.01')",
                "INSERT INTO GPRS (grpCodEmpresa, grpCodGrps, grpDenominacao, grpTipoRecolhimento, grpCodRecolhimento) VALUES ('901', 1, 'GPS', '1', '115')",
                "UPDATE EMPRESA SET empTipoEmpresa = '1' WHERE empCodEmpresa = '901'",
                "INSERT INTO EMPRESA_DESCRITOR VALUES ('901', '901', '901')",
                "INSERT INTO CES_CARGO (CodCargo, CodEmpresa, Denominacao, CodCBO) VALUES ('C1', '901', 'ANALISTA', '2521')",
                "INSERT INTO PARAMETRO_GLOBAL VALUES (40, '7'), (42, '8'), (43, '9')",
                "INSERT INTO CAMPO_USUARIO (cusCodPessoa, cusUsuNroSeql, cusValorInt, cusString, cusData) VALUES (90101, 7, 2, NULL, NULL), (90101, 8, 0, 'PORTARIA 12', NULL), (90101, 9, 0, NULL, '2010-02-15')",
                "INSERT INTO LOTACAO VALUES ('L1', '901', 'ADMINISTRACAO')",
                "INSERT INTO PESSOA_PESS VALUES (90101, '91', 0, 'ANA'), (90102, '91', 0, 'BRUNO')",
                "INSERT INTO PESSOA_FISICA (pfiCodPessoa, pfiCPFNumeroDigito, pfiPISNumeroDigito, pfiDataNascim) VALUES (90101, '52998224725', '12345678901', '1980-05-10'), (90102, '11144477735', '10987654321', '1990-07-20')",
                "INSERT INTO PESSOA_FUNC VALUES (90101, '2010-03-01', '1', '0'), (90102, '2015-06-01', '1', '0')",
                "INSERT INTO PESSOA_FIS_FUNC (pffCodPessoa, pffDtRescisao) VALUES (90101, NULL), (90102, '2023-01-20')",
                "INSERT INTO FICHAFINANC_HEADER (fihCodEmpresa, fihTipoFolhaSecund, fihCodPessoa, fihDataPagto, fihDataCompet, fihTipoFolha, fihDtInicVigencia, fihDtFimVigencia, fihCaracFolha, fihNroFilial, fihCodLotacao, fihDepIRRF, fihDepSalFamilia, fihCodGRPS, fihCodCargo) VALUES " &
                    "('901', '0101', 90101, '2023-01-31', 202301, '01', '2023-01-01', '2023-01-31', 0, 1, 'L1', 1, 0, 1, 'C1'), ('901', '0101', 90102, '2023-01-31', 202301, '01', '2023-01-01', '2023-01-31', 0, 1, 'L1', 0, 0, 1, NULL)",
                "INSERT INTO FICHAFINANC_DETALHE (finCodPessoa, finDataCompet, finTipoFolha, finTipoFolhaSecund, finDtInicVigencia, finCaracFolha, finCodigoRubrica, finValorMonetario) VALUES " &
                    "(90101, 202301, '01', '0101', '2023-01-01', 0, 1, 3000), (90101, 202301, '01', '0101', '2023-01-01', 0, 425, 300), (90101, 202301, '01', '0101', '2023-01-01', 0, 500, 330), " &
                    "(90101, 202301, '01', '0101', '2023-01-01', 0, 650, 1000), (90102, 202301, '01', '0101', '2023-01-01', 0, 1, 2000.5)")
    End Sub

    ''' <summary>
    ''' Deletes by the same keys the constructor inserts with. EMPRESA '901' is only updated there,
    ''' so here its type is set back to NULL rather than the row being deleted. MANAD is cleared
    ''' too, since generation writes its lines there and Linhas counts them.
    ''' </summary>
    Private Sub Limpa()
        Executa("DELETE FROM MASCARA_EDICAO WHERE masCampoDesemp = 'global'", "DELETE FROM TIPOFOLHA WHERE tflCodEmpresa = '901'",
                "DELETE FROM TIPO_PESSOA WHERE tppCodTipoPessoa = '91'", "DELETE FROM RUBRICA WHERE rubCodEmpresa = '901'",
                "DELETE FROM GRUPO WHERE grpCodEmpresa = '901'", "DELETE FROM GRUPAMENTO_RUBRICA WHERE grrCodEmpresa = '901'",
                "DELETE FROM BASE WHERE basCodEmpresa = '901'", "DELETE FROM TIPO_PLANO WHERE tplCodEmpresa = '901'",
                "DELETE FROM GRUPAMENTO_CONTABILIZACAO WHERE gcoCodEmpresa = '901'", "DELETE FROM CONTA_ESTRUTURA WHERE cstCodEmpresa = '901'",
                "DELETE FROM CONTA_CONTABIL WHERE ccoCodEmpresa = '901'", "DELETE FROM GPRS WHERE grpCodEmpresa = '901'",
                "UPDATE EMPRESA SET empTipoEmpresa = NULL WHERE empCodEmpresa = '901'", "DELETE FROM EMPRESA_DESCRITOR WHERE dcrCodEmpresa = '901'",
                "DELETE FROM CES_CARGO WHERE CodEmpresa = '901'", "DELETE FROM PARAMETRO_GLOBAL WHERE parGloNroSequencial BETWEEN 40 AND 43",
                "DELETE FROM CAMPO_USUARIO WHERE cusCodPessoa = 90101", "DELETE FROM LOTACAO WHERE lotCodEmpresa = '901'",
                "DELETE FROM PESSOA_PESS WHERE pesCodPessoa IN (90101, 90102)", "DELETE FROM PESSOA_FISICA WHERE pfiCodPessoa IN (90101, 90102)",
                "DELETE FROM PESSOA_FUNC WHERE pfuCodPessoa IN (90101, 90102)", "DELETE FROM PESSOA_FIS_FUNC WHERE pffCodPessoa IN (90101, 90102)",
                "DELETE FROM FICHAFINANC_HEADER WHERE fihCodEmpresa = '901'", "DELETE FROM FICHAFINANC_DETALHE WHERE finCodPessoa IN (90101, 90102)",
                "DELETE FROM MANAD WHERE manCodEmpresa = '901'")
        File.Delete(Arq)
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test runs the constructor's inserts and
    ''' this cleanup once.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
    End Sub

    ' Opens version indice from the main window's menu and fills it as a user does: the period, every payroll
    ' type and person type, the rubric group, the accounting group and plan, a responsible; then preenche
    ' changes what a test needs, and Gerar is clicked (the file named Arq). The form stays open.
    Private Function Gera(d As Dialogos, indice As Short, Optional preenche As Action(Of Object) = Nothing) As Object
        ' Menu index 0 opens fManadArqMg and index 1 opens fManadArqMg1002. The new form is taken
        ' as the last open form and held as Object, so the same late-bound code fills both
        ' classes.
        CR77LibView.FMDI.mnuOpcManad(indice).PerformClick()
        Dim f As Object = Application.OpenForms.Cast(Of Form).Last()
        f.txeDataInicio.Text = "01/01/2023"
        f.txeDataFinal.Text = "31/01/2023"
        f.cmdSelTodos.PerformClick()
        ' Only version 1 ticks its first person type explicitly.
        If indice = 1 Then f.lstTpPes.Selected(0) = True
        ' Tab 1 holds the pick-list buttons used below. Tab 2 holds the responsible's fields.
        f.SSTab1.Tab = 1
        ' Escolhe queues the answer Dialogos gives the pick list, so it must come before each
        ' click. Buttons 2, 3 and 4 take rubric group 1, accounting group 2 and plan P1.
        d.Escolhe("1") : f.cmdPLst(2).PerformClick()
        d.Escolhe("2") : f.cmdPLst(3).PerformClick()
        d.Escolhe("P1") : f.cmdPLst(4).PerformClick()
        f.SSTab1.Tab = 2
        f.txNomeResp.Text = "CARLOS"
        f.txCargo.Text = "CONTADOR"
        f.txeDtIniServ.Text = "01/01/2023"
        f.txeDtFimServ.Text = "31/12/2023"
        ' preenche runs after the defaults, so it can override any of them. For example, clearing
        ' txNomeResp makes generation stop at the critique.
        If preenche IsNot Nothing Then preenche(f)
        ' Arq is deleted before Gerar so that File.Exists afterwards shows whether this generation
        ' wrote anything.
        d.Arquivo = Arq
        File.Delete(Arq)
        f.cmdGeraArquivo.PerformClick()
        Return f
    End Function

    ' The file's lines, checked against its own counts: each 9900 against the lines of its record type,
    ' 0990, K990 and 9990 against their blocks, 9999 against the whole file; and table MANAD holds them all.
    Private Function Linhas() As String()
        Dim l = File.ReadAllLines(Arq)
        ' A line "9900|K050|2" passes only when exactly two lines start with "K050|".
        For Each x In l.Where(Function(y) y.StartsWith("9900|"))
            Dim c = x.Split("|"c)
            Assert.Equal(x, "9900|" & c(1) & "|" & l.Count(Function(y) y.StartsWith(c(1) & "|")))
        Next
        ' Each entry splits at index 5: "K990|K" expects a line "K990|" followed by the count of
        ' lines starting with "K", the K990 line included. Contains is used, so position is not
        ' checked.
        For Each b In {"0990|0", "K990|K", "9990|9"}
            Assert.Contains(b.Substring(0, 5) & l.Count(Function(y) y.StartsWith(b.Substring(5))), l)
        Next
        Assert.Equal("9999|" & l.Length, l.Last())
        ' Every file line must also be a MANAD row of company 901. In the loops below, the second
        ' pass passes only if generation replaces the company's rows instead of adding to them.
        Assert.Equal(l.Length, CInt(HSIS.BDConexao.Execute("SELECT Count(*) AS C FROM MANAD WHERE manCodEmpresa = '901'").Fields("c").Value))
        Return l
    End Function

    <Fact>
    Public Sub Versao1001GravaOsRegistrosComSeusTotais()
        Using d As New Dialogos
            Dim f = Gera(d, 0)
            Assert.Empty(d.Vistas)
            CType(f.CRTBAR1.Controls(0), ToolStrip).Items("SAI").PerformClick()
            Assert.True(f.IsDisposed)
        End Using
        Dim l = Linhas()
        Assert.Equal("0000|EMPRESA DE TESTE|11222333000181||||||||||01012023|31012023|002|61|1", l(0))
        ' In this version the responsible's 0100 line has empty fields after the service dates.
        Assert.Equal("0100|CARLOS|CONTADOR|01012023|31122023|||||", l(2))
        ' Dates are written as ddMMyyyy. BRUNO's line carries his dismissal 20012023 and no user
        ' fields, because CAMPO_USUARIO only has rows for ANA.
        Assert.Equal({"K050|11222333000181|01012023|90101|52998224725|12345678901|01|ANA|10051980|01032010||2||PORTARIA 12|15022010",
                      "K050|11222333000181|01012023|90102|11144477735|10987654321|01|BRUNO|20071990|01062015|20012023||||"}, l.Where(Function(x) x.StartsWith("K050")))
        Assert.Contains("K200|01012023|1||3101", l)
        ' The totals follow from BASE and the detail rows. For ANA, rubric 1's 3000 less rubric
        ' 500's 330 gives 2670,00 for base 900, and 3000,00 for base 901. BRUNO has only rubric 1,
        ' so both are 2000,50. ANA's job C1 gives CBO 2521 padded as "0002521".
        Assert.Equal({"K250|11222333000181|1|L1|90101|012023|31012023|0002521|ANALISTA|1|0|2670,00|3000,00",
                      "K250|11222333000181|1|L1|90102|012023|31012023|||0|0|2000,50|2000,50"}, l.Where(Function(x) x.StartsWith("K250")))
        Assert.Contains("K300|11222333000181|1|90101|012023|500|330,00|D|1|8", l)
        Assert.Contains("9000|0", l)
    End Sub

    <Fact>
    Public Sub Versao1002GravaOsRegistrosComSeusTotaisEOsResponsaveis()
        Using d As New Dialogos
            ' The CNPJ and CPF are typed for the first responsible. cmdInclResp then starts a
            ' second one, numbered 2.
            Dim f = Gera(d, 1, Sub(x)
                                   x.txeCGC.Text = "11222333000181"
                                   x.txeCPF.Text = "52998224725"
                                   x.cmdInclResp.PerformClick()
                                   Assert.Equal("2", x.txNroResp.Text)
                                   x.txNomeResp.Text = "DORA"
                                   x.txCargo.Text = "DIRETORA"
                                   x.txeDtIniServ.Text = "01/02/2023"
                                   x.txeDtFimServ.Text = "31/12/2023"
                                   ' Stepping back and forward shows each responsible keeps its
                                   ' own fields.
                                   x.cmdAnterior.PerformClick()
                                   Assert.Equal("CARLOS", x.txNomeResp.Text)
                                   x.cmdProximo.PerformClick()
                                   Assert.Equal("DORA", x.txNomeResp.Text)
                               End Sub)
            Assert.Empty(d.Vistas)
            f.Close()
        End Using
        Dim l = Linhas()
        Assert.Equal("0000|EMPRESA DE TESTE|11222333000181||||||||||01012023|31012023|003|61|2", l(0))
        ' Only CARLOS's 0100 line has the CNPJ and CPF, since they were typed before the second
        ' responsible was included.
        Assert.Equal({"0100|CARLOS|CONTADOR|01012023|31122023|11222333000181|52998224725|||", "0100|DORA|DIRETORA|01022023|31122023|||||"},
                     l.Where(Function(x) x.StartsWith("0100")))
        Assert.Contains("K050|11222333000181|01012023|90101|52998224725|12345678901|01|ANA|10051980|01032010||2||PORTARIA 12|15022010", l)
        ' This version writes a single K200, with CONTA_CONTABIL's '31010001' in place of 3101.
        ' The job's CBO appears as "002521|00" in K250.
        Assert.Equal({"K200|01012023|11222333000181|1|L1||31010001"}, l.Where(Function(x) x.StartsWith("K200")))
        Assert.Contains("K250|11222333000181|1|L1|90101|012023|31012023|002521|00|ANALISTA|1|0|2670,00|3000,00", l)
        ' BRUNO's salary row, rubric 1, goes out as 2000,50 of type P.
        Assert.Contains("K300|11222333000181|1|L1|90102|012023|1|2000,50|P|1|1", l)
        Assert.Contains("9001|0", l)
    End Sub

    <Fact>
    Public Sub SemResponsavelAGeracaoParaNaCritica()
        ' The same instance runs both versions with no Limpa between them. That is enough here,
        ' because nothing is generated.
        For Each i As Short In {0, 1}
            Using d As New Dialogos
                ' With the name emptied, the critique is shown, the form returns to tab 2 where
                ' the field is, and Arq stays absent.
                Dim f = Gera(d, i, Sub(x) x.txNomeResp.Text = "")
                Assert.Equal({"Crítica: Conteúdo inválido ou não informado."}, d.Vistas)
                Assert.Equal(2, f.SSTab1.Tab)
                f.Close()
            End Using
            Assert.False(File.Exists(Arq))
        Next
    End Sub

    ' Provision 650 (net of 425 paid in the same month) goes out twice: as discount under the code chosen for
    ' it, then as provision under the other.
    <Fact>
    Public Sub Rubrica650SaiComoDescontoEComoProvisao()
        ' Each pass overwrites Arq. Linhas is checked after each one.
        For Each i As Short In {0, 1}
            Using d As New Dialogos
                Dim f = Gera(d, i, Sub(x)
                                       x.SSTab1.Tab = 1
                                       x.chkInclAux.Value = 0
                                       x.chkProcRub650.Value = 1
                                       ' Pick list 0 takes the code for the discount, 651, and
                                       ' pick list 1 takes the code for the provision, 652.
                                       d.Escolhe("651") : x.cmdPLst(0).PerformClick()
                                       d.Escolhe("652") : x.cmdPLst(1).PerformClick()
                                   End Sub)
                f.Close()
            End Using
            ' The selector keeps the last five fields of each of ANA's K300 lines by splitting,
            ' reversing, taking five and reversing back. The 700,00 is rubric 650's 1000 less
            ' rubric 425's 300.
            Assert.Equal({"1|3000,00|P|1|1", "425|300,00|D|3|8", "500|330,00|D|1|8", "652|700,00|D|3|8", "651|700,00|P|3|8"},
                         Linhas().Where(Function(x) x.StartsWith("K300") AndAlso x.Contains("|90101|")).Select(Function(x) String.Join("|", x.Split("|"c).Reverse().Take(5).Reverse())))
        Next
    End Sub

    ' The same code chosen for both: the row still goes out once as discount and once as provision.
    <Fact>
    Public Sub Rubrica650ComOMesmoCodigoParaDescontoEProvisao()
        For Each i As Short In {0, 1}
            Using d As New Dialogos
                Dim f = Gera(d, i, Sub(x)
                                       x.SSTab1.Tab = 1
                                       x.chkInclAux.Value = 0
                                       x.chkProcRub650.Value = 1
                                       d.Escolhe("651") : x.cmdPLst(0).PerformClick()
                                       ' Pick list 1 is clicked with no Escolhe of its own. The
                                       ' expectation below has 651 on both rows.
                                       x.cmdPLst(1).PerformClick()
                                   End Sub)
                f.Close()
            End Using
            Assert.Equal({"651|700,00|D|3|8", "651|700,00|P|3|8"},
                         Linhas().Where(Function(x) x.StartsWith("K300") AndAlso x.Contains("|651|")).Select(Function(x) String.Join("|", x.Split("|"c).Reverse().Take(5).Reverse())))
        Next
    End Sub

    ' Version 1.0.0.2/1.0.0.3: the payment-date criterion disables the framing options; the GPS pick list
    ' chooses the GPS scope; the MANAD payroll codes come from the list ("(Tp: n)"), and give IND_FL.
    <Fact>
    Public Sub Versao1002OpcoesDaTelaEOCodigoDeFolhaManad()
        Using d As New Dialogos
            Dim f As fManadArqMg1002 = Gera(d, 1, Sub(x)
                                                      x.SSTab1.Tab = 0
                                                      ' Choosing the payment-date criterion disables the
                                                      ' framing frame, clears its first option and
                                                      ' disables chkPagtoAnterior.
                                                      x.opCrIdent(1).Value = True
                                                      Assert.False(x.frEnqFol.Enabled Or x.opEnqFol(0).Value Or x.chkPagtoAnterior.Enabled)
                                                      ' Pick list 5 with GPS 1 fills txCodGRPS and selects
                                                      ' the third scope option.
                                                      d.Escolhe("1") : x.cmdPLst(5).PerformClick()
                                                      Assert.True(x.txCodGRPS.Text = "1" And x.opAbrang(2).Value)
                                                      x.opCodFolManad(1).Value = True
                                                      ' The payroll types are selected again after the
                                                      ' option changes. Generation then fails with the
                                                      ' critique for payroll 0101.
                                                      x.cmdSelTodos.PerformClick()
                                                  End Sub)
            Assert.Equal({"Crítica: Código de folha MANAD incorreto (Folha: 0101)!"}, d.Vistas)
            ' Option 2 shows each payroll with TIPOFOLHA's tflIdFolha3, '6' in the constructor.
            ' The list is selected again before generating once more.
            f.opCodFolManad(2).Value = True
            Assert.Equal("01.01 - MENSAL (Tp: 6)", f.lstTpFol.List(0))
            f.cmdSelTodos.PerformClick()
            f.cmdGeraArquivo.PerformClick()
            ' Returning to the first criterion turns the framing options back on.
            f.opCrIdent(0).Value = True
            Assert.True(f.frEnqFol.Enabled And f.opEnqFol(0).Value And f.chkPagtoAnterior.Enabled)
            f.Close()
        End Using
        ' Field 2 of every K250 and K300 line is the code 6 shown in the list.
        Assert.All(Linhas().Where(Function(x) x.StartsWith("K250") Or x.StartsWith("K300")), Sub(x) Assert.Equal("6", x.Split("|"c)(2)))
    End Sub

    ' Version 1.0.0.2/1.0.0.3: only one of the ways of suffixing the rubric codes may be ticked; with two, nothing is
    ' generated.
    <Fact>
    Public Sub Versao1002RecusaDuasFormasDeConcatenarARubrica()
        Using d As New Dialogos
            Dim f = Gera(d, 1, Sub(x)
                                   x.chkRubricaMDO.Value = 1
                                   x.chkRubricaTpPessoa.Value = 1
                               End Sub)
            Assert.Equal({"Crítica: Somente uma das formas de concatenação da rubrica pode ser selecionado!"}, d.Vistas)
            Assert.False(File.Exists(Arq))
            f.Close()
        End Using
    End Sub

    ' Version 1.0.0.2/1.0.0.3, MANAD payroll codes "Manual": each payroll clicked in the list in turn takes the code
    ' typed for it (Enter), and its records carry that code (BRUNO's payroll moved to a second type, 03.03).
    <Fact>
    Public Sub Versao1002CodigoManualDeCadaFolhaClicada()
        ' BRUNO's header and details are moved to a second payroll type, 0303, so that the list
        ' holds two payrolls that can take different codes.
        Executa("INSERT INTO TIPOFOLHA (tflCodEmpresa, tflCodFolha, tflTipoFolha, tflDenominRotina) VALUES ('901', '0303', 0, 'FÉRIAS')",
                "UPDATE FICHAFINANC_HEADER SET fihTipoFolhaSecund = '0303' WHERE fihCodPessoa = 90102",
                "UPDATE FICHAFINANC_DETALHE SET finTipoFolhaSecund = '0303' WHERE finCodPessoa = 90102")
        ' Binding flags that reach Control's protected OnMouseDown and OnMouseUp, used to click
        ' the list the way a mouse does.
        Const Oculto = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Using d As New Dialogos
            Dim f = Gera(d, 1, Sub(x)
                                   x.SSTab1.Tab = 0
                                   x.opCodFolManad(1).Value = True
                                   For i = 0 To 1
                                       ' The click lands at the centre of item i's rectangle,
                                       ' which makes that payroll the current one for txCodManad.
                                       Dim r = x.lstTpFol.GetItemRectangle(i)
                                       For Each m In {"OnMouseDown", "OnMouseUp"}
                                           GetType(Control).GetMethod(m, Oculto).Invoke(x.lstTpFol, {New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)})
                                       Next
                                       ' The typed code is committed with Enter and shows in the
                                       ' list as "(Tp: n)".
                                       x.txCodManad.Text = {"1", "3"}(i)
                                       TeclaEnter(x.txCodManad)
                                   Next
                                   Assert.Equal({"01.01 - MENSAL (Tp: 1)", "03.03 - FÉRIAS (Tp: 3)"}, {x.lstTpFol.List(0), x.lstTpFol.List(1)})
                               End Sub)
            Assert.Empty(d.Vistas)
            f.Close()
        End Using
        ' Field 2 is the payroll code and field 4 the person. Distinct reduces the K250 and K300
        ' lines to one pair per payroll: 1 for ANA's 01.01 and 3 for BRUNO's 03.03.
        Assert.Equal({"1|90101", "3|90102"}, Linhas().Where(Function(x) x.StartsWith("K250") Or x.StartsWith("K300")).Select(Function(x) x.Split("|"c)(2) & "|" & x.Split("|"c)(4)).Distinct())
    End Sub
End Class
