' Translates a friendly table name into the table name held in one of the class's istrTabela_
' members. Get_Table_Name passes the input through Normaliza_Table_Name, lowercases the result and
' tests it against a fixed list of lowercase literals in one Select Case, copying the chosen
' member into the return value. A name that matches no Case falls through, and the function
' returns an empty string, so callers must treat "" as "not found". Most keys map to a member
' whose suffix repeats the key. A few keys share one member, and a few map to a member whose
' suffix is spelled differently from the key.
Partial Public Class Clas_Pad_Pesq

    '---------------------------------------------------------------------------------------
    ' Procedure : Get_Table_Name
    ' DateTime  : 19/09/2016 07:47
    ' Purpose   : Retorna o nome da tabela para um determinado nome amigável
    '---------------------------------------------------------------------------------------
    Public Shared Function Get_Table_Name(ByRef pName As String) As String
        ' This initial value is returned unchanged when no Case matches, so an unknown name gives
        ' "" and not Nothing. For example, a key of "eq_medidor_visao" has no Case and returns "".
        Dim strTable = ""
        Dim s = Normaliza_Table_Name(pName).ToLower

        ' The key is the normalizer's output lowercased, and every Case literal is lowercase, so
        ' letter case in the input does not affect matching, whatever Option Compare is set to. If
        ' Normaliza_Table_Name returns Nothing, ToLower raises a NullReferenceException before any
        ' Case is tested. ToLower follows the current culture's casing rules. Select Case tests
        ' the literals from top to bottom and stops at the first match, so adding a literal that
        ' is already listed would leave the later Case unreachable.
        Select Case Normaliza_Table_Name(pName).ToLower
            ' This first block maps general reference keys one-to-one. For example, a normalized
            ' name of "Faixa_Tensao" lowers to "faixa_tensao" and returns istrTabela_Faixa_Tensao.
            Case "distribuidora"
                strTable = istrTabela_Distribuidora
            Case "empresa_terceirizada"
                strTable = istrTabela_Empresa_Terceirizada
            Case "empresa_usuo_mutuo"
                strTable = istrTabela_Empresa_Usuo_Mutuo
            Case "fabricante"
                strTable = istrTabela_Fabricante
            Case "grandeza_medida_eq_medidor"
                strTable = istrTabela_Grandeza_Medida_Eq_Medidor
            Case "interrupcao_assimetrica"
                strTable = istrTabela_Interrupcao_Assimetrica
            Case "faixa_tensao"
                strTable = istrTabela_Faixa_Tensao
            Case "perdas_trafo"
                strTable = istrTabela_Perdas_Trafo
            Case "modulo_corte_eq_medidor"
                strTable = istrTabela_Modulo_Corte_Eq_Medidor
            Case "modulo_display_eq_medidor"
                strTable = istrTabela_Modulo_Display_Eq_Medidor
            Case "proprietario"
                strTable = istrTabela_Proprietario
            Case "regiao"
                strTable = istrTabela_Regiao
            ' The two "relacao_" keys differ only in their last word and go to separate members,
            ' so each must be spelled out in full; a bare "relacao" is not recognized.
            Case "relacao_corrente"
                strTable = istrTabela_Relacao_Corrente
            Case "relacao_potencia"
                strTable = istrTabela_Relacao_Potencia

                ' Tabela de Pontos de iluminação
            Case "ponto_iluminacao"
                ' The lighting-point group has a base key plus keys ending in _visao, _del, _dlo
                ' and _dft, each with its own member. Several equipment groups below repeat this
                ' suffix pattern, but not every group has every suffix.
                strTable = istrTabela_Ponto_Iluminacao
            Case "ponto_iluminacao_visao"
                strTable = istrTabela_Ponto_Iluminacao_Visao
            Case "ponto_iluminacao_del"
                strTable = istrTabela_Ponto_Iluminacao_Del
            Case "ponto_iluminacao_dlo"
                strTable = istrTabela_Ponto_Iluminacao_Dlo
            Case "ponto_iluminacao_dft"
                strTable = istrTabela_Ponto_Iluminacao_Dft

                ' Tabela de Condutor
            Case "condutor_bitola"
                ' Conductor attribute keys all carry the "condutor_" prefix. "tipo_condutor",
                ' further down, is a separate key that returns a different member.
                strTable = istrTabela_Condutor_Bitola
            Case "condutor_formacao"
                strTable = istrTabela_Condutor_Formacao
            Case "condutor_geometria"
                strTable = istrTabela_Condutor_Geometria
            Case "condutor_isolacao"
                strTable = istrTabela_Condutor_Isolacao
            Case "condutor_material"
                strTable = istrTabela_Condutor_Material

                ' Tabela de Segmento
            Case "segmento_baixa_tensao"
                ' The four segment keys each return their own member; only "segmento_condutor" has
                ' a _visao companion.
                strTable = istrTabela_Segmento_Baixa_Tensao
            Case "segmento_condutor"
                strTable = istrTabela_Segmento_Condutor
            Case "segmento_condutor_visao"
                strTable = istrTabela_Segmento_Condutor_Visao
            Case "segmento_media_tensao"
                strTable = istrTabela_Segmento_Media_Tensao

                ' Tabela de Ramal de ligação e Sistema de Medição
            Case "ramal_ligacao"
                ' These two keys stand alone, with no suffixed variants, so something like
                ' "ramal_ligacao_visao" returns "".
                strTable = istrTabela_Ramal_Ligacao
            Case "sistema_medicao"
                strTable = istrTabela_Sistema_Medicao

                ' Tabela Compensadores Reativos e Desdobramentos
            Case "eq_compensador_reativo"
                ' The reactive compensator equipment keys have _visao, _del and _dlo variants but
                ' no _dft, so "eq_compensador_reativo_dft" falls through to "".
                strTable = istrTabela_Eq_Compensador_Reativo
            Case "eq_compensador_reativo_visao"
                strTable = istrTabela_Eq_Compensador_Reativo_Visao
            Case "eq_compensador_reativo_del"
                strTable = istrTabela_Eq_Compensador_Reativo_Del
            Case "eq_compensador_reativo_dlo"
                strTable = istrTabela_Eq_Compensador_Reativo_Dlo

                ' Tabelas de Medidores
            Case "eq_medidor"
                ' Only the base meter key is mapped in this group; its situation key sits in the
                ' "situacao_" block and its type key in the "tipo_" block.
                strTable = istrTabela_Eq_Medidor

                ' Tabelas de Reguladores
            Case "eq_regulador"
                ' The regulator group uses the same four keys (base, _visao, _del, _dlo) as the
                ' compensator group, each returning the member with the matching suffix.
                strTable = istrTabela_Eq_Regulador
            Case "eq_regulador_visao"
                strTable = istrTabela_Eq_Regulador_Visao
            Case "eq_regulador_del"
                strTable = istrTabela_Eq_Regulador_Del
            Case "eq_regulador_dlo"
                strTable = istrTabela_Eq_Regulador_Dlo

                ' Tabelas de Seccionadores e Desdobramentos
            Case "eq_seccionador"
                ' The sectionalizer equipment group follows the four-key pattern;
                ' "tipo_eq_seccionador", "tipo_seccionador" and "tipo_local_eq_seccionador" are
                ' separate keys in the "tipo_" block.
                strTable = istrTabela_Eq_Seccionador
            Case "eq_seccionador_visao"
                strTable = istrTabela_Eq_Seccionador_Visao
            Case "eq_seccionador_del"
                strTable = istrTabela_Eq_Seccionador_Del
            Case "eq_seccionador_dlo"
                strTable = istrTabela_Eq_Seccionador_Dlo

                ' Tabela de Transformadores de Potencia
            Case "eq_transformador"
                ' The transformer equipment group follows the four-key pattern; its
                ' "un_transformador" counterparts come later and return different members.
                strTable = istrTabela_Eq_Transformador
            Case "eq_transformador_visao"
                strTable = istrTabela_Eq_Transformador_Visao
            Case "eq_transformador_del"
                strTable = istrTabela_Eq_Transformador_Del
            Case "eq_transformador_dlo"
                strTable = istrTabela_Eq_Transformador_Dlo

                ' Tabela de Unidades de Compensadores Reativos e Desdobramentos
            Case "un_compensador_reativo"
                ' The "un_" groups parallel the "eq_" groups. "un_compensador_reativo" and
                ' "eq_compensador_reativo" are distinct keys with distinct members, so the prefix
                ' must be kept when building the name.
                strTable = istrTabela_Un_Compensador_Reativo
            Case "un_compensador_reativo_visao"
                strTable = istrTabela_Un_Compensador_Reativo_Visao
            Case "un_compensador_reativo_del"
                strTable = istrTabela_Un_Compensador_Reativo_Del
            Case "un_compensador_reativo_dlo"
                strTable = istrTabela_Un_Compensador_Reativo_Dlo

                ' Tabela de Unidades Consumidoras e Desdobramentos
            Case "un_consumidor"
                ' The consumer-unit group has _visao, _dlo and _dft keys but no _del, so
                ' "un_consumidor_del" returns "".
                strTable = istrTabela_Un_Consumidor
            Case "un_consumidor_visao"
                strTable = istrTabela_Un_Consumidor_Visao
            Case "un_consumidor_dlo"
                strTable = istrTabela_Un_Consumidor_Dlo
            Case "un_consumidor_dft"
                strTable = istrTabela_Un_Consumidor_Dft
            Case "vw_un_consumidor_sit_pos_vip"
                ' This key begins with "vw_", yet the member it returns puts "Visao" at the end of
                ' its name. A search of member names for the key text will not find this mapping.
                strTable = istrTabela_Un_Consumidor_Sit_Pos_Vip_Visao

                ' Tabela de Unidades de Reguladores e Desdobramentos
            Case "un_regulador"
                ' The regulator-unit group follows the base, _visao, _del, _dlo pattern.
                strTable = istrTabela_Un_Regulador
            Case "un_regulador_visao"
                strTable = istrTabela_Un_Regulador_Visao
            Case "un_regulador_del"
                strTable = istrTabela_Un_Regulador_Del
            Case "un_regulador_dlo"
                strTable = istrTabela_Un_Regulador_Dlo

                ' Tabela de Unidades de Seccionadores e Desdobramentos
            Case "un_seccionador"
                ' The sectionalizer-unit group follows the same four-key pattern.
                strTable = istrTabela_Un_Seccionador
            Case "un_seccionador_visao"
                strTable = istrTabela_Un_Seccionador_Visao
            Case "un_seccionador_del"
                strTable = istrTabela_Un_Seccionador_Del
            Case "un_seccionador_dlo"
                strTable = istrTabela_Un_Seccionador_Dlo

                ' Tabela de Unidades de Tranformadores de Potencia
            Case "un_transformador"
                ' The transformer-unit group follows the same four-key pattern.
                strTable = istrTabela_Un_Transformador
            Case "un_transformador_visao"
                strTable = istrTabela_Un_Transformador_Visao
            Case "un_transformador_del"
                strTable = istrTabela_Un_Transformador_Del
            Case "un_transformador_dlo"
                strTable = istrTabela_Un_Transformador_Dlo

                ' Tabela de Alimentador
            Case "alimentador"
                ' From here the keys are again one-to-one. Despite the heading above, this block
                ' also holds area, busbar, electrical set, substation, position and situation
                ' keys.
                strTable = istrTabela_Alimentador
            Case "area_atuacao"
                strTable = istrTabela_Area_Atuacao
            Case "barramento"
                strTable = istrTabela_Barramento
            Case "conjunto_eletrico"
                strTable = istrTabela_Conjunto_Eletrico
            Case "subestacao"
                strTable = istrTabela_Subestacao
            Case "posicao_eq_compensador_reativo"
                ' Each "posicao_" key names one equipment or unit kind and returns the member with
                ' the same suffix. There is no "posicao_" key for meters or regulator units.
                strTable = istrTabela_Posicao_Eq_Compensador_Reativo
            Case "posicao_eq_regulador"
                strTable = istrTabela_Posicao_Eq_Regulador
            Case "posicao_eq_seccionador"
                strTable = istrTabela_Posicao_Eq_Seccionador
            Case "posicao_eq_transformador"
                strTable = istrTabela_Posicao_Eq_Transformador
            Case "posicao_ponto_iluminacao"
                strTable = istrTabela_Posicao_Ponto_Iluminacao
            Case "posicao_un_consumidor"
                strTable = istrTabela_Posicao_Un_Consumidor
            Case "situacao_alimentador"
                ' Each "situacao_" key returns its own member. "situacao_eq_medidor" is listed
                ' here, though the meter group above has only its base key.
                strTable = istrTabela_Situacao_Alimentador
            Case "situacao_barramento"
                strTable = istrTabela_Situacao_Barramento
            Case "situacao_eq_compensador_reativo"
                strTable = istrTabela_Situacao_Eq_Compensador_Reativo
            Case "situacao_eq_medidor"
                strTable = istrTabela_Situacao_Eq_Medidor
            Case "situacao_eq_regulador"
                strTable = istrTabela_Situacao_Eq_Regulador
            Case "situacao_eq_seccionador"
                strTable = istrTabela_Situacao_Eq_Seccionador
            Case "situacao_eq_transformador"
                strTable = istrTabela_Situacao_Eq_Transformador
            Case "situacao_ponto_iluminacao"
                strTable = istrTabela_Situacao_Ponto_Iluminacao
            Case "situacao_ponto_notavel"
                strTable = istrTabela_Situacao_Ponto_Notavel
            Case "situacao_subestacao"
                strTable = istrTabela_Situacao_Subestacao
            Case "situacao_un_compensador_reativo"
                strTable = istrTabela_Situacao_Un_Compensador_Reativo
            Case "situacao_un_consumidor"
                strTable = istrTabela_Situacao_Un_Consumidor
            Case "situacao_un_regulador"
                strTable = istrTabela_Situacao_Un_Regulador
            Case "situacao_un_seccionador"
                strTable = istrTabela_Situacao_Un_Seccionador
            Case "situacao_un_transformador"
                strTable = istrTabela_Situacao_Un_Transformador
            Case "tipo_barramento"
                ' The long "tipo_" block is one-to-one except for the shared entries at
                ' "tipo_ligacao_interna_*" and "tipo_unidade_seccionador".
                strTable = istrTabela_Tipo_Barramento
            Case "tipo_bitola_condutor"
                strTable = istrTabela_Tipo_Bitola_Condutor
            Case "tipo_braco_luminaria"
                strTable = istrTabela_Tipo_Braco_Luminaria
            Case "tipo_bypass"
                strTable = istrTabela_Tipo_Bypass
            Case "tipo_capacidade_elo_fusivel"
                strTable = istrTabela_Tipo_Capacidade_Elo_Fusivel
            Case "tipo_capacidade_interrupcao"
                strTable = istrTabela_Tipo_Capacidade_Interrupcao
            Case "tipo_classe"
                strTable = istrTabela_Tipo_Classe
            Case "tipo_classe_sub"
                strTable = istrTabela_Tipo_Classe_Sub
            Case "tipo_classe_tensao"
                strTable = istrTabela_Tipo_Classe_Tensao
            Case "tipo_combustivel_veiculo"
                strTable = istrTabela_Tipo_Combustivel_Veiculo
            Case "tipo_compensador_reativo"
                strTable = istrTabela_Tipo_Compensador_Reativo
            Case "tipo_composicao_isoladores"
                strTable = istrTabela_Tipo_Composicao_Isoladores
            Case "tipo_comunicacao_eq_medidor"
                strTable = istrTabela_Tipo_Comunicacao_Eq_Medidor
            Case "tipo_configuracao_circuito"
                strTable = istrTabela_Tipo_Configuracao_Circuito
            Case "tipo_conjunto_isoladores"
                strTable = istrTabela_Tipo_Conjunto_Isoladores
            Case "tipo_controle"
                strTable = istrTabela_Tipo_Controle
            Case "tipo_controle_iluminacao"
                strTable = istrTabela_Tipo_Controle_Iluminacao
            Case "tipo_corrente"
                strTable = istrTabela_Tipo_Corrente
            Case "tipo_disjuntor"
                strTable = istrTabela_Tipo_Disjuntor
            Case "tipo_eq_compensador_reativo"
                strTable = istrTabela_Tipo_Eq_Compensador_Reativo
            Case "tipo_eq_medidor"
                strTable = istrTabela_Tipo_Eq_Medidor
            Case "tipo_eq_partida_iluminacao"
                strTable = istrTabela_Tipo_Eq_Partida_Iluminacao
            Case "tipo_eq_regulador"
                strTable = istrTabela_Tipo_Eq_Regulador
            Case "tipo_eq_seccionador"
                strTable = istrTabela_Tipo_Eq_Seccionador
            Case "tipo_fase_conexao"
                strTable = istrTabela_Tipo_Fase_Conexao
            Case "tipo_fases_polos"
                strTable = istrTabela_Tipo_Fases_Polos
            Case "tipo_funcao_alimentador"
                strTable = istrTabela_Tipo_Funcao_Alimentador
            Case "tipo_grupo_tarifario"
                strTable = istrTabela_Tipo_Grupo_Tarifario
            Case "tipo_grupo_tensao"
                strTable = istrTabela_Tipo_Grupo_Tensao
            Case "tipo_isolacao_barramento"
                strTable = istrTabela_Tipo_Isolacao_Barramento
            Case "tipo_jumper_segmento"
                strTable = istrTabela_Tipo_Jumper_Segmento
            Case "tipo_lampada"
                strTable = istrTabela_Tipo_Lampada
            Case "tipo_ligacao_compensador_reativo"
                strTable = istrTabela_Tipo_Ligacao_Compensador_Reativo
            Case "tipo_ligacao_interna"
                ' The plain key "tipo_ligacao_interna" returns the same member as the three
                ' winding-specific keys on the next Case.
                strTable = istrTabela_Tipo_Ligacao_Interna
            Case "tipo_ligacao_interna_primario", "tipo_ligacao_interna_secundario", "tipo_ligacao_interna_terciario"
                ' "tipo_ligacao_interna_primario", "_secundario" and "_terciario" all return
                ' istrTabela_Tipo_Ligacao_Interna, so the returned value cannot tell which of the
                ' four keys was used. "tipo_ligacao_interna_transformador" is not in this list and
                ' returns its own member.
                strTable = istrTabela_Tipo_Ligacao_Interna
            Case "tipo_ligacao_interna_transformador"
                strTable = istrTabela_Tipo_Ligacao_Interna_Transformador
            Case "tipo_ligacao_nucleo"
                strTable = istrTabela_Tipo_Ligacao_Nucleo
            Case "tipo_ligacao_regulador"
                strTable = istrTabela_Tipo_Ligacao_Regulador
            Case "tipo_ligacao_transformador"
                strTable = istrTabela_Tipo_Ligacao_Transformador
            Case "tipo_ligacao_ventilacao"
                strTable = istrTabela_Tipo_Ligacao_Ventilacao
            Case "tipo_local_eq_seccionador"
                strTable = istrTabela_Tipo_Local_Eq_Seccionador
            Case "tipo_luminaria"
                strTable = istrTabela_Tipo_Luminaria
            Case "tipo_marca_veiculo"
                strTable = istrTabela_Tipo_Marca_Veiculo
            Case "tipo_material_barramento"
                strTable = istrTabela_Tipo_Material_Barramento
            Case "tipo_material_isoladores"
                strTable = istrTabela_Tipo_Material_Isoladores
            Case "tipo_meio_isolante"
                strTable = istrTabela_Tipo_Meio_Isolante
            Case "tipo_modelo_veiculo"
                strTable = istrTabela_Tipo_Modelo_Veiculo
            Case "tipo_natureza_segmento"
                strTable = istrTabela_Tipo_Natureza_Segmento
            Case "tipo_operacao_regulador"
                strTable = istrTabela_Tipo_Operacao_Regulador
            Case "tipo_padrao_medicao"
                strTable = istrTabela_Tipo_Padrao_Medicao
            Case "tipo_pessoa"
                strTable = istrTabela_Tipo_Pessoa
            Case "tipo_ponto_notavel"
                strTable = istrTabela_Tipo_Ponto_Notavel
            Case "tipo_posicao_estado_operacao"
                strTable = istrTabela_Tipo_Posicao_Estado_Operacao
            Case "tipo_posicao_normal_operacao"
                strTable = istrTabela_Tipo_Posicao_Normal_Operacao
            Case "tipo_posto_horario"
                strTable = istrTabela_Tipo_Posto_Horario
            Case "tipo_posto_transformacao"
                strTable = istrTabela_Tipo_Posto_Transformacao
            Case "tipo_potencia_aparente"
                strTable = istrTabela_Tipo_Potencia_Aparente
            Case "tipo_potencia_iluminacao"
                strTable = istrTabela_Tipo_Potencia_Iluminacao
            Case "tipo_potencia_reativa"
                strTable = istrTabela_Tipo_Potencia_Reativa
            Case "tipo_seccionador"
                strTable = istrTabela_Tipo_Seccionador
            Case "tipo_condutor"
                ' "tipo_condutor" appears out of alphabetical order, between the sectionalizer and
                ' substation keys. Because Select Case tests each literal exactly, its position
                ' does not change the result.
                strTable = istrTabela_Tipo_Condutor
            Case "tipo_subestacao"
                strTable = istrTabela_Tipo_Subestacao
            Case "tipo_tap"
                strTable = istrTabela_Tipo_Tap
            Case "tipo_tap_nivel"
                strTable = istrTabela_Tipo_Tap_Nivel
            Case "tipo_temporizador_regulador"
                strTable = istrTabela_Tipo_Temporizador_Regulador
            Case "tipo_tensao"
                strTable = istrTabela_Tipo_Tensao
            Case "tipo_transformador"
                strTable = istrTabela_Tipo_Transformador
            Case "tipo_trecho_segmento"
                strTable = istrTabela_Tipo_Trecho_Segmento
            Case "tipo_unidade", "tipo_unidade_seccionador"
                ' "tipo_unidade_seccionador" shares istrTabela_Tipo_Unidade with "tipo_unidade".
                ' The consumer, group and transformer variants that follow each keep their own
                ' member.
                strTable = istrTabela_Tipo_Unidade
            Case "tipo_unidade_consumidor"
                strTable = istrTabela_Tipo_Unidade_Consumidor
            Case "tipo_unidade_grupo"
                strTable = istrTabela_Tipo_Unidade_Grupo
            Case "tipo_unidade_transformador"
                strTable = istrTabela_Tipo_Unidade_Transformador
            Case "tipo_uso_veiculo"
                strTable = istrTabela_Tipo_Uso_Veiculo
            Case "tipo_vip"
                strTable = istrTabela_Tipo_Vip

            Case "caracteristica"
                ' Structure and notable-point keys are one-to-one. "ponto_notavel" and
                ' "ponto_notavel_rel" are separate keys with separate members.
                strTable = istrTabela_Caracteristica
            Case "estrutura_altura"
                strTable = istrTabela_Estrutura_Altura
            Case "estrutura_esforco"
                strTable = istrTabela_Estrutura_Esforco
            Case "estrutura_material"
                strTable = istrTabela_Estrutura_Material
            Case "estrutura_tipo"
                strTable = istrTabela_Estrutura_Tipo
            Case "ponto_notavel"
                strTable = istrTabela_Ponto_Notavel
            Case "ponto_notavel_rel"
                strTable = istrTabela_Ponto_Notavel_Rel

            Case "ponto_notavel_estruturas"
                ' This key and the "pn_" keys below return different members, even where the rest
                ' of their names overlap, as with "ponto_notavel_estruturas" and "pn_estruturas".
                strTable = istrTabela_Ponto_Notavel_Estruturas

            Case "pn_estruturas"
                strTable = istrTabela_Pn_Estruturas

            Case "pn_grupo_estruturas"
                strTable = istrTabela_Pn_Grupo_Estruturas

            Case "pn_estrutura_material"
                strTable = istrTabela_Pn_Estrutura_Material

            Case "pn_subgrupo_estruturas"
                strTable = istrTabela_Pn_Subgrupo_Estruturas

            Case "pn_unidade_material"
                strTable = istrTabela_Pn_Unidade_Material

            Case "pn_estruturas_det"
                ' "pn_estruturas_det" and "pn_estruturas" are distinct literals, so the trailing
                ' "_det" selects a different member.
                strTable = istrTabela_Pn_Estruturas_Det

            Case "material_almox"
                ' This key stands alone, with no suffixed variants.
                strTable = istrTabela_Material_Almox

            Case "veiculo"
                ' "veiculo" and the "veiculo_" keys each have their own member; only the
                ' "vw_veiculo_operacao" keys share one.
                strTable = istrTabela_Veiculo
            Case "vw_veiculo_operacao"
                ' The three "vw_veiculo_operacao" keys (plain, "_em_uso", "_no_patio") all return
                ' istrTabela_Veiculo_Operacao_Visao, so the returned value alone does not tell
                ' them apart.
                strTable = istrTabela_Veiculo_Operacao_Visao
            Case "vw_veiculo_operacao_em_uso"
                strTable = istrTabela_Veiculo_Operacao_Visao
            Case "vw_veiculo_operacao_no_patio"
                strTable = istrTabela_Veiculo_Operacao_Visao
            Case "veiculo_proprietario"
                strTable = istrTabela_Veiculo_Proprietario
            Case "veiculo_itens"
                strTable = istrTabela_Veiculo_Itens
            Case "veiculo_bd_veiculos"
                ' The key "veiculo_bd_veiculos" is lowercase, while the member name has "BD" in
                ' capitals. This works because the key is lowercased before matching.
                strTable = istrTabela_Veiculo_BD_Veiculos

            Case "patrimonio"
                ' "patrimonio" returns a member whose name adds "_BD_Imob", so the key does not
                ' simply repeat the member's suffix.
                strTable = istrTabela_Patrimonio_BD_Imob

            Case "tipo_grupo_clas_com"
                ' The commercial classification keys and the sector, profession and collaborator
                ' keys are one-to-one.
                strTable = istrTabela_Tipo_Grupo_Clas_Com
            Case "tipo_classificacao_comercial"
                strTable = istrTabela_Tipo_Classificacao_Comercial
            Case "setor"
                strTable = istrTabela_Setor
            Case "profissao"
                strTable = istrTabela_Profissao
            Case "colaborador"
                strTable = istrTabela_Colaborador

            Case "tipo_condicao_clima"
                ' The condition, reason, service, deadline and km-movement type keys are
                ' one-to-one. "tipo_servico" and "tipo_servico_executado" are separate keys.
                strTable = istrTabela_Tipo_Condicao_Clima
            Case "tipo_motivo_reprovacao"
                strTable = istrTabela_Tipo_Motivo_Reprovacao
            Case "tipo_motivo_cancelamento"
                strTable = istrTabela_Tipo_Motivo_Cancelamento
            Case "tipo_motivo_liberar"
                strTable = istrTabela_Tipo_Motivo_Liberar
            Case "tipo_motivo_projeto"
                strTable = istrTabela_Tipo_Motivo_Projeto
            Case "tipo_ocorrencia"
                strTable = istrTabela_Tipo_Ocorrencia
            Case "tipo_servico_executado"
                strTable = istrTabela_Tipo_Servico_Executado
            Case "tipo_servico"
                strTable = istrTabela_Tipo_Servico
            Case "tipo_prazo"
                strTable = istrTabela_Tipo_Prazo
            Case "tipo_prazo_situacao"
                strTable = istrTabela_Tipo_Prazo_Situacao
            Case "tipo_km_movimento"
                strTable = istrTabela_Tipo_Km_Movimento

            Case "tipo_situacao_os"
                ' "tipo_situacao_os" and "tipo_situacao_sub_os" return different members, so the
                ' "_sub" must be present to get the second.
                strTable = istrTabela_Tipo_Situacao_Os
            Case "tipo_situacao_sub_os"
                strTable = istrTabela_Tipo_Situacao_Sub_Os

            Case "os"
                ' The "os" keys each return their own member. "os_situacao" here and
                ' "tipo_situacao_os" above are distinct keys.
                strTable = istrTabela_Os
            Case "os_agendamento"
                strTable = istrTabela_Os_Agendamento
            Case "os_cancelamento"
                strTable = istrTabela_Os_Cancelamento
            Case "os_liberar"
                strTable = istrTabela_Os_Liberar
            Case "os_ponto_referencia"
                strTable = istrTabela_Os_Ponto_Referencia
            Case "os_projeto"
                strTable = istrTabela_Os_Projeto
            Case "os_projeto_motivo"
                strTable = istrTabela_Os_Projeto_Motivo
            Case "os_reprovacao"
                strTable = istrTabela_Os_Reprovacao
            Case "os_situacao"
                strTable = istrTabela_Os_Situacao
            Case "vw_operacao_os"
                ' The five "vw_operacao_os" keys each return a separate member ending in "_Visao",
                ' unlike the vehicle view keys, which share one.
                strTable = istrTabela_Operacao_Os_Visao
            Case "vw_operacao_os_pendente"
                strTable = istrTabela_Operacao_Os_Pendente_Visao
            Case "vw_operacao_os_projeto"
                strTable = istrTabela_Operacao_Os_Projeto_Visao
            Case "vw_operacao_os_liberada"
                strTable = istrTabela_Operacao_Os_Liberada_Visao
            Case "vw_operacao_os_agendamento"
                strTable = istrTabela_Operacao_Os_Agendamento_Visao

            Case "processo_operacao"
                ' The "processo_" keys are one-to-one. "processo_equipe_col" and
                ' "processo_equipe_vei" differ only in their last part.
                strTable = istrTabela_Processo_Operacao
            Case "processo_equipe"
                strTable = istrTabela_Processo_Equipe
            Case "processo_equipe_col"
                strTable = istrTabela_Processo_Equipe_Col
            Case "processo_os"
                strTable = istrTabela_Processo_Os
            Case "processo_equipe_vei"
                strTable = istrTabela_Processo_Equipe_Vei
            Case "processo_veiculo_mov"
                strTable = istrTabela_Processo_Veiculo_Mov
            Case "processo_veiculo_grid"
                strTable = istrTabela_Processo_Veiculo_Grid

            Case "equipe"
                ' "equipe" and "equipe_col" have their own members, separate from the
                ' "processo_equipe" keys above.
                strTable = istrTabela_Equipe
            Case "equipe_col"
                strTable = istrTabela_Equipe_Col

                ' Correio
            Case "cep_uf"
                ' The postal-code keys carry a "cep_" prefix, and each returns the member with the
                ' matching suffix.
                strTable = istrTabela_Cep_Uf
            Case "cep_cidade"
                strTable = istrTabela_Cep_Cidade
            Case "cep_distrito"
                strTable = istrTabela_Cep_Distrito
            Case "cep_bairro"
                strTable = istrTabela_Cep_Bairro
            Case "cep_logradouro"
                strTable = istrTabela_Cep_Logradouro
            Case "tplogra"
                ' The key "tplogra" has no "cep_" prefix, though it returns
                ' istrTabela_Cep_TpLogra, so "cep_tplogra" is not recognized and returns "".
                strTable = istrTabela_Cep_TpLogra

            Case "cbo"
                ' The "cbo" keys are one-to-one. The bare "cbo" key and each "cbo_" variant return
                ' separate members.
                strTable = istrTabela_Cbo
            Case "cbo_familia"
                strTable = istrTabela_Cbo_Familia
            Case "cbo_grupo"
                strTable = istrTabela_Cbo_Grupo
            Case "cbo_ocupacao"
                strTable = istrTabela_Cbo_Ocupacao
            Case "cbo_principal"
                strTable = istrTabela_Cbo_Principal
            Case "cbo_subgrupo"
                strTable = istrTabela_Cbo_Subgrupo
        End Select
        ' The result is either the value the matched istrTabela_ member holds when the call runs,
        ' or the initial "" when no Case matched.
        Return strTable
    End Function
End Class
