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
CREATE TABLE SIS_USUARIO (Codigo VARCHAR, Situacao INTEGER, usrNvlAcesso INTEGER DEFAULT 0, DataAcessoAnt DATE, HoraAcessoAnt VARCHAR, EstacaoAcessoAnt VARCHAR, TentativasSemSucessoAnt INTEGER);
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
    fihDtFimVigencia DATE, fihCodMaoObra VARCHAR, fihCodRecebimento VARCHAR, fihNomeExtenso VARCHAR);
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
    mteNroMatrExterno INTEGER, mteNomeExtenso VARCHAR, mteCandidato INTEGER);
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
CREATE TABLE RGL_HISTORICO_SALARIAL (CodPessoa INTEGER, DataAlteracao DATE, ValorSalario NUMERIC, CodCargo VARCHAR, CodEmpresa VARCHAR);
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

-- Tables the jobs write
-- BENEF_EXT_*: fBenefExt saves them through oBenefExtHd and oBenefExtDt; the columns are the properties it
-- sets on them, named as the DIRF and income-statement SQL names them.
CREATE TABLE BENEF_EXT_HEADER (
    behCodEmpresa VARCHAR, behAnoRef INTEGER, behNroFilial INTEGER, behCodRetencao VARCHAR, behCodBenefExt INTEGER,
    behNomeBenef VARCHAR, behTipoPessoa INTEGER, behCPF VARCHAR, behCGC VARCHAR);
CREATE TABLE BENEF_EXT_DETALHE (
    bedCodEmpresa VARCHAR, bedAnoRef INTEGER, bedNroFilial INTEGER, bedCodRetencao VARCHAR, bedCodBenefExt INTEGER,
    bedMesRef INTEGER, bedCodigoRubrica INTEGER, bedValor NUMERIC);
