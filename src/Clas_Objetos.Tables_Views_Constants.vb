' Supplies fixed text for database table and view names, identifier-like names grouped as stored
' procedures and methods, image-list and picture-box keys, shortcut filter keys, column names and
' filter fragments, all as shared read-only properties. Almost every getter returns a literal, so
' a read needs no instance, has no side effects and yields the same text each time. The filter
' properties at the end build their text from the column-name properties declared just above them.
' The two proprietary filters also read an acronym through
' Falcon_Sup.Mod_Hand.Get_Value_Field_Table, so their text comes from that call at the moment of
' each read. No property stores a value between reads.
Partial Public Class Clas_Objetos

#Region "[ DESCRIÇÃO TABELAS ]"

    ''' <summary>
    ''' Table names here are lower-case snake_case and carry no backtick quoting, unlike the CEP
    ''' address names further down. Any quoting a statement needs has to be added where the name is
    ''' used.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Reles As String
        Get
            Return "reles"
        End Get
    End Property
    ''' <summary>
    ''' Several base names in this class have a dmv variant. The segment and consumer names below
    ''' repeat a base name with _dmv, _laudo_dmv or _saida_dmv endings, so a base table and its
    ''' variants differ only in that suffix.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Controle_Dmv As String
        Get
            Return "controle_dmv"
        End Get
    End Property
    ''' <summary>
    ''' Bare table name "regiao". The region column and the urban and rural filter fragments at the
    ''' end of this class are separate literals, and nothing here links them to this table.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Regiao As String
        Get
            Return "regiao"
        End Get
    End Property
    ''' <summary>
    ''' relacao_corrente and relacao_potencia below share the relacao_ prefix and differ only in the
    ''' last word. Each is written out in full, so renaming one leaves the other unchanged.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Relacao_Corrente As String
        Get
            Return "relacao_corrente"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Relacao_Potencia As String
        Get
            Return "relacao_potencia"
        End Get
    End Property
    ''' <summary>
    ''' This and the next property are the only names with the rule_ prefix in this class.
    ''' gru_clas_tar is returned exactly as written.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Rule_Gru_Clas_Tar As String
        Get
            Return "rule_gru_clas_tar"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Rule_Geometry_Formation As String
        Get
            Return "rule_geometry_formation"
        End Get
    End Property
    ''' <summary>
    ''' The low-voltage segment family starts here: the base name, then _dmv, _laudo_dmv and
    ''' _saida_dmv.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Segmento_Baixa_Tensao As String
        Get
            Return "segmento_baixa_tensao"
        End Get
    End Property
    ''' <summary>
    ''' Written as a full literal rather than built as base name plus suffix. A rename of
    ''' segmento_baixa_tensao must therefore be repeated by hand here and in the two properties that
    ''' follow.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Segmento_Baixa_Tensao_Dmv As String
        Get
            Return "segmento_baixa_tensao_dmv"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Segmento_Baixa_Tensao_Laudo_Dmv As String
        Get
            Return "segmento_baixa_tensao_laudo_dmv"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Segmento_Baixa_Tensao_Saida_Dmv As String
        Get
            Return "segmento_baixa_tensao_saida_dmv"
        End Get
    End Property
    ''' <summary>
    ''' segmento_condutor and the next name, segmento_condutor_iso, differ only by the _iso ending.
    ''' A text search for the shorter name also matches the longer one.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Segmento_Condutor As String
        Get
            Return "segmento_condutor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Segmento_Condutor_Iso As String
        Get
            Return "segmento_condutor_iso"
        End Get
    End Property
    ''' <summary>
    ''' The medium-voltage segment family mirrors the low-voltage one above: base, _dmv, _laudo_dmv
    ''' and _saida_dmv. Each is its own literal and must be kept in step by hand.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Segmento_Media_Tensao As String
        Get
            Return "segmento_media_tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Segmento_Media_Tensao_Dmv As String
        Get
            Return "segmento_media_tensao_dmv"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Segmento_Media_Tensao_Laudo_Dmv As String
        Get
            Return "segmento_media_tensao_laudo_dmv"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Segmento_Media_Tensao_Saida_Dmv As String
        Get
            Return "segmento_media_tensao_saida_dmv"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Setor As String
        Get
            Return "setor"
        End Get
    End Property
    ''' <summary>
    ''' sistema_medicao has no situacao_ or tipo_ counterpart in this class. It stands as a single
    ''' name.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Sistema_Medicao As String
        Get
            Return "sistema_medicao"
        End Get
    End Property
    ''' <summary>
    ''' The situacao_ names start here and run alphabetically to situacao_un_transformador. Each
    ''' shares its ending with another name in this class, such as situacao_subestacao with
    ''' subestacao. The pairing exists only in the spelling and is not enforced by code.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Situacao_Alimentador As String
        Get
            Return "situacao_alimentador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Barramento As String
        Get
            Return "situacao_barramento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Conjunto_Medicao As String
        Get
            Return "situacao_conjunto_medicao"
        End Get
    End Property
    ''' <summary>
    ''' Five situacao_eq_ names follow: compensador_reativo, medidor, regulador, seccionador and
    ''' transformador. Further on are five situacao_un_ names: compensador_reativo, consumidor,
    ''' regulador, seccionador and transformador. The eq and un middle word is the only difference
    ''' between same-named pairs.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Situacao_Eq_Compensador_Reativo As String
        Get
            Return "situacao_eq_compensador_reativo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Eq_Medidor As String
        Get
            Return "situacao_eq_medidor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Eq_Regulador As String
        Get
            Return "situacao_eq_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Eq_Seccionador As String
        Get
            Return "situacao_eq_seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Eq_Transformador As String
        Get
            Return "situacao_eq_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Ponto_Iluminacao As String
        Get
            Return "situacao_ponto_iluminacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Ponto_Notavel As String
        Get
            Return "situacao_ponto_notavel"
        End Get
    End Property
    ''' <summary>
    ''' situacao_projeto is distinct from projeto_sit and prj_sit further down. The three are
    ''' different texts and are not interchangeable.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Situacao_Projeto As String
        Get
            Return "situacao_projeto"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Ramal_Ligacao As String
        Get
            Return "situacao_ramal_ligacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Segmento_Baixa_Tensao As String
        Get
            Return "situacao_segmento_baixa_tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Segmento_Media_Tensao As String
        Get
            Return "situacao_segmento_media_tensao"
        End Get
    End Property
    ''' <summary>
    ''' Pairs by spelling with CO_Table_Subestacao just below and with tipo_subestacao further on.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Situacao_Subestacao As String
        Get
            Return "situacao_subestacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Un_Compensador_Reativo As String
        Get
            Return "situacao_un_compensador_reativo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Un_Consumidor As String
        Get
            Return "situacao_un_consumidor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Un_Regulador As String
        Get
            Return "situacao_un_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Un_Seccionador As String
        Get
            Return "situacao_un_seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Situacao_Un_Transformador As String
        Get
            Return "situacao_un_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Subestacao As String
        Get
            Return "subestacao"
        End Get
    End Property
    ''' <summary>
    ''' The tipo_ names run mostly alphabetically from here. A few sit out of order, among them
    ''' tipo_situacao_dmv, tipo_estorno_dmv and tipo_condutor, and the relay types after the un_
    ''' group. Search by returned text rather than position.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Barramento As String
        Get
            Return "tipo_barramento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Bitola_Condutor As String
        Get
            Return "tipo_bitola_condutor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Braco_Luminaria As String
        Get
            Return "tipo_braco_luminaria"
        End Get
    End Property
    ''' <summary>
    ''' The property name writes ByPass in mixed case, but the returned text is entirely lower case:
    ''' tipo_bypass.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_ByPass As String
        Get
            Return "tipo_bypass"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Capacidade_Elo_Fusivel As String
        Get
            Return "tipo_capacidade_elo_fusivel"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Capacidade_Interrupcao As String
        Get
            Return "tipo_capacidade_interrupcao"
        End Get
    End Property
    ''' <summary>
    ''' tipo_classe is a prefix of tipo_classe_projeto, tipo_classe_sub and tipo_classe_tensao
    ''' below. Only a whole-string comparison tells them apart.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Classe As String
        Get
            Return "tipo_classe"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Classe_Projeto As String
        Get
            Return "tipo_classe_projeto"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Classe_Sub As String
        Get
            Return "tipo_classe_sub"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Classe_Tensao As String
        Get
            Return "tipo_classe_tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Combustivel_Veiculo As String
        Get
            Return "tipo_combustivel_veiculo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Compensador_Reativo As String
        Get
            Return "tipo_compensador_reativo"
        End Get
    End Property
    ''' <summary>
    ''' tipo_composicao_isoladores, tipo_conjunto_isoladores and, later, tipo_material_isoladores
    ''' all end in isoladores. Each is an independent literal.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Composicao_Isoladores As String
        Get
            Return "tipo_composicao_isoladores"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Comunicacao_Eq_Medidor As String
        Get
            Return "tipo_comunicacao_eq_medidor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Comutacao As String
        Get
            Return "tipo_comutacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Condicao_Clima As String
        Get
            Return "tipo_condicao_clima"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Configuracao_Circuito As String
        Get
            Return "tipo_configuracao_circuito"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Conjunto_Isoladores As String
        Get
            Return "tipo_conjunto_isoladores"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Conjunto_Medicao As String
        Get
            Return "tipo_conjunto_medicao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Controle As String
        Get
            Return "tipo_controle"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Controle_Iluminacao As String
        Get
            Return "tipo_controle_iluminacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Corrente As String
        Get
            Return "tipo_corrente"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Custos As String
        Get
            Return "tipo_custos"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Disjuntor As String
        Get
            Return "tipo_disjuntor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Eq_Compensador_Reativo As String
        Get
            Return "tipo_eq_compensador_reativo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Eq_Medidor As String
        Get
            Return "tipo_eq_medidor"
        End Get
    End Property
    ''' <summary>
    ''' One of five tipo_ names ending in movimento: eq, km, motivo, pnt and unc. They differ only
    ''' in the middle word.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Eq_Movimento As String
        Get
            Return "tipo_eq_movimento"
        End Get
    End Property
    ''' <summary>
    ''' Declared with no As clause, so the property's type is Object rather than String. Callers
    ''' receive the text typed as Object and rely on implicit conversion wherever a String is
    ''' expected.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Eq_Partida_Iluminacao
        Get
            Return "tipo_eq_partida_iluminacao"
        End Get
    End Property
    ''' <summary>
    ''' Also declared without an As clause, so this one is typed Object like the previous property.
    ''' The neighbouring tipo_eq_ properties are declared As String.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Eq_Regulador
        Get
            Return "tipo_eq_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Eq_Seccionador As String
        Get
            Return "tipo_eq_seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Eq_Transformador As String
        Get
            Return "tipo_eq_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Fase_Conexao As String
        Get
            Return "tipo_fase_conexao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Fases_Polos As String
        Get
            Return "tipo_fases_polos"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Funcao_Alimentador As String
        Get
            Return "tipo_funcao_alimentador"
        End Get
    End Property
    ''' <summary>
    ''' tipo_grupo_clas_com, tipo_grupo_pol, tipo_grupo_tarifario and tipo_grupo_tensao share the
    ''' tipo_grupo_ prefix. They are separate literals.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Grupo_Clas_Com As String
        Get
            Return "tipo_grupo_clas_com"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Grupo_Pol As String
        Get
            Return "tipo_grupo_pol"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Grupo_Tarifario As String
        Get
            Return "tipo_grupo_tarifario"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Grupo_Tensao As String
        Get
            Return "tipo_grupo_tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Instalacao As String
        Get
            Return "tipo_instalacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Instalacao_Contabil As String
        Get
            Return "tipo_instalacao_contabil"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Instalacao_Eq_Transformador As String
        Get
            Return "tipo_instalacao_eq_transformador"
        End Get
    End Property
    ''' <summary>
    ''' tipo_isolacao_barramento and tipo_material_barramento are two of the three barramento lookup
    ''' names. The third, tipo_barramento, sits earlier with situacao_barramento.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Isolacao_Barramento As String
        Get
            Return "tipo_isolacao_barramento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Item_Projeto As String
        Get
            Return "tipo_item_projeto"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Jumper_Segmento As String
        Get
            Return "tipo_jumper_segmento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Km_Movimento As String
        Get
            Return "tipo_km_movimento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Lampada As String
        Get
            Return "tipo_lampada"
        End Get
    End Property
    ''' <summary>
    ''' Seven tipo_ligacao_ names run from here to tipo_ligacao_ventilacao. tipo_ligacao_interna is
    ''' a prefix of tipo_ligacao_interna_transformador.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Ligacao_Compensador_Reativo As String
        Get
            Return "tipo_ligacao_compensador_reativo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Ligacao_Interna As String
        Get
            Return "tipo_ligacao_interna"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Ligacao_Interna_Transformador As String
        Get
            Return "tipo_ligacao_interna_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Ligacao_Nucleo As String
        Get
            Return "tipo_ligacao_nucleo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Ligacao_Regulador As String
        Get
            Return "tipo_ligacao_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Ligacao_Transformador As String
        Get
            Return "tipo_ligacao_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Ligacao_Ventilacao As String
        Get
            Return "tipo_ligacao_ventilacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Local_Eq_Seccionador As String
        Get
            Return "tipo_local_eq_seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Local_Instalacao As String
        Get
            Return "tipo_local_instalacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Luminaria As String
        Get
            Return "tipo_luminaria"
        End Get
    End Property
    ''' <summary>
    ''' tipo_marca_veiculo, tipo_modelo_veiculo, tipo_combustivel_veiculo and tipo_uso_veiculo are
    ''' the vehicle-related names. They are spread alphabetically rather than grouped.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Marca_Veiculo As String
        Get
            Return "tipo_marca_veiculo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Material_Barramento As String
        Get
            Return "tipo_material_barramento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Material_Isoladores As String
        Get
            Return "tipo_material_isoladores"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Meio_Isolante As String
        Get
            Return "tipo_meio_isolante"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Modelo_Veiculo As String
        Get
            Return "tipo_modelo_veiculo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Motivo_Cancelamento As String
        Get
            Return "tipo_motivo_cancelamento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Motivo_Liberar As String
        Get
            Return "tipo_motivo_liberar"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Motivo_Movimento As String
        Get
            Return "tipo_motivo_movimento"
        End Get
    End Property
    ''' <summary>
    ''' tipo_situacao_dmv and tipo_estorno_dmv sit between tipo_motivo_movimento and
    ''' tipo_motivo_projeto, out of alphabetical order.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Situacao_Dmv As String
        Get
            Return "tipo_situacao_dmv"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Estorno_Dmv As String
        Get
            Return "tipo_estorno_dmv"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Motivo_Projeto As String
        Get
            Return "tipo_motivo_projeto"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Motivo_Reprovacao As String
        Get
            Return "tipo_motivo_reprovacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Natureza_Segmento As String
        Get
            Return "tipo_natureza_segmento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Ocorrencia As String
        Get
            Return "tipo_ocorrencia"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Operacao_Regulador As String
        Get
            Return "tipo_operacao_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Padrao_Medicao As String
        Get
            Return "tipo_padrao_medicao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Pessoa As String
        Get
            Return "tipo_pessoa"
        End Get
    End Property
    ''' <summary>
    ''' The next name, tipo_pnt_mov_clas, shortens movimento to mov. A search for pnt_movimento does
    ''' not find it.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Pnt_Movimento As String
        Get
            Return "tipo_pnt_movimento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Pnt_Mov_Clas As String
        Get
            Return "tipo_pnt_mov_clas"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Pnt_Causas As String
        Get
            Return "tipo_pnt_causas"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Ponto_Notavel As String
        Get
            Return "tipo_ponto_notavel"
        End Get
    End Property
    ''' <summary>
    ''' tipo_posicao_estado_operacao and tipo_posicao_normal_operacao differ only in their middle
    ''' word.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Posicao_Estado_Operacao As String
        Get
            Return "tipo_posicao_estado_operacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Posicao_Normal_Operacao As String
        Get
            Return "tipo_posicao_normal_operacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Posto_Horario As String
        Get
            Return "tipo_posto_horario"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Posto_Transformacao As String
        Get
            Return "tipo_posto_transformacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Potencia_Aparente As String
        Get
            Return "tipo_potencia_aparente"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Potencia_Iluminacao As String
        Get
            Return "tipo_potencia_iluminacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Potencia_Reativa As String
        Get
            Return "tipo_potencia_reativa"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Prazo As String
        Get
            Return "tipo_prazo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Prazo_Situacao As String
        Get
            Return "tipo_prazo_situacao"
        End Get
    End Property
    ''' <summary>
    ''' The text uses the shortened forms prj and movto, unlike the full tipo_projeto just below.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Prj_Movto_Item As String
        Get
            Return "tipo_prj_movto_item"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Projeto As String
        Get
            Return "tipo_projeto"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Protecao As String
        Get
            Return "tipo_protecao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Resistencia_Regulatoria As String
        Get
            Return "tipo_resistencia_regulatoria"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Seccionador As String
        Get
            Return "tipo_seccionador"
        End Get
    End Property
    ''' <summary>
    ''' tipo_condutor sits between tipo_seccionador and tipo_servico, outside its alphabetical
    ''' place.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Condutor As String
        Get
            Return "tipo_condutor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Servico As String
        Get
            Return "tipo_servico"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Servico_Executado As String
        Get
            Return "tipo_servico_executado"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Sistema_Atendimento As String
        Get
            Return "tipo_sistema_atendimento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Situacao_Contabil As String
        Get
            Return "tipo_situacao_contabil"
        End Get
    End Property
    ''' <summary>
    ''' tipo_situacao_os is a prefix-free sibling of tipo_situacao_sub_os. The two differ by the
    ''' sub_ segment.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Situacao_Os As String
        Get
            Return "tipo_situacao_os"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Situacao_Sub_Os As String
        Get
            Return "tipo_situacao_sub_os"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Subestacao As String
        Get
            Return "tipo_subestacao"
        End Get
    End Property
    ''' <summary>
    ''' tipo_tap is a prefix of tipo_tap_nivel. Compare whole strings when matching.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Tap As String
        Get
            Return "tipo_tap"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Tap_Nivel As String
        Get
            Return "tipo_tap_nivel"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Temporizador_Regulador As String
        Get
            Return "tipo_temporizador_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Tensao As String
        Get
            Return "tipo_tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Transformador As String
        Get
            Return "tipo_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Trecho_Segmento As String
        Get
            Return "tipo_trecho_segmento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Unc_Movimento As String
        Get
            Return "tipo_unc_movimento"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Unidade As String
        Get
            Return "tipo_unidade"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Unidade_Consumidor As String
        Get
            Return "tipo_unidade_consumidor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Unidade_Grupo As String
        Get
            Return "tipo_unidade_grupo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Unidade_Seccionador As String
        Get
            Return "tipo_unidade_seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Unidade_Transformador As String
        Get
            Return "tipo_unidade_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Uso_Veiculo As String
        Get
            Return "tipo_uso_veiculo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Vip As String
        Get
            Return "tipo_vip"
        End Get
    End Property
    ''' <summary>
    ''' The un_ names pair by spelling with the vw_un_ view names further down, for example
    ''' un_transformador and vw_un_transformador. View and table are separate literals, so renaming
    ''' one does not rename the other.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Un_Compensador_Reativo As String
        Get
            Return "un_compensador_reativo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Un_Consumidor As String
        Get
            Return "un_consumidor"
        End Get
    End Property
    ''' <summary>
    ''' The only un_ name with a _dmv variant in this class.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Un_Consumidor_Dmv As String
        Get
            Return "un_consumidor_dmv"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Un_Regulador As String
        Get
            Return "un_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Un_Seccionador As String
        Get
            Return "un_seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Un_Transformador As String
        Get
            Return "un_transformador"
        End Get
    End Property
    ''' <summary>
    ''' The relay type names come after the un_ group. They use the singular rele, while the base
    ''' table at the top of this region is the plural reles.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Tipo_Rele As String
        Get
            Return "tipo_rele"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Controle_Rele As String
        Get
            Return "tipo_controle_rele"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Tipo_Potencia_Rele As String
        Get
            Return "tipo_potencia_rele"
        End Get
    End Property

    ''' <summary>
    ''' This and the other CEP names through CO_Table_Cep_TpLogra are returned already wrapped in
    ''' backticks, the MySQL-style identifier quoting. Code that adds its own backticks around them
    ''' would produce doubled quotes.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Cep_Uf As String
        Get
            Return "`uf`"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Cep_Cidade As String
        Get
            Return "`cidade`"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Cep_Distrito As String
        Get
            Return "`distrito`"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Cep_Bairro As String
        Get
            Return "`bairro`"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Cep_Logradouro As String
        Get
            Return "`logradouro`"
        End Get
    End Property
    ''' <summary>
    ''' The property name writes TpLogra in mixed case, while the returned identifier is lower case
    ''' `tplogra`.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Cep_TpLogra As String
        Get
            Return "`tplogra`"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Os_Ponto_Referencia As String
        Get
            Return "os_ponto_referencia"
        End Get
    End Property

    ''' <summary>
    ''' projeto_sit here and prj_sit below are different texts. A query built with one does not
    ''' address the other.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Projeto_Sit As String
        Get
            Return "projeto_sit"
        End Get
    End Property

    ''' <summary>
    ''' The property name says Project in English, but the returned text is the Portuguese
    ''' projeto_mat.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Project_Mat As String
        Get
            Return "projeto_mat"
        End Get
    End Property

    ''' <summary>
    ''' The prj_ names from here prefix existing entity names: sit, ponto_notavel, un_seccionador,
    ''' segmento_media_tensao, un_transformador and segmento_baixa_tensao. Each is written out in
    ''' full.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Prj As String
        Get
            Return "prj"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Prj_Sit As String
        Get
            Return "prj_sit"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Prj_Ponto_Notavel As String
        Get
            Return "prj_ponto_notavel"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Prj_Un_Seccionador As String
        Get
            Return "prj_un_seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Prj_Segmento_Media_Tensao As String
        Get
            Return "prj_segmento_media_tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Table_Prj_Un_Transformador As String
        Get
            Return "prj_un_transformador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Prj_Segmento_Baixa_Tensao As String
        Get
            Return "prj_segmento_baixa_tensao"
        End Get
    End Property
    ''' <summary>
    ''' pat is also the stem of the Load_Pat_ routine names and of CO_Method_Button_Search_Pat.
    ''' Those names are independent literals.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Pat As String
        Get
            Return "pat"
        End Get
    End Property
