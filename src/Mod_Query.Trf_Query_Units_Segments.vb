' Builds MySQL-style multi-table UPDATE statements and returns them as text. Each statement moves
' references from one notable point to another in a table named by a Clas_Objetos constant. Every
' function takes the new and old notable point ids and joins the target rows to the notable point
' table on the new id. It then copies that point's id, sigla and descricao into each row whose
' stored id equals the old id. Schema and table names come from Clas_Main.Integracao.BD_Falcon and
' Clas_Objetos, and Set_User_Table_Name's text for each target alias is spliced into the SET list.
' Functions whose rows carry two notable point slots return two statements separated by a
' semicolon and line break, so whatever runs them must accept several statements in one command.
Imports Falcon_Sup

Partial Public Module Mod_Query
    ''' <summary>
    ''' For the table in CO_Table_Alimentador, returns one statement that updates that table
    ''' directly as alias t1, with no _del or _dlo companion tables involved.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Feeder(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double) As String
        ' Backticks are stripped from each configured name before it is wrapped in new ones, so a
        ' name stored as `x` or as x yields `x` exactly once. The comma join acts as an inner
        ' join: if Id_Notable_Point_New has no row in the notable point table, or no row holds
        ' Id_Notable_Point_Old, nothing changes. Example: old 7, new 12 sets id_ponto_notavel to
        ' 12, and sigla and descricao to point 12's values, on every row currently holding 7.
        Return "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Alimentador.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t2` SET " & vbCrLf _
               & Space(5) & "  `t1`.`id_ponto_notavel` = `t2`.`id`" & vbCrLf _
               & Space(5) & ", `t1`.`sg_ponto_notavel` = `t2`.`sigla`" & vbCrLf _
               & Space(5) & ", `t1`.`ds_ponto_notavel` = `t2`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(1) & "WHERE `t1`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t2`.`id` = " & Id_Notable_Point_New & ";"
    End Function
    ''' <summary>
    ''' Same statement shape as Get_Query_Trf_Notable_Point_Feeder, pointed at the table in
    ''' CO_Table_Subestacao; both update the base table itself, filtering on the column named by
    ''' CO_Column_Id_Ponto_Notavel.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Substation(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double) As String
        ' The SET list assigns the literal columns id_ponto_notavel, sg_ponto_notavel and
        ' ds_ponto_notavel, while the WHERE filter takes its column name from Clas_Objetos, so
        ' renaming one does not rename the other. The Space calls only indent the generated text.
        Return "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Subestacao.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t2` SET " & vbCrLf _
               & Space(5) & "  `t1`.`id_ponto_notavel` = `t2`.`id`" & vbCrLf _
               & Space(5) & ", `t1`.`sg_ponto_notavel` = `t2`.`sigla`" & vbCrLf _
               & Space(5) & ", `t1`.`ds_ponto_notavel` = `t2`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(1) & "WHERE `t1`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t2`.`id` = " & Id_Notable_Point_New & ";"
    End Function
    ''' <summary>
    ''' For the table in CO_Table_Un_Compensador_Reativo, joins the base table (t1), its _del table
    ''' (t2), its _dlo table (t3) and the notable point table (t4), and rewrites the notable point
    ''' columns on t3 only.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Unity_Compensator_Reactive(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double) As String
        ' t2 and t3 are tied to t1 by id, so a unit is updated only when rows with that id exist
        ' in all three of the base, _del and _dlo tables. A unit missing its _del row is left
        ' untouched even if its _dlo row holds the old id. Set_User_Table_Name is called for t1,
        ' t2 and t3, and each of those texts lands in the one shared SET list.
        Return "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Compensador_Reativo.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Compensador_Reativo.Replace("`", "") & "_del` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Compensador_Reativo.Replace("`", "") & "_dlo` `t3`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t4` SET " & vbCrLf _
               & Space(5) & "  `t3`.`id_ponto_notavel` = `t4`.`id`" & vbCrLf _
               & Space(5) & ", `t3`.`sg_ponto_notavel` = `t4`.`sigla`" & vbCrLf _
               & Space(5) & ", `t3`.`ds_ponto_notavel` = `t4`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t3`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t4`.`id` = " & Id_Notable_Point_New & ";"
    End Function
    ''' <summary>
    ''' For the table in CO_Table_Un_Regulador, returns two statements, because its _dlo rows carry
    ''' two notable point slots, suffixed _1 and _2, and each slot is updated by its own statement.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Unity_Regulator(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double) As String
        ' Each statement filters on its own slot column, so a unit changes only in the slots that
        ' held the old id. Example: old 5, new 9, with _1 = 5 and _2 = 3: the first statement sets
        ' the _1 columns from point 9 and the second matches nothing for that unit. With both
        ' slots at 5, both end at 9. The second statement filters on the _2 column, which the
        ' first never writes, so running them in this order gives the same result as the reverse.
        Return "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") & "_del` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") & "_dlo` `t3`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t4` SET " & vbCrLf _
               & Space(5) & "  `t3`.`id_ponto_notavel_1` = `t4`.`id`" & vbCrLf _
               & Space(5) & ", `t3`.`sg_ponto_notavel_1` = `t4`.`sigla`" & vbCrLf _
               & Space(5) & ", `t3`.`ds_ponto_notavel_1` = `t4`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t3`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t4`.`id` = " & Id_Notable_Point_New & ";" & vbCrLf _
               & "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") & "_del` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") & "_dlo` `t3`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t4` SET " & vbCrLf _
               & Space(5) & "  `t3`.`id_ponto_notavel_2` = `t4`.`id`" & vbCrLf _
               & Space(5) & ", `t3`.`sg_ponto_notavel_2` = `t4`.`sigla`" & vbCrLf _
               & Space(5) & ", `t3`.`ds_ponto_notavel_2` = `t4`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t3`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_2.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t4`.`id` = " & Id_Notable_Point_New & ";"
    End Function
    ''' <summary>
    ''' Builds the same pair of statements as Get_Query_Trf_Notable_Point_Unity_Regulator, against
    ''' the table from CO_Table_Un_Seccionador and its _del and _dlo companions.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Unity_Diconnector(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double) As String
        ' As in the regulator version, a unit needs matching ids in the base, _del and _dlo tables
        ' to be updated, and the filter columns come from CO_Column_Id_Ponto_Notavel_1 and _2
        ' while the assigned columns are written literally. Set_User_Table_Name is called once per
        ' alias t1, t2 and t3 in each statement, so its text appears six times across the pair.
        Return "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Seccionador.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Seccionador.Replace("`", "") & "_del` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Seccionador.Replace("`", "") & "_dlo` `t3`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t4` SET " & vbCrLf _
               & Space(5) & "  `t3`.`id_ponto_notavel_1` = `t4`.`id`" & vbCrLf _
               & Space(5) & ", `t3`.`sg_ponto_notavel_1` = `t4`.`sigla`" & vbCrLf _
               & Space(5) & ", `t3`.`ds_ponto_notavel_1` = `t4`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t3`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t4`.`id` = " & Id_Notable_Point_New & ";" & vbCrLf _
               & "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Seccionador.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Seccionador.Replace("`", "") & "_del` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Seccionador.Replace("`", "") & "_dlo` `t3`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t4` SET " & vbCrLf _
               & Space(5) & "  `t3`.`id_ponto_notavel_2` = `t4`.`id`" & vbCrLf _
               & Space(5) & ", `t3`.`sg_ponto_notavel_2` = `t4`.`sigla`" & vbCrLf _
               & Space(5) & ", `t3`.`ds_ponto_notavel_2` = `t4`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t3`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_2.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t4`.`id` = " & Id_Notable_Point_New & ";"
    End Function
    ''' <summary>
    ''' For the table in CO_Table_Segmento_Media_Tensao, joins only the base table (t1) and its _dlo
    ''' table (t2) with the notable point table, here alias t3. No _del table takes part, so the
    ''' aliases shift by one compared with the unit functions.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Segment_Medium_Voltage(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double) As String
        ' Rows are matched on t2.id = t1.id, so a segment needs both its base and _dlo rows, and
        ' the _1 and _2 slots are rewritten by separate statements, each filtered on its own slot.
        ' Example: a segment with _1 = 4 and _2 = 8, old 8, new 11: only the second statement
        ' matches, setting the _2 id, sigla and descricao from point 11. Set_User_Table_Name is
        ' called for t1 and t2 only, so the notable point table gets no extra assignment.
        Return "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t3` SET " & vbCrLf _
               & Space(5) & "  `t2`.`id_ponto_notavel_1` = `t3`.`id`" & vbCrLf _
               & Space(5) & ", `t2`.`sg_ponto_notavel_1` = `t3`.`sigla`" & vbCrLf _
               & Space(5) & ", `t2`.`ds_ponto_notavel_1` = `t3`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t2`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t3`.`id` = " & Id_Notable_Point_New & ";" & vbCrLf _
               & "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t3` SET " & vbCrLf _
               & Space(5) & "  `t2`.`id_ponto_notavel_2` = `t3`.`id`" & vbCrLf _
               & Space(5) & ", `t2`.`sg_ponto_notavel_2` = `t3`.`sigla`" & vbCrLf _
               & Space(5) & ", `t2`.`ds_ponto_notavel_2` = `t3`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t2`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_2.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t3`.`id` = " & Id_Notable_Point_New & ";"
    End Function
    ''' <summary>
    ''' Same two-statement layout as Get_Query_Trf_Notable_Point_Segment_Medium_Voltage, applied to
    ''' the table in CO_Table_Segmento_Baixa_Tensao and its _dlo table.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Segment_Lower_Voltage(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double) As String
        ' If the old and new ids are equal, both statements still match wherever a slot holds that
        ' id. They rewrite the slot with the notable point's current sigla and descricao,
        ' refreshing those copies without changing the id.
        Return "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "_dlo` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t3` SET " & vbCrLf _
               & Space(5) & "  `t2`.`id_ponto_notavel_1` = `t3`.`id`" & vbCrLf _
               & Space(5) & ", `t2`.`sg_ponto_notavel_1` = `t3`.`sigla`" & vbCrLf _
               & Space(5) & ", `t2`.`ds_ponto_notavel_1` = `t3`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t2`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t3`.`id` = " & Id_Notable_Point_New & ";" & vbCrLf _
               & "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "_dlo` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t3` SET " & vbCrLf _
               & Space(5) & "  `t2`.`id_ponto_notavel_2` = `t3`.`id`" & vbCrLf _
               & Space(5) & ", `t2`.`sg_ponto_notavel_2` = `t3`.`sigla`" & vbCrLf _
               & Space(5) & ", `t2`.`ds_ponto_notavel_2` = `t3`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t2`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_2.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t3`.`id` = " & Id_Notable_Point_New & ";"
    End Function
    ''' <summary>
    ''' For the table in CO_Table_Un_Transformador, returns one statement with the same four-table
    ''' join as the compensator version, updating a single notable point slot on the _dlo row (t3).
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Unity_Transformer(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double) As String
        ' The filter uses CO_Column_Id_Ponto_Notavel on t3, so only _dlo rows holding the old id
        ' change, and only when matching base and _del rows exist. Passing a new id that has no
        ' row in the notable point table leaves the join empty, so the old references stay as they
        ' were rather than being cleared.
        Return "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Transformador.Replace("`", "") & "` `t1`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Transformador.Replace("`", "") & "_del` `t2`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Transformador.Replace("`", "") & "_dlo` `t3`, " & vbCrLf _
               & Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t4` SET " & vbCrLf _
               & Space(5) & "  `t3`.`id_ponto_notavel` = `t4`.`id`" & vbCrLf _
               & Space(5) & ", `t3`.`sg_ponto_notavel` = `t4`.`sigla`" & vbCrLf _
               & Space(5) & ", `t3`.`ds_ponto_notavel` = `t4`.`descricao`" & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t1`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t2`") & vbCrLf _
               & Space(5) & Set_User_Table_Name("", "`t3`") & vbCrLf _
               & Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`id` = `t1`.`id`" & vbCrLf _
               & Space(3) & "AND `t3`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbCrLf _
               & Space(3) & "AND `t4`.`id` = " & Id_Notable_Point_New & ";"
    End Function
End Module
