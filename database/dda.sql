-- DDA schema (setting integracao.bd.dda_nss): the code tables of the regulator's distribution data
-- dictionary, read by Clas_Dda. Each holds id, id_aneel, descricao and, for some, valor or phase columns.
CREATE DATABASE IF NOT EXISTS `dda` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE `dda`;

CREATE TABLE IF NOT EXISTS `tuni` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tuni`
  ADD COLUMN IF NOT EXISTS `id_aneel` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(150) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;

CREATE TABLE IF NOT EXISTS `tten` (`id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE `tten`
  ADD COLUMN IF NOT EXISTS `id_aneel` VARCHAR(10) NULL,
  ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(150) NULL,
  ADD COLUMN IF NOT EXISTS `valor` DECIMAL(12,3) NULL,
  ADD COLUMN IF NOT EXISTS `ativo` TINYINT(1) NOT NULL DEFAULT 1;