#End Region

#Region "[ TABLE REPORT ]"

    ''' <summary>
    ''' The property name speaks of Report_Details_Warehouse, but the text is laudo_det. Trace usage
    ''' by this returned text rather than by the name.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Report_Details_Warehouse As String
        Get
            Return "laudo_det"
        End Get
    End Property
    ''' <summary>
    ''' The property name says Out_Details_Warehouse, but the text is saida_det. Its laudo and saida
    ''' pair matches the _laudo_dmv and _saida_dmv segment names only by spelling.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Out_Details_Warehouse As String
        Get
            Return "saida_det"
        End Get
    End Property

#End Region

#Region "[ DESCRIÇÃO VIEWS ]"

    ''' <summary>
    ''' This view and the four after it, through CO_View_Eq_Seccionador, have no As clause and are
    ''' typed Object. The remaining view properties are declared As String.
    ''' </summary>
    Public Shared ReadOnly Property CO_View_Conjunto_Medicao
        Get
            Return "vw_conjunto_medicao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Eq_Compensador_Reativo
        Get
            Return "vw_eq_compensador_reativo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Eq_Medidor
        Get
            Return "vw_eq_medidor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Eq_Regulador
        Get
            Return "vw_eq_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Eq_Seccionador
        Get
            Return "vw_eq_seccionador"
        End Get
    End Property
    ''' <summary>
    ''' Every view name here is vw_ followed by an entity name. Changing an underlying table name
    ''' does not change its vw_ text.
    ''' </summary>
    Public Shared ReadOnly Property CO_View_Eq_Transformador As String
        Get
            Return "vw_eq_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Ponto_Iluminacao As String
        Get
            Return "vw_ponto_iluminacao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Ponto_Notavel As String
        Get
            Return "vw_ponto_notavel"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Un_Compensador_Reativo As String
        Get
            Return "vw_un_compensador_reativo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Un_Consumidor As String
        Get
            Return "vw_un_consumidor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Un_Regulador As String
        Get
            Return "vw_un_regulador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Un_Seccionador As String
        Get
            Return "vw_un_seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Un_Transformador As String
        Get
            Return "vw_un_transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Segmento_Baixa_Tensao As String
        Get
            Return "vw_segmento_baixa_tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Segmento_Media_Tensao As String
        Get
            Return "vw_segmento_media_tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_View_Ramal_Ligacao As String
        Get
            Return "vw_ramal_ligacao"
        End Get
    End Property

