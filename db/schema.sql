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
