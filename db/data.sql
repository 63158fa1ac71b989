-- Rows the program itself needs to start (load after schema.sql): the installation parameters
-- that CR_fSistemaInicializado and CR_f76LeParamInicializacao read. "0" keys each table by the
-- current company (not shared under "000"); 15 and 16 hold the program's own default, 1.
SET client_encoding = 'UTF8';
INSERT INTO PARAMETRO_INSTALACAO (parInsNroSequencial, parInsNomeParametro, parInsConteudoParam) VALUES
 (1, 'Lotação compartilhada', '0'),
 (2, 'Centro de custo compartilhado', '0'),
 (3, 'Cargo compartilhado', '0'),
 (4, 'Curso compartilhado', '0'),
 (5, 'Prestador compartilhado', '0'),
 (6, 'Plano contábil compartilhado', '0'),
 (7, 'Rubrica compartilhada', '0'),
 (8, 'Tipo de folha compartilhado', '0'),
 (9, 'Horário compartilhado', '0'),
 (10, 'Benefício compartilhado', '0'),
 (11, 'CIPA', '0'),
 (12, 'Equipamento compartilhado', '0'),
 (13, 'Exame médico compartilhado', '0'),
 (14, 'Numeração de matrícula única', '0'),
 (15, 'Controle de matrícula', '1'),
 (16, 'Matrícula por agrupamento', '1');
-- The installation's default user (UsuarioPadrao in CRCfg80.ini), so that the program can sign in.
INSERT INTO SIS_USUARIO (Codigo, Situacao, usrNvlAcesso) VALUES ('ADMIN', 0, 0);
-- The database's version: the program reads its service pack from it ("SP" up to ")") when a
-- form keeps user fields (o76EstrutExtCadastro), and shows it in the session information.
INSERT INTO DB_VERSAO (dbvVersao, dbvDataGeracao) VALUES ('8000SP00', CURRENT_DATE);
