-- Commercial schema (setting integracao.bd.linkcenter): the consumer units of the billing system,
-- linked back to the main schema by id_falcon.
CREATE DATABASE IF NOT EXISTS `linkcenter` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE `linkcenter`;

CREATE TABLE IF NOT EXISTS `uc` (`id` BIGINT PRIMARY KEY);
ALTER TABLE `uc` ADD COLUMN IF NOT EXISTS `id_falcon` BIGINT NULL;
