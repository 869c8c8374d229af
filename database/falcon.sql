-- Main schema of Falcon_Dic: the settings table, search_setting, and the tables, stored procedures,
-- seed rows and views the jobs read and write.

CREATE DATABASE IF NOT EXISTS `falcon` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;

USE `falcon`;

SET FOREIGN_KEY_CHECKS = 0;

CREATE TABLE `alimentador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `caracteristica` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_estrutura_material` int(11) DEFAULT NULL,
  `id_estrutura_tipo` int(11) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `clientes_medidores_pendentes` (
  `id` bigint(20) NOT NULL,
  `id_eq_medidor_new` bigint(20) NOT NULL,
  `id_eq_medidor_old` bigint(20) NOT NULL,
  `dt_movimento` datetime NOT NULL,
  `zlc` varchar(20) DEFAULT NULL,
  `verifica` tinyint(4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`id`,`id_eq_medidor_new`,`id_eq_medidor_old`,`dt_movimento`)
);

CREATE TABLE `clientes_pendentes` (
  `id` bigint(20) NOT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `zlc` varchar(20) DEFAULT NULL,
  `id_eq_medidor` bigint(20) DEFAULT NULL,
  `dt_conexao` datetime DEFAULT NULL,
  `verifica` tinyint(4) NOT NULL DEFAULT 0,
  `id_falcon` bigint(20) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `clientes_pendentes_desativacao` (
  `id` bigint(20) NOT NULL,
  `id_eq_medidor` bigint(20) NOT NULL,
  `id_ramal_ligacao` bigint(20) NOT NULL,
  `dt_movimento` datetime NOT NULL,
  `verifica` tinyint(4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`id`,`id_eq_medidor`,`id_ramal_ligacao`,`dt_movimento`)
);

CREATE TABLE `clientes_pendentes_ligacao` (
  `id` bigint(20) NOT NULL,
  `id_seq_fatd` bigint(20) NOT NULL,
  `verifica` tinyint(4) NOT NULL DEFAULT 0,
  `id_falcon` bigint(20) DEFAULT NULL,
  PRIMARY KEY (`id`,`id_seq_fatd`)
);

CREATE TABLE `clientes_pendentes_outros` (
  `id` bigint(20) NOT NULL,
  `id_seq_fatd` bigint(20) NOT NULL,
  `verifica` tinyint(4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`id`,`id_seq_fatd`)
);

CREATE TABLE `clientes_pendentes_troca` (
  `id` bigint(20) NOT NULL,
  `id_seq_fatd` bigint(20) NOT NULL,
  `id_seq_sub_fatd` bigint(20) NOT NULL,
  `verifica` tinyint(4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`id`,`id_seq_fatd`,`id_seq_sub_fatd`)
);

CREATE TABLE `clientes_ramal_pendentes` (
  `id` bigint(20) NOT NULL,
  `id_seq_fatd` bigint(20) NOT NULL,
  `verifica` tinyint(4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`id`,`id_seq_fatd`)
);

CREATE TABLE `cnf_epsg` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `epsg` int(11) NOT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_layer` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ordem` int(11) NOT NULL DEFAULT 0,
  `descricao` varchar(100) DEFAULT NULL,
  `table_layer` varchar(64) DEFAULT NULL,
  `geometria` varchar(20) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_layer_dsh` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_cnf_layer` int(11) NOT NULL DEFAULT 0,
  `ds_cnf_layer` varchar(100) DEFAULT NULL,
  `id_cnf_layer_rules` int(11) NOT NULL DEFAULT 0,
  `ds_cnf_layer_rules` varchar(100) DEFAULT NULL,
  `minscale` double DEFAULT NULL,
  `maxscale` double DEFAULT NULL,
  `minzoom` double DEFAULT NULL,
  `maxzoom` double DEFAULT NULL,
  `visible` tinyint(1) DEFAULT NULL,
  `ln_color` int(10) unsigned DEFAULT NULL,
  `ln_smartsize` int(11) DEFAULT NULL,
  `ln_width` int(11) DEFAULT NULL,
  `ln_style` varchar(20) DEFAULT NULL,
  `ln_pattern` varchar(20) DEFAULT NULL,
  `ln_outlinecolor` int(10) unsigned DEFAULT NULL,
  `ln_outlinepattern` varchar(20) DEFAULT NULL,
  `ln_outlinestyle` varchar(20) DEFAULT NULL,
  `mk_outlinewidth` int(11) DEFAULT NULL,
  `mk_size` int(11) DEFAULT NULL,
  `mk_color` int(10) unsigned DEFAULT NULL,
  `mk_outlinecolor` int(10) unsigned DEFAULT NULL,
  `lb_position` varchar(20) DEFAULT NULL,
  `lb_font_size` int(11) DEFAULT NULL,
  `lb_font_name` varchar(60) DEFAULT NULL,
  `lb_fontcolor` int(10) unsigned DEFAULT NULL,
  `lb_alignment` varchar(20) DEFAULT NULL,
  `lb_color` int(10) unsigned DEFAULT NULL,
  `lb_outlinecolor` int(10) unsigned DEFAULT NULL,
  `lb_outlinestyle` varchar(20) DEFAULT NULL,
  `lb_allocator` tinyint(1) DEFAULT NULL,
  `lb_field` varchar(64) DEFAULT NULL,
  `lb_visible` tinyint(1) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_layer_rules` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(100) DEFAULT NULL,
  `id_cnf_layer` int(11) NOT NULL DEFAULT 0,
  `ds_cnf_layer` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_layer_rules_det` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_cnf_layer_rules` int(11) NOT NULL DEFAULT 0,
  `ds_cnf_layer_rules` varchar(100) DEFAULT NULL,
  `id_column_name` int(11) DEFAULT NULL,
  `column_name` varchar(64) DEFAULT NULL,
  `operador` varchar(10) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_pat_atr` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `table_name` varchar(64) DEFAULT NULL,
  `table_mcpse` varchar(64) DEFAULT NULL,
  `column_name` varchar(64) DEFAULT NULL,
  `id_tuc` int(11) DEFAULT NULL,
  `type_attribute` varchar(20) DEFAULT NULL,
  `value_default` varchar(20) DEFAULT NULL,
  `rule` varchar(255) DEFAULT NULL,
  `vigencia` date DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_pat_atr_det` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `table_name` varchar(64) DEFAULT NULL,
  `id_table_name` int(11) DEFAULT NULL,
  `table_mcpse` varchar(64) DEFAULT NULL,
  `id_atr` int(11) DEFAULT NULL,
  `id_tuc` int(11) DEFAULT NULL,
  `rule` varchar(255) DEFAULT NULL,
  `vigencia` date DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_pat_cm` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `table_name` varchar(64) DEFAULT NULL,
  `table_mcpse` varchar(64) DEFAULT NULL,
  `column_name` varchar(64) DEFAULT NULL,
  `id_tuc` int(11) DEFAULT NULL,
  `type_attribute` varchar(20) DEFAULT NULL,
  `value_default` varchar(20) DEFAULT NULL,
  `rule` varchar(255) DEFAULT NULL,
  `vigencia` date DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_pat_ti` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `table_name` varchar(64) DEFAULT NULL,
  `table_mcpse` varchar(64) DEFAULT NULL,
  `column_name` varchar(64) DEFAULT NULL,
  `id_table_name` int(11) DEFAULT NULL,
  `id_ti` int(11) DEFAULT NULL,
  `vigencia` date DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_pat_tuc` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `table_name` varchar(64) DEFAULT NULL,
  `table_mcpse` varchar(64) DEFAULT NULL,
  `column_name` varchar(64) DEFAULT NULL,
  `id_default` int(11) DEFAULT NULL,
  `vigencia` date DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_pat_tuc_det` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `table_name` varchar(64) DEFAULT NULL,
  `id_table_name` int(11) DEFAULT NULL,
  `table_mcpse` varchar(64) DEFAULT NULL,
  `id_tuc` int(11) DEFAULT NULL,
  `vigencia` date DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_pat_uar` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `table_name` varchar(64) DEFAULT NULL,
  `table_mcpse` varchar(64) DEFAULT NULL,
  `column_name` varchar(64) DEFAULT NULL,
  `id_default` int(11) DEFAULT NULL,
  `id_tuc` int(11) DEFAULT NULL,
  `vigencia` date DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_pat_uar_det` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `table_name` varchar(64) DEFAULT NULL,
  `id_table_name` int(11) DEFAULT NULL,
  `table_mcpse` varchar(64) DEFAULT NULL,
  `id_uar` int(11) DEFAULT NULL,
  `id_tuc` int(11) DEFAULT NULL,
  `vigencia` date DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_access_profile` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_user` int(11) NOT NULL DEFAULT 0,
  `id_profile` int(11) NOT NULL DEFAULT 0,
  `vl_rules` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_display_index` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_user` int(11) NOT NULL DEFAULT 0,
  `ds_user` varchar(100) DEFAULT NULL,
  `fr_name` varchar(100) NOT NULL DEFAULT '',
  `ob_name` varchar(100) NOT NULL DEFAULT '',
  `cl_user` int(11) NOT NULL DEFAULT 0,
  `dp_user` int(11) NOT NULL DEFAULT 0,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`),
  KEY `ix_cnf_user_display_index_user` (`id_user`,`fr_name`,`ob_name`)
);

CREATE TABLE `cnf_user_dsh` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_user` int(11) NOT NULL DEFAULT 0,
  `ds_user` varchar(100) DEFAULT NULL,
  `vd_backcolor` varchar(40) DEFAULT NULL,
  `vd_font_name` varchar(60) DEFAULT NULL,
  `vd_selectioncolor` varchar(40) DEFAULT NULL,
  `vd_selectionoutlineonly` int(11) DEFAULT NULL,
  `vd_seleciontransparency` int(11) DEFAULT NULL,
  `vd_selectionwidth` int(11) DEFAULT NULL,
  `na_backcolor` varchar(40) DEFAULT NULL,
  `na_rose_backcolor` varchar(40) DEFAULT NULL,
  `na_rose_bordercolor` varchar(40) DEFAULT NULL,
  `na_font_name` varchar(60) DEFAULT NULL,
  `na_font_size` double DEFAULT NULL,
  `na_font_bold` int(11) DEFAULT NULL,
  `na_font_italic` int(11) DEFAULT NULL,
  `na_font_strikeout` int(11) DEFAULT NULL,
  `na_font_underline` int(11) DEFAULT NULL,
  `na_forecolor` varchar(40) DEFAULT NULL,
  `na_style` int(11) DEFAULT NULL,
  `na_transparent` int(11) DEFAULT NULL,
  `sc_backcolor` varchar(40) DEFAULT NULL,
  `sc_dividercolor1` varchar(40) DEFAULT NULL,
  `sc_dividercolor2` varchar(40) DEFAULT NULL,
  `sc_font_name` varchar(60) DEFAULT NULL,
  `sc_font_size` double DEFAULT NULL,
  `sc_font_bold` int(11) DEFAULT NULL,
  `sc_font_italic` int(11) DEFAULT NULL,
  `sc_font_strikeout` int(11) DEFAULT NULL,
  `sc_font_underline` int(11) DEFAULT NULL,
  `sc_forecolor` varchar(40) DEFAULT NULL,
  `sc_transparent` int(11) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_filter` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_user` int(11) NOT NULL DEFAULT 0,
  `ds_user` varchar(100) NOT NULL DEFAULT '',
  `key_user` varchar(100) NOT NULL DEFAULT '',
  `table_name` varchar(64) NOT NULL DEFAULT '',
  `filter_user` text DEFAULT NULL,
  `filter_system` text DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_frm` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_user` int(11) NOT NULL DEFAULT 0,
  `ds_user` varchar(100) DEFAULT NULL,
  `fr_name` varchar(100) NOT NULL DEFAULT '',
  `fr_height` int(11) NOT NULL DEFAULT 600,
  `fr_width` int(11) NOT NULL DEFAULT 800,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`),
  KEY `ix_cnf_user_frm_user` (`id_user`,`fr_name`)
);

CREATE TABLE `cnf_user_obj_pip` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_tipo_eq_partida_iluminacao` int(11) DEFAULT NULL,
  `id_tipo_lampada` int(11) DEFAULT NULL,
  `arq_simb_atv` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_obj_pnt` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_tipo_ponto_notavel` int(11) DEFAULT NULL,
  `id_estrutura_tipo` int(11) DEFAULT NULL,
  `id_estrutura_material` int(11) DEFAULT NULL,
  `arq_simb_atv` varchar(120) DEFAULT NULL,
  `arq_simb_dst` varchar(120) DEFAULT NULL,
  `arq_simb_prj` varchar(120) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_obj_ppt` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_pn_estrutura_protecao` int(11) DEFAULT NULL,
  `arq_simb_atv` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_obj_ucr` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_tipo_compensador_reativo` int(11) DEFAULT NULL,
  `id_tipo_unidade` int(11) DEFAULT NULL,
  `arq_simb_atv` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_obj_unc` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_tipo_padrao_medicao` int(11) DEFAULT NULL,
  `id_tipo_subestacao` int(11) DEFAULT NULL,
  `arq_simb_atv` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_obj_ure` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_tipo_unidade` int(11) DEFAULT NULL,
  `arq_simb_atv` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_obj_usc` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_tipo_unidade` int(11) DEFAULT NULL,
  `arq_simb_atv` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `cnf_user_obj_utr` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_tipo_unidade_transformador` int(11) DEFAULT NULL,
  `id_tipo_posto_transformacao` int(11) DEFAULT NULL,
  `cia` tinyint(1) DEFAULT NULL,
  `equipamento` tinyint(1) DEFAULT NULL,
  `arq_simb_atv` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `colaborador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `imagem_colaborador` longblob DEFAULT NULL,
  `ds_setor` varchar(255) DEFAULT NULL,
  `id_setor` int(11) DEFAULT NULL,
  `sg_setor` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_user` int(11) DEFAULT NULL,
  `id_profissao` int(11) DEFAULT NULL,
  `sg_profissao` varchar(20) DEFAULT NULL,
  `ds_profissao` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `condutor_formacao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `fator_fase` tinyint(4) NOT NULL DEFAULT 0,
  `fator_neutro` tinyint(4) NOT NULL DEFAULT 0,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `condutor_geometria` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `fator_fase` tinyint(4) NOT NULL DEFAULT 0,
  `fator_neutro` tinyint(4) NOT NULL DEFAULT 0,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `configuracoes` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `chave` varchar(120) NOT NULL,
  `valor` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`),
  UNIQUE KEY `chave` (`chave`)
);

