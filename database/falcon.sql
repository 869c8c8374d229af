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

-- Settings of the linked schemas the registration lookups read (Clas_Config.Initialize_Schema_Name_Integration).
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES
  ('integracao.bd.mcpse_nss', 'mcpse'),
  ('integracao.bd.dda_nss', 'dda');

-- Users of the system; the host program signs one in and copies its row into Clas_Main.Usuario.
CREATE TABLE IF NOT EXISTS `usuario` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);
ALTER TABLE `usuario`
  ADD COLUMN IF NOT EXISTS `nome` VARCHAR(100) NOT NULL DEFAULT '',
  ADD COLUMN IF NOT EXISTS `login` VARCHAR(40) NOT NULL DEFAULT '',
  ADD COLUMN IF NOT EXISTS `tipo_acesso` VARCHAR(20) NOT NULL DEFAULT '',
  ADD COLUMN IF NOT EXISTS `id_perfil_menu` INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `regra` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `regra_novo` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `regra_salvar` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `regra_excluir` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `regra_pesquisar` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `regra_padrao` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `regra_incluir` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `regra_remover` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `regra_substituir` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
INSERT IGNORE INTO `usuario` (`id`, `nome`, `login`, `tipo_acesso`) VALUES (1, 'Administrador', 'admin', 'ADM');

-- Regions: a lookup table (id/sigla/descricao) with a default row (padrao) and the audit columns.
CREATE TABLE IF NOT EXISTS `regiao` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);
ALTER TABLE `regiao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(10) NOT NULL DEFAULT '',
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NOT NULL DEFAULT '',
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT(1) NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;
INSERT IGNORE INTO `regiao` (`id`, `sigla`, `descricao`, `padrao`, `ativo`) VALUES
  (1, 'URB', 'Urbana', 1, 1),
  (2, 'RUR', 'Rural', 0, 1);

-- The registration form of regiao: its controls (Txt_Id, Txt_Sigla, Txt_Descricao, Chk_Ativo), which are required, and the search columns.
INSERT INTO `search_setting` (`schema_name`, `table_name`, `column_name`, `column_friend`, `type`, `alignment`, `order`, `visible_grid`, `visible_search`, `filter`, `control`, `required`)
SELECT * FROM (
  SELECT 'falcon' AS s, 'regiao' AS t, 'id' AS c, 'Código' AS f, 'txt' AS ty, 'D' AS a, 1 AS o, 1 AS vg, 1 AS vs, 1 AS fi, 1 AS co, 0 AS r UNION ALL
  SELECT 'falcon', 'regiao', 'sigla', 'Sigla', 'txt', 'E', 2, 1, 1, 1, 1, 1 UNION ALL
  SELECT 'falcon', 'regiao', 'descricao', 'Descrição', 'txt', 'E', 3, 1, 1, 1, 1, 1 UNION ALL
  SELECT 'falcon', 'regiao', 'ativo', 'Ativo', 'chk', 'C', 4, 1, 0, 0, 1, 0
) AS x
WHERE NOT EXISTS (SELECT 1 FROM `search_setting` WHERE `schema_name` = 'falcon' AND `table_name` = 'regiao');

-- Teams and their collaborators (Mod_Equipe_Colaborador cache).
CREATE TABLE IF NOT EXISTS `equipe_col` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);
ALTER TABLE `equipe_col`
  ADD COLUMN IF NOT EXISTS `id_equipe` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_colaborador` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_colaborador` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `ds_colaborador` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

-- Patrimony configuration (Clas_Patrimony cache): which MCPSE table and column codes each asset table.
CREATE TABLE IF NOT EXISTS `cnf_pat_tuc` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_tuc`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_default` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `cnf_pat_tuc_det` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_tuc_det`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_table_name` INT NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `cnf_pat_uar` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_uar`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_default` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `cnf_pat_uar_det` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_uar_det`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_table_name` INT NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_uar` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `cnf_pat_ti` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_ti`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_table_name` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ti` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `cnf_pat_atr` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_atr`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `type_attribute` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `value_default` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `rule` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `cnf_pat_atr_det` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_atr_det`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_table_name` INT NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_atr` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `rule` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `cnf_pat_cm` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_cm`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `type_attribute` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `value_default` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `rule` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

-- ==== end Start-up and registration forms (A1, A2, B1-B7): tables and procedures ====

-- ==== Registration helpers (B8-B13): tables and procedures ====

-- Schemas the registration helpers read (B10 address cascade, B12 patrimony codes).
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES
  ('integracao.bd.cep_nss', 'falcon_cep');

-- Notable points carry a copy of their address (MQ.Copy_Address_Notable_Point).
CREATE TABLE IF NOT EXISTS `ponto_notavel` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);
ALTER TABLE `ponto_notavel`
  ADD COLUMN IF NOT EXISTS `id_uf` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_uf` VARCHAR(2) NULL,
  ADD COLUMN IF NOT EXISTS `ds_uf` VARCHAR(60) NULL,
  ADD COLUMN IF NOT EXISTS `id_cidade` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_cidade` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_distrito` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_distrito` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_bairro` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_bairro` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `id_logradouro` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_logradouro` VARCHAR(150) NULL;

-- Patrimony settings (Clas_Patrimony): which column of an asset table leads to its TUC, UAR,
-- TI, attributes (A2..A6) and characteristics, and the detail rows that map a lookup id to
-- the code of a table of the MCPSE schema (table_mcpse).
CREATE TABLE IF NOT EXISTS `cnf_pat_tuc` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_tuc`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_default` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

CREATE TABLE IF NOT EXISTS `cnf_pat_tuc_det` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_tuc_det`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_table_name` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

CREATE TABLE IF NOT EXISTS `cnf_pat_uar` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_uar`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_default` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

CREATE TABLE IF NOT EXISTS `cnf_pat_uar_det` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_uar_det`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_table_name` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_uar` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

CREATE TABLE IF NOT EXISTS `cnf_pat_ti` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_ti`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_table_name` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `id_ti` INT NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

CREATE TABLE IF NOT EXISTS `cnf_pat_atr` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_atr`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `type_attribute` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `value_default` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `rule` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

CREATE TABLE IF NOT EXISTS `cnf_pat_atr_det` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_atr_det`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_table_name` BIGINT NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_atr` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `rule` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

CREATE TABLE IF NOT EXISTS `cnf_pat_cm` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_pat_cm`
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `table_mcpse` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `column_name` VARCHAR(64) NULL,
  ADD COLUMN IF NOT EXISTS `id_tuc` INT NULL,
  ADD COLUMN IF NOT EXISTS `type_attribute` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `value_default` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `rule` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `vigencia` DATE NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

-- A transformer unit keeps its patrimony codes (TUC, UAR, TI, attributes) beside its type.
CREATE TABLE IF NOT EXISTS `tipo_transformador` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_transformador`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `un_transformador` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_transformador`
  ADD COLUMN IF NOT EXISTS `id_tipo_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `tuc` VARCHAR(3) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tuc` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `uar` VARCHAR(3) NULL,
  ADD COLUMN IF NOT EXISTS `ds_uar` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `ti` VARCHAR(2) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ti` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `a2` VARCHAR(2) NULL,
  ADD COLUMN IF NOT EXISTS `ds_a2` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `a3` VARCHAR(3) NULL,
  ADD COLUMN IF NOT EXISTS `ds_a3` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `a4` VARCHAR(3) NULL,
  ADD COLUMN IF NOT EXISTS `ds_a4` VARCHAR(100) NULL;

-- ==== end Registration helpers (B8-B13): tables and procedures ====

-- ==== Search (C1-C5): tables and procedures ====

-- Saved filters of each user per table (MQ.Load/Save/Delete_Cnf_User_Filter).
CREATE TABLE IF NOT EXISTS `cnf_user_filter` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);
ALTER TABLE `cnf_user_filter`
  ADD COLUMN IF NOT EXISTS `id_user` INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_user` VARCHAR(100) NOT NULL DEFAULT '',
  ADD COLUMN IF NOT EXISTS `key_user` VARCHAR(100) NOT NULL DEFAULT '',
  ADD COLUMN IF NOT EXISTS `table_name` VARCHAR(64) NOT NULL DEFAULT '',
  ADD COLUMN IF NOT EXISTS `filter_user` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `filter_system` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(100) NULL;

-- Phase connections allowed for each transformer type (BR.Get_Criterion_Rule_Phase_*).
CREATE TABLE IF NOT EXISTS `rule_phase_type_transformer` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);
ALTER TABLE `rule_phase_type_transformer`
  ADD COLUMN IF NOT EXISTS `id_type_transformer` INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `id_type_phase_connection_primary` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_type_phase_connection_secondary` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_type_phase_connection_tertiary` INT NULL;

-- Conductor formations allowed for each geometry (BR.Get_Criterion_Geometry_Formation).
CREATE TABLE IF NOT EXISTS `rule_geometry_formation` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);
ALTER TABLE `rule_geometry_formation`
  ADD COLUMN IF NOT EXISTS `id_geometry` INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `id_formation` INT NOT NULL DEFAULT 0;

-- ==== end Search (C1-C5): tables and procedures ====

-- ==== Grids, lists, spreadsheets (D1-D8): tables and procedures ====
-- Per-user column order of the grids (Mod_Cnf_User_Display_Index): form and grid names are stored through Clas_Main.Crypt.
CREATE TABLE IF NOT EXISTS `cnf_user_display_index` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_user` INT NOT NULL DEFAULT 0,
  `ds_user` VARCHAR(100) NULL,
  `fr_name` VARCHAR(100) NOT NULL DEFAULT '',
  `ob_name` VARCHAR(100) NOT NULL DEFAULT '',
  `cl_user` INT NOT NULL DEFAULT 0,
  `dp_user` INT NOT NULL DEFAULT 0,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1,
  `id_usuario` INT NULL,
  `ds_usuario` VARCHAR(100) NULL,
  KEY `ix_cnf_user_display_index_user` (`id_user`, `fr_name`, `ob_name`)
);

