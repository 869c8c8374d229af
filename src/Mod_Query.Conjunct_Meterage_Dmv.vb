Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

#Region "Conjunto_Medição_Dmv"

    ''' <summary>Adiciona um novo registro ao conjunto de Medição</summary>
    Public Function Add_Conjunct_Meterage_Dmv(Id_Conjunct_Meterage As Double, Id_Conjunct_Meterage_Old As Double, _
                                              Id_Un_Consumer As Double, Date_Value_Install As Date, _
                                              Date_Value_Remove As Date, Id_Situation As String, _
                                              Id_Type_Reason_Movement As Long, Id_Type_Reason_Movement_old As Long, _
                                              Deactive As Boolean, Id_Region As Double, Id_Region_Old As Double, _
                                              Optional Observation As String = Nothing, _
                                              Optional Id_Sequencia_Os As Double = 0, _
                                              Optional Id_Protocolo As Double = 0, _
                                              Optional Id_Sub_Protocolo As Integer = 0, _
                                              Optional Id_Pat As Double = 0, _
                                              Optional Id_Pat_Det As Double = 0, _
                                              Optional Id_Pat_Det_Old As Double = 0, _
                                              Optional Id_Laudo_Almox As Double = 0, _
                                              Optional Ds_Laudo_Almox As String = "", _
                                              Optional Id_Saida_Almox As Double = 0, _
                                              Optional Ds_Saida_Almox As String = "", _
                                              Optional Validacao As String = "", _
                                              Optional Parecer As String = "" _
                                             ) As Boolean

        ' Res starts True, so an Id_Situation that matches none of the three rule constants writes
        ' nothing and still returns True.
        Dim Res As Boolean = True

        ' Sql_Command is rebuilt from scratch in each branch and executed before the next
        ' statement is built, so one variable serves all of a replacement's inserts in turn.
        Dim Sql_Command As String = String.Empty

        ' Id_Add_Conjunct_Meterage stays 0 for a plain install. Removal and replacement fill it
        ' from Get_Last_Insert_ID, and it then serves as the report's parent key; in a replacement
        ' it is also the install row's id_parent.
        Dim Id_Add_Conjunct_Meterage As Double = 0

        ' These lookups stay empty when the matching id is 0 or less, because the lookups below
        ' run only for positive ids.
        Dim Sg_Conjunct_Meterage As String = String.Empty
        ' Each Sg_/Ds_ pair in this block takes the `sigla` and `descricao` columns of one lookup
        ' row. The pair is written next to the matching id, so the history row carries the codes
        ' and descriptions read at the time of the movement.
        Dim Ds_Conjunct_Meterage As String = String.Empty

        ' The _Old pairs describe the outgoing set and are filled only inside the
        ' Id_Conjunct_Meterage_Old > 0 block. Only the removal inserts read them.
        Dim Sg_Conjunct_Meterage_Old As String = String.Empty
        Dim Ds_Conjunct_Meterage_Old As String = String.Empty

        ' The situation-type pair is shared by all three branches, because every insert writes
        ' Id_Type_Movement_Situation_Include with these same codes.
        Dim Sg_Type_Movement_Situation As String = String.Empty
        Dim Ds_Type_Movement_Situation As String = String.Empty

        ' The region of the incoming set is read from Id_Region and written only to install rows.
        Dim Sg_Region As String = String.Empty
        Dim Ds_Region As String = String.Empty

        ' The region of the outgoing set is read from Id_Region_Old and written only to removal
        ' rows.
        Dim Sg_Region_Old As String = String.Empty
        Dim Ds_Region_Old As String = String.Empty

        ' The serial number of the outgoing set is written to no row. Add_Laudo receives it as its
        ' serial argument.
        Dim Nr_Serial_Conjunct_Meterage As String = String.Empty

        ' Id_Type_Eq_Movement has no initializer, so it holds 0 until the install or replace
        ' branch sets it to 1. The removal branch never reads it.
        Dim Id_Type_Eq_Movement As Long
        Dim Sg_Type_Eq_Movement As String = String.Empty
        Dim Ds_Type_Eq_Movement As String = String.Empty

        ' Id_Type_Eq_Movement_Remove is 2 or 3 after the removal or replace branch decides it. It
        ' stays 0 in an install, which never reads it.
        Dim Id_Type_Eq_Movement_Remove As Long
        Dim Sg_Type_Eq_Movement_Remove As String = String.Empty
        Dim Ds_Type_Eq_Movement_Remove As String = String.Empty

        ' The reason codes for the incoming set are looked up only inside the Id_Conjunct_Meterage
        ' > 0 block. A call with set id 0 still writes Id_Type_Reason_Movement, but with empty
        ' code and description.
        Dim Sg_Type_Reason_Movement As String = String.Empty
        Dim Ds_Type_Reason_Movement As String = String.Empty

        ' The reason codes for the outgoing set come from Id_Type_Reason_Movement_old. The id goes
        ' to the removal row even when Id_Conjunct_Meterage_Old is 0, in which case these strings
        ' stay empty.
        Dim Sg_Type_Reason_Movement_old As String = String.Empty
        Dim Ds_Type_Reason_Movement_Old As String = String.Empty

        ' Both situation ids default to 0. A 0 id makes the insert write NULL for
        ' id_situacao_conjunto_medicao and passes 0 with an empty string to Set_String_MySql_Id
        ' for the code and description.
        Dim Id_Situation_Conjunct_Meterage As Double = 0
        Dim Id_Situation_Conjunct_Meterage_Old As Double = 0

        ' This is the code and description of the incoming set's situation, keyed by
        ' Id_Situation_Conjunct_Meterage. Install rows write them.
        Dim Sg_Conjunct_Meterage_Situation As String = String.Empty
        Dim Ds_Conjunct_Meterage_Situation As String = String.Empty

        ' This is the code and description of the outgoing set's situation, keyed by
        ' Id_Situation_Conjunct_Meterage_Old. Removal rows write them.
        Dim Sg_Conjunct_Meterage_Situation_Old As String = String.Empty
        Dim Ds_Conjunct_Meterage_Situation_Old As String = String.Empty

        ' Unassigned Date variables hold Date.MinValue, which is below the 1900 threshold used in
        ' the inserts, so their columns are left out of the row.
        Dim Ds_Conjunct_Meterage_Dt_Install_Old As Date
        ' These hold the dates already stored for the incoming set, not Date_Value_Install. They
        ' fill the install row's dt_instalacao and dt_retirado, while Date_Value_Install fills
        ' dt_movimento.
        Dim Ds_Conjunct_Meterage_Dt_Install As Date
        ' The outgoing set's stored dates go to the removal row's dt_instalacao and dt_retirado.
        ' Date_Value_Remove becomes that row's dt_movimento.
        Dim Ds_Conjunct_Meterage_Dt_Remove_Old As Date
        Dim Ds_Conjunct_Meterage_Dt_Remove As Date

        ' Despite the Sg_ prefix, Sg_Pat takes the `descricao` column of the PAT row, and the
        ' inserts write it to ds_pat.
        Dim Sg_Pat As String = String.Empty

        Dim Id_Colaborator As Double

        ' The model, order and sub-order variables come in pairs. The plain names come from the
        ' Id_Pat_Det row and go to install rows; the _Old names come from the Id_Pat_Det_Old row
        ' and go to removal rows.
        Dim Sg_Order_Model_Old As String = String.Empty
        Dim Sg_Order_Model As String = String.Empty

        ' Both order codes stay empty unless Id_Pat and the matching detail id are both positive.
        Dim Cod_Order_Old As String = String.Empty
        Dim Cod_Order As String = String.Empty

        ' The sub-order values follow the same rule as the order codes above.
        Dim Sub_Order_Old As String = String.Empty
        Dim Sub_Order As String = String.Empty

        ' When Id_Conjunct_Meterage_Old is 0, this stays 0 and Add_Laudo still receives a
        ' one-element array holding 0, not an empty array.
        Dim Id_Material_Almox As Double

        ' The material description goes to Add_Laudo in a one-element String array parallel to the
        ' material id array.
        Dim Ds_Material_Almox As String = String.Empty

        ' Lookups, inserts, status updates and the report all sit in this one Try. A throw at any
        ' step skips every later step, including later inserts, status updates and the report.
        Try

            ' Every row written here, whatever the movement, gets the situation type from
            ' Id_Type_Movement_Situation_Include. It is looked up once, outside the Select.
            Sg_Type_Movement_Situation = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Situacao_Dmv, "`id` = " & Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon, False, False)
            ' Code and description come from the same row through two separate calls with the same
            ' where clause. Every Sg/Ds pair in this function is read that way.
            Ds_Type_Movement_Situation = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Situacao_Dmv, "`id` = " & Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon, False, False)

            ' Data for the incoming set is read only when an id is given. Removal never uses it,
            ' so a removal call may pass 0 here.
            If Id_Conjunct_Meterage > 0 Then

                ' The code and description come from the CO_Table_Conjunto_Medicao table, while
                ' the situation id and dates below come from CO_View_Conjunto_Medicao. Both are
                ' keyed by the same set id.
                Sg_Conjunct_Meterage = Get_Value_Field_Table("`sigla`", CO_Table_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage, "", Integracao.BD_Falcon, False, False)
                Ds_Conjunct_Meterage = Get_Value_Field_Table("`descricao`", CO_Table_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage, "", Integracao.BD_Falcon, False, False)

                ' The reason is looked up with Id_Type_Reason_Movement as given. An id of 0 still
                ' runs the lookup with "`id` = 0".
                Sg_Type_Reason_Movement = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement, "", Integracao.BD_Falcon, False, False)
                Ds_Type_Reason_Movement = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement, "", Integracao.BD_Falcon, False, False)

                ' The region codes are read only when the set id is positive. Separately,
                ' id_regiao is written whenever Id_Region itself is positive.
                Sg_Region = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, "`id` = " & Id_Region, "", Integracao.BD_Falcon, False, False)
                Ds_Region = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, "`id` = " & Id_Region, "", Integracao.BD_Falcon, False, False)

                ' The situation is read before any status update in this function. The history row
                ' therefore records the set's situation as it was before this movement.
                Id_Situation_Conjunct_Meterage = Get_Value_Field_Table(CO_Column_Id_Situacao_Conjunto_Medicao, CO_View_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage, 0, Integracao.BD_Falcon, False, False)

                ' The situation id just read keys this lookup. If that id is 0, the lookup runs
                ' with "`id` = 0".
                Sg_Conjunct_Meterage_Situation = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Conjunto_Medicao, "`id` = " & Id_Situation_Conjunct_Meterage, "", Integracao.BD_Falcon, False, False)
                Ds_Conjunct_Meterage_Situation = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Conjunto_Medicao, "`id` = " & Id_Situation_Conjunct_Meterage, "", Integracao.BD_Falcon, False, False)

                ' Nothing assigned to a Date gives Date.MinValue. A missing date therefore fails
                ' the 1900 test in the insert, and the column is left out.
                Ds_Conjunct_Meterage_Dt_Install = Get_Value_Field_Table("`dt_instalacao`", CO_View_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage, Nothing, Integracao.BD_Falcon, False, False)
                ' The stored removal date of the incoming set lands in the install row's
                ' dt_retirado when it is after 1900.
                Ds_Conjunct_Meterage_Dt_Remove = Get_Value_Field_Table("`dt_retirado`", CO_View_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage, Nothing, Integracao.BD_Falcon, False, False)

            End If

            ' Data for the outgoing set, used by removal and by the first row of a replacement.
            ' The serial number and warehouse material read here feed only the inspection report.
            If Id_Conjunct_Meterage_Old > 0 Then

                ' The outgoing set's code, description and serial number come from the set table,
                ' keyed by Id_Conjunct_Meterage_Old.
                Sg_Conjunct_Meterage_Old = Get_Value_Field_Table("`sigla`", CO_Table_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage_Old, "", Integracao.BD_Falcon, False, False)
                Ds_Conjunct_Meterage_Old = Get_Value_Field_Table("`descricao`", CO_Table_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage_Old, "", Integracao.BD_Falcon, False, False)
                Nr_Serial_Conjunct_Meterage = Get_Value_Field_Table("`nr_serie`", CO_Table_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage_Old, "", Integracao.BD_Falcon, False, False)

                ' The old reason codes are read only inside this block. A removal with a positive
                ' old reason but set id 0 writes the reason id with empty strings.
                Sg_Type_Reason_Movement_old = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement_old, "", Integracao.BD_Falcon, False, False)
                Ds_Type_Reason_Movement_Old = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement_old, "", Integracao.BD_Falcon, False, False)

                ' The old region codes feed the removal row. id_regiao there is NULL when
                ' Id_Region_Old is 0 or less.
                Sg_Region_Old = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon, False, False)
                Ds_Region_Old = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon, False, False)

                ' The current situation of the outgoing set is read before
                ' Upd_Conjunct_Meterage_Situation changes it to retired or deactivated.
                Id_Situation_Conjunct_Meterage_Old = Get_Value_Field_Table(CO_Column_Id_Situacao_Conjunto_Medicao, CO_View_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage_Old, 0, Integracao.BD_Falcon, False, False)

                ' These codes describe the outgoing set's pre-movement situation and go only into
                ' the removal row.
                Sg_Conjunct_Meterage_Situation_Old = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Conjunto_Medicao, "`id` = " & Id_Situation_Conjunct_Meterage_Old, "", Integracao.BD_Falcon, False, False)
                Ds_Conjunct_Meterage_Situation_Old = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Conjunto_Medicao, "`id` = " & Id_Situation_Conjunct_Meterage_Old, "", Integracao.BD_Falcon, False, False)

                ' The stored dates of the outgoing set feed the removal row's date columns,
                ' subject to the same after-1900 test.
                Ds_Conjunct_Meterage_Dt_Install_Old = Get_Value_Field_Table("`dt_instalacao`", CO_View_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage_Old, Nothing, Integracao.BD_Falcon, False, False)
                Ds_Conjunct_Meterage_Dt_Remove_Old = Get_Value_Field_Table("`dt_retirado`", CO_View_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage_Old, Nothing, Integracao.BD_Falcon, False, False)

                Id_Colaborator = Get_Value_Field_Table("`id`", CO_Table_Colaborador, "`id_user` = " & Usuario.Id, 0, Integracao.BD_Falcon, False, False)

                ' Only one material per set is read. It is passed to Add_Laudo as a one-element
                ' array.
                Id_Material_Almox = Get_Value_Field_Table("`id_material_almox`", CO_View_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage_Old, 0, Integracao.BD_Falcon, False, False)
                ' The material description pairs with Id_Material_Almox. Both are read from the
                ' view row of the outgoing set.
                Ds_Material_Almox = Get_Value_Field_Table("`ds_material_almox`", CO_View_Conjunto_Medicao, "`id` = " & Id_Conjunct_Meterage_Old, "", Integracao.BD_Falcon, False, False)

            End If

            ' Work order details are read only when Id_Pat is positive. A positive Id_Pat_Det or
            ' Id_Pat_Det_Old with Id_Pat = 0 leaves model, order and sub-order empty.
            If Id_Pat > 0 Then

                ' The PAT description is read once and written to ds_pat in every row this call
                ' inserts.
                Sg_Pat = Get_Value_Field_Table("`descricao`", CO_Table_Pat, "`id` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                ' The new detail row is read only when Id_Pat_Det is positive. Otherwise the
                ' install row gets NULL for id_pat_det, with empty model, order and sub-order.
                If Id_Pat_Det > 0 Then

                    ' The detail table name is the PAT table name without backticks plus "_det".
                    ' The detail row must also belong to Id_Pat, or the lookup finds nothing.
                    Sg_Order_Model = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)
                    ' The order code comes from the same detail row as the model, through its own
                    ' call with an identical where clause.
                    Cod_Order = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)
                    ' The sub-order completes the three columns read from the new detail row.
                    Sub_Order = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                End If

                ' The old detail row is matched against the same Id_Pat as the new one. Both
                ' halves of a replacement must share one work order.
                If Id_Pat_Det_Old > 0 Then

                    ' The old detail row uses the same three lookups with Id_Pat_Det_Old. With
                    ' Id_Pat 9, Id_Pat_Det 3 and Id_Pat_Det_Old 2, the where clauses are "`id` = 3
                    ' AND `id_pat` = 9" and "`id` = 2 AND `id_pat` = 9".
                    Sg_Order_Model_Old = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)
                    ' The old order code feeds the removal row's ordem column.
                    Cod_Order_Old = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)
                    ' The old sub-order feeds the removal row's sub_ordem column.
                    Sub_Order_Old = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                End If
            End If

            ' Id_Situation is compared as a string against the rule constants. Install writes one
            ' row, removal writes one row plus a report, and replace writes both, linked by
            ' id_parent.
            Select Case Id_Situation

                ' An install uses the incoming set's data only and writes no report.
                ' Id_Add_Conjunct_Meterage stays 0 here.
                Case CO_Rule_Mov_Eq_Install

                    ' Install always records movement type id 1. The replacement's install row
                    ' uses the same id.
                    Id_Type_Eq_Movement = 1

                    ' The code and description for movement type 1 are looked up fresh on each
                    ' call, not cached.
                    Sg_Type_Eq_Movement = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Eq_Movement, "", Integracao.BD_Falcon, False, False)
                    ' In the insert below, each IIf evaluates both branches, so Set_Date_MySql
                    ' runs even for a date that fails the 1900 test and is then dropped. The test
                    ' is strict, so a date of exactly 1900-01-01 is also left out.
                    ' CDate("01/01/1900") gives 1 January 1900 under day-first or month-first
                    ' reading. IIf(Id_Pat > 0, Id_Pat, "NULL") yields an Object that concatenation
                    ' turns into text: Id_Pat 57 writes `id_pat` = 57, and Id_Pat 0 writes
                    ' `id_pat` = NULL. Set_User_Table_Name's text follows `ativo` = 1 with no
                    ' separator added.
                    Ds_Type_Eq_Movement = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Eq_Movement, "", Integracao.BD_Falcon, False, False)

                    ' The id and sg/ds columns of the set, consumer unit and movement reason are
                    ' written even when the id is 0. The optional ids (PAT, order, region, report,
                    ' exit, situation) become NULL when 0 or less. dt_instalacao and dt_retirado
                    ' are appended only for dates after 1900-01-01, so otherwise the column keeps
                    ' its table default. ctrl_par is 1 only when Validacao has non-blank text.
                    ' Validacao must not be Nothing, because .Trim would throw and the function
                    ' would return False.
                    Sql_Command = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Conjunto_Medicao_Dmv.Replace("`", "") & "` SET  " _
                    & " `dt_cadastro` = CURRENT_TIMESTAMP(), " _
                    & "`id_conjunto_medicao` = " & Id_Conjunct_Meterage & ", " _
                    & "`sg_conjunto_medicao` = " & Set_String_MySql_Id(Id_Conjunct_Meterage, Sg_Conjunct_Meterage, True) & ", " _
                    & "`ds_conjunto_medicao` = " & Set_String_MySql_Id(Id_Conjunct_Meterage, Ds_Conjunct_Meterage, True) & ", " _
                    & "`id_un_consumidor` = " & Id_Un_Consumer & ", " _
                    & "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Install, True) & "', " _
                    & "`id_tipo_eq_movimento` = " & Id_Type_Eq_Movement & ", " _
                    & "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Eq_Movement, Sg_Type_Eq_Movement, True) & ", " _
                    & "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Eq_Movement, Ds_Type_Eq_Movement, True) & ", " _
                    & "`id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement & ", " _
                    & "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sg_Type_Reason_Movement, True) & ", " _
                    & "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Ds_Type_Reason_Movement, True) & ", " _
                    & "`observacao` = '" & Set_String_MySql(Observation, True) & "', " _
                    & "`validacao` = '" & Set_String_MySql(Validacao, True) & "', " _
                    & "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " _
                    & "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Sg_Pat, False) & ", " _
                    & "`id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & ", " _
                    & "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Sg_Order_Model, False) & ", " _
                    & "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Cod_Order, False) & ", " _
                    & "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Sub_Order, False) & ", " _
                    & "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " _
                    & "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " _
                    & "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " _
                    & "`id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") & ", " _
                    & "`sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sg_Region, True) & ", " _
                    & "`ds_regiao` = " & Set_String_MySql_Id(Id_Region, Ds_Region, True) & ", " _
                    & "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " _
                    & "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Type_Movement_Situation, True) & ", " _
                    & "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Type_Movement_Situation, True) & ", " _
                    & "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " _
                    & "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " _
                    & "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " _
                    & "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " _
                    & "`id_situacao_conjunto_medicao` = " & IIf(Id_Situation_Conjunct_Meterage > 0, Id_Situation_Conjunct_Meterage, "NULL") & ", " _
                    & "`sg_situacao_conjunto_medicao` = " & Set_String_MySql_Id(Id_Situation_Conjunct_Meterage, Sg_Conjunct_Meterage_Situation, True) & ", " _
                    & "`ds_situacao_conjunto_medicao` = " & Set_String_MySql_Id(Id_Situation_Conjunct_Meterage, Ds_Conjunct_Meterage_Situation, True) _
                    & IIf(Ds_Conjunct_Meterage_Dt_Install.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Ds_Conjunct_Meterage_Dt_Install, True) & "'", "") _
                    & IIf(Ds_Conjunct_Meterage_Dt_Remove.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Ds_Conjunct_Meterage_Dt_Remove, True) & "'", "") _
                    & ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) _
                    & ", `padrao` = 0" _
                    & ", `ativo` = 1" _
                    & Set_User_Table_Name("", "")

                    ' The insert runs before the status update. That way the row keeps the
                    ' pre-movement situation read above.
                    Adodb_Connection.Execute(Sql_Command)

                    ' The incoming set is marked installed as of the install date. Only this
                    ' result reaches the caller for an install.
                    Res = Upd_Conjunct_Meterage_Situation(Id_Conjunct_Meterage, Id_Conjunct_Meterage_Situation_Installed, Date_Value_Install, 0)

                ' A removal writes one row for the outgoing set, updates that set's status and
                ' creates a report. Here the incoming set id is read only by the lookups above.
                Case CO_Rule_Mov_Eq_Remove

                    ' Removal uses movement type 3 when the old reason id is 6 or Deactive is set,
                    ' and type 2 otherwise. The same choice later picks the report type passed to
                    ' Add_Laudo.
                    If Id_Type_Reason_Movement_old = 6 OrElse Deactive Then

                        ' As a worked case, old reason 6 with Deactive False gives type 3, report
                        ' type argument 2 and status retired. Deactive True gives type 3, argument
                        ' 2 and status deactivated.
                        Id_Type_Eq_Movement_Remove = 3

                    Else

                        ' Any other reason with Deactive False, for example reason 4, gives type
                        ' 2, report type argument 1 and status retired.
                        Id_Type_Eq_Movement_Remove = 2

                    End If

                    ' The chosen type's code and description are looked up after the type is
                    ' decided. Type 2 and type 3 get their own code and description.
                    Sg_Type_Eq_Movement_Remove = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Eq_Movement_Remove, "", Integracao.BD_Falcon, False, False)
                    ' These strings go to sg_tipo_eq_movimento and ds_tipo_eq_movimento of the
                    ' removal row.
                    Ds_Type_Eq_Movement_Remove = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Eq_Movement_Remove, "", Integracao.BD_Falcon, False, False)

                    ' The removal row describes the outgoing set. It uses the remove date, old
                    ' reason, old region and old detail row, but the shared Id_Pat, order and
                    ' report fields.
                    Sql_Command = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Conjunto_Medicao_Dmv.Replace("`", "") & "` SET  " _
                    & " `dt_cadastro` = CURRENT_TIMESTAMP(), " _
                    & "`id_conjunto_medicao` = " & Id_Conjunct_Meterage_Old & ", " _
                    & "`sg_conjunto_medicao` = " & Set_String_MySql_Id(Id_Conjunct_Meterage_Old, Sg_Conjunct_Meterage_Old, True) & ", " _
                    & "`ds_conjunto_medicao` = " & Set_String_MySql_Id(Id_Conjunct_Meterage_Old, Ds_Conjunct_Meterage_Old, True) & ", " _
                    & "`id_un_consumidor` = " & Id_Un_Consumer & ", " _
                    & "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Remove, True) & "', " _
                    & "`id_tipo_eq_movimento` = " & Id_Type_Eq_Movement_Remove & ", " _
                    & "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Eq_Movement_Remove, Sg_Type_Eq_Movement_Remove, True) & ", " _
                    & "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Eq_Movement_Remove, Ds_Type_Eq_Movement_Remove, True) & ", " _
                    & "`id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement_old & ", " _
                    & "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement_old, Sg_Type_Reason_Movement_old, True) & ", " _
                    & "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement_old, Ds_Type_Reason_Movement_Old, True) & ", " _
                    & "`observacao` = '" & Set_String_MySql(Observation, True) & "', " _
                    & "`validacao` = '" & Set_String_MySql(Validacao, True) & "', " _
                    & "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " _
                    & "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Sg_Pat, False) & ", " _
                    & "`id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") & ", " _
                    & "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sg_Order_Model_Old, False) & ", " _
                    & "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Cod_Order_Old, False) & ", " _
                    & "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Order_Old, False) & ", " _
                    & "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " _
                    & "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " _
                    & "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " _
                    & "`id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") & ", " _
                    & "`sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sg_Region_Old, True) & ", " _
                    & "`ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Ds_Region_Old, True) & ", " _
                    & "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " _
                    & "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Type_Movement_Situation, True) & ", " _
                    & "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Type_Movement_Situation, True) & ", " _
                    & "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " _
                    & "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " _
                    & "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " _
                    & "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " _
                    & "`id_situacao_conjunto_medicao` = " & IIf(Id_Situation_Conjunct_Meterage_Old > 0, Id_Situation_Conjunct_Meterage_Old, "NULL") & ", " _
                    & "`sg_situacao_conjunto_medicao` = " & Set_String_MySql_Id(Id_Situation_Conjunct_Meterage_Old, Sg_Conjunct_Meterage_Situation_Old, True) & ", " _
                    & "`ds_situacao_conjunto_medicao` = " & Set_String_MySql_Id(Id_Situation_Conjunct_Meterage_Old, Ds_Conjunct_Meterage_Situation_Old, True) _
                    & IIf(Ds_Conjunct_Meterage_Dt_Install_Old.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Ds_Conjunct_Meterage_Dt_Install_Old, True) & "'", "") _
                    & IIf(Ds_Conjunct_Meterage_Dt_Remove_Old.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Ds_Conjunct_Meterage_Dt_Remove_Old, True) & "'", "") _
                    & ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) _
                    & ", `padrao` = 0" _
                    & ", `ativo` = 1" _
                    & Set_User_Table_Name("", "")

                    ' The removal row is written before the old set's status changes. The row
                    ' therefore records the situation id read earlier.
                    Adodb_Connection.Execute(Sql_Command)

                    ' The id must be read right after this insert, before any other insert on the
                    ' connection. Otherwise the report and the replacement's id_parent would point
                    ' at the wrong row.
                    Id_Add_Conjunct_Meterage = Get_Last_Insert_ID(CO_Table_Conjunto_Medicao_Dmv, Integracao.BD_Falcon)

                    ' The set's new status depends only on Deactive. A removal with old reason 6
                    ' but Deactive False is recorded as movement type 3, yet the set is marked
                    ' retired.
                    Res = Upd_Conjunct_Meterage_Situation(Id_Conjunct_Meterage_Old, IIf(Deactive, Id_Conjunct_Meterage_Situation_Deactive, Id_Conjunct_Meterage_Situation_Retired), Date_Value_Remove, 0)

                    ' The report is tied to the removal row just inserted. Its type argument is 2
                    ' for movement type 3 and 1 otherwise. The final flag is True when Validacao
                    ' has text. Add_Laudo's outcome is not folded into Res.
                    Add_Laudo(CO_Table_Conjunto_Medicao_Dmv, Id_Add_Conjunct_Meterage, Date_Value_Remove, Id_Laudo_Almox _
                                  , Ds_Laudo_Almox, Parecer, Validacao, New Double() {Id_Material_Almox}, New String() {Ds_Material_Almox} _
                                  , IIf(Id_Type_Eq_Movement_Remove = 3, 2, 1), 0, 0, 0, 0, 0, 0, Nr_Serial_Conjunct_Meterage _
                                  , Validacao.Trim.Length > 0)

                ' A replacement runs removal then install, in that order. The removal row's id
                ' must exist before the install row can reference it through id_parent.
                Case CO_Rule_Mov_Eq_Replace

                    ' The replacement sets the install type to 1 first. Its codes are looked up
                    ' now but used only in the final insert.
                    Id_Type_Eq_Movement = 1

                    ' These install-type codes stay unused until the install half, after the
                    ' removal, the status update and the report.
                    Sg_Type_Eq_Movement = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Eq_Movement, "", Integracao.BD_Falcon, False, False)
                    Ds_Type_Eq_Movement = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Eq_Movement, "", Integracao.BD_Falcon, False, False)

                    ' This is the same rule as in removal. Or evaluates both operands, but with
                    ' these operands the result matches OrElse.
                    If Id_Type_Reason_Movement_old = 6 Or Deactive Then

                        ' This branch gives the same outcomes as the removal branch: old reason 6
                        ' or Deactive gives type 3 and report argument 2.
                        Id_Type_Eq_Movement_Remove = 3

                    Else

                        ' Otherwise the type is 2 and Add_Laudo gets report argument 1.
                        Id_Type_Eq_Movement_Remove = 2

                    End If

                    ' The removal codes are looked up here, after the install-type codes and
                    ' before the removal insert that uses them.
                    Sg_Type_Eq_Movement_Remove = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Eq_Movement_Remove, "", Integracao.BD_Falcon, False, False)
                    ' The description completes the removal type pair for the first insert.
                    Ds_Type_Eq_Movement_Remove = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Eq_Movement_Remove, "", Integracao.BD_Falcon, False, False)

                    ' This insert is identical to the removal insert above. A change to the
                    ' removal row's columns must be made in both places.
                    Sql_Command = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Conjunto_Medicao_Dmv.Replace("`", "") & "` SET  " _
                    & " `dt_cadastro` = CURRENT_TIMESTAMP(), " _
                    & "`id_conjunto_medicao` = " & Id_Conjunct_Meterage_Old & ", " _
                    & "`sg_conjunto_medicao` = " & Set_String_MySql_Id(Id_Conjunct_Meterage_Old, Sg_Conjunct_Meterage_Old, True) & ", " _
                    & "`ds_conjunto_medicao` = " & Set_String_MySql_Id(Id_Conjunct_Meterage_Old, Ds_Conjunct_Meterage_Old, True) & ", " _
                    & "`id_un_consumidor` = " & Id_Un_Consumer & ", " _
                    & "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Remove, True) & "', " _
                    & "`id_tipo_eq_movimento` = " & Id_Type_Eq_Movement_Remove & ", " _
                    & "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Eq_Movement_Remove, Sg_Type_Eq_Movement_Remove, True) & ", " _
                    & "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Eq_Movement_Remove, Ds_Type_Eq_Movement_Remove, True) & ", " _
                    & "`id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement_old & ", " _
                    & "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement_old, Sg_Type_Reason_Movement_old, True) & ", " _
                    & "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement_old, Ds_Type_Reason_Movement_Old, True) & ", " _
                    & "`observacao` = '" & Set_String_MySql(Observation, True) & "', " _
                    & "`validacao` = '" & Set_String_MySql(Validacao, True) & "', " _
                    & "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " _
                    & "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Sg_Pat, False) & ", " _
                    & "`id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") & ", " _
                    & "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sg_Order_Model_Old, False) & ", " _
                    & "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Cod_Order_Old, False) & ", " _
                    & "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Order_Old, False) & ", " _
                    & "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " _
                    & "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " _
                    & "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " _
                    & "`id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") & ", " _
                    & "`sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sg_Region_Old, True) & ", " _
                    & "`ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Ds_Region_Old, True) & ", " _
                    & "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " _
                    & "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Type_Movement_Situation, True) & ", " _
                    & "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Type_Movement_Situation, True) & ", " _
                    & "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " _
                    & "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " _
                    & "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " _
                    & "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " _
                    & "`id_situacao_conjunto_medicao` = " & IIf(Id_Situation_Conjunct_Meterage_Old > 0, Id_Situation_Conjunct_Meterage_Old, "NULL") & ", " _
                    & "`sg_situacao_conjunto_medicao` = " & Set_String_MySql_Id(Id_Situation_Conjunct_Meterage_Old, Sg_Conjunct_Meterage_Situation_Old, True) & ", " _
                    & "`ds_situacao_conjunto_medicao` = " & Set_String_MySql_Id(Id_Situation_Conjunct_Meterage_Old, Ds_Conjunct_Meterage_Situation_Old, True) _
                    & IIf(Ds_Conjunct_Meterage_Dt_Install_Old.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Ds_Conjunct_Meterage_Dt_Install_Old, True) & "'", "") _
                    & IIf(Ds_Conjunct_Meterage_Dt_Remove_Old.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Ds_Conjunct_Meterage_Dt_Remove_Old, True) & "'", "") _
                    & ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) _
                    & ", `padrao` = 0" _
                    & ", `ativo` = 1" _
                    & Set_User_Table_Name("", "")

                    ' The removal half goes first. If it throws, no install row, status change or
                    ' report follows.
                    Adodb_Connection.Execute(Sql_Command)

                    ' This must stay directly after the removal insert. The install insert below
                    ' would otherwise change the last insert id.
                    Id_Add_Conjunct_Meterage = Get_Last_Insert_ID(CO_Table_Conjunto_Medicao_Dmv, Integracao.BD_Falcon)

                    ' The value returned for a replacement reflects both sets' status updates.
                    Res = Upd_Conjunct_Meterage_Situation(Id_Conjunct_Meterage_Old, IIf(Deactive, Id_Conjunct_Meterage_Situation_Deactive, Id_Conjunct_Meterage_Situation_Retired), Date_Value_Remove, 0)

                    ' The replacement's report is created before the install row exists. It refers
                    ' only to the removal row's id.
                    Add_Laudo(CO_Table_Conjunto_Medicao_Dmv, Id_Add_Conjunct_Meterage, Date_Value_Remove, Id_Laudo_Almox _
                                  , Ds_Laudo_Almox, Parecer, Validacao, New Double() {Id_Material_Almox}, New String() {Ds_Material_Almox} _
                                  , IIf(Id_Type_Eq_Movement_Remove = 3, 2, 1), 0, 0, 0, 0, 0, 0, Nr_Serial_Conjunct_Meterage _
                                  , Validacao.Trim.Length > 0)

                    ' The install half of the replacement links back to the removal row through
                    ' id_parent. Apart from that column it matches the plain install insert.
                    Sql_Command = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Conjunto_Medicao_Dmv.Replace("`", "") & "` SET  " _
                    & " `dt_cadastro` = CURRENT_TIMESTAMP(), " _
                    & "`id_parent` = " & Id_Add_Conjunct_Meterage & ", " _
                    & "`id_conjunto_medicao` = " & Id_Conjunct_Meterage & ", " _
                    & "`sg_conjunto_medicao` = " & Set_String_MySql_Id(Id_Conjunct_Meterage, Sg_Conjunct_Meterage, True) & ", " _
                    & "`ds_conjunto_medicao` = " & Set_String_MySql_Id(Id_Conjunct_Meterage, Ds_Conjunct_Meterage, True) & ", " _
                    & "`id_un_consumidor` = " & Id_Un_Consumer & ", " _
                    & "`dt_movimento` = '" & Set_Date_MySql(Date_Value_Install, True) & "', " _
                    & "`id_tipo_eq_movimento` = " & Id_Type_Eq_Movement & ", " _
                    & "`sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Eq_Movement, Sg_Type_Eq_Movement, True) & ", " _
                    & "`ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Eq_Movement, Ds_Type_Eq_Movement, True) & ", " _
                    & "`id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement & ", " _
                    & "`sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sg_Type_Reason_Movement, True) & ", " _
                    & "`ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Ds_Type_Reason_Movement, True) & ", " _
                    & "`observacao` = '" & Set_String_MySql(Observation, True) & "', " _
                    & "`validacao` = '" & Set_String_MySql(Validacao, True) & "', " _
                    & "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " _
                    & "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Sg_Pat, False) & ", " _
                    & "`id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & ", " _
                    & "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Sg_Order_Model, False) & ", " _
                    & "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Cod_Order, False) & ", " _
                    & "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Sub_Order, False) & ", " _
                    & "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " _
                    & "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " _
                    & "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " _
                    & "`id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") & ", " _
                    & "`sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sg_Region, True) & ", " _
                    & "`ds_regiao` = " & Set_String_MySql_Id(Id_Region, Ds_Region, True) & ", " _
                    & "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " _
                    & "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Type_Movement_Situation, True) & ", " _
                    & "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Type_Movement_Situation, True) & ", " _
                    & "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " _
                    & "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " _
                    & "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " _
                    & "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " _
                    & "`id_situacao_conjunto_medicao` = " & IIf(Id_Situation_Conjunct_Meterage > 0, Id_Situation_Conjunct_Meterage, "NULL") & ", " _
                    & "`sg_situacao_conjunto_medicao` = " & Set_String_MySql_Id(Id_Situation_Conjunct_Meterage, Sg_Conjunct_Meterage_Situation, True) & ", " _
                    & "`ds_situacao_conjunto_medicao` = " & Set_String_MySql_Id(Id_Situation_Conjunct_Meterage, Ds_Conjunct_Meterage_Situation, True) _
                    & IIf(Ds_Conjunct_Meterage_Dt_Install.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(Ds_Conjunct_Meterage_Dt_Install, True) & "'", "") _
                    & IIf(Ds_Conjunct_Meterage_Dt_Remove.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(Ds_Conjunct_Meterage_Dt_Remove, True) & "'", "") _
                    & ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) _
                    & ", `padrao` = 0" _
                    & ", `ativo` = 1" _
                    & Set_User_Table_Name("", "")

                    ' The install row is the last insert of a replacement. If it throws, the
                    ' removal row, the old set's status and the report already exist.
                    Adodb_Connection.Execute(Sql_Command)

                    ' The new status call sits left of AndAlso, so it always runs, and the result
                    ' is True only if both updates returned True. For example, removal False and
                    ' install True gives False.
                    Res = Upd_Conjunct_Meterage_Situation(Id_Conjunct_Meterage, Id_Conjunct_Meterage_Situation_Installed, Date_Value_Install, 0) AndAlso Res

            End Select

            ' An install returns its single status result, a removal returns the old set's status
            ' result, and a replacement returns the combined result. An unmatched Id_Situation
            ' returns True.
            Return Res

        Catch ex As Exception

            ' The error text comes from the last ADODB error when any exist, and from the
            ' exception otherwise. ROLLBACK undoes work only if a transaction is open on this
            ' connection. Rows inserted before the failure otherwise remain.
            If Adodb_Connection.Errors.Count > 0 Then

                ' The message takes the last entry of the ADODB Errors collection. With three
                ' errors, Item(2) is shown.
                MessageBox.Show("Erro: " & Adodb_Connection.Errors.Item(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                ' ROLLBACK is issued only on this branch. An exception with no ADODB errors shows
                ' ex.Message and sends no ROLLBACK.
                Adodb_Connection.Execute("ROLLBACK")

            Else

                ' This path covers failures such as conversion errors or a Nothing Validacao,
                ' where the connection recorded no error.
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            ' Every exception, including a failed insert, lookup or report, ends as False after
            ' the message box. The caller gets no exception.
            Return False

        End Try

    End Function

#End Region


End Module