CREATE TABLE `conjunto_medicao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_situacao_conjunto_medicao` varchar(255) DEFAULT NULL,
  `id_situacao_conjunto_medicao` int(11) DEFAULT NULL,
  `nr_serie` varchar(255) DEFAULT NULL,
  `sg_situacao_conjunto_medicao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_tipo_conjunto_medicao` int(11) DEFAULT NULL,
  `sg_tipo_conjunto_medicao` varchar(255) DEFAULT NULL,
  `ds_tipo_conjunto_medicao` varchar(255) DEFAULT NULL,
  `id_relacao_corrente` int(11) DEFAULT NULL,
  `ds_relacao_corrente` varchar(255) DEFAULT NULL,
  `id_fabricante` int(11) DEFAULT NULL,
  `sg_fabricante` varchar(255) DEFAULT NULL,
  `ds_fabricante` varchar(255) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
) COMMENT='Cadastro de Conjunto de Medição';

CREATE TABLE `conjunto_medicao_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `conjunto_medicao_dlo` (
  `id` int(11) NOT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `conjunto_medicao_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `ds_conjunto_medicao` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_pat` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `ds_situacao_conjunto_medicao` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_conjunto_medicao` int(11) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_os_fatd` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `id_seq_fatd` int(11) DEFAULT NULL,
  `id_situacao_conjunto_medicao` int(11) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_tipo_eq_movimento` int(11) DEFAULT NULL,
  `id_tipo_motivo_movimento` int(11) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `id_un_consumidor` int(11) DEFAULT NULL,
  `modelo` varchar(255) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `ordem` varchar(255) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `sg_conjunto_medicao` varchar(255) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `sg_situacao_conjunto_medicao` varchar(255) DEFAULT NULL,
  `sg_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `sub_ordem` varchar(255) DEFAULT NULL,
  `validacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `id_laudo` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`),
  KEY `fk_conjunto_medicao_dmv_laudo` (`id_laudo`),
  CONSTRAINT `fk_conjunto_medicao_dmv_laudo` FOREIGN KEY (`id_laudo`) REFERENCES `laudo` (`id`)
);

CREATE TABLE `conjunto_medicao_pat` (
  `id` int(11) NOT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `controle_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_dmv` bigint(20) DEFAULT NULL,
  `ds_dmv` varchar(64) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `ds_pat` varchar(100) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(20) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(100) DEFAULT NULL,
  `id_tipo_estorno_dmv` int(11) DEFAULT NULL,
  `ds_tipo_estorno_dmv` varchar(100) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `distribuidora` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `equipe` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `equipe_col` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_equipe` int(11) DEFAULT NULL,
  `id_colaborador` int(11) DEFAULT NULL,
  `sg_colaborador` varchar(20) DEFAULT NULL,
  `ds_colaborador` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `sg_setor` varchar(20) DEFAULT NULL,
  `ds_setor` varchar(120) DEFAULT NULL,
  `sg_profissao` varchar(20) DEFAULT NULL,
  `ds_profissao` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_compensador_reativo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_posicao_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `ds_situacao_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `ds_un_compensador_reativo` varchar(255) DEFAULT NULL,
  `id_posicao_eq_compensador_reativo` int(11) DEFAULT NULL,
  `id_situacao_eq_compensador_reativo` int(11) DEFAULT NULL,
  `id_un_compensador_reativo` int(11) DEFAULT NULL,
  `in_un_compensador_reativo` varchar(255) DEFAULT NULL,
  `nr_serie` varchar(255) DEFAULT NULL,
  `sg_posicao_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `sg_situacao_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `id_proprietario` int(11) DEFAULT NULL,
  `sg_proprietario` varchar(255) DEFAULT NULL,
  `ds_proprietario` varchar(255) DEFAULT NULL,
  `id_tipo_eq_compensador_reativo` int(11) DEFAULT NULL,
  `sg_tipo_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `id_tipo_potencia_reativa` int(11) DEFAULT NULL,
  `vl_tipo_potencia_reativa` double DEFAULT NULL,
  `ds_tipo_potencia_reativa` varchar(255) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `id_tipo_compensador_reativo` int(11) DEFAULT NULL,
  `sg_tipo_compensador_reativo` varchar(255) DEFAULT NULL,
  `ds_tipo_compensador_reativo` varchar(255) DEFAULT NULL,
  `id_tipo_potencia_aparente` int(11) DEFAULT NULL,
  `vl_tipo_potencia_aparente` double DEFAULT NULL,
  `ds_tipo_potencia_aparente` varchar(255) DEFAULT NULL,
  `id_tipo_capacidade_elo_fusivel` int(11) DEFAULT NULL,
  `vl_tipo_capacidade_elo_fusivel` double DEFAULT NULL,
  `sg_tipo_capacidade_elo_fusivel` varchar(255) DEFAULT NULL,
  `ds_tipo_capacidade_elo_fusivel` varchar(255) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
) COMMENT='Cadastro de Compensador Reativo';

CREATE TABLE `eq_compensador_reativo_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_compensador_reativo_dlo` (
  `id` int(11) NOT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_compensador_reativo_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `ds_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_pat` varchar(255) DEFAULT NULL,
  `ds_posicao_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `ds_situacao_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_eq_compensador_reativo` int(11) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_os_fatd` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `id_posicao_eq_compensador_reativo` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `id_seq_fatd` int(11) DEFAULT NULL,
  `id_situacao_eq_compensador_reativo` int(11) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_tipo_eq_movimento` int(11) DEFAULT NULL,
  `id_tipo_motivo_movimento` int(11) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `id_un_compensador_reativo` int(11) DEFAULT NULL,
  `modelo` varchar(255) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `ordem` varchar(255) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `sg_posicao_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `sg_situacao_eq_compensador_reativo` varchar(255) DEFAULT NULL,
  `sg_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `sub_ordem` varchar(255) DEFAULT NULL,
  `validacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `id_laudo` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`),
  KEY `fk_eq_compensador_reativo_dmv_laudo` (`id_laudo`),
  CONSTRAINT `fk_eq_compensador_reativo_dmv_laudo` FOREIGN KEY (`id_laudo`) REFERENCES `laudo` (`id`)
);

CREATE TABLE `eq_compensador_reativo_pat` (
  `id` int(11) NOT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_medidor` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `id_situacao_eq_medidor` int(11) DEFAULT NULL,
  `sg_situacao_eq_medidor` varchar(255) DEFAULT NULL,
  `ds_situacao_eq_medidor` varchar(255) DEFAULT NULL,
  `id_tipo_eq_medidor` int(11) DEFAULT NULL,
  `sg_tipo_eq_medidor` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_medidor` varchar(255) DEFAULT NULL,
  `id_grandeza_medida_eq_medidor` int(11) DEFAULT NULL,
  `sg_grandeza_medida_eq_medidor` varchar(255) DEFAULT NULL,
  `ds_grandeza_medida_eq_medidor` varchar(255) DEFAULT NULL,
  `id_tipo_fases_polos` int(11) DEFAULT NULL,
  `sg_tipo_fases_polos` varchar(255) DEFAULT NULL,
  `ds_tipo_fases_polos` varchar(255) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_tipo_fase_conexao` int(11) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
) COMMENT='Cadastro de Medidor';

CREATE TABLE `eq_medidor_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_medidor_dlo` (
  `id` int(11) NOT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_medidor_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `conta` varchar(255) DEFAULT NULL,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `ds_eq_medidor` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `ds_pat` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `ds_situacao_eq_medidor` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `ds_un_consumidor` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_eq_medidor` int(11) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `id_os_fatd` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `id_seq_fatd` int(11) DEFAULT NULL,
  `id_situacao_eq_medidor` int(11) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_tipo_eq_movimento` int(11) DEFAULT NULL,
  `id_tipo_motivo_movimento` int(11) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `id_un_consumidor` int(11) DEFAULT NULL,
  `livro` varchar(255) DEFAULT NULL,
  `modelo` varchar(255) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `ordem` varchar(255) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `sg_eq_medidor` varchar(255) DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `sg_situacao_eq_medidor` varchar(255) DEFAULT NULL,
  `sg_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `sub_ordem` varchar(255) DEFAULT NULL,
  `validacao` text DEFAULT NULL,
  `zlc` varchar(255) DEFAULT NULL,
  `zona` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_laudo` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`),
  KEY `fk_eq_medidor_dmv_laudo` (`id_laudo`),
  CONSTRAINT `fk_eq_medidor_dmv_laudo` FOREIGN KEY (`id_laudo`) REFERENCES `laudo` (`id`)
);

CREATE TABLE `eq_medidor_pat` (
  `id` int(11) NOT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_regulador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_posicao_eq_regulador` varchar(255) DEFAULT NULL,
  `ds_situacao_eq_regulador` varchar(255) DEFAULT NULL,
  `ds_un_regulador` varchar(255) DEFAULT NULL,
  `id_posicao_eq_regulador` int(11) DEFAULT NULL,
  `id_situacao_eq_regulador` int(11) DEFAULT NULL,
  `id_un_regulador` int(11) DEFAULT NULL,
  `in_un_regulador` varchar(255) DEFAULT NULL,
  `nr_serie` varchar(255) DEFAULT NULL,
  `sg_posicao_eq_regulador` varchar(255) DEFAULT NULL,
  `sg_situacao_eq_regulador` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `id_proprietario` int(11) DEFAULT NULL,
  `sg_proprietario` varchar(255) DEFAULT NULL,
  `ds_proprietario` varchar(255) DEFAULT NULL,
  `id_tipo_eq_regulador` int(11) DEFAULT NULL,
  `sg_tipo_eq_regulador` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_regulador` varchar(255) DEFAULT NULL,
  `id_tipo_corrente` int(11) DEFAULT NULL,
  `vl_tipo_corrente` double DEFAULT NULL,
  `ds_tipo_corrente` varchar(255) DEFAULT NULL,
  `id_tipo_potencia_aparente` int(11) DEFAULT NULL,
  `vl_tipo_potencia_aparente` double DEFAULT NULL,
  `ds_tipo_potencia_aparente` varchar(255) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
) COMMENT='Cadastro de Regulador';

CREATE TABLE `eq_regulador_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_regulador_dlo` (
  `id` int(11) NOT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_regulador_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `ds_eq_regulador` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_pat` varchar(255) DEFAULT NULL,
  `ds_posicao_eq_regulador` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `ds_situacao_eq_regulador` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_eq_regulador` int(11) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_os_fatd` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `id_posicao_eq_regulador` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `id_seq_fatd` int(11) DEFAULT NULL,
  `id_situacao_eq_regulador` int(11) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_tipo_eq_movimento` int(11) DEFAULT NULL,
  `id_tipo_motivo_movimento` int(11) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `id_un_regulador` int(11) DEFAULT NULL,
  `modelo` varchar(255) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `ordem` varchar(255) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `sg_posicao_eq_regulador` varchar(255) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `sg_situacao_eq_regulador` varchar(255) DEFAULT NULL,
  `sg_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `sub_ordem` varchar(255) DEFAULT NULL,
  `validacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `id_laudo` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`),
  KEY `fk_eq_regulador_dmv_laudo` (`id_laudo`),
  CONSTRAINT `fk_eq_regulador_dmv_laudo` FOREIGN KEY (`id_laudo`) REFERENCES `laudo` (`id`)
);