-- Per-user window size (Mod_Cnf_User_Frm): the form name is stored through Clas_Main.Crypt.
CREATE TABLE IF NOT EXISTS `cnf_user_frm` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_user` INT NOT NULL DEFAULT 0,
  `ds_user` VARCHAR(100) NULL,
  `fr_name` VARCHAR(100) NOT NULL DEFAULT '',
  `fr_height` INT NOT NULL DEFAULT 600,
  `fr_width` INT NOT NULL DEFAULT 800,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1,
  `id_usuario` INT NULL,
  `ds_usuario` VARCHAR(100) NULL,
  KEY `ix_cnf_user_frm_user` (`id_user`, `fr_name`)
);

-- Owners of the network assets: the default row's sigla is the distributor of the quick filters (Clas_Objetos.CO_Filter_Value_Acronym_Property).
CREATE TABLE IF NOT EXISTS `proprietario` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `proprietario` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(10) NULL;
ALTER TABLE `proprietario` ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
ALTER TABLE `proprietario` ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
ALTER TABLE `proprietario` ADD COLUMN IF NOT EXISTS `padrao` TINYINT(1) NOT NULL DEFAULT 0;

-- Collaborators with their photo (ListView and ImageList of Mod_Query, Clas_Pad_Pesq, Mod_Services_Order).
CREATE TABLE IF NOT EXISTS `colaborador` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `colaborador` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL;
ALTER TABLE `colaborador` ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
ALTER TABLE `colaborador` ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
ALTER TABLE `colaborador` ADD COLUMN IF NOT EXISTS `imagem_colaborador` LONGBLOB NULL;

-- ==== end Grids, lists, spreadsheets (D1-D8): tables and procedures ====

-- ==== Map settings (E1-E5): tables and procedures ====
-- Map layers, in drawing order (Load_Cnf_Layer).
CREATE TABLE IF NOT EXISTS `cnf_layer` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `ordem` INT NOT NULL DEFAULT 0,
  `descricao` VARCHAR(100) NULL,
  `table_layer` VARCHAR(64) NULL,
  `geometria` VARCHAR(20) NULL
);
-- Display style of each layer and rule pair (Load_Cnf_Layer, Clas_Layer_Dsh).
CREATE TABLE IF NOT EXISTS `cnf_layer_dsh` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `id_cnf_layer` INT NOT NULL DEFAULT 0,
  `ds_cnf_layer` VARCHAR(100) NULL,
  `id_cnf_layer_rules` INT NOT NULL DEFAULT 0,
  `ds_cnf_layer_rules` VARCHAR(100) NULL,
  `minscale` DOUBLE NULL, `maxscale` DOUBLE NULL, `minzoom` DOUBLE NULL, `maxzoom` DOUBLE NULL,
  `visible` TINYINT(1) NULL,
  `ln_color` INT UNSIGNED NULL, `ln_smartsize` INT NULL, `ln_width` INT NULL,
  `ln_style` VARCHAR(20) NULL, `ln_pattern` VARCHAR(20) NULL,
  `ln_outlinecolor` INT UNSIGNED NULL, `ln_outlinepattern` VARCHAR(20) NULL, `ln_outlinestyle` VARCHAR(20) NULL,
  `mk_outlinewidth` INT NULL, `mk_size` INT NULL, `mk_color` INT UNSIGNED NULL, `mk_outlinecolor` INT UNSIGNED NULL,
  `lb_position` VARCHAR(20) NULL, `lb_font_size` INT NULL, `lb_font_name` VARCHAR(60) NULL,
  `lb_fontcolor` INT UNSIGNED NULL, `lb_alignment` VARCHAR(20) NULL, `lb_color` INT UNSIGNED NULL,
  `lb_outlinecolor` INT UNSIGNED NULL, `lb_outlinestyle` VARCHAR(20) NULL,
  `lb_allocator` TINYINT(1) NULL, `lb_field` VARCHAR(64) NULL, `lb_visible` TINYINT(1) NULL
);
-- Rules of a layer (Load_Cnf_Layer_Rules).
CREATE TABLE IF NOT EXISTS `cnf_layer_rules` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `descricao` VARCHAR(100) NULL,
  `id_cnf_layer` INT NOT NULL DEFAULT 0,
  `ds_cnf_layer` VARCHAR(100) NULL
);
-- Lines of a rule: column and operator (Load_Cnf_Layer_Rules).
CREATE TABLE IF NOT EXISTS `cnf_layer_rules_det` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `id_cnf_layer_rules` INT NOT NULL DEFAULT 0,
  `ds_cnf_layer_rules` VARCHAR(100) NULL,
  `id_column_name` INT NULL,
  `column_name` VARCHAR(64) NULL,
  `operador` VARCHAR(10) NULL
);
-- Map display settings of each user (Load_Cnf_User_Dsh, Save_Cnf_User_Dsh).
CREATE TABLE IF NOT EXISTS `cnf_user_dsh` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `id_user` INT NOT NULL DEFAULT 0,
  `ds_user` VARCHAR(100) NULL,
  `vd_backcolor` VARCHAR(40) NULL, `vd_font_name` VARCHAR(60) NULL, `vd_selectioncolor` VARCHAR(40) NULL,
  `vd_selectionoutlineonly` INT NULL, `vd_seleciontransparency` INT NULL, `vd_selectionwidth` INT NULL,
  `na_backcolor` VARCHAR(40) NULL, `na_rose_backcolor` VARCHAR(40) NULL, `na_rose_bordercolor` VARCHAR(40) NULL,
  `na_font_name` VARCHAR(60) NULL, `na_font_size` DOUBLE NULL,
  `na_font_bold` INT NULL, `na_font_italic` INT NULL, `na_font_strikeout` INT NULL, `na_font_underline` INT NULL,
  `na_forecolor` VARCHAR(40) NULL, `na_style` INT NULL, `na_transparent` INT NULL,
  `sc_backcolor` VARCHAR(40) NULL, `sc_dividercolor1` VARCHAR(40) NULL, `sc_dividercolor2` VARCHAR(40) NULL,
  `sc_font_name` VARCHAR(60) NULL, `sc_font_size` DOUBLE NULL,
  `sc_font_bold` INT NULL, `sc_font_italic` INT NULL, `sc_font_strikeout` INT NULL, `sc_font_underline` INT NULL,
  `sc_forecolor` VARCHAR(40) NULL, `sc_transparent` INT NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL
);
-- Symbol files by unit kind (Get_Simbology_File_*).
CREATE TABLE IF NOT EXISTS `cnf_user_obj_unc` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_tipo_padrao_medicao` INT NULL, `id_tipo_subestacao` INT NULL, `arq_simb_atv` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `cnf_user_obj_pip` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_tipo_eq_partida_iluminacao` INT NULL, `id_tipo_lampada` INT NULL,
  `id_tipo_compensador_reativo` INT NULL, `id_tipo_unidade` INT NULL, `arq_simb_atv` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `cnf_user_obj_pnt` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_tipo_ponto_notavel` INT NULL, `id_estrutura_tipo` INT NULL, `id_estrutura_material` INT NULL,
  `arq_simb_atv` VARCHAR(120) NULL, `arq_simb_dst` VARCHAR(120) NULL, `arq_simb_prj` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `cnf_user_obj_ppt` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_pn_estrutura_protecao` INT NULL, `arq_simb_atv` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `cnf_user_obj_ure` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_tipo_unidade` INT NULL, `arq_simb_atv` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `cnf_user_obj_usc` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_tipo_unidade` INT NULL, `arq_simb_atv` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `cnf_user_obj_utr` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_tipo_unidade_transformador` INT NULL, `id_tipo_posto_transformacao` INT NULL,
  `cia` TINYINT(1) NULL, `equipamento` TINYINT(1) NULL, `arq_simb_atv` VARCHAR(120) NULL
);
-- Network assets: the coordinate and symbol columns the map settings read and write.
CREATE TABLE IF NOT EXISTS `ponto_notavel` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel` ADD COLUMN IF NOT EXISTS `r_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `r_noy` DOUBLE NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_protecoes` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_protecoes` ADD COLUMN IF NOT EXISTS `r_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `r_noy` DOUBLE NULL;
CREATE TABLE IF NOT EXISTS `ponto_iluminacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_iluminacao` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL;
CREATE TABLE IF NOT EXISTS `un_consumidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_consumidor` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_logradouro` INT NULL;
CREATE TABLE IF NOT EXISTS `un_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_transformador` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_unidade_transformador` INT NULL, ADD COLUMN IF NOT EXISTS `id_tipo_posto_transformacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `cia` TINYINT(1) NULL,
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT(1) NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(120) NULL;
CREATE TABLE IF NOT EXISTS `eq_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_transformador` ADD COLUMN IF NOT EXISTS `id_un_transformador` INT NULL;
CREATE TABLE IF NOT EXISTS `un_compensador_reativo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_compensador_reativo` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_compensador_reativo` INT NULL, ADD COLUMN IF NOT EXISTS `id_tipo_unidade` INT NULL,
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT(1) NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(120) NULL;
CREATE TABLE IF NOT EXISTS `un_regulador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_regulador` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `c_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `c_noy` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `id_tipo_unidade` INT NULL,
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT(1) NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(120) NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_seccionador` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `c_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `c_noy` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `id_tipo_unidade` INT NULL,
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT(1) NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(120) NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ramal_ligacao` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `s_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `s_noy` DOUBLE NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `s_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `s_noy` DOUBLE NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_media_tensao` ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `s_nox` DOUBLE NULL, ADD COLUMN IF NOT EXISTS `s_noy` DOUBLE NULL;

-- ==== end Map settings (E1-E5): tables and procedures ====

-- ==== Asset movements part 1 (F1-F6): tables and procedures ====

