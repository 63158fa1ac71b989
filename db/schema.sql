-- RotAnu database schema (PostgreSQL), loaded with: psql -d rotanu -f db/schema.sql
-- Tables and columns that the program's own SQL names; types as that SQL uses them.

-- Start-up, sign-in and the main window
CREATE TABLE PARAMETRO_INSTALACAO (parInsNroSequencial INTEGER, parInsNomeParametro VARCHAR, parInsConteudoParam VARCHAR);
CREATE TABLE PARAMETRO_GLOBAL (parGloNroSequencial INTEGER, parGloConteudoParam VARCHAR);
CREATE TABLE EMPRESA (empCodEmpresa VARCHAR, empRazaoSocial VARCHAR, empReserva VARCHAR, empNroLicenca VARCHAR, empChave VARCHAR);
CREATE TABLE FILIAL (filNroFilial INTEGER);
CREATE TABLE SIS_USUARIO (Codigo VARCHAR, Situacao INTEGER, DataAcessoAnt DATE, HoraAcessoAnt VARCHAR, EstacaoAcessoAnt VARCHAR, TentativasSemSucessoAnt INTEGER);
CREATE TABLE SIS_ADMIN (UserID VARCHAR, DataAcessoAnt DATE, HoraAcessoAnt VARCHAR, EstacaoAcessoAnt VARCHAR, TentativasSemSucessoAnt INTEGER);
-- The code inserts into the next two without a column list: the order counts.
CREATE TABLE SIS_ESTACAO_TRABALHO (NomeEstacao VARCHAR, NroEstacao INTEGER);
CREATE TABLE SIS_USUARIO_ESTACAO (Codigo VARCHAR, Estacao VARCHAR, Modulo INTEGER);
CREATE TABLE SIS_VERSAO_PROGRAMA (vpgNomePrograma VARCHAR, vpgVersao VARCHAR, vpgTamanho INTEGER, vpgDataHora VARCHAR);
CREATE TABLE SIS_PERFIL (Codigo VARCHAR, Supervisor INTEGER);
CREATE TABLE SIS_PERFIL_EMPRESA (CodPerfil VARCHAR, CodEmpresa VARCHAR);
CREATE TABLE SIS_USUARIO_PERFIL (CodUsuario VARCHAR, CodPerfil VARCHAR);
CREATE TABLE SIS_PERFIL_RESTRICAO (CodPerfil VARCHAR, DiaSemana INTEGER, InicioRestricao VARCHAR, FimRestricao VARCHAR);
CREATE TABLE SIS_CONTROLE_SERVICO (Versao VARCHAR, NroServico INTEGER, DataExecucao DATE);
CREATE TABLE DB_VERSAO (dbvVersao VARCHAR, dbvDataGeracao DATE);
CREATE TABLE faucontip (ip VARCHAR, Maquina VARCHAR, Usuario VARCHAR);

-- Parameters and edit masks the library reads for every job
CREATE TABLE PARAMETRO_EMPRESA (parEmpCodEmpresa VARCHAR, parEmpNroSequencial INTEGER, parEmpConteudoParam VARCHAR);
CREATE TABLE PARAMETRO_FILIAL (parFilCodEmpresa VARCHAR, parFilNroFilial INTEGER, parFilNroSequencial INTEGER, parFilConteudoParam VARCHAR);
CREATE TABLE MASCARA_EDICAO (masNroCampo INTEGER, masCampoDesemp VARCHAR, masEdicaoFormat VARCHAR, masEdicaoMask VARCHAR);

-- company-library stand-ins
-- The user's access level (0: no restriction), as the program's SQL names it.
ALTER TABLE SIS_USUARIO ADD COLUMN IF NOT EXISTS usrNvlAcesso INTEGER DEFAULT 0;
-- Module options; profiles' modules with their privilege string (consult, include, alter,
-- delete); the branches, work units and person types profiles allow.
CREATE TABLE IF NOT EXISTS SIS_OPCAO_MODULO (cfgNroModulo INTEGER, cfgNroOpcao INTEGER, cfgTipo INTEGER, cfgValorString VARCHAR, cfgValorInt INTEGER, cfgValorDec NUMERIC, cfgValorData DATE);
CREATE TABLE IF NOT EXISTS SIS_PERFIL_MODULO (CodPerfil VARCHAR, NroModulo INTEGER, Privilegio VARCHAR);
CREATE TABLE IF NOT EXISTS SIS_PERFIL_FILIAL (CodPerfil VARCHAR, CodEmpresa VARCHAR, NroFilial INTEGER);
CREATE TABLE IF NOT EXISTS SIS_PERFIL_LOTACAO (CodPerfil VARCHAR, CodEmpresa VARCHAR, NroFilial INTEGER, CodLotacao VARCHAR);
CREATE TABLE IF NOT EXISTS SIS_PERFIL_TIPOPESSOA (CodPerfil VARCHAR, CodTipoPessoa VARCHAR);
-- A user's individual privilege on a resource of a module; the audit trail; customised programs
-- of a module; value bands.
CREATE TABLE SIS_USUARIO_RECURSO (CodUsuario VARCHAR, NroModulo INTEGER, CodRecurso VARCHAR, Privilegio VARCHAR);
CREATE TABLE SIS_AUDITORIA (DataHora TIMESTAMP, CodUsuario VARCHAR, CodEmpresa VARCHAR, NroModulo INTEGER, NroEstacao INTEGER, Texto VARCHAR);
CREATE TABLE SIS_CUSTOMIZACAO (NroModulo INTEGER, Identificacao VARCHAR, Titulo VARCHAR, Executavel VARCHAR, LinhaComando VARCHAR, Liberada INTEGER);
CREATE TABLE SIS_TABELA_FAIXA (CodTabela VARCHAR, DataVigencia DATE, ValorInicial NUMERIC, ValorFinal NUMERIC, Valor NUMERIC);
