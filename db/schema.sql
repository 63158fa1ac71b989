-- RotAnu database schema (PostgreSQL), loaded with: psql -d rotanu -f db/schema.sql
-- Tables and columns that the program's own SQL names; types as that SQL uses them.

-- Start-up, sign-in and the main window
CREATE TABLE PARAMETRO_INSTALACAO (parInsNroSequencial INTEGER, parInsNomeParametro VARCHAR, parInsConteudoParam VARCHAR);
CREATE TABLE PARAMETRO_GLOBAL (parGloNroSequencial INTEGER, parGloConteudoParam VARCHAR);
CREATE TABLE EMPRESA (
    empCodEmpresa VARCHAR, empRazaoSocial VARCHAR, empReserva VARCHAR, empNroLicenca VARCHAR, empChave VARCHAR,
    empTipoEmpresa VARCHAR, empNroEstacoes INTEGER);
CREATE TABLE FILIAL (
    filNroFilial INTEGER, filCodEmpresa VARCHAR, filNomeFilial VARCHAR, filHabilitado INTEGER,
    filCGCCompleto VARCHAR, filCPFNumero VARCHAR, filCodTipoLogradouro VARCHAR, filEndRua VARCHAR,
    filEndNumero VARCHAR, filEndComplem VARCHAR, filEndBairro VARCHAR, filEndCEP VARCHAR, filEndCidade VARCHAR,
    filEndEstado VARCHAR, filTelefone VARCHAR, filFax VARCHAR, filCodMunIBGE VARCHAR, filCEINumero VARCHAR,
    filCAEPFNumero VARCHAR, filInscrEstadual VARCHAR, filInscrMunicipal VARCHAR);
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

-- Payroll results, people and the tables the jobs read
CREATE TABLE FICHAFINANC_HEADER (
    fihCodEmpresa VARCHAR, fihTipoPessoa VARCHAR, fihTipoFolhaSecund VARCHAR, fihCodPessoa INTEGER,
    fihDataPagto DATE, fihDataCompet INTEGER, fihTipoFolha VARCHAR, fihDtInicVigencia DATE, fihCaracFolha INTEGER,
    fihNroFilial INTEGER, fihNroMatrExterno INTEGER, fihCodGRPS INTEGER, fihCodCargo VARCHAR, fihSalario NUMERIC,
    fihCodLotacao VARCHAR, fihDepIRRF INTEGER, fihCodAgrupMatr VARCHAR, fihCodSindicato VARCHAR,
    fihCodHorario VARCHAR, fihHorasDia NUMERIC, fihTipoSalario VARCHAR, fihDepSalFamilia INTEGER,
    fihDtFimVigencia DATE, fihCodMaoObra VARCHAR, fihCodRecebimento VARCHAR);
CREATE TABLE FICHAFINANC_DETALHE (
    finValorMonetario NUMERIC, finCodPessoa INTEGER, finDataCompet INTEGER, finTipoFolha VARCHAR,
    finTipoFolhaSecund VARCHAR, finDtInicVigencia DATE, finCaracFolha INTEGER, finCodigoRubrica INTEGER,
    finValorReferencia NUMERIC);
CREATE TABLE FICHAFINANC_DETALHE_BENEF (
    finCodFornecedor VARCHAR, finBenefCPFTitular VARCHAR, finBenefCPF VARCHAR, finBenefDataNascimento DATE,
    finCodPessoa INTEGER, finNroDependente INTEGER, finValorMonetario NUMERIC, finVlrCoparticipacao NUMERIC,
    finDataCompet INTEGER, finTipoFolha VARCHAR, finTipoFolhaSecund VARCHAR, finDtInicVigencia DATE,
    finCaracFolha INTEGER, finDataPagto DATE, finCodigoRubrica INTEGER);
CREATE TABLE FICHAFINANC_DETALHE_BENEF_CORE (
    finTpInscrPrest INTEGER, finNrInscrPrest VARCHAR, finNomePrest VARCHAR, finVlrReembAnoAtu NUMERIC,
    finVlrReembAnoAnt NUMERIC, finCodPessoa INTEGER, finNroDependente INTEGER, finDataCompet INTEGER,
    finTipoFolha VARCHAR, finTipoFolhaSecund VARCHAR, finDtInicVigencia DATE, finCaracFolha INTEGER,
    finCodigoRubrica INTEGER, finTpEvento INTEGER);
