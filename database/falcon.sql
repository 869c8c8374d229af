-- Main schema of Falcon_Dic: settings and the tables the jobs read and write.
CREATE DATABASE IF NOT EXISTS `falcon` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE `falcon`;

-- Settings read by Clas_MySQL.Get_Config (key, value).
CREATE TABLE `configuracoes` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `chave` VARCHAR(120) NOT NULL UNIQUE,
  `valor` VARCHAR(255) NULL
);

INSERT INTO `configuracoes` (`chave`, `valor`) VALUES
  ('integracao.bd.falcon', 'falcon'),
  ('integracao.bd.auditoria', 'falcon_audit'),
  ('gps.precisao', '2.5'),
  ('layer.ponto_notavel', '22');

CREATE TABLE `cnf_epsg` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `epsg` INT NOT NULL,
  `padrao` TINYINT NOT NULL DEFAULT 0
);
INSERT INTO `cnf_epsg` (`epsg`, `padrao`) VALUES (4326, 0), (31982, 1);

-- Search columns of each table (Mod_Search_Setting, Clas_Pesquisa, Frm_Cadastro_Tabela_Pesquisa).
CREATE TABLE `search_setting` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `schema_name` VARCHAR(64) NOT NULL DEFAULT '',
  `prefix` TINYINT(1) NOT NULL DEFAULT 0,
  `table_name` VARCHAR(64) NOT NULL DEFAULT '',
  `column_name` VARCHAR(64) NOT NULL DEFAULT '',
  `column_friend` VARCHAR(100) NOT NULL DEFAULT '',
  `type` VARCHAR(10) NOT NULL DEFAULT 'txt',
  `alignment` CHAR(1) NOT NULL DEFAULT 'E',
  `filter` TINYINT(1) NOT NULL DEFAULT 0,
  `order` INT NOT NULL DEFAULT 0,
  `visible_grid` TINYINT(1) NOT NULL DEFAULT 0,
  `visible_search` TINYINT(1) NOT NULL DEFAULT 0,
  `control` TINYINT(1) NOT NULL DEFAULT 0,
  `required` TINYINT(1) NOT NULL DEFAULT 0,
  `dependency` TINYINT(1) NOT NULL DEFAULT 0,
  `combo_filter` TINYINT(1) NOT NULL DEFAULT 0,
  KEY `ix_search_setting_table` (`schema_name`, `table_name`, `order`)
);

-- Tables and stored procedures, by area. A table that several areas use is created with
-- CREATE TABLE IF NOT EXISTS and completed with ALTER TABLE ... ADD COLUMN IF NOT EXISTS.

-- ==== Start-up and registration forms (A1, A2, B1-B7): tables and procedures ====

-- ==== end Start-up and registration forms (A1, A2, B1-B7): tables and procedures ====

-- ==== Registration helpers (B8-B13): tables and procedures ====

-- ==== end Registration helpers (B8-B13): tables and procedures ====

-- ==== Search (C1-C5): tables and procedures ====

-- ==== end Search (C1-C5): tables and procedures ====

-- ==== Grids, lists, spreadsheets (D1-D8): tables and procedures ====

-- ==== end Grids, lists, spreadsheets (D1-D8): tables and procedures ====

-- ==== Map settings (E1-E5): tables and procedures ====

-- ==== end Map settings (E1-E5): tables and procedures ====

-- ==== Asset movements part 1 (F1-F6): tables and procedures ====

-- ==== end Asset movements part 1 (F1-F6): tables and procedures ====

-- ==== Asset movements part 2 (F7-F12): tables and procedures ====

-- ==== end Asset movements part 2 (F7-F12): tables and procedures ====

-- ==== Asset movements part 3 (F13-F18): tables and procedures ====
-- Lookups of consumer units, movements and reports (shared: created if missing, columns made sure).
CREATE TABLE IF NOT EXISTS `situacao_un_consumidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_un_consumidor` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
INSERT IGNORE INTO `situacao_un_consumidor` (`id`, `sigla`, `descricao`) VALUES
  (1, 'LIG', 'Ligada'), (2, 'DES', 'Desligada'), (3, 'DTV', 'Desativada'), (4, 'SUS', 'Suspensa'), (5, 'TMP', 'Temporariamente desligada');