CREATE TABLE DIRF (
    drfCodEmpresa VARCHAR, drfNroFilial INTEGER, drfCodRetencao VARCHAR, drfTipoPessoa INTEGER,
    drfIdentificacao VARCHAR, drfNomeBenef VARCHAR, drfRend01 NUMERIC, drfDed01 NUMERIC, drfDedDp01 NUMERIC,
    drfDedPrevOfic01 NUMERIC, drfDedPensaoAl01 NUMERIC, drfDedPrevPriv01 NUMERIC, drfIR01 NUMERIC, drfRend02 NUMERIC,
    drfDed02 NUMERIC, drfDedDp02 NUMERIC, drfDedPrevOfic02 NUMERIC, drfDedPensaoAl02 NUMERIC,
    drfDedPrevPriv02 NUMERIC, drfIR02 NUMERIC, drfRend03 NUMERIC, drfDed03 NUMERIC, drfDedDp03 NUMERIC,
    drfDedPrevOfic03 NUMERIC, drfDedPensaoAl03 NUMERIC, drfDedPrevPriv03 NUMERIC, drfIR03 NUMERIC, drfRend04 NUMERIC,
    drfDed04 NUMERIC, drfDedDp04 NUMERIC, drfDedPrevOfic04 NUMERIC, drfDedPensaoAl04 NUMERIC,
    drfDedPrevPriv04 NUMERIC, drfIR04 NUMERIC, drfRend05 NUMERIC, drfDed05 NUMERIC, drfDedDp05 NUMERIC,
    drfDedPrevOfic05 NUMERIC, drfDedPensaoAl05 NUMERIC, drfDedPrevPriv05 NUMERIC, drfIR05 NUMERIC, drfRend06 NUMERIC,
    drfDed06 NUMERIC, drfDedDp06 NUMERIC, drfDedPrevOfic06 NUMERIC, drfDedPensaoAl06 NUMERIC,
    drfDedPrevPriv06 NUMERIC, drfIR06 NUMERIC, drfRend07 NUMERIC, drfDed07 NUMERIC, drfDedDp07 NUMERIC,
    drfDedPrevOfic07 NUMERIC, drfDedPensaoAl07 NUMERIC, drfDedPrevPriv07 NUMERIC, drfIR07 NUMERIC, drfRend08 NUMERIC,
    drfDed08 NUMERIC, drfDedDp08 NUMERIC, drfDedPrevOfic08 NUMERIC, drfDedPensaoAl08 NUMERIC,
    drfDedPrevPriv08 NUMERIC, drfIR08 NUMERIC, drfRend09 NUMERIC, drfDed09 NUMERIC, drfDedDp09 NUMERIC,
    drfDedPrevOfic09 NUMERIC, drfDedPensaoAl09 NUMERIC, drfDedPrevPriv09 NUMERIC, drfIR09 NUMERIC, drfRend10 NUMERIC,
    drfDed10 NUMERIC, drfDedDp10 NUMERIC, drfDedPrevOfic10 NUMERIC, drfDedPensaoAl10 NUMERIC,
    drfDedPrevPriv10 NUMERIC, drfIR10 NUMERIC, drfRend11 NUMERIC, drfDed11 NUMERIC, drfDedDp11 NUMERIC,
    drfDedPrevOfic11 NUMERIC, drfDedPensaoAl11 NUMERIC, drfDedPrevPriv11 NUMERIC, drfIR11 NUMERIC, drfRend12 NUMERIC,
    drfDed12 NUMERIC, drfDedDp12 NUMERIC, drfDedPrevOfic12 NUMERIC, drfDedPensaoAl12 NUMERIC,
    drfDedPrevPriv12 NUMERIC, drfIR12 NUMERIC, drfRend13 NUMERIC, drfDed13 NUMERIC, drfDedDp13 NUMERIC,
    drfDedPrevOfic13 NUMERIC, drfDedPensaoAl13 NUMERIC, drfDedPrevPriv13 NUMERIC, drfIR13 NUMERIC, drfRend14 NUMERIC,
    drfDed14 NUMERIC, drfDedDp14 NUMERIC, drfDedPrevOfic14 NUMERIC, drfDedPensaoAl14 NUMERIC,
    drfDedPrevPriv14 NUMERIC, drfIR14 NUMERIC, drfDiariasAjudaCusto01 NUMERIC, drfDiariasAjudaCusto02 NUMERIC,
    drfDiariasAjudaCusto03 NUMERIC, drfDiariasAjudaCusto04 NUMERIC, drfDiariasAjudaCusto05 NUMERIC,
    drfDiariasAjudaCusto06 NUMERIC, drfDiariasAjudaCusto07 NUMERIC, drfDiariasAjudaCusto08 NUMERIC,
    drfDiariasAjudaCusto09 NUMERIC, drfDiariasAjudaCusto10 NUMERIC, drfDiariasAjudaCusto11 NUMERIC,
    drfDiariasAjudaCusto12 NUMERIC, drfDiariasAjudaCusto13 NUMERIC, drfDiariasAjudaCusto14 NUMERIC,
    drfIndenRescContrTrab01 NUMERIC, drfIndenRescContrTrab02 NUMERIC, drfIndenRescContrTrab03 NUMERIC,
    drfIndenRescContrTrab04 NUMERIC, drfIndenRescContrTrab05 NUMERIC, drfIndenRescContrTrab06 NUMERIC,
    drfIndenRescContrTrab07 NUMERIC, drfIndenRescContrTrab08 NUMERIC, drfIndenRescContrTrab09 NUMERIC,
    drfIndenRescContrTrab10 NUMERIC, drfIndenRescContrTrab11 NUMERIC, drfIndenRescContrTrab12 NUMERIC,
    drfIndenRescContrTrab13 NUMERIC, drfIndenRescContrTrab14 NUMERIC, drfAbonoPecuniario01 NUMERIC,
    drfAbonoPecuniario02 NUMERIC, drfAbonoPecuniario03 NUMERIC, drfAbonoPecuniario04 NUMERIC,
    drfAbonoPecuniario05 NUMERIC, drfAbonoPecuniario06 NUMERIC, drfAbonoPecuniario07 NUMERIC,
    drfAbonoPecuniario08 NUMERIC, drfAbonoPecuniario09 NUMERIC, drfAbonoPecuniario10 NUMERIC,
    drfAbonoPecuniario11 NUMERIC, drfAbonoPecuniario12 NUMERIC, drfAbonoPecuniario13 NUMERIC,
    drfAbonoPecuniario14 NUMERIC, drfPensaoAposRefor01 NUMERIC, drfPensaoAposRefor02 NUMERIC,
    drfPensaoAposRefor03 NUMERIC, drfPensaoAposRefor04 NUMERIC, drfPensaoAposRefor05 NUMERIC,
    drfPensaoAposRefor06 NUMERIC, drfPensaoAposRefor07 NUMERIC, drfPensaoAposRefor08 NUMERIC,
    drfPensaoAposRefor09 NUMERIC, drfPensaoAposRefor10 NUMERIC, drfPensaoAposRefor11 NUMERIC,
    drfPensaoAposRefor12 NUMERIC, drfPensaoAposRefor13 NUMERIC, drfPensaoAposRefor14 NUMERIC,
    drfParcIsentaAposent01 NUMERIC, drfParcIsentaAposent02 NUMERIC, drfParcIsentaAposent03 NUMERIC,
    drfParcIsentaAposent04 NUMERIC, drfParcIsentaAposent05 NUMERIC, drfParcIsentaAposent06 NUMERIC,
    drfParcIsentaAposent07 NUMERIC, drfParcIsentaAposent08 NUMERIC, drfParcIsentaAposent09 NUMERIC,
    drfParcIsentaAposent10 NUMERIC, drfParcIsentaAposent11 NUMERIC, drfParcIsentaAposent12 NUMERIC,
    drfParcIsentaAposent13 NUMERIC, drfParcIsentaAposent14 NUMERIC, drfLucrosDividPagos1996 NUMERIC,
    drfVlrPagTitualSocioEPP NUMERIC, drfOutrRendIsentosDenom VARCHAR, drfOutrRendIsentos01 NUMERIC,
    drfOutrRendIsentos02 NUMERIC, drfOutrRendIsentos03 NUMERIC, drfOutrRendIsentos04 NUMERIC,
    drfOutrRendIsentos05 NUMERIC, drfOutrRendIsentos06 NUMERIC, drfOutrRendIsentos07 NUMERIC,
    drfOutrRendIsentos08 NUMERIC, drfOutrRendIsentos09 NUMERIC, drfOutrRendIsentos10 NUMERIC,
    drfOutrRendIsentos11 NUMERIC, drfOutrRendIsentos12 NUMERIC, drfOutrRendIsentos13 NUMERIC,
    drfOutrRendIsentos14 NUMERIC, drfMedicoResidente01 NUMERIC, drfMedicoResidente02 NUMERIC,
    drfMedicoResidente03 NUMERIC, drfMedicoResidente04 NUMERIC, drfMedicoResidente05 NUMERIC,
    drfMedicoResidente06 NUMERIC, drfMedicoResidente07 NUMERIC, drfMedicoResidente08 NUMERIC,
    drfMedicoResidente09 NUMERIC, drfMedicoResidente10 NUMERIC, drfMedicoResidente11 NUMERIC,
    drfMedicoResidente12 NUMERIC, drfMedicoResidente13 NUMERIC, drfMedicoResidente14 NUMERIC,
    drfVoluntarioFifa01 NUMERIC, drfVoluntarioFifa02 NUMERIC, drfVoluntarioFifa03 NUMERIC,
    drfVoluntarioFifa04 NUMERIC, drfVoluntarioFifa05 NUMERIC, drfVoluntarioFifa06 NUMERIC,
    drfVoluntarioFifa07 NUMERIC, drfVoluntarioFifa08 NUMERIC, drfVoluntarioFifa09 NUMERIC,
    drfVoluntarioFifa10 NUMERIC, drfVoluntarioFifa11 NUMERIC, drfVoluntarioFifa12 NUMERIC,
    drfVoluntarioFifa13 NUMERIC, drfVoluntarioFifa14 NUMERIC, drfCodPessoa INTEGER, drfNroMatrExterno INTEGER);