CREATE TABLE IF NOT EXISTS `alimentador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `alimentador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `caracteristica` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `caracteristica`
  ADD COLUMN IF NOT EXISTS `id_estrutura_material` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_estrutura_tipo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `colaborador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `colaborador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_setor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_setor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_setor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `distribuidora` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `distribuidora`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_posicao_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_posicao_eq_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_eq_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `in_un_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `nr_serie` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_posicao_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo_dlo`
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimentacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_posicao_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_eq_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_posicao_eq_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_eq_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_motivo_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `sg_posicao_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `validacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo_pat`
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_regulador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_regulador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_posicao_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_posicao_eq_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_eq_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `in_un_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `nr_serie` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_posicao_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_regulador_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_regulador_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_regulador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_regulador_dlo`
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimentacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_regulador_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_regulador_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_posicao_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_eq_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_posicao_eq_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_eq_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_motivo_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `sg_posicao_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `validacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_regulador_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_regulador_pat`
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_seccionador`
  ADD COLUMN IF NOT EXISTS `ds_posicao_eq_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_eq_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_posicao_eq_seccionador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_eq_seccionador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_seccionador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `in_un_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `in_un_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `in_un_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `in_un_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_posicao_eq_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_eq_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_seccionador_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_seccionador_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_seccionador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_seccionador_dlo`
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimentacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_seccionador_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_seccionador_pat`
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_transformador`
  ADD COLUMN IF NOT EXISTS `ds_posicao_eq_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_eq_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_posicao_eq_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_eq_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `in_un_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_posicao_eq_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_eq_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_transformador_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_transformador_del`
  ADD COLUMN IF NOT EXISTS `x1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x3` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_transformador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_transformador_dlo`
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimentacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_transformador_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_transformador_pat`
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `pat` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `pat`
  ADD COLUMN IF NOT EXISTS `cod_ordem_bd_vida` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `modelo_ordem_bd_vida` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem_bd_vida` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ponto_iluminacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_iluminacao`
  ADD COLUMN IF NOT EXISTS `d_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `d_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ponto_iluminacao_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `ponto_iluminacao_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ponto_iluminacao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `ponto_iluminacao_dlo`
  ADD COLUMN IF NOT EXISTS `ds_alimentador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_subestacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `in_un_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_alimentador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_subestacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel`
  ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `d_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `d_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimentacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_caracteristica` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `r_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `r_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `desativa` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_caracteristica` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_causas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_mov_clas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_caracteristica` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_causas` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_mov_clas` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_caracteristica` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_causas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_mov_clas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `validacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_estruturas` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_estruturas`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_laudo_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_laudo_dmv`
  ADD COLUMN IF NOT EXISTS `almox_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `almox_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `descr_material_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_origem` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade_destino` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_origem` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `ponto_notavel_pat`
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_protecoes` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_protecoes`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimentacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_saida_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_saida_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_material` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade_devolvida` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_requisitada` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_saida` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_usuo_mutuo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_usuo_mutuo`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `posicao_eq_compensador_reativo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `posicao_eq_compensador_reativo`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `posicao_eq_regulador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `posicao_eq_regulador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `posicao_eq_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `posicao_eq_seccionador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `posicao_eq_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `posicao_eq_transformador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ramal_ligacao`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `ramal_ligacao_dlo`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `regiao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `regiao`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao_dlo`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_media_tensao`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `segmento_media_tensao_dlo`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `situacao_eq_compensador_reativo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_eq_compensador_reativo`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `situacao_eq_regulador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_eq_regulador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `situacao_eq_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_eq_seccionador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `situacao_eq_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_eq_transformador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `situacao_ponto_notavel` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_ponto_notavel`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `subestacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `subestacao`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `tipo_eq_movimento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_eq_movimento`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `tipo_motivo_movimento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_motivo_movimento`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `tipo_situacao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_situacao_dmv`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_compensador_reativo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_compensador_reativo`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_compensador_reativo_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_compensador_reativo_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_compensador_reativo_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_compensador_reativo_dlo`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_consumidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_consumidor`
  ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_consumidor_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_consumidor_dlo`
  ADD COLUMN IF NOT EXISTS `ds_alimentador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_subestacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_seccionador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `in_un_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `in_un_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_alimentador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_subestacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_regulador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_regulador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_regulador_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_regulador_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_regulador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_regulador_dlo`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_seccionador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_seccionador_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_seccionador_dlo`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_transformador`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_transformador_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_transformador_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_transformador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_transformador_dlo`
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel`
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_caracteristica` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_caracteristica` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_estrutura_tipo` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_estrutura_tipo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_estrutura_tipo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_estrutura_material` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_estrutura_material` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_estrutura_material` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_estrutura_altura` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_estrutura_altura` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `ds_estrutura_altura` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_estrutura_esforco` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_estrutura_esforco` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `ds_estrutura_esforco` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `apelido` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ponto_notavel_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel_dmv`
  ADD COLUMN IF NOT EXISTS `id_laudo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_regulador_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_regulador_dmv`
  ADD COLUMN IF NOT EXISTS `id_laudo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo_dmv`
  ADD COLUMN IF NOT EXISTS `id_laudo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_transformador`
  ADD COLUMN IF NOT EXISTS `nr_serie` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_proprietario` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_proprietario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_proprietario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_potencia_aparente` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_tipo_potencia_aparente` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_potencia_aparente` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_transformador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_fases_polos` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_fases_polos` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_fases_polos` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_seccionador`
  ADD COLUMN IF NOT EXISTS `nr_serie` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_proprietario` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_proprietario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_proprietario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_seccionador` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_seccionador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_corrente` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_tipo_corrente` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_corrente` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_capacidade_elo_fusivel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_capacidade_elo_fusivel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_capacidade_elo_fusivel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_regulador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_regulador`
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_proprietario` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_proprietario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_proprietario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_regulador` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_regulador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_corrente` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_tipo_corrente` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_corrente` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_potencia_aparente` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_tipo_potencia_aparente` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_potencia_aparente` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo`
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_proprietario` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_proprietario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_proprietario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_potencia_reativa` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_tipo_potencia_reativa` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_potencia_reativa` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `laudo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `laudo`
  ADD COLUMN IF NOT EXISTS `dt_laudo` DATE NULL,
  ADD COLUMN IF NOT EXISTS `id_distribuidora` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_distribuidora` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_distribuidora` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_laudo_origem` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_laudo_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_laudo_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_laudo` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_laudo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_laudo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_colaborador` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_colaborador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_colaborador` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_setor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_setor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_setor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `parecer` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `inconsistencia` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ctrl_alx` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `laudo_det` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `laudo_det`
  ADD COLUMN IF NOT EXISTS `id_laudo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `qt_fios` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento_extra` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `nr_serie` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_laudo_destino` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_laudo_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_laudo_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `tipo_laudo_destino` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_laudo_destino`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `colaborador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `colaborador`
  ADD COLUMN IF NOT EXISTS `id_user` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `distribuidora` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `distribuidora`
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `pat_det` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `pat_det`
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `modelo_ordem_bd_vida` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `cod_ordem_bd_vida` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem_bd_vida` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `cnf_user_obj_pnt` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `cnf_user_obj_pnt`
  ADD COLUMN IF NOT EXISTS `id_tipo_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_estrutura_tipo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_estrutura_material` INT NULL,
  ADD COLUMN IF NOT EXISTS `arq_simb_atv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `arq_simb_dst` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `arq_simb_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_transformador`
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x3` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_unidade_transformador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_posto_transformacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `cia` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_regulador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_regulador`
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_unidade` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_seccionador`
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_unidade` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_compensador_reativo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_compensador_reativo`
  ADD COLUMN IF NOT EXISTS `ctrl_upd` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `arquivo_simbologia` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_unidade` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_consumidor_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_consumidor_dlo`
  ADD COLUMN IF NOT EXISTS `id_un_seccionador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ponto_iluminacao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `ponto_iluminacao_dlo`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_transformador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_transformador_dlo`
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_seccionador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_seccionador_dlo`
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_regulador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_regulador_dlo`
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo_dlo`
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_seccionador_dlo`
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_compensador_reativo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_compensador_reativo`
  ADD COLUMN IF NOT EXISTS `id_tipo_compensador_reativo` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_compensador_reativo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_potencia_aparente` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_tipo_potencia_aparente` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_potencia_aparente` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_capacidade_elo_fusivel` INT NULL,
  ADD COLUMN IF NOT EXISTS `vl_tipo_capacidade_elo_fusivel` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_capacidade_elo_fusivel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_capacidade_elo_fusivel` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;

INSERT IGNORE INTO `situacao_ponto_notavel` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado'), (4, 'CON', 'Construção'), (5, 'PRJ', 'Projeto');

-- Sets a notable point's symbol file from cnf_user_obj_pnt by its type, structure and situation (installed: active, retired/deactivated: deactivated, other: project).
DROP PROCEDURE IF EXISTS `upd_notable_point_arq_simb`;
DELIMITER //
CREATE PROCEDURE `upd_notable_point_arq_simb`(IN p_id INT)
BEGIN
  UPDATE `ponto_notavel` `t1`
    LEFT JOIN `caracteristica` `c` ON `c`.`id` = `t1`.`id_caracteristica`
    JOIN `cnf_user_obj_pnt` `s` ON `s`.`id_tipo_ponto_notavel` = `t1`.`id_tipo_ponto_notavel`
                               AND IFNULL(`s`.`id_estrutura_tipo`, 0) = IFNULL(`c`.`id_estrutura_tipo`, 0)
                               AND IFNULL(`s`.`id_estrutura_material`, 0) = IFNULL(`c`.`id_estrutura_material`, 0)
     SET `t1`.`arquivo_simbologia` = CASE
           WHEN `t1`.`id_situacao_ponto_notavel` = 1 THEN `s`.`arq_simb_atv`
           WHEN `t1`.`id_situacao_ponto_notavel` IN (2, 3) THEN `s`.`arq_simb_dst`
           ELSE `s`.`arq_simb_prj` END
   WHERE `t1`.`id` = p_id;
END //
DELIMITER ;

-- Sets a notable point's nickname (apelido) from its code and description.
DROP PROCEDURE IF EXISTS `upd_notable_point_nickname_mod_01`;
DELIMITER //
CREATE PROCEDURE `upd_notable_point_nickname_mod_01`(IN p_id INT)
BEGIN
  UPDATE `ponto_notavel` SET `apelido` = CONCAT_WS(' - ', `sigla`, `descricao`) WHERE `id` = p_id;
END //
DELIMITER ;

-- Copies onto the transformador equipment's location row (eq_transformador_dlo) the notable point of the unit it is installed in (none when it is not installed).
DROP PROCEDURE IF EXISTS `upd_eq_transformer_dlo`;
DELIMITER //
CREATE PROCEDURE `upd_eq_transformer_dlo`(IN p_id INT)
BEGIN
  UPDATE `eq_transformador_dlo` `t3`
    JOIN `eq_transformador` `t1` ON `t1`.`id` = `t3`.`id`
    LEFT JOIN `un_transformador_dlo` `u` ON `u`.`id` = `t1`.`id_un_transformador`
     SET `t3`.`id_ponto_notavel` = `u`.`id_ponto_notavel`
       , `t3`.`sg_ponto_notavel` = `u`.`sg_ponto_notavel`
       , `t3`.`ds_ponto_notavel` = `u`.`ds_ponto_notavel`
   WHERE p_id <= 0 OR `t3`.`id` = p_id;
END //
DELIMITER ;