#End Region

#Region "[ METHODS - STORE PROCEDURE ]"

    ''' <summary>
    ''' The property name mentions Un_Consumer, but the returned identifier,
    ''' Set_Clients_Meterage_Pending, has no such part. It is a bare name with no schema or
    ''' parameter list.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Un_Consumer_Clients_Meterage_Pending As String
        Get
            Return "Set_Clients_Meterage_Pending"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Un_Consumer_Update_Call_Extension As String
        Get
            Return "Set_Update_Call_Extension"
        End Get
    End Property
    ''' <summary>
    ''' The property name says Search_Call_Extension, while the returned identifier is
    ''' Localizar_Dados_Ramal_Ligacao.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Search_Call_Extension As String
        Get
            Return "Localizar_Dados_Ramal_Ligacao"
        End Get
    End Property

    ''' <summary>
    ''' Localizar is a leading part of both Localizar_Sub_Tabelas and Localizar_Dados_Ramal_Ligacao,
    ''' so a prefix match on it would also hit those names.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Search_Default As String
        Get
            Return "Localizar"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Search_Default_Sub_Tables As String
        Get
            Return "Localizar_Sub_Tabelas"
        End Get
    End Property
    ''' <summary>
    ''' The property name spells DataGriwView as written, while the returned text uses the Dwg
    ''' abbreviation: Dwg_Sub_Tabelas_Totaliza.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_DataGriwView_Sub_Tables_Totalize As String
        Get
            Return "Dwg_Sub_Tabelas_Totaliza"
        End Get
    End Property
    ''' <summary>
    ''' The returned text ends in _Click, like the next property. CO_Method_Button_Search_Pat
    ''' further down has no such suffix.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Button_Search_Sub_Tables As String
        Get
            Return "Btn_Localiza_Sub_Tabelas_Click"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Button_Registration_Sub_Tables As String
        Get
            Return "Btn_Cadastro_Sub_Tabelas_Click"
        End Get
    End Property

    ''' <summary>
    ''' Btn_Localiza_Pat has no _Click ending. Text matching that expects one will not find it.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Button_Search_Pat As String
        Get
            Return "Btn_Localiza_Pat"
        End Get
    End Property

