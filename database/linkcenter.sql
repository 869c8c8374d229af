-- Commercial schema (setting integracao.bd.linkcenter): the consumer units of the billing system,
-- linked back to the main schema by id_falcon.
CREATE DATABASE IF NOT EXISTS `linkcenter` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE `linkcenter`;

CREATE TABLE IF NOT EXISTS `uc` (`id` BIGINT PRIMARY KEY);
ALTER TABLE `uc` ADD COLUMN IF NOT EXISTS `id_falcon` BIGINT NULL;

-- Commercial service orders and their sub-orders.
CREATE TABLE IF NOT EXISTS `os` (`sequencia_os` BIGINT PRIMARY KEY);
ALTER TABLE `os` ADD COLUMN IF NOT EXISTS `id` BIGINT NULL, ADD COLUMN IF NOT EXISTS `id_sub` INT NULL,
  ADD COLUMN IF NOT EXISTS `id_class_comercial` VARCHAR(20) NULL, ADD COLUMN IF NOT EXISTS `descr_class_comercial` VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS `data_conclusao` DATETIME NULL, ADD COLUMN IF NOT EXISTS `status` VARCHAR(40) NULL, ADD COLUMN IF NOT EXISTS `status_sub` VARCHAR(40) NULL;