-- Sets the transformador equipment's installation type: 'R' (in the network) when linked to a unit, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_transformer_type_install`;
DELIMITER //
CREATE PROCEDURE `upd_eq_transformer_type_install`(IN p_id INT)
BEGIN
  UPDATE `eq_transformador` SET `tipo_instalacao` = IF(`id_un_transformador` IS NULL, 'A', 'R') WHERE p_id <= 0 OR `id` = p_id;
END //
DELIMITER ;

-- Copies onto the seccionador equipment's location row (eq_seccionador_dlo) the notable point of the unit it is installed in (none when it is not installed).
DROP PROCEDURE IF EXISTS `upd_eq_disconnector_dlo`;
DELIMITER //
CREATE PROCEDURE `upd_eq_disconnector_dlo`(IN p_id INT)
BEGIN
  UPDATE `eq_seccionador_dlo` `t3`
    JOIN `eq_seccionador` `t1` ON `t1`.`id` = `t3`.`id`
    LEFT JOIN `un_seccionador_dlo` `u` ON `u`.`id` = `t1`.`id_un_seccionador`
     SET `t3`.`id_ponto_notavel` = `u`.`id_ponto_notavel_1`
       , `t3`.`sg_ponto_notavel` = `u`.`sg_ponto_notavel_1`
       , `t3`.`ds_ponto_notavel` = `u`.`ds_ponto_notavel_1`
   WHERE p_id <= 0 OR `t3`.`id` = p_id;
END //
DELIMITER ;

-- Sets the seccionador equipment's installation type: 'R' (in the network) when linked to a unit, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_disconnector_type_install`;
DELIMITER //
CREATE PROCEDURE `upd_eq_disconnector_type_install`(IN p_id INT)
BEGIN
  UPDATE `eq_seccionador` SET `tipo_instalacao` = IF(`id_un_seccionador` IS NULL, 'A', 'R') WHERE p_id <= 0 OR `id` = p_id;
END //
DELIMITER ;

-- Copies onto the regulador equipment's location row (eq_regulador_dlo) the notable point of the unit it is installed in (none when it is not installed).
DROP PROCEDURE IF EXISTS `upd_eq_regulator_dlo`;
DELIMITER //
CREATE PROCEDURE `upd_eq_regulator_dlo`(IN p_id INT)
BEGIN
  UPDATE `eq_regulador_dlo` `t3`
    JOIN `eq_regulador` `t1` ON `t1`.`id` = `t3`.`id`
    LEFT JOIN `un_regulador_dlo` `u` ON `u`.`id` = `t1`.`id_un_regulador`
     SET `t3`.`id_ponto_notavel` = `u`.`id_ponto_notavel_1`
       , `t3`.`sg_ponto_notavel` = `u`.`sg_ponto_notavel_1`
       , `t3`.`ds_ponto_notavel` = `u`.`ds_ponto_notavel_1`
   WHERE p_id <= 0 OR `t3`.`id` = p_id;
END //
DELIMITER ;

-- Sets the regulador equipment's installation type: 'R' (in the network) when linked to a unit, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_regulator_type_install`;
DELIMITER //
CREATE PROCEDURE `upd_eq_regulator_type_install`(IN p_id INT)
BEGIN
  UPDATE `eq_regulador` SET `tipo_instalacao` = IF(`id_un_regulador` IS NULL, 'A', 'R') WHERE p_id <= 0 OR `id` = p_id;
END //
DELIMITER ;

-- Copies onto the compensador_reativo equipment's location row (eq_compensador_reativo_dlo) the notable point of the unit it is installed in (none when it is not installed).
DROP PROCEDURE IF EXISTS `upd_eq_compensator_reactive_dlo`;
DELIMITER //
CREATE PROCEDURE `upd_eq_compensator_reactive_dlo`(IN p_id INT)
BEGIN
  UPDATE `eq_compensador_reativo_dlo` `t3`
    JOIN `eq_compensador_reativo` `t1` ON `t1`.`id` = `t3`.`id`
    LEFT JOIN `un_compensador_reativo_dlo` `u` ON `u`.`id` = `t1`.`id_un_compensador_reativo`
     SET `t3`.`id_ponto_notavel` = `u`.`id_ponto_notavel`
       , `t3`.`sg_ponto_notavel` = `u`.`sg_ponto_notavel`
       , `t3`.`ds_ponto_notavel` = `u`.`ds_ponto_notavel`
   WHERE p_id <= 0 OR `t3`.`id` = p_id;
END //
DELIMITER ;

-- Sets the compensador_reativo equipment's installation type: 'R' (in the network) when linked to a unit, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_compensator_reactive_type_install`;
DELIMITER //
CREATE PROCEDURE `upd_eq_compensator_reactive_type_install`(IN p_id INT)
BEGIN
  UPDATE `eq_compensador_reativo` SET `tipo_instalacao` = IF(`id_un_compensador_reativo` IS NULL, 'A', 'R') WHERE p_id <= 0 OR `id` = p_id;
END //
DELIMITER ;

-- ==== end Asset movements part 1 (F1-F6): tables and procedures ====

-- ==== Asset movements part 2 (F7-F12): tables and procedures ====

CREATE TABLE IF NOT EXISTS `conjunto_medicao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `conjunto_medicao`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_conjunto_medicao` INT NULL,
  ADD COLUMN IF NOT EXISTS `nr_serie` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `conjunto_medicao_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `conjunto_medicao_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `conjunto_medicao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `conjunto_medicao_dlo`
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimentacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `conjunto_medicao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `conjunto_medicao_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_conjunto_medicao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_conjunto_medicao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_motivo_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_consumidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `sg_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `validacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `conjunto_medicao_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `conjunto_medicao_pat`
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `posicao_conjunto_medicao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `posicao_conjunto_medicao`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_consumidor_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_consumidor_dlo`
  ADD COLUMN IF NOT EXISTS `ds_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_conjunto_medicao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `situacao_conjunto_medicao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_conjunto_medicao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `conjunto_medicao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `conjunto_medicao`
  ADD COLUMN IF NOT EXISTS `id_tipo_conjunto_medicao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_conjunto_medicao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_relacao_corrente` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_relacao_corrente` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_fabricante` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_fabricante` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_fabricante` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `conjunto_medicao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `conjunto_medicao_dmv`
  ADD COLUMN IF NOT EXISTS `id_laudo` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `tipo_motivo_movimento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_motivo_movimento`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `tipo_eq_movimento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_eq_movimento`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `tipo_situacao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_situacao_dmv`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `regiao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `regiao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `colaborador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `colaborador`
  ADD COLUMN IF NOT EXISTS `id_user` INT NULL,
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;

INSERT IGNORE INTO `situacao_conjunto_medicao` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado');

-- Sets every metering set's installation type: 'R' (in the network) when its situation is installed, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_conjunto_medicao_tipo_instalacao`;
DELIMITER //
CREATE PROCEDURE `upd_conjunto_medicao_tipo_instalacao`()
BEGIN
  UPDATE `conjunto_medicao` SET `tipo_instalacao` = IF(`id_situacao_conjunto_medicao` = 1, 'R', 'A');
END //
DELIMITER ;

CREATE TABLE IF NOT EXISTS `eq_medidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_medidor`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_eq_medidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_medidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_grandeza_medida_eq_medidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_grandeza_medida_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_grandeza_medida_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_fases_polos` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_fases_polos` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_fases_polos` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `eq_medidor_del` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_medidor_del`
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_medidor_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_medidor_dlo`
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimentacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_medidor_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `eq_medidor_pat`
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `eq_medidor_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_medidor_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `conta` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_consumidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_eq_medidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_eq_medidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_motivo_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_consumidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `livro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `sg_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `validacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `zlc` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `zona` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `situacao_eq_medidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_eq_medidor`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_consumidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_consumidor`
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `zlc` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `zona` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `livro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `conta` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `un_consumidor_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `un_consumidor_dlo`
  ADD COLUMN IF NOT EXISTS `id_eq_medidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_eq_medidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ramal_ligacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ramal_ligacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ramal_ligacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_media_tensao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `apelido` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x3` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `s_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `s_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento_extra` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `qt_fios` INT NULL,
  ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_condutor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_segmento_media_tensao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_segmento_media_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_segmento_media_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_fase` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_fase` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_neutro` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_neutro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `segmento_media_tensao_dlo`
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `segmento_media_tensao_pat`
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_media_tensao_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `desativa` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_fase` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_neutro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_segmento_media_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_segmento_media_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_causas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_mov_clas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_fase` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_neutro` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_media_tensao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_condutor` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_segmento_media_tensao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_motivo_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_causas` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_mov_clas` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_segmento_media_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_segmento_media_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_causas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_mov_clas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `validacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento_extra` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao_laudo_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_media_tensao_laudo_dmv`
  ADD COLUMN IF NOT EXISTS `almox_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `almox_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `descr_material_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_origem` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade_destino` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_origem` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao_saida_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_media_tensao_saida_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade_devolvida` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_requisitada` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_saida` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `situacao_segmento_media_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_segmento_media_tensao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `apelido` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `x3` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `f_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `f_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `s_nox` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `s_noy` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento_extra` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `qt_fios` INT NULL,
  ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_condutor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_segmento_baixa_tensao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_segmento_baixa_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_segmento_baixa_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_fase` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_fase` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_neutro` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_neutro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao_dlo`
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao_pat`
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `desativa` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_fase` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_neutro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_segmento_baixa_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_segmento_baixa_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_causas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_mov_clas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_pnt_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_fase` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_neutro` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_baixa_tensao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_condutor` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_segmento_baixa_tensao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_motivo_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_causas` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_mov_clas` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_pnt_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_segmento_baixa_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_segmento_baixa_tensao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_causas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_mov_clas` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_pnt_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `validacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento_extra` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao_laudo_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao_laudo_dmv`
  ADD COLUMN IF NOT EXISTS `almox_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `almox_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `descr_material_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_origem` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade_destino` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_origem` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao_saida_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao_saida_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade_devolvida` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_requisitada` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_saida` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `situacao_segmento_baixa_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_segmento_baixa_tensao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `prj_segmento_baixa_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `prj_segmento_baixa_tensao`
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_baixa_tensao` INT NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `segmento_condutor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_condutor`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ramal_ligacao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `tipo_instalacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_ramal_ligacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_ramal_ligacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_ramal_ligacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento_extra` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `qt_fios` INT NULL,
  ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_condutor` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_fase` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_fase` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_neutro` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_neutro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao_dlo` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `ramal_ligacao_dlo`
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_1` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ponto_notavel_2` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao_pat` (`id` INT NOT NULL PRIMARY KEY);
ALTER TABLE `ramal_ligacao_pat`
  ADD COLUMN IF NOT EXISTS `dt_imobilizacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_desativacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ramal_ligacao_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `conta` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ctrl_par` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `desativa` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_fase` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_material_almox_neutro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_pat` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_ramal_ligacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_situacao_ramal_ligacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_un_consumidor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_instalacao` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_movimento` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `dt_retirado` DATETIME NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_fase` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_almox_neutro` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_pat_det` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ramal_ligacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_regiao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_segmento_condutor` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_seq_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_situacao_ramal_ligacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_sub_os_fatd` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_eq_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_motivo_movimento` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_situacao_dmv` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_consumidor` INT NULL,
  ADD COLUMN IF NOT EXISTS `km_rede` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `livro` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `modelo` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `observacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL,
  ADD COLUMN IF NOT EXISTS `qt_fios` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_ramal_ligacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_regiao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_segmento_condutor` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_situacao_ramal_ligacao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_eq_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_motivo_movimento` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sg_tipo_situacao_dmv` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `sub_ordem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `validacao` TEXT NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_comprimento_extra` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_fase` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg_neutro` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `zlc` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `zona` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao_laudo_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ramal_ligacao_laudo_dmv`
  ADD COLUMN IF NOT EXISTS `almox_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `almox_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `descr_material_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_laudo_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_laudo_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_material_origem` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade_destino` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_origem` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade_destino` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade_origem` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `ramal_ligacao_saida_dmv` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ramal_ligacao_saida_dmv`
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `ds_saida_almox` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_material` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_parent` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_prj` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_saida_almox` INT NULL,
  ADD COLUMN IF NOT EXISTS `padrao` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `quantidade_devolvida` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_requisitada` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `quantidade_saida` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `sg_prj` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `unidade` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `vl_fator_conversao` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_comprimento` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `vl_total_kg` DOUBLE NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;
CREATE TABLE IF NOT EXISTS `situacao_ramal_ligacao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `situacao_ramal_ligacao`
  ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `id_usuario` INT NULL,
  ADD COLUMN IF NOT EXISTS `ds_usuario` VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS `dt_cadastro` DATETIME NULL;

