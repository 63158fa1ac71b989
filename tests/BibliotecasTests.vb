Imports RotAnu.CR77Lib
Imports RotAnu.CR77LibLogin

' Issue 5: the company libraries' stand-ins as the program's own code uses them.
Public Class BibliotecasTests
    Implements IDisposable

    Public Sub New()
        Sessao.Inicia()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Executa("DELETE FROM DIRF_DETALHE WHERE drfCodEmpresa = '901'", "DELETE FROM COMPR_REND_PAGOS WHERE cprCodEmpresa = '901'")
    End Sub

    ' CRSql80: o77DirfDetalhe.Salva writes its row in the marker language ($[text], %integer, #decimal, @date);
    ' CR_Traduz's SQL runs on PostgreSQL with each value as given. A date that is no date stops the translation
    ' with message 1019 and nothing is written.
    <Fact>
    Public Sub CR_TraduzTraduzOsMarcadoresDoDetalheDaDirf()
        Using d As New Dialogos
            Dim o As New o77DirfDetalhe With {.BDConexao = HSIS.BDConexao, .BDClasse = HSIS.BDClasse, .CodEmpresa = "901", .NroFilial = 1,
                .CodRetencao = "0561", .Identificacao = "52998224725", .NomeBenef = "JOÃO D'ÁVILA", .TpDet = 2, .NrOcr = 1,
                .DepDtNascto = #3/15/2010#, .RTPA01 = 1234.56, .RTPA13 = -0.5}
            o.TotalSet = False
            Assert.False(o.BuscaChave())
            o.Salva(1)
            Assert.Equal(0, o.Retorno)
            Assert.Equal("JOÃO D'ÁVILA|2|2010-03-15|1234.56|-0.5|0", Valor("SELECT drfNomeBenef || '|' || drfTpDet || '|' || drfDepDtNascto || '|' ||" &
                " drfRTPA01 || '|' || drfRTPA13 || '|' || drfRTPA02 FROM DIRF_DETALHE WHERE drfCodEmpresa = '901'"))
            o.NrOcr = 2
            o.DepDtNascto = "31/02/2010"
            Assert.False(o.BuscaChave())
            o.Salva(1)
            Assert.Equal(1L, Valor("SELECT COUNT(*) FROM DIRF_DETALHE WHERE drfCodEmpresa = '901'"))
            Assert.StartsWith("Método: Salva: Erro nº 1019" & vbNewLine & "Data inválida: 31/02/2010", Assert.Single(d.Vistas))
        End Using
    End Sub

    ' CRLib80 on the values the jobs pass: oCompRendPagos writes a name with a quote (CR_fCheckTexto) and amounts
    ' as pt-BR text of a Double (CR_DesformatVlr), and reads them back (CR_fFormataValor); CR_FormatData turns the
    ' jobs' dates (a Date, its pt-BR text, a date read from the database; an empty one is NULL) into PostgreSQL dates.
    <Fact>
    Public Sub ValoresEDatasDosJobsViramLiteraisSQL()
        Dim o As New oCompRendPagos With {.BD = HSIS.BDConexao, .TipoBanco = HSIS.BDClasse, .CodEmpresa = "901", .NroFilial = 1, .CodRetencao = "0561",
            .CPF = "52998224725", .NomeBenef = "JOÃO D'ÁVILA", .CodGrupo = 3, .CodSubGrupo = 1, .VALOR = 1234567.89, .DedDep = 189.59}
        o.Salva()
        Assert.Equal(0, o.Retorno)
        Assert.Equal(1234567.89D, Valor("SELECT cprValor FROM COMPR_REND_PAGOS WHERE cprCodEmpresa = '901'"))
        o.NomeBenef = "" : o.VALOR = 0
        o.MontaSet()
        Assert.Equal({"JOÃO D'ÁVILA", "1234567,89", "189,59"}, {o.NomeBenef, CStr(o.VALOR), CStr(o.DedDep)})

        Dim dia = #12/31/2018#, lido = Valor("SELECT DATE '2018-02-01'")
        Dim rs = HSIS.BDConexao.Execute("SELECT " & oLib.CR_FormatData(dia, HSIS.BDClasse) & "::date, " & oLib.CR_FormatData(CStr(dia), HSIS.BDClasse) &
            "::date, " & oLib.CR_FormatData(lido, HSIS.BDClasse) & "::date, " & oLib.CR_FormatDataEdit("", HSIS.BDClasse, "") & "::date")
        Assert.Equal({dia, dia, #2/1/2018#, DBNull.Value}, {rs.Fields(0).Value, rs.Fields(1).Value, rs.Fields(2).Value, rs.Fields(3).Value})
    End Sub

    ' CRLibFAD80: a module option read from SIS_OPCAO_MODULO steers the program: with the multi-station option 9/11
    ' on, CR_f77GetIDEstacao takes the station from the user's name (OPER: 10234) and leaves the station table alone.
    <Fact>
    Public Sub OpcaoDoModuloLidaDaTabela()
        Executa("INSERT INTO SIS_OPCAO_MODULO (cfgNroModulo, cfgNroOpcao, cfgValorString) VALUES (9, 11, '1')")
        Try
            Assert.Equal(10234S, CR_f77GetIDEstacao("OPER", "ESTACAO-Z"))
            Assert.Equal(0L, Valor("SELECT COUNT(*) FROM SIS_ESTACAO_TRABALHO WHERE NomeEstacao = 'ESTACAO-Z'"))
        Finally
            Executa("DELETE FROM SIS_OPCAO_MODULO WHERE cfgNroModulo = 9 AND cfgNroOpcao = 11")
        End Try
    End Sub

    ' CRLgnMgr80 and CRSegMgr80: CR_f77Login signs in a user of SIS_USUARIO with the union of its profiles'
    ' privileges in the module; CR_f76ChecaUsrPriv grants what that holds and denies the rest with message 470. An
    ' inactive user is refused.
    <Fact>
    Public Sub LoginComPrivilegiosDosPerfisEUsuarioInativoRecusado()
        Executa("INSERT INTO SIS_USUARIO (Codigo, Situacao, usrNvlAcesso) VALUES ('OPER', 0, 1), ('INATIVO', 1, 0)",
                "INSERT INTO SIS_USUARIO_PERFIL VALUES ('OPER', 'P1'), ('OPER', 'P2')",
                "INSERT INTO SIS_PERFIL_MODULO VALUES ('P1', 13, '1100'), ('P2', 13, '0001'), ('P2', 9, '1111')")
        Try
            Using d As New Dialogos
                HConexLoginAtivo.UserID = "OPER"
                Assert.True(CR_f77Login(False, False, ""))
                Assert.Equal({"OPER", "1", "Operador", "1101"}, {HSIS.UsrNome, CStr(HSIS.UsrNivel), HSIS.UsrNomeNivel, HSIS.UsrPrivilegioNivel})
                Assert.True(CR_f76ChecaUsrPriv(HSIS.UsrPrivilegioNivel, CRSegMgr80.crEnumPrivilegios.PRIV_EXCLUSAO))
                Assert.False(CR_f76ChecaUsrPriv(HSIS.UsrPrivilegioNivel, CRSegMgr80.crEnumPrivilegios.PRIV_ALTERACAO))
                HConexLoginAtivo.UserID = "INATIVO"
                Assert.False(CR_f77Login(False, False, ""))
                Assert.Equal({"Alteração: Usuário sem privilégio para esta operação."}, d.Vistas)
            End Using
        Finally
            Executa("DELETE FROM SIS_USUARIO WHERE Codigo IN ('OPER', 'INATIVO')", "DELETE FROM SIS_USUARIO_PERFIL WHERE CodUsuario = 'OPER'",
                    "DELETE FROM SIS_PERFIL_MODULO WHERE CodPerfil IN ('P1', 'P2')")
            HConexLoginAtivo.UserID = Sessao.Usuario
            Assert.True(CR_f77Login(False, False, ""))
        End Try
    End Sub

    ' CRAudit80: leaving without confirmation (CR_f76ConfirmaEncerramento) writes the audit row under user "@@" and
    ' company "000", with the session's module and station.
    <Fact>
    Public Sub SaidaSemConfirmacaoGravaSuaLinhaDeAuditoria()
        Executa("DELETE FROM SIS_AUDITORIA WHERE CodUsuario = '@@'")
        Try
            Assert.False(CR_f76ConfirmaEncerramento())
            Assert.Equal("000 13 1 $$Saída Rotinas Anuais/Especiais 1", Valor("SELECT CodEmpresa || ' ' || NroModulo || ' ' || NroEstacao || ' ' || Texto || ' ' ||" &
                " COUNT(*) OVER () FROM SIS_AUDITORIA WHERE CodUsuario = '@@' AND DataHora > CURRENT_TIMESTAMP - INTERVAL '1 minute'"))
        Finally
            Executa("DELETE FROM SIS_AUDITORIA WHERE CodUsuario = '@@'")
            oAudit.CR_aUserID = Nothing ' (the signed-in user's again, as in the session before)
        End Try
    End Sub

    ' CRLicMgr80: the licence check refuses with its message (never by raising error 1052) whatever the database
    ' holds: here people registered, which it counts, and a sign-in through the login-active option 9/12.
    <Fact>
    Public Sub VerificacaoDeLicencaRecusaComPessoasCadastradasELoginAtivo()
        Executa("INSERT INTO SIS_OPCAO_MODULO (cfgNroModulo, cfgNroOpcao, cfgValorString) VALUES (9, 12, '1')",
                "INSERT INTO MATRICULA_EXTERNA (mteCodPessoa, mteCodEmpresa, mteUltSituacao, mteCandidato) VALUES (90901, '901', '1', 0), (90902, '901', '1', 0), (90903, '901', '3', 0)")
        Try
            Using d As New Dialogos
                Assert.True(CR_f77Login(False, False, Sessao.Usuario))
                Assert.False(CR_f77VerificaLicenca(0, 0))
                Assert.Equal(2, HSIS.NroPessoasCadastradas)
                Assert.Equal({"Licença de Uso: Módulo não liberado pela licença de uso."}, d.Vistas)
            End Using
        Finally
            Executa("DELETE FROM SIS_OPCAO_MODULO WHERE cfgNroModulo = 9 AND cfgNroOpcao = 12", "DELETE FROM MATRICULA_EXTERNA WHERE mteCodPessoa IN (90901, 90902, 90903)",
                    "DELETE FROM SIS_ESTACAO_TRABALHO WHERE NomeEstacao = '" & HSIS.NomeEstacao & "'")
            Assert.True(CR_f77Login(False, False, ""))
        End Try
    End Sub

    ' The installation parameters are read at company start even when the first one has no content: the others
    ' still apply (here rubrics shared under company "000").
    <Fact>
    Public Sub ParametrosDeInstalacaoComOPrimeiroSemConteudo()
        Executa("UPDATE PARAMETRO_INSTALACAO SET parInsConteudoParam = NULL WHERE parInsNroSequencial = 1",
                "UPDATE PARAMETRO_INSTALACAO SET parInsConteudoParam = '1' WHERE parInsNroSequencial = 7")
        Try
            Using d As New Dialogos
                Assert.True(CR_f76LeParamInicializacao())
                Assert.Equal("000", P_EmpRubrica)
                Assert.Empty(d.Vistas)
            End Using
        Finally
            Executa("UPDATE PARAMETRO_INSTALACAO SET parInsConteudoParam = '0' WHERE parInsNroSequencial IN (1, 7)")
            CR_f76LeParamInicializacao()
        End Try
        Assert.Equal(Sessao.Empresa, P_EmpRubrica)
    End Sub

    ' The start's settings: without the settings file (error 1005) CR_f77BuscaConfiguracao shows its message and
    ' fails, so the start stops there.
    <Fact>
    Public Sub ConfiguracaoSemArquivoDeConfiguracaoFalha()
        Dim arq = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CRCfg80.ini")
        Dim tipo = GetType(CRCfgMgr80.CRGerenciadorConfiguracao)
        Dim cache = tipo.Assembly.GetType(tipo.Namespace & ".Configuracao").GetField("mValores", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim lidos = cache.GetValue(Nothing)
        File.Move(arq, arq & ".fora")
        cache.SetValue(Nothing, Nothing)
        Try
            Using d As New Dialogos
                Assert.False(CR77LibConfig.CR_f77BuscaConfiguracao())
                Assert.Single(d.Vistas)
            End Using
        Finally
            File.Move(arq & ".fora", arq)
            cache.SetValue(Nothing, lidos)
        End Try
    End Sub

    ' Training look-ups: the supplier's name is that of the provider asked for, and a concept asked for without a
    ' category is found in any category.
    <Fact>
    Public Sub BuscasDeTreinamentoPeloCodigoPedido()
        Executa("CREATE TEMP TABLE TRN_FORNECEDOR (frnCodEmpresa VARCHAR, frnCodPrestador VARCHAR, frnRazaoSocial VARCHAR)",
                "INSERT INTO TRN_FORNECEDOR VALUES ('" & P_EmpPrest & "', 'F1', 'PRIMEIRO'), ('" & P_EmpPrest & "', 'F2', 'SEGUNDO')",
                "CREATE TEMP TABLE TRN_CONCEITO (conCodConceito VARCHAR, conCategoria SMALLINT, conDenominacao VARCHAR)",
                "INSERT INTO TRN_CONCEITO VALUES ('A', 2, 'ÓTIMO')")
        Try
            Using d As New Dialogos
                Assert.Equal({"SEGUNDO", "PRIMEIRO"}, {f77BuscaTRNFornecedorExternoDenom("F2"), f77BuscaTRNFornecedorExternoDenom("F1")})
                Assert.Equal({"ÓTIMO", "ÓTIMO", ""}, {CR_TRN_fGetConceito("A"), CR_TRN_fGetConceito("A", 2), CR_TRN_fGetConceito("A", 0)})
                Assert.Empty(d.Vistas)
            End Using
        Finally
            Executa("DROP TABLE TRN_FORNECEDOR", "DROP TABLE TRN_CONCEITO")
        End Try
    End Sub

End Class