CREATE TABLE IF NOT EXISTS `posicao_un_consumidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `posicao_un_consumidor` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
INSERT IGNORE INTO `posicao_un_consumidor` (`id`, `sigla`, `descricao`) VALUES
  (1, 'LIG', 'Ligada'), (2, 'CON', 'Em construção'), (3, 'PRJ', 'Em projeto'), (4, 'PTA', 'Pontas aéreas'), (5, 'DES', 'Desligada');
CREATE TABLE IF NOT EXISTS `tipo_situacao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_situacao_dmv` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
INSERT IGNORE INTO `tipo_situacao_dmv` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INC', 'Inclusão'), (2, 'EST', 'Estorno'), (3, 'REP', 'Reprovação'), (4, 'CAN', 'Cancelamento');
CREATE TABLE IF NOT EXISTS `tipo_estorno_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_estorno_dmv` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `tipo_unc_movimento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_unc_movimento` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `regiao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `regiao` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `pat` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `pat` ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `pat_det` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `pat_det` ADD COLUMN IF NOT EXISTS `id_pat` INT NULL, ADD COLUMN IF NOT EXISTS `modelo_ordem_bd_vida` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `cod_ordem_bd_vida` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `sub_ordem_bd_vida` VARCHAR(40) NULL;

-- Consumer units (F13) and their _dlo companion, joined by id when the situation changes.
CREATE TABLE IF NOT EXISTS `un_consumidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_consumidor` ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `zona` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `livro` VARCHAR(10) NULL, ADD COLUMN IF NOT EXISTS `conta` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_un_consumidor` INT NULL, ADD COLUMN IF NOT EXISTS `sg_situacao_un_consumidor` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_un_consumidor` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_posicao_un_consumidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_posicao_un_consumidor` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_posicao_un_consumidor` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `dt_conexao` DATETIME NULL, ADD COLUMN IF NOT EXISTS `dt_desligamento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL, ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL, ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `un_consumidor_dlo` (`id` INT PRIMARY KEY);
ALTER TABLE `un_consumidor_dlo` ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL, ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;

-- Movement history of consumer units (F13).
CREATE TABLE IF NOT EXISTS `un_consumidor_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_consumidor_dmv` ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL, ADD COLUMN IF NOT EXISTS `id_un_consumidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_consumidor` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_unc_movimento` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_unc_movimento` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_unc_movimento` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL, ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(40) NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` BIGINT NULL, ADD COLUMN IF NOT EXISTS `id_os_fatd` BIGINT NULL, ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL, ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_laudo_almox` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_saida_almox` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_situacao_un_consumidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_un_consumidor` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_situacao_un_consumidor` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_posicao_un_consumidor` INT NULL, ADD COLUMN IF NOT EXISTS `sg_posicao_un_consumidor` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_posicao_un_consumidor` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `zlc` VARCHAR(30) NULL,
  ADD COLUMN IF NOT EXISTS `zona` VARCHAR(10) NULL, ADD COLUMN IF NOT EXISTS `livro` VARCHAR(10) NULL, ADD COLUMN IF NOT EXISTS `conta` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `dt_conexao` DATETIME NULL, ADD COLUMN IF NOT EXISTS `dt_desligamento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL, ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1, ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL, ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;

-- One control row per movement record (F14): situation, reversal type and order of the movement.
CREATE TABLE IF NOT EXISTS `controle_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `controle_dmv` ADD COLUMN IF NOT EXISTS `id_dmv` BIGINT NULL, ADD COLUMN IF NOT EXISTS `ds_dmv` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL, ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_tipo_estorno_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_estorno_dmv` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL, ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;

