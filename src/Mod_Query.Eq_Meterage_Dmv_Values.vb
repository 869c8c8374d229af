' Records meter movements for a consumer unit. It inserts rows into the movement table through the
' shared ADO connection and then updates the status of each meter involved. Add_Eq_Meterage_Dmv
' first reads the labels it needs, one column per query: consumer unit, new meter, old meter and
' any Pat order. It then branches on Id_Situation. Install writes one row for the new meter.
' Remove writes one row for the old meter plus a warehouse report through Add_Laudo. Replace does
' both, linking the install row to the removal row through id_parent. An exception is shown in a
' message box and makes the function return False.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Math

Partial Public Module Mod_Query

    '-------------------------------------------------------------------------------------------------------------------------
    '   ROTINAS - MOVIMENTO METRAGEM
    '-------------------------------------------------------------------------------------------------------------------------

    Public Function Add_Eq_Meterage_Dmv(ByVal Id_Eq_Meterage As Double,
                                        ByVal Id_Eq_Meterage_Old As Double,
                                        ByVal Id_Un_Consumer As Double,
                                        ByVal Date_Value_Install As Date,
                                        ByVal Date_Value_Remove As Date,
                                        ByVal Id_Situation As String,
                                        ByVal Id_Type_Reason_Movement As Long,
                                        ByVal Id_Type_Reason_Movement_old As Long,
                                        ByVal Deactive As Boolean,
                                        ByVal Id_Region As Double,
                                        ByVal Id_Region_Old As Double,
                                        Optional ByVal Observation As String = Nothing,
                                        Optional ByVal Id_Sequencia_Os As Double = 0,
                                        Optional ByVal Id_Protocolo As Double = 0,
                                        Optional ByVal Id_Sub_Protocolo As Integer = 0,
                                        Optional ByVal Id_Pat As Double = 0,
                                        Optional ByVal Id_Pat_Det As Double = 0,
                                        Optional ByVal Id_Pat_Det_Old As Double = 0,
                                        Optional ByVal Id_Laudo_Almox As Double = 0,
                                        Optional ByVal Ds_Laudo_Almox As String = "",
                                        Optional ByVal Id_Saida_Almox As Double = 0,
                                        Optional ByVal Ds_Saida_Almox As String = "",
                                        Optional ByVal Validacao As String = "",
                                        Optional ByVal Parecer As String = "") As Boolean
        '----------------------------------------------
        ' ATUALIZA MOVIMENTO DMV
        '----------------------------------------------
        Dim Res As Boolean

        ' All the lookups, inserts and status updates run inside this one Try, so an exception at
        ' any step skips every step after it, including later inserts and status updates.
        Try

            '----------------------------------------------
            ' VARIAVEIS
            '----------------------------------------------
            Dim Result As Boolean = True
            ' Sql holds one statement at a time. Each INSERT is executed before the next
            ' assignment overwrites it, so in a replacement the removal statement is gone once the
            ' install statement is built.
            Dim Sql As String = String.Empty
            'Original
            Dim Sigla As String = String.Empty
            Dim Descricao As String = String.Empty
            'Old
            Dim Sigla_Old As String = String.Empty
            ' The _Old variables describe the meter being taken out, keyed by Id_Eq_Meterage_Old.
            ' They keep these empty or zero start values when that id is not positive, and only
            ' the removal rows read them.
            Dim Descricao_Old As String = String.Empty
            ' Id_Situ and Id_Situ_Old are read from the meter view before any status update in
            ' this method, so each inserted row records the status the meter had before this
            ' movement, not the one set afterwards.
            Dim Id_Situ_Old As Double = 0
            'Situation
            Dim Sigla_Situ As String = String.Empty
            Dim Descricao_Situ As String = String.Empty
            Dim Id_Situ As Double = 0
            Dim Sigla_Situ_Old As String = String.Empty
            Dim Descricao_Situ_Old As String = String.Empty
            'Region
            Dim Dt_Value_Install As Date = Nothing
            ' Stored install and removal dates of each meter. A value whose date is not after
            ' 01/01/1900 keeps the matching dt_instalacao or dt_retirado clause out of the insert.
            Dim Dt_Value_Install_Old As Date = Nothing
            Dim Dt_Value_Remove As Date = Nothing
            Dim Dt_Value_Remove_Old As Date = Nothing
            Dim Sigla_Regiao As String = String.Empty
            Dim Sigla_Regiao_Old As String = String.Empty
            Dim Descricao_Regiao As String = String.Empty
            Dim Descricao_Regiao_Old As String = String.Empty
            ' Every row this method inserts gets the same DMV situation,
            ' Mod_Business_Rules.Id_Type_Movement_Situation_Include, whichever case runs; these
            ' two variables hold its labels.
            Dim Sigla_Situacao_Dmv As String = String.Empty
            Dim Descricao_Situacao_Dmv As String = String.Empty
            ' Movement type for install rows. It is set to 1 in the install and replace cases and
            ' stays 0 when removing.
            Dim Id_Rule_Mov_Eq_Meterage As Long = 0
            Dim Sigla_Rule_Mov_Eq_Meterage As String = String.Empty
            Dim Descricao_Rule_Mov_Eq_Meterage As String = String.Empty
            ' Movement type for removal rows, chosen as 2 or 3 in the remove and replace cases
            ' from the old reason id and Deactive.
            Dim Id_Tp_Mov_Eq_Meterage As Long = 0
            Dim Sigla_Tp_Mov_Eq_Meterage As String = String.Empty
            Dim Descricao_Tp_Mov_Eq_Meterage As String = String.Empty
            Dim Sigla_Tp_Motivo As String = String.Empty
            Dim Descricao_Tp_Motivo As String = String.Empty
            Dim Sigla_Tp_Mov_Eq_Meterage_Old As String = String.Empty
            Dim Descricao_Tp_Mov_Eq_Meterage_Old As String = String.Empty
            Dim Descricao_Pat As String = String.Empty
            ' Id of the removal row just inserted. It is passed to Add_Laudo and, when replacing,
            ' stored as id_parent of the install row.
            Dim Id_Mov_Eq_Meterage As Double = 0
            Dim Descricao_Un_Consumidor As String = String.Empty
            Dim Zlc_Un_Consumidor As String = String.Empty
            Dim Zona_Un_Consumidor As String = String.Empty
            Dim Livro_Un_Consumidor As String = String.Empty
            Dim Conta_Un_Consumidor As String = String.Empty
            Dim Modelo_Ordem As String = String.Empty
            Dim Ordem As String = String.Empty
            Dim Sub_Ordem As String = String.Empty
            Dim Modelo_Ordem_Old As String = String.Empty
            Dim Ordem_Old As String = String.Empty
            Dim Sub_Ordem_Old As String = String.Empty
            Dim Id_Colaborador As Double = 0
            ' Warehouse material of the new meter. The _Old pair feeds the removal row and the
            ' one-element arrays handed to Add_Laudo.
            Dim Id_Mater_Almox As Double = 0
            Dim Ds_Mater_Almox As String = String.Empty
            Dim Id_Mater_Almox_Old As Double = 0
            Dim Ds_Mater_Almox_Old As String = String.Empty
            '----------------------------------------------
            ' DADOS
            '----------------------------------------------
            Sigla_Situacao_Dmv = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Situacao_Dmv, "`id` = " & Mod_Business_Rules.Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon, False, False)

            ' Both DMV situation lookups key on the same fixed rule id, so they run once here and
            ' every insert below reuses the result.
            Descricao_Situacao_Dmv = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Situacao_Dmv, "`id` = " & Mod_Business_Rules.Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon, False, False)

            ' Consumer unit fields are read without any id check, one query per column, because
            ' every row shape copies description, zlc, zona, livro and conta into the movement
            ' row.
            Descricao_Un_Consumidor = Get_Value_Field_Table("`descricao`", CO_Table_Un_Consumidor, "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            Zlc_Un_Consumidor = Get_Value_Field_Table("`zlc`", CO_Table_Un_Consumidor, "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            Zona_Un_Consumidor = Get_Value_Field_Table("`zona`", CO_Table_Un_Consumidor, "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            Livro_Un_Consumidor = Get_Value_Field_Table("`livro`", CO_Table_Un_Consumidor, "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            Conta_Un_Consumidor = Get_Value_Field_Table("`conta`", CO_Table_Un_Consumidor, "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            ' New-meter data is loaded only for a positive id. With 0, every new-meter variable
            ' keeps its empty or zero start value, so an install or replace call needs a real
            ' Id_Eq_Meterage for its row to carry labels.
            If Id_Eq_Meterage > 0 Then

                Sigla = Get_Value_Field_Table("`sigla`", CO_Table_Eq_Medidor, "`id` = " & Id_Eq_Meterage, "", Integracao.BD_Falcon, False, False)

                Descricao = Get_Value_Field_Table("`descricao`", CO_Table_Eq_Medidor, "`id` = " & Id_Eq_Meterage, "", Integracao.BD_Falcon, False, False)

                ' The reason and region labels for the install row are fetched inside this block.
                ' They are therefore skipped when Id_Eq_Meterage is 0, even if
                ' Id_Type_Reason_Movement or Id_Region are set.
                Sigla_Tp_Motivo = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement, "", Integracao.BD_Falcon, False, False)

                Descricao_Tp_Motivo = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement, "", Integracao.BD_Falcon, False, False)

                Sigla_Regiao = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, "`id` = " & Id_Region, "", Integracao.BD_Falcon, False, False)

                Descricao_Regiao = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, "`id` = " & Id_Region, "", Integracao.BD_Falcon, False, False)

                ' The status id comes from the meter view, in the column named by
                ' CO_Column_Id_Situacao_Eq_Medidor, and then keys the status table for its sigla
                ' and descricao. It must be read before those two queries because both embed
                ' Id_Situ.
                Id_Situ = Get_Value_Field_Table(CO_Column_Id_Situacao_Eq_Medidor, CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage, "", Integracao.BD_Falcon, False, False)

                Sigla_Situ = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Medidor, "`id` = " & Id_Situ, "", Integracao.BD_Falcon, False, False)

                Descricao_Situ = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Medidor, "`id` = " & Id_Situ, "", Integracao.BD_Falcon, False, False)

                ' The date queries pass 1900-01-01 where the text queries pass an empty string.
                ' The same date is the cutoff the inserts use to drop dt_instalacao and
                ' dt_retirado.
                Dt_Value_Install = Get_Value_Field_Table("`dt_instalacao`", CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage, "1900-01-01", Integracao.BD_Falcon, False, False)

                Dt_Value_Remove = Get_Value_Field_Table("`dt_retirado`", CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage, "1900-01-01", Integracao.BD_Falcon, False, False)

                ' The material id query passes 0 in that position. The insert writes NULL for
                ' id_material_almox whenever the id read is not positive.
                Id_Mater_Almox = Get_Value_Field_Table("`id_material_almox`", CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage, 0, Integracao.BD_Falcon, False, False)

                Ds_Mater_Almox = Get_Value_Field_Table("`ds_material_almox`", CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage, "", Integracao.BD_Falcon, False, False)

            End If

            ' Old-meter data follows the same pattern, keyed by Id_Eq_Meterage_Old, with reason
            ' and region taken from the _old parameters. A remove or replace call with
            ' Id_Eq_Meterage_Old = 0 leaves every _Old label empty, and its removal row is
            ' inserted with `id_eq_medidor` = 0.
            If Id_Eq_Meterage_Old > 0 Then

                Sigla_Old = Get_Value_Field_Table("`sigla`", CO_Table_Eq_Medidor, "`id` = " & Id_Eq_Meterage_Old, "", Integracao.BD_Falcon, False, False)

                Descricao_Old = Get_Value_Field_Table("`descricao`", CO_Table_Eq_Medidor, "`id` = " & Id_Eq_Meterage_Old, "", Integracao.BD_Falcon, False, False)

                Sigla_Tp_Mov_Eq_Meterage_Old = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement_old, "", Integracao.BD_Falcon, False, False)

                Descricao_Tp_Mov_Eq_Meterage_Old = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement_old, "", Integracao.BD_Falcon, False, False)

                Sigla_Regiao_Old = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon, False, False)

                Descricao_Regiao_Old = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon, False, False)

                ' As for the new meter, Id_Situ_Old must be read before the two label queries that
                ' key on it.
                Id_Situ_Old = Get_Value_Field_Table(CO_Column_Id_Situacao_Eq_Medidor, CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage_Old, "", Integracao.BD_Falcon, False, False)

                Sigla_Situ_Old = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Medidor, "`id` = " & Id_Situ_Old, "", Integracao.BD_Falcon, False, False)

                Descricao_Situ_Old = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Medidor, "`id` = " & Id_Situ_Old, "", Integracao.BD_Falcon, False, False)

                Dt_Value_Install_Old = Get_Value_Field_Table("`dt_instalacao`", CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage_Old, "1900-01-01", Integracao.BD_Falcon, False, False)

                Dt_Value_Remove_Old = Get_Value_Field_Table("`dt_retirado`", CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage_Old, "1900-01-01", Integracao.BD_Falcon, False, False)

                Id_Colaborador = Get_Value_Field_Table("`id`", CO_Table_Colaborador, "`id_user` = " & Usuario.Id, 0, Integracao.BD_Falcon, False, False)

                Id_Mater_Almox_Old = Get_Value_Field_Table("`id_material_almox`", CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage_Old, 0, Integracao.BD_Falcon, False, False)

                Ds_Mater_Almox_Old = Get_Value_Field_Table("`ds_material_almox`", CO_View_Eq_Medidor, "`id` = " & Id_Eq_Meterage_Old, "", Integracao.BD_Falcon, False, False)

            End If

            ' Pat data is read only with a positive Id_Pat. Both detail lookups are nested inside
            ' this block, so a detail id passed without its Pat id yields no modelo, ordem or
            ' sub_ordem, and those columns get whatever Set_String_MySql_Id returns for empty
            ' text.
            If Id_Pat > 0 Then

                ' Descricao_Pat goes to ds_pat in every row shape, while the detail columns switch
                ' between the new detail for install rows and the old detail for removal rows.
                Descricao_Pat = Get_Value_Field_Table("`descricao`", CO_Table_Pat, "`id` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                If Id_Pat_Det > 0 Then

                    ' The detail table name is the Pat table name with its backticks stripped plus
                    ' the suffix _det. The filter requires both the detail id and Id_Pat, so a
                    ' detail that belongs to another Pat returns nothing. Each column is a
                    ' separate query with the same filter.
                    Modelo_Ordem = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    Ordem = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    Sub_Ordem = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                End If

                ' The old detail is matched against the same Id_Pat as the new one, so the order
                ' data for the removed and the installed meter both come from one Pat.
                If Id_Pat_Det_Old > 0 Then

                    Modelo_Ordem_Old = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    Ordem_Old = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    Sub_Ordem_Old = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                End If

            End If

            ' Id_Situation is compared with the three rule constants, and each case builds its
            ' rows from the values gathered above. Example: a replace with Deactive = False and
            ' Id_Type_Reason_Movement_old = 6 writes a removal row of type 3, calls Add_Laudo with
            ' 2, then writes an install row of type 1 whose id_parent is the removal row.
            Select Case Id_Situation
                Case CO_Rule_Mov_Eq_Install

                    '----------------------------------------------
                    ' INSERE TIPO DE MOVIMENTO DE INSTALACAO NO METER
                    '----------------------------------------------
                    Id_Rule_Mov_Eq_Meterage = 1
                    ' Movement type 1 is fixed here and its labels are read from the movement type
                    ' table, the same way the replace case fills its install row.
                    Sigla_Rule_Mov_Eq_Meterage = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Rule_Mov_Eq_Meterage, "", Integracao.BD_Falcon, False, False)
                    Descricao_Rule_Mov_Eq_Meterage = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Rule_Mov_Eq_Meterage, "", Integracao.BD_Falcon, False, False)

                    'INSERT NO MOVIMENTO_FIXO de INSTALAÇãO
                    Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Medidor_Dmv.Replace("`", "") & "` SET " &
                          "  `dt_cadastro` = CURRENT_TIMESTAMP(), " &
                          "`id_eq_medidor` = " & Id_Eq_Meterage & ", " &
                          "`sg_eq_medidor` = " & Set_String_MySql_Id(Id_Eq_Meterage, Sigla, True) & ", " &
                          "`ds_eq_medidor` = " & Set_String_MySql_Id(Id_Eq_Meterage, Descricao, True) & ", " &
                          "`id_un_consumidor` = " & Id_Un_Consumer & ", " &
                          "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Install, True) & "', " &
                          "`id_tipo_eq_movimento` = " & Id_Rule_Mov_Eq_Meterage & ", " &
                          "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Rule_Mov_Eq_Meterage, Sigla_Rule_Mov_Eq_Meterage, True) & ", " &
                          "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Rule_Mov_Eq_Meterage, Descricao_Rule_Mov_Eq_Meterage, True) & ", " &
                          "`id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement & ", " &
                          "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sigla_Tp_Motivo, True) & ", " &
                          "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Descricao_Tp_Motivo, True) & ", " &
                          "`observacao` = '" & Set_String_MySql(Observation, True) & "', " &
                          "`validacao` = '" & Set_String_MySql(Validacao, True) & "', " &
                          "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " &
                          "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Descricao_Pat, False) & ", " &
                          "`id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & ", " &
                          "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Modelo_Ordem, False) & ", " &
                          "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Ordem, False) & ", " &
                          "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Sub_Ordem, False) & ", " &
                          "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " &
                          "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " &
                          "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " &
                          "`id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") & ", " &
                          "`sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sigla_Regiao, True) & ", " &
                          "`ds_regiao` = " & Set_String_MySql_Id(Id_Region, Descricao_Regiao, True) & ", " &
                          "`id_tipo_situacao_dmv` = " & IIf(Mod_Business_Rules.Id_Type_Movement_Situation_Include > 0, Mod_Business_Rules.Id_Type_Movement_Situation_Include, "NULL") & ", " &
                          "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Sigla_Situacao_Dmv, True) & ", " &
                          "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Descricao_Situacao_Dmv, True) & ", " &
                          "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " &
                          "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " &
                          "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " &
                          "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " &
                          "`id_situacao_eq_medidor` = " & IIf(Id_Situ > 0, Id_Situ, "NULL") & ", " &
                          "`sg_situacao_eq_medidor` = " & Set_String_MySql_Id(Id_Situ, Sigla_Situ, True) & ", " &
                          "`ds_situacao_eq_medidor` = " & Set_String_MySql_Id(Id_Situ, Descricao_Situ, True) &
                          IIf(Dt_Value_Install.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Value_Install, True) & "'", "") &
                          IIf(Dt_Value_Remove.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Dt_Value_Remove, True) & "'", "") &
                          ", `id_material_almox` = " & IIf(Id_Mater_Almox > 0, Id_Mater_Almox, "NULL") &
                          ", `ds_material_almox` = " & Set_String_MySql_Id(Id_Mater_Almox, Ds_Mater_Almox, True) &
                          ", `ds_un_consumidor` = " & Set_String_MySql_Id(Id_Un_Consumer, Descricao_Un_Consumidor, True) &
                          ", `zlc` = " & Set_String_MySql_Id(Id_Un_Consumer, Zlc_Un_Consumidor, True) &
                          ", `zona` = " & Set_String_MySql_Id(Id_Un_Consumer, Zona_Un_Consumidor, True) &
                          ", `livro` = " & Set_String_MySql_Id(Id_Un_Consumer, Livro_Un_Consumidor, True) &
                          ", `conta` = " & Set_String_MySql_Id(Id_Un_Consumer, Conta_Un_Consumidor, True) &
                          ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                          ", `padrao` = 0" &
                          ", `ativo` = 1" &
                          Set_User_Table_Name("", "")

                    ' The statement above uses MySQL's INSERT ... SET form, with the database and
                    ' table names stripped of backticks and rewrapped. Optional ids become the
                    ' literal NULL through IIf: Id_Pat = 0 writes `id_pat` = NULL, and Id_Pat = 15
                    ' writes `id_pat` = 15. The two optional date clauses carry their own leading
                    ' comma, which is why the fragment before them ends without one. IIf evaluates
                    ' both branches, so Set_Date_MySql runs even when its clause is dropped. The
                    ' status update that follows runs after this insert, so the row keeps the
                    ' earlier status.
                    Clas_MySQL.Adodb_Connection.Execute(Sql)

                    '----------------------------------------------
                    ' ATUALIZA SITUACAO DO EQUIPAMENTO
                    '----------------------------------------------
                    Result = Upd_Eq_Meterage_Situation(Id_Eq_Meterage, Mod_Business_Rules.Id_Eq_Meterage_Situation_Installed, Date_Value_Install, 0, False)

                ' Removal writes one row for the old meter. It is dated Date_Value_Remove and
                ' labelled with the old reason, old region, old detail order and old status, while
                ' the Pat, protocol, report and exit fields are shared with the install rows.
                Case CO_Rule_Mov_Eq_Remove

                    '----------------------------------------------
                    ' INSERE TIPO DE MOVIMENTO DE RETIRADO NO METER
                    '----------------------------------------------
                    If Id_Type_Reason_Movement_old = 6 OrElse Deactive = True Then
                        ' Type 3 is chosen when the old reason id is 6 or Deactive is set;
                        ' otherwise type 2 is used. The same choice later sets Add_Laudo's
                        ' argument: type 3 passes 2 and type 2 passes 1. For example, Deactive =
                        ' False with reason 4 gives type 2 and passes 1.
                        Id_Tp_Mov_Eq_Meterage = 3
                    Else
                        Id_Tp_Mov_Eq_Meterage = 2
                    End If

                    ' The labels for the chosen type are read only after the choice, because both
                    ' queries embed Id_Tp_Mov_Eq_Meterage.
                    Sigla_Tp_Mov_Eq_Meterage = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Tp_Mov_Eq_Meterage, "", Integracao.BD_Falcon, False, False)
                    Descricao_Tp_Mov_Eq_Meterage = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Tp_Mov_Eq_Meterage, "", Integracao.BD_Falcon, False, False)

                    'INSERT NO MOVIMENTO_FIXO de RETIRADO
                    Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Medidor_Dmv.Replace("`", "") & "` SET " &
                          "  `dt_cadastro` = CURRENT_TIMESTAMP(), " &
                          "`id_eq_medidor` = " & Id_Eq_Meterage_Old & ", " &
                          "`sg_eq_medidor` = " & Set_String_MySql_Id(Id_Eq_Meterage_Old, Sigla_Old, True) & ", " &
                          "`ds_eq_medidor` = " & Set_String_MySql_Id(Id_Eq_Meterage_Old, Descricao_Old, True) & ", " &
                          "`id_un_consumidor` = " & Id_Un_Consumer & ", " &
                          "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Remove, True) & "', " &
                          "`id_tipo_eq_movimento` = " & Id_Tp_Mov_Eq_Meterage & ", " &
                          "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tp_Mov_Eq_Meterage, Sigla_Tp_Mov_Eq_Meterage, True) & ", " &
                          "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tp_Mov_Eq_Meterage, Descricao_Tp_Mov_Eq_Meterage, True) & ", " &
                          "`id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement_old & ", " &
                          "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement_old, Sigla_Tp_Mov_Eq_Meterage_Old, True) & ", " &
                          "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement_old, Descricao_Tp_Mov_Eq_Meterage_Old, True) & ", " &
                          "`observacao` = '" & Set_String_MySql(Observation, True) & "', " &
                          "`validacao` = '" & Set_String_MySql(Validacao, True) & "', " &
                          "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " &
                          "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Descricao_Pat, False) & ", " &
                          "`id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") & ", " &
                          "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Modelo_Ordem_Old, False) & ", " &
                          "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Ordem_Old, False) & ", " &
                          "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Ordem_Old, False) & ", " &
                          "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " &
                          "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " &
                          "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " &
                          "`id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") & ", " &
                          "`sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sigla_Regiao_Old, True) & ", " &
                          "`ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Descricao_Regiao_Old, True) & ", " &
                          "`id_tipo_situacao_dmv` = " & IIf(Mod_Business_Rules.Id_Type_Movement_Situation_Include > 0, Mod_Business_Rules.Id_Type_Movement_Situation_Include, "NULL") & ", " &
                          "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Sigla_Situacao_Dmv, True) & ", " &
                          "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Descricao_Situacao_Dmv, True) & ", " &
                          "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " &
                          "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " &
                          "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " &
                          "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " &
                          "`id_situacao_eq_medidor` = " & IIf(Id_Situ_Old > 0, Id_Situ_Old, "NULL") & ", " &
                          "`sg_situacao_eq_medidor` = " & Set_String_MySql_Id(Id_Situ_Old, Sigla_Situ_Old, True) & ", " &
                          "`ds_situacao_eq_medidor` = " & Set_String_MySql_Id(Id_Situ_Old, Descricao_Situ_Old, True) &
                          IIf(Dt_Value_Install_Old.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Value_Install_Old, True) & "'", "") &
                          IIf(Dt_Value_Remove_Old.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Dt_Value_Remove_Old, True) & "'", "") &
                          ", `id_material_almox` = " & IIf(Id_Mater_Almox_Old > 0, Id_Mater_Almox_Old, "NULL") &
                          ", `ds_material_almox` = " & Set_String_MySql_Id(Id_Mater_Almox_Old, Ds_Mater_Almox_Old, True) &
                          ", `ds_un_consumidor` = " & Set_String_MySql_Id(Id_Un_Consumer, Descricao_Un_Consumidor, True) &
                          ", `zlc` = " & Set_String_MySql_Id(Id_Un_Consumer, Zlc_Un_Consumidor, True) &
                          ", `zona` = " & Set_String_MySql_Id(Id_Un_Consumer, Zona_Un_Consumidor, True) &
                          ", `livro` = " & Set_String_MySql_Id(Id_Un_Consumer, Livro_Un_Consumidor, True) &
                          ", `conta` = " & Set_String_MySql_Id(Id_Un_Consumer, Conta_Un_Consumidor, True) &
                          ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                          ", `padrao` = 0" &
                          ", `ativo` = 1" &
                          Set_User_Table_Name("", "")

                    ' ctrl_par in each row is 1 when Validacao has non-blank text and 0 otherwise:
                    ' "  " gives 0 and "OK" gives 1. Validacao must not be Nothing, since .Trim on
                    ' Nothing throws and the method then returns False from the Catch.
                    Clas_MySQL.Adodb_Connection.Execute(Sql)

                    ' The id is captured right after the removal insert. Add_Laudo, called after
                    ' the status update, receives this id, the old meter's material as one-element
                    ' arrays, Sigla_Old, and a flag that is True when Validacao is non-blank. Its
                    ' return value is not kept, so Result reflects only the status update. The old
                    ' meter goes to the deactive status when Deactive is set and to the warehouse
                    ' status otherwise.
                    Id_Mov_Eq_Meterage = Get_Last_Insert_ID(CO_Table_Eq_Medidor_Dmv, Integracao.BD_Falcon)

                    '----------------------------------------------
                    ' ATUALIZA SITUACAO DO EQUIPAMENTO
                    '----------------------------------------------
                    Result = Upd_Eq_Meterage_Situation(Id_Eq_Meterage_Old, IIf(Deactive, Mod_Business_Rules.Id_Eq_Meterage_Situation_Deactive, Mod_Business_Rules.Id_Eq_Meterage_Situation_In_Warehouse), Date_Value_Remove, 0, False)

                    '----------------------------------------------
                    ' ADD LAUDO PARA O ALMOXARIFADO
                    '----------------------------------------------
                    Call Add_Laudo(CO_Table_Eq_Medidor_Dmv, Id_Mov_Eq_Meterage, Date_Value_Remove, Id_Laudo_Almox, Ds_Laudo_Almox, Parecer, Validacao, {Id_Mater_Almox_Old}, {Ds_Mater_Almox_Old}, IIf(Id_Tp_Mov_Eq_Meterage = 3, 2, 1), 0, 0, 0, 0, 0, 0, Sigla_Old, (Validacao.Trim.Length > 0))

                ' Replacement runs the removal steps first and the install steps second. The
                ' install row needs the removal row's id for id_parent, so this order cannot be
                ' swapped.
                Case CO_Rule_Mov_Eq_Replace

                    'RETIRADO
                    '----------------------------------------------
                    ' INSERE TIPO DE MOVIMENTO DE INSTALACAO NO METER
                    '----------------------------------------------
                    Id_Rule_Mov_Eq_Meterage = 1
                    Sigla_Rule_Mov_Eq_Meterage = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Rule_Mov_Eq_Meterage, "", Integracao.BD_Falcon, False, False)
                    Descricao_Rule_Mov_Eq_Meterage = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Rule_Mov_Eq_Meterage, "", Integracao.BD_Falcon, False, False)

                    ' This is the same type choice as in the remove case. With Boolean operands,
                    ' Or gives the same result as OrElse here; it just evaluates both sides.
                    If Id_Type_Reason_Movement_old = 6 Or Deactive = True Then
                        Id_Tp_Mov_Eq_Meterage = 3
                    Else
                        Id_Tp_Mov_Eq_Meterage = 2
                    End If

                    Sigla_Tp_Mov_Eq_Meterage = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Tp_Mov_Eq_Meterage, "", Integracao.BD_Falcon, False, False)
                    Descricao_Tp_Mov_Eq_Meterage = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Tp_Mov_Eq_Meterage, "", Integracao.BD_Falcon, False, False)

                    'INSERT NO MOVIMENTO_FIXO de RETIRADO
                    Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Medidor_Dmv.Replace("`", "") & "` SET " &
                          "  `dt_cadastro` = CURRENT_TIMESTAMP(), " &
                          "`id_eq_medidor` = " & Id_Eq_Meterage_Old & ", " &
                          "`sg_eq_medidor` = " & Set_String_MySql_Id(Id_Eq_Meterage_Old, Sigla_Old, True) & ", " &
                          "`ds_eq_medidor` = " & Set_String_MySql_Id(Id_Eq_Meterage_Old, Descricao_Old, True) & ", " &
                          "`id_un_consumidor` = " & Id_Un_Consumer & ", " &
                          "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Remove, True) & "', " &
                          "`id_tipo_eq_movimento` = " & Id_Tp_Mov_Eq_Meterage & ", " &
                          "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tp_Mov_Eq_Meterage, Sigla_Tp_Mov_Eq_Meterage, True) & ", " &
                          "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tp_Mov_Eq_Meterage, Descricao_Tp_Mov_Eq_Meterage, True) & ", " &
                          "`id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement_old & ", " &
                          "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement_old, Sigla_Tp_Mov_Eq_Meterage_Old, True) & ", " &
                          "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement_old, Descricao_Tp_Mov_Eq_Meterage_Old, True) & ", " &
                          "`observacao` = '" & Set_String_MySql(Observation, True) & "', " &
                          "`validacao` = '" & Set_String_MySql(Validacao, True) & "', " &
                          "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " &
                          "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Descricao_Pat, False) & ", " &
                          "`id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") & ", " &
                          "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Modelo_Ordem_Old, False) & ", " &
                          "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Ordem_Old, False) & ", " &
                          "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Ordem_Old, False) & ", " &
                          "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " &
                          "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " &
                          "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " &
                          "`id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") & ", " &
                          "`sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sigla_Regiao_Old, True) & ", " &
                          "`ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Descricao_Regiao_Old, True) & ", " &
                          "`id_tipo_situacao_dmv` = " & IIf(Mod_Business_Rules.Id_Type_Movement_Situation_Include > 0, Mod_Business_Rules.Id_Type_Movement_Situation_Include, "NULL") & ", " &
                          "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Sigla_Situacao_Dmv, True) & ", " &
                          "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Descricao_Situacao_Dmv, True) & ", " &
                          "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " &
                          "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " &
                          "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " &
                          "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " &
                          "`id_situacao_eq_medidor` = " & IIf(Id_Situ_Old > 0, Id_Situ_Old, "NULL") & ", " &
                          "`sg_situacao_eq_medidor` = " & Set_String_MySql_Id(Id_Situ_Old, Sigla_Situ_Old, True) & ", " &
                          "`ds_situacao_eq_medidor` = " & Set_String_MySql_Id(Id_Situ_Old, Descricao_Situ_Old, True) &
                          IIf(Dt_Value_Install_Old.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Value_Install_Old, True) & "'", "") &
                          IIf(Dt_Value_Remove_Old.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Dt_Value_Remove_Old, True) & "'", "") &
                          ", `id_material_almox` = " & IIf(Id_Mater_Almox_Old > 0, Id_Mater_Almox_Old, "NULL") &
                          ", `ds_material_almox` = " & Set_String_MySql_Id(Id_Mater_Almox_Old, Ds_Mater_Almox_Old, True) &
                          ", `ds_un_consumidor` = " & Set_String_MySql_Id(Id_Un_Consumer, Descricao_Un_Consumidor, True) &
                          ", `zlc` = " & Set_String_MySql_Id(Id_Un_Consumer, Zlc_Un_Consumidor, True) &
                          ", `zona` = " & Set_String_MySql_Id(Id_Un_Consumer, Zona_Un_Consumidor, True) &
                          ", `livro` = " & Set_String_MySql_Id(Id_Un_Consumer, Livro_Un_Consumidor, True) &
                          ", `conta` = " & Set_String_MySql_Id(Id_Un_Consumer, Conta_Un_Consumidor, True) &
                          ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                          ", `padrao` = 0" &
                          ", `ativo` = 1" &
                          Set_User_Table_Name("", "")

                    ' Set_User_Table_Name's text is appended right after `ativo` = 1 with no
                    ' separator added here, so anything it returns has to bring its own leading
                    ' comma.
                    Clas_MySQL.Adodb_Connection.Execute(Sql)

                    ' Read before Add_Laudo and before the install insert, so that the report and
                    ' id_parent both point at the removal row and not at the install row inserted
                    ' next.
                    Id_Mov_Eq_Meterage = Get_Last_Insert_ID(CO_Table_Eq_Medidor_Dmv, Integracao.BD_Falcon)

                    '----------------------------------------------
                    ' ATUALIZA SITUACAO DO EQUIPAMENTO
                    '----------------------------------------------
                    Result = Upd_Eq_Meterage_Situation(Id_Eq_Meterage_Old, IIf(Deactive, Mod_Business_Rules.Id_Eq_Meterage_Situation_Deactive, Mod_Business_Rules.Id_Eq_Meterage_Situation_In_Warehouse), Date_Value_Remove, 0, False)

                    '----------------------------------------------
                    ' ADD LAUDO PARA O ALMOXARIFADO
                    '----------------------------------------------
                    Call Add_Laudo(CO_Table_Eq_Medidor_Dmv, Id_Mov_Eq_Meterage, Date_Value_Remove, Id_Laudo_Almox, Ds_Laudo_Almox, Parecer, Validacao, {Id_Mater_Almox_Old}, {Ds_Mater_Almox_Old}, IIf(Id_Tp_Mov_Eq_Meterage = 3, 2, 1), 0, 0, 0, 0, 0, 0, Sigla_Old, (Validacao.Trim.Length > 0))

                    'INSTALADO
                    'INSERT NO MOVIMENTO_FIXO de INSTALAÇãO
                    Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Medidor_Dmv.Replace("`", "") & "` SET " &
                          "  `dt_cadastro` = CURRENT_TIMESTAMP(), " &
                          "`id_parent` = " & Id_Mov_Eq_Meterage & ", " &
                          "`id_eq_medidor` = " & Id_Eq_Meterage & ", " &
                          "`sg_eq_medidor` = " & Set_String_MySql_Id(Id_Eq_Meterage, Sigla, True) & ", " &
                          "`ds_eq_medidor` = " & Set_String_MySql_Id(Id_Eq_Meterage, Descricao, True) & ", " &
                          "`id_un_consumidor` = " & Id_Un_Consumer & ", " &
                          "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Install, True) & "', " &
                          "`id_tipo_eq_movimento` = " & Id_Rule_Mov_Eq_Meterage & ", " &
                          "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Rule_Mov_Eq_Meterage, Sigla_Rule_Mov_Eq_Meterage, True) & ", " &
                          "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Rule_Mov_Eq_Meterage, Descricao_Rule_Mov_Eq_Meterage, True) & ", " &
                          "`id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement & ", " &
                          "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sigla_Tp_Motivo, True) & ", " &
                          "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Descricao_Tp_Motivo, True) & ", " &
                          "`observacao` = '" & Set_String_MySql(Observation, True) & "', " &
                          "`validacao` = '" & Set_String_MySql(Validacao, True) & "', " &
                          "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " &
                          "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Descricao_Pat, False) & ", " &
                          "`id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & ", " &
                          "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Modelo_Ordem, False) & ", " &
                          "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Ordem, False) & ", " &
                          "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Sub_Ordem, False) & ", " &
                          "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " &
                          "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " &
                          "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " &
                          "`id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") & ", " &
                          "`sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sigla_Regiao, True) & ", " &
                          "`ds_regiao` = " & Set_String_MySql_Id(Id_Region, Descricao_Regiao, True) & ", " &
                          "`id_tipo_situacao_dmv` = " & IIf(Mod_Business_Rules.Id_Type_Movement_Situation_Include > 0, Mod_Business_Rules.Id_Type_Movement_Situation_Include, "NULL") & ", " &
                          "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Sigla_Situacao_Dmv, True) & ", " &
                          "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Descricao_Situacao_Dmv, True) & ", " &
                          "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " &
                          "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " &
                          "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " &
                          "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " &
                          "`id_situacao_eq_medidor` = " & IIf(Id_Situ > 0, Id_Situ, "NULL") & ", " &
                          "`sg_situacao_eq_medidor` = " & Set_String_MySql_Id(Id_Situ, Sigla_Situ, True) & ", " &
                          "`ds_situacao_eq_medidor` = " & Set_String_MySql_Id(Id_Situ, Descricao_Situ, True) &
                          IIf(Dt_Value_Install.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Value_Install, True) & "'", "") &
                          IIf(Dt_Value_Remove.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Dt_Value_Remove, True) & "'", "") &
                          ", `id_material_almox` = " & IIf(Id_Mater_Almox > 0, Id_Mater_Almox, "NULL") &
                          ", `ds_material_almox` = " & Set_String_MySql_Id(Id_Mater_Almox, Ds_Mater_Almox, True) &
                          ", `ds_un_consumidor` = " & Set_String_MySql_Id(Id_Un_Consumer, Descricao_Un_Consumidor, True) &
                          ", `zlc` = " & Set_String_MySql_Id(Id_Un_Consumer, Zlc_Un_Consumidor, True) &
                          ", `zona` = " & Set_String_MySql_Id(Id_Un_Consumer, Zona_Un_Consumidor, True) &
                          ", `livro` = " & Set_String_MySql_Id(Id_Un_Consumer, Livro_Un_Consumidor, True) &
                          ", `conta` = " & Set_String_MySql_Id(Id_Un_Consumer, Conta_Un_Consumidor, True) &
                          ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                          ", `padrao` = 0" &
                          ", `ativo` = 1" &
                          Set_User_Table_Name("", "")

                    ' The install row repeats the install case's columns and adds id_parent. In
                    ' the status update after it, the call sits on the left of AndAlso, so it
                    ' still runs when the old meter's update has already failed.
                    Clas_MySQL.Adodb_Connection.Execute(Sql)

                    '----------------------------------------------
                    ' ATUALIZA SITUACAO DO EQUIPAMENTO
                    '----------------------------------------------
                    Result = Upd_Eq_Meterage_Situation(Id_Eq_Meterage, Mod_Business_Rules.Id_Eq_Meterage_Situation_Installed, Date_Value_Install, 0, False) AndAlso Result

            End Select

            ' In a replacement, Result is True only when both status updates succeed, the one
            ' for the removed meter and the one for the installed meter.
            Res = Result

        Catch ex As Exception
            ' Provider errors on the ADO connection take precedence. The most recent one, at index
            ' Count - 1, is shown and ROLLBACK is sent on that connection. Otherwise only the .NET
            ' exception message is shown and no ROLLBACK is issued.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    .Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            ' Any exception gives False, including one raised by a lookup before any insert has
            ' run.
            Res = False
        End Try

        ' False only after an exception or when a status update reports failure. An
        ' Id_Situation that matches no case writes nothing and still returns True.
        Return Res

    End Function

End Module
