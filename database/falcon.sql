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

-- Schemas the registration helpers read (B10 address cascade, B12 patrimony codes).
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES
  ('integracao.bd.cep_nss', 'falcon_cep'),
  ('integracao.bd.mcpse_nss', 'falcon_mcpse');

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

-- ==== end Asset movements part 3 (F13-F18): tables and procedures ====

-- ==== Projects, warehouse, patrimony (G1-G7): tables and procedures ====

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

-- ==== end Asset movements part 3 (F13-F18): views ====

-- ==== Projects, warehouse, patrimony (G1-G7): views ====

-- ==== end Projects, warehouse, patrimony (G1-G7): views ====

-- ==== Service orders (H1-H8): views ====

-- ==== end Service orders (H1-H8): views ====

-- ==== Business rules (K1-K5): views ====

-- ==== end Business rules (K1-K5): views ====