-- Inspection reports of removed equipment (F15): the report, its material lines, and the tables it needs.
CREATE TABLE IF NOT EXISTS `distribuidora` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `distribuidora` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS `colaborador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `colaborador` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_user` INT NULL, ADD COLUMN IF NOT EXISTS `id_setor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_setor` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_setor` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `tipo_laudo_destino` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_laudo_destino` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
INSERT IGNORE INTO `tipo_laudo_destino` (`id`, `sigla`, `descricao`) VALUES (1, 'SUC', 'Sucata'), (2, 'REC', 'Recuperação');
CREATE TABLE IF NOT EXISTS `laudo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `laudo` ADD COLUMN IF NOT EXISTS `dt_laudo` DATE NULL, ADD COLUMN IF NOT EXISTS `id_distribuidora` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_distribuidora` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_distribuidora` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_laudo_origem` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_laudo_origem` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_laudo_origem` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_tipo_laudo` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_laudo` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_tipo_laudo` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_colaborador` INT NULL, ADD COLUMN IF NOT EXISTS `sg_colaborador` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_colaborador` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_setor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_setor` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_setor` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` BIGINT NULL, ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `parecer` TEXT NULL, ADD COLUMN IF NOT EXISTS `inconsistencia` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1, ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `ctrl_alx` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL, ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `laudo_det` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `laudo_det` ADD COLUMN IF NOT EXISTS `id_laudo` INT NULL, ADD COLUMN IF NOT EXISTS `id_material_almox` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `qt_fios` INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `vl_comprimento` DOUBLE NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `vl_comprimento_extra` DOUBLE NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `vl_total_kg_fase` DOUBLE NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_neutro` DOUBLE NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `nr_serie` VARCHAR(40) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_laudo_destino` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_laudo_destino` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_laudo_destino` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL, ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;
-- A meter's movement rows carry the report of a removal; the meter table's comment names the asset.
CREATE TABLE IF NOT EXISTS `eq_medidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_medidor` ADD COLUMN IF NOT EXISTS `id_situacao_eq_medidor` INT NULL, COMMENT = 'Cadastro de Medidor';
CREATE TABLE IF NOT EXISTS `eq_medidor_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_medidor_dmv` ADD COLUMN IF NOT EXISTS `id_laudo` INT NULL,
  ADD CONSTRAINT `fk_eq_medidor_dmv_laudo` FOREIGN KEY IF NOT EXISTS (`id_laudo`) REFERENCES `laudo` (`id`);

-- Network lookups (F16): segments, service connections, units, layers and conductors.
CREATE TABLE IF NOT EXISTS `ponto_notavel` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel` ADD COLUMN IF NOT EXISTS `id_tipo_ponto_notavel` INT NULL, ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `r_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `r_noy` DOUBLE NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_rel` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_rel` ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL, ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_media_tensao` ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL, ADD COLUMN IF NOT EXISTS `posicao_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL, ADD COLUMN IF NOT EXISTS `posicao_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL, ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL, ADD COLUMN IF NOT EXISTS `id_un_seccionador` INT NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao` ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL, ADD COLUMN IF NOT EXISTS `posicao_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL, ADD COLUMN IF NOT EXISTS `posicao_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL, ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL, ADD COLUMN IF NOT EXISTS `id_un_transformador` INT NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ramal_ligacao` ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL, ADD COLUMN IF NOT EXISTS `posicao_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL, ADD COLUMN IF NOT EXISTS `posicao_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL, ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_transformador` INT NULL, ADD COLUMN IF NOT EXISTS `id_situacao_ramal_ligacao` INT NULL;
CREATE TABLE IF NOT EXISTS `un_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_transformador` ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `posicao` INT NULL, ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL, ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_transformador` INT NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_seccionador` ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(40) NULL;
CREATE TABLE IF NOT EXISTS `un_regulador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_regulador` ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(40) NULL;
CREATE TABLE IF NOT EXISTS `cnf_layer` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_layer` ADD COLUMN IF NOT EXISTS `table_layer` VARCHAR(64) NULL;
CREATE TABLE IF NOT EXISTS `tipo_fase_conexao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_fase_conexao` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL, ADD COLUMN IF NOT EXISTS `qt_fios` INT NULL;
CREATE TABLE IF NOT EXISTS `condutor_geometria` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `condutor_geometria` ADD COLUMN IF NOT EXISTS `fator_fase` TINYINT NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `fator_neutro` TINYINT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS `condutor_formacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `condutor_formacao` ADD COLUMN IF NOT EXISTS `fator_fase` TINYINT NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `fator_neutro` TINYINT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS `segmento_condutor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_condutor` ADD COLUMN IF NOT EXISTS `id_condutor_geometria` INT NULL, ADD COLUMN IF NOT EXISTS `id_condutor_formacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao_fase` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `vl_fator_conversao_neutro` DOUBLE NULL;

