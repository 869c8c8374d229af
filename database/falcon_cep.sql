-- CEP (postal address) schema (setting integracao.bd.cep_nss): the address levels a form
-- cascades through, state > city > district > neighbourhood > street. Forms name their boxes
-- Txt_Id_Cep_<level> / Txt_Ds_Cep_<level>; the tables are the level names without "cep_".
CREATE DATABASE IF NOT EXISTS `falcon_cep` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE `falcon_cep`;

CREATE TABLE IF NOT EXISTS `uf` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `sigla` VARCHAR(2) NULL,
  `descricao` VARCHAR(60) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);

CREATE TABLE IF NOT EXISTS `cidade` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_uf` INT NULL,
  `descricao` VARCHAR(100) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);

CREATE TABLE IF NOT EXISTS `distrito` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_uf` INT NULL,
  `id_cidade` INT NULL,
  `descricao` VARCHAR(100) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);

CREATE TABLE IF NOT EXISTS `bairro` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_uf` INT NULL,
  `id_cidade` INT NULL,
  `id_distrito` INT NULL,
  `descricao` VARCHAR(100) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);

CREATE TABLE IF NOT EXISTS `logradouro` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `id_uf` INT NULL,
  `id_cidade` INT NULL,
  `id_distrito` INT NULL,
  `id_bairro` INT NULL,
  `descricao` VARCHAR(150) NULL,
  `ativo` TINYINT(1) NOT NULL DEFAULT 1
);