#End Region

#Region "[ METHODS ]"

    ''' <summary>
    ''' Routine names are held only as text, so no compiler check ties them to any member. Renaming
    ''' a routine means changing the matching string here by hand.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Exclude_Form_List As String
        Get
            Return "Elimina_Form_Lista"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Add_Form_List As String
        Get
            Return "Adiciona_Form_Lista"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Plotting As String
        Get
            Return "Valida_Form_Plotagem"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Capture_Form_Owner As String
        Get
            Return "Valida_Captura_Form_Owner"
        End Get
    End Property
    ''' <summary>
    ''' Capture_NoX_NoY is returned with its mixed casing. Whether matching is case-sensitive
    ''' depends on where the text is used.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Call_Form_Owner_Capture_NoX_NoY As String
        Get
            Return "Capture_NoX_NoY"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Search_Ponto_Cartesiano As String
        Get
            Return "Search_Ponto_Cartesiano"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Search_Notable_Point As String
        Get
            Return "Search_Notable_Point"
        End Get
    End Property
    ''' <summary>
    ''' This name ends in _Ite and the next in _Est. The suffixes, not the English property names
    ''' Detail and Structure, are what separate the two returned strings.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Call_Project_Detail_DataGridView As String
        Get
            Return "Load_Projeto_Dwg_Projeto_Ite"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Project_Structure_DataGridView As String
        Get
            Return "Load_Projeto_Dwg_Projeto_Est"
        End Get
    End Property
    ''' <summary>
    ''' Load_Dwg_Pn_Estruturas_Mat and _Cus differ only in their last three letters.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Call_Load_Pn_Estruturas_Mat As String
        Get
            Return "Load_Dwg_Pn_Estruturas_Mat"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Pn_Estruturas_Cus As String
        Get
            Return "Load_Dwg_Pn_Estruturas_Cus"
        End Get
    End Property
    ''' <summary>
    ''' The Load_Prj_ names from here echo the prj_ table names above. They also cover Itens,
    ''' Eq_Transformador and Eq_Seccionador, which have no prj_ table property in this class.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Call_Load_Prj_Itens As String
        Get
            Return "Load_Prj_Itens"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Prj_Ponto_Notavel As String
        Get
            Return "Load_Prj_Ponto_Notavel"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Prj_Segmento_Media_Tensao As String
        Get
            Return "Load_Prj_Segmento_Media_Tensao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Prj_Un_Transformador As String
        Get
            Return "Load_Prj_Un_Transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Prj_Eq_Transformador As String
        Get
            Return "Load_Prj_Eq_Transformador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Prj_Un_Seccionador As String
        Get
            Return "Load_Prj_Un_Seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Prj_Eq_Seccionador As String
        Get
            Return "Load_Prj_Eq_Seccionador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Prj_Segmento_Baixa_Tensao As String
        Get
            Return "Load_Prj_Segmento_Baixa_Tensao"
        End Get
    End Property
    ''' <summary>
    ''' Load_Pat_Eq_Medidor and Load_Pat_Ramal_Ligacao are the two Pat routine names.
    ''' </summary>
    Public Shared ReadOnly Property CO_Method_Call_Load_Pat_Eq_Medidor As String
        Get
            Return "Load_Pat_Eq_Medidor"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Method_Call_Load_Pat_Ramal_Ligacao As String
        Get
            Return "Load_Pat_Ramal_Ligacao"
        End Get
    End Property
#End Region

#Region "[ IMAGE LIST ]"
    ''' <summary>
    ''' The image-list keys here all start with imagem_ and end in a Portuguese word, while the
    ''' property names use English: Climate returns imagem_clima and Position returns
    ''' imagem_posicao.
    ''' </summary>
    Public Shared ReadOnly Property CO_ImageList_Image_Vip As String
        Get
            Return "imagem_vip"
        End Get
    End Property
    Public Shared ReadOnly Property CO_ImageList_Image_Climate As String
        Get
            Return "imagem_clima"
        End Get
    End Property
    Public Shared ReadOnly Property CO_ImageList_Image_Group As String
        Get
            Return "imagem_grupo"
        End Get
    End Property
    Public Shared ReadOnly Property CO_ImageList_Image_Position As String
        Get
            Return "imagem_posicao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_ImageList_Image_Situation As String
        Get
            Return "imagem_situacao"
        End Get
    End Property