INSERT IGNORE INTO `situacao_eq_medidor` (`id`, `sigla`, `descricao`) VALUES
  (1, 'ALM', 'Em almoxarifado'), (2, 'CUR', 'Em curso'), (3, 'INS', 'Instalado'), (4, 'REP', 'Em reparo'), (5, 'DES', 'Desativado');
INSERT IGNORE INTO `situacao_segmento_media_tensao` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado'), (4, 'CON', 'Construção'), (5, 'PRJ', 'Projeto');
INSERT IGNORE INTO `situacao_segmento_baixa_tensao` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado'), (4, 'CON', 'Construção'), (5, 'PRJ', 'Projeto');
INSERT IGNORE INTO `situacao_ramal_ligacao` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'SVC', 'Sem vínculo'), (4, 'INE', 'Inexistente');

-- Sets every meter's installation type: 'R' (in the network) when its situation is installed, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_medidor_tipo_instalacao`;
DELIMITER //
CREATE PROCEDURE `upd_eq_medidor_tipo_instalacao`()
BEGIN
  UPDATE `eq_medidor` SET `tipo_instalacao` = IF(`id_situacao_eq_medidor` = 3, 'R', 'A');
END //
DELIMITER ;

-- Sets a medium-voltage segment's nickname (apelido) from its code and description.
DROP PROCEDURE IF EXISTS `upd_segment_medium_voltage_nickname_mod_01`;
DELIMITER //
CREATE PROCEDURE `upd_segment_medium_voltage_nickname_mod_01`(IN p_id INT)
BEGIN
  UPDATE `segmento_media_tensao` SET `apelido` = CONCAT_WS(' - ', `sigla`, `descricao`) WHERE `id` = p_id;
END //
DELIMITER ;

-- Copies onto a medium-voltage segment's location row (segmento_media_tensao_dlo) the code and description of its two notable points (every segment when p_id <= 0).
DROP PROCEDURE IF EXISTS `upd_segment_medium_voltage_dlo`;
DELIMITER //
CREATE PROCEDURE `upd_segment_medium_voltage_dlo`(IN p_id INT)
BEGIN
  UPDATE `segmento_media_tensao_dlo` `t2`
    LEFT JOIN `ponto_notavel` `p1` ON `p1`.`id` = `t2`.`id_ponto_notavel_1`
    LEFT JOIN `ponto_notavel` `p2` ON `p2`.`id` = `t2`.`id_ponto_notavel_2`
     SET `t2`.`sg_ponto_notavel_1` = `p1`.`sigla`, `t2`.`ds_ponto_notavel_1` = `p1`.`descricao`
       , `t2`.`sg_ponto_notavel_2` = `p2`.`sigla`, `t2`.`ds_ponto_notavel_2` = `p2`.`descricao`
   WHERE p_id <= 0 OR `t2`.`id` = p_id;
END //
DELIMITER ;

-- Sets a medium-voltage segment's installation type: 'R' (in the network) when its situation is installed, 'A' otherwise (every segment when p_id <= 0).
DROP PROCEDURE IF EXISTS `upd_segment_medium_voltage_type_install`;
DELIMITER //
CREATE PROCEDURE `upd_segment_medium_voltage_type_install`(IN p_id INT)
BEGIN
  UPDATE `segmento_media_tensao` SET `tipo_instalacao` = IF(`id_situacao_segmento_media_tensao` = 1, 'R', 'A') WHERE p_id <= 0 OR `id` = p_id;
END //
DELIMITER ;

-- Sets a low-voltage segment's nickname (apelido) from its code and description.
DROP PROCEDURE IF EXISTS `upd_segment_lower_voltage_nickname_mod_01`;
DELIMITER //
CREATE PROCEDURE `upd_segment_lower_voltage_nickname_mod_01`(IN p_id INT)
BEGIN
  UPDATE `segmento_baixa_tensao` SET `apelido` = CONCAT_WS(' - ', `sigla`, `descricao`) WHERE `id` = p_id;
END //
DELIMITER ;

-- Copies onto a low-voltage segment's location row (segmento_baixa_tensao_dlo) the code and description of its two notable points (every segment when p_id <= 0).
DROP PROCEDURE IF EXISTS `upd_segment_lower_voltage_dlo`;
DELIMITER //
CREATE PROCEDURE `upd_segment_lower_voltage_dlo`(IN p_id INT)
BEGIN
  UPDATE `segmento_baixa_tensao_dlo` `t2`
    LEFT JOIN `ponto_notavel` `p1` ON `p1`.`id` = `t2`.`id_ponto_notavel_1`
    LEFT JOIN `ponto_notavel` `p2` ON `p2`.`id` = `t2`.`id_ponto_notavel_2`
     SET `t2`.`sg_ponto_notavel_1` = `p1`.`sigla`, `t2`.`ds_ponto_notavel_1` = `p1`.`descricao`
       , `t2`.`sg_ponto_notavel_2` = `p2`.`sigla`, `t2`.`ds_ponto_notavel_2` = `p2`.`descricao`
   WHERE p_id <= 0 OR `t2`.`id` = p_id;
END //
DELIMITER ;

-- Sets a low-voltage segment's installation type: 'R' (in the network) when its situation is installed, 'A' otherwise (every segment when p_id <= 0).
DROP PROCEDURE IF EXISTS `upd_segment_lower_voltage_type_install`;
DELIMITER //
CREATE PROCEDURE `upd_segment_lower_voltage_type_install`(IN p_id INT)
BEGIN
  UPDATE `segmento_baixa_tensao` SET `tipo_instalacao` = IF(`id_situacao_segmento_baixa_tensao` = 1, 'R', 'A') WHERE p_id <= 0 OR `id` = p_id;
END //
DELIMITER ;

-- Refreshes every service connection: the code and description of its two notable points on its location row (ramal_ligacao_dlo) and its installation type ('R' when installed, 'A' otherwise).
DROP PROCEDURE IF EXISTS `upd_ramal_ligacao`;
DELIMITER //
CREATE PROCEDURE `upd_ramal_ligacao`()
BEGIN
  UPDATE `ramal_ligacao_dlo` `t2`
    LEFT JOIN `ponto_notavel` `p1` ON `p1`.`id` = `t2`.`id_ponto_notavel_1`
    LEFT JOIN `ponto_notavel` `p2` ON `p2`.`id` = `t2`.`id_ponto_notavel_2`
     SET `t2`.`sg_ponto_notavel_1` = `p1`.`sigla`, `t2`.`ds_ponto_notavel_1` = `p1`.`descricao`
       , `t2`.`sg_ponto_notavel_2` = `p2`.`sigla`, `t2`.`ds_ponto_notavel_2` = `p2`.`descricao`;
  UPDATE `ramal_ligacao` SET `tipo_instalacao` = IF(`id_situacao_ramal_ligacao` = 1, 'R', 'A');