-- Pending clients of the commercial system (F17), marked checked by one-shot events.
CREATE TABLE IF NOT EXISTS `clientes_pendentes` (`id` BIGINT PRIMARY KEY);
ALTER TABLE `clientes_pendentes` ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `zlc` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `id_eq_medidor` BIGINT NULL, ADD COLUMN IF NOT EXISTS `dt_conexao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `verifica` TINYINT NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `id_falcon` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `clientes_pendentes_ligacao` (`id` BIGINT NOT NULL, `id_seq_fatd` BIGINT NOT NULL, PRIMARY KEY (`id`, `id_seq_fatd`));
ALTER TABLE `clientes_pendentes_ligacao` ADD COLUMN IF NOT EXISTS `verifica` TINYINT NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `id_falcon` BIGINT NULL;
CREATE TABLE IF NOT EXISTS `clientes_pendentes_outros` (`id` BIGINT NOT NULL, `id_seq_fatd` BIGINT NOT NULL, PRIMARY KEY (`id`, `id_seq_fatd`));
ALTER TABLE `clientes_pendentes_outros` ADD COLUMN IF NOT EXISTS `verifica` TINYINT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS `clientes_pendentes_troca` (`id` BIGINT NOT NULL, `id_seq_fatd` BIGINT NOT NULL, `id_seq_sub_fatd` BIGINT NOT NULL, PRIMARY KEY (`id`, `id_seq_fatd`, `id_seq_sub_fatd`));
ALTER TABLE `clientes_pendentes_troca` ADD COLUMN IF NOT EXISTS `verifica` TINYINT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS `clientes_ramal_pendentes` (`id` BIGINT NOT NULL, `id_seq_fatd` BIGINT NOT NULL, PRIMARY KEY (`id`, `id_seq_fatd`));
ALTER TABLE `clientes_ramal_pendentes` ADD COLUMN IF NOT EXISTS `verifica` TINYINT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS `clientes_medidores_pendentes` (`id` BIGINT NOT NULL, `id_eq_medidor_new` BIGINT NOT NULL, `id_eq_medidor_old` BIGINT NOT NULL, `dt_movimento` DATETIME NOT NULL, PRIMARY KEY (`id`, `id_eq_medidor_new`, `id_eq_medidor_old`, `dt_movimento`));
ALTER TABLE `clientes_medidores_pendentes` ADD COLUMN IF NOT EXISTS `zlc` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `verifica` TINYINT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS `clientes_pendentes_desativacao` (`id` BIGINT NOT NULL, `id_eq_medidor` BIGINT NOT NULL, `id_ramal_ligacao` BIGINT NOT NULL, `dt_movimento` DATETIME NOT NULL, PRIMARY KEY (`id`, `id_eq_medidor`, `id_ramal_ligacao`, `dt_movimento`));
ALTER TABLE `clientes_pendentes_desativacao` ADD COLUMN IF NOT EXISTS `verifica` TINYINT NOT NULL DEFAULT 0;
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES ('integracao.bd.linkcenter', 'linkcenter');
-- ==== end Asset movements part 3 (F13-F18): tables and procedures ====

-- ==== Projects, warehouse, patrimony (G1-G7): tables and procedures ====
-- Project situations (G1): the situation catalogue and the history of each project (projeto) and project copy (prj).
CREATE TABLE IF NOT EXISTS `situacao_projeto` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_projeto` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `projeto_sit` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `projeto_sit` ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL, ADD COLUMN IF NOT EXISTS `id_projeto` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_projeto` INT NULL, ADD COLUMN IF NOT EXISTS `sg_situacao_projeto` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_projeto` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `dt_situacao` DATETIME NULL, ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL, ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `prj_sit` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `prj_sit` ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL, ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_projeto` INT NULL, ADD COLUMN IF NOT EXISTS `sg_situacao_projeto` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_projeto` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `dt_situacao` DATETIME NULL, ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL, ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;