CREATE TABLE `eq_regulador_pat` (
  `id` int(11) NOT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_seccionador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ds_posicao_eq_seccionador` varchar(255) DEFAULT NULL,
  `ds_situacao_eq_seccionador` varchar(255) DEFAULT NULL,
  `ds_un_compensador_reativo` varchar(255) DEFAULT NULL,
  `ds_un_regulador` varchar(255) DEFAULT NULL,
  `ds_un_seccionador` varchar(255) DEFAULT NULL,
  `ds_un_transformador` varchar(255) DEFAULT NULL,
  `id_posicao_eq_seccionador` int(11) DEFAULT NULL,
  `id_situacao_eq_seccionador` int(11) DEFAULT NULL,
  `id_un_compensador_reativo` int(11) DEFAULT NULL,
  `id_un_regulador` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  `id_un_transformador` int(11) DEFAULT NULL,
  `in_un_compensador_reativo` varchar(255) DEFAULT NULL,
  `in_un_regulador` varchar(255) DEFAULT NULL,
  `in_un_seccionador` varchar(255) DEFAULT NULL,
  `in_un_transformador` varchar(255) DEFAULT NULL,
  `sg_posicao_eq_seccionador` varchar(255) DEFAULT NULL,
  `sg_situacao_eq_seccionador` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `nr_serie` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `id_proprietario` int(11) DEFAULT NULL,
  `sg_proprietario` varchar(255) DEFAULT NULL,
  `ds_proprietario` varchar(255) DEFAULT NULL,
  `id_tipo_eq_seccionador` int(11) DEFAULT NULL,
  `sg_tipo_eq_seccionador` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_seccionador` varchar(255) DEFAULT NULL,
  `id_tipo_corrente` int(11) DEFAULT NULL,
  `vl_tipo_corrente` double DEFAULT NULL,
  `ds_tipo_corrente` varchar(255) DEFAULT NULL,
  `id_tipo_capacidade_elo_fusivel` int(11) DEFAULT NULL,
  `sg_tipo_capacidade_elo_fusivel` varchar(255) DEFAULT NULL,
  `ds_tipo_capacidade_elo_fusivel` varchar(255) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_seccionador_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_seccionador_dlo` (
  `id` int(11) NOT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_seccionador_pat` (
  `id` int(11) NOT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_transformador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_un_transformador` int(11) DEFAULT NULL,
  `ds_posicao_eq_transformador` varchar(255) DEFAULT NULL,
  `ds_situacao_eq_transformador` varchar(255) DEFAULT NULL,
  `ds_un_transformador` varchar(255) DEFAULT NULL,
  `id_posicao_eq_transformador` int(11) DEFAULT NULL,
  `id_situacao_eq_transformador` int(11) DEFAULT NULL,
  `in_un_transformador` varchar(255) DEFAULT NULL,
  `sg_posicao_eq_transformador` varchar(255) DEFAULT NULL,
  `sg_situacao_eq_transformador` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `nr_serie` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `id_proprietario` int(11) DEFAULT NULL,
  `sg_proprietario` varchar(255) DEFAULT NULL,
  `ds_proprietario` varchar(255) DEFAULT NULL,
  `id_tipo_potencia_aparente` int(11) DEFAULT NULL,
  `vl_tipo_potencia_aparente` double DEFAULT NULL,
  `ds_tipo_potencia_aparente` varchar(255) DEFAULT NULL,
  `id_tipo_transformador` int(11) DEFAULT NULL,
  `sg_tipo_transformador` varchar(255) DEFAULT NULL,
  `ds_tipo_transformador` varchar(255) DEFAULT NULL,
  `id_tipo_fases_polos` int(11) DEFAULT NULL,
  `sg_tipo_fases_polos` varchar(255) DEFAULT NULL,
  `ds_tipo_fases_polos` varchar(255) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_transformador_del` (
  `id` int(11) NOT NULL,
  `x1` varchar(255) DEFAULT NULL,
  `x2` varchar(255) DEFAULT NULL,
  `x3` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_transformador_dlo` (
  `id` int(11) NOT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `eq_transformador_pat` (
  `id` int(11) NOT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `flx_smt` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `flx_smt_det` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_segmento_media_tensao` int(11) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `sequencia` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `flx_uns` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `posicao_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `posicao_2` int(11) DEFAULT NULL,
  `sequencia` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `flx_uns_all` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_parent` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `flx_uns_det` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_parent` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  `sequencia` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `laudo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `dt_laudo` date DEFAULT NULL,
  `id_distribuidora` int(11) DEFAULT NULL,
  `sg_distribuidora` varchar(255) DEFAULT NULL,
  `ds_distribuidora` varchar(255) DEFAULT NULL,
  `id_tipo_laudo_origem` int(11) DEFAULT NULL,
  `sg_tipo_laudo_origem` varchar(255) DEFAULT NULL,
  `ds_tipo_laudo_origem` varchar(255) DEFAULT NULL,
  `id_tipo_laudo` int(11) DEFAULT NULL,
  `sg_tipo_laudo` varchar(255) DEFAULT NULL,
  `ds_tipo_laudo` varchar(255) DEFAULT NULL,
  `id_colaborador` int(11) DEFAULT NULL,
  `sg_colaborador` varchar(255) DEFAULT NULL,
  `ds_colaborador` varchar(255) DEFAULT NULL,
  `id_setor` int(11) DEFAULT NULL,
  `sg_setor` varchar(255) DEFAULT NULL,
  `ds_setor` varchar(255) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `parecer` text DEFAULT NULL,
  `inconsistencia` text DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `ctrl_upd` tinyint(4) NOT NULL DEFAULT 0,
  `ctrl_alx` tinyint(4) NOT NULL DEFAULT 0,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `laudo_det` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_laudo` int(11) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `qt_fios` double DEFAULT NULL,
  `vl_comprimento` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_comprimento_extra` double DEFAULT NULL,
  `vl_total_kg_fase` double DEFAULT NULL,
  `vl_total_kg_neutro` double DEFAULT NULL,
  `nr_serie` varchar(255) DEFAULT NULL,
  `id_tipo_laudo_destino` int(11) DEFAULT NULL,
  `sg_tipo_laudo_destino` varchar(255) DEFAULT NULL,
  `ds_tipo_laudo_destino` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `os` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `id_sub` int(11) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_os` datetime DEFAULT NULL,
  `id_tipo_servico` int(11) DEFAULT NULL,
  `sg_tipo_servico` varchar(20) DEFAULT NULL,
  `ds_tipo_servico` varchar(120) DEFAULT NULL,
  `id_tipo_prazo` int(11) DEFAULT NULL,
  `sg_tipo_prazo` varchar(20) DEFAULT NULL,
  `ds_tipo_prazo` varchar(120) DEFAULT NULL,
  `prazo_execucao` double DEFAULT NULL,
  `id_tipo_situacao_os` int(11) DEFAULT NULL,
  `sg_tipo_situacao_os` varchar(20) DEFAULT NULL,
  `ds_tipo_situacao_os` varchar(120) DEFAULT NULL,
  `id_tipo_situacao_sub_os` int(11) DEFAULT NULL,
  `sg_tipo_situacao_sub_os` varchar(20) DEFAULT NULL,
  `ds_tipo_situacao_sub_os` varchar(120) DEFAULT NULL,
  `dt_situacao` datetime DEFAULT NULL,
  `projeto` tinyint(4) NOT NULL DEFAULT 0,
  `agendamento` tinyint(4) NOT NULL DEFAULT 0,
  `operacao` tinyint(4) NOT NULL DEFAULT 0,
  `vistoria` tinyint(4) NOT NULL DEFAULT 0,
  `dt_projeto_ini` datetime DEFAULT NULL,
  `dt_projeto_fim` datetime DEFAULT NULL,
  `dt_liberacao` datetime DEFAULT NULL,
  `dt_agendamento` datetime DEFAULT NULL,
  `dt_cancelamento` datetime DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `os_agendamento` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_agendamento` datetime DEFAULT NULL,
  `id_os` bigint(20) DEFAULT NULL,
  `id_os_sub` int(11) DEFAULT NULL,
  `tempo_estimado` double DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `os_cancelamento` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_cancelamento` datetime DEFAULT NULL,
  `id_os` bigint(20) DEFAULT NULL,
  `id_os_sub` int(11) DEFAULT NULL,
  `id_tipo_motivo_cancelamento` int(11) DEFAULT NULL,
  `ds_tipo_motivo_cancelamento` varchar(120) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `os_liberar` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_liberacao` datetime DEFAULT NULL,
  `id_os` bigint(20) DEFAULT NULL,
  `id_os_sub` int(11) DEFAULT NULL,
  `id_tipo_motivo_liberar` int(11) DEFAULT NULL,
  `ds_tipo_motivo_liberar` varchar(120) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `os_ponto_referencia` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_os` bigint(20) DEFAULT NULL,
  `id_os_sub` int(11) DEFAULT NULL,
  `id_uf` int(11) DEFAULT NULL,
  `ds_uf` varchar(120) DEFAULT NULL,
  `id_cidade` int(11) DEFAULT NULL,
  `ds_cidade` varchar(120) DEFAULT NULL,
  `id_distrito` int(11) DEFAULT NULL,
  `ds_distrito` varchar(120) DEFAULT NULL,
  `id_bairro` int(11) DEFAULT NULL,
  `ds_bairro` varchar(120) DEFAULT NULL,
  `id_logradouro` int(11) DEFAULT NULL,
  `ds_logradouro` varchar(255) DEFAULT NULL,
  `complemento_logradouro` varchar(255) DEFAULT NULL,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(20) DEFAULT NULL,
  `ds_regiao` varchar(120) DEFAULT NULL,
  `id_distribuidora` int(11) DEFAULT NULL,
  `sg_distribuidora` varchar(20) DEFAULT NULL,
  `ds_distribuidora` varchar(120) DEFAULT NULL,
  `id_conjunto_eletrico` int(11) DEFAULT NULL,
  `sg_conjunto_eletrico` varchar(20) DEFAULT NULL,
  `ds_conjunto_eletrico` varchar(120) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `sg_subestacao` varchar(20) DEFAULT NULL,
  `ds_subestacao` varchar(120) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `sg_alimentador` varchar(20) DEFAULT NULL,
  `ds_alimentador` varchar(120) DEFAULT NULL,
  `id_ponto_notavel` bigint(20) DEFAULT NULL,
  `sg_ponto_notavel` varchar(40) DEFAULT NULL,
  `ds_ponto_notavel` varchar(120) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `os_projeto` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_projeto` datetime DEFAULT NULL,
  `id_os` bigint(20) DEFAULT NULL,
  `id_os_sub` int(11) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `os_projeto_motivo` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_os_projeto` bigint(20) NOT NULL DEFAULT 0,
  `id_tipo_motivo_projeto` int(11) DEFAULT NULL,
  `ds_tipo_motivo_projeto` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `os_situacao` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_situacao` datetime DEFAULT NULL,
  `id_os` bigint(20) DEFAULT NULL,
  `id_os_sub` int(11) DEFAULT NULL,
  `id_tipo_situacao_os` int(11) DEFAULT NULL,
  `sg_tipo_situacao_os` varchar(20) DEFAULT NULL,
  `ds_tipo_situacao_os` varchar(120) DEFAULT NULL,
  `id_tipo_situacao_sub_os` int(11) DEFAULT NULL,
  `sg_tipo_situacao_sub_os` varchar(20) DEFAULT NULL,
  `ds_tipo_situacao_sub_os` varchar(120) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `pat` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `cod_ordem_bd_vida` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `modelo_ordem_bd_vida` varchar(255) DEFAULT NULL,
  `sub_ordem_bd_vida` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `sigla` varchar(20) DEFAULT NULL,
  `dt_inicio` datetime DEFAULT NULL,
  `dt_termino` datetime DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_tipo_patrimonio` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `pat_det` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_pat` int(11) DEFAULT NULL,
  `modelo_ordem_bd_vida` varchar(255) DEFAULT NULL,
  `cod_ordem_bd_vida` varchar(255) DEFAULT NULL,
  `sub_ordem_bd_vida` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_ordem_bd_vida` bigint(20) DEFAULT NULL,
  `descricao_bd_vida` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_iluminacao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `d_nox` double DEFAULT NULL,
  `d_noy` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_iluminacao_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_iluminacao_dlo` (
  `id` int(11) NOT NULL,
  `ds_alimentador` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `ds_subestacao` varchar(255) DEFAULT NULL,
  `ds_un_transformador` varchar(255) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_un_transformador` int(11) DEFAULT NULL,
  `in_un_transformador` varchar(255) DEFAULT NULL,
  `sg_alimentador` varchar(255) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `sg_subestacao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_notavel` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_uf` int(11) DEFAULT NULL,
  `sg_uf` varchar(2) DEFAULT NULL,
  `ds_uf` varchar(60) DEFAULT NULL,
  `id_cidade` int(11) DEFAULT NULL,
  `ds_cidade` varchar(100) DEFAULT NULL,
  `id_distrito` int(11) DEFAULT NULL,
  `ds_distrito` varchar(100) DEFAULT NULL,
  `id_bairro` int(11) DEFAULT NULL,
  `ds_bairro` varchar(100) DEFAULT NULL,
  `id_logradouro` int(11) DEFAULT NULL,
  `ds_logradouro` varchar(150) DEFAULT NULL,
  `r_nox` double DEFAULT NULL,
  `r_noy` double DEFAULT NULL,
  `arquivo_simbologia` varchar(255) DEFAULT NULL,
  `d_nox` double DEFAULT NULL,
  `d_noy` double DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_situacao_ponto_notavel` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_caracteristica` int(11) DEFAULT NULL,
  `id_situacao_ponto_notavel` int(11) DEFAULT NULL,
  `id_tipo_ponto_notavel` int(11) DEFAULT NULL,
  `sg_situacao_ponto_notavel` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `sg_caracteristica` varchar(255) DEFAULT NULL,
  `ds_caracteristica` varchar(255) DEFAULT NULL,
  `id_estrutura_tipo` int(11) DEFAULT NULL,
  `sg_estrutura_tipo` varchar(255) DEFAULT NULL,
  `ds_estrutura_tipo` varchar(255) DEFAULT NULL,
  `id_estrutura_material` int(11) DEFAULT NULL,
  `sg_estrutura_material` varchar(255) DEFAULT NULL,
  `ds_estrutura_material` varchar(255) DEFAULT NULL,
  `id_estrutura_altura` int(11) DEFAULT NULL,
  `vl_estrutura_altura` double DEFAULT NULL,
  `ds_estrutura_altura` varchar(255) DEFAULT NULL,
  `id_estrutura_esforco` int(11) DEFAULT NULL,
  `vl_estrutura_esforco` double DEFAULT NULL,
  `ds_estrutura_esforco` varchar(255) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `apelido` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
) COMMENT='Cadastro de Ponto Notável';

CREATE TABLE `ponto_notavel_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `desativa` tinyint(4) NOT NULL DEFAULT 0,
  `ds_caracteristica` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `ds_pat` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `ds_situacao_ponto_notavel` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_causas` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_mov_clas` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_caracteristica` int(11) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `id_os_fatd` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `id_seq_fatd` int(11) DEFAULT NULL,
  `id_situacao_ponto_notavel` int(11) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_tipo_eq_movimento` int(11) DEFAULT NULL,
  `id_tipo_pnt_causas` int(11) DEFAULT NULL,
  `id_tipo_pnt_mov_clas` int(11) DEFAULT NULL,
  `id_tipo_pnt_movimento` int(11) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `modelo` varchar(255) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `ordem` varchar(255) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade` double DEFAULT NULL,
  `sg_caracteristica` varchar(255) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `sg_situacao_ponto_notavel` varchar(255) DEFAULT NULL,
  `sg_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_causas` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_mov_clas` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `sub_ordem` varchar(255) DEFAULT NULL,
  `validacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `id_laudo` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`),
  KEY `fk_ponto_notavel_dmv_laudo` (`id_laudo`),
  CONSTRAINT `fk_ponto_notavel_dmv_laudo` FOREIGN KEY (`id_laudo`) REFERENCES `laudo` (`id`)
);

CREATE TABLE `ponto_notavel_estruturas` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_notavel_laudo_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `almox_destino` varchar(255) DEFAULT NULL,
  `almox_origem` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `descr_material_origem` varchar(255) DEFAULT NULL,
  `destino` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_origem` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade_destino` double DEFAULT NULL,
  `quantidade_origem` double DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `unidade_destino` varchar(255) DEFAULT NULL,
  `unidade_origem` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_notavel_pat` (
  `id` int(11) NOT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_notavel_protecoes` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `r_nox` double DEFAULT NULL,
  `r_noy` double DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_notavel_rel` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_notavel_saida_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_material` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade_devolvida` double DEFAULT NULL,
  `quantidade_requisitada` double DEFAULT NULL,
  `quantidade_saida` double DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `unidade` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ponto_notavel_usuo_mutuo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `posicao_conjunto_medicao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `posicao_eq_compensador_reativo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `posicao_eq_regulador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `posicao_eq_seccionador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `posicao_eq_transformador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `posicao_un_consumidor` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `poste` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `poste_dlo` (
  `id` int(11) NOT NULL,
  `vl_altura` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `prj_ponto_notavel` (
  `id_prj` int(11) DEFAULT NULL,
  `id_tipo_prj_movto_item` int(11) DEFAULT NULL,
  `sg_tipo_prj_movto_item` varchar(20) DEFAULT NULL,
  `ds_tipo_prj_movto_item` varchar(100) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `id_uf` int(11) DEFAULT NULL,
  `sg_uf` varchar(2) DEFAULT NULL,
  `ds_uf` varchar(60) DEFAULT NULL,
  `id_cidade` int(11) DEFAULT NULL,
  `ds_cidade` varchar(100) DEFAULT NULL,
  `id_distrito` int(11) DEFAULT NULL,
  `ds_distrito` varchar(100) DEFAULT NULL,
  `id_bairro` int(11) DEFAULT NULL,
  `ds_bairro` varchar(100) DEFAULT NULL,
  `id_logradouro` int(11) DEFAULT NULL,
  `ds_logradouro` varchar(150) DEFAULT NULL,
  `r_nox` double DEFAULT NULL,
  `r_noy` double DEFAULT NULL,
  `arquivo_simbologia` varchar(255) DEFAULT NULL,
  `d_nox` double DEFAULT NULL,
  `d_noy` double DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_situacao_ponto_notavel` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimentacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_caracteristica` int(11) DEFAULT NULL,
  `id_situacao_ponto_notavel` int(11) DEFAULT NULL,
  `id_tipo_ponto_notavel` int(11) DEFAULT NULL,
  `sg_situacao_ponto_notavel` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `sg_caracteristica` varchar(255) DEFAULT NULL,
  `ds_caracteristica` varchar(255) DEFAULT NULL,
  `id_estrutura_tipo` int(11) DEFAULT NULL,
  `sg_estrutura_tipo` varchar(255) DEFAULT NULL,
  `ds_estrutura_tipo` varchar(255) DEFAULT NULL,
  `id_estrutura_material` int(11) DEFAULT NULL,
  `sg_estrutura_material` varchar(255) DEFAULT NULL,
  `ds_estrutura_material` varchar(255) DEFAULT NULL,
  `id_estrutura_altura` int(11) DEFAULT NULL,
  `vl_estrutura_altura` double DEFAULT NULL,
  `ds_estrutura_altura` varchar(255) DEFAULT NULL,
  `id_estrutura_esforco` int(11) DEFAULT NULL,
  `vl_estrutura_esforco` double DEFAULT NULL,
  `ds_estrutura_esforco` varchar(255) DEFAULT NULL,
  `id_material_almox` int(11) DEFAULT NULL,
  `ds_material_almox` varchar(255) DEFAULT NULL,
  `apelido` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_ordem_bd_vida` bigint(20) DEFAULT NULL,
  `ds_ordem_bd_vida` varchar(100) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  KEY `ix_prj_ponto_notavel` (`id_ponto_notavel`,`ativo`)
);

CREATE TABLE `prj_poste` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_prj` int(11) DEFAULT NULL,
  `sg_prj` varchar(20) DEFAULT NULL,
  `ds_prj` varchar(100) DEFAULT NULL,
  `id_tipo_prj_movto_item` int(11) DEFAULT NULL,
  `sg_tipo_prj_movto_item` varchar(20) DEFAULT NULL,
  `ds_tipo_prj_movto_item` varchar(100) DEFAULT NULL,
  `id_poste` int(11) DEFAULT NULL,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `prj_poste_dlo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_prj` int(11) DEFAULT NULL,
  `sg_prj` varchar(20) DEFAULT NULL,
  `ds_prj` varchar(100) DEFAULT NULL,
  `id_tipo_prj_movto_item` int(11) DEFAULT NULL,
  `sg_tipo_prj_movto_item` varchar(20) DEFAULT NULL,
  `ds_tipo_prj_movto_item` varchar(100) DEFAULT NULL,
  `id_poste` int(11) DEFAULT NULL,
  `vl_altura` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `prj_segmento_baixa_tensao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_prj` int(11) DEFAULT NULL,
  `id_segmento_baixa_tensao` int(11) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `prj_sit` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_situacao_projeto` int(11) DEFAULT NULL,
  `sg_situacao_projeto` varchar(20) DEFAULT NULL,
  `ds_situacao_projeto` varchar(100) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `dt_situacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `prj_un_seccionador` (
  `id_prj` int(11) DEFAULT NULL,
  `id_tipo_prj_movto_item` int(11) DEFAULT NULL,
  `sg_tipo_prj_movto_item` varchar(20) DEFAULT NULL,
  `ds_tipo_prj_movto_item` varchar(100) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `c_nox` double DEFAULT NULL,
  `c_noy` double DEFAULT NULL,
  `id_tipo_unidade` int(11) DEFAULT NULL,
  `ctrl_upd` tinyint(4) NOT NULL DEFAULT 0,
  `arquivo_simbologia` varchar(120) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `instalacao` varchar(255) DEFAULT NULL,
  `id_tipo_fase_conexao` int(11) DEFAULT NULL,
  `sg_tipo_fase_conexao` varchar(20) DEFAULT NULL,
  `ds_tipo_fase_conexao` varchar(100) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(20) DEFAULT NULL,
  `ds_regiao` varchar(100) DEFAULT NULL,
  `id_proprietario` int(11) DEFAULT NULL,
  `sg_proprietario` varchar(20) DEFAULT NULL,
  `ds_proprietario` varchar(100) DEFAULT NULL,
  `id_distribuidora` int(11) DEFAULT NULL,
  `sg_distribuidora` varchar(20) DEFAULT NULL,
  `ds_distribuidora` varchar(100) DEFAULT NULL,
  `id_conjunto_eletrico` int(11) DEFAULT NULL,
  `sg_conjunto_eletrico` varchar(20) DEFAULT NULL,
  `ds_conjunto_eletrico` varchar(100) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `sg_subestacao` varchar(20) DEFAULT NULL,
  `ds_subestacao` varchar(100) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `sg_alimentador` varchar(20) DEFAULT NULL,
  `ds_alimentador` varchar(100) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `posicao_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `posicao_2` int(11) DEFAULT NULL,
  `id_situacao_un_seccionador` int(11) DEFAULT NULL,
  `sg_situacao_un_seccionador` varchar(20) DEFAULT NULL,
  `ds_situacao_un_seccionador` varchar(100) DEFAULT NULL,
  `id_ordem_bd_vida` bigint(20) DEFAULT NULL,
  `ds_ordem_bd_vida` varchar(100) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  KEY `ix_prj_un_seccionador` (`id_un_seccionador`,`ativo`)
);

CREATE TABLE `processo_equipe` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_processo_operacao` bigint(20) DEFAULT NULL,
  `id_equipe` int(11) DEFAULT NULL,
  `sg_equipe` varchar(20) DEFAULT NULL,
  `ds_equipe` varchar(120) DEFAULT NULL,
  `situacao` tinyint(4) NOT NULL DEFAULT 1,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `processo_equipe_col` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_processo_equipe` bigint(20) DEFAULT NULL,
  `id_processo_operacao` bigint(20) DEFAULT NULL,
  `id_equipe` int(11) DEFAULT NULL,
  `sg_equipe` varchar(20) DEFAULT NULL,
  `ds_equipe` varchar(120) DEFAULT NULL,
  `dt_processo_col` datetime DEFAULT NULL,
  `id_colaborador` int(11) DEFAULT NULL,
  `sg_colaborador` varchar(40) DEFAULT NULL,
  `ds_colaborador` varchar(120) DEFAULT NULL,
  `situacao` tinyint(4) NOT NULL DEFAULT 1,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `processo_equipe_vei` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_processo_operacao` bigint(20) DEFAULT NULL,
  `id_equipe` int(11) DEFAULT NULL,
  `sg_equipe` varchar(20) DEFAULT NULL,
  `ds_equipe` varchar(120) DEFAULT NULL,
  `dt_processo_vei` datetime DEFAULT NULL,
  `id_veiculo` int(11) DEFAULT NULL,
  `sg_veiculo` varchar(20) DEFAULT NULL,
  `ds_veiculo` varchar(120) DEFAULT NULL,
  `situacao` tinyint(4) NOT NULL DEFAULT 1,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `processo_operacao` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `dt_processo` datetime DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `processo_os` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_processo_operacao` bigint(20) DEFAULT NULL,
  `dt_processo_os` datetime DEFAULT NULL,
  `id_os` bigint(20) DEFAULT NULL,
  `id_os_sub` int(11) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `processo_veiculo_grid` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `id_veiculo` int(11) DEFAULT NULL,
  `id_processo` bigint(20) DEFAULT NULL,
  `id_tipo_km_movimento` int(11) DEFAULT NULL,
  `km_atual` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`),
  UNIQUE KEY `ux_processo_veiculo_grid_veiculo` (`id_veiculo`)
);

CREATE TABLE `processo_veiculo_mov` (
  `id` bigint(20) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_processo_operacao` bigint(20) DEFAULT NULL,
  `id_veiculo` int(11) DEFAULT NULL,
  `sg_veiculo` varchar(20) DEFAULT NULL,
  `ds_veiculo` varchar(120) DEFAULT NULL,
  `dt_processo_vei_mov` datetime DEFAULT NULL,
  `id_tipo_km_movimento` int(11) DEFAULT NULL,
  `sg_tipo_km_movimento` varchar(20) DEFAULT NULL,
  `ds_tipo_km_movimento` varchar(120) DEFAULT NULL,
  `km` int(11) DEFAULT NULL,
  `km_anterior` int(11) DEFAULT NULL,
  `km_total` int(11) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(120) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `projeto_sit` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_projeto` int(11) DEFAULT NULL,
  `id_situacao_projeto` int(11) DEFAULT NULL,
  `sg_situacao_projeto` varchar(20) DEFAULT NULL,
  `ds_situacao_projeto` varchar(100) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `dt_situacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `proprietario` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(10) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `padrao` tinyint(1) NOT NULL DEFAULT 0,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ramal_ligacao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `s_nox` double DEFAULT NULL,
  `s_noy` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `id_situacao_ramal_ligacao` int(11) DEFAULT NULL,
  `sg_situacao_ramal_ligacao` varchar(255) DEFAULT NULL,
  `ds_situacao_ramal_ligacao` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `vl_comprimento` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_comprimento_extra` double DEFAULT NULL,
  `vl_total_kg_fase` double DEFAULT NULL,
  `vl_total_kg_neutro` double DEFAULT NULL,
  `qt_fios` int(11) DEFAULT NULL,
  `qt_fases` int(11) DEFAULT NULL,
  `id_segmento_condutor` int(11) DEFAULT NULL,
  `sg_segmento_condutor` varchar(255) DEFAULT NULL,
  `ds_segmento_condutor` varchar(255) DEFAULT NULL,
  `id_material_almox_fase` int(11) DEFAULT NULL,
  `ds_material_almox_fase` varchar(255) DEFAULT NULL,
  `id_material_almox_neutro` int(11) DEFAULT NULL,
  `ds_material_almox_neutro` varchar(255) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `posicao_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `posicao_2` int(11) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `id_un_transformador` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
) COMMENT='Cadastro de Ramal de Ligação';

CREATE TABLE `ramal_ligacao_dlo` (
  `id` int(11) NOT NULL,
  `ds_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `sg_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `sg_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ramal_ligacao_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `conta` varchar(255) DEFAULT NULL,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `desativa` tinyint(4) NOT NULL DEFAULT 0,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_material_almox_fase` varchar(255) DEFAULT NULL,
  `ds_material_almox_neutro` varchar(255) DEFAULT NULL,
  `ds_pat` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_ramal_ligacao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `ds_segmento_condutor` varchar(255) DEFAULT NULL,
  `ds_situacao_ramal_ligacao` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `ds_un_consumidor` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_almox_fase` int(11) DEFAULT NULL,
  `id_material_almox_neutro` int(11) DEFAULT NULL,
  `id_os_fatd` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_ramal_ligacao` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `id_segmento_condutor` int(11) DEFAULT NULL,
  `id_seq_fatd` int(11) DEFAULT NULL,
  `id_situacao_ramal_ligacao` int(11) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_tipo_eq_movimento` int(11) DEFAULT NULL,
  `id_tipo_motivo_movimento` int(11) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `id_un_consumidor` int(11) DEFAULT NULL,
  `km_rede` double DEFAULT NULL,
  `livro` varchar(255) DEFAULT NULL,
  `modelo` varchar(255) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `ordem` varchar(255) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `qt_fases` int(11) DEFAULT NULL,
  `qt_fios` int(11) DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `sg_ramal_ligacao` varchar(255) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `sg_segmento_condutor` varchar(255) DEFAULT NULL,
  `sg_situacao_ramal_ligacao` varchar(255) DEFAULT NULL,
  `sg_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `sub_ordem` varchar(255) DEFAULT NULL,
  `validacao` text DEFAULT NULL,
  `vl_comprimento` double DEFAULT NULL,
  `vl_comprimento_extra` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg_fase` double DEFAULT NULL,
  `vl_total_kg_neutro` double DEFAULT NULL,
  `zlc` varchar(255) DEFAULT NULL,
  `zona` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_laudo` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`),
  KEY `fk_ramal_ligacao_dmv_laudo` (`id_laudo`),
  CONSTRAINT `fk_ramal_ligacao_dmv_laudo` FOREIGN KEY (`id_laudo`) REFERENCES `laudo` (`id`)
);

CREATE TABLE `ramal_ligacao_laudo_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `almox_destino` varchar(255) DEFAULT NULL,
  `almox_origem` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `descr_material_origem` varchar(255) DEFAULT NULL,
  `destino` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_origem` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade_destino` double DEFAULT NULL,
  `quantidade_origem` double DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `unidade_destino` varchar(255) DEFAULT NULL,
  `unidade_origem` varchar(255) DEFAULT NULL,
  `vl_fator_conversao` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ramal_ligacao_pat` (
  `id` int(11) NOT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `ramal_ligacao_saida_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `id_material` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade_devolvida` double DEFAULT NULL,
  `quantidade_requisitada` double DEFAULT NULL,
  `quantidade_saida` double DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `unidade` varchar(255) DEFAULT NULL,
  `vl_fator_conversao` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `regiao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(10) NOT NULL DEFAULT '',
  `descricao` varchar(100) NOT NULL DEFAULT '',
  `padrao` tinyint(1) NOT NULL DEFAULT 0,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `rule_geometry_formation` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_geometry` int(11) NOT NULL DEFAULT 0,
  `id_formation` int(11) NOT NULL DEFAULT 0,
  PRIMARY KEY (`id`)
);

CREATE TABLE `rule_phase_type_transformer` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_type_transformer` int(11) NOT NULL DEFAULT 0,
  `id_type_phase_connection_primary` int(11) DEFAULT NULL,
  `id_type_phase_connection_secondary` int(11) DEFAULT NULL,
  `id_type_phase_connection_tertiary` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `search_setting` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `schema_name` varchar(64) NOT NULL DEFAULT '',
  `prefix` tinyint(1) NOT NULL DEFAULT 0,
  `table_name` varchar(64) NOT NULL DEFAULT '',
  `column_name` varchar(64) NOT NULL DEFAULT '',
  `column_friend` varchar(100) NOT NULL DEFAULT '',
  `type` varchar(10) NOT NULL DEFAULT 'txt',
  `alignment` char(1) NOT NULL DEFAULT 'E',
  `filter` tinyint(1) NOT NULL DEFAULT 0,
  `order` int(11) NOT NULL DEFAULT 0,
  `visible_grid` tinyint(1) NOT NULL DEFAULT 0,
  `visible_search` tinyint(1) NOT NULL DEFAULT 0,
  `control` tinyint(1) NOT NULL DEFAULT 0,
  `required` tinyint(1) NOT NULL DEFAULT 0,
  `dependency` tinyint(1) NOT NULL DEFAULT 0,
  `combo_filter` tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (`id`),
  KEY `ix_search_setting_table` (`schema_name`,`table_name`,`order`)
);

CREATE TABLE `segmento_baixa_tensao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `s_nox` double DEFAULT NULL,
  `s_noy` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `apelido` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `x1` varchar(255) DEFAULT NULL,
  `x2` varchar(255) DEFAULT NULL,
  `x3` varchar(255) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `vl_comprimento` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_comprimento_extra` double DEFAULT NULL,
  `vl_total_kg_fase` double DEFAULT NULL,
  `vl_total_kg_neutro` double DEFAULT NULL,
  `qt_fios` int(11) DEFAULT NULL,
  `qt_fases` int(11) DEFAULT NULL,
  `id_segmento_condutor` int(11) DEFAULT NULL,
  `sg_segmento_condutor` varchar(255) DEFAULT NULL,
  `ds_segmento_condutor` varchar(255) DEFAULT NULL,
  `vl_fator_conversao_fase` double DEFAULT NULL,
  `vl_fator_conversao_neutro` double DEFAULT NULL,
  `id_situacao_segmento_baixa_tensao` int(11) DEFAULT NULL,
  `sg_situacao_segmento_baixa_tensao` varchar(255) DEFAULT NULL,
  `ds_situacao_segmento_baixa_tensao` varchar(255) DEFAULT NULL,
  `id_material_almox_fase` int(11) DEFAULT NULL,
  `ds_material_almox_fase` varchar(255) DEFAULT NULL,
  `id_material_almox_neutro` int(11) DEFAULT NULL,
  `ds_material_almox_neutro` varchar(255) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `posicao_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `posicao_2` int(11) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `id_un_transformador` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
) COMMENT='Cadastro de Segmento de Baixa Tensão';

CREATE TABLE `segmento_baixa_tensao_dlo` (
  `id` int(11) NOT NULL,
  `ds_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `sg_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `sg_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_baixa_tensao_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `desativa` tinyint(4) NOT NULL DEFAULT 0,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_material_almox_fase` varchar(255) DEFAULT NULL,
  `ds_material_almox_neutro` varchar(255) DEFAULT NULL,
  `ds_pat` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `ds_segmento_baixa_tensao` varchar(255) DEFAULT NULL,
  `ds_segmento_condutor` varchar(255) DEFAULT NULL,
  `ds_situacao_segmento_baixa_tensao` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_causas` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_mov_clas` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_almox_fase` int(11) DEFAULT NULL,
  `id_material_almox_neutro` int(11) DEFAULT NULL,
  `id_os_fatd` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `id_segmento_baixa_tensao` int(11) DEFAULT NULL,
  `id_segmento_condutor` int(11) DEFAULT NULL,
  `id_seq_fatd` int(11) DEFAULT NULL,
  `id_situacao_segmento_baixa_tensao` int(11) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_tipo_eq_movimento` int(11) DEFAULT NULL,
  `id_tipo_motivo_movimento` int(11) DEFAULT NULL,
  `id_tipo_pnt_causas` int(11) DEFAULT NULL,
  `id_tipo_pnt_mov_clas` int(11) DEFAULT NULL,
  `id_tipo_pnt_movimento` int(11) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `modelo` varchar(255) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `ordem` varchar(255) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `sg_prj` varchar(255) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `sg_segmento_baixa_tensao` varchar(255) DEFAULT NULL,
  `sg_segmento_condutor` varchar(255) DEFAULT NULL,
  `sg_situacao_segmento_baixa_tensao` varchar(255) DEFAULT NULL,
  `sg_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_causas` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_mov_clas` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `sub_ordem` varchar(255) DEFAULT NULL,
  `validacao` text DEFAULT NULL,
  `vl_comprimento` double DEFAULT NULL,
  `vl_comprimento_extra` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg_fase` double DEFAULT NULL,
  `vl_total_kg_neutro` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_baixa_tensao_laudo_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `almox_destino` varchar(255) DEFAULT NULL,
  `almox_origem` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `descr_material_origem` varchar(255) DEFAULT NULL,
  `destino` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_origem` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade_destino` double DEFAULT NULL,
  `quantidade_origem` double DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `unidade_destino` varchar(255) DEFAULT NULL,
  `unidade_origem` varchar(255) DEFAULT NULL,
  `vl_fator_conversao` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_baixa_tensao_pat` (
  `id` int(11) NOT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_baixa_tensao_saida_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `id_material` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade_devolvida` double DEFAULT NULL,
  `quantidade_requisitada` double DEFAULT NULL,
  `quantidade_saida` double DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `unidade` varchar(255) DEFAULT NULL,
  `vl_fator_conversao` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_condutor` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `vl_fator_conversao_fase` double DEFAULT NULL,
  `vl_fator_conversao_neutro` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_condutor_geometria` int(11) DEFAULT NULL,
  `id_condutor_formacao` int(11) DEFAULT NULL,
  `id_material_almox_fase` bigint(20) DEFAULT NULL,
  `id_material_almox_neutro` bigint(20) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_media_tensao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `s_nox` double DEFAULT NULL,
  `s_noy` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `apelido` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `tipo_instalacao` varchar(255) DEFAULT NULL,
  `x1` varchar(255) DEFAULT NULL,
  `x2` varchar(255) DEFAULT NULL,
  `x3` varchar(255) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `vl_comprimento` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_comprimento_extra` double DEFAULT NULL,
  `vl_total_kg_fase` double DEFAULT NULL,
  `vl_total_kg_neutro` double DEFAULT NULL,
  `qt_fios` int(11) DEFAULT NULL,
  `qt_fases` int(11) DEFAULT NULL,
  `id_segmento_condutor` int(11) DEFAULT NULL,
  `sg_segmento_condutor` varchar(255) DEFAULT NULL,
  `ds_segmento_condutor` varchar(255) DEFAULT NULL,
  `vl_fator_conversao_fase` double DEFAULT NULL,
  `vl_fator_conversao_neutro` double DEFAULT NULL,
  `id_situacao_segmento_media_tensao` int(11) DEFAULT NULL,
  `sg_situacao_segmento_media_tensao` varchar(255) DEFAULT NULL,
  `ds_situacao_segmento_media_tensao` varchar(255) DEFAULT NULL,
  `id_material_almox_fase` int(11) DEFAULT NULL,
  `ds_material_almox_fase` varchar(255) DEFAULT NULL,
  `id_material_almox_neutro` int(11) DEFAULT NULL,
  `ds_material_almox_neutro` varchar(255) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `posicao_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `posicao_2` int(11) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_media_tensao_dlo` (
  `id` int(11) NOT NULL,
  `ds_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `sg_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `sg_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_media_tensao_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `ctrl_par` tinyint(4) NOT NULL DEFAULT 0,
  `desativa` tinyint(4) NOT NULL DEFAULT 0,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_material_almox_fase` varchar(255) DEFAULT NULL,
  `ds_material_almox_neutro` varchar(255) DEFAULT NULL,
  `ds_pat` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_regiao` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `ds_segmento_media_tensao` varchar(255) DEFAULT NULL,
  `ds_segmento_condutor` varchar(255) DEFAULT NULL,
  `ds_situacao_segmento_media_tensao` varchar(255) DEFAULT NULL,
  `ds_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_causas` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_mov_clas` varchar(255) DEFAULT NULL,
  `ds_tipo_pnt_movimento` varchar(255) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `dt_instalacao` datetime DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `dt_retirado` datetime DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_almox_fase` int(11) DEFAULT NULL,
  `id_material_almox_neutro` int(11) DEFAULT NULL,
  `id_os_fatd` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `id_segmento_media_tensao` int(11) DEFAULT NULL,
  `id_segmento_condutor` int(11) DEFAULT NULL,
  `id_seq_fatd` int(11) DEFAULT NULL,
  `id_situacao_segmento_media_tensao` int(11) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_tipo_eq_movimento` int(11) DEFAULT NULL,
  `id_tipo_motivo_movimento` int(11) DEFAULT NULL,
  `id_tipo_pnt_causas` int(11) DEFAULT NULL,
  `id_tipo_pnt_mov_clas` int(11) DEFAULT NULL,
  `id_tipo_pnt_movimento` int(11) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `modelo` varchar(255) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `ordem` varchar(255) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `sg_prj` varchar(255) DEFAULT NULL,
  `sg_regiao` varchar(255) DEFAULT NULL,
  `sg_segmento_media_tensao` varchar(255) DEFAULT NULL,
  `sg_segmento_condutor` varchar(255) DEFAULT NULL,
  `sg_situacao_segmento_media_tensao` varchar(255) DEFAULT NULL,
  `sg_tipo_eq_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_motivo_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_causas` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_mov_clas` varchar(255) DEFAULT NULL,
  `sg_tipo_pnt_movimento` varchar(255) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(255) DEFAULT NULL,
  `sub_ordem` varchar(255) DEFAULT NULL,
  `validacao` text DEFAULT NULL,
  `vl_comprimento` double DEFAULT NULL,
  `vl_comprimento_extra` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg_fase` double DEFAULT NULL,
  `vl_total_kg_neutro` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_media_tensao_laudo_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `almox_destino` varchar(255) DEFAULT NULL,
  `almox_origem` varchar(255) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `descr_material_origem` varchar(255) DEFAULT NULL,
  `destino` varchar(255) DEFAULT NULL,
  `ds_laudo_almox` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `id_laudo_almox` int(11) DEFAULT NULL,
  `id_material_origem` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade_destino` double DEFAULT NULL,
  `quantidade_origem` double DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `unidade_destino` varchar(255) DEFAULT NULL,
  `unidade_origem` varchar(255) DEFAULT NULL,
  `vl_fator_conversao` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_media_tensao_pat` (
  `id` int(11) NOT NULL,
  `dt_imobilizacao` datetime DEFAULT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `segmento_media_tensao_saida_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_prj` varchar(255) DEFAULT NULL,
  `ds_saida_almox` varchar(255) DEFAULT NULL,
  `id_material` int(11) DEFAULT NULL,
  `id_parent` int(11) DEFAULT NULL,
  `id_prj` int(11) DEFAULT NULL,
  `id_saida_almox` int(11) DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `quantidade_devolvida` double DEFAULT NULL,
  `quantidade_requisitada` double DEFAULT NULL,
  `quantidade_saida` double DEFAULT NULL,
  `sg_prj` varchar(255) DEFAULT NULL,
  `unidade` varchar(255) DEFAULT NULL,
  `vl_fator_conversao` double DEFAULT NULL,
  `vl_total_comprimento` double DEFAULT NULL,
  `vl_total_kg` double DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `setor` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `equipe` tinyint(4) NOT NULL DEFAULT 0,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_conjunto_medicao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_eq_compensador_reativo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_eq_medidor` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_eq_regulador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_eq_seccionador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_eq_transformador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_ponto_notavel` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_projeto` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_ramal_ligacao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_segmento_baixa_tensao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_segmento_media_tensao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_un_consumidor` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_un_seccionador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `situacao_un_transformador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `subestacao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `teste_flecha` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_segmento_media_tensao` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `posicao_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `posicao_2` int(11) DEFAULT NULL,
  `sequencia` int(11) DEFAULT NULL,
  `sequencia_det` int(11) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_eq_movimento` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_estorno_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_fase_conexao` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `qt_fases` int(11) DEFAULT NULL,
  `qt_fios` int(11) DEFAULT NULL,
  `neutro` tinyint(1) NOT NULL DEFAULT 0,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_km_movimento` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_laudo_destino` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(255) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_marca_veiculo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `logo_marca` longblob DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_modelo_veiculo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `id_tipo_marca_veiculo` int(11) DEFAULT NULL,
  `imagem_lado` longblob DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_motivo_cancelamento` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_motivo_liberar` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_motivo_movimento` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_motivo_projeto` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_prazo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_prj_movto_item` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_servico` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_situacao_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `descricao` varchar(255) DEFAULT NULL,
  `sigla` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_situacao_os` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_situacao_sub_os` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_transformador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(10) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_unc_movimento` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `tipo_uso_veiculo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_compensador_reativo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `id_tipo_compensador_reativo` int(11) DEFAULT NULL,
  `id_tipo_unidade` int(11) DEFAULT NULL,
  `ctrl_upd` tinyint(1) NOT NULL DEFAULT 0,
  `arquivo_simbologia` varchar(120) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `instalacao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_compensador_reativo_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_compensador_reativo_dlo` (
  `id` int(11) NOT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_consumidor` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `id_logradouro` int(11) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `zlc` varchar(255) DEFAULT NULL,
  `zona` varchar(255) DEFAULT NULL,
  `livro` varchar(255) DEFAULT NULL,
  `conta` varchar(255) DEFAULT NULL,
  `id_situacao_un_consumidor` int(11) DEFAULT NULL,
  `sg_situacao_un_consumidor` varchar(20) DEFAULT NULL,
  `ds_situacao_un_consumidor` varchar(100) DEFAULT NULL,
  `id_posicao_un_consumidor` int(11) DEFAULT NULL,
  `sg_posicao_un_consumidor` varchar(20) DEFAULT NULL,
  `ds_posicao_un_consumidor` varchar(100) DEFAULT NULL,
  `dt_conexao` datetime DEFAULT NULL,
  `dt_desligamento` datetime DEFAULT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_consumidor_dlo` (
  `id` int(11) NOT NULL,
  `ds_alimentador` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `ds_subestacao` varchar(255) DEFAULT NULL,
  `ds_un_seccionador` varchar(255) DEFAULT NULL,
  `ds_un_transformador` varchar(255) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_un_seccionador` int(11) DEFAULT NULL,
  `id_un_transformador` int(11) DEFAULT NULL,
  `in_un_seccionador` varchar(255) DEFAULT NULL,
  `in_un_transformador` varchar(255) DEFAULT NULL,
  `sg_alimentador` varchar(255) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `sg_subestacao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `ds_conjunto_medicao` varchar(255) DEFAULT NULL,
  `id_conjunto_medicao` int(11) DEFAULT NULL,
  `sg_conjunto_medicao` varchar(255) DEFAULT NULL,
  `id_eq_medidor` int(11) DEFAULT NULL,
  `sg_eq_medidor` varchar(255) DEFAULT NULL,
  `ds_eq_medidor` varchar(255) DEFAULT NULL,
  `id_ramal_ligacao` int(11) DEFAULT NULL,
  `sg_ramal_ligacao` varchar(255) DEFAULT NULL,
  `ds_ramal_ligacao` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_consumidor_dmv` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_un_consumidor` int(11) DEFAULT NULL,
  `ds_un_consumidor` varchar(100) DEFAULT NULL,
  `dt_movimento` datetime DEFAULT NULL,
  `id_tipo_unc_movimento` int(11) DEFAULT NULL,
  `sg_tipo_unc_movimento` varchar(20) DEFAULT NULL,
  `ds_tipo_unc_movimento` varchar(100) DEFAULT NULL,
  `observacao` text DEFAULT NULL,
  `id_pat` int(11) DEFAULT NULL,
  `ds_pat` varchar(100) DEFAULT NULL,
  `id_pat_det` int(11) DEFAULT NULL,
  `modelo` varchar(100) DEFAULT NULL,
  `ordem` varchar(40) DEFAULT NULL,
  `sub_ordem` varchar(40) DEFAULT NULL,
  `id_seq_fatd` bigint(20) DEFAULT NULL,
  `id_os_fatd` bigint(20) DEFAULT NULL,
  `id_sub_os_fatd` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(20) DEFAULT NULL,
  `ds_regiao` varchar(100) DEFAULT NULL,
  `id_tipo_situacao_dmv` int(11) DEFAULT NULL,
  `sg_tipo_situacao_dmv` varchar(20) DEFAULT NULL,
  `ds_tipo_situacao_dmv` varchar(100) DEFAULT NULL,
  `id_laudo_almox` bigint(20) DEFAULT NULL,
  `ds_laudo_almox` varchar(100) DEFAULT NULL,
  `id_saida_almox` bigint(20) DEFAULT NULL,
  `ds_saida_almox` varchar(100) DEFAULT NULL,
  `id_situacao_un_consumidor` int(11) DEFAULT NULL,
  `sg_situacao_un_consumidor` varchar(20) DEFAULT NULL,
  `ds_situacao_un_consumidor` varchar(100) DEFAULT NULL,
  `id_posicao_un_consumidor` int(11) DEFAULT NULL,
  `sg_posicao_un_consumidor` varchar(20) DEFAULT NULL,
  `ds_posicao_un_consumidor` varchar(100) DEFAULT NULL,
  `zlc` varchar(30) DEFAULT NULL,
  `zona` varchar(10) DEFAULT NULL,
  `livro` varchar(10) DEFAULT NULL,
  `conta` varchar(20) DEFAULT NULL,
  `dt_conexao` datetime DEFAULT NULL,
  `dt_desligamento` datetime DEFAULT NULL,
  `dt_desativacao` datetime DEFAULT NULL,
  `padrao` tinyint(4) NOT NULL DEFAULT 0,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_regulador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `c_nox` double DEFAULT NULL,
  `c_noy` double DEFAULT NULL,
  `id_tipo_unidade` int(11) DEFAULT NULL,
  `ctrl_upd` tinyint(1) NOT NULL DEFAULT 0,
  `arquivo_simbologia` varchar(120) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `instalacao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_regulador_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_regulador_dlo` (
  `id` int(11) NOT NULL,
  `ds_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `sg_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `sg_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_seccionador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `c_nox` double DEFAULT NULL,
  `c_noy` double DEFAULT NULL,
  `id_tipo_unidade` int(11) DEFAULT NULL,
  `ctrl_upd` tinyint(1) NOT NULL DEFAULT 0,
  `arquivo_simbologia` varchar(120) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `instalacao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_tipo_fase_conexao` int(11) DEFAULT NULL,
  `sg_tipo_fase_conexao` varchar(20) DEFAULT NULL,
  `ds_tipo_fase_conexao` varchar(100) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(20) DEFAULT NULL,
  `ds_regiao` varchar(100) DEFAULT NULL,
  `id_proprietario` int(11) DEFAULT NULL,
  `sg_proprietario` varchar(20) DEFAULT NULL,
  `ds_proprietario` varchar(100) DEFAULT NULL,
  `id_distribuidora` int(11) DEFAULT NULL,
  `sg_distribuidora` varchar(20) DEFAULT NULL,
  `ds_distribuidora` varchar(100) DEFAULT NULL,
  `id_conjunto_eletrico` int(11) DEFAULT NULL,
  `sg_conjunto_eletrico` varchar(20) DEFAULT NULL,
  `ds_conjunto_eletrico` varchar(100) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `sg_subestacao` varchar(20) DEFAULT NULL,
  `ds_subestacao` varchar(100) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `sg_alimentador` varchar(20) DEFAULT NULL,
  `ds_alimentador` varchar(100) DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `posicao_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `posicao_2` int(11) DEFAULT NULL,
  `id_situacao_un_seccionador` int(11) DEFAULT NULL,
  `sg_situacao_un_seccionador` varchar(20) DEFAULT NULL,
  `ds_situacao_un_seccionador` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_seccionador_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_seccionador_dlo` (
  `id` int(11) NOT NULL,
  `ds_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `ds_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_ponto_notavel_1` int(11) DEFAULT NULL,
  `id_ponto_notavel_2` int(11) DEFAULT NULL,
  `sg_ponto_notavel_1` varchar(255) DEFAULT NULL,
  `sg_ponto_notavel_2` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_transformador` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `id_tipo_transformador` int(11) DEFAULT NULL,
  `tuc` varchar(3) DEFAULT NULL,
  `ds_tuc` varchar(100) DEFAULT NULL,
  `uar` varchar(3) DEFAULT NULL,
  `ds_uar` varchar(100) DEFAULT NULL,
  `ti` varchar(2) DEFAULT NULL,
  `ds_ti` varchar(100) DEFAULT NULL,
  `a2` varchar(2) DEFAULT NULL,
  `ds_a2` varchar(100) DEFAULT NULL,
  `a3` varchar(3) DEFAULT NULL,
  `ds_a3` varchar(100) DEFAULT NULL,
  `a4` varchar(3) DEFAULT NULL,
  `ds_a4` varchar(100) DEFAULT NULL,
  `f_nox` double DEFAULT NULL,
  `f_noy` double DEFAULT NULL,
  `id_tipo_unidade_transformador` int(11) DEFAULT NULL,
  `id_tipo_posto_transformacao` int(11) DEFAULT NULL,
  `cia` tinyint(1) DEFAULT NULL,
  `ctrl_upd` tinyint(1) NOT NULL DEFAULT 0,
  `arquivo_simbologia` varchar(120) DEFAULT NULL,
  `descricao` varchar(255) DEFAULT NULL,
  `instalacao` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  `dt_cadastro` datetime DEFAULT NULL,
  `x1` varchar(255) DEFAULT NULL,
  `x2` varchar(255) DEFAULT NULL,
  `x3` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `posicao` int(11) DEFAULT NULL,
  `id_subestacao` int(11) DEFAULT NULL,
  `id_alimentador` int(11) DEFAULT NULL,
  `vl_tap_atual` double DEFAULT NULL,
  `qt_fases` int(11) DEFAULT NULL,
  `id_regiao` int(11) DEFAULT NULL,
  `sg_regiao` varchar(20) DEFAULT NULL,
  `ds_regiao` varchar(100) DEFAULT NULL,
  `id_proprietario` int(11) DEFAULT NULL,
  `sg_proprietario` varchar(20) DEFAULT NULL,
  `ds_proprietario` varchar(100) DEFAULT NULL,
  `id_distribuidora` int(11) DEFAULT NULL,
  `sg_distribuidora` varchar(20) DEFAULT NULL,
  `ds_distribuidora` varchar(100) DEFAULT NULL,
  `id_conjunto_eletrico` int(11) DEFAULT NULL,
  `sg_conjunto_eletrico` varchar(20) DEFAULT NULL,
  `ds_conjunto_eletrico` varchar(100) DEFAULT NULL,
  `sg_subestacao` varchar(20) DEFAULT NULL,
  `ds_subestacao` varchar(100) DEFAULT NULL,
  `sg_alimentador` varchar(20) DEFAULT NULL,
  `ds_alimentador` varchar(100) DEFAULT NULL,
  `sg_tipo_transformador` varchar(20) DEFAULT NULL,
  `ds_tipo_transformador` varchar(100) DEFAULT NULL,
  `id_tipo_ligacao_interna_transformador` int(11) DEFAULT NULL,
  `sg_tipo_ligacao_interna_transformador` varchar(20) DEFAULT NULL,
  `ds_tipo_ligacao_interna_transformador` varchar(100) DEFAULT NULL,
  `id_tipo_potencia_aparente` int(11) DEFAULT NULL,
  `vl_tipo_potencia_aparente` double DEFAULT NULL,
  `ds_tipo_potencia_aparente` varchar(100) DEFAULT NULL,
  `id_tipo_fase_conexao_primaria` int(11) DEFAULT NULL,
  `sg_tipo_fase_conexao_primaria` varchar(20) DEFAULT NULL,
  `ds_tipo_fase_conexao_primaria` varchar(100) DEFAULT NULL,
  `id_tipo_fase_conexao_secundaria` int(11) DEFAULT NULL,
  `sg_tipo_fase_conexao_secundaria` varchar(20) DEFAULT NULL,
  `ds_tipo_fase_conexao_secundaria` varchar(100) DEFAULT NULL,
  `id_tipo_fase_conexao_terciaria` int(11) DEFAULT NULL,
  `sg_tipo_fase_conexao_terciaria` varchar(20) DEFAULT NULL,
  `ds_tipo_fase_conexao_terciaria` varchar(100) DEFAULT NULL,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  `id_situacao_un_transformador` int(11) DEFAULT NULL,
  `sg_situacao_un_transformador` varchar(20) DEFAULT NULL,
  `ds_situacao_un_transformador` varchar(100) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_transformador_del` (
  `id` int(11) NOT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `un_transformador_dlo` (
  `id` int(11) NOT NULL,
  `ds_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_ponto_notavel` int(11) DEFAULT NULL,
  `sg_ponto_notavel` varchar(255) DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

CREATE TABLE `usuario` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `nome` varchar(100) NOT NULL DEFAULT '',
  `login` varchar(40) NOT NULL DEFAULT '',
  `tipo_acesso` varchar(20) NOT NULL DEFAULT '',
  `id_perfil_menu` int(11) NOT NULL DEFAULT 0,
  `regra` tinyint(1) NOT NULL DEFAULT 1,
  `regra_novo` tinyint(1) NOT NULL DEFAULT 1,
  `regra_salvar` tinyint(1) NOT NULL DEFAULT 1,
  `regra_excluir` tinyint(1) NOT NULL DEFAULT 1,
  `regra_pesquisar` tinyint(1) NOT NULL DEFAULT 1,
  `regra_padrao` tinyint(1) NOT NULL DEFAULT 1,
  `regra_incluir` tinyint(1) NOT NULL DEFAULT 1,
  `regra_remover` tinyint(1) NOT NULL DEFAULT 1,
  `regra_substituir` tinyint(1) NOT NULL DEFAULT 1,
  `ativo` tinyint(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`id`)
);

CREATE TABLE `veiculo` (
  `id` int(11) NOT NULL AUTO_INCREMENT,
  `sigla` varchar(20) DEFAULT NULL,
  `descricao` varchar(120) DEFAULT NULL,
  `indicativo` varchar(20) DEFAULT NULL,
  `placa` varchar(10) DEFAULT NULL,
  `versao` varchar(60) DEFAULT NULL,
  `id_tipo_marca_veiculo` int(11) DEFAULT NULL,
  `sg_tipo_marca_veiculo` varchar(20) DEFAULT NULL,
  `id_tipo_modelo_veiculo` int(11) DEFAULT NULL,
  `sg_tipo_modelo_veiculo` varchar(20) DEFAULT NULL,
  `ds_tipo_modelo_veiculo` varchar(120) DEFAULT NULL,
  `id_veiculo_proprietario` int(11) DEFAULT NULL,
  `sg_veiculo_proprietario` varchar(20) DEFAULT NULL,
  `id_tipo_uso_veiculo` int(11) DEFAULT NULL,
  `ds_tipo_uso_veiculo` varchar(120) DEFAULT NULL,
  `km_atual` int(11) DEFAULT NULL,
  `munck` tinyint(4) NOT NULL DEFAULT 0,
  `imagem_frente` longblob DEFAULT NULL,
  `imagem_tras` longblob DEFAULT NULL,
  `ativo` tinyint(4) NOT NULL DEFAULT 1,
  `dt_cadastro` datetime DEFAULT NULL,
  `id_usuario` int(11) DEFAULT NULL,
  `ds_usuario` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`id`)
);

SET FOREIGN_KEY_CHECKS = 1;

-- Stored procedures (run by the one-shot events the movement jobs create).

-- Sets a notable point's symbol file from cnf_user_obj_pnt by its type, structure and situation (installed: active, retired/deactivated: deactivated, other: project).
DROP PROCEDURE IF EXISTS `upd_notable_point_arq_simb`;

DELIMITER //
CREATE PROCEDURE `upd_notable_point_arq_simb`(IN p_id INT)
BEGIN
  UPDATE `ponto_notavel` `t1`
    LEFT JOIN `caracteristica` `c` ON `c`.`id` = `t1`.`id_caracteristica`
    JOIN `cnf_user_obj_pnt` `s` ON `s`.`id_tipo_ponto_notavel` = `t1`.`id_tipo_ponto_notavel`
                               AND IFNULL(`s`.`id_estrutura_tipo`, 0) = IFNULL(`c`.`id_estrutura_tipo`, 0)
                               AND IFNULL(`s`.`id_estrutura_material`, 0) = IFNULL(`c`.`id_estrutura_material`, 0)
     SET `t1`.`arquivo_simbologia` = CASE
           WHEN `t1`.`id_situacao_ponto_notavel` = 1 THEN `s`.`arq_simb_atv`
           WHEN `t1`.`id_situacao_ponto_notavel` IN (2, 3) THEN `s`.`arq_simb_dst`
           ELSE `s`.`arq_simb_prj` END
   WHERE `t1`.`id` = p_id;
END //

DELIMITER ;

-- Sets a notable point's nickname (apelido) from its code and description.
DROP PROCEDURE IF EXISTS `upd_notable_point_nickname_mod_01`;

DELIMITER //
CREATE PROCEDURE `upd_notable_point_nickname_mod_01`(IN p_id INT)
BEGIN
  UPDATE `ponto_notavel` SET `apelido` = CONCAT_WS(' - ', `sigla`, `descricao`) WHERE `id` = p_id;
END //

DELIMITER ;

-- Copies onto the transformador equipment's location row (eq_transformador_dlo) the notable point of the unit it is installed in (none when it is not installed).
DROP PROCEDURE IF EXISTS `upd_eq_transformer_dlo`;

DELIMITER //
CREATE PROCEDURE `upd_eq_transformer_dlo`(IN p_id INT)
BEGIN
  UPDATE `eq_transformador_dlo` `t3`
    JOIN `eq_transformador` `t1` ON `t1`.`id` = `t3`.`id`
    LEFT JOIN `un_transformador_dlo` `u` ON `u`.`id` = `t1`.`id_un_transformador`
     SET `t3`.`id_ponto_notavel` = `u`.`id_ponto_notavel`
       , `t3`.`sg_ponto_notavel` = `u`.`sg_ponto_notavel`
       , `t3`.`ds_ponto_notavel` = `u`.`ds_ponto_notavel`
   WHERE p_id <= 0 OR `t3`.`id` = p_id;
END //

DELIMITER ;

-- Sets the transformador equipment's installation type: 'R' (in the network) when linked to a unit, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_transformer_type_install`;

DELIMITER //
CREATE PROCEDURE `upd_eq_transformer_type_install`(IN p_id INT)
BEGIN
  UPDATE `eq_transformador` SET `tipo_instalacao` = IF(`id_un_transformador` IS NULL, 'A', 'R') WHERE p_id <= 0 OR `id` = p_id;
END //

DELIMITER ;

-- Copies onto the seccionador equipment's location row (eq_seccionador_dlo) the notable point of the unit it is installed in (none when it is not installed).
DROP PROCEDURE IF EXISTS `upd_eq_disconnector_dlo`;

DELIMITER //
CREATE PROCEDURE `upd_eq_disconnector_dlo`(IN p_id INT)
BEGIN
  UPDATE `eq_seccionador_dlo` `t3`
    JOIN `eq_seccionador` `t1` ON `t1`.`id` = `t3`.`id`
    LEFT JOIN `un_seccionador_dlo` `u` ON `u`.`id` = `t1`.`id_un_seccionador`
     SET `t3`.`id_ponto_notavel` = `u`.`id_ponto_notavel_1`
       , `t3`.`sg_ponto_notavel` = `u`.`sg_ponto_notavel_1`
       , `t3`.`ds_ponto_notavel` = `u`.`ds_ponto_notavel_1`
   WHERE p_id <= 0 OR `t3`.`id` = p_id;
END //

DELIMITER ;

-- Sets the seccionador equipment's installation type: 'R' (in the network) when linked to a unit, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_disconnector_type_install`;

DELIMITER //
CREATE PROCEDURE `upd_eq_disconnector_type_install`(IN p_id INT)
BEGIN
  UPDATE `eq_seccionador` SET `tipo_instalacao` = IF(`id_un_seccionador` IS NULL, 'A', 'R') WHERE p_id <= 0 OR `id` = p_id;
END //

DELIMITER ;

-- Copies onto the regulador equipment's location row (eq_regulador_dlo) the notable point of the unit it is installed in (none when it is not installed).
DROP PROCEDURE IF EXISTS `upd_eq_regulator_dlo`;

DELIMITER //
CREATE PROCEDURE `upd_eq_regulator_dlo`(IN p_id INT)
BEGIN
  UPDATE `eq_regulador_dlo` `t3`
    JOIN `eq_regulador` `t1` ON `t1`.`id` = `t3`.`id`
    LEFT JOIN `un_regulador_dlo` `u` ON `u`.`id` = `t1`.`id_un_regulador`
     SET `t3`.`id_ponto_notavel` = `u`.`id_ponto_notavel_1`
       , `t3`.`sg_ponto_notavel` = `u`.`sg_ponto_notavel_1`
       , `t3`.`ds_ponto_notavel` = `u`.`ds_ponto_notavel_1`
   WHERE p_id <= 0 OR `t3`.`id` = p_id;
END //

DELIMITER ;

-- Sets the regulador equipment's installation type: 'R' (in the network) when linked to a unit, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_regulator_type_install`;

DELIMITER //
CREATE PROCEDURE `upd_eq_regulator_type_install`(IN p_id INT)
BEGIN
  UPDATE `eq_regulador` SET `tipo_instalacao` = IF(`id_un_regulador` IS NULL, 'A', 'R') WHERE p_id <= 0 OR `id` = p_id;
END //

DELIMITER ;

-- Copies onto the compensador_reativo equipment's location row (eq_compensador_reativo_dlo) the notable point of the unit it is installed in (none when it is not installed).
DROP PROCEDURE IF EXISTS `upd_eq_compensator_reactive_dlo`;

DELIMITER //
CREATE PROCEDURE `upd_eq_compensator_reactive_dlo`(IN p_id INT)
BEGIN
  UPDATE `eq_compensador_reativo_dlo` `t3`
    JOIN `eq_compensador_reativo` `t1` ON `t1`.`id` = `t3`.`id`
    LEFT JOIN `un_compensador_reativo_dlo` `u` ON `u`.`id` = `t1`.`id_un_compensador_reativo`
     SET `t3`.`id_ponto_notavel` = `u`.`id_ponto_notavel`
       , `t3`.`sg_ponto_notavel` = `u`.`sg_ponto_notavel`
       , `t3`.`ds_ponto_notavel` = `u`.`ds_ponto_notavel`
   WHERE p_id <= 0 OR `t3`.`id` = p_id;
END //

DELIMITER ;

-- Sets the compensador_reativo equipment's installation type: 'R' (in the network) when linked to a unit, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_compensator_reactive_type_install`;

DELIMITER //
CREATE PROCEDURE `upd_eq_compensator_reactive_type_install`(IN p_id INT)
BEGIN
  UPDATE `eq_compensador_reativo` SET `tipo_instalacao` = IF(`id_un_compensador_reativo` IS NULL, 'A', 'R') WHERE p_id <= 0 OR `id` = p_id;
END //

DELIMITER ;

-- Sets every metering set's installation type: 'R' (in the network) when its situation is installed, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_conjunto_medicao_tipo_instalacao`;

DELIMITER //
CREATE PROCEDURE `upd_conjunto_medicao_tipo_instalacao`()
BEGIN
  UPDATE `conjunto_medicao` SET `tipo_instalacao` = IF(`id_situacao_conjunto_medicao` = 1, 'R', 'A');
END //

DELIMITER ;

-- Sets every meter's installation type: 'R' (in the network) when its situation is installed, 'A' (warehouse) otherwise.
DROP PROCEDURE IF EXISTS `upd_eq_medidor_tipo_instalacao`;

DELIMITER //
CREATE PROCEDURE `upd_eq_medidor_tipo_instalacao`()
BEGIN
  UPDATE `eq_medidor` SET `tipo_instalacao` = IF(`id_situacao_eq_medidor` = 3, 'R', 'A');
END //

DELIMITER ;

-- Sets a medium-voltage segment's nickname (apelido) from its code and description.
DROP PROCEDURE IF EXISTS `upd_segment_medium_voltage_nickname_mod_01`;

DELIMITER //
CREATE PROCEDURE `upd_segment_medium_voltage_nickname_mod_01`(IN p_id INT)
BEGIN
  UPDATE `segmento_media_tensao` SET `apelido` = CONCAT_WS(' - ', `sigla`, `descricao`) WHERE `id` = p_id;
END //

DELIMITER ;

-- Copies onto a medium-voltage segment's location row (segmento_media_tensao_dlo) the code and description of its two notable points (every segment when p_id <= 0).
DROP PROCEDURE IF EXISTS `upd_segment_medium_voltage_dlo`;

DELIMITER //
CREATE PROCEDURE `upd_segment_medium_voltage_dlo`(IN p_id INT)
BEGIN
  UPDATE `segmento_media_tensao_dlo` `t2`
    LEFT JOIN `ponto_notavel` `p1` ON `p1`.`id` = `t2`.`id_ponto_notavel_1`
    LEFT JOIN `ponto_notavel` `p2` ON `p2`.`id` = `t2`.`id_ponto_notavel_2`
     SET `t2`.`sg_ponto_notavel_1` = `p1`.`sigla`, `t2`.`ds_ponto_notavel_1` = `p1`.`descricao`
       , `t2`.`sg_ponto_notavel_2` = `p2`.`sigla`, `t2`.`ds_ponto_notavel_2` = `p2`.`descricao`
   WHERE p_id <= 0 OR `t2`.`id` = p_id;
END //

DELIMITER ;

-- Sets a medium-voltage segment's installation type: 'R' (in the network) when its situation is installed, 'A' otherwise (every segment when p_id <= 0).
DROP PROCEDURE IF EXISTS `upd_segment_medium_voltage_type_install`;

DELIMITER //
CREATE PROCEDURE `upd_segment_medium_voltage_type_install`(IN p_id INT)
BEGIN
  UPDATE `segmento_media_tensao` SET `tipo_instalacao` = IF(`id_situacao_segmento_media_tensao` = 1, 'R', 'A') WHERE p_id <= 0 OR `id` = p_id;
END //

DELIMITER ;

-- Sets a low-voltage segment's nickname (apelido) from its code and description.
DROP PROCEDURE IF EXISTS `upd_segment_lower_voltage_nickname_mod_01`;

DELIMITER //
CREATE PROCEDURE `upd_segment_lower_voltage_nickname_mod_01`(IN p_id INT)
BEGIN
  UPDATE `segmento_baixa_tensao` SET `apelido` = CONCAT_WS(' - ', `sigla`, `descricao`) WHERE `id` = p_id;
END //

DELIMITER ;

-- Copies onto a low-voltage segment's location row (segmento_baixa_tensao_dlo) the code and description of its two notable points (every segment when p_id <= 0).
DROP PROCEDURE IF EXISTS `upd_segment_lower_voltage_dlo`;

DELIMITER //
CREATE PROCEDURE `upd_segment_lower_voltage_dlo`(IN p_id INT)
BEGIN
  UPDATE `segmento_baixa_tensao_dlo` `t2`
    LEFT JOIN `ponto_notavel` `p1` ON `p1`.`id` = `t2`.`id_ponto_notavel_1`
    LEFT JOIN `ponto_notavel` `p2` ON `p2`.`id` = `t2`.`id_ponto_notavel_2`
     SET `t2`.`sg_ponto_notavel_1` = `p1`.`sigla`, `t2`.`ds_ponto_notavel_1` = `p1`.`descricao`
       , `t2`.`sg_ponto_notavel_2` = `p2`.`sigla`, `t2`.`ds_ponto_notavel_2` = `p2`.`descricao`
   WHERE p_id <= 0 OR `t2`.`id` = p_id;
END //

DELIMITER ;

-- Sets a low-voltage segment's installation type: 'R' (in the network) when its situation is installed, 'A' otherwise (every segment when p_id <= 0).
DROP PROCEDURE IF EXISTS `upd_segment_lower_voltage_type_install`;

DELIMITER //
CREATE PROCEDURE `upd_segment_lower_voltage_type_install`(IN p_id INT)
BEGIN
  UPDATE `segmento_baixa_tensao` SET `tipo_instalacao` = IF(`id_situacao_segmento_baixa_tensao` = 1, 'R', 'A') WHERE p_id <= 0 OR `id` = p_id;
END //

DELIMITER ;

-- Refreshes every service connection: the code and description of its two notable points on its location row (ramal_ligacao_dlo) and its installation type ('R' when installed, 'A' otherwise).
DROP PROCEDURE IF EXISTS `upd_ramal_ligacao`;

DELIMITER //
CREATE PROCEDURE `upd_ramal_ligacao`()
BEGIN
  UPDATE `ramal_ligacao_dlo` `t2`
    LEFT JOIN `ponto_notavel` `p1` ON `p1`.`id` = `t2`.`id_ponto_notavel_1`
    LEFT JOIN `ponto_notavel` `p2` ON `p2`.`id` = `t2`.`id_ponto_notavel_2`
     SET `t2`.`sg_ponto_notavel_1` = `p1`.`sigla`, `t2`.`ds_ponto_notavel_1` = `p1`.`descricao`
       , `t2`.`sg_ponto_notavel_2` = `p2`.`sigla`, `t2`.`ds_ponto_notavel_2` = `p2`.`descricao`;
  UPDATE `ramal_ligacao` SET `tipo_instalacao` = IF(`id_situacao_ramal_ligacao` = 1, 'R', 'A');
END //

DELIMITER ;

-- Seed rows.

INSERT INTO `configuracoes` (`chave`, `valor`) VALUES
  ('integracao.bd.falcon', 'falcon'),
  ('integracao.bd.auditoria', 'falcon_audit'),
  ('gps.precisao', '2.5'),
  ('layer.ponto_notavel', '22');

INSERT INTO `cnf_epsg` (`epsg`, `padrao`) VALUES (4326, 0), (31982, 1);

-- Settings of the linked schemas the registration lookups read (Clas_Config.Initialize_Schema_Name_Integration).
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES
  ('integracao.bd.mcpse_nss', 'mcpse'),
  ('integracao.bd.dda_nss', 'dda');

INSERT IGNORE INTO `usuario` (`id`, `nome`, `login`, `tipo_acesso`) VALUES (1, 'Administrador', 'admin', 'ADM');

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

-- Schemas the registration helpers read.
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES
  ('integracao.bd.cep_nss', 'falcon_cep');

INSERT IGNORE INTO `situacao_ponto_notavel` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado'), (4, 'CON', 'Construção'), (5, 'PRJ', 'Projeto');

INSERT IGNORE INTO `situacao_conjunto_medicao` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado');

INSERT IGNORE INTO `situacao_eq_medidor` (`id`, `sigla`, `descricao`) VALUES
  (1, 'ALM', 'Em almoxarifado'), (2, 'CUR', 'Em curso'), (3, 'INS', 'Instalado'), (4, 'REP', 'Em reparo'), (5, 'DES', 'Desativado');

INSERT IGNORE INTO `situacao_segmento_media_tensao` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado'), (4, 'CON', 'Construção'), (5, 'PRJ', 'Projeto');

INSERT IGNORE INTO `situacao_segmento_baixa_tensao` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado'), (4, 'CON', 'Construção'), (5, 'PRJ', 'Projeto');

INSERT IGNORE INTO `situacao_ramal_ligacao` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'SVC', 'Sem vínculo'), (4, 'INE', 'Inexistente');

INSERT IGNORE INTO `situacao_un_consumidor` (`id`, `sigla`, `descricao`) VALUES
  (1, 'LIG', 'Ligada'), (2, 'DES', 'Desligada'), (3, 'DTV', 'Desativada'), (4, 'SUS', 'Suspensa'), (5, 'TMP', 'Temporariamente desligada');

INSERT IGNORE INTO `posicao_un_consumidor` (`id`, `sigla`, `descricao`) VALUES
  (1, 'LIG', 'Ligada'), (2, 'CON', 'Em construção'), (3, 'PRJ', 'Em projeto'), (4, 'PTA', 'Pontas aéreas'), (5, 'DES', 'Desligada');

INSERT IGNORE INTO `tipo_situacao_dmv` (`id`, `sigla`, `descricao`) VALUES
  (1, 'INC', 'Inclusão'), (2, 'EST', 'Estorno'), (3, 'REP', 'Reprovação'), (4, 'CAN', 'Cancelamento');

INSERT IGNORE INTO `tipo_laudo_destino` (`id`, `sigla`, `descricao`) VALUES (1, 'SUC', 'Sucata'), (2, 'REC', 'Recuperação');

INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES ('integracao.bd.linkcenter', 'linkcenter');

INSERT IGNORE INTO `tipo_eq_movimento` (`id`, `sigla`, `descricao`) VALUES (1, 'INS', 'Instalado'), (2, 'RET', 'Retirado'), (3, 'DES', 'Desativado'), (4, 'REP', 'Reparado');

-- Schemas of the warehouse, commercial and Vida systems, named by these settings.
INSERT IGNORE INTO `configuracoes` (`chave`, `valor`) VALUES ('integracao.bd.almox', 'almox'), ('integracao.bd.linkcenter', 'linkcenter'),
  ('integracao.bd.vida', 'vida'), ('tabela.vida.ordem', 'ordem'), ('tabela.vida.campo.id.ordem', '`id_ordem`');

INSERT IGNORE INTO `tipo_situacao_os` (`id`, `sigla`, `descricao`) VALUES (1, 'INC', 'Incluída'), (2, 'CON', 'Concluída'), (3, 'CAN', 'Cancelada');

INSERT IGNORE INTO `tipo_situacao_sub_os` (`id`, `sigla`, `descricao`) VALUES
  (1, 'PEN', 'Pendente'), (2, 'EPR', 'Enviada para projeto'), (3, 'FPR', 'Projeto encerrado'),
  (4, 'LIB', 'Liberada para operação'), (5, 'EOP', 'Em operação'), (6, 'FOP', 'Fim da operação'),
  (7, 'APR', 'Aprovada'), (8, 'REP', 'Reprovada'), (9, 'CAN', 'Cancelada');

INSERT IGNORE INTO `tipo_km_movimento` (`id`, `sigla`, `descricao`) VALUES
  (1, 'ZI', 'Zero início'), (2, 'ZF', 'Zero finalizado'), (3, 'KI', 'Quilometragem inicial'), (4, 'KF', 'Quilometragem final');

-- Grid columns of the service-order board (Carrega_DataGrid_Fill reads them).
INSERT INTO `search_setting` (`schema_name`, `table_name`, `column_name`, `column_friend`, `type`, `alignment`, `filter`, `order`, `visible_grid`, `visible_search`) VALUES
  ('falcon', 'vw_operacao_os', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os', 'ds_tipo_servico', 'Serviço', 'txt', 'E', 1, 3, 1, 1),
  ('falcon', 'vw_operacao_os', 'ds_tipo_situacao_sub_os', 'Situação', 'txt', 'E', 1, 4, 1, 1),
  ('falcon', 'vw_operacao_os_pendente', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os_pendente', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os_pendente', 'ds_tipo_servico', 'Serviço', 'txt', 'E', 1, 3, 1, 1),
  ('falcon', 'vw_operacao_os_projeto', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os_projeto', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os_projeto', 'dt_projeto_ini', 'Projeto', 'dtp', 'C', 0, 3, 1, 1),
  ('falcon', 'vw_operacao_os_liberada', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os_liberada', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os_liberada', 'dt_liberacao', 'Liberação', 'dtp', 'C', 0, 3, 1, 1),
  ('falcon', 'vw_operacao_os_agendamento', 'id', 'OS', 'txt', 'D', 1, 1, 1, 1),
  ('falcon', 'vw_operacao_os_agendamento', 'id_sub', 'Sub', 'txt', 'D', 0, 2, 1, 1),
  ('falcon', 'vw_operacao_os_agendamento', 'dt_agendamento', 'Agendamento', 'dtp', 'C', 0, 3, 1, 1),
  ('falcon', 'vw_processo_operacao_equipe_os', 'id_processo_operacao', 'Processo', 'txt', 'D', 0, 1, 1, 1),
  ('falcon', 'vw_processo_operacao_equipe_os', 'id_os', 'OS', 'txt', 'D', 1, 2, 1, 1),
  ('falcon', 'vw_processo_operacao_equipe_os', 'id_os_sub', 'Sub', 'txt', 'D', 0, 3, 1, 1),
  ('falcon', 'vw_processo_operacao_equipe_os', 'sg_equipe', 'Equipe', 'txt', 'E', 1, 4, 1, 1),
  ('falcon', 'processo_veiculo_mov', 'dt_processo_vei_mov', 'Data', 'dtp', 'C', 0, 1, 1, 1),
  ('falcon', 'processo_veiculo_mov', 'ds_tipo_km_movimento', 'Movimento', 'txt', 'E', 1, 2, 1, 1),
  ('falcon', 'processo_veiculo_mov', 'km', 'Km', 'txt', 'D', 0, 3, 1, 1),
  ('falcon', 'processo_veiculo_mov', 'km_total', 'Km total', 'txt', 'D', 0, 4, 1, 1);

-- Views.

CREATE OR REPLACE VIEW `vw_ponto_notavel` AS SELECT * FROM `ponto_notavel`;

CREATE OR REPLACE VIEW `vw_eq_transformador` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_transformador` `t1` LEFT JOIN `eq_transformador_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

CREATE OR REPLACE VIEW `vw_eq_seccionador` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_seccionador` `t1` LEFT JOIN `eq_seccionador_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

CREATE OR REPLACE VIEW `vw_eq_regulador` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_regulador` `t1` LEFT JOIN `eq_regulador_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

CREATE OR REPLACE VIEW `vw_eq_compensador_reativo` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_compensador_reativo` `t1` LEFT JOIN `eq_compensador_reativo_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

CREATE OR REPLACE VIEW `vw_un_regulador` AS SELECT * FROM `un_regulador`;

CREATE OR REPLACE VIEW `vw_un_compensador_reativo` AS SELECT * FROM `un_compensador_reativo`;

CREATE OR REPLACE VIEW `vw_ponto_iluminacao` AS
  SELECT `t1`.*, `t3`.`id_subestacao`, `t3`.`id_alimentador`, `t3`.`id_un_transformador`, `t3`.`id_ponto_notavel`
    FROM `ponto_iluminacao` `t1` LEFT JOIN `ponto_iluminacao_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

CREATE OR REPLACE VIEW `vw_conjunto_medicao` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `conjunto_medicao` `t1` LEFT JOIN `conjunto_medicao_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

CREATE OR REPLACE VIEW `vw_eq_medidor` AS
  SELECT `t1`.*, `t3`.`dt_instalacao`, `t3`.`dt_retirado` FROM `eq_medidor` `t1` LEFT JOIN `eq_medidor_dlo` `t3` ON `t3`.`id` = `t1`.`id`;

CREATE OR REPLACE VIEW `vw_un_consumidor` AS SELECT * FROM `un_consumidor`;

CREATE OR REPLACE VIEW `vw_ramal_ligacao` AS SELECT * FROM `ramal_ligacao`;

CREATE OR REPLACE VIEW `vw_un_seccionador` AS SELECT * FROM `un_seccionador`;

CREATE OR REPLACE VIEW `vw_un_transformador` AS SELECT * FROM `un_transformador`;

-- The service-order board: every order, and one view per column of the board.
CREATE OR REPLACE VIEW `vw_operacao_os` AS
  SELECT `os`.* FROM `os`;

CREATE OR REPLACE VIEW `vw_operacao_os_pendente` AS
  SELECT * FROM `vw_operacao_os` WHERE `projeto` = 0 AND `agendamento` = 0 AND `operacao` = 0;

CREATE OR REPLACE VIEW `vw_operacao_os_projeto` AS
  SELECT * FROM `vw_operacao_os` WHERE `projeto` = 1 AND `agendamento` = 0 AND `operacao` = 0;

CREATE OR REPLACE VIEW `vw_operacao_os_liberada` AS
  SELECT * FROM `vw_operacao_os` WHERE `projeto` IN (0, 2) AND `operacao` = 1;

CREATE OR REPLACE VIEW `vw_operacao_os_agendamento` AS
  SELECT * FROM `vw_operacao_os` WHERE `projeto` IN (0, 2) AND `operacao` IN (0, 1, 2) AND `agendamento` = 1;

-- Teams of each operation with the orders the operation serves.
CREATE OR REPLACE VIEW `vw_processo_operacao_equipe_os` AS
  SELECT `pe`.`id`, `pe`.`id_processo_operacao`, `po`.`id_os`, `po`.`id_os_sub`, `pe`.`id_equipe`, `pe`.`sg_equipe`, `pe`.`ds_equipe`,
         `pe`.`situacao`, `pe`.`ativo`
    FROM `processo_equipe` `pe` JOIN `processo_os` `po` ON `po`.`id_processo_operacao` = `pe`.`id_processo_operacao`;

-- Vehicles for the dispatch lists (in use / in the yard) and their pictures.
CREATE OR REPLACE VIEW `vw_veiculo_operacao` AS
  SELECT `v`.`id`, `v`.`sigla`, `v`.`descricao`, `v`.`indicativo`, `v`.`placa`, `v`.`id_tipo_uso_veiculo`, `v`.`ds_tipo_uso_veiculo`,
         `v`.`km_atual`, `v`.`imagem_frente`, `v`.`imagem_tras`, `v`.`ativo`
    FROM `veiculo` `v`;

-- Segment and meter views the business rules and the current flow read.
CREATE OR REPLACE VIEW `vw_segmento_baixa_tensao` AS SELECT `t`.* FROM `segmento_baixa_tensao` `t`;

CREATE OR REPLACE VIEW `vw_segmento_media_tensao` AS SELECT `t`.* FROM `segmento_media_tensao` `t`;