#End Region

#Region "[ PICTURE BOX ]"
    ''' <summary>
    ''' esquema is the one picture-box key here without the imagem_ prefix, apart from the
    ''' brand-logo key logo_marca.
    ''' </summary>
    Public Shared ReadOnly Property CO_PictureBox_Image_Schema As String
        Get
            Return "esquema"
        End Get
    End Property
    Public Shared ReadOnly Property CO_PictureBox_Image_Collaborator As String
        Get
            Return "imagem_colaborador"
        End Get
    End Property
    Public Shared ReadOnly Property CO_PictureBox_Image_Brand_Logo As String
        Get
            Return "logo_marca"
        End Get
    End Property
    ''' <summary>
    ''' Named No_Image but returns the bare word imagem. That word is also the start of
    ''' imagem_colaborador, imagem_lado, imagem_frente and imagem_tras, so a prefix match on it
    ''' catches all of them.
    ''' </summary>
    Public Shared ReadOnly Property CO_PictureBox_No_Image As String
        Get
            Return "imagem"
        End Get
    End Property
    ''' <summary>
    ''' The three vehicle keys are imagem_lado, imagem_frente and imagem_tras, for side, front and
    ''' back. They differ only after imagem_.
    ''' </summary>
    Public Shared ReadOnly Property CO_PictureBox_Vehicle_Image_Side As String
        Get
            Return "imagem_lado"
        End Get
    End Property
    Public Shared ReadOnly Property CO_PictureBox_Vehicle_Image_Front As String
        Get
            Return "imagem_frente"
        End Get
    End Property
    Public Shared ReadOnly Property CO_PictureBox_Vehicle_Image_Back As String
        Get
            Return "imagem_tras"
        End Get
    End Property
#End Region

#Region "[ CONSTANTS - IMAGE LIST - FLAG ]"

    ''' <summary>
    ''' Both this and CO_ImageList_Prefix_Climate return band_. Any key starting with band_
    ''' satisfies both prefixes.
    ''' </summary>
    Public Shared ReadOnly Property CO_ImageList_Prefix_Flag As String
        Get
            Return "band_"
        End Get
    End Property

    ''' <summary>
    ''' The same band_ text as CO_ImageList_Prefix_Flag, but written as a separate literal. Changing
    ''' one leaves the other as it was.
    ''' </summary>
    Public Shared ReadOnly Property CO_ImageList_Prefix_Climate As String
        Get
            Return "band_"
        End Get
    End Property

    ''' <summary>
    ''' tclas_ is the only prefix here that differs from band_.
    ''' </summary>
    Public Shared ReadOnly Property CO_ImageList_Prefix_Clas As String
        Get
            Return "tclas_"
        End Get
    End Property