CREATE TABLE DIRF_DETALHE (
    drfCodEmpresa VARCHAR, drfNroFilial INTEGER, drfCodRetencao VARCHAR, drfTipoPessoa INTEGER,
    drfIdentificacao VARCHAR, drfCodPessoa INTEGER, drfNroMatrExterno INTEGER, drfNomeBenef VARCHAR,
    drfTpDet INTEGER, drfNrRRA INTEGER, drfNrOcr INTEGER, drfDepCPF VARCHAR, drfDepDtNascto DATE, drfDepNome VARCHAR,
    drfDepRelacao VARCHAR, drfRTPA01 NUMERIC, drfRTPA02 NUMERIC, drfRTPA03 NUMERIC, drfRTPA04 NUMERIC,
    drfRTPA05 NUMERIC, drfRTPA06 NUMERIC, drfRTPA07 NUMERIC, drfRTPA08 NUMERIC, drfRTPA09 NUMERIC, drfRTPA10 NUMERIC,
    drfRTPA11 NUMERIC, drfRTPA12 NUMERIC, drfRTPA13 NUMERIC, drfRTPA14 NUMERIC);
CREATE TABLE DIRF_RRA (
    drfCodEmpresa VARCHAR, drfNroFilial INTEGER, drfCodRetencao VARCHAR, drfTipoPessoa INTEGER,
    drfIdentificacao VARCHAR, drfNomeBenef VARCHAR, drfNrRRA INTEGER, drfDeclPagador INTEGER, drfNroProcesso VARCHAR,
    drfIdTpAdv INTEGER, drfInscrAdv VARCHAR, drfNomeAdv VARCHAR, drfNatureza VARCHAR, drfRTRT01 NUMERIC,
    drfRTPO01 NUMERIC, drfRTPA01 NUMERIC, drfRTIRF01 NUMERIC, drfRIMOG01 NUMERIC, drfRIP6501 NUMERIC,
    drfDAJUD01 NUMERIC, drfQTMESES01 NUMERIC, drfRTRT02 NUMERIC, drfRTPO02 NUMERIC, drfRTPA02 NUMERIC,
    drfRTIRF02 NUMERIC, drfRIMOG02 NUMERIC, drfRIP6502 NUMERIC, drfDAJUD02 NUMERIC, drfQTMESES02 NUMERIC,
    drfRTRT03 NUMERIC, drfRTPO03 NUMERIC, drfRTPA03 NUMERIC, drfRTIRF03 NUMERIC, drfRIMOG03 NUMERIC,
    drfRIP6503 NUMERIC, drfDAJUD03 NUMERIC, drfQTMESES03 NUMERIC, drfRTRT04 NUMERIC, drfRTPO04 NUMERIC,
    drfRTPA04 NUMERIC, drfRTIRF04 NUMERIC, drfRIMOG04 NUMERIC, drfRIP6504 NUMERIC, drfDAJUD04 NUMERIC,
    drfQTMESES04 NUMERIC, drfRTRT05 NUMERIC, drfRTPO05 NUMERIC, drfRTPA05 NUMERIC, drfRTIRF05 NUMERIC,
    drfRIMOG05 NUMERIC, drfRIP6505 NUMERIC, drfDAJUD05 NUMERIC, drfQTMESES05 NUMERIC, drfRTRT06 NUMERIC,
    drfRTPO06 NUMERIC, drfRTPA06 NUMERIC, drfRTIRF06 NUMERIC, drfRIMOG06 NUMERIC, drfRIP6506 NUMERIC,
    drfDAJUD06 NUMERIC, drfQTMESES06 NUMERIC, drfRTRT07 NUMERIC, drfRTPO07 NUMERIC, drfRTPA07 NUMERIC,
    drfRTIRF07 NUMERIC, drfRIMOG07 NUMERIC, drfRIP6507 NUMERIC, drfDAJUD07 NUMERIC, drfQTMESES07 NUMERIC,
    drfRTRT08 NUMERIC, drfRTPO08 NUMERIC, drfRTPA08 NUMERIC, drfRTIRF08 NUMERIC, drfRIMOG08 NUMERIC,
    drfRIP6508 NUMERIC, drfDAJUD08 NUMERIC, drfQTMESES08 NUMERIC, drfRTRT09 NUMERIC, drfRTPO09 NUMERIC,
    drfRTPA09 NUMERIC, drfRTIRF09 NUMERIC, drfRIMOG09 NUMERIC, drfRIP6509 NUMERIC, drfDAJUD09 NUMERIC,
    drfQTMESES09 NUMERIC, drfRTRT10 NUMERIC, drfRTPO10 NUMERIC, drfRTPA10 NUMERIC, drfRTIRF10 NUMERIC,
    drfRIMOG10 NUMERIC, drfRIP6510 NUMERIC, drfDAJUD10 NUMERIC, drfQTMESES10 NUMERIC, drfRTRT11 NUMERIC,
    drfRTPO11 NUMERIC, drfRTPA11 NUMERIC, drfRTIRF11 NUMERIC, drfRIMOG11 NUMERIC, drfRIP6511 NUMERIC,
    drfDAJUD11 NUMERIC, drfQTMESES11 NUMERIC, drfRTRT12 NUMERIC, drfRTPO12 NUMERIC, drfRTPA12 NUMERIC,
    drfRTIRF12 NUMERIC, drfRIMOG12 NUMERIC, drfRIP6512 NUMERIC, drfDAJUD12 NUMERIC, drfQTMESES12 NUMERIC,
    drfRTRT13 NUMERIC, drfRTPO13 NUMERIC, drfRTPA13 NUMERIC, drfRTIRF13 NUMERIC, drfRIMOG13 NUMERIC,
    drfRIP6513 NUMERIC, drfDAJUD13 NUMERIC, drfQTMESES13 NUMERIC, drfRTRT14 NUMERIC, drfRTPO14 NUMERIC,
    drfRTPA14 NUMERIC, drfRTIRF14 NUMERIC, drfRIMOG14 NUMERIC, drfRIP6514 NUMERIC, drfDAJUD14 NUMERIC,
    drfQTMESES14 NUMERIC, drfCodPessoa INTEGER, drfNroMatrExterno INTEGER, drfVrPgAdv NUMERIC);
