Imports System.Net
Imports System.Runtime.InteropServices
Imports RotAnu.CR77Lib
Imports RotAnu.CR77LibLogin

' Issue 4: the program's own SQL through the ADODB stand-in on PostgreSQL.
Public Class BancoTests

    Public Sub New()
        Sessao.Inicia()
    End Sub

    ' CR_f77GetIDEstacao numbers a new station MAX + 1 (1 when the table is empty: MAX is NULL, read as DBNull),
    ' inserts it, and finds a known one again, reading its fields by names in another case than PostgreSQL's.
    <Fact>
    Public Sub EstacaoNovaRecebeONumeroSeguinteEAConhecidaOSeu()
        Executa("DELETE FROM SIS_ESTACAO_TRABALHO")
        Try
            Assert.Equal({1S, 2S, 1S}, {CR_f77GetIDEstacao(Sessao.Usuario, "ESTACAO-A"), CR_f77GetIDEstacao(Sessao.Usuario, "ESTACAO-B"),
                                         CR_f77GetIDEstacao(Sessao.Usuario, "ESTACAO-A")})
            Assert.Equal("ESTACAO-A 1,ESTACAO-B 2", Valor("SELECT string_agg(NomeEstacao || ' ' || NroEstacao, ',' ORDER BY 1) FROM SIS_ESTACAO_TRABALHO"))
        Finally
            Executa("DELETE FROM SIS_ESTACAO_TRABALHO")
        End Try
    End Sub

    ' o76ParametroInicializacao.Salva inserts through a Command with "?" parameters; the program's reading of the
    ' installation parameters (CR_f76LeParamInicializacao) finds the row: rubrics shared under company "000".
    <Fact>
    Public Sub ParametroGravadoPorComandoComParametrosELidoPeloPrograma()
        Executa("DELETE FROM PARAMETRO_INSTALACAO WHERE parInsNroSequencial = 7")
        Try
            Dim p As New o76ParametroInicializacao With {.NroParam = 7, .NomeParam = "Rubrica compartilhada", .Conteudo = "1"}
            p.Salva()
            Assert.Equal(0, p.Retorno)
            Assert.True(CR_f76LeParamInicializacao())
            Assert.Equal("000", P_EmpRubrica)
        Finally
            Executa("UPDATE PARAMETRO_INSTALACAO SET parInsConteudoParam = '0' WHERE parInsNroSequencial = 7")
            CR_f76LeParamInicializacao()
        End Try
        Assert.Equal(Sessao.Empresa, P_EmpRubrica)
    End Sub

    ' RollbackTrans undoes what the transaction wrote, after a statement failed inside it, and the connection goes on.
    <Fact>
    Public Sub RollbackTransDesfazOQueATransacaoGravou()
        Dim cn = HSIS.BDConexao
        cn.BeginTrans()
        cn.Execute("INSERT INTO SIS_AUDITORIA (CodUsuario, Texto) VALUES ('TESTE', 'transação desfeita')")
        Assert.ThrowsAny(Of Exception)(Function() cn.Execute("DELETE FROM TABELA_QUE_NAO_EXISTE"))
        cn.RollbackTrans()
        Assert.Equal(0L, Valor("SELECT COUNT(*) FROM SIS_AUDITORIA WHERE Texto = 'transação desfeita'"))
    End Sub

    ' Only the settings file's PostgreSQL connection opens (database kind 3, "POSTGRES"); the licence server's kind of
    ' connection string gets ADO's connection error (the number the main window's key fetch tests) and no network
    ' call: a listener at the address it names is never reached.
    <Fact>
    Public Sub SoAConexaoDoArquivoDeConfiguracaoAbre()
        Assert.Equal({"3", "POSTGRES", "1"}, {CStr(HSIS.BDClasse), HSIS.BDModelo, CStr(HSIS.BDConexao.State)})
        Dim escuta As New Sockets.TcpListener(IPAddress.Loopback, 0)
        escuta.Start()
        Try
            Dim cn As New ADODB.Connection With {.ConnectionString = "PROVIDER = MSDASQL;driver={SQL Server};database=LIC;server=127.0.0.1," &
                CType(escuta.LocalEndpoint, IPEndPoint).Port & ";uid=LIC;pwd=LIC;"}
            Assert.Equal(-2147467259, Assert.Throws(Of COMException)(Sub() cn.Open()).ErrorCode)
            Assert.Equal(0, cn.State)
            Threading.Thread.Sleep(200)
            Assert.False(escuta.Pending())
        Finally
            escuta.Stop()
        End Try
    End Sub

End Class
