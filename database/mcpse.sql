-- MCPSE schema (setting integracao.bd.mcpse_nss): the patrimony code tables that the settings
-- of cnf_pat_* name in table_mcpse (TUC, UAR, TI, attribute tables), each row an official code
-- (id_aneel) and its description, read by Clas_Mcpse and Clas_Patrimony, and tipo_bem, the asset
-- types of each TUC.
CREATE DATABASE IF NOT EXISTS `mcpse` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE `mcpse`;

CREATE TABLE `tuc` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_aneel` VARCHAR(10) NULL,
  `descricao` VARCHAR(150) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);

CREATE TABLE `uar` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_tuc` INT NULL,
  `id_aneel` VARCHAR(3) NULL,
  `descricao` VARCHAR(150) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);

CREATE TABLE `ti` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_aneel` VARCHAR(2) NULL,
  `descricao` VARCHAR(150) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);

-- Attribute code table (A2..A6 codes of a TUC).
CREATE TABLE `atributo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_aneel` VARCHAR(3) NULL,
  `descricao` VARCHAR(150) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);

CREATE TABLE `tipo_bem` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_aneel` VARCHAR(10) NULL,
  `id_tuc` INT NULL,
  `descricao` VARCHAR(150) NULL,
  `tb_a2` VARCHAR(64) NULL,
  `tb_a3` VARCHAR(64) NULL,
  `tb_a4` VARCHAR(64) NULL,
  `tb_a5` VARCHAR(64) NULL,
  `tb_a6` VARCHAR(64) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);