CREATE TABLE DIRF_OCORR (
    dfoCodEmpresa VARCHAR, dfoNroFilial INTEGER, dfoCodRetencao VARCHAR, dfoCodPessoa INTEGER,
    dfoCodTipoPessoa VARCHAR, dfoCodAgrupMatr VARCHAR, dfoNroMatrExterno INTEGER, dfoNomeBenef VARCHAR,
    dfoCodEmpresaAtu VARCHAR, dfoNroFilialAtu INTEGER, dfoCodTipoPessoaAtu VARCHAR, dfoNroMatrExternoAtu INTEGER,
    dfoOcorrencia VARCHAR);
CREATE TABLE COMPR_REND_PAGOS (
    cprCodEmpresa VARCHAR, cprNroFilial INTEGER, cprCodRetencao VARCHAR, cprCPF VARCHAR, cprCodPessoa INTEGER,
    cprNomeBenef VARCHAR, cprCodGrupo INTEGER, cprCodCampo INTEGER, cprCodSubGrupo INTEGER, cprValor NUMERIC,
    cprNroSeqSGrupo INTEGER, cprNomeSubGrupo VARCHAR, cprCPFDepend VARCHAR, cprDedDep NUMERIC,
    cprNroFilialCentral INTEGER);
CREATE TABLE COMPR_REND_PAGOS_RRA (
    cprCodEmpresa VARCHAR, cprNroFilial INTEGER, cprCodRetencao VARCHAR, cprCPF VARCHAR, cprCodPessoa INTEGER,
    cprNomeBenef VARCHAR, cprNrRRA INTEGER, cprDeclPagador INTEGER, cprNroProcesso VARCHAR, cprIdTpAdv INTEGER,
    cprInscrAdv VARCHAR, cprNomeAdv VARCHAR, cprNatureza VARCHAR, cprObservacao VARCHAR, cprRTRT NUMERIC,
    cprRTPO NUMERIC, cprRTPA NUMERIC, cprRTIRF NUMERIC, cprRIMOG NUMERIC, cprRIP65 NUMERIC, cprDAJUD NUMERIC,
    cprQTMESES NUMERIC, cprNroFilialCentral INTEGER);