END //
DELIMITER ;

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
  ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL, ADD COLUMN IF NOT EXISTS `sg_alimentador` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_alimentador` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;

-- Landmarks (ponto notável) and switching units copied into a project (G2): the copy keeps the asset's
-- ativo flag, by which a second active copy of the same asset is refused.
CREATE TABLE IF NOT EXISTS `ponto_notavel` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `ponto_notavel` ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `tipo_prj_movto_item` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_prj_movto_item` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
-- The project copies are filled by position (Insert_Prj_Point_Notable, Insert_Prj_Un_Seccionador): project, movement
-- type, then the asset's columns in their loaded order (its id as id_<asset>; user, dt_cadastro and id_antigo left out),
-- then the Vida order and its description, dt_cadastro and the user.
CREATE TABLE IF NOT EXISTS `prj_ponto_notavel` (
  `id_prj` INT NULL, `id_tipo_prj_movto_item` INT NULL, `sg_tipo_prj_movto_item` VARCHAR(20) NULL,
  `ds_tipo_prj_movto_item` VARCHAR(100) NULL, `id_ponto_notavel` INT NULL, `id_uf` INT NULL, `sg_uf` VARCHAR(2) NULL,
  `ds_uf` VARCHAR(60) NULL, `id_cidade` INT NULL, `ds_cidade` VARCHAR(100) NULL, `id_distrito` INT NULL, `ds_distrito` VARCHAR(100) NULL,
  `id_bairro` INT NULL, `ds_bairro` VARCHAR(100) NULL, `id_logradouro` INT NULL, `ds_logradouro` VARCHAR(150) NULL, `r_nox` DOUBLE NULL,
  `r_noy` DOUBLE NULL, `arquivo_simbologia` VARCHAR(255) NULL, `d_nox` DOUBLE NULL, `d_noy` DOUBLE NULL, `descricao` VARCHAR(255) NULL,
  `ds_situacao_ponto_notavel` VARCHAR(255) NULL, `dt_instalacao` DATETIME NULL, `dt_movimentacao` DATETIME NULL,
  `dt_retirado` DATETIME NULL, `id_caracteristica` INT NULL, `id_situacao_ponto_notavel` INT NULL, `id_tipo_ponto_notavel` INT NULL,
  `sg_situacao_ponto_notavel` VARCHAR(255) NULL, `sigla` VARCHAR(255) NULL, `id_regiao` INT NULL, `sg_regiao` VARCHAR(255) NULL,
  `ds_regiao` VARCHAR(255) NULL, `sg_caracteristica` VARCHAR(255) NULL, `ds_caracteristica` VARCHAR(255) NULL,
  `id_estrutura_tipo` INT NULL, `sg_estrutura_tipo` VARCHAR(255) NULL, `ds_estrutura_tipo` VARCHAR(255) NULL,
  `id_estrutura_material` INT NULL, `sg_estrutura_material` VARCHAR(255) NULL, `ds_estrutura_material` VARCHAR(255) NULL,
  `id_estrutura_altura` INT NULL, `vl_estrutura_altura` DOUBLE NULL, `ds_estrutura_altura` VARCHAR(255) NULL,
  `id_estrutura_esforco` INT NULL, `vl_estrutura_esforco` DOUBLE NULL, `ds_estrutura_esforco` VARCHAR(255) NULL,
  `id_material_almox` INT NULL, `ds_material_almox` VARCHAR(255) NULL, `apelido` VARCHAR(255) NULL, `ativo` TINYINT NOT NULL DEFAULT 1,
  `id_ordem_bd_vida` BIGINT NULL, `ds_ordem_bd_vida` VARCHAR(100) NULL, `dt_cadastro` DATETIME NULL, `id_usuario` INT NULL,
  `ds_usuario` VARCHAR(100) NULL, KEY `ix_prj_ponto_notavel` (`id_ponto_notavel`, `ativo`));