#End Region

#Region "[ CONSTANTS - SHORTCUT - FILTERS ]"

    ''' <summary>
    ''' These shortcut values are plain lower-case words with no column, operator or quoting. The
    ''' CO_Filter_Value_ properties in the last region, by contrast, are comparison fragments.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_ToolStripButton_Total As String
        Get
            Return "total"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Filter_ToolStripButton_Region_Urban As String
        Get
            Return "urbano"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Filter_ToolStripButton_Region_Rural As String
        Get
            Return "rural"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Filter_ToolStripButton_Proprietary_Distributor As String
        Get
            Return "distribuidora"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Filter_ToolStripButton_Proprietary_Others As String
        Get
            Return "outros"
        End Get
    End Property
    ''' <summary>
    ''' The property name says Medium_Tensao, while the key is grupo_media_tensao. The next property
    ''' follows the same pattern with baixa.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_ToolStripButton_Medium_Tensao_Group As String
        Get
            Return "grupo_media_tensao"
        End Get
    End Property
    ''' <summary>
    ''' Named Lower but returns grupo_baixa_tensao.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_ToolStripButton_Lower_Tensao_Group As String
        Get
            Return "grupo_baixa_tensao"
        End Get
    End Property

#End Region

#Region "[ CONSTANTS - FIELD ]"

    ''' <summary>
    ''' The column name vl_comprimento is returned without backticks, unlike the CEP table names
    ''' above.
    ''' </summary>
    Public Shared ReadOnly Property CO_Field_Value_Wire_Length As String
        Get
            Return "vl_comprimento"
        End Get
    End Property

