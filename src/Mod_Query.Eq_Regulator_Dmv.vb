' Records a regulator equipment movement (installation, removal or replacement) as rows in the DMV
' table and then updates the equipment's situation and position. Add_Eq_Regulator_Dmv first reads,
' through Get_Value_Field_Table, the codes and descriptions for the new equipment, the old
' equipment, the region, the reason and the optional pat record. It then branches on Id_Situation,
' and each branch copies those texts into the inserted rows next to their ids, so a row keeps the
' labels it had when it was written. A replacement writes the old equipment's row first and then
' the new one, which points back to it through id_parent. Every statement runs on the shared
' Clas_MySQL.Adodb_Connection against the Integracao.BD_Falcon schema. Any exception is shown in a
' message box and turned into False.
Imports System.Data.Odbc
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main


Partial Public Module Mod_Query

#Region "Query's Table Eq Regulador"

#Region "Functions"

#Region "Funções com tabela eq_regulador_dmv insert"

    ''' <summary>
    ''' Função que Adiciona uma nova DMV e retorna True or False
    ''' </summary>
    Public Function Add_Eq_Regulator_Dmv(Id_Eq_Regulator As Double, Id_Eq_Regulator_Old As Double, Id_Un_Regulator As Double, Date_Value_Install As Date,
                                         Date_value_Remove As Date, Id_Situation As String, Id_Type_Reason_Movement As Long, Id_Type_Reason_Movement_old As Long,
                                         Deactive As Boolean, Id_Region As Double, Id_Region_Old As Double, Optional Observation As String = Nothing,
                                         Optional Id_Sequencia_Os As Double = 0, Optional Id_Protocolo As Double = 0, Optional Id_Sub_Protocolo As Integer = 0,
                                         Optional ByVal Id_Pat As Double = 0, Optional Id_Pat_Det As Double = 0, Optional Id_Pat_Det_Old As Double = 0,
                                         Optional Id_Laudo_Almox As Double = 0, Optional Ds_Laudo_Almox As String = "",
                                         Optional Id_Saida_Almox As Double = 0, Optional Ds_Saida_Almox As String = "",
                                         Optional Validacao As String = "", Optional Parecer As String = "") As Boolean

        ' Res starts True, so an Id_Situation matching none of the cases returns True without
        ' writing anything.
        Dim Id As Double = 0, Res As Boolean = True, Qr As String = String.Empty
        'variaveis eqr
        Dim Number_Eq As String = String.Empty, Desc_Eq As String = String.Empty
        'variavies regiao
        Dim Sigla_Region As String = String.Empty, Desc_Region As String = String.Empty
        'variaveis situacao eq reg
        Dim Id_Sit_Eq As Double = 0, Sigla_Sit_Eq As String = String.Empty, Desc_Sit_Eq As String = String.Empty
        'variaveis posicao eq reg
        Dim Id_Pos_Eq As Double = 0, Sigla_Pos_Eq As String = String.Empty, Desc_Pos_Eq As String = String.Empty
        'variaveis campos de controle
        Dim Date_Value_Install_Eq As DateTime = Nothing, Date_Value_Remove_Eq As DateTime = Nothing
        'variaveis tipo de situacao
        Dim Sigla_Na_Situacao_Inclusao_Eq As String = String.Empty, Desc_Na_Situacao_Inclusao_Eq As String = String.Empty
        'variaveis regiao old
        Dim Sigla_Region_Old As String = String.Empty, Desc_Region_Old As String = String.Empty
        'variaveis eqr old
        Dim Number_Eq_Old As String = String.Empty, Desc_Eq_Old As String = String.Empty
        'variaveis situacao eq reg old
        Dim Id_Sit_Eq_Old As Double = 0, Sigla_Sit_Eq_Old As String = String.Empty, Desc_Sit_Eq_Old As String = String.Empty
        'variaveis posicao eq reg
        Dim Id_Pos_Eq_Old As Double = 0, Sigla_Pos_Eq_Old As String = String.Empty, Desc_Pos_Eq_Old As String = String.Empty
        'variaveis campos de controle
        Dim Date_Value_Install_Eq_Old As DateTime = Nothing, Date_Value_Remove_Eq_Old As DateTime = Nothing
        'ficha pat promax
        Dim Desc_Pat As String = String.Empty, Pat_Det_Modelo As String = String.Empty, Pat_Det_Ordem As String = String.Empty
        ' Texts of the pat detail line for the new equipment's row. They are filled only when both
        ' Id_Pat and Id_Pat_Det are positive.
        Dim Pat_Det_Sub_Ordem As String = String.Empty, Pat_Det_Modelo_Old As String = String.Empty
        ' Texts of the pat detail line for the old equipment's row. They are filled only when both
        ' Id_Pat and Id_Pat_Det_Old are positive.
        Dim Pat_Det_Ordem_Old As String = String.Empty, Pat_Det_Sub_Ordem_Old As String = String.Empty
        'sigla e descricao
        Dim Id_Proprietario As Long = 0, Id_Type_Movement_Eq_Base As Long = 0
        ' Codes and descriptions for movement type ids. The base pair goes with the fixed id 1,
        ' used for installation rows, and the Dmv pair below goes with the 2 or 3 chosen for
        ' removal rows.
        Dim Sigla_Type_Movment_Eq_Base As String = String.Empty, Desc_Type_Movment_Eq_Base As String = String.Empty
        Dim Id_Type_Movement_Eq_Dmv As Long = 0, Sigla_Type_Movment_Eq_Dmv As String = String.Empty, Desc_Type_Movment_Eq_Dmv As String = String.Empty
        ' Reason code and description. The new pair is written into every inserted row.
        Dim Sigla_Type_Reason_Movement As String = String.Empty, Desc_Type_Reason_Movement As String = String.Empty
        Dim Sigla_Type_Reason_Movement_Old As String = String.Empty, Desc_Type_Reason_Movement_Old As String = String.Empty
        ' Material id and description of the equipment being taken out. They are passed to
        ' Add_Laudo as one-element arrays and are loaded only when Id_Eq_Regulator_Old is
        ' positive.
        Dim Id_User As Double = 0, Id_Material_Almox_Remove_Eq As Double = 0, Ds_Material_Almox_Remove_Eq As String = String.Empty

        ' All lookups, inserts and status updates run inside this Try, so a failure at any step
        ' skips the remaining steps and goes to the Catch, which returns False.
        Try

            ' Every call runs these lookups whatever Id_Situation is, and every inserted row
            ' writes the same Id_Type_Movement_Situation_Include with its code and description.
            Sigla_Na_Situacao_Inclusao_Eq = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Situacao_Dmv, "`id` = " & Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon)
            ' Each Get_Value_Field_Table call takes a column, a table, a WHERE clause, a default
            ' value and a schema. The default ("" here) is what the variable gets when nothing is
            ' found.
            Desc_Na_Situacao_Inclusao_Eq = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Situacao_Dmv, "`id` = " & Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon)
            ' Every row inserted below, including removal rows, takes its reason code and
            ' description from these variables.
            Sigla_Type_Reason_Movement = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement, "", Integracao.BD_Falcon)
            ' The id is concatenated straight into the WHERE text. For example, reason 4 gives
            ' "`id` = 4". When the id is 0 the lookup falls back to "", and the insert then writes
            ' NULL for the id column.
            Desc_Type_Reason_Movement = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement, "", Integracao.BD_Falcon)
            'pega os campos de novo eqr
            If Id_Eq_Regulator > 0 Then
                ' New equipment data is read only when Id_Eq_Regulator is positive. A pure removal
                ' can pass 0 here and leave all of these values empty.
                Number_Eq = Get_Value_Field_Table("`nr_serie`", CO_Table_Eq_Regulador, "`id` = " & Id_Eq_Regulator, "", Integracao.BD_Falcon)
                ' The description read here is later written into ds_eq_regulador of the
                ' installation row.
                Desc_Eq = Get_Value_Field_Table("`descricao`", CO_Table_Eq_Regulador, "`id` = " & Id_Eq_Regulator, "", Integracao.BD_Falcon)
                ' The region is taken from the Id_Region argument, not from the equipment's own
                ' record. The caller therefore decides which region the new row is filed under.
                Sigla_Region = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, "`id` = " & Id_Region, "", Integracao.BD_Falcon)
                ' If Id_Region is 0 this finds nothing and keeps "". The insert then writes NULL
                ' for id_regiao, and the text columns are built from an empty description.
                Desc_Region = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, "`id` = " & Id_Region, "", Integracao.BD_Falcon)
                'situacao
                Id_Sit_Eq = Get_Value_Field_Table(CO_Column_Id_Situacao_Eq_Regulador, CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator, 0, Integracao.BD_Falcon)
                ' Situation is a two-step lookup. The situation id comes from the equipment view,
                ' and its code and description come from the situation table. If the view gives 0,
                ' the code and description stay "".
                Sigla_Sit_Eq = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Regulador, "`id` = " & Id_Sit_Eq, "", Integracao.BD_Falcon)
                ' These values capture the equipment's situation before this call changes it,
                ' because Upd_Eq_Regulator_Situation runs only after the inserts.
                Desc_Sit_Eq = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Regulador, "`id` = " & Id_Sit_Eq, "", Integracao.BD_Falcon)
                'posicao
                Id_Pos_Eq = Get_Value_Field_Table(CO_Column_Id_Posicao_Eq_Regulador, CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator, 0, Integracao.BD_Falcon)
                ' Position follows the same two steps as situation: the id comes from the view,
                ' and the code and description come from the position table.
                Sigla_Pos_Eq = Get_Value_Field_Table("`sigla`", CO_Table_Posicao_Eq_Regulador, "`id` = " & Id_Pos_Eq, "", Integracao.BD_Falcon)
                ' As with situation, this is the position before the update, so the DMV row
                ' records the state the equipment was in when the movement was entered.
                Desc_Pos_Eq = Get_Value_Field_Table("`descricao`", CO_Table_Posicao_Eq_Regulador, "`id` = " & Id_Pos_Eq, "", Integracao.BD_Falcon)
                'campos de controle
                Date_Value_Install_Eq = Get_Value_Field_Table("`dt_instalacao`", CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator, Nothing, Integracao.BD_Falcon)
                ' The default Nothing gives DateTime.MinValue (0001-01-01). The insert then leaves
                ' that date out, because it writes only dates after 1900-01-01.
                Date_Value_Remove_Eq = Get_Value_Field_Table("`dt_retirado`", CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator, Nothing, Integracao.BD_Falcon)
            End If
            'pego os dados do eqr matriz
            If Id_Eq_Regulator_Old > 0 Then
                ' Old equipment data is loaded only when Id_Eq_Regulator_Old is positive. The
                ' removal and replacement branches read these variables, so without an old id
                ' their rows carry empty texts and NULL ids.
                Number_Eq_Old = Get_Value_Field_Table("`nr_serie`", CO_Table_Eq_Regulador, "`id` = " & Id_Eq_Regulator_Old, "", Integracao.BD_Falcon)
                Desc_Eq_Old = Get_Value_Field_Table("`descricao`", CO_Table_Eq_Regulador, "`id` = " & Id_Eq_Regulator_Old, "", Integracao.BD_Falcon)
                Sigla_Type_Reason_Movement_Old = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement_old, "", Integracao.BD_Falcon)
                Desc_Type_Reason_Movement_Old = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Reason_Movement_old, "", Integracao.BD_Falcon)
                ' Like the new region, the old region comes from the Id_Region_Old argument, and
                ' the removal row is filed under it.
                Sigla_Region_Old = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon)
                Desc_Region_Old = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon)
                'situacao
                Id_Sit_Eq_Old = Get_Value_Field_Table(CO_Column_Id_Situacao_Eq_Regulador, CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator_Old, 0, Integracao.BD_Falcon)
                ' Old situation code and description, resolved from the situation id read from the
                ' view just above.
                Sigla_Sit_Eq_Old = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Regulador, "`id` = " & Id_Sit_Eq_Old, "", Integracao.BD_Falcon)
                ' These values snapshot the old equipment before the update, which moves it to the
                ' reserve or liquidated situation.
                Desc_Sit_Eq_Old = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Regulador, "`id` = " & Id_Sit_Eq_Old, "", Integracao.BD_Falcon)
                'posicao
                Id_Pos_Eq_Old = Get_Value_Field_Table(CO_Column_Id_Posicao_Eq_Regulador, CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator_Old, 0, Integracao.BD_Falcon)
                ' Old position code and description, looked up from the position id read from the
                ' view.
                Sigla_Pos_Eq_Old = Get_Value_Field_Table("`sigla`", CO_Table_Posicao_Eq_Regulador, "`id` = " & Id_Pos_Eq_Old, "", Integracao.BD_Falcon)
                ' If the view returned 0 for the position, both texts stay "", and
                ' id_posicao_eq_regulador is written as NULL.
                Desc_Pos_Eq_Old = Get_Value_Field_Table("`descricao`", CO_Table_Posicao_Eq_Regulador, "`id` = " & Id_Pos_Eq_Old, "", Integracao.BD_Falcon)
                'campos de controle
                Date_Value_Install_Eq_Old = Get_Value_Field_Table("`dt_instalacao`", CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator_Old, Nothing, Integracao.BD_Falcon)
                ' The old equipment's install and removal dates are copied into its removal row
                ' when they are after 1900-01-01. Otherwise those columns are left out of the
                ' statement.
                Date_Value_Remove_Eq_Old = Get_Value_Field_Table("`dt_retirado`", CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator_Old, Nothing, Integracao.BD_Falcon)
                'pega novos campos
                Id_User = Get_Value_Field_Table("`id`", CO_Table_Colaborador, "`id_user` = " & Usuario.Id, 0, Integracao.BD_Falcon)
                ' The material id is taken from the view row of the old equipment and is later
                ' handed to Add_Laudo for the removal report.
                Id_Material_Almox_Remove_Eq = Get_Value_Field_Table("`id_material_almox`", CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator_Old, 0, Integracao.BD_Falcon)
                ' The material description goes into Add_Laudo as the matching one-element array.
                Ds_Material_Almox_Remove_Eq = Get_Value_Field_Table("`ds_material_almox`", CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator_Old, "", Integracao.BD_Falcon)


            End If


            'pego os campos da ficha pat
            If Id_Pat > 0 Then

                ' The pat description is loaded only for a positive Id_Pat. With Id_Pat 0, id_pat
                ' is written as NULL, and no detail data is read even when a detail id was given.
                Desc_Pat = Get_Value_Field_Table("`descricao`", CO_Table_Pat, "`id` = " & Id_Pat, "", Integracao.BD_Falcon)

                ' The detail texts belong to the new equipment's row.
                If Id_Pat_Det > 0 Then

                    ' The detail table name is the pat table name with backticks removed plus
                    ' "_det". For example, a CO_Table_Pat of "`pat`" would give pat_det. The WHERE
                    ' clause also requires id_pat to match, so a detail from another pat finds
                    ' nothing.
                    Pat_Det_Modelo = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon)
                    ' Same detail row as above, this time reading the order code column.
                    Pat_Det_Ordem = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon)
                    ' Same detail row again, reading the sub-order column. The three values are
                    ' written as modelo, ordem and sub_ordem.
                    Pat_Det_Sub_Ordem = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon)

                End If

                ' The old equipment's detail line is looked up under the same Id_Pat as the new
                ' one. The two detail ids are expected to belong to one pat record.
                If Id_Pat_Det_Old > 0 Then

                    ' The model for the old detail line, written into the removal row's modelo
                    ' column.
                    Pat_Det_Modelo_Old = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon)
                    ' The order code for the old detail line.
                    Pat_Det_Ordem_Old = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon)
                    ' The sub-order for the old detail line. All three old values stay "" when
                    ' Id_Pat_Det_Old is 0.
                    Pat_Det_Sub_Ordem_Old = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon)

                End If

            End If

            ' Id_Situation is a string and is compared with the rule constants. A value matching
            ' no Case leaves Res True, and no row is written, even though all the lookups above
            ' have already run.
            Select Case Id_Situation

                ' Installation writes one row for the new equipment and then marks it in the
                ' network situation.
                Case CO_Rule_Mov_Eq_Install

                    'pego os campos proprietrio por Type_Eq_Regulator e Type_Movment_Eq
                    Id_Proprietario = Get_Value_Field_Table("`id_proprietario`", CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator, 0, Integracao.BD_Falcon)
                    ' The installation movement type is fixed at 1, so the IIf in the insert
                    ' always writes 1 rather than NULL.
                    Id_Type_Movement_Eq_Base = 1

                    'abro o DMV ao movimento base
                    Sigla_Type_Movment_Eq_Base = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Movement_Eq_Base, "", Integracao.BD_Falcon)
                    ' The code and description for movement type 1 are read here and written with
                    ' that id into sg_ and ds_tipo_eq_movimento.
                    Desc_Type_Movment_Eq_Base = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id`= " & Id_Type_Movement_Eq_Base, "", Integracao.BD_Falcon)

                    ' The table and schema names have their backticks stripped and are then quoted
                    ' again, so a constant given with or without backticks gives the same
                    ' statement. The statement uses MySQL's INSERT ... SET form, and
                    ' Set_User_Table_Name adds its own text at the end.
                    Qr = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & CO_Table_Eq_Regulador_Dmv.Replace("`", "") & "`" &
                         " SET  " &
                         "`dt_cadastro` = CURRENT_TIMESTAMP()" &
                         ", `id_eq_regulador` = " & Id_Eq_Regulator &
                         ", `ds_eq_regulador` = '" & Set_String_MySql(Desc_Eq, True) & "'" &
                         ", `id_un_regulador` = " & Id_Un_Regulator &
                         ", `dt_movimento` = '" & Set_Date_MySql(Date_Value_Install, True) & "'" &
                         ", `id_tipo_eq_movimento` = " & IIf(Id_Type_Movement_Eq_Base > 0, Id_Type_Movement_Eq_Base, "NULL") &
                         ", `sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Movement_Eq_Base, Sigla_Type_Movment_Eq_Base, True) &
                         ", `ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Movement_Eq_Base, Desc_Type_Movment_Eq_Base, True) &
                         ", `id_tipo_motivo_movimento` = " & IIf(Id_Type_Reason_Movement > 0, Id_Type_Reason_Movement, "NULL") &
                         ", `sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sigla_Type_Reason_Movement, True) &
                         ", `ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Desc_Type_Reason_Movement, True) &
                         ", `observacao` = " & "'" & Set_String_MySql(Observation, True) & "'" &
                         ", `validacao` = " & "'" & Set_String_MySql(Validacao, True) & "'" &
                         ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") &
                         ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, Desc_Pat, False) &
                         ", `id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") &
                         ", `modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Pat_Det_Modelo, False) &
                         ", `ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Pat_Det_Ordem, False) &
                         ", `sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Pat_Det_Sub_Ordem, False) &
                         ", `id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") &
                         ", `id_os_fatd` = " & Id_Protocolo &
                         ", `id_sub_os_fatd` = " & Id_Sub_Protocolo &
                         ", `id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") &
                         ", `sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sigla_Region, True) &
                         ", `ds_regiao` = " & Set_String_MySql_Id(Id_Region, Desc_Region, True) &
                         ", `id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") &
                         ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sigla_Na_Situacao_Inclusao_Eq, True) &
                         ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Desc_Na_Situacao_Inclusao_Eq, True) &
                         ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") &
                         ", `ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) &
                         ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") &
                         ", `ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) &
                         ", `id_situacao_eq_regulador` = " & IIf(Id_Sit_Eq > 0, Id_Sit_Eq, "NULL") &
                         ", `sg_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Sit_Eq, Sigla_Sit_Eq, True) &
                         ", `ds_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Sit_Eq, Desc_Sit_Eq, True) &
                         ", `id_posicao_eq_regulador` = " & IIf(Id_Pos_Eq > 0, Id_Pos_Eq, "NULL") &
                         ", `sg_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Pos_Eq, Sigla_Pos_Eq, True) &
                         ", `ds_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Pos_Eq, Desc_Pos_Eq, True) &
                         IIf(Date_Value_Install_Eq.Date > CDate("01/01/1900"), ", `dt_instalacao` = " & "'" & Set_Date_MySql(Date_Value_Install_Eq, True) & "'", "") &
                         IIf(Date_Value_Remove_Eq.Date > CDate("01/01/1900"), ", `dt_retirado` = " & "'" & Set_Date_MySql(Date_Value_Remove_Eq, True) & "'", "") &
                         ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                         ", `padrao` = 0" &
                         ", `ativo` = 1" & Set_User_Table_Name()

                    ' The row is written before the status update. If Upd_Eq_Regulator_Situation
                    ' returns False, the DMV row still stays, and the function returns False.
                    Clas_MySQL.Adodb_Connection.Execute(Qr)

                    ' Owner id 1 selects the company network position, and any other owner value,
                    ' including a 0 from a failed lookup, selects the private one. Id_Situation is
                    ' passed through as the rule for the update.
                    Res = Upd_Eq_Regulator_Situation(Id_Eq_Regulator, Id_Un_Regulator, Id_Situation, Id_Eq_Regulator_Situation_In_Network, IIf(Id_Proprietario = 1, Id_Eq_Regulator_Position_Network_Company, Id_Eq_Regulator_Position_Network_Private), Date_Value_Install)

                ' Removal writes one row for the old equipment, updates its status and then
                ' creates a removal report that is linked to the new row's id.
                Case CO_Rule_Mov_Eq_Remove

                    'verifica se motivo de remoção é furto, entao remove tb o eqr col
                    If Id_Type_Reason_Movement = 6 OrElse Deactive = True Then

                        ' Reason 6 or Deactive True gives movement type 3. Example: reason 6 with
                        ' Deactive False gives type 3 here, while the status update below still
                        ' picks reserve and warehouse, because those IIfs test only Deactive.
                        Id_Type_Movement_Eq_Dmv = 3

                    Else

                        ' Every other combination gives movement type 2, which is then used for
                        ' the code lookup, the insert and the report type argument.
                        Id_Type_Movement_Eq_Dmv = 2

                    End If

                    'abro o DMV ao movimento base
                    Sigla_Type_Movment_Eq_Dmv = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Movement_Eq_Dmv, "", Integracao.BD_Falcon)
                    ' The movement type code and description are read after the 2-or-3 choice, so
                    ' they match the id written into id_tipo_eq_movimento.
                    Desc_Type_Movment_Eq_Dmv = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id`= " & Id_Type_Movement_Eq_Dmv, "", Integracao.BD_Falcon)

                    ' The removal row describes the old equipment: its id, description, situation,
                    ' position, dates, region and pat detail. id_un_regulador is still taken from
                    ' the Id_Un_Regulator argument.
                    Qr = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & CO_Table_Eq_Regulador_Dmv.Replace("`", "") & "`" &
                         " SET  " &
                         " `dt_cadastro` = CURRENT_TIMESTAMP()" &
                         ", `id_eq_regulador` = " & Id_Eq_Regulator_Old &
                         ", `ds_eq_regulador` = '" & Set_String_MySql(Desc_Eq_Old, True) & "'" &
                         ", `id_un_regulador` = " & Id_Un_Regulator &
                         ", `dt_movimento` = '" & Set_Date_MySql(Date_value_Remove, True) & "'" &
                         ", `id_tipo_eq_movimento` = " & IIf(Id_Type_Movement_Eq_Dmv > 0, Id_Type_Movement_Eq_Dmv, "NULL") &
                         ", `sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Movement_Eq_Dmv, Sigla_Type_Movment_Eq_Dmv, True) &
                         ", `ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Movement_Eq_Dmv, Desc_Type_Movment_Eq_Dmv, True) &
                         ", `id_tipo_motivo_movimento` = " & IIf(Id_Type_Reason_Movement > 0, Id_Type_Reason_Movement, "NULL") &
                         ", `sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sigla_Type_Reason_Movement, True) &
                         ", `ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Desc_Type_Reason_Movement, True) &
                         ", `observacao` = " & "'" & Set_String_MySql(Observation, True) & "'" &
                         ", `validacao` = " & "'" & Set_String_MySql(Validacao, True) & "'" &
                         ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") &
                         ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, Desc_Pat, False) &
                         ", `id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") &
                         ", `modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Pat_Det_Modelo_Old, False) &
                         ", `ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Pat_Det_Ordem_Old, False) &
                         ", `sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Pat_Det_Sub_Ordem_Old, False) &
                         ", `id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") &
                         ", `id_os_fatd` = " & Id_Protocolo &
                         ", `id_sub_os_fatd` = " & Id_Sub_Protocolo &
                         ", `id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") &
                         ", `sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sigla_Region_Old, True) &
                         ", `ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Desc_Region_Old, True) &
                         ", `id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") &
                         ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sigla_Na_Situacao_Inclusao_Eq, True) &
                         ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Desc_Na_Situacao_Inclusao_Eq, True) &
                         ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") &
                         ", `ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) &
                         ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") &
                         ", `ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) &
                         ", `id_situacao_eq_regulador` = " & IIf(Id_Sit_Eq_Old > 0, Id_Sit_Eq_Old, "NULL") &
                         ", `sg_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Sit_Eq_Old, Sigla_Sit_Eq_Old, True) &
                         ", `ds_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Sit_Eq_Old, Desc_Sit_Eq_Old, True) &
                         ", `id_posicao_eq_regulador` = " & IIf(Id_Pos_Eq_Old > 0, Id_Pos_Eq_Old, "NULL") &
                         ", `sg_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Pos_Eq_Old, Sigla_Pos_Eq_Old, True) &
                         ", `ds_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Pos_Eq_Old, Desc_Pos_Eq_Old, True) &
                         IIf(Date_Value_Install_Eq_Old.Date > CDate("01/01/1900"), ", `dt_instalacao` = " & "'" & Set_Date_MySql(Date_Value_Install_Eq_Old, True) & "'", "") &
                         IIf(Date_Value_Remove_Eq_Old.Date > CDate("01/01/1900"), ", `dt_retirado` = " & "'" & Set_Date_MySql(Date_Value_Remove_Eq_Old, True) & "'", "") &
                         ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                         ", `padrao` = 0" &
                         ", `ativo` = 1" & Set_User_Table_Name()

                    ' The insert must run right before Get_Last_Insert_ID, so the id read next is
                    ' this row's.
                    Clas_MySQL.Adodb_Connection.Execute(Qr)

                    ' Id ties the removal report to this DMV row through Add_Laudo's second
                    ' argument.
                    Id = Get_Last_Insert_ID(CO_Table_Eq_Regulador_Dmv, Integracao.BD_Falcon)


                    ' The unit passed is 0, while the row just written kept Id_Un_Regulator.
                    ' Deactive chooses liquidated over reserve. Within Deactive, reason 6 chooses
                    ' the theft position and any other reason chooses scrap, and a non-deactivated
                    ' removal goes to the warehouse.
                    Res = Upd_Eq_Regulator_Situation(Id_Eq_Regulator_Old,
                                                      0,
                                                      Id_Situation,
                                                      IIf(Deactive = True, Id_Eq_Regulator_Situation_In_Liquidated, Id_Eq_Regulator_Situation_In_Reserve),
                                                      IIf(Deactive = True, IIf(Id_Type_Reason_Movement = 6, Id_Eq_Regulator_Position_Theft, Id_Eq_Regulator_Position_Scrap), Id_Eq_Regulator_Position_Warehouse),
                                                      Date_value_Remove)


                    'faz o laudo de remocao
                    Add_Laudo(CO_Table_Eq_Regulador_Dmv, Id, Date_value_Remove, Id_Laudo_Almox, Ds_Laudo_Almox, Parecer, Validacao, {Id_Material_Almox_Remove_Eq}, {Ds_Material_Almox_Remove_Eq}, IIf(Id_Type_Movement_Eq_Dmv = 3, 2, 1), 0, 0, 0, 0, 0, 0, Number_Eq_Old, Validacao.Trim.Length > 0)

                ' Replacement is removal of the old equipment plus installation of the new one. It
                ' writes two rows, links the second to the first, updates both pieces of equipment
                ' and creates one report.
                Case CO_Rule_Mov_Eq_Replace

                    'pego os campos proprietrio por Type_Eq_Regulator e Type_Movment_Eq
                    Id_Proprietario = Get_Value_Field_Table("`id_proprietario`", CO_View_Eq_Regulador, "`id` = " & Id_Eq_Regulator, 0, Integracao.BD_Falcon)
                    ' The fixed type 1 for the new equipment's row, as in the installation branch.
                    Id_Type_Movement_Eq_Base = 1

                    'abro o DMV ao movimento base
                    Sigla_Type_Movment_Eq_Base = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Movement_Eq_Base, "", Integracao.BD_Falcon)
                    ' These base code and description values are used only by the second insert,
                    ' which is the new equipment's row.
                    Desc_Type_Movment_Eq_Base = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id`= " & Id_Type_Movement_Eq_Base, "", Integracao.BD_Falcon)

                    'verifica se motivo de remoção é furto, entao remove tb o eqr col
                    If Id_Type_Reason_Movement = 6 OrElse Deactive = True Then

                        ' Same rule as in removal: reason 6 or Deactive gives type 3 for the old
                        ' equipment's row.
                        Id_Type_Movement_Eq_Dmv = 3

                    Else

                        ' Otherwise the old equipment's row gets type 2, and the report receives 1
                        ' instead of 2.
                        Id_Type_Movement_Eq_Dmv = 2

                    End If

                    ' The code for the chosen removal type, written into the old equipment's row.
                    Sigla_Type_Movment_Eq_Dmv = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Eq_Movimento, "`id` = " & Id_Type_Movement_Eq_Dmv, "", Integracao.BD_Falcon)
                    ' The description for the chosen removal type.
                    Desc_Type_Movment_Eq_Dmv = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Eq_Movimento, "`id`= " & Id_Type_Movement_Eq_Dmv, "", Integracao.BD_Falcon)

                    ' This first insert is the same removal row that the removal branch writes,
                    ' built from the old equipment's values.
                    Qr = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & CO_Table_Eq_Regulador_Dmv.Replace("`", "") & "`" &
                         " SET  " &
                         " `dt_cadastro` = CURRENT_TIMESTAMP()" &
                         ", `id_eq_regulador` = " & Id_Eq_Regulator_Old &
                         ", `ds_eq_regulador` = '" & Set_String_MySql(Desc_Eq_Old, True) & "'" &
                         ", `id_un_regulador` = " & Id_Un_Regulator &
                         ", `dt_movimento` = '" & Set_Date_MySql(Date_value_Remove, True) & "'" &
                         ", `id_tipo_eq_movimento` = " & IIf(Id_Type_Movement_Eq_Dmv > 0, Id_Type_Movement_Eq_Dmv, "NULL") &
                         ", `sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Movement_Eq_Dmv, Sigla_Type_Movment_Eq_Dmv, True) &
                         ", `ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Movement_Eq_Dmv, Desc_Type_Movment_Eq_Dmv, True) &
                         ", `id_tipo_motivo_movimento` = " & IIf(Id_Type_Reason_Movement > 0, Id_Type_Reason_Movement, "NULL") &
                         ", `sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sigla_Type_Reason_Movement, True) &
                         ", `ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Desc_Type_Reason_Movement, True) &
                         ", `observacao` = " & "'" & Set_String_MySql(Observation, True) & "'" &
                         ", `validacao` = " & "'" & Set_String_MySql(Validacao, True) & "'" &
                         ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") &
                         ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, Desc_Pat, False) &
                         ", `id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") &
                         ", `modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Pat_Det_Modelo_Old, False) &
                         ", `ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Pat_Det_Ordem_Old, False) &
                         ", `sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Pat_Det_Sub_Ordem_Old, False) &
                         ", `id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") &
                         ", `id_os_fatd` = " & Id_Protocolo &
                         ", `id_sub_os_fatd` = " & Id_Sub_Protocolo &
                         ", `id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") &
                         ", `sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sigla_Region_Old, True) &
                         ", `ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Desc_Region_Old, True) &
                         ", `id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") &
                         ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sigla_Na_Situacao_Inclusao_Eq, True) &
                         ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Desc_Na_Situacao_Inclusao_Eq, True) &
                         ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") &
                         ", `ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) &
                         ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") &
                         ", `ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) &
                         ", `id_situacao_eq_regulador` = " & IIf(Id_Sit_Eq_Old > 0, Id_Sit_Eq_Old, "NULL") &
                         ", `sg_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Sit_Eq_Old, Sigla_Sit_Eq_Old, True) &
                         ", `ds_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Sit_Eq_Old, Desc_Sit_Eq_Old, True) &
                         ", `id_posicao_eq_regulador` = " & IIf(Id_Pos_Eq_Old > 0, Id_Pos_Eq_Old, "NULL") &
                         ", `sg_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Pos_Eq_Old, Sigla_Pos_Eq_Old, True) &
                         ", `ds_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Pos_Eq_Old, Desc_Pos_Eq_Old, True) &
                         IIf(Date_Value_Install_Eq_Old.Date > CDate("01/01/1900"), ", `dt_instalacao` = " & "'" & Set_Date_MySql(Date_Value_Install_Eq_Old, True) & "'", "") &
                         IIf(Date_Value_Remove_Eq_Old.Date > CDate("01/01/1900"), ", `dt_retirado` = " & "'" & Set_Date_MySql(Date_Value_Remove_Eq_Old, True) & "'", "") &
                         ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                         ", `padrao` = 0" &
                         ", `ativo` = 1" & Set_User_Table_Name()

                    ' The first insert must finish before the id is read, because the second row
                    ' stores that id as its parent.
                    Clas_MySQL.Adodb_Connection.Execute(Qr)

                    'pego id parent do eqr col
                    Id = Get_Last_Insert_ID(CO_Table_Eq_Regulador_Dmv, Integracao.BD_Falcon)


                    ' The second insert describes the new equipment with movement type 1. Its only
                    ' extra column is id_parent, which holds the old equipment's row id captured
                    ' just above.
                    Qr = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & CO_Table_Eq_Regulador_Dmv.Replace("`", "") & "`" &
                         " SET  " &
                         " `dt_cadastro` = CURRENT_TIMESTAMP()" &
                         ", `id_parent` = " & Id &
                         ", `id_eq_regulador` = " & Id_Eq_Regulator &
                         ", `ds_eq_regulador` = '" & Set_String_MySql(Desc_Eq, True) & "'" &
                         ", `id_un_regulador` = " & Id_Un_Regulator &
                         ", `dt_movimento` = '" & Set_Date_MySql(Date_Value_Install, True) & "'" &
                         ", `id_tipo_eq_movimento` = " & IIf(Id_Type_Movement_Eq_Base > 0, Id_Type_Movement_Eq_Base, "NULL") &
                         ", `sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Movement_Eq_Base, Sigla_Type_Movment_Eq_Base, True) &
                         ", `ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Type_Movement_Eq_Base, Desc_Type_Movment_Eq_Base, True) &
                         ", `id_tipo_motivo_movimento` = " & IIf(Id_Type_Reason_Movement > 0, Id_Type_Reason_Movement, "NULL") &
                         ", `sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Sigla_Type_Reason_Movement, True) &
                         ", `ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Type_Reason_Movement, Desc_Type_Reason_Movement, True) &
                         ", `observacao` = " & "'" & Set_String_MySql(Observation, True) & "'" &
                         ", `validacao` = " & "'" & Set_String_MySql(Validacao, True) & "'" &
                         ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") &
                         ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, Desc_Pat, False) &
                         ", `id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") &
                         ", `modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Pat_Det_Modelo, False) &
                         ", `ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Pat_Det_Ordem, False) &
                         ", `sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Pat_Det_Sub_Ordem, False) &
                         ", `id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") &
                         ", `id_os_fatd` = " & Id_Protocolo &
                         ", `id_sub_os_fatd` = " & Id_Sub_Protocolo &
                         ", `id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") &
                         ", `sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sigla_Region, True) &
                         ", `ds_regiao` = " & Set_String_MySql_Id(Id_Region, Desc_Region, True) &
                         ", `id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") &
                         ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sigla_Na_Situacao_Inclusao_Eq, True) &
                         ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Desc_Na_Situacao_Inclusao_Eq, True) &
                         ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") &
                         ", `ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) &
                         ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") &
                         ", `ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) &
                         ", `id_situacao_eq_regulador` = " & IIf(Id_Sit_Eq > 0, Id_Sit_Eq, "NULL") &
                         ", `sg_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Sit_Eq, Sigla_Sit_Eq, True) &
                         ", `ds_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Sit_Eq, Desc_Sit_Eq, True) &
                         ", `id_posicao_eq_regulador` = " & IIf(Id_Pos_Eq > 0, Id_Pos_Eq, "NULL") &
                         ", `sg_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Pos_Eq, Sigla_Pos_Eq, True) &
                         ", `ds_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Pos_Eq, Desc_Pos_Eq, True) &
                         IIf(Date_Value_Install_Eq.Date > CDate("01/01/1900"), ", `dt_instalacao` = " & "'" & Set_Date_MySql(Date_Value_Install_Eq, True) & "'", "") &
                         IIf(Date_Value_Remove_Eq.Date > CDate("01/01/1900"), ", `dt_retirado` = " & "'" & Set_Date_MySql(Date_Value_Remove_Eq, True) & "'", "") &
                         ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                         ", `padrao` = 0" &
                         ", `ativo` = 1" & Set_User_Table_Name()

                    ' After this insert the last insert id has moved on to the new row. Id still
                    ' holds the parent row, which is the one the report uses.
                    Clas_MySQL.Adodb_Connection.Execute(Qr)

                    ' CO_Rule_Mov_Eq_Remove is passed here instead of Id_Situation, so the old
                    ' equipment is updated under the removal rule. Its result becomes the first
                    ' part of the final Res.
                    Res = Upd_Eq_Regulator_Situation(Id_Eq_Regulator_Old,
                                                      0,
                                                      CO_Rule_Mov_Eq_Remove,
                                                      IIf(Deactive = True, Id_Eq_Regulator_Situation_In_Liquidated, Id_Eq_Regulator_Situation_In_Reserve),
                                                      IIf(Deactive = True, IIf(Id_Type_Reason_Movement = 6, Id_Eq_Regulator_Position_Theft, Id_Eq_Regulator_Position_Scrap), Id_Eq_Regulator_Position_Warehouse),
                                                      Date_value_Remove)


                    'faz o laudo de remocao
                    Add_Laudo(CO_Table_Eq_Regulador_Dmv, Id, Date_value_Remove, Id_Laudo_Almox, Ds_Laudo_Almox, Parecer, Validacao, {Id_Material_Almox_Remove_Eq}, {Ds_Material_Almox_Remove_Eq}, IIf(Id_Type_Movement_Eq_Dmv = 3, 2, 1), 0, 0, 0, 0, 0, 0, Number_Eq_Old, Validacao.Trim.Length > 0)


                    ' Runs after the old equipment's update, so a replacement returns True only
                    ' when both updates succeed.
                    Res = Upd_Eq_Regulator_Situation(Id_Eq_Regulator, Id_Un_Regulator, CO_Rule_Mov_Eq_Install, Id_Eq_Regulator_Situation_In_Network, IIf(Id_Proprietario = 1, Id_Eq_Regulator_Position_Network_Company, Id_Eq_Regulator_Position_Network_Private), Date_Value_Install) AndAlso Res

            End Select

            ' In a removal Res is the old equipment's update result, and in an installation it is
            ' the new equipment's.
            Return Res
        Catch ex As Exception
            '/TRATAMENTOS DE ERROS
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then
                ' Only the last entry of the ADO Errors collection is shown. Earlier entries in
                ' the same collection are not displayed.
                MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                'desfaz o inclusao se qr
                Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
            Else
                ' Exceptions that leave no connection error end up here. Examples are a failed
                ' conversion of a lookup value, or a Validacao of Nothing, whose Trim throws. No
                ' ROLLBACK is sent on this path.
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' The caller gets False after the message has been shown. Rows inserted before the
            ' failure are not removed here unless the ROLLBACK above applies to them.
            Return False
        End Try
    End Function

#End Region

#End Region

#End Region

End Module