CREATE TABLE IF NOT EXISTS `prj_un_seccionador` (
  `id_prj` INT NULL, `id_tipo_prj_movto_item` INT NULL, `sg_tipo_prj_movto_item` VARCHAR(20) NULL,
  `ds_tipo_prj_movto_item` VARCHAR(100) NULL, `id_un_seccionador` INT NULL, `f_nox` DOUBLE NULL, `f_noy` DOUBLE NULL, `c_nox` DOUBLE NULL,
  `c_noy` DOUBLE NULL, `id_tipo_unidade` INT NULL, `ctrl_upd` TINYINT NOT NULL DEFAULT 0, `arquivo_simbologia` VARCHAR(120) NULL,
  `descricao` VARCHAR(255) NULL, `instalacao` VARCHAR(255) NULL, `id_tipo_fase_conexao` INT NULL, `sg_tipo_fase_conexao` VARCHAR(20) NULL,
  `ds_tipo_fase_conexao` VARCHAR(100) NULL, `id_regiao` INT NULL, `sg_regiao` VARCHAR(20) NULL, `ds_regiao` VARCHAR(100) NULL,
  `id_proprietario` INT NULL, `sg_proprietario` VARCHAR(20) NULL, `ds_proprietario` VARCHAR(100) NULL, `id_distribuidora` INT NULL,
  `sg_distribuidora` VARCHAR(20) NULL, `ds_distribuidora` VARCHAR(100) NULL, `id_conjunto_eletrico` INT NULL,
  `sg_conjunto_eletrico` VARCHAR(20) NULL, `ds_conjunto_eletrico` VARCHAR(100) NULL, `id_subestacao` INT NULL,
  `sg_subestacao` VARCHAR(20) NULL, `ds_subestacao` VARCHAR(100) NULL, `id_alimentador` INT NULL, `sg_alimentador` VARCHAR(20) NULL,
  `ds_alimentador` VARCHAR(100) NULL, `ativo` TINYINT NOT NULL DEFAULT 1, `id_ponto_notavel_1` INT NULL, `posicao_1` INT NULL,
  `id_ponto_notavel_2` INT NULL, `posicao_2` INT NULL, `id_ordem_bd_vida` BIGINT NULL, `ds_ordem_bd_vida` VARCHAR(100) NULL,
  `dt_cadastro` DATETIME NULL, `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL,
  KEY `ix_prj_un_seccionador` (`id_un_seccionador`, `ativo`));

-- Schemas of the warehouse, commercial and Vida systems, named by these settings (G3, G4, G7).
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES ('integracao.bd.almox', 'almox'), ('integracao.bd.linkcenter', 'linkcenter'),
  ('integracao.bd.vida', 'vida'), ('tabela.vida.ordem', 'ordem'), ('tabela.vida.campo.id.ordem', '`id_ordem`');
-- ==== end Projects, warehouse, patrimony (G1-G7): tables and procedures ====

-- ==== Service orders (H1-H8): tables and procedures ====
-- Types the service orders read (id, sigla, descricao); shared with the registration forms.
CREATE TABLE IF NOT EXISTS `tipo_situacao_os` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_situacao_os` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
INSERT IGNORE INTO `tipo_situacao_os` (`id`, `sigla`, `descricao`) VALUES (1, 'INC', 'Incluída'), (2, 'CON', 'Concluída'), (3, 'CAN', 'Cancelada');
CREATE TABLE IF NOT EXISTS `tipo_situacao_sub_os` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_situacao_sub_os` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
INSERT IGNORE INTO `tipo_situacao_sub_os` (`id`, `sigla`, `descricao`) VALUES
  (1, 'PEN', 'Pendente'), (2, 'EPR', 'Enviada para projeto'), (3, 'FPR', 'Projeto encerrado'),
  (4, 'LIB', 'Liberada para operação'), (5, 'EOP', 'Em operação'), (6, 'FOP', 'Fim da operação'),
  (7, 'APR', 'Aprovada'), (8, 'REP', 'Reprovada'), (9, 'CAN', 'Cancelada');
CREATE TABLE IF NOT EXISTS `tipo_km_movimento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_km_movimento` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
INSERT IGNORE INTO `tipo_km_movimento` (`id`, `sigla`, `descricao`) VALUES
  (1, 'ZI', 'Zero início'), (2, 'ZF', 'Zero finalizado'), (3, 'KI', 'Quilometragem inicial'), (4, 'KF', 'Quilometragem final');
CREATE TABLE IF NOT EXISTS `tipo_servico` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_servico` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `tipo_prazo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_prazo` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `tipo_motivo_projeto` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_motivo_projeto` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `tipo_motivo_liberar` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_motivo_liberar` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `tipo_motivo_cancelamento` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_motivo_cancelamento` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `regiao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `regiao` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;

-- Service order (one row per order and sub-order) and its status history.
CREATE TABLE IF NOT EXISTS `os` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_sub` INT NOT NULL DEFAULT 1,
  `dt_cadastro` DATETIME NULL,
  `dt_os` DATETIME NULL,
  `id_tipo_servico` INT NULL, `sg_tipo_servico` VARCHAR(20) NULL, `ds_tipo_servico` VARCHAR(120) NULL,
  `id_tipo_prazo` INT NULL, `sg_tipo_prazo` VARCHAR(20) NULL, `ds_tipo_prazo` VARCHAR(120) NULL,
  `prazo_execucao` DOUBLE NULL,
  `id_tipo_situacao_os` INT NULL, `sg_tipo_situacao_os` VARCHAR(20) NULL, `ds_tipo_situacao_os` VARCHAR(120) NULL,
  `id_tipo_situacao_sub_os` INT NULL, `sg_tipo_situacao_sub_os` VARCHAR(20) NULL, `ds_tipo_situacao_sub_os` VARCHAR(120) NULL,
  `dt_situacao` DATETIME NULL,
  `projeto` TINYINT NOT NULL DEFAULT 0,
  `agendamento` TINYINT NOT NULL DEFAULT 0,
  `operacao` TINYINT NOT NULL DEFAULT 0,
  `vistoria` TINYINT NOT NULL DEFAULT 0,
  `dt_projeto_ini` DATETIME NULL, `dt_projeto_fim` DATETIME NULL, `dt_liberacao` DATETIME NULL,
  `dt_agendamento` DATETIME NULL, `dt_cancelamento` DATETIME NULL,
  `ativo` TINYINT NOT NULL DEFAULT 1,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `os_situacao` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `dt_situacao` DATETIME NULL,
  `id_os` BIGINT NULL, `id_os_sub` INT NULL,
  `id_tipo_situacao_os` INT NULL, `sg_tipo_situacao_os` VARCHAR(20) NULL, `ds_tipo_situacao_os` VARCHAR(120) NULL,
  `id_tipo_situacao_sub_os` INT NULL, `sg_tipo_situacao_sub_os` VARCHAR(20) NULL, `ds_tipo_situacao_sub_os` VARCHAR(120) NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
-- Where the service is: address (ids from the CEP schema), coordinates and network assets.
CREATE TABLE IF NOT EXISTS `os_ponto_referencia` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `id_os` BIGINT NULL, `id_os_sub` INT NULL,
  `id_uf` INT NULL, `ds_uf` VARCHAR(120) NULL, `id_cidade` INT NULL, `ds_cidade` VARCHAR(120) NULL,
  `id_distrito` INT NULL, `ds_distrito` VARCHAR(120) NULL, `id_bairro` INT NULL, `ds_bairro` VARCHAR(120) NULL,
  `id_logradouro` INT NULL, `ds_logradouro` VARCHAR(255) NULL, `complemento_logradouro` VARCHAR(255) NULL,
  `f_nox` DOUBLE NULL, `f_noy` DOUBLE NULL,
  `id_regiao` INT NULL, `sg_regiao` VARCHAR(20) NULL, `ds_regiao` VARCHAR(120) NULL,
  `id_distribuidora` INT NULL, `sg_distribuidora` VARCHAR(20) NULL, `ds_distribuidora` VARCHAR(120) NULL,
  `id_conjunto_eletrico` INT NULL, `sg_conjunto_eletrico` VARCHAR(20) NULL, `ds_conjunto_eletrico` VARCHAR(120) NULL,
  `id_subestacao` INT NULL, `sg_subestacao` VARCHAR(20) NULL, `ds_subestacao` VARCHAR(120) NULL,
  `id_alimentador` INT NULL, `sg_alimentador` VARCHAR(20) NULL, `ds_alimentador` VARCHAR(120) NULL,
  `id_ponto_notavel` BIGINT NULL, `sg_ponto_notavel` VARCHAR(40) NULL, `ds_ponto_notavel` VARCHAR(120) NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
-- Project stage of an order and the motives given for it.
CREATE TABLE IF NOT EXISTS `os_projeto` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `dt_projeto` DATETIME NULL,
  `id_os` BIGINT NULL, `id_os_sub` INT NULL, `observacao` TEXT NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `os_projeto_motivo` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `id_os_projeto` BIGINT NOT NULL DEFAULT 0,
  `id_tipo_motivo_projeto` INT NULL, `ds_tipo_motivo_projeto` VARCHAR(255) NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
-- Release, scheduling and cancellation of an order.
CREATE TABLE IF NOT EXISTS `os_liberar` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `dt_liberacao` DATETIME NULL, `id_os` BIGINT NULL, `id_os_sub` INT NULL,
  `id_tipo_motivo_liberar` INT NULL, `ds_tipo_motivo_liberar` VARCHAR(120) NULL, `observacao` TEXT NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `os_agendamento` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `dt_agendamento` DATETIME NULL, `id_os` BIGINT NULL, `id_os_sub` INT NULL,
  `tempo_estimado` DOUBLE NULL, `observacao` TEXT NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `os_cancelamento` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `dt_cancelamento` DATETIME NULL, `id_os` BIGINT NULL, `id_os_sub` INT NULL,
  `id_tipo_motivo_cancelamento` INT NULL, `ds_tipo_motivo_cancelamento` VARCHAR(120) NULL, `observacao` TEXT NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);

-- Sectors, collaborators, teams and their members (ListViews of the dispatch board).
CREATE TABLE IF NOT EXISTS `setor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `setor` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `equipe` TINYINT NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `colaborador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `colaborador` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `id_setor` INT NULL, ADD COLUMN IF NOT EXISTS `sg_setor` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_setor` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `id_profissao` INT NULL, ADD COLUMN IF NOT EXISTS `sg_profissao` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_profissao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `imagem_colaborador` LONGBLOB NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `equipe` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `equipe` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `equipe_col` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `equipe_col` ADD COLUMN IF NOT EXISTS `id_equipe` INT NULL, ADD COLUMN IF NOT EXISTS `id_colaborador` INT NULL,
  ADD COLUMN IF NOT EXISTS `sg_colaborador` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `ds_colaborador` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `sg_setor` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_setor` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `sg_profissao` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_profissao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;

-- Vehicles, their brand, model and use, with the pictures shown by Load_Info_Veiculo.
CREATE TABLE IF NOT EXISTS `tipo_marca_veiculo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_marca_veiculo` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `logo_marca` LONGBLOB NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `tipo_modelo_veiculo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_modelo_veiculo` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_marca_veiculo` INT NULL, ADD COLUMN IF NOT EXISTS `imagem_lado` LONGBLOB NULL, ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `tipo_uso_veiculo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_uso_veiculo` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;
CREATE TABLE IF NOT EXISTS `veiculo` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `veiculo` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `indicativo` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `placa` VARCHAR(10) NULL, ADD COLUMN IF NOT EXISTS `versao` VARCHAR(60) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_marca_veiculo` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_marca_veiculo` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_modelo_veiculo` INT NULL, ADD COLUMN IF NOT EXISTS `sg_tipo_modelo_veiculo` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `ds_tipo_modelo_veiculo` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `id_veiculo_proprietario` INT NULL, ADD COLUMN IF NOT EXISTS `sg_veiculo_proprietario` VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_uso_veiculo` INT NULL, ADD COLUMN IF NOT EXISTS `ds_tipo_uso_veiculo` VARCHAR(120) NULL,
  ADD COLUMN IF NOT EXISTS `km_atual` INT NULL, ADD COLUMN IF NOT EXISTS `munck` TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS `imagem_frente` LONGBLOB NULL, ADD COLUMN IF NOT EXISTS `imagem_tras` LONGBLOB NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT NOT NULL DEFAULT 1;

-- Dispatch: an operation, the orders it serves, its teams, their members and vehicles.
-- `situacao` 1 marks a team or vehicle link in force (the readers ask for it; new links start so).
CREATE TABLE IF NOT EXISTS `processo_operacao` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `dt_processo` DATETIME NULL, `observacao` TEXT NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `processo_os` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `id_processo_operacao` BIGINT NULL, `dt_processo_os` DATETIME NULL,
  `id_os` BIGINT NULL, `id_os_sub` INT NULL,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `processo_equipe` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `id_processo_operacao` BIGINT NULL,
  `id_equipe` INT NULL, `sg_equipe` VARCHAR(20) NULL, `ds_equipe` VARCHAR(120) NULL,
  `situacao` TINYINT NOT NULL DEFAULT 1, `ativo` TINYINT NOT NULL DEFAULT 1,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `processo_equipe_col` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `id_processo_equipe` BIGINT NULL, `id_processo_operacao` BIGINT NULL,
  `id_equipe` INT NULL, `sg_equipe` VARCHAR(20) NULL, `ds_equipe` VARCHAR(120) NULL,
  `dt_processo_col` DATETIME NULL,
  `id_colaborador` INT NULL, `sg_colaborador` VARCHAR(40) NULL, `ds_colaborador` VARCHAR(120) NULL,
  `situacao` TINYINT NOT NULL DEFAULT 1, `ativo` TINYINT NOT NULL DEFAULT 1,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `processo_equipe_vei` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `id_processo_operacao` BIGINT NULL,
  `id_equipe` INT NULL, `sg_equipe` VARCHAR(20) NULL, `ds_equipe` VARCHAR(120) NULL,
  `dt_processo_vei` DATETIME NULL,
  `id_veiculo` INT NULL, `sg_veiculo` VARCHAR(20) NULL, `ds_veiculo` VARCHAR(120) NULL,
  `situacao` TINYINT NOT NULL DEFAULT 1, `ativo` TINYINT NOT NULL DEFAULT 1,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
-- Mileage readings of a vehicle in an operation, and its latest reading (one row per vehicle).
CREATE TABLE IF NOT EXISTS `processo_veiculo_mov` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `dt_cadastro` DATETIME NULL, `id_processo_operacao` BIGINT NULL,
  `id_veiculo` INT NULL, `sg_veiculo` VARCHAR(20) NULL, `ds_veiculo` VARCHAR(120) NULL,
  `dt_processo_vei_mov` DATETIME NULL,
  `id_tipo_km_movimento` INT NULL, `sg_tipo_km_movimento` VARCHAR(20) NULL, `ds_tipo_km_movimento` VARCHAR(120) NULL,
  `km` INT NULL, `km_anterior` INT NULL, `km_total` INT NULL,
  `ativo` TINYINT NOT NULL DEFAULT 1,
  `id_usuario` INT NULL, `ds_usuario` VARCHAR(120) NULL
);
CREATE TABLE IF NOT EXISTS `processo_veiculo_grid` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_veiculo` INT NULL, `id_processo` BIGINT NULL, `id_tipo_km_movimento` INT NULL, `km_atual` INT NULL,
  UNIQUE KEY `ux_processo_veiculo_grid_veiculo` (`id_veiculo`)
);

-- Grid columns of the service-order board (Carrega_DataGrid_Fill reads them).
INSERT INTO `search_setting` (`schema_name`, `table_name`, `column_name`, `column_friend`, `type`, `alignment`, `filter`, `order`, `visible_grid`, `visible_search`) VALUES
  ('falcon', 'vw_operacao_os', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os', 'ds_tipo_servico', 'Serviço', 'txt', 'E', 1, 3, 1, 1),
  ('falcon', 'vw_operacao_os', 'ds_tipo_situacao_sub_os', 'Situação', 'txt', 'E', 1, 4, 1, 1),
  ('falcon', 'vw_operacao_os_pendente', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os_pendente', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os_pendente', 'ds_tipo_servico', 'Serviço', 'txt', 'E', 1, 3, 1, 1),
  ('falcon', 'vw_operacao_os_projeto', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os_projeto', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os_projeto', 'dt_projeto_ini', 'Projeto', 'dtp', 'C', 0, 3, 1, 1),
  ('falcon', 'vw_operacao_os_liberada', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os_liberada', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os_liberada', 'dt_liberacao', 'Liberação', 'dtp', 'C', 0, 3, 1, 1),
  ('falcon', 'vw_operacao_os_agendamento', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os_agendamento', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os_agendamento', 'dt_agendamento', 'Agendamento', 'dtp', 'C', 0, 3, 1, 1),
  ('falcon', 'vw_processo_operacao_equipe_os', 'id_processo_operacao', 'Processo', 'txt', 'D', 0, 1, 1, 1),
  ('falcon', 'vw_processo_operacao_equipe_os', 'id_os', 'OS', 'txt', 'D', 1, 2, 1, 1),
  ('falcon', 'vw_processo_operacao_equipe_os', 'id_os_sub', 'Sub', 'txt', 'D', 0, 3, 1, 1),
  ('falcon', 'vw_processo_operacao_equipe_os', 'sg_equipe', 'Equipe', 'txt', 'E', 1, 4, 1, 1),
  ('falcon', 'processo_veiculo_mov', 'dt_processo_vei_mov', 'Data', 'dtp', 'C', 0, 1, 1, 1),
  ('falcon', 'processo_veiculo_mov', 'ds_tipo_km_movimento', 'Movimento', 'txt', 'E', 1, 2, 1, 1),
  ('falcon', 'processo_veiculo_mov', 'km', 'Km', 'txt', 'D', 0, 3, 1, 1),
  ('falcon', 'processo_veiculo_mov', 'km_total', 'Km total', 'txt', 'D', 0, 4, 1, 1);

-- ==== end Service orders (H1-H8): tables and procedures ====

-- ==== Business rules (K1-K5): tables and procedures ====
-- Rules (permission value) of each user's access profile (Get_Rule_Acess_Profile).
CREATE TABLE IF NOT EXISTS `cnf_user_access_profile` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `id_user` INT NOT NULL DEFAULT 0,
  `id_profile` INT NOT NULL DEFAULT 0,
  `vl_rules` INT NULL
);
-- Phase connection types: code, number of phases, neutral flag.
CREATE TABLE IF NOT EXISTS `tipo_fase_conexao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tipo_fase_conexao` ADD COLUMN IF NOT EXISTS `sigla` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL, ADD COLUMN IF NOT EXISTS `neutro` TINYINT(1) NOT NULL DEFAULT 0;
-- Network assets: the columns the business rules and the feeder current flow read.
CREATE TABLE IF NOT EXISTS `eq_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_seccionador` ADD COLUMN IF NOT EXISTS `id_situacao_eq_seccionador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_posicao_eq_seccionador` INT NULL;
CREATE TABLE IF NOT EXISTS `eq_medidor` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `eq_medidor` ADD COLUMN IF NOT EXISTS `id_tipo_fase_conexao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_tipo_fases_polos` INT NULL;
CREATE TABLE IF NOT EXISTS `un_transformador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_transformador` ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL,
  ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL, ADD COLUMN IF NOT EXISTS `id_tipo_fase_conexao_secundaria` INT NULL;
CREATE TABLE IF NOT EXISTS `segmento_baixa_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_baixa_tensao` ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL, ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL;
CREATE TABLE IF NOT EXISTS `segmento_media_tensao` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `segmento_media_tensao` ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL, ADD COLUMN IF NOT EXISTS `qt_fases` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL, ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_seccionador` INT NULL;
CREATE TABLE IF NOT EXISTS `un_seccionador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `un_seccionador` ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL, ADD COLUMN IF NOT EXISTS `id_alimentador` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_1` INT NULL, ADD COLUMN IF NOT EXISTS `posicao_1` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_ponto_notavel_2` INT NULL, ADD COLUMN IF NOT EXISTS `posicao_2` INT NULL;
CREATE TABLE IF NOT EXISTS `alimentador` (`id` INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `alimentador` ADD COLUMN IF NOT EXISTS `id_subestacao` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_un_seccionador` INT NULL, ADD COLUMN IF NOT EXISTS `id_ponto_notavel` INT NULL;
-- Feeder current flow: disconnector units of each feeder with their sequence (Mod_Current_Flow).
CREATE TABLE IF NOT EXISTS `flx_uns` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `id_subestacao` INT NULL, `id_alimentador` INT NULL, `id_un_seccionador` INT NULL,
  `id_ponto_notavel_1` INT NULL, `posicao_1` INT NULL, `id_ponto_notavel_2` INT NULL, `posicao_2` INT NULL,
  `sequencia` INT NULL
);
-- Units that follow a parent unit, with their sequence.
CREATE TABLE IF NOT EXISTS `flx_uns_det` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_parent` INT NULL, `id_un_seccionador` INT NULL, `sequencia` INT NULL
);
-- Every unit fed through a parent unit (Get_Criterion_Flx_Uns_All).
CREATE TABLE IF NOT EXISTS `flx_uns_all` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_parent` INT NULL, `id_un_seccionador` INT NULL
);
-- Medium-voltage segments of each feeder unit.
CREATE TABLE IF NOT EXISTS `flx_smt` (
  `id` INT AUTO_INCREMENT PRIMARY KEY, `id_subestacao` INT NULL, `id_alimentador` INT NULL, `id_un_seccionador` INT NULL
);
-- Medium-voltage segments under a parent unit, with their sequence.
CREATE TABLE IF NOT EXISTS `flx_smt_det` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `id_subestacao` INT NULL, `id_alimentador` INT NULL, `id_parent` INT NULL, `id_segmento_media_tensao` INT NULL,
  `id_ponto_notavel_1` INT NULL, `id_ponto_notavel_2` INT NULL, `sequencia` INT NULL
);
-- Segments numbered by the direction-of-flow trial walk (Teste_Flecha_1, Teste_Flecha_2).
CREATE TABLE IF NOT EXISTS `teste_flecha` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `id_segmento_media_tensao` INT NULL, `id_un_seccionador` INT NULL,
  `id_ponto_notavel_1` INT NULL, `posicao_1` INT NULL, `id_ponto_notavel_2` INT NULL, `posicao_2` INT NULL,
  `sequencia` INT NULL, `sequencia_det` INT NULL
);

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
-- Unit views the map settings read (symbol types, street coordinates).
CREATE OR REPLACE VIEW `vw_un_consumidor` AS SELECT `t`.* FROM `un_consumidor` `t`;
CREATE OR REPLACE VIEW `vw_un_transformador` AS SELECT `t`.* FROM `un_transformador` `t`;
CREATE OR REPLACE VIEW `vw_un_compensador_reativo` AS SELECT `t`.* FROM `un_compensador_reativo` `t`;
CREATE OR REPLACE VIEW `vw_un_regulador` AS SELECT `t`.* FROM `un_regulador` `t`;
CREATE OR REPLACE VIEW `vw_un_seccionador` AS SELECT `t`.* FROM `un_seccionador` `t`;

