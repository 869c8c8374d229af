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

-- ==== end Asset movements part 1 (F1-F6): tables and procedures ====

-- ==== Asset movements part 2 (F7-F12): tables and procedures ====

-- ==== end Asset movements part 2 (F7-F12): tables and procedures ====

-- ==== Asset movements part 3 (F13-F18): tables and procedures ====

-- ==== end Asset movements part 3 (F13-F18): tables and procedures ====

-- ==== Projects, warehouse, patrimony (G1-G7): tables and procedures ====

-- ==== end Projects, warehouse, patrimony (G1-G7): tables and procedures ====

-- ==== Service orders (H1-H8): tables and procedures ====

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

-- ==== end Asset movements part 1 (F1-F6): views ====

-- ==== Asset movements part 2 (F7-F12): views ====

-- ==== end Asset movements part 2 (F7-F12): views ====

-- ==== Asset movements part 3 (F13-F18): views ====

-- ==== end Asset movements part 3 (F13-F18): views ====

-- ==== Projects, warehouse, patrimony (G1-G7): views ====

-- ==== end Projects, warehouse, patrimony (G1-G7): views ====

-- ==== Service orders (H1-H8): views ====

-- ==== end Service orders (H1-H8): views ====

-- ==== Business rules (K1-K5): views ====
-- Segment and meter views the business rules and the current flow read.
CREATE OR REPLACE VIEW `vw_segmento_baixa_tensao` AS SELECT `t`.* FROM `segmento_baixa_tensao` `t`;
CREATE OR REPLACE VIEW `vw_segmento_media_tensao` AS SELECT `t`.* FROM `segmento_media_tensao` `t`;
CREATE OR REPLACE VIEW `vw_eq_medidor` AS SELECT `t`.* FROM `eq_medidor` `t`;

-- ==== end Business rules (K1-K5): views ====