CREATE TABLE RUBRICA (
    rubCodigoRubrica INTEGER, rubDenominacao VARCHAR, rubCodEmpresa VARCHAR, rubHabilitada INTEGER, rubTipo VARCHAR);
CREATE TABLE RUBRICA_FIXA (
    rfxCodEmpresa VARCHAR, rfxCodigoRubrica INTEGER, rfxDtInicioVigencia DATE, rfxHabilitado VARCHAR,
    rfxValor NUMERIC);
CREATE TABLE GRUPO (grpCodGrupo INTEGER, grpDenominacao VARCHAR, grpCodEmpresa VARCHAR);
CREATE TABLE GRUPAMENTO (
    gsgCodEmpresa VARCHAR, gsgCodGrupo INTEGER, gsgCodSubGrupo INTEGER, gsgCodGrupamento VARCHAR,
    gsgDenomGrupamento VARCHAR, gsgReserva VARCHAR);
CREATE TABLE GRUPAMENTO_RUBRICA (
    grrCodSubGrupo INTEGER, grrFatorMultipl NUMERIC, grrFatorDivisao NUMERIC, grrCodEmpresa VARCHAR,
    grrCodGrupo INTEGER, grrCodigoRubrica INTEGER);
CREATE TABLE BASE (
    basCodEmpresa VARCHAR, basCodigoRubricaBase INTEGER, basCodigoRubricaIncid INTEGER, basOperacao INTEGER,
    basFatorMultipl NUMERIC);
CREATE TABLE TIPOFOLHA (
    tflCodFolha VARCHAR, tflCodEmpresa VARCHAR, tflESTpFolhaESocial INTEGER, tflTipoFolha INTEGER,
    tflDenominRotina VARCHAR, tflIdFolha3 VARCHAR);
CREATE TABLE TIPO_PESSOA (
    tppCodTipoPessoa VARCHAR, tppCodRetencao VARCHAR, tppTipoFisJur INTEGER, tppPesFisCadastro INTEGER,
    tppDenominacao VARCHAR);
CREATE TABLE PESSOA_PESS (pesCodPessoa INTEGER, pesTipoPessoa VARCHAR, pesMatrExterna INTEGER, pesNomeExtenso VARCHAR);
CREATE TABLE PESSOA_FISICA (
    pfiCodPessoa INTEGER, pfiCPFNumeroDigito VARCHAR, pfiPISNumeroDigito VARCHAR, pfiDataNascim DATE,
    pfiGrauInstrucao VARCHAR, pfiCTPSNumero VARCHAR, pfiCTPSSerie VARCHAR, pfiCTPSEstado VARCHAR,
    pfiNaturalizado VARCHAR, pfiDtChegada DATE, pfiNacionalidade VARCHAR, pfiDeficFisico INTEGER,
    pfiTipoDeficiencia VARCHAR, pfiSexo INTEGER);
CREATE TABLE PESSOA_JURIDICA (pjuCodPessoa INTEGER, pjuCGCCompleto VARCHAR);
CREATE TABLE PESSOA_FUNC (pfuCodPessoa INTEGER, pfuDtInicioContrato DATE, pfuCategTrab VARCHAR, pfuOcorrencia VARCHAR);
CREATE TABLE PESSOA_FIS_FUNC (
    pffCodPessoa INTEGER, pffRAISPartcipa INTEGER, pffDtRescisao DATE, pffCodHorario VARCHAR,
    pffRAISTpSalario VARCHAR, pffRAISTpVinculo VARCHAR, pffFGTSDtOpcao DATE, pffRAISComissao INTEGER,
    pffRAISMesAdt13Sal INTEGER, pffRAISMes13Sal INTEGER, pffRAISNroMeses INTEGER, pffValorSalario NUMERIC,
    pffRAISTpAdmissao VARCHAR, pffRAISCausaResc VARCHAR, pffCodCargo VARCHAR, pffRacaCor VARCHAR,
    pffESTpRegimeJor VARCHAR);
CREATE TABLE MATRICULA_EXTERNA (
    mteCodPessoa INTEGER, mteUltSituacao VARCHAR, mteCodEmpresa VARCHAR, mteNroFilial INTEGER,
    mteNroMatrExterno INTEGER, mteNomeExtenso VARCHAR);
CREATE TABLE DEPENDENTE (
    depCodPessoa INTEGER, depBenefPenJudic INTEGER, depNroDepend INTEGER, depTipoDepend VARCHAR, depIdDep1 INTEGER,
    depCPFNumeroDigito VARCHAR, depNomeDepend VARCHAR, depDataNascDep DATE);
