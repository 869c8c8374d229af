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
