-- Audit schema (setting integracao.bd.auditoria): the changes of every audited table, read by
-- Frm_Visualiza_Auditoria. The host program or triggers fill it.
CREATE DATABASE IF NOT EXISTS `falcon_audit` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE `falcon_audit`;

CREATE TABLE `auditoria` (
  `id` BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `schema_name` VARCHAR(64) NOT NULL,
  `table_name` VARCHAR(64) NOT NULL,
  `id_registro` BIGINT NOT NULL,
  `operacao` VARCHAR(10) NOT NULL,
  `dt_operacao` DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  `id_usuario` BIGINT NULL,
  `ds_usuario` VARCHAR(100) NULL,
  `ds_alteracao` TEXT NULL,
  KEY `ix_auditoria_registro` (`schema_name`, `table_name`, `id_registro`, `dt_operacao`)
);