CREATE TABLE TIPO_DEPEND (tdpTipoDepDIRF VARCHAR, tdpTipoDepend VARCHAR);
CREATE TABLE PRESTADOR_BENEFICIO (
    prsCGCCompleto VARCHAR, prsCodPrestador VARCHAR, prsCodEmpresa VARCHAR, prsRazaoSocial VARCHAR,
    prsRegistroANS VARCHAR);
CREATE TABLE EMPRESA_DESCRITOR (dcrCodEmpresa VARCHAR, dcrCodEmpPrest VARCHAR, dcrCodEmpCargo VARCHAR);
CREATE TABLE CES_CARGO (CodCargo VARCHAR, CodEmpresa VARCHAR, Denominacao VARCHAR, CodCBO VARCHAR, CodCBO2002 VARCHAR);
CREATE TABLE LOTACAO (lotCodLotacao VARCHAR, lotCodEmpresa VARCHAR, lotDenominacao VARCHAR);
CREATE TABLE HIST_LOTACAO (hltDataEntrada DATE, hltCodLotacao VARCHAR, hltCodPessoa INTEGER);
CREATE TABLE MAPA_CUSTO (mapCodCentroCusto VARCHAR, mapCodEmpresa VARCHAR, mapCodLotacao VARCHAR);
CREATE TABLE MAPA_CUSTOALT (mapCodCentroCusto VARCHAR, mapCodEmpresa VARCHAR, mapCodLotacao VARCHAR);
CREATE TABLE HIST_AFASTAMENTO (
    hafTipoAfastamento VARCHAR, hafCodPessoa INTEGER, hafDataInicioAfast DATE, hafDataRetorno DATE,
    hafCodAfastRais VARCHAR);
CREATE TABLE TIPO_AFASTAMENTO (tafTipoAfastamento VARCHAR, tafAfetaRais INTEGER);
CREATE TABLE HIST_MOVIMENTACAO (
    hmvCodPessoa INTEGER, hmvCodEmpresa VARCHAR, hmvDataMovimentacao DATE, hmvTipoMovimentacao VARCHAR,
    hmvNroFilial INTEGER, hmvCodMovimRAIS VARCHAR);
CREATE TABLE HIST_COD_GFIP (hcgCodPessoa INTEGER, hcgDataCodigo DATE, hcgOcorrencia VARCHAR, hcgCategTrab VARCHAR);
CREATE TABLE SELECAO_RESCISAO (
    rscCodPessoa INTEGER, rscDataRescisao DATE, rscAvisoIndenizado INTEGER, rscNroDiasAviso INTEGER);
CREATE TABLE RGL_HISTORICO_SALARIAL (CodPessoa INTEGER, DataAlteracao DATE, ValorSalario NUMERIC);
CREATE TABLE RGL_HORARIO (CodHorario VARCHAR, CodEmpresa VARCHAR, CodGrupo VARCHAR, TipoJornada INTEGER);
CREATE TABLE RGL_GRUPO (ESTpRegimeJor VARCHAR, CodEmpresa VARCHAR, CodGrupo VARCHAR);
CREATE TABLE RGL_GRUPO_HORARIO (CodEmpresa VARCHAR, CodGrupo VARCHAR, CHSemanal NUMERIC);
CREATE TABLE TABELA (vlrValor VARCHAR, vlrNumTabela INTEGER, vlrCodLiteral INTEGER);
CREATE TABLE TABELA_VALOR (vlrNumTabela INTEGER, vlrCodValor VARCHAR);
CREATE TABLE GPRS (
    grpCodEmpresa VARCHAR, grpCodGrps INTEGER, grpDenominacao VARCHAR, grpTipoRecolhimento VARCHAR,
    grpRazaoSocialTomador VARCHAR, grpTipoEmpresaTomador VARCHAR, grpCodCgcTomador VARCHAR, grpCodCeiTomador VARCHAR,
    grpTipoRecolhCei VARCHAR, grpCodCeiRecolhCei VARCHAR, grpCodRecolhimento VARCHAR, grpEndRuaCEI VARCHAR,
    grpEndNumeroCEI VARCHAR, grpEndComplemCEI VARCHAR, grpEndBairroCEI VARCHAR, grpEndCEPCEI VARCHAR,
    grpCodMunIBGE VARCHAR, grpEndCidadeCEI VARCHAR, grpEndEstadoCEI VARCHAR, grpTelefoneCEI VARCHAR);
