' Loads runtime settings into holder objects by reading keyed values through
' Falcon_Sup.Clas_MySQL.Get_Config, one Shared Sub per group: integration schema names,
' integration table and column names, unit-group and public-lighting codes, map layer indices, and
' GPS settings. Each lookup passes Falcon_Sup.Clas_Main.Integracao.BD_Falcon as the database and
' forwards the optional Tabela_Config unchanged, so a caller can point a whole group at another
' settings table. Initialize_Schema_Name_Integration reassigns BD_Falcon partway through. The
' other subs read BD_Falcon at the moment they run, so which schema they query depends on whether
' that sub was called before them. No sub returns anything; the results exist only in the members
' they assign.
Imports Falcon_Dic.Clas_Objetos
Public Class Clas_Config

    ''' <summary>
    ''' Resolves the schema name of each integrated subsystem in a fixed order: first every current
    ''' integracao.bd.* key, then fallbacks for fields left blank, then the table and column names
    ''' under integracao.tb.*. A value counts as blank when Trim leaves nothing, so a
    ''' whitespace-only setting also triggers its fallback.
    ''' </summary>
    Public Shared Sub Initialize_Schema_Name_Integration(Optional Tabela_Config As String = "")

        ' Members are set through a new Integracao instance. BD_Falcon is also read through the
        ' type name in every argument, so it is a Shared member, and assigning it below changes it
        ' everywhere, not only on this instance.
        With New Falcon_Sup.Clas_Main.Integracao
            .BD_Imob = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.imob", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_FatD = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.fatd", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Vida = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.vida", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Bdgd = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.bdgd", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Almox = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.almox", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Folha = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.folha", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            ' From here on, each Get_Config call, in this sub and in the others, queries the
            ' schema this lookup returns rather than the one in effect when the sub started.
            ' Example: if BD_Falcon held schema A and this key in A names schema B, the fiscal key
            ' on the next line is read from B.
            .BD_Falcon = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.falcon", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Fiscal = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.fiscal", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Nf_Nss = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.nf_nss", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Contab = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.contab", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_FatWin = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.fatwin", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Socios = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.socios", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Compras = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.compras", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Medicao = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.medicao", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Dda_Nss = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.dda_nss", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Cep_Nss = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.cep_nss", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Cbo_Nss = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.cbo_nss", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Veiculos = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.veiculos", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Cnae_Nss = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.cnae_nss", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Orcamento = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.orcamento", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Mcpse_Nss = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.mcpse_nss", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            ' The key name does not follow the member name here, so searching for the key by the
            ' member's name will not find it.
            .BD_Audit_Nss = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.auditoria", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Fornecedor = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.fornecedor", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_LinkCenter = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.linkcenter", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_FatGeracao = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.fat_geracao", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Financeiro = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.financeiro", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_PlanoContas = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.contabilidade.plano_contas", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_Faturamento = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.faturamento", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_FatTransmissao = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.fat_transmissao", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .BD_ArquivamentoEletronico = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.arquivamento_eletronico", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            ' Fallbacks start here and run only for fields the primary keys left blank, so a
            ' non-blank primary value always wins. BD_PlanoContas falls back to the shorter key
            ' integracao.bd.plano_contas.
            If .BD_PlanoContas.Trim.Length = 0 Then
                .BD_PlanoContas = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.plano_contas", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            End If
            ' BD_Contab is a three-step chain: integracao.bd.contab, then
            ' integracao.bd.contabilidade, then integracao.bd.contabil. The second If re-tests the
            ' field, so the last key is read only when both earlier ones came back blank.
            If .BD_Contab.Trim.Length = 0 Then
                .BD_Contab = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.contabilidade", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            End If
            If .BD_Contab.Trim.Length = 0 Then
                .BD_Contab = Falcon_Sup.Clas_MySQL.Get_Config("integracao.bd.contabil", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            End If

            ' This key spelling has the bd and integracao segments swapped, and it is tried for
            ' Vida, Almox, Folha, FatWin and LinkCenter.
            If .BD_Vida.Trim.Length = 0 Then
                .BD_Vida = Falcon_Sup.Clas_MySQL.Get_Config("bd.integracao.vida", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            End If
            If .BD_Almox.Trim.Length = 0 Then
                .BD_Almox = Falcon_Sup.Clas_MySQL.Get_Config("bd.integracao.almox", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            End If
            If .BD_Folha.Trim.Length = 0 Then
                .BD_Folha = Falcon_Sup.Clas_MySQL.Get_Config("bd.integracao.folha", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            End If
            ' BD_FatWin falls back to the bd.integracao.faturamento key, not to a fatwin key.
            ' BD_Faturamento, read above from its own key, has no fallback.
            If .BD_FatWin.Trim.Length = 0 Then
                .BD_FatWin = Falcon_Sup.Clas_MySQL.Get_Config("bd.integracao.faturamento", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            End If
            If .BD_LinkCenter.Trim.Length = 0 Then
                .BD_LinkCenter = Falcon_Sup.Clas_MySQL.Get_Config("bd.integracao.linkcenter", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            End If
            ' Copies BD_Almox after that field's own fallback has run, so an unset supplier schema
            ' follows whichever almox key supplied a value. Moving this above the Almox fallback
            ' would lose a value that came from the swapped-segment key.
            If .BD_Fornecedor.Trim.Length = 0 Then
                .BD_Fornecedor = .BD_Almox
            End If

            ' Table and column names have no fallback: a blank key leaves the member with whatever
            ' Get_Config returned.
            .TB_Imob = Falcon_Sup.Clas_MySQL.Get_Config("integracao.tb.imob", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)

            .TB_Veiculo = Falcon_Sup.Clas_MySQL.Get_Config("integracao.tb.veiculo", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)

            .TB_Imob_Col_Id = Falcon_Sup.Clas_MySQL.Get_Config("integracao.tb.imob.campo.id", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .TB_Imob_Col_TUC = Falcon_Sup.Clas_MySQL.Get_Config("integracao.tb.imob.campo.tuc", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .TB_Material_Almox = Falcon_Sup.Clas_MySQL.Get_Config("integracao.tb.material.almox", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)

            .TB_Imob_Col_Descricao = Falcon_Sup.Clas_MySQL.Get_Config("integracao.tb.imob.campo.descricao", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .TB_Imob_Criterio_Bem_Ativo = Falcon_Sup.Clas_MySQL.Get_Config("integracao.tb.imob.criterio_bem_ativo", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
        End With
    End Sub

    ''' <summary>
    ''' Reads the table and field names of other databases from tabela.* keys into
    ''' Integration_Config_Other_Database. None of these has a fallback key.
    ''' </summary>
    Public Shared Sub Initialize_Integration_Tables(Optional Tabela_Config As String = "")
        With Integration_Config_Other_Database
            .DB_Almox_Table_Material = Falcon_Sup.Clas_MySQL.Get_Config("tabela.material.almox", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Medicao_Table_Fabricante = Falcon_Sup.Clas_MySQL.Get_Config("tabela.medicao.fabricante", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Veiculos_Table_Veiculo = Falcon_Sup.Clas_MySQL.Get_Config("tabela.veiculo.veiculos", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            ' The Patrimonio settings (table, TUC, id and description columns, and active-asset
            ' criterion) parallel the integracao.tb.imob.* settings, but they come from separate
            ' keys and go into a different holder.
            .DB_Patrimonio_Table_Patrimonio = Falcon_Sup.Clas_MySQL.Get_Config("tabela.patrimonio.imob", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Patrimonio_Field_TUC = Falcon_Sup.Clas_MySQL.Get_Config("tabela.patrimonio.campo.tuc.imob", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Patrimonio_Field_Id = Falcon_Sup.Clas_MySQL.Get_Config("tabela.patrimonio.campo.id.imob", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Patrimonio_Field_Description = Falcon_Sup.Clas_MySQL.Get_Config("tabela.patrimonio.campo.descricao.imob", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Patrimonio_Criterion_Bem_Ativo = Falcon_Sup.Clas_MySQL.Get_Config("tabela.patrimonio.criterio.imob", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Vida_Table_Configuracoes = Falcon_Sup.Clas_MySQL.Get_Config("tabela.vida.configuracoes", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Vida_Table_Configuracoes = Falcon_Sup.Clas_MySQL.Get_Config("tabela.vida.configuracoes", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Vida_Parametro_Mes_Contabil = Falcon_Sup.Clas_MySQL.Get_Config("tabela.vida.configuracoes.parametros.mes.contabil", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Vida_Table_Ordem = Falcon_Sup.Clas_MySQL.Get_Config("tabela.vida.ordem", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Vida_Table_Field_Model_Order = Falcon_Sup.Clas_MySQL.Get_Config("tabela.vida.campo.modelo.ordem", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Vida_Criterion_Model_Order = Falcon_Sup.Clas_MySQL.Get_Config("tabela.vida.criterio.ordem", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Vida_Table_Field_Acoc_Order = Falcon_Sup.Clas_MySQL.Get_Config("tabela.vida.campo.acoc_emissao.ordem", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .DB_Vida_Table_Field_Id_Order = Falcon_Sup.Clas_MySQL.Get_Config("tabela.vida.campo.id.ordem", "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
        End With
    End Sub

    ''' <summary>
    ''' Loads numeric codes: first the unit-type group ids into Criterion_Group_Unity, then the
    ''' public-lighting criteria and the system start date. Each group id lookup is given 0 as its
    ''' second argument.
    ''' </summary>
    Public Shared Sub Initialize_Criterions_Group_Unity(Optional Tabela_Config As String = "")
        With Criterion_Group_Unity
            .Id_tipo_unidade_grupo_aterramento = Falcon_Sup.Clas_MySQL.Get_Config("codigo.grupo_tipo_unidade.sistema_aterramento", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Id_tipo_unidade_grupo_compensador = Falcon_Sup.Clas_MySQL.Get_Config("codigo.grupo_tipo_unidade.unidade_compensadora_reativo", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Id_tipo_unidade_grupo_seccionador = Falcon_Sup.Clas_MySQL.Get_Config("codigo.grupo_tipo_unidade.unidade_seccionadora", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Id_tipo_unidade_grupo_tran_medida = Falcon_Sup.Clas_MySQL.Get_Config("codigo.grupo_tipo_unidade.unidade_transformadora_medidas", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Id_tipo_unidade_grupo_transformador = Falcon_Sup.Clas_MySQL.Get_Config("codigo.grupo_tipo_unidade.unidade_transformadora", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Id_tipo_unidade_grupo_regulador = Falcon_Sup.Clas_MySQL.Get_Config("codigo.grupo_tipo_unidade.unidade_reguladora", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Id_tipo_unidade_grupo_medidor = Falcon_Sup.Clas_MySQL.Get_Config("codigo.grupo_tipo_unidade.medidor", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Id_tipo_unidade_grupo_rele = Falcon_Sup.Clas_MySQL.Get_Config("codigo.grupo_tipo_unidade.rele", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)

            ' These assignments have no leading dot, so the With block does not apply to them.
            ' They set standalone members resolved through the imports, not fields of
            ' Criterion_Group_Unity. Unlike the group ids, their second arguments are nonzero
            ' numbers.
            CO_Criterion_Field_Id_Tipo_Classe_Iluminacao_Publica = Falcon_Sup.Clas_MySQL.Get_Config("codigo.ponto_iluminacao.tipo_classe", 7, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            CO_Criterion_Field_Id_Tipo_Classe_Sub_Iluminacao_Publica = Falcon_Sup.Clas_MySQL.Get_Config("codigo.ponto_iluminacao.tipo_classe_sub", 31, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            CO_Criterion_Field_Id_Tipo_Grupo_Tarifario_Iluminacao_Publica = Falcon_Sup.Clas_MySQL.Get_Config("codigo.ponto_iluminacao.tipo_grupo_tarifario", 3, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            CO_Criterion_Field_Id_Proprietario_Iluminacao_Publica = Falcon_Sup.Clas_MySQL.Get_Config("codigo.ponto_iluminacao.proprietario", 3, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            ' This is the only lookup in the file whose second argument is a Date, produced by
            ' CDate from a year-month-day string.
            CO_Criterion_Date_Implemented_System = Falcon_Sup.Clas_MySQL.Get_Config("sistema.data.implantacao", CDate("2023-01-01"), Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
        End With
    End Sub


    ''' <summary>
    ''' Reads the index of each map layer. The second arguments run from 0 through 14 in the listed
    ''' order, one per layer, so the layers keep distinct numbers unless the configuration gives two
    ''' keys the same index.
    ''' </summary>
    Public Shared Sub Initialize_Layer_Index(Optional Tabela_Config As String = "")
        With Layer_Index
            .Layer_Conjunto = Falcon_Sup.Clas_MySQL.Get_Config("layer.conjunto", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Subestacao = Falcon_Sup.Clas_MySQL.Get_Config("layer.subestacao", 1, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Ponto_Notavel = Falcon_Sup.Clas_MySQL.Get_Config("layer.ponto_notavel", 2, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_FlyTap = Falcon_Sup.Clas_MySQL.Get_Config("layer.flytap", 3, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Ponto_Iluminacao = Falcon_Sup.Clas_MySQL.Get_Config("layer.ponto_iluminacao", 4, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Segmento_Media_Tensao = Falcon_Sup.Clas_MySQL.Get_Config("layer.segmento_media_tensao", 5, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Un_Seccionador = Falcon_Sup.Clas_MySQL.Get_Config("layer.un_seccionador", 6, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Un_Compensador = Falcon_Sup.Clas_MySQL.Get_Config("layer.un_compensador", 7, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Un_Regulador = Falcon_Sup.Clas_MySQL.Get_Config("layer.un_regulador", 8, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Un_Transformador = Falcon_Sup.Clas_MySQL.Get_Config("layer.un_transformador", 9, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Segmento_Baixa_Tensao = Falcon_Sup.Clas_MySQL.Get_Config("layer.segmento_baixa_tensao", 10, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Un_Consumidor = Falcon_Sup.Clas_MySQL.Get_Config("layer.un_consumidor", 11, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Ramal_Ligacao = Falcon_Sup.Clas_MySQL.Get_Config("layer.ramal_ligacao", 12, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Conjunto_Medicao = Falcon_Sup.Clas_MySQL.Get_Config("layer.conjunto_medicao", 13, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            .Layer_Ponto_Notavel_Estais = Falcon_Sup.Clas_MySQL.Get_Config("layer.ponto_notavel_estais", 14, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
        End With
    End Sub

    ''' <summary>
    ''' Reads GPS settings into Falcon_Sup.Clas_Main.Gps.
    ''' </summary>
    Public Shared Sub Intialize_Gps(Optional Tabela_Config As String = "")
        With Falcon_Sup.Clas_Main.Gps
            .Precision = Falcon_Sup.Clas_MySQL.Get_Config("gps.precisao", 3, Falcon_Sup.Clas_Main.Integracao.BD_Falcon, Tabela_Config)
            ' The EPSG code does not come from the key-value settings. It is the epsg column of
            ' table cnf_epsg, filtered by the SQL condition padrao = 1, with backticks quoting the
            ' column for MySQL. Tabela_Config is not forwarded here, so a caller's settings-table
            ' override does not affect this value.
            .Epsg = Falcon_Sup.Mod_Hand.Get_Value_Field_Table("epsg", "cnf_epsg", "`padrao` = 1", 0, Falcon_Sup.Clas_Main.Integracao.BD_Falcon)
        End With
    End Sub

End Class