-- Copy of an asset into a project (G2): a pole and its project table, whose columns are the project
-- and movement type, then the pole's own columns in the same order, then the user.
CREATE TABLE IF NOT EXISTS `poste` (`id` INT AUTO_INCREMENT PRIMARY KEY, `sigla` VARCHAR(20) NULL, `descricao` VARCHAR(100) NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL);
CREATE TABLE IF NOT EXISTS `prj_poste` (`id` INT AUTO_INCREMENT PRIMARY KEY, `id_prj` INT NULL, `sg_prj` VARCHAR(20) NULL, `ds_prj` VARCHAR(100) NULL,
  `id_tipo_prj_movto_item` INT NULL, `sg_tipo_prj_movto_item` VARCHAR(20) NULL, `ds_tipo_prj_movto_item` VARCHAR(100) NULL,
  `id_poste` INT NULL, `sigla` VARCHAR(20) NULL, `descricao` VARCHAR(100) NULL, `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL);
CREATE TABLE IF NOT EXISTS `poste_dlo` (`id` INT PRIMARY KEY, `vl_altura` DOUBLE NULL, `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL);
CREATE TABLE IF NOT EXISTS `prj_poste_dlo` (`id` INT AUTO_INCREMENT PRIMARY KEY, `id_prj` INT NULL, `sg_prj` VARCHAR(20) NULL, `ds_prj` VARCHAR(100) NULL,
  `id_tipo_prj_movto_item` INT NULL, `sg_tipo_prj_movto_item` VARCHAR(20) NULL, `ds_tipo_prj_movto_item` VARCHAR(100) NULL,
  `id_poste` INT NULL, `vl_altura` DOUBLE NULL, `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL);

-- Conductors: the warehouse materials of phase and neutral wires (G3, G4).
CREATE TABLE IF NOT EXISTS `segmento_condutor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_condutor` ADD COLUMN IF NOT EXISTS `id_material_almox_fase` BIGINT NULL, ADD COLUMN IF NOT EXISTS `id_material_almox_neutro` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao_fase` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `vl_fator_conversao_neutro` DOUBLE NULL;

-- Low-voltage segments carry their conductor materials; their movements feed the removal text (G4).
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL, ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL, ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_fase` BIGINT NULL, ADD COLUMN IF NOT EXISTS `ds_material_almox_fase` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_neutro` BIGINT NULL, ADD COLUMN IF NOT EXISTS `ds_material_almox_neutro` VARCHAR(100) NULL,
  COMMENT = 'Cadastro de Segmento de Baixa Tensão';
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao_dmv` ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL, ADD COLUMN IF NOT EXISTS `id_seq_fatd` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` BIGINT NULL, ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL, ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(40) NULL;
CREATE TABLE IF NOT EXISTS `tipo_eq_movimento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_eq_movimento` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
INSERT IGNORE INTO `tipo_eq_movimento` (`id`, `sigla`, `descricao`) VALUES (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado'), (4, 'REP', 'Reparado');
CREATE TABLE IF NOT EXISTS `tipo_motivo_movimento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_motivo_movimento` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;

-- Patrimony (G5): the patrimony periods and their Vida order details.
CREATE TABLE IF NOT EXISTS `pat` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `pat` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `dt_inicio` DATETIME NULL, ADD COLUMN IF NOT EXISTS `dt_termino` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1, ADD COLUMN IF NOT EXISTS `id_tipo_patrimonio` INT NULL;
CREATE TABLE IF NOT EXISTS `pat_det` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `pat_det` ADD COLUMN IF NOT EXISTS `id_pat` INT NULL, ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ordem_bd_vida` BIGINT NULL, ADD COLUMN IF NOT EXISTS `modelo_ordem_bd_vida` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `cod_ordem_bd_vida` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `sub_ordem_bd_vida` VARCHAR(40) NULL,
  ADD COLUMN IF NOT EXISTS `descricao_bd_vida` VARCHAR(100) NULL;

-- Unit headers (G6): transformer and disconnector units with their region, owner, distributor,
-- electrical set, substation, feeder and type texts.
CREATE TABLE IF NOT EXISTS `un_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_transformador` ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `vl_tap_atual` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL, ADD COLUMN IF NOT EXISTS `x1` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `x2` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `x3` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL, ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_proprietario` INT NULL, ADD COLUMN IF NOT EXISTS `sg_proprietario` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_proprietario` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_distribuidora` INT NULL, ADD COLUMN IF NOT EXISTS `sg_distribuidora` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_distribuidora` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_conjunto_eletrico` INT NULL, ADD COLUMN IF NOT EXISTS `sg_conjunto_eletrico` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_conjunto_eletrico` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL, ADD COLUMN IF NOT EXISTS `sg_subestacao` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_subestacao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL, ADD COLUMN IF NOT EXISTS `sg_alimentador` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_alimentador` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_transformador` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_transformador` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_tipo_transformador` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_ligacao_interna_transformador` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_ligacao_interna_transformador` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_ligacao_interna_transformador` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_tipo_potencia_aparente` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_tipo_potencia_aparente` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `ds_tipo_potencia_aparente` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_fase_conexao_primaria` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_fase_conexao_primaria` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_fase_conexao_primaria` VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS `id_tipo_fase_conexao_secundaria` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_fase_conexao_secundaria` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_tipo_fase_conexao_secundaria` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_fase_conexao_terciaria` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_fase_conexao_terciaria` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_fase_conexao_terciaria` VARCHAR(100) NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_seccionador` ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_fase_conexao` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_fase_conexao` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_tipo_fase_conexao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL, ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_proprietario` INT NULL, ADD COLUMN IF NOT EXISTS `sg_proprietario` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_proprietario` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_distribuidora` INT NULL, ADD COLUMN IF NOT EXISTS `sg_distribuidora` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_distribuidora` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_conjunto_eletrico` INT NULL, ADD COLUMN IF NOT EXISTS `sg_conjunto_eletrico` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_conjunto_eletrico` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL, ADD COLUMN IF NOT EXISTS `sg_subestacao` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_subestacao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL, ADD COLUMN IF NOT EXISTS `sg_alimentador` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_alimentador` VARCHAR(100) NULL;

-- Schemas of the warehouse, commercial and Vida systems, named by these settings (G3, G4, G7).
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES ('integracao.bd.almox', 'almox'), ('integracao.bd.linkcenter', 'linkcenter'),
  ('integracao.bd.vida', 'vida'), ('tabela.vida.ordem', 'ordem'), ('tabela.vida.campo.id.ordem', '`id_ordem`');
-- ==== end Projects, warehouse, patrimony (G1-G7): tables and procedures ====

-- ==== Service orders (H1-H8): tables and procedures ====

-- ==== end Service orders (H1-H8): tables and procedures ====

-- ==== Business rules (K1-K5): tables and procedures ====

-- ==== end Business rules (K1-K5): tables and procedures ====

-- Views, by area: created after every table is complete.

-- ==== Start-up and registration forms (A1, A2, B1-B7): views ====

-- ==== end Start-up and registration forms (A1, A2, B1-B7): views ====

-- ==== Registration helpers (B8-B13): views ====

-- ==== end Registration helpers (B8-B13): views ====

-- ==== Search (C1-C5): views ====

-- ==== end Search (C1-C5): views ====

-- ==== Grids, lists, spreadsheets (D1-D8): views ====

-- ==== end Grids, lists, spreadsheets (D1-D8): views ====

-- ==== Map settings (E1-E5): views ====

-- ==== end Map settings (E1-E5): views ====

-- ==== Asset movements part 1 (F1-F6): views ====

-- ==== end Asset movements part 1 (F1-F6): views ====

-- ==== Asset movements part 2 (F7-F12): views ====

-- ==== end Asset movements part 2 (F7-F12): views ====

-- ==== Asset movements part 3 (F13-F18): views ====
CREATE OR REPLACE VIEW `vw_un_consumidor` AS SELECT * FROM `un_consumidor`;
CREATE OR REPLACE VIEW `vw_un_transformador` AS SELECT * FROM `un_transformador`;
CREATE OR REPLACE VIEW `vw_segmento_media_tensao` AS SELECT * FROM `segmento_media_tensao`;
CREATE OR REPLACE VIEW `vw_segmento_baixa_tensao` AS SELECT * FROM `segmento_baixa_tensao`;
CREATE OR REPLACE VIEW `vw_ramal_ligacao` AS SELECT * FROM `ramal_ligacao`;
-- ==== end Asset movements part 3 (F13-F18): views ====

-- ==== Projects, warehouse, patrimony (G1-G7): views ====
CREATE OR REPLACE VIEW `vw_un_seccionador` AS SELECT * FROM `un_seccionador`;
CREATE OR REPLACE VIEW `vw_un_transformador` AS SELECT * FROM `un_transformador`;
CREATE OR REPLACE VIEW `vw_segmento_baixa_tensao` AS SELECT * FROM `segmento_baixa_tensao`;
-- ==== end Projects, warehouse, patrimony (G1-G7): views ====

-- ==== Service orders (H1-H8): views ====

-- ==== end Service orders (H1-H8): views ====

-- ==== Business rules (K1-K5): views ====

-- ==== end Business rules (K1-K5): views ====