#End Region

#Region "[ CONSTANTS - FILTERS ]"

    ''' <summary>
    ''' The three sg_ column names are bare, with no backticks. The filter properties below append
    ''' an operator and a quoted literal directly after them.
    ''' </summary>
    Public Shared ReadOnly Property CO_Field_Filter_Initials_Region As String
        Get
            Return "sg_regiao"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Field_Filter_Initials_Proprietary As String
        Get
            Return "sg_proprietario"
        End Get
    End Property
    ''' <summary>
    ''' Shared by both tension-group filters, CO_Filter_Value_Medium_Tensao_Group and
    ''' CO_Filter_Value_Lower_Tensao_Group. Changing it changes both.
    ''' </summary>
    Public Shared ReadOnly Property CO_Field_Filter_Initials_Type_Tensao_Group As String
        Get
            Return "sg_tipo_grupo_tensao"
        End Get
    End Property
    ''' <summary>
    ''' Concatenation yields sg_regiao= 'UB', with no space before the equals sign and one after.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_Value_Region_Urban As String
        Get
            Return CO_Field_Filter_Initials_Region & "= 'UB'"
        End Get
    End Property
    ''' <summary>
    ''' Yields sg_regiao = 'RU', with spaces on both sides of the equals sign. The region code is a
    ''' fixed literal, unlike the proprietary acronym below.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_Value_Region_Rural As String
        Get
            Return CO_Field_Filter_Initials_Region & " = 'RU'"
        End Get
    End Property
    ''' <summary>
    ''' On every read this calls Falcon_Sup.Mod_Hand.Get_Value_Field_Table with these arguments:
    ''' column sigla; the name from CO_Table_Proprietario; the condition `ativo` = 1 AND `padrao` =
    ''' 1; the text PD; the handle Falcon_Sup.Clas_Main.Integracao.BD_Falcon; and the flags True and
    ''' False. It then converts the result with CStr. Nothing is cached, so each read repeats the
    ''' call.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_Value_Acronym_Property As String
        Get
            Return CStr(Falcon_Sup.Mod_Hand.Get_Value_Field_Table("sigla", CO_Table_Proprietario, "`ativo` = 1 " & "AND " & "`padrao` = 1", "PD", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Builds column, space, equals sign, space, then the acronym in single quotes. With an acronym
    ''' of XY the text is sg_proprietario = 'XY'. Each read triggers one call through
    ''' CO_Filter_Value_Acronym_Property.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_Value_Proprietary_Distributor As String
        Get
            Return CO_Field_Filter_Initials_Proprietary & " = " & "'" & CO_Filter_Value_Acronym_Property & "'"
        End Get
    End Property
    ''' <summary>
    ''' The same construction with &lt;&gt;, giving sg_proprietario &lt;&gt; 'XY' for an acronym of
    ''' XY. Reading both this and the distributor filter makes two separate acronym lookups.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_Value_Proprietary_Others As String
        Get
            Return CO_Field_Filter_Initials_Proprietary & " <> " & "'" & CO_Filter_Value_Acronym_Property & "'"
        End Get
    End Property
    ''' <summary>
    ''' Joins the column name, a space, "= " and 'MT', giving sg_tipo_grupo_tensao = 'MT'.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_Value_Medium_Tensao_Group As String
        Get
            Return CO_Field_Filter_Initials_Type_Tensao_Group & " " & "= " & "'MT'"
        End Get
    End Property
    ''' <summary>
    ''' Same construction as the medium filter with 'BT', giving sg_tipo_grupo_tensao = 'BT'. The
    ''' property name says Lower while the literal is BT.
    ''' </summary>
    Public Shared ReadOnly Property CO_Filter_Value_Lower_Tensao_Group As String
        Get
            Return CO_Field_Filter_Initials_Type_Tensao_Group & " " & "= " & "'BT'"
        End Get
    End Property

#End Region

End Class
