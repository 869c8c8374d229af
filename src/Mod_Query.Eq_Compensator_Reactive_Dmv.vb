' Writes movement rows for a compensator item into CO_Table_Eq_Compensador_Reativo_Dmv and then
' moves the item to a new situation and position. Add_Eq_Compensator_Reactive_Dmv first turns each
' id it receives into sigla and descricao text with Get_Value_Field_Table lookups, so each row
' stores a copy of the names that held when the movement was recorded. Id_Situation then picks one
' of three paths. Install writes one row for the incoming item. Remove writes one row for the
' outgoing item plus a laudo. Replace writes both rows, linking the second to the first through
' id_parent.
Imports ADODB
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Dic.Clas_Objetos
Imports Falcon_Dic.Mod_Business_Rules
Partial Public Module Mod_Query
    ''' <summary>
    ''' The unsuffixed parameters describe the incoming item (install, and the second row of
    ''' replace); the _Old ones describe the outgoing item (remove, and the first row of replace).
    ''' Ids of 0 or less skip their lookups, and id columns built with IIf get NULL for them, but
    ''' id_os_fatd and id_sub_os_fatd are written as given, so their default 0 lands in the row.
    ''' Validacao must not be Nothing, since .Trim is called on it. An Id_Situation matching none of
    ''' the three rule constants writes nothing and returns True.
    ''' </summary>
    Public Function Add_Eq_Compensator_Reactive_Dmv(Id_Eq_Compensator_Reactive As Double, _
                                                    Id_Eq_Compensator_Reactive_Old As Double, _
                                                    Id_Un_Compensator_Reactive As Double, _
                                                    Date_Value_Install As DateTime, _
                                                    Date_value_Remove As DateTime, _
                                                    Id_Situation As String, _
                                                    Id_Type_Reason_Movement As Long, _
                                                    Id_Type_Reason_Movement_old As Long, _
                                                    Deactive As Boolean, _
                                                    Id_Region As Double, _
                                                    Id_Region_Old As Double, _
                                                    Optional Observation As String = Nothing, _
                                                    Optional Id_Sequencia_Os As Double = 0, _
                                                    Optional Id_Protocolo As Double = 0, _
                                                    Optional Id_Sub_Protocolo As Integer = 0, _
                                                    Optional Id_Pat As Double = 0, _
                                                    Optional Id_Pat_Det As Double = 0, _
                                                    Optional Id_Pat_Det_Old As Double = 0, _
                                                    Optional ByVal Id_Laudo_Almox As Double = 0, _
                                                    Optional ByVal Ds_Laudo_Almox As String = "", _
                                                    Optional ByVal Id_Saida_Almox As Double = 0, _
                                                    Optional ByVal Ds_Saida_Almox As String = "", _
                                                    Optional Validacao As String = "", _
                                                    Optional Parecer As String = "") As Boolean
        ' Starts True, so an Id_Situation that matches no Case returns True with nothing written.
        ' Each branch overwrites it with the result of Upd_Eq_Compensator_Reactive_Situation, and
        ' the Catch path returns False without reading it.
        Dim Reg_Ok As Boolean = True
        ' Holds one INSERT ... SET statement at a time. The replace path rebuilds it for a second
        ' statement, so the first must be executed and its id read before the variable is
        ' overwritten.
        Dim Insert_Dmv As String = String.Empty
        ' Id of the row written for the outgoing item, read with Get_Last_Insert_ID straight after
        ' that INSERT and before any other insert on the connection. Remove passes it to
        ' Add_Laudo, and replace also stores it as id_parent of the incoming row, so that row
        ' points back at the removal row. The install path never sets it, and it stays 0.
        Dim Id_Dmv_Parent As Double = 0
        ' Read from the view's id_proprietario column for the incoming item, and only in the
        ' install and replace paths. A value of exactly 1 chooses
        ' Id_Eq_Compensator_Reactive_Position_Network_Company. Any other value, including 0 when
        ' nothing is read, chooses Id_Eq_Compensator_Reactive_Position_Network_Private.
        Dim Id_Owner As Long = 0
        ' Despite the Sg prefix, this and its _Old counterpart are filled from the nr_serie
        ' column, not a sigla. The _Old value is the one handed to Add_Laudo as its serial text.
        Dim Sg_Eq_Compensador_Reativo As String = String.Empty
        ' Copied into ds_eq_compensador_reativo of the install row and the second replace row. The
        ' remove row and the first replace row use the _Old counterpart instead.
        Dim Ds_Eq_Compensador_Reativo As String = String.Empty
        ' Stays empty when Id_Eq_Compensator_Reactive_Old is 0 or less, and Add_Laudo then
        ' receives an empty serial.
        Dim Sg_Eq_Compensador_Reativo_Old As String = String.Empty
        Dim Ds_Eq_Compensador_Reativo_Old As String = String.Empty
        ' Situation and position are read in two steps. First the id comes from
        ' CO_View_Eq_Compensador_Reativo, then sigla and descricao come from the matching
        ' situation or position table by that id. When the first step yields 0, the second queries
        ' `id` = 0, and the IIf test writes NULL into the id column of the row.
        Dim Id_Situacao_Eq_Compensador_Reativo_Old As Double = 0
        Dim Sg_Situacao_Eq_Compensador_Reativo_Old As String = String.Empty
        Dim Ds_Situacao_Eq_Compensador_Reativo_Old As String = String.Empty
        ' Read for the incoming item before any update. The install row therefore records the
        ' situation the item had before installation, because
        ' Upd_Eq_Compensator_Reactive_Situation runs only after the INSERT. Moving the update
        ' ahead of the INSERT would change what the row stores.
        Dim Id_Situacao_Eq_Compensador_Reativo As Double = 0
        ' Every sg_ and ds_ column of the situation, position, region, movement-type and reason
        ' groups is built by Set_String_MySql_Id with its owning id as the first argument.
        ' ds_eq_compensador_reativo, observacao and validacao use Set_String_MySql inside quotes
        ' written around the call.
        Dim Sg_Situacao_Eq_Compensador_Reativo As String = String.Empty
        Dim Ds_Situacao_Eq_Compensador_Reativo As String = String.Empty
        ' Position ids follow the same two-step pattern as situation ids and land in
        ' id_posicao_eq_compensador_reativo with their text copies. For the outgoing item they are
        ' the position held before removal, since its update also runs after its INSERT.
        Dim Id_Posicao_Eq_Compensador_Reativo_Old As Double = 0
        Dim Sg_Posicao_Eq_Compensador_Reativo_Old As String = String.Empty
        Dim Ds_Posicao_Eq_Compensador_Reativo_Old As String = String.Empty
        ' Id of 0 or less here writes NULL into the position id column through the IIf test, while
        ' the text columns still go through Set_String_MySql_Id.
        Dim Id_Posicao_Eq_Compensador_Reativo As Double = 0
        Dim Sg_Posicao_Eq_Compensador_Reativo As String = String.Empty
        Dim Ds_Posicao_Eq_Compensador_Reativo As String = String.Empty
        ' DateTime cannot hold Nothing, so these four start at DateTime.MinValue, year 1. The
        ' INSERTs add dt_instalacao or dt_retirado only when .Date is strictly later than
        ' 01/01/1900. A MinValue left by a skipped lookup fails the test and the column is left
        ' out of the SET list. A real date after 1900 passes and is written through
        ' Set_Date_MySql. A value of exactly 01/01/1900 is also left out.
        Dim Dt_Instalacao_Old As DateTime = Nothing
        ' Comes from the view's stored dt_instalacao for the incoming item, not from
        ' Date_Value_Install. The row's own movement date is dt_movimento, which takes the
        ' parameter.
        Dim Dt_Instalacao As DateTime = Nothing
        Dim Dt_Retirado_Old As DateTime = Nothing
        ' Read for the incoming item alongside Dt_Instalacao. It is left out of its row by the
        ' same 1900 test when the view holds no later date.
        Dim Dt_Retirado As DateTime = Nothing
        ' Region text comes from Id_Region for the incoming row and from Id_Region_Old for the
        ' outgoing row. Each pair is looked up only inside the block guarded by the matching item
        ' id. So a region id given with an item id of 0 is still written to id_regiao, but its
        ' sigla and descricao lookups never run.
        Dim Sg_Regiao As String = String.Empty
        Dim Ds_Regiao As String = String.Empty
        Dim Sg_Regiao_Old As String = String.Empty
        Dim Ds_Regiao_Old As String = String.Empty
        ' Filled only when Id_Pat is positive. The same Id_Pat and Ds_Pat are written into both
        ' rows of a replace, while the detail id differs between the two rows.
        Dim Ds_Pat As String = String.Empty
        ' Modelo, Ordem and Sub_Ordem come from the detail table named as CO_Table_Pat with
        ' backticks removed plus _det, filtered by both the detail id and Id_Pat. The block sits
        ' under Id_Pat > 0, so an Id_Pat_Det given without Id_Pat leaves these empty, yet
        ' id_pat_det is still written.
        Dim Modelo As String = String.Empty
        ' The pat text columns pass False as the last argument of Set_String_MySql_Id, while the
        ' region, situation, position, type and reason columns pass True.
        Dim Ordem As String = String.Empty
        Dim Sub_Ordem As String = String.Empty
        ' The _Old detail values belong to Id_Pat_Det_Old and go into the outgoing row. They are
        ' still filtered by the same Id_Pat as the incoming detail.
        Dim Modelo_Old As String = String.Empty
        Dim Ordem_Old As String = String.Empty
        Dim Sub_Ordem_Old As String = String.Empty
        ' Movement type of the incoming row, fixed at 1 in both install and replace. Its sigla and
        ' descricao are read from CO_Table_Tipo_Eq_Movimento with that id inside each path.
        Dim Id_Tipo_Eq_Movimento As Long = 0
        Dim Sg_Tipo_Eq_Movimento As String = String.Empty
        Dim Ds_Tipo_Eq_Movimento As String = String.Empty
        ' Movement type of the outgoing row, set to 3 or 2 in the remove and replace paths and
        ' left at 0 in install. Add_Laudo receives 2 when this is 3 and 1 otherwise, so the
        ' movement type also picks the laudo kind argument.
        Dim Id_Tipo_Eq_Movimento_Dmv As Long = 0
        Dim Sg_Tipo_Eq_Movimento_Dmv As String = String.Empty
        Dim Ds_Tipo_Eq_Movimento_Dmv As String = String.Empty
        ' Sigla and descricao for Id_Type_Movement_Situation_Include, a value not passed as a
        ' parameter. Each row written here carries the same situation type whatever the path.
        Dim Sg_Sit_Dmv As String = String.Empty
        ' The IIf for id_tipo_situacao_dmv tests Id_Type_Movement_Situation_Include itself, not
        ' whether these lookups found text.
        Dim Ds_Sit_Dmv As String = String.Empty
        ' Despite Old in the name, this pair is looked up from Id_Type_Reason_Movement. Every
        ' INSERT writes this pair into sg_tipo_motivo_movimento and ds_tipo_motivo_movimento, for
        ' outgoing and incoming rows alike.
        Dim Sg_Old_Tipo_Motivo_Movimento As String = String.Empty
        Dim Ds_Old_Tipo_Motivo_Movimento As String = String.Empty
        ' This pair is looked up from Id_Type_Reason_Movement_old, and only inside the block run
        ' when an outgoing item id is given.
        Dim Sg_Tipo_Motivo_Movimento As String = String.Empty
        Dim Ds_Tipo_Motivo_Movimento As String = String.Empty
        ' Resolved from the id_user column of CO_Table_Colaborador with Usuario.Id, inside the
        ' outgoing-item block.
        Dim Id_Colaborador As Double = 0
        ' Material id and text for the outgoing item, read from the view's id_material_almox and
        ' ds_material_almox columns. Both Add_Laudo calls wrap each in a one-element array, so
        ' each laudo written here lists a single material.
        Dim Id_Modelo_Old As Double = 0
        ' Stays empty when no outgoing item is given. Add_Laudo then receives a one-element array
        ' holding an empty string.
        Dim Ds_Modelo_Old As String = String.Empty

        ' All lookups run before the Select Case, so every branch builds its rows from local
        ' values. Each Get_Value_Field_Table call is one query against Integracao.BD_Falcon. With
        ' every id positive that is 4 shared, 12 incoming, 17 outgoing and 7 pat lookups, 40 in
        ' all, before the branch adds its own. Ids of 0 or less skip whole groups, so a plain
        ' install with no old item or pat runs 16.
        Try
            'Buscar Campo Sigla Situação
            Sg_Sit_Dmv = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Situacao_Dmv, "`id` = " & Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon, False, False)

            'Buscar Campo Descricao Situação
            Ds_Sit_Dmv = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Situacao_Dmv, "`id` = " & Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon, False, False)

            'Buscar Campo Sigla Motivo Movimento
            Sg_Old_Tipo_Motivo_Movimento = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement, "", Integracao.BD_Falcon, False, False)

            'Buscar Campo Descricao Motivo Movimento
            Ds_Old_Tipo_Motivo_Movimento = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement, "", Integracao.BD_Falcon, False, False)

            'Filtra Eq Compensador Reativo
            If Id_Eq_Compensator_Reactive > 0 Then

                'Buscar Campo Num Serie
                Sg_Eq_Compensador_Reativo = Get_Value_Field_Table("`nr_serie`", CO_Table_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao
                Ds_Eq_Compensador_Reativo = Get_Value_Field_Table("`descricao`", CO_Table_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Sigla ID_Região do Eq Compensador Reativo
                Sg_Regiao = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, "`id` = " & Id_Region, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao ID_Região do Eq Compensador Reativo
                Ds_Regiao = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, "`id` = " & Id_Region, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo ID_Situação do Eq Compensador Reativo
                Id_Situacao_Eq_Compensador_Reativo = Get_Value_Field_Table(CO_Column_Id_Situacao_Eq_Compensador_Reativo, CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive, 0, Integracao.BD_Falcon, False, False)

                'Buscar Campo Sigla ID_Situação do Eq Compensador Reativo
                Sg_Situacao_Eq_Compensador_Reativo = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Compensador_Reativo, "`id` = " & Id_Situacao_Eq_Compensador_Reativo, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao ID_Situação do Eq Compensador Reativo
                Ds_Situacao_Eq_Compensador_Reativo = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Compensador_Reativo, "`id` = " & Id_Situacao_Eq_Compensador_Reativo, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo ID_Posição do Eq Compensador Reativo
                Id_Posicao_Eq_Compensador_Reativo = Get_Value_Field_Table(CO_Column_Id_Posicao_Eq_Compensador_Reativo, CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive, 0, Integracao.BD_Falcon, False, False)

                'Buscar Campo Sigla ID_Posição do Eq Compensador Reativo
                Sg_Posicao_Eq_Compensador_Reativo = Get_Value_Field_Table("`sigla`", CO_Table_Posicao_Eq_Compensador_Reativo, "`id` = " & Id_Posicao_Eq_Compensador_Reativo, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao ID_Posição do Eq Compensador Reativo
                Ds_Posicao_Eq_Compensador_Reativo = Get_Value_Field_Table("`descricao`", CO_Table_Posicao_Eq_Compensador_Reativo, "`id` = " & Id_Posicao_Eq_Compensador_Reativo, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Dt_instalacao do Eq Compensador Reativo
                Dt_Instalacao = Get_Value_Field_Table("`dt_instalacao`", CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive, Nothing, Integracao.BD_Falcon, False, False)

                'Buscar Campo Dt_retirado do Eq Compensador Reativo
                Dt_Retirado = Get_Value_Field_Table("`dt_retirado`", CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive, Nothing, Integracao.BD_Falcon, False, False)

            End If

            'Filtra Eq Compensador Reativo Antigo
            If Id_Eq_Compensator_Reactive_Old > 0 Then

                'Buscar Campo Num Serie
                Sg_Eq_Compensador_Reativo_Old = Get_Value_Field_Table("`nr_serie`", CO_Table_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive_Old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao
                Ds_Eq_Compensador_Reativo_Old = Get_Value_Field_Table("`descricao`", CO_Table_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive_Old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Sigla Motivo Movimento
                Sg_Tipo_Motivo_Movimento = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement_old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao Motivo Movimento
                Ds_Tipo_Motivo_Movimento = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement_old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Sigla ID_Região do Eq Compensador Reativo
                Sg_Regiao_Old = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao ID_Região do Eq Compensador Reativo
                Ds_Regiao_Old = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo ID_Situação do Eq Compensador Reativo
                Id_Situacao_Eq_Compensador_Reativo_Old = Get_Value_Field_Table(CO_Column_Id_Situacao_Eq_Compensador_Reativo, CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive_Old, 0, Integracao.BD_Falcon, False, False)

                'Buscar Campo Sigla ID_Situação do Eq Compensador Reativo
                Sg_Situacao_Eq_Compensador_Reativo_Old = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Compensador_Reativo, "`id` = " & Id_Situacao_Eq_Compensador_Reativo_Old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao ID_Situação do Eq Compensador Reativo
                Ds_Situacao_Eq_Compensador_Reativo_Old = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Compensador_Reativo, "`id` = " & Id_Situacao_Eq_Compensador_Reativo_Old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo ID_Posição do Eq Compensador Reativo
                Id_Posicao_Eq_Compensador_Reativo_Old = Get_Value_Field_Table(CO_Column_Id_Posicao_Eq_Compensador_Reativo, CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive_Old, 0, Integracao.BD_Falcon, False, False)

                'Buscar Campo Sigla ID_Posição do Eq Compensador Reativo
                Sg_Posicao_Eq_Compensador_Reativo_Old = Get_Value_Field_Table("`sigla`", CO_Table_Posicao_Eq_Compensador_Reativo, "`id` = " & Id_Posicao_Eq_Compensador_Reativo_Old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Descricao ID_Posição do Eq Compensador Reativo
                Ds_Posicao_Eq_Compensador_Reativo_Old = Get_Value_Field_Table("`descricao`", CO_Table_Posicao_Eq_Compensador_Reativo, "`id` = " & Id_Posicao_Eq_Compensador_Reativo_Old, "", Integracao.BD_Falcon, False, False)

                'Buscar Campo Dt_instalacao do Eq Compensador Reativo
                Dt_Instalacao_Old = Get_Value_Field_Table("`dt_instalacao`", CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive_Old, Nothing, Integracao.BD_Falcon, False, False)

                'Buscar Campo Dt_retirado do Eq Compensador Reativo
                Dt_Retirado_Old = Get_Value_Field_Table("`dt_retirado`", CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive_Old, Nothing, Integracao.BD_Falcon, False, False)

                'Buscar Campo ID Colaborador
                Id_Colaborador = Get_Value_Field_Table("`id`", CO_Table_Colaborador, "`id_user` = " & Usuario.Id, 0, Integracao.BD_Falcon, False, False)

                'Buscar Campo Id_Modelo do Eq Compensador Reativo
                Id_Modelo_Old = Get_Value_Field_Table("`id_material_almox`", CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive_Old, 0, Integracao.BD_Falcon, False, False)

                'Buscar Campo Ds_Modelo do Eq Compensador Reativo
                Ds_Modelo_Old = Get_Value_Field_Table("`ds_material_almox`", CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive_Old, "", Integracao.BD_Falcon, False, False)

            End If

            'INICIO PAT
            'Filtra Patrimonio 
            If Id_Pat > 0 Then

                'Buscar Campo Descrição do Patrimonio  
                Ds_Pat = Get_Value_Field_Table("`descricao`", CO_Table_Pat, "`id` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                'Filtra detalhe do Patrimonio 
                If Id_Pat_Det > 0 Then

                    'Buscar Campo Modelo ordem bd vida do detalhe do patrimonio 
                    Modelo = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    'Buscar Campo Ordem bd vida do detalhe do patrimonio 
                    Ordem = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    'Buscar Campo Sub Ordem bd vida do detalhe do patrimonio 
                    Sub_Ordem = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                End If

                'Filtra detalhe do Patrimonio Antigo
                If Id_Pat_Det_Old > 0 Then

                    'Buscar Campo Modelo ordem bd vida do detalhe do patrimonio 
                    Modelo_Old = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    'Buscar Campo Ordem bd vida do detalhe do patrimonio 
                    Ordem_Old = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    'Buscar Campo Sub Ordem bd vida do detalhe do patrimonio 
                    Sub_Ordem_Old = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                End If

            End If
            'FIM PAT

            'Insert Retorno Equipamento Eletrônico Novo
            Select Case Id_Situation
                ' Install writes a single row for the incoming item, using its region, its pat
                ' detail and Date_Value_Install as dt_movimento. It then sends the item to
                ' Id_Eq_Compensator_Reactive_Situation_In_Network within
                ' Id_Un_Compensator_Reactive, with the position chosen by Id_Owner. No id is read
                ' back and no laudo is added, so the outgoing-item parameters have no effect in
                ' this path.
                Case CO_Rule_Mov_Eq_Install

                    'Buscar Campo Id Proprietário do Eq Compensador Reativo
                    Id_Owner = Get_Value_Field_Table("`id_proprietario`", CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive, 0, Integracao.BD_Falcon, False, False)

                    'Tipo movimento
                    Id_Tipo_Eq_Movimento = 1

                    'Buscar Campo Sigla Tipo movimento
                    Sg_Tipo_Eq_Movimento = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Tipo_Eq_Movimento, "", Integracao.BD_Falcon, False, False)

                    'Buscar Campo Descricao Tipo movimento
                    Ds_Tipo_Eq_Movimento = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id`= " & Id_Tipo_Eq_Movimento, "", Integracao.BD_Falcon, False, False)

                    'Montagem do script SQL para Insert
                    Insert_Dmv = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Compensador_Reativo_Dmv.Replace("`", "") & "` " & _
                                        "SET " & _
                                        " `dt_cadastro` = CURRENT_TIMESTAMP(), " & _
                                        "`id_eq_compensador_reativo` = " & Id_Eq_Compensator_Reactive & ", " & _
                                        "`ds_eq_compensador_reativo` = '" & Set_String_MySql(Ds_Eq_Compensador_Reativo, True) & "', " & _
                                        "`id_un_compensador_reativo` = " & Id_Un_Compensator_Reactive & ", " & _
                                        "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Install, True) & "', " & _
                                        "`id_tipo_eq_movimento` = " & IIf(Id_Tipo_Eq_Movimento > 0, Id_Tipo_Eq_Movimento, "NULL") & ", " & _
                                        "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Eq_Movimento, Sg_Tipo_Eq_Movimento, True) & ", " & _
                                        "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Eq_Movimento, Ds_Tipo_Eq_Movimento, True) & ", " & _
                                        "`id_tipo_motivo_movimento` = " & IIf(Id_Type_Reason_Movement > 0, Id_Type_Reason_Movement, "NULL") & ", " & _
                                        "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sg_Old_Tipo_Motivo_Movimento, True) & ", " & _
                                        "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Ds_Old_Tipo_Motivo_Movimento, True) & ", " & _
                                        "`observacao` = '" & Set_String_MySql(Observation, True) & "'" & _
                                        ", `validacao` = '" & Set_String_MySql(Validacao, True) & "'" & _
                                        ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " & _
                                        "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Ds_Pat, False) & ", " & _
                                        "`id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & ", " & _
                                        "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Modelo, False) & ", " & _
                                        "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Ordem, False) & ", " & _
                                        "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Sub_Ordem, False) & ", " & _
                                        "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " & _
                                        "`id_os_fatd` = " & Id_Protocolo & ", " & _
                                        "`id_sub_os_fatd` = " & Id_Sub_Protocolo & ", " & _
                                        "`id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") & ", " & _
                                        "`sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sg_Regiao, True) & ", " & _
                                        "`ds_regiao` = " & Set_String_MySql_Id(Id_Region, Ds_Regiao, True) & ", " & _
                                        "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " & _
                                        "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Sit_Dmv, True) & ", " & _
                                        "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Sit_Dmv, True) & ", " & _
                                        "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " & _
                                        "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " & _
                                        "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " & _
                                        "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " & _
                                        "`id_situacao_eq_compensador_reativo` = " & IIf(Id_Situacao_Eq_Compensador_Reativo > 0, Id_Situacao_Eq_Compensador_Reativo, "NULL") & ", " & _
                                        "`sg_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situacao_Eq_Compensador_Reativo, Sg_Situacao_Eq_Compensador_Reativo, True) & ", " & _
                                        "`ds_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situacao_Eq_Compensador_Reativo, Ds_Situacao_Eq_Compensador_Reativo, True) & ", " & _
                                        "`id_posicao_eq_compensador_reativo` = " & IIf(Id_Posicao_Eq_Compensador_Reativo > 0, Id_Posicao_Eq_Compensador_Reativo, "NULL") & ", " & _
                                        "`sg_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Posicao_Eq_Compensador_Reativo, Sg_Posicao_Eq_Compensador_Reativo, True) & ", " & _
                                        "`ds_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Posicao_Eq_Compensador_Reativo, Ds_Posicao_Eq_Compensador_Reativo, True) & _
                                         IIf(Dt_Instalacao.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Instalacao, True) & "'", "") & _
                                         IIf(Dt_Retirado.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Dt_Retirado, True) & "'", "") & _
                                        ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) & _
                                        ", `padrao` = 0" & _
                                        ", `ativo` = 1" & _
                                        Set_User_Table_Name("", "")

                    'Executa o comando SQL
                    Clas_MySQL.Adodb_Connection.Execute(Insert_Dmv)

                    'Update de Situacao Eq Compensador Reativo
                    Reg_Ok = Upd_Eq_Compensator_Reactive_Situation(Id_Eq_Compensator_Reactive, Id_Un_Compensator_Reactive, Id_Situation, Id_Eq_Compensator_Reactive_Situation_In_Network, IIf(Id_Owner = 1, Id_Eq_Compensator_Reactive_Position_Network_Company, Id_Eq_Compensator_Reactive_Position_Network_Private), Date_Value_Install)

                    'Filtra Retirada de Equipamento Eletrônico
                Case CO_Rule_Mov_Eq_Remove

                    ' Example for the outgoing row: reason 6 with Deactive False gives type 3 and
                    ' laudo kind 2. Yet the situation update below still sends the item to
                    ' In_Reserve and Position_Warehouse, because that choice looks only at
                    ' Deactive. With Deactive True, reason 6 gives Position_Theft and any other
                    ' reason gives Position_Scrap, both with In_Liquidated. The update receives 0
                    ' as the unit and Date_value_Remove as its date. The laudo is added after the
                    ' update, using the row id read just after the INSERT.
                    If Id_Type_Reason_Movement = 6 Then
                        'Tipo movimento
                        Id_Tipo_Eq_Movimento_Dmv = 3
                    ElseIf Deactive Then
                        'Tipo movimento
                        Id_Tipo_Eq_Movimento_Dmv = 3
                    Else
                        'Tipo movimento
                        Id_Tipo_Eq_Movimento_Dmv = 2
                    End If

                    'Buscar Campo Sigla Tipo movimento
                    Sg_Tipo_Eq_Movimento_Dmv = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Tipo_Eq_Movimento_Dmv, "", Integracao.BD_Falcon, False, False)

                    'Buscar Campo Descricao Tipo movimento
                    Ds_Tipo_Eq_Movimento_Dmv = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id`= " & Id_Tipo_Eq_Movimento_Dmv, "", Integracao.BD_Falcon, False, False)

                    'Montagem do script SQL para Insert
                    Insert_Dmv = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Compensador_Reativo_Dmv.Replace("`", "") & "` " & _
                                        "SET  " & _
                                        " `dt_cadastro` = CURRENT_TIMESTAMP(), " & _
                                        "`id_eq_compensador_reativo` = " & Id_Eq_Compensator_Reactive_Old & ", " & _
                                        "`ds_eq_compensador_reativo` = '" & Set_String_MySql(Ds_Eq_Compensador_Reativo_Old, True) & "', " & _
                                        "`id_un_compensador_reativo` = " & Id_Un_Compensator_Reactive & ", " & _
                                        "`dt_movimento` = '" & Set_Date_MySql(Date_value_Remove, True) & "', " & _
                                        "`id_tipo_eq_movimento` = " & IIf(Id_Tipo_Eq_Movimento_Dmv > 0, Id_Tipo_Eq_Movimento_Dmv, "NULL") & ", " & _
                                        "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Eq_Movimento_Dmv, Sg_Tipo_Eq_Movimento_Dmv, True) & ", " & _
                                        "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Eq_Movimento_Dmv, Ds_Tipo_Eq_Movimento_Dmv, True) & ", " & _
                                        "`id_tipo_motivo_movimento` = " & IIf(Id_Type_Reason_Movement > 0, Id_Type_Reason_Movement, "NULL") & ", " & _
                                        "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sg_Old_Tipo_Motivo_Movimento, True) & ", " & _
                                        "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Ds_Old_Tipo_Motivo_Movimento, True) & ", " & _
                                        "`observacao` = '" & Set_String_MySql(Observation, True) & "'" & _
                                        ", `validacao` = '" & Set_String_MySql(Validacao, True) & "'" & _
                                        ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " & _
                                        "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Ds_Pat, False) & ", " & _
                                        "`id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") & ", " & _
                                        "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Modelo_Old, False) & ", " & _
                                        "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Ordem_Old, False) & ", " & _
                                        "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Ordem_Old, False) & ", " & _
                                        "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " & _
                                        "`id_os_fatd` = " & Id_Protocolo & ", " & _
                                        "`id_sub_os_fatd` = " & Id_Sub_Protocolo & ", " & _
                                        "`id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") & ", " & _
                                        "`sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sg_Regiao_Old, True) & ", " & _
                                        "`ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Ds_Regiao_Old, True) & ", " & _
                                        "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " & _
                                        "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Sit_Dmv, True) & ", " & _
                                        "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Sit_Dmv, True) & ", " & _
                                        "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " & _
                                        "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " & _
                                        "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " & _
                                        "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " & _
                                        "`id_situacao_eq_compensador_reativo` = " & IIf(Id_Situacao_Eq_Compensador_Reativo_Old > 0, Id_Situacao_Eq_Compensador_Reativo_Old, "NULL") & ", " & _
                                        "`sg_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situacao_Eq_Compensador_Reativo_Old, Sg_Situacao_Eq_Compensador_Reativo_Old, True) & ", " & _
                                        "`ds_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situacao_Eq_Compensador_Reativo_Old, Ds_Situacao_Eq_Compensador_Reativo_Old, True) & ", " & _
                                        "`id_posicao_eq_compensador_reativo` = " & IIf(Id_Posicao_Eq_Compensador_Reativo_Old > 0, Id_Posicao_Eq_Compensador_Reativo_Old, "NULL") & ", " & _
                                        "`sg_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Posicao_Eq_Compensador_Reativo_Old, Sg_Posicao_Eq_Compensador_Reativo_Old, True) & ", " & _
                                        "`ds_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Posicao_Eq_Compensador_Reativo_Old, Ds_Posicao_Eq_Compensador_Reativo_Old, True) & _
                                        IIf(Dt_Instalacao_Old.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Instalacao_Old, True) & "'", "") & _
                                         IIf(Dt_Retirado_Old.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Dt_Retirado_Old, True) & "'", "") & _
                                        ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) & _
                                        ", `padrao` = 0" & _
                                        ", `ativo` = 1" & _
                                        Set_User_Table_Name("", "")

                    'Executa o comando SQL
                    Clas_MySQL.Adodb_Connection.Execute(Insert_Dmv)

                    'Busca o Id do movimento inserido
                    Id_Dmv_Parent = Get_Last_Insert_ID(CO_Table_Eq_Compensador_Reativo_Dmv, Integracao.BD_Falcon)

                    'Atualiza equipamento anterior para setar a nova situação e posição
                    'Update de Situacao Eq Compensador Reativo
                    Reg_Ok = Upd_Eq_Compensator_Reactive_Situation(Id_Eq_Compensator_Reactive_Old, 0, Id_Situation, IIf(Deactive, Id_Eq_Compensator_Reactive_Situation_In_Liquidated, Id_Eq_Compensator_Reactive_Situation_In_Reserve), IIf(Deactive, IIf(Id_Type_Reason_Movement = 6, Id_Eq_Compensator_Reactive_Position_Theft, Id_Eq_Compensator_Reactive_Position_Scrap), Id_Eq_Compensator_Reactive_Position_Warehouse), Date_value_Remove)

                    'Add Laudo
                    Add_Laudo(CO_Table_Eq_Compensador_Reativo_Dmv, Id_Dmv_Parent, Date_value_Remove, Id_Laudo_Almox, Ds_Laudo_Almox, Parecer, Validacao, {Id_Modelo_Old}, {Ds_Modelo_Old}, IIf(Id_Tipo_Eq_Movimento_Dmv = 3, 2, 1), 0, 0, 0, 0, 0, 0, Sg_Eq_Compensador_Reativo_Old, Validacao.Trim.Length > 0)

                    'Filtra Substituicao de Equipamento Eletrônico
                Case CO_Rule_Mov_Eq_Replace

                    'Atualiza os Detalhes
                    'Buscar Campo Id Proprietário do Eq Compensador Reativo
                    Id_Owner = Get_Value_Field_Table("`id_proprietario`", CO_View_Eq_Compensador_Reativo, "`id` = " & Id_Eq_Compensator_Reactive, 0, Integracao.BD_Falcon, False, False)

                    'Tipo movimento
                    Id_Tipo_Eq_Movimento = 1

                    'Buscar Campo Sigla Tipo movimento
                    Sg_Tipo_Eq_Movimento = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Tipo_Eq_Movimento, "", Integracao.BD_Falcon, False, False)

                    'Buscar Campo Descricao Tipo movimento
                    Ds_Tipo_Eq_Movimento = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id`= " & Id_Tipo_Eq_Movimento, "", Integracao.BD_Falcon, False, False)

                    ' Replace repeats the removal row for the outgoing item and reads its id. It
                    ' then writes the incoming row with id_parent set to that id and
                    ' Date_Value_Install as its date, so the two rows may carry different dates.
                    ' The outgoing item is updated with CO_Rule_Mov_Eq_Remove and gets its laudo
                    ' before the incoming item is updated with CO_Rule_Mov_Eq_Install. That last
                    ' call sits left of AndAlso, so it runs even when the first update returned
                    ' False, and the result is True only when both succeed.
                    If Id_Type_Reason_Movement = 6 Then
                        'Tipo movimento
                        Id_Tipo_Eq_Movimento_Dmv = 3
                    ElseIf Deactive Then
                        'Tipo movimento
                        Id_Tipo_Eq_Movimento_Dmv = 3
                    Else
                        'Tipo movimento
                        Id_Tipo_Eq_Movimento_Dmv = 2
                    End If

                    'Buscar Campo Sigla Tipo movimento
                    Sg_Tipo_Eq_Movimento_Dmv = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Tipo_Eq_Movimento_Dmv, "", Integracao.BD_Falcon, False, False)

                    'Buscar Campo Descricao Tipo movimento
                    Ds_Tipo_Eq_Movimento_Dmv = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id`= " & Id_Tipo_Eq_Movimento_Dmv, "", Integracao.BD_Falcon, False, False)

                    'Montagem do script SQL para Insert
                    Insert_Dmv = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Compensador_Reativo_Dmv.Replace("`", "") & "` " & _
                                        "SET  " & _
                                        " `dt_cadastro` = CURRENT_TIMESTAMP(), " & _
                                        "`id_eq_compensador_reativo` = " & Id_Eq_Compensator_Reactive_Old & ", " & _
                                        "`ds_eq_compensador_reativo` = '" & Set_String_MySql(Ds_Eq_Compensador_Reativo_Old, True) & "', " & _
                                        "`id_un_compensador_reativo` = " & Id_Un_Compensator_Reactive & ", " & _
                                        "`dt_movimento` = '" & Set_Date_MySql(Date_value_Remove, True) & "', " & _
                                        "`id_tipo_eq_movimento` = " & IIf(Id_Tipo_Eq_Movimento_Dmv > 0, Id_Tipo_Eq_Movimento_Dmv, "NULL") & ", " & _
                                        "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Eq_Movimento_Dmv, Sg_Tipo_Eq_Movimento_Dmv, True) & ", " & _
                                        "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Eq_Movimento_Dmv, Ds_Tipo_Eq_Movimento_Dmv, True) & ", " & _
                                        "`id_tipo_motivo_movimento` = " & IIf(Id_Type_Reason_Movement > 0, Id_Type_Reason_Movement, "NULL") & ", " & _
                                        "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sg_Old_Tipo_Motivo_Movimento, True) & ", " & _
                                        "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Ds_Old_Tipo_Motivo_Movimento, True) & ", " & _
                                        "`observacao` = '" & Set_String_MySql(Observation, True) & "'" & _
                                        ", `validacao` = '" & Set_String_MySql(Validacao, True) & "'" & _
                                        ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " & _
                                        "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Ds_Pat, False) & ", " & _
                                        "`id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") & ", " & _
                                        "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Modelo_Old, False) & ", " & _
                                        "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Ordem_Old, False) & ", " & _
                                        "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Ordem_Old, False) & ", " & _
                                        "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " & _
                                        "`id_os_fatd` = " & Id_Protocolo & ", " & _
                                        "`id_sub_os_fatd` = " & Id_Sub_Protocolo & ", " & _
                                        "`id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") & ", " & _
                                        "`sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sg_Regiao_Old, True) & ", " & _
                                        "`ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Ds_Regiao_Old, True) & ", " & _
                                        "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " & _
                                        "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Sit_Dmv, True) & ", " & _
                                        "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Sit_Dmv, True) & ", " & _
                                        "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " & _
                                        "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " & _
                                        "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " & _
                                        "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " & _
                                        "`id_situacao_eq_compensador_reativo` = " & IIf(Id_Situacao_Eq_Compensador_Reativo_Old > 0, Id_Situacao_Eq_Compensador_Reativo_Old, "NULL") & ", " & _
                                        "`sg_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situacao_Eq_Compensador_Reativo_Old, Sg_Situacao_Eq_Compensador_Reativo_Old, True) & ", " & _
                                        "`ds_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situacao_Eq_Compensador_Reativo_Old, Ds_Situacao_Eq_Compensador_Reativo_Old, True) & ", " & _
                                        "`id_posicao_eq_compensador_reativo` = " & IIf(Id_Posicao_Eq_Compensador_Reativo_Old > 0, Id_Posicao_Eq_Compensador_Reativo_Old, "NULL") & ", " & _
                                        "`sg_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Posicao_Eq_Compensador_Reativo_Old, Sg_Posicao_Eq_Compensador_Reativo_Old, True) & ", " & _
                                        "`ds_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Posicao_Eq_Compensador_Reativo_Old, Ds_Posicao_Eq_Compensador_Reativo_Old, True) & _
                                        IIf(Dt_Instalacao_Old.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Instalacao_Old, True) & "'", "") & _
                                         IIf(Dt_Retirado_Old.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Dt_Retirado_Old, True) & "'", "") & _
                                        ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) & _
                                        ", `padrao` = 0" & _
                                        ", `ativo` = 1" & _
                                        Set_User_Table_Name("", "")

                    'Executa o comando SQL
                    Clas_MySQL.Adodb_Connection.Execute(Insert_Dmv)

                    'Busca o Id do movimento inserido
                    Id_Dmv_Parent = Get_Last_Insert_ID(CO_Table_Eq_Compensador_Reativo_Dmv, Integracao.BD_Falcon)

                    'Montagem do script SQl INSERT na tabela Eq_Compensador_Reativo_Dmv do tipo movimento 2 para rastrear a substituição com outra data
                    Insert_Dmv = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Compensador_Reativo_Dmv.Replace("`", "") & "` " & _
                                        "SET  " & _
                                        " `dt_cadastro` = CURRENT_TIMESTAMP(), " & _
                                        "`id_parent` = " & Id_Dmv_Parent & ", " & _
                                        "`id_eq_compensador_reativo` = " & Id_Eq_Compensator_Reactive & ", " & _
                                        "`ds_eq_compensador_reativo` = '" & Set_String_MySql(Ds_Eq_Compensador_Reativo, True) & "', " & _
                                        "`id_un_compensador_reativo` = " & Id_Un_Compensator_Reactive & ", " & _
                                        "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Install, True) & "', " & _
                                        "`id_tipo_eq_movimento` = " & IIf(Id_Tipo_Eq_Movimento > 0, Id_Tipo_Eq_Movimento, "NULL") & ", " & _
                                        "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Eq_Movimento, Sg_Tipo_Eq_Movimento, True) & ", " & _
                                        "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Eq_Movimento, Ds_Tipo_Eq_Movimento, True) & ", " & _
                                        "`id_tipo_motivo_movimento` = " & IIf(Id_Type_Reason_Movement > 0, Id_Type_Reason_Movement, "NULL") & ", " & _
                                        "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sg_Old_Tipo_Motivo_Movimento, True) & ", " & _
                                        "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Ds_Old_Tipo_Motivo_Movimento, True) & ", " & _
                                        "`observacao` = '" & Set_String_MySql(Observation, True) & "'" & _
                                        ", `validacao` = '" & Set_String_MySql(Validacao, True) & "'" & _
                                        ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " & _
                                        "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Ds_Pat, False) & ", " & _
                                        "`id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & ", " & _
                                        "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Modelo, False) & ", " & _
                                        "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Ordem, False) & ", " & _
                                        "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Sub_Ordem, False) & ", " & _
                                         "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " & _
                                        "`id_os_fatd` = " & Id_Protocolo & ", " & _
                                        "`id_sub_os_fatd` = " & Id_Sub_Protocolo & ", " & _
                                        "`id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") & ", " & _
                                        "`sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sg_Regiao, True) & ", " & _
                                        "`ds_regiao` = " & Set_String_MySql_Id(Id_Region, Ds_Regiao, True) & ", " & _
                                        "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " & _
                                        "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Sit_Dmv, True) & ", " & _
                                        "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Sit_Dmv, True) & ", " & _
                                        "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " & _
                                        "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " & _
                                        "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " & _
                                        "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " & _
                                        "`id_situacao_eq_compensador_reativo` = " & IIf(Id_Situacao_Eq_Compensador_Reativo > 0, Id_Situacao_Eq_Compensador_Reativo, "NULL") & ", " & _
                                        "`sg_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situacao_Eq_Compensador_Reativo, Sg_Situacao_Eq_Compensador_Reativo, True) & ", " & _
                                        "`ds_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situacao_Eq_Compensador_Reativo, Ds_Situacao_Eq_Compensador_Reativo, True) & ", " & _
                                        "`id_posicao_eq_compensador_reativo` = " & IIf(Id_Posicao_Eq_Compensador_Reativo > 0, Id_Posicao_Eq_Compensador_Reativo, "NULL") & ", " & _
                                        "`sg_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Posicao_Eq_Compensador_Reativo, Sg_Posicao_Eq_Compensador_Reativo, True) & ", " & _
                                        "`ds_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Posicao_Eq_Compensador_Reativo, Ds_Posicao_Eq_Compensador_Reativo, True) & _
                                        IIf(Dt_Instalacao.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Instalacao, True) & "'", "") & _
                                         IIf(Dt_Retirado.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Dt_Retirado, True) & "'", "") & _
                                        ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) & _
                                        ", `padrao` = 0" & _
                                        ", `ativo` = 1" & _
                                        Set_User_Table_Name("", "")

                    'Executa o comando SQL
                    Clas_MySQL.Adodb_Connection.Execute(Insert_Dmv)

                    'Atualiza equipamento anterior para setar a nova situação e posição
                    'Update de Situacao Eq Compensador Reativo
                    Reg_Ok = Upd_Eq_Compensator_Reactive_Situation(Id_Eq_Compensator_Reactive_Old, 0, CO_Rule_Mov_Eq_Remove, IIf(Deactive, Id_Eq_Compensator_Reactive_Situation_In_Liquidated, Id_Eq_Compensator_Reactive_Situation_In_Reserve), IIf(Deactive, IIf(Id_Type_Reason_Movement = 6, Id_Eq_Compensator_Reactive_Position_Theft, Id_Eq_Compensator_Reactive_Position_Scrap), Id_Eq_Compensator_Reactive_Position_Warehouse), Date_value_Remove)

                    'Add Laudo
                    Add_Laudo(CO_Table_Eq_Compensador_Reativo_Dmv, Id_Dmv_Parent, Date_value_Remove, Id_Laudo_Almox, Ds_Laudo_Almox, Parecer, Validacao, {Id_Modelo_Old}, {Ds_Modelo_Old}, IIf(Id_Tipo_Eq_Movimento_Dmv = 3, 2, 1), 0, 0, 0, 0, 0, 0, Sg_Eq_Compensador_Reativo_Old, Validacao.Trim.Length > 0)

                    'Update de Situacao Eq Compensador Reativo
                    'Atualiza o equipamento N1 para setar a nova situacao 
                    Reg_Ok = Upd_Eq_Compensator_Reactive_Situation(Id_Eq_Compensator_Reactive, Id_Un_Compensator_Reactive, CO_Rule_Mov_Eq_Install, Id_Eq_Compensator_Reactive_Situation_In_Network, IIf(Id_Owner = 1, Id_Eq_Compensator_Reactive_Position_Network_Company, Id_Eq_Compensator_Reactive_Position_Network_Private), Date_Value_Install) AndAlso Reg_Ok

            End Select

            ' Reg_Ok reflects the situation updates of the branch taken: the single update for
            ' install or removal, and both updates for replacement. Add_Laudo's outcome does
            ' not change it unless it throws.
            Add_Eq_Compensator_Reactive_Dmv = Reg_Ok

        Catch ex As Exception
            ' Failures in any lookup, INSERT or helper call end up here, possibly after earlier
            ' statements of the same call have already run, such as the first row of a replace.
            ' When the ADODB connection holds provider errors, the last one is shown and ROLLBACK
            ' is sent. ROLLBACK can undo only work inside a transaction already open on this
            ' connection, as none is begun in this function. Other exceptions show ex.Message and
            ' send no ROLLBACK.
            With Clas_MySQL.Adodb_Connection
                ' Count is read from the connection's Errors collection, not from the exception,
                ' so the choice of message depends on whether ADODB recorded a provider error. The
                ' entry at index Count - 1, the last one, is the one shown.
                If .Errors.Count > 0 Then
                    'Mensagem de erro
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    'Volta tudo o que foi executado
                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
                Else
                    'Mensagem de erro
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If
            End With

            'Retorno
            Add_Eq_Compensator_Reactive_Dmv = False

        End Try

    End Function

End Module