CREATE TABLE PARAMETRO_GRPS (
    parGrpCodEmpresa VARCHAR, parGrpCodGRPS INTEGER, parGrpNroSequencial INTEGER, parGrpConteudoParametro VARCHAR);
CREATE TABLE SINDICATO (sinCodSindicato VARCHAR, sinCGCCompleto VARCHAR);
CREATE TABLE BANCO_AGENCIA (bcoCodBancoAgencia VARCHAR, bcoCodBanco VARCHAR);
CREATE TABLE CAMPO_USUARIO (
    cusCodPessoa INTEGER, cusUsuNroSeql INTEGER, cusString VARCHAR, cusData DATE, cusValorInt INTEGER,
    cusValorDbl NUMERIC);
CREATE TABLE SIS_PERFIL_FILIAL (CodEmpresa VARCHAR, NroFilial INTEGER, CodPerfil VARCHAR);
CREATE TABLE TIPO_PLANO (
    tplCodPlanoContas VARCHAR, tplDenominacao VARCHAR, tplCodEmpresa VARCHAR, tplHabilitado INTEGER);
CREATE TABLE CONTA_ESTRUTURA (
    cstCodContaEstrutMestra VARCHAR, cstCodEmpresa VARCHAR, cstCodPlanoContas VARCHAR, cstReserva VARCHAR,
    cstCaractOrganiz INTEGER, cstIdCaracFuncTipoSalar INTEGER, cstIdCaracFuncCodReceb INTEGER,
    cstIdCaracFuncTipoPessoa INTEGER, cstIdCaracFuncCodMaoObra INTEGER);
CREATE TABLE CONTA_CONTABIL (
    ccoCodEmpresa VARCHAR, ccoCodPlanoContas VARCHAR, ccoCodContaEstrutMestra VARCHAR, ccoCaracOrgEmpresa VARCHAR,
    ccoCaracOrgFilial INTEGER, ccoCaracOrgCentroCusto VARCHAR, ccoCaracFuncTipoSalar VARCHAR,
    ccoCaracFuncCodReceb VARCHAR, ccoCaracFuncTipoPessoa VARCHAR, ccoCaracFuncCodMaoObra VARCHAR,
    ccoCodContabilExportado VARCHAR, ccoCodContabilManad VARCHAR);
CREATE TABLE GRUPAMENTO_CONTABILIZACAO (
    gcoCodEmpresa VARCHAR, gcoCodGrupo INTEGER, gcoCodSubGrupo INTEGER, gcoCodPlanoContas VARCHAR,
    gcoCodContaEstrutMestra VARCHAR);

-- Code tables (characteristics): looked up by code in cadCodDetAssunto; the pick list shows the
-- first two columns of the bare tables, code and description.
CREATE TABLE CDRETIR (cadCodDetAssunto VARCHAR, cadDenominacao VARCHAR);
CREATE TABLE ESTADO (cadCodDetAssunto VARCHAR, cadDenominacao VARCHAR);
CREATE TABLE RACACOR (cadCodDetAssunto VARCHAR, cadDenominacao VARCHAR);
CREATE TABLE CODRECEB (cadCodDetAssunto VARCHAR);
CREATE TABLE MAOOBRA (cadCodDetAssunto VARCHAR);
CREATE TABLE TPLOGRAD (cadCodDetAssunto VARCHAR, cadCodRAIS VARCHAR);
CREATE TABLE GRAUINST (cadCodDetAssunto VARCHAR, cadCodRAIS VARCHAR);
CREATE TABLE MOVRAIS (cadCodDetAssunto VARCHAR, cadCodRAIS VARCHAR);
CREATE TABLE RACAURES (cadCodDetAssunto VARCHAR, cadCodRAIS VARCHAR);
CREATE TABLE TPADRAIS (cadCodDetAssunto VARCHAR, cadCodRAIS VARCHAR);
CREATE TABLE TPDEFIC (cadCodDetAssunto VARCHAR, cadCodRAIS VARCHAR);
CREATE TABLE TPSLRAIS (cadCodDetAssunto VARCHAR, cadCodRAIS VARCHAR);
CREATE TABLE VINCRAIS (cadCodDetAssunto VARCHAR, cadCodRAIS VARCHAR);