-- ==== end Map settings (E1-E5): views ====

-- ==== Asset movements part 1 (F1-F6): views ====

CREATE OR REPLACE VIEW `vw_ponto_notavel` AS SELECT * FROM `ponto_notavel`;
CREATE OR REPLACE VIEW `vw_eq_transformador` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_transformador` `t1` LEFT JOIN `eq_transformador_dlo` `t3` ON `t3`.`id` = `t1`.`id`;
CREATE OR REPLACE VIEW `vw_eq_seccionador` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_seccionador` `t1` LEFT JOIN `eq_seccionador_dlo` `t3` ON `t3`.`id` = `t1`.`id`;
CREATE OR REPLACE VIEW `vw_eq_regulador` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_regulador` `t1` LEFT JOIN `eq_regulador_dlo` `t3` ON `t3`.`id` = `t1`.`id`;
CREATE OR REPLACE VIEW `vw_eq_compensador_reativo` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_compensador_reativo` `t1` LEFT JOIN `eq_compensador_reativo_dlo` `t3` ON `t3`.`id` = `t1`.`id`;
CREATE OR REPLACE VIEW `vw_un_transformador` AS SELECT * FROM `un_transformador`;
CREATE OR REPLACE VIEW `vw_un_regulador` AS SELECT * FROM `un_regulador`;
CREATE OR REPLACE VIEW `vw_un_seccionador` AS SELECT * FROM `un_seccionador`;
CREATE OR REPLACE VIEW `vw_un_compensador_reativo` AS SELECT * FROM `un_compensador_reativo`;
CREATE OR REPLACE VIEW `vw_un_consumidor` AS
  SELECT `t1`.*, `t2`.`id_subestacao`, `t2`.`id_alimentador`, `t2`.`id_un_transformador`, `t2`.`id_un_seccionador`, `t2`.`id_ponto_notavel`
    FROM `un_consumidor` `t1` LEFT JOIN `un_consumidor_dlo` `t2` ON `t2`.`id` = `t1`.`id`;
CREATE OR REPLACE VIEW `vw_ponto_iluminacao` AS
  SELECT `t1`.*, `t3`.`id_subestacao`, `t3`.`id_alimentador`, `t3`.`id_un_transformador`, `t3`.`id_ponto_notavel`
    FROM `ponto_iluminacao` `t1` LEFT JOIN `ponto_iluminacao_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

-- ==== end Asset movements part 1 (F1-F6): views ====

-- ==== Asset movements part 2 (F7-F12): views ====

CREATE OR REPLACE VIEW `vw_conjunto_medicao` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `conjunto_medicao` `t1` LEFT JOIN `conjunto_medicao_dlo` `t3` ON `t3`.`id` = `t1`.`id`;
CREATE OR REPLACE VIEW `vw_eq_medidor` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_medidor` `t1` LEFT JOIN `eq_medidor_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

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
-- The service-order board: every order, and one view per column of the board.
CREATE OR REPLACE VIEW `vw_operacao_os` AS
  SELECT `os`.* FROM `os`;
CREATE OR REPLACE VIEW `vw_operacao_os_pendente` AS
  SELECT * FROM `vw_operacao_os` WHERE `projeto` = 0 AND `agendamento` = 0 AND `operacao` = 0;
CREATE OR REPLACE VIEW `vw_operacao_os_projeto` AS
  SELECT * FROM `vw_operacao_os` WHERE `projeto` = 1 AND `agendamento` = 0 AND `operacao` = 0;
CREATE OR REPLACE VIEW `vw_operacao_os_liberada` AS
  SELECT * FROM `vw_operacao_os` WHERE `projeto` IN (0, 2) AND `operacao` = 1;
CREATE OR REPLACE VIEW `vw_operacao_os_agendamento` AS
  SELECT * FROM `vw_operacao_os` WHERE `projeto` IN (0, 2) AND `operacao` IN (0, 1, 2) AND `agendamento` = 1;
-- Teams of each operation with the orders the operation serves.
CREATE OR REPLACE VIEW `vw_processo_operacao_equipe_os` AS
  SELECT `pe`.`id`, `pe`.`id_processo_operacao`, `po`.`id_os`, `po`.`id_os_sub`, `pe`.`id_equipe`, `pe`.`sg_equipe`, `pe`.`ds_equipe`,
         `pe`.`situacao`, `pe`.`ativo`
    FROM `processo_equipe` `pe` JOIN `processo_os` `po` ON `po`.`id_processo_operacao` = `pe`.`id_processo_operacao`;
-- Vehicles for the dispatch lists (in use / in the yard) and their pictures.
CREATE OR REPLACE VIEW `vw_veiculo_operacao` AS
  SELECT `v`.`id`, `v`.`sigla`, `v`.`descricao`, `v`.`indicativo`, `v`.`placa`, `v`.`id_tipo_uso_veiculo`, `v`.`ds_tipo_uso_veiculo`,
         `v`.`km_atual`, `v`.`imagem_frente`, `v`.`imagem_tras`, `v`.`ativo`
    FROM `veiculo` `v`;

-- ==== end Service orders (H1-H8): views ====

-- ==== Business rules (K1-K5): views ====
-- Segment and meter views the business rules and the current flow read.
CREATE OR REPLACE VIEW `vw_segmento_baixa_tensao` AS SELECT `t`.* FROM `segmento_baixa_tensao` `t`;
CREATE OR REPLACE VIEW `vw_segmento_media_tensao` AS SELECT `t`.* FROM `segmento_media_tensao` `t`;

-- ==== end Business rules (K1-K5): views ====