CREATE TABLE COMPR_REND_OCORR (
    cpoCodEmpresa VARCHAR, cpoNroFilial INTEGER, cpoCodRetencao VARCHAR, cpoCodPessoa INTEGER,
    cpoCodTipoPessoa VARCHAR, cpoCodAgrupMatr VARCHAR, cpoNroMatrExterno INTEGER, cpoNomeBenef VARCHAR,
    cpoCodEmpresaAtu VARCHAR, cpoNroFilialAtu INTEGER, cpoCodTipoPessoaAtu VARCHAR, cpoNroMatrExternoAtu INTEGER,
    cpoOcorrencia VARCHAR);
CREATE TABLE RAIS (
    raiCodEmpresa VARCHAR, raiNroFilial INTEGER, raiCodPessoa INTEGER, raiCodEmpresaAnt VARCHAR,
    raiNroFilialAnt INTEGER, raiNegativa INTEGER, raiTpMov VARCHAR, raiPisPasep VARCHAR, raiNome VARCHAR,
    raiDtNasc VARCHAR, raiNacion VARCHAR, raiAnoCheg VARCHAR, raiGrauInstr VARCHAR, raiCPF VARCHAR,
    raiNumCart VARCHAR, raiSerieCart VARCHAR, raiDtAdm VARCHAR, raiTpAdm VARCHAR, raiSalContr NUMERIC,
    raiTipoSal VARCHAR, raiHoras VARCHAR, raiCBO VARCHAR, raiVincEmpr VARCHAR, raiOpcao VARCHAR, raiMesOpcao VARCHAR,
    raiAnoOpcao VARCHAR, raiCausaDeslig VARCHAR, raiDtDeslig VARCHAR, raiRemJan NUMERIC, raiRemFev NUMERIC,
    raiRemMar NUMERIC, raiRemAbr NUMERIC, raiRemMai NUMERIC, raiRemJun NUMERIC, raiRemJul NUMERIC, raiRemAgo NUMERIC,
    raiRemSet NUMERIC, raiRemOut NUMERIC, raiRemNov NUMERIC, raiRemDez NUMERIC, raiRemAd13 NUMERIC,
    raiMesAd13 VARCHAR, raiRem13Sal NUMERIC, raiMes13Sal VARCHAR, raiMatric INTEGER, raiRacaCor VARCHAR,
    raiDeficFisico VARCHAR, raiIndAlvara VARCHAR, raiSexo VARCHAR, raiAvPrevioInd NUMERIC, raiCodVinc INTEGER,
    raiInscrPrinc VARCHAR, raiInscrVinc VARCHAR, raiCodGRPS INTEGER, raiIdVinc5SM INTEGER, raiIdVincAc5SM INTEGER,
    raiMotAf1 VARCHAR, raiDtIniAf1 VARCHAR, raiDtFimAf1 VARCHAR, raiMotAf2 VARCHAR, raiDtIniAf2 VARCHAR,
    raiDtFimAf2 VARCHAR, raiMotAf3 VARCHAR, raiDtIniAf3 VARCHAR, raiDtFimAf3 VARCHAR, raiQtdeDiasAf INTEGER,
    raiResFerias NUMERIC, raiResHorExtras NUMERIC, raiResHorExtrasM INTEGER, raiResAcrSalar NUMERIC,
    raiResAcrSalarM INTEGER, raiResOutrAcrSalar NUMERIC, raiResOutrAcrSalarM INTEGER, raiResMultaFGTS NUMERIC,
    raiCNPJContrAssociativa1 VARCHAR, raiValorContrAssociativa1 NUMERIC, raiCNPJContrAssociativa2 VARCHAR,
    raiValorContrAssociativa2 NUMERIC, raiCNPJContrSindical VARCHAR, raiValorContrSindical NUMERIC,
    raiCNPJContrAssistencial VARCHAR, raiValorContrAssistencial NUMERIC, raiCNPJContrConfederativa VARCHAR,
    raiValorContrConfederativa NUMERIC, raiCodMunicipioTrabalho VARCHAR, raiHorasTrabJan NUMERIC,
    raiHorasTrabFev NUMERIC, raiHorasTrabMar NUMERIC, raiHorasTrabAbr NUMERIC, raiHorasTrabMai NUMERIC,
    raiHorasTrabJun NUMERIC, raiHorasTrabJul NUMERIC, raiHorasTrabAgo NUMERIC, raiHorasTrabSet NUMERIC,
    raiHorasTrabOut NUMERIC, raiHorasTrabNov NUMERIC, raiHorasTrabDez NUMERIC, raiIndSindicalizado VARCHAR,
    raiVincAprGrav VARCHAR, raiIdTrabParcial VARCHAR, raiIdTeletrabalho VARCHAR, raiIdTrabInterm VARCHAR);
