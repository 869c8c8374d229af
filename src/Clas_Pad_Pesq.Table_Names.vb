' Holds the MySQL table and view names used by the Clas_Pad_Pesq partial class, plus three shared
' helpers that act on those tables. Almost every name is a fixed literal already wrapped in
' backticks, so it can be spliced straight into SQL text. A few names are read from the
' "configuracoes" settings through Clas_MySQL.Get_Config when the class's shared fields are first
' initialized. Two helpers build a key from the calling form's name by removing "frm_Cadastro_"
' and pass it to Get_Table_Name, then open either the audit viewer or the dynamic search for the
' resulting table. Define_Registro_Favorito instead takes a table name directly and updates that
' table inside an explicit transaction.
Imports ADODB
Imports GemBox.Spreadsheet
Imports Falcon_Sup

Partial Public Class Clas_Pad_Pesq

    ''' <summary>
    ''' Reference tables. Each value is a public, mutable shared string holding a backtick-quoted
    ''' MySQL identifier, so "SELECT * FROM " &amp; istrTabela_Regiao gives SELECT * FROM `regiao`
    ''' with no further quoting. Because the fields are not ReadOnly, any reassignment changes the
    ''' name for every later caller in the process.
    ''' </summary>
    Public Shared istrTabela_Distribuidora As String = "`distribuidora`"
    Public Shared istrTabela_Empresa_Terceirizada As String = "`empresa_terceirizada`"
    Public Shared istrTabela_Empresa_Usuo_Mutuo As String = "`empresa_usuo_mutuo`"
    Public Shared istrTabela_Fabricante As String = "`fabricante`"
    Public Shared istrTabela_Grandeza_Medida_Eq_Medidor As String = "`grandeza_medida_eq_medidor`"
    Public Shared istrTabela_Interrupcao_Assimetrica As String = "`interrupcao_assimetrica`"
    Public Shared istrTabela_Faixa_Tensao As String = "`faixa_tensao`"
    Public Shared istrTabela_Perdas_Trafo As String = "`perdas_trafo`"
    Public Shared istrTabela_Modulo_Corte_Eq_Medidor As String = "`modulo_corte_eq_medidor`"
    Public Shared istrTabela_Modulo_Display_Eq_Medidor As String = "`modulo_display_eq_medidor`"
    Public Shared istrTabela_Proprietario As String = "`proprietario`"
    Public Shared istrTabela_Regiao As String = "`regiao`"
    Public Shared istrTabela_Relacao_Corrente As String = "`relacao_corrente`"
    Public Shared istrTabela_Relacao_Potencia As String = "`relacao_potencia`"

    ''' <summary>
    ''' Lighting-point family. Families here share a base name with suffixed companions (_Del, _Dlo,
    ''' _Dft, _Pat), and a field ending in _Visao holds the base name prefixed with vw_.
    ''' tsb_Pesquisar_Click appends the same _Visao suffix to the key it builds when a view is
    ''' requested.
    ''' </summary>
    Public Shared istrTabela_Ponto_Iluminacao As String = "`ponto_iluminacao`"
    Public Shared istrTabela_Ponto_Iluminacao_Del As String = "`ponto_iluminacao_del`"
    Public Shared istrTabela_Ponto_Iluminacao_Dlo As String = "`ponto_iluminacao_dlo`"
    Public Shared istrTabela_Ponto_Iluminacao_Dft As String = "`ponto_iluminacao_dft`"
    Public Shared istrTabela_Ponto_Iluminacao_Visao As String = "`vw_ponto_iluminacao`"

    ''' <summary>
    ''' Conductor tables, each a plain base table with no suffixed companion or vw_ name.
    ''' </summary>
    Public Shared istrTabela_Condutor_Bitola As String = "`condutor_bitola`"
    Public Shared istrTabela_Condutor_Formacao As String = "`condutor_formacao`"
    Public Shared istrTabela_Condutor_Geometria As String = "`condutor_geometria`"
    Public Shared istrTabela_Condutor_Isolacao As String = "`condutor_isolacao`"
    Public Shared istrTabela_Condutor_Material As String = "`condutor_material`"

    ''' <summary>
    ''' Segment tables; only segmento_condutor has an _Iso companion and a vw_ view, while the low-
    ''' and medium-voltage segments have only _Pat.
    ''' </summary>
    Public Shared istrTabela_Segmento_Baixa_Tensao As String = "`segmento_baixa_tensao`"
    Public Shared istrTabela_Segmento_Baixa_Tensao_Pat As String = "`segmento_baixa_tensao_pat`"
    Public Shared istrTabela_Segmento_Condutor As String = "`segmento_condutor`"
    Public Shared istrTabela_Segmento_Condutor_Pat As String = "`segmento_condutor_pat`"
    Public Shared istrTabela_Segmento_Condutor_Iso As String = "`segmento_condutor_iso`"
    Public Shared istrTabela_Segmento_Condutor_Visao As String = "`vw_segmento_condutor`"
    Public Shared istrTabela_Segmento_Media_Tensao As String = "`segmento_media_tensao`"
    Public Shared istrTabela_Segmento_Media_Tensao_Pat As String = "`segmento_media_tensao_pat`"

    Public Shared istrTabela_Ramal_Ligacao As String = "`ramal_ligacao`"
    Public Shared istrTabela_Ramal_Ligacao_Pat As String = "`ramal_ligacao_pat`"

    Public Shared istrTabela_Sistema_Medicao As String = "`sistema_medicao`"

    Public Shared istrTabela_Eq_Compensador_Reativo As String = "`eq_compensador_reativo`"
    Public Shared istrTabela_Eq_Compensador_Reativo_Del As String = "`eq_compensador_reativo_del`"
    Public Shared istrTabela_Eq_Compensador_Reativo_Dlo As String = "`eq_compensador_reativo_dlo`"
    Public Shared istrTabela_Eq_Compensador_Reativo_pat As String = "`eq_compensador_reativo_pat`"
    Public Shared istrTabela_Eq_Compensador_Reativo_Visao As String = "`vw_eq_compensador_reativo`"

    ''' <summary>
    ''' Meter family: eq_medidor has a _Pat companion but no _Del, _Dlo or vw_ name in this list,
    ''' unlike the regulator, switch and transformer equipment below.
    ''' </summary>
    Public Shared istrTabela_Eq_Medidor As String = "`eq_medidor`"
    Public Shared istrTabela_Eq_Medidor_Pat As String = "`eq_medidor_pat`"

    Public Shared istrTabela_Eq_Regulador As String = "`eq_regulador`"
    Public Shared istrTabela_Eq_Regulador_Pat As String = "`eq_regulador_pat`"
    Public Shared istrTabela_Eq_Regulador_Del As String = "`eq_regulador_del`"
    Public Shared istrTabela_Eq_Regulador_Dlo As String = "`eq_regulador_dlo`"
    Public Shared istrTabela_Eq_Regulador_Visao As String = "`vw_eq_regulador`"

    Public Shared istrTabela_Eq_Seccionador As String = "`eq_seccionador`"
    Public Shared istrTabela_Eq_Seccionador_Pat As String = "`eq_seccionador_pat`"
    Public Shared istrTabela_Eq_Seccionador_Del As String = "`eq_seccionador_del`"
    Public Shared istrTabela_Eq_Seccionador_Dlo As String = "`eq_seccionador_dlo`"
    Public Shared istrTabela_Eq_Seccionador_Visao As String = "`vw_eq_seccionador`"

    Public Shared istrTabela_Eq_Transformador As String = "`eq_transformador`"
    Public Shared istrTabela_Eq_Transformador_Pat As String = "`eq_transformador_pat`"
    Public Shared istrTabela_Eq_Transformador_Del As String = "`eq_transformador_del`"
    Public Shared istrTabela_Eq_Transformador_Dlo As String = "`eq_transformador_dlo`"
    Public Shared istrTabela_Eq_Transformador_Visao As String = "`vw_eq_transformador`"

    ''' <summary>
    ''' Unit families follow the equipment pattern but have no _Pat. un_consumidor has _Dft instead
    ''' of _Del and a second view, `vw_un_consumidor_sit_pos_vip`.
    ''' </summary>
    Public Shared istrTabela_Un_Compensador_Reativo As String = "`un_compensador_reativo`"
    Public Shared istrTabela_Un_Compensador_Reativo_Del As String = "`un_compensador_reativo_del`"
    Public Shared istrTabela_Un_Compensador_Reativo_Dlo As String = "`un_compensador_reativo_dlo`"
    Public Shared istrTabela_Un_Compensador_Reativo_Visao As String = "`vw_un_compensador_reativo`"

    Public Shared istrTabela_Un_Consumidor As String = "`un_consumidor`"
    Public Shared istrTabela_Un_Consumidor_Dlo As String = "`un_consumidor_dlo`"
    Public Shared istrTabela_Un_Consumidor_Dft As String = "`un_consumidor_dft`"
    Public Shared istrTabela_Un_Consumidor_Visao As String = "`vw_un_consumidor`"
    Public Shared istrTabela_Un_Consumidor_Sit_Pos_Vip_Visao As String = "`vw_un_consumidor_sit_pos_vip`"

    Public Shared istrTabela_Un_Regulador As String = "`un_regulador`"
    Public Shared istrTabela_Un_Regulador_Del As String = "`un_regulador_del`"
    Public Shared istrTabela_Un_Regulador_Dlo As String = "`un_regulador_dlo`"
    Public Shared istrTabela_Un_Regulador_Visao As String = "`vw_un_regulador`"

    Public Shared istrTabela_Un_Seccionador As String = "`un_seccionador`"
    Public Shared istrTabela_Un_Seccionador_Del As String = "`un_seccionador_del`"
    Public Shared istrTabela_Un_Seccionador_Dlo As String = "`un_seccionador_dlo`"
    Public Shared istrTabela_Un_Seccionador_Visao As String = "`vw_un_seccionador`"

    Public Shared istrTabela_Un_Transformador As String = "`un_transformador`"
    Public Shared istrTabela_Un_Transformador_Del As String = "`un_transformador_del`"
    Public Shared istrTabela_Un_Transformador_Dlo As String = "`un_transformador_dlo`"
    Public Shared istrTabela_Un_Transformador_Visao As String = "`vw_un_transformador`"

    ''' <summary>
    ''' Network structure tables; poligonal_coo is the only companion in this group.
    ''' </summary>
    Public Shared istrTabela_Alimentador As String = "`alimentador`"
    Public Shared istrTabela_Area_Atuacao As String = "`area_atuacao`"
    Public Shared istrTabela_Barramento As String = "`barramento`"
    Public Shared istrTabela_Conjunto_Eletrico As String = "`conjunto_eletrico`"
    Public Shared istrTabela_Subestacao As String = "`subestacao`"
    Public Shared istrTabela_Poligonal As String = "`poligonal`"
    Public Shared istrTabela_Poligonal_Coo As String = "`poligonal_coo`"

    ''' <summary>
    ''' Position tables, each named posicao_ followed by the base table name of the equipment or
    ''' point it refers to.
    ''' </summary>
    Public Shared istrTabela_Posicao_Eq_Compensador_Reativo As String = "`posicao_eq_compensador_reativo`"
    Public Shared istrTabela_Posicao_Eq_Regulador As String = "`posicao_eq_regulador`"
    Public Shared istrTabela_Posicao_Eq_Seccionador As String = "`posicao_eq_seccionador`"
    Public Shared istrTabela_Posicao_Eq_Transformador As String = "`posicao_eq_transformador`"
    Public Shared istrTabela_Posicao_Ponto_Iluminacao As String = "`posicao_ponto_iluminacao`"
    Public Shared istrTabela_Posicao_Un_Consumidor As String = "`posicao_un_consumidor`"

    ''' <summary>
    ''' Status tables, named situacao_ plus the base name, with separate entries for the eq_ and un_
    ''' variants of the same equipment.
    ''' </summary>
    Public Shared istrTabela_Situacao_Alimentador As String = "`situacao_alimentador`"
    Public Shared istrTabela_Situacao_Barramento As String = "`situacao_barramento`"
    Public Shared istrTabela_Situacao_Eq_Compensador_Reativo As String = "`situacao_eq_compensador_reativo`"
    Public Shared istrTabela_Situacao_Eq_Medidor As String = "`situacao_eq_medidor`"
    Public Shared istrTabela_Situacao_Eq_Regulador As String = "`situacao_eq_regulador`"
    Public Shared istrTabela_Situacao_Eq_Seccionador As String = "`situacao_eq_seccionador`"
    Public Shared istrTabela_Situacao_Eq_Transformador As String = "`situacao_eq_transformador`"
    Public Shared istrTabela_Situacao_Ponto_Iluminacao As String = "`situacao_ponto_iluminacao`"
    Public Shared istrTabela_Situacao_Ponto_Notavel As String = "`situacao_ponto_notavel`"
    Public Shared istrTabela_Situacao_Subestacao As String = "`situacao_subestacao`"
    Public Shared istrTabela_Situacao_Un_Compensador_Reativo As String = "`situacao_un_compensador_reativo`"
    Public Shared istrTabela_Situacao_Un_Consumidor As String = "`situacao_un_consumidor`"
    Public Shared istrTabela_Situacao_Un_Regulador As String = "`situacao_un_regulador`"
    Public Shared istrTabela_Situacao_Un_Seccionador As String = "`situacao_un_seccionador`"
    Public Shared istrTabela_Situacao_Un_Transformador As String = "`situacao_un_transformador`"

    Public Shared istrTabela_Tipo_Barramento As String = "`tipo_barramento`"
    Public Shared istrTabela_Tipo_Bitola_Condutor As String = "`tipo_bitola_condutor`"
    Public Shared istrTabela_Tipo_Braco_Luminaria As String = "`tipo_braco_luminaria`"
    Public Shared istrTabela_Tipo_Bypass As String = "`tipo_bypass`"
    Public Shared istrTabela_Tipo_Capacidade_Elo_Fusivel As String = "`tipo_capacidade_elo_fusivel`"
    Public Shared istrTabela_Tipo_Capacidade_Interrupcao As String = "`tipo_capacidade_interrupcao`"
    Public Shared istrTabela_Tipo_Classe As String = "`tipo_classe`"
    Public Shared istrTabela_Tipo_Classe_Sub As String = "`tipo_classe_sub`"
    Public Shared istrTabela_Tipo_Classe_Tensao As String = "`tipo_classe_tensao`"
    Public Shared istrTabela_Tipo_Combustivel_Veiculo As String = "`tipo_combustivel_veiculo`"
    Public Shared istrTabela_Tipo_Compensador_Reativo As String = "`tipo_compensador_reativo`"
    Public Shared istrTabela_Tipo_Composicao_Isoladores As String = "`tipo_composicao_isoladores`"
    Public Shared istrTabela_Tipo_Comunicacao_Eq_Medidor As String = "`tipo_comunicacao_eq_medidor`"
    Public Shared istrTabela_Tipo_Configuracao_Circuito As String = "`tipo_configuracao_circuito`"
    Public Shared istrTabela_Tipo_Conjunto_Isoladores As String = "`tipo_conjunto_isoladores`"
    Public Shared istrTabela_Tipo_Controle As String = "`tipo_controle`"
    Public Shared istrTabela_Tipo_Controle_Iluminacao As String = "`tipo_controle_iluminacao`"
    Public Shared istrTabela_Tipo_Corrente As String = "`tipo_corrente`"
    Public Shared istrTabela_Tipo_Disjuntor As String = "`tipo_disjuntor`"
    Public Shared istrTabela_Tipo_Eq_Compensador_Reativo As String = "`tipo_eq_compensador_reativo`"
    Public Shared istrTabela_Tipo_Eq_Medidor As String = "`tipo_eq_medidor`"
    Public Shared istrTabela_Tipo_Eq_Partida_Iluminacao As String = "`tipo_eq_partida_iluminacao`"
    Public Shared istrTabela_Tipo_Eq_Regulador As String = "`tipo_eq_regulador`"
    Public Shared istrTabela_Tipo_Eq_Seccionador As String = "`tipo_eq_seccionador`"
    Public Shared istrTabela_Tipo_Fase_Conexao As String = "`tipo_fase_conexao`"
    Public Shared istrTabela_Tipo_Fases_Polos As String = "`tipo_fases_polos`"
    Public Shared istrTabela_Tipo_Instalacao_Eq_Transformador As String = "`tipo_instalacao_eq_transformador`"
    Public Shared istrTabela_Tipo_Funcao_Alimentador As String = "`tipo_funcao_alimentador`"
    Public Shared istrTabela_Tipo_Grupo_Pol As String = "`tipo_grupo_pol`"
    Public Shared istrTabela_Tipo_Grupo_Tarifario As String = "`tipo_grupo_tarifario`"
    Public Shared istrTabela_Tipo_Grupo_Tensao As String = "`tipo_grupo_tensao`"
    Public Shared istrTabela_Tipo_Isolacao_Barramento As String = "`tipo_isolacao_barramento`"
    Public Shared istrTabela_Tipo_Instalacao As String = "`tipo_instalacao`"
    Public Shared istrTabela_Tipo_Jumper_Segmento As String = "`tipo_jumper_segmento`"
    Public Shared istrTabela_Tipo_Lampada As String = "`tipo_lampada`"
    Public Shared istrTabela_Tipo_Ligacao_Compensador_Reativo As String = "`tipo_ligacao_compensador_reativo`"
    Public Shared istrTabela_Tipo_Ligacao_Interna As String = "`tipo_ligacao_interna`"
    Public Shared istrTabela_Tipo_Ligacao_Interna_Transformador As String = "`tipo_ligacao_interna_transformador`"
    Public Shared istrTabela_Tipo_Ligacao_Nucleo As String = "`tipo_ligacao_nucleo`"
    Public Shared istrTabela_Tipo_Ligacao_Regulador As String = "`tipo_ligacao_regulador`"
    Public Shared istrTabela_Tipo_Ligacao_Transformador As String = "`tipo_ligacao_transformador`"
    Public Shared istrTabela_Tipo_Ligacao_Ventilacao As String = "`tipo_ligacao_ventilacao`"
    Public Shared istrTabela_Tipo_Local_Eq_Seccionador As String = "`tipo_local_eq_seccionador`"
    Public Shared istrTabela_Tipo_Luminaria As String = "`tipo_luminaria`"
    Public Shared istrTabela_Tipo_Marca_Veiculo As String = "`tipo_marca_veiculo`"
    Public Shared istrTabela_Tipo_Material_Barramento As String = "`tipo_material_barramento`"
    Public Shared istrTabela_Tipo_Material_Isoladores As String = "`tipo_material_isoladores`"
    Public Shared istrTabela_Tipo_Meio_Isolante As String = "`tipo_meio_isolante`"
    Public Shared istrTabela_Tipo_Modelo_Veiculo As String = "`tipo_modelo_veiculo`"
    Public Shared istrTabela_Tipo_Natureza_Segmento As String = "`tipo_natureza_segmento`"
    Public Shared istrTabela_Tipo_Operacao_Regulador As String = "`tipo_operacao_regulador`"
    Public Shared istrTabela_Tipo_Padrao_Medicao As String = "`tipo_padrao_medicao`"
    Public Shared istrTabela_Tipo_Pessoa As String = "`tipo_pessoa`"
    Public Shared istrTabela_Tipo_Ponto_Notavel As String = "`tipo_ponto_notavel`"
    Public Shared istrTabela_Tipo_Posicao_Estado_Operacao As String = "`tipo_posicao_estado_operacao`"
    Public Shared istrTabela_Tipo_Posicao_Normal_Operacao As String = "`tipo_posicao_normal_operacao`"
    Public Shared istrTabela_Tipo_Posto_Horario As String = "`tipo_posto_horario`"
    Public Shared istrTabela_Tipo_Posto_Transformacao As String = "`tipo_posto_transformacao`"
    Public Shared istrTabela_Tipo_Potencia_Aparente As String = "`tipo_potencia_aparente`"
    Public Shared istrTabela_Tipo_Potencia_Iluminacao As String = "`tipo_potencia_iluminacao`"
    Public Shared istrTabela_Tipo_Potencia_Reativa As String = "`tipo_potencia_reativa`"
    Public Shared istrTabela_Tipo_Sistema_Atendimento As String = "`tipo_sistema_atendimento`"
    Public Shared istrTabela_Tipo_Seccionador As String = "`tipo_seccionador`"
    Public Shared istrTabela_Tipo_Condutor As String = "`tipo_condutor`"
    Public Shared istrTabela_Tipo_Subestacao As String = "`tipo_subestacao`"
    Public Shared istrTabela_Tipo_Tap As String = "`tipo_tap`"
    Public Shared istrTabela_Tipo_Tap_Nivel As String = "`tipo_tap_nivel`"
    Public Shared istrTabela_Tipo_Temporizador_Regulador As String = "`tipo_temporizador_regulador`"
    Public Shared istrTabela_Tipo_Tensao As String = "`tipo_tensao`"
    Public Shared istrTabela_Tipo_Transformador As String = "`tipo_transformador`"
    Public Shared istrTabela_Tipo_Protecao As String = "`tipo_protecao`"
    Public Shared istrTabela_Tipo_Trecho_Segmento As String = "`tipo_trecho_segmento`"
    Public Shared istrTabela_Tipo_Unidade As String = "`tipo_unidade`"
    Public Shared istrTabela_Tipo_Unidade_Consumidor As String = "`tipo_unidade_consumidor`"
    Public Shared istrTabela_Tipo_Unidade_Grupo As String = "`tipo_unidade_grupo`"
    Public Shared istrTabela_Tipo_Unidade_Transformador As String = "`tipo_unidade_transformador`"
    Public Shared istrTabela_Tipo_Uso_Veiculo As String = "`tipo_uso_veiculo`"
    Public Shared istrTabela_Tipo_Vip As String = "`tipo_vip`"

    Public Shared istrTabela_Caracteristica As String = "`caracteristica`"

    ''' <summary>
    ''' Structure tables; both the field and the table name put the variant after estrutura_.
    ''' </summary>
    Public Shared istrTabela_Estrutura_Altura As String = "`estrutura_altura`"
    Public Shared istrTabela_Estrutura_Esforco As String = "`estrutura_esforco`"
    Public Shared istrTabela_Estrutura_Material As String = "`estrutura_material`"
    Public Shared istrTabela_Estrutura_Tipo As String = "`estrutura_tipo`"

    ''' <summary>
    ''' Notable-point tables, followed by the pn_ tables, which keep the short prefix in both field
    ''' and table name.
    ''' </summary>
    Public Shared istrTabela_Ponto_Notavel As String = "`ponto_notavel`"
    Public Shared istrTabela_Ponto_Notavel_Pat As String = "`ponto_notavel_pat`"
    Public Shared istrTabela_Ponto_Notavel_Protecoes As String = "`ponto_notavel_protecoes`"
    Public Shared istrTabela_Ponto_Notavel_Rel As String = "`ponto_notavel_rel`"
    Public Shared istrTabela_Ponto_Notavel_Estruturas As String = "`ponto_notavel_estruturas`"
    Public Shared istrTabela_Pn_Estruturas As String = "`pn_estruturas`"
    Public Shared istrTabela_Pn_Grupo_Estruturas As String = "`pn_grupo_estruturas`"
    Public Shared istrTabela_Pn_Estrutura_Material As String = "`pn_estrutura_material`"
    Public Shared istrTabela_Pn_Subgrupo_Estruturas As String = "`pn_subgrupo_estruturas`"
    Public Shared istrTabela_Pn_Unidade_Material As String = "`pn_unidade_material`"
    Public Shared istrTabela_Pn_Estruturas_Det As String = "`pn_estruturas_det`"
    Public Shared istrTabela_Pn_Estruturas_Mat_Car As String = "`pn_estruturas_mat_car`"

    ''' <summary>
    ''' Read from "configuracoes" under "tabela.material.almox" and used exactly as stored. Unlike
    ''' the vehicle and asset names below, no backticks are stripped or added, so the stored value
    ''' must already carry whatever quoting it needs.
    ''' </summary>
    Public Shared istrTabela_Material_Almox As String = CType(Clas_MySQL.Get_Config("tabela.material.almox", Nothing, "", "configuracoes"), String)

    Public Shared istrTabela_Veiculo As String = "`veiculo`"
    Public Shared istrTabela_Veiculo_Operacao_Visao As String = "`vw_veiculo_operacao`"
    Public Shared istrTabela_Veiculo_Proprietario As String = "`veiculo_proprietario`"
    Public Shared istrTabela_Veiculo_Itens As String = "`veiculo_itens`"
    ''' <summary>
    ''' The configured name is normalised: backticks in the stored value are stripped and one pair
    ''' is wrapped around the result, so "veiculos" and "`veiculos`" both give "`veiculos`".
    ''' ToString is called on Get_Config's result, so a Nothing result would throw while the shared
    ''' fields initialize, and the class would then be unusable.
    ''' </summary>
    Public Shared istrTabela_Veiculo_BD_Veiculos As String = "`" & Clas_MySQL.Get_Config("tabela.veiculo.veiculos", Nothing, "", "configuracoes").ToString.Replace("`", "") & "`"

    ''' <summary>
    ''' The asset database name and its three column names go through the same strip-and-wrap. Each
    ''' column setting must therefore name a single identifier: "tab.col" would become "`tab.col`",
    ''' one quoted name rather than a table and a column.
    ''' </summary>
    Public Shared istrTabela_Patrimonio_BD_Imob As String = "`" & Clas_MySQL.Get_Config("tabela.patrimonio.imob", Nothing, "", "configuracoes").ToString.Replace("`", "") & "`"
    Public Shared istrTabela_Patrimonio_Campo_TUC_BD_Imob As String = "`" & Clas_MySQL.Get_Config("tabela.patrimonio.campo.tuc.imob", Nothing, "", "configuracoes").ToString.Replace("`", "") & "`"
    Public Shared istrTabela_Patrimonio_Campo_Id_BD_Imob As String = "`" & Clas_MySQL.Get_Config("tabela.patrimonio.campo.id.imob", Nothing, "", "configuracoes").ToString.Replace("`", "") & "`"
    Public Shared istrTabela_Patrimonio_Campo_Descricao_BD_Imob As String = "`" & Clas_MySQL.Get_Config("tabela.patrimonio.campo.descricao.imob", Nothing, "", "configuracoes").ToString.Replace("`", "") & "`"
    ''' <summary>
    ''' The active-asset criterion is converted with CType rather than wrapped, so a Nothing setting
    ''' stays Nothing instead of throwing, and any backticks inside it are kept.
    ''' </summary>
    Public Shared istrTabela_Patrimonio_Criterio_Bem_Ativo_BD_Imob As String = CType(Clas_MySQL.Get_Config("tabela.patrimonio.criterio.imob", Nothing, "", "configuracoes"), String)

    Public Shared istrTabela_Tipo_Grupo_Clas_Com As String = "`tipo_grupo_clas_com`"
    Public Shared istrTabela_Tipo_Classificacao_Comercial As String = "`tipo_classificacao_comercial`"

    Public Shared istrTabela_Setor As String = "`setor`"
    Public Shared istrTabela_Profissao As String = "`profissao`"
    Public Shared istrTabela_Colaborador As String = "`colaborador`"

    Public Shared istrTabela_Tipo_Condicao_Clima As String = "`tipo_condicao_clima`"

    Public Shared istrTabela_Tipo_Motivo_Reprovacao As String = "`tipo_motivo_reprovacao`"

    Public Shared istrTabela_Tipo_Motivo_Cancelamento As String = "`tipo_motivo_cancelamento`"
    Public Shared istrTabela_Tipo_Motivo_Liberar As String = "`tipo_motivo_liberar`"
    Public Shared istrTabela_Tipo_Motivo_Projeto As String = "`tipo_motivo_projeto`"
    Public Shared istrTabela_Tipo_Ocorrencia As String = "`tipo_ocorrencia`"
    Public Shared istrTabela_Tipo_Servico_Executado As String = "`tipo_servico_executado`"
    Public Shared istrTabela_Tipo_Servico As String = "`tipo_servico`"
    Public Shared istrTabela_Tipo_Prazo As String = "`tipo_prazo`"
    Public Shared istrTabela_Tipo_Prazo_Situacao As String = "`tipo_prazo_situacao`"
    Public Shared istrTabela_Tipo_Km_Movimento As String = "`tipo_km_movimento`"

    Public Shared istrTabela_Tipo_Situacao_Os As String = "`tipo_situacao_os`"
    Public Shared istrTabela_Tipo_Situacao_Sub_Os As String = "`tipo_situacao_sub_os`"
    Public Shared istrTabela_Os As String = "`os`"
    Public Shared istrTabela_Os_Agendamento As String = "`os_agendamento`"
    Public Shared istrTabela_Os_Cancelamento As String = "`os_cancelamento`"
    Public Shared istrTabela_Os_Liberar As String = "`os_liberar`"
    Public Shared istrTabela_Os_Ponto_Referencia As String = "`os_ponto_referencia`"
    Public Shared istrTabela_Os_Projeto As String = "`os_projeto`"
    Public Shared istrTabela_Os_Projeto_Motivo As String = "`os_projeto_motivo`"
    Public Shared istrTabela_Os_Reprovacao As String = "`os_reprovacao`"
    Public Shared istrTabela_Os_Situacao As String = "`os_situacao`"
    Public Shared istrTabela_Operacao_Os_Visao As String = "`vw_operacao_os`"
    Public Shared istrTabela_Operacao_Os_Pendente_Visao As String = "`vw_operacao_os_pendente`"
    Public Shared istrTabela_Operacao_Os_Projeto_Visao As String = "`vw_operacao_os_projeto`"
    Public Shared istrTabela_Operacao_Os_Liberada_Visao As String = "`vw_operacao_os_liberada`"
    Public Shared istrTabela_Operacao_Os_Agendamento_Visao As String = "`vw_operacao_os_agendamento`"

    ''' <summary>
    ''' Process tables come first, followed by equipe and equipe_col; those two names reappear after
    ''' the processo_ prefix in processo_equipe and processo_equipe_col.
    ''' </summary>
    Public Shared istrTabela_Processo_Operacao As String = "`processo_operacao`"
    Public Shared istrTabela_Processo_Equipe As String = "`processo_equipe`"
    Public Shared istrTabela_Processo_Equipe_Col As String = "`processo_equipe_col`"
    Public Shared istrTabela_Processo_Os As String = "`processo_os`"
    Public Shared istrTabela_Processo_Equipe_Vei As String = "`processo_equipe_vei`"
    Public Shared istrTabela_Processo_Veiculo_Mov As String = "`processo_veiculo_mov`"
    Public Shared istrTabela_Processo_Veiculo_Grid As String = "`processo_veiculo_grid`"
    Public Shared istrTabela_Equipe As String = "`equipe`"
    Public Shared istrTabela_Equipe_Col As String = "`equipe_col`"

    ''' <summary>
    ''' Address tables. The field names carry a Cep_ prefix that the table names lack, so
    ''' istrTabela_Cep_Uf resolves to `uf`.
    ''' </summary>
    Public Shared istrTabela_Cep_Uf As String = "`uf`"
    Public Shared istrTabela_Cep_Cidade As String = "`cidade`"
    Public Shared istrTabela_Cep_Distrito As String = "`distrito`"
    Public Shared istrTabela_Cep_Bairro As String = "`bairro`"
    Public Shared istrTabela_Cep_Logradouro As String = "`logradouro`"
    Public Shared istrTabela_Cep_TpLogra As String = "`tplogra`"

    ''' <summary>
    ''' Cbo tables; here each field suffix matches its table name one to one, unlike the Cep_ group
    ''' above.
    ''' </summary>
    Public Shared istrTabela_Cbo As String = "`cbo`"
    Public Shared istrTabela_Cbo_Familia As String = "`cbo_familia`"
    Public Shared istrTabela_Cbo_Grupo As String = "`cbo_grupo`"
    Public Shared istrTabela_Cbo_Ocupacao As String = "`cbo_ocupacao`"
    Public Shared istrTabela_Cbo_Principal As String = "`cbo_principal`"
    Public Shared istrTabela_Cbo_Subgrupo As String = "`cbo_subgrupo`"

    Public Shared istrTabela_Cf_Falcon_Dda As String = "`cf_falcon_dda`"
    Public Shared istrTabela_Cf_Dados_Falcon_Dda As String = "`cf_dados_falcon_dda`"

    ''' <summary>
    ''' Opens the audit viewer for record pId of the table behind a form. The form's name supplies
    ''' the key: a form named frm_Cadastro_Regiao yields Regiao, which Get_Table_Name resolves.
    ''' pForm is declared ByRef but is only read, never reassigned.
    ''' </summary>
    Public Shared Sub Visualiza_Situacao_Auditoria(ByRef pForm As Form, pId As Double)

        'Definição da tabela de auditoria conforme form_name do form chamador:
        Dim vstrTable_Name As String = ""
        ' Replace removes every occurrence of the text, not just a leading one, and matches case
        ' exactly, so a form named "Frm_Cadastro_Regiao" passes its whole name through unchanged.
        vstrTable_Name = Get_Table_Name(pForm.Name.Replace("frm_Cadastro_", ""))

        ' The viewer receives the BD_Falcon database name from Clas_Main.Integracao, the resolved
        ' table name and the record id; it never sees the calling form itself.
        Dim vfrmAuditoria As New Frm_Visualiza_Auditoria(Clas_Main.Integracao.BD_Falcon, vstrTable_Name, pId)
        ' ShowDialog with pForm as owner blocks the calling form until the viewer closes, so the
        ' Dispose on the next line runs only after the user has finished.
        vfrmAuditoria.ShowDialog(pForm)
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so this explicit
        ' Dispose is what releases it.
        vfrmAuditoria.Dispose()

    End Sub

    ''' <summary>
    ''' Runs the dynamic search for the table behind the calling form. pMetodoOrigem,
    ''' pCriterio_Owner, pTituloPesquisa and pParametroOpcional are passed unchanged to
    ''' Clas_Pesquisa.Pesquisar_Tabela_Dinamico; only the table name is computed here.
    ''' </summary>
    Public Shared Sub tsb_Pesquisar_Click(ByRef pForm As Form,
                                          ByVal pMetodoOrigem As String,
                                          ByVal pCriterio_Owner As String,
                                          Optional ByVal pTabela_Visao As Boolean = False,
                                          Optional ByVal pTituloPesquisa As String = "",
                                          Optional pParametroOpcional As Object = Nothing)

        Dim vstrTabela As String = ""
        ' With pTabela_Visao True, "_Visao" is appended after the prefix is stripped, so
        ' frm_Cadastro_Eq_Regulador gives the key Eq_Regulador_Visao, matching the field
        ' istrTabela_Eq_Regulador_Visao; with False the key is just Eq_Regulador. IIf evaluates
        ' both branches and returns Object, which & turns back into text.
        vstrTabela = Get_Table_Name(pForm.Name.Replace("frm_Cadastro_", "") & IIf(pTabela_Visao, "_Visao", ""))

        ' BD_Falcon is passed for both database arguments. The resolved table name and the
        ' caller's criterion follow as separate arguments, so the criterion is not merged into the
        ' table name here.
        Clas_Pesquisa.Pesquisar_Tabela_Dinamico(pForm,
                                  pMetodoOrigem,
                                  Clas_Main.Integracao.BD_Falcon,
                                  Clas_Main.Integracao.BD_Falcon,
                                  vstrTabela, pCriterio_Owner,
                                  pTituloPesquisa, pParametroOpcional)

    End Sub

    ''' <summary>
    ''' Makes record pId the only row of pTable_Name with padrao = 1, after the user confirms.
    ''' pTable_Name is inserted verbatim after the database name and a dot, so it should be a quoted
    ''' name such as istrTabela_Regiao, giving UPDATE &lt;db&gt;.`regiao` ...; unlike the two
    ''' helpers above, it is not derived from a form name.
    ''' </summary>
    Public Shared Sub Define_Registro_Favorito(pTable_Name As String, pId As Double)

        Try

            ' The default button is Button2 (No), so pressing Enter declines and nothing is
            ' written to the database.
            If MessageBox.Show("Deseja definir este registro como padrão?", Clas_Main.Default_MessageBox_System,
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                ' Both updates run inside one explicit transaction on the shared ADO connection,
                ' so the Catch block can undo a half-applied change by sending ROLLBACK.
                Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")

                ' Clearing the other rows first and then setting the chosen one leaves exactly one
                ' default row when pId exists. Example: with defaults on ids 3 and 7 and pId 5,
                ' this statement zeroes rows 3 and 7 and the next sets row 5. If no row has id
                ' pId, every default is still cleared and the commit leaves the table with none.
                ' pId is concatenated as a Double, so a whole id such as 5 is written as 5.
                Clas_MySQL.Adodb_Connection.Execute("UPDATE " & Clas_Main.Integracao.BD_Falcon & "." & pTable_Name & " SET `padrao` = " & 0 & " WHERE `padrao` = 1 AND `id` <> " & pId)
                ' This runs even when the row is already the default; because the statement above
                ' excludes pId, such a row is never set to 0 and back again.
                Clas_MySQL.Adodb_Connection.Execute("UPDATE " & Clas_Main.Integracao.BD_Falcon & "." & pTable_Name & " SET `padrao` = " & 1 & " WHERE `id` = " & pId)

                ' COMMIT is reached only after both updates succeed, and the success message
                ' appears only after the commit. An exception in either update jumps to the Catch
                ' block, which sends ROLLBACK instead.
                Clas_MySQL.Adodb_Connection.Execute("COMMIT")

                MessageBox.Show("Registro definido como padrão com sucesso!", Clas_Main.Default_MessageBox_System,
                                MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            ' When the connection's Errors collection is non-empty, ADO reported a provider error
            ' and the message shows the last entry's description; any other exception shows its
            ' own message. Both then send ROLLBACK.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString,
                                    Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' ROLLBACK is sent even when the failure came from START TRANSACTION itself,
                    ' before any transaction had begun.
                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
        End Try

    End Sub

End Class
