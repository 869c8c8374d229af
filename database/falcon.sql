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