CREATE TABLE RAIS_TRAB (ratCodEmpresa VARCHAR, ratNroFilial INTEGER, ratCodPessoa INTEGER, ratOrigem VARCHAR);
CREATE TABLE INSTRNRFOL (infCodEmpresa VARCHAR, infTipo VARCHAR, infNroReg INTEGER, infTexto VARCHAR);
CREATE TABLE INSTRNRCAD (
    incCodEmpresa VARCHAR, incTipo VARCHAR, incNroReg INTEGER, incTexto1 VARCHAR, incTexto2 VARCHAR,
    incTexto3 VARCHAR, incTexto4 VARCHAR);
CREATE TABLE INSTRNRTAB (intCodEmpresa VARCHAR, intTipo VARCHAR, intNroReg INTEGER, intTexto VARCHAR);
CREATE TABLE MANAD (
    manCodEmpresa VARCHAR, manChavePrincipal VARCHAR, manNroSequencia INTEGER, manChaveAux1 VARCHAR,
    manChaveAux2 VARCHAR, manChaveAux3 VARCHAR, manChaveAux4 VARCHAR, manRegParte1 VARCHAR, manRegParte2 VARCHAR);

-- company-library stand-ins
-- Module options; profiles' modules with their privilege string (consult, include, alter,
-- delete); the work units and person types profiles allow (branches: SIS_PERFIL_FILIAL above).
CREATE TABLE SIS_OPCAO_MODULO (cfgNroModulo INTEGER, cfgNroOpcao INTEGER, cfgTipo INTEGER, cfgValorString VARCHAR, cfgValorInt INTEGER, cfgValorDec NUMERIC, cfgValorData DATE);
CREATE TABLE SIS_PERFIL_MODULO (CodPerfil VARCHAR, NroModulo INTEGER, Privilegio VARCHAR);
CREATE TABLE SIS_PERFIL_LOTACAO (CodPerfil VARCHAR, CodEmpresa VARCHAR, NroFilial INTEGER, CodLotacao VARCHAR);
CREATE TABLE SIS_PERFIL_TIPOPESSOA (CodPerfil VARCHAR, CodTipoPessoa VARCHAR);
-- A user's individual privilege on a resource of a module; the audit trail; customised programs
-- of a module; value bands.
CREATE TABLE SIS_USUARIO_RECURSO (CodUsuario VARCHAR, NroModulo INTEGER, CodRecurso VARCHAR, Privilegio VARCHAR);
CREATE TABLE SIS_AUDITORIA (DataHora TIMESTAMP, CodUsuario VARCHAR, CodEmpresa VARCHAR, NroModulo INTEGER, NroEstacao INTEGER, Texto VARCHAR);
CREATE TABLE SIS_CUSTOMIZACAO (NroModulo INTEGER, Identificacao VARCHAR, Titulo VARCHAR, Executavel VARCHAR, LinhaComando VARCHAR, Liberada INTEGER);
CREATE TABLE SIS_TABELA_FAIXA (CodTabela VARCHAR, DataVigencia DATE, ValorInicial NUMERIC, ValorFinal NUMERIC, Valor NUMERIC);
