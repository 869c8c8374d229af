-- Vida schema (setting integracao.bd.vida): the work orders the settings tabela.vida.ordem and
-- tabela.vida.campo.id.ordem name.
CREATE DATABASE IF NOT EXISTS `vida` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE `vida`;

CREATE TABLE IF NOT EXISTS `ordem` (`id_ordem` BIGINT PRIMARY KEY);
ALTER TABLE `ordem` ADD COLUMN IF NOT EXISTS `descricao` VARCHAR(100) NULL;
