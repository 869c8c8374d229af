' Records a change to an extension as history rows, each saved with a MySQL INSERT ... SET
' statement on the shared ADODB connection. The first part handles the old side: an optional old
' header in CO_Table_Ramal_Ligacao_Dmv, followed by one write-off row per qualifying line of the
' report grid. The second part handles the new side the same way: an optional new header, followed
' by one issue row per qualifying line of the out grid. The first header inserted becomes the
' parent of every later row. If no old header was written, the new header adopts the write-off
' rows that were saved before it. After each header the extension's situation may be changed, and
' the consumer unit is updated. Any exception shows a message box and returns False, and a
' ROLLBACK is sent when the connection has recorded database errors.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Module_Extension_Call"

    ''' <summary>
    ''' Either parameter set may be Nothing. The old block, including the write-off grid, runs only
    ''' when Dmv_Parameters_Old is set. The new block, including the issue grid, runs only when
    ''' Dmv_Parameters_New is set. Both grids are only read here and are never replaced through
    ''' ByRef. The result is the outcome of the last situation or consumer update that ran, True if
    ''' none ran, or False after any exception.
    ''' </summary>
    Public Function Add_Call_Extension_Dmv(Dmv_Parameters_Old As Clas_Dmv.Dmv_Parameters,
                                           Dmv_Parameters_New As Clas_Dmv.Dmv_Parameters,
                                           ByRef DataGridView_Owner_Report As DataGridView,
                                           ByRef DataGridView_Owner_Out As DataGridView) As Boolean

        ' Id of the first header row inserted by this call. It stays 0 until one is inserted,
        ' because Nothing converts to 0 for a Double. Every row written after that point uses it
        ' as id_parent.
        Dim Id_Ramal_Ligacao_Dmv As Double = Nothing
        Dim Id_Ramal_Ligacao_Dmv_Old As Double = Nothing
        Dim Id_Ramal_Ligacao_Dmv_New As Double = Nothing
        ' Ids of write-off rows stored before any header, each after a comma.
        Dim Id_Report_Orphans As String = String.Empty
        ' Per-row values read from the grids. Each is reassigned from the current row before it is
        ' used, so nothing carries over from one row to the next.
        Dim Id_Laudo_Almox As Double = Nothing
        Dim Id_Saida_Almox As Double = Nothing
        Dim Id_Material As Double = Nothing
        Dim Id_Prj As Double = Nothing
        ' Reused for every INSERT. Each statement begins with a plain assignment rather than +=,
        ' so no text from the previous statement survives into the next.
        Dim Consulta_sql As String = String.Empty
        ' Starts True, so the method reports success when no situation or consumer update runs.
        ' This happens, for example, when both Id_Table values are 0 or below and only grid rows
        ' are written.
        Dim Resultado As Boolean = True

        ' Every insert and update is inside this Try. A failure at any step skips all remaining
        ' steps and goes straight to the Catch.
        Try

            '************************************************
            '******************OLD-BEGIN*********************
            '************************************************

            If Not IsNothing(Dmv_Parameters_Old) Then

                ' The old header and its two updates are skipped when Id_Table is 0 or negative,
                ' but the write-off grid below is still processed. Its rows are then saved with
                ' id_parent 0, and their ids are collected in Id_Report_Orphans.
                If Dmv_Parameters_Old.Id_Table > 0 Then

                    'SETA OLD DMV
                    Id_Ramal_Ligacao_Dmv_Old = Dmv_Parameters_Old.Id_Table


                    'OLD DMV
                    Consulta_sql = "" & _
                               "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv.Replace("`", "") & "` SET "
                    ' Backticks are stripped from the schema and table names before they are
                    ' wrapped in backticks, so a name cannot end the quoting early. Each later
                    ' fragment begins with its own comma, so this first column needs no separator.
                    Consulta_sql += "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                    ' Id_Ramal_Ligacao_Dmv is still 0 here, because it is only assigned after this
                    ' insert. The old header is therefore always stored with id_parent 0 and
                    ' becomes the root of this change.
                    Consulta_sql += ", `id_parent` = " & CStr(Id_Ramal_Ligacao_Dmv) & vbCrLf
                    ' Id_Table is already known to be positive, so this branch always writes the
                    ' id. IIf evaluates both of its branches and returns an Object, which is
                    ' concatenated as text. The same IIf pattern is used below to write SQL NULL
                    ' for ids that are 0 or negative.
                    Consulta_sql += ", `id_ramal_ligacao` = " & IIf(Dmv_Parameters_Old.Id_Table > 0, Dmv_Parameters_Old.Id_Table, "NULL") & vbCrLf
                    ' Nothing is replaced by empty text, and the text is then passed to
                    ' Set_String_MySql_Id together with the id it belongs to; no quotes are added
                    ' here. The last argument is True for most fields, but False for the pat,
                    ' material and segment fields.
                    Consulta_sql += ", `sg_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Table, IIf(IsNothing(Dmv_Parameters_Old.Sg_Table), "", Dmv_Parameters_Old.Sg_Table), True) & vbCrLf
                    Consulta_sql += ", `ds_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Table, IIf(IsNothing(Dmv_Parameters_Old.Ds_Table), "", Dmv_Parameters_Old.Ds_Table), True) & vbCrLf
                    ' id_un_consumidor takes Id_Unity, or NULL when Id_Unity is not positive. This
                    ' is the same unit that is later passed to Upd_Un_Consumer_Call_Extension.
                    Consulta_sql += ", `id_un_consumidor` = " & IIf(Dmv_Parameters_Old.Id_Unity > 0, Dmv_Parameters_Old.Id_Unity, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Table, IIf(IsNothing(Dmv_Parameters_Old.Ds_Unity), "", Dmv_Parameters_Old.Ds_Unity), True) & vbCrLf
                    ' The output of Set_Date_MySql is wrapped in single quotes here. The
                    ' Set_String_MySql_Id fields, by contrast, get no added quotes in this method.
                    Consulta_sql += ", `dt_movimento` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_Old.Dt_Moviment, True) & "'" & vbCrLf
                    Consulta_sql += ", `id_tipo_eq_movimento` = " & IIf(Dmv_Parameters_Old.Id_Type_Eq_Movement > 0, Dmv_Parameters_Old.Id_Type_Eq_Movement, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Eq_Movement, IIf(IsNothing(Dmv_Parameters_Old.Sg_Type_Eq_Movement), "", Dmv_Parameters_Old.Sg_Type_Eq_Movement), True) & vbCrLf
                    Consulta_sql += ", `ds_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Eq_Movement, IIf(IsNothing(Dmv_Parameters_Old.Ds_Type_Eq_Movement), "", Dmv_Parameters_Old.Ds_Type_Eq_Movement), True) & vbCrLf
                    Consulta_sql += ", `id_tipo_motivo_movimento` = " & IIf(Dmv_Parameters_Old.Id_Type_Motive_Moviment > 0, Dmv_Parameters_Old.Id_Type_Motive_Moviment, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Motive_Moviment, IIf(IsNothing(Dmv_Parameters_Old.Sg_Type_Motive_Moviment), "", Dmv_Parameters_Old.Sg_Type_Motive_Moviment), True) & vbCrLf
                    Consulta_sql += ", `ds_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Motive_Moviment, IIf(IsNothing(Dmv_Parameters_Old.Ds_Type_Motive_Moviment), "", Dmv_Parameters_Old.Ds_Type_Motive_Moviment), True) & vbCrLf
                    ' Observation and validation text go through Set_String_MySql and are quoted
                    ' here by hand. Nothing is stored as empty quoted text, not as NULL.
                    Consulta_sql += ", `observacao` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Dmv_Parameters_Old.Observation), "", Dmv_Parameters_Old.Observation), True) & "'" & vbCrLf
                    Consulta_sql += ", `validacao` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Dmv_Parameters_Old.Validation), "", Dmv_Parameters_Old.Validation), True) & "'" & vbCrLf
                    ' The pat and pat detail ids follow the usual rule: NULL when not positive.
                    ' modelo, ordem and sub_ordem are keyed by Id_Pat_Det.
                    Consulta_sql += ", `id_pat` = " & IIf(Dmv_Parameters_Old.Id_Pat > 0, Dmv_Parameters_Old.Id_Pat, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_pat` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Pat, IIf(IsNothing(Dmv_Parameters_Old.Ds_Pat), "", Dmv_Parameters_Old.Ds_Pat), False) & vbCrLf
                    Consulta_sql += ", `id_pat_det` = " & IIf(Dmv_Parameters_Old.Id_Pat_Det > 0, Dmv_Parameters_Old.Id_Pat_Det, "NULL") & vbCrLf
                    Consulta_sql += ", `modelo` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_Old.Pat_Model), "", Dmv_Parameters_Old.Pat_Model), False) & vbCrLf
                    Consulta_sql += ", `ordem` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_Old.Pat_Orden), "", Dmv_Parameters_Old.Pat_Orden), False) & vbCrLf
                    Consulta_sql += ", `sub_ordem` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_Old.Pat_Sub_Orden), "", Dmv_Parameters_Old.Pat_Sub_Orden), False) & vbCrLf
                    ' The project fields of the header come from the parameters. The grid rows
                    ' further down take their own project id from each row instead.
                    Consulta_sql += ", `id_prj` = " & IIf(Dmv_Parameters_Old.Id_Prj > 0, Dmv_Parameters_Old.Id_Prj, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_prj` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Prj, IIf(IsNothing(Dmv_Parameters_Old.Sg_Prj), "", Dmv_Parameters_Old.Sg_Prj), True) & vbCrLf
                    Consulta_sql += ", `ds_prj` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Prj, IIf(IsNothing(Dmv_Parameters_Old.Ds_Prj), "", Dmv_Parameters_Old.Ds_Prj), True) & vbCrLf
                    ' id_seq_fatd, id_os_fatd and id_sub_os_fatd take Id_Sequence_Os, Protocol and
                    ' SubProtocol respectively. Each is written as NULL when it is 0 or negative.
                    Consulta_sql += ", `id_seq_fatd` = " & IIf(Dmv_Parameters_Old.Id_Sequence_Os > 0, Dmv_Parameters_Old.Id_Sequence_Os, "NULL") & vbCrLf
                    Consulta_sql += ", `id_os_fatd` = " & IIf(Dmv_Parameters_Old.Protocol > 0, Dmv_Parameters_Old.Protocol, "NULL") & vbCrLf
                    Consulta_sql += ", `id_sub_os_fatd` = " & IIf(Dmv_Parameters_Old.SubProtocol > 0, Dmv_Parameters_Old.SubProtocol, "NULL") & vbCrLf
                    Consulta_sql += ", `id_regiao` = " & IIf(Dmv_Parameters_Old.Id_Region > 0, Dmv_Parameters_Old.Id_Region, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_regiao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Region, IIf(IsNothing(Dmv_Parameters_Old.Sg_Region), "", Dmv_Parameters_Old.Sg_Region), True) & vbCrLf
                    Consulta_sql += ", `ds_regiao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Region, IIf(IsNothing(Dmv_Parameters_Old.Ds_Region), "", Dmv_Parameters_Old.Ds_Region), True) & vbCrLf
                    ' Each id, sg and ds triple uses one id. The id column gets NULL when that id
                    ' is not positive, and the same id is passed along with the sg and ds text.
                    Consulta_sql += ", `id_tipo_situacao_dmv` = " & IIf(Dmv_Parameters_Old.Id_Type_Situation_Dmv > 0, Dmv_Parameters_Old.Id_Type_Situation_Dmv, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Situation_Dmv, IIf(IsNothing(Dmv_Parameters_Old.Sg_Type_Situation_Dmv), "", Dmv_Parameters_Old.Sg_Type_Situation_Dmv), True) & vbCrLf
                    Consulta_sql += ", `ds_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Situation_Dmv, IIf(IsNothing(Dmv_Parameters_Old.Ds_Type_Situation_Dmv), "", Dmv_Parameters_Old.Ds_Type_Situation_Dmv), True) & vbCrLf
                    ' These report and out ids belong to the header itself. They are separate from
                    ' the per-row report and out ids that the grids supply below.
                    Consulta_sql += ", `id_laudo_almox` = " & IIf(Dmv_Parameters_Old.Id_Report_Warehouse > 0, Dmv_Parameters_Old.Id_Report_Warehouse, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Report_Warehouse, IIf(IsNothing(Dmv_Parameters_Old.Ds_Report_Warehouse), "", Dmv_Parameters_Old.Ds_Report_Warehouse), True) & vbCrLf
                    Consulta_sql += ", `id_saida_almox` = " & IIf(Dmv_Parameters_Old.Id_Out_Warehouse > 0, Dmv_Parameters_Old.Id_Out_Warehouse, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Out_Warehouse, IIf(IsNothing(Dmv_Parameters_Old.Ds_Out_Warehouse), "", Dmv_Parameters_Old.Ds_Out_Warehouse), True) & vbCrLf
                    Consulta_sql += ", `id_situacao_ramal_ligacao` = " & IIf(Dmv_Parameters_Old.Id_Situation_Table > 0, Dmv_Parameters_Old.Id_Situation_Table, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Situation_Table, IIf(IsNothing(Dmv_Parameters_Old.Sg_Situation_Table), "", Dmv_Parameters_Old.Sg_Situation_Table), True) & vbCrLf
                    Consulta_sql += ", `ds_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Situation_Table, IIf(IsNothing(Dmv_Parameters_Old.Ds_Situation_Table), "", Dmv_Parameters_Old.Ds_Situation_Table), True) & vbCrLf
                    ' dt_instalacao is left out of the statement unless the date falls after 1
                    ' January 1900, so the column keeps its table default. An unset Date, which is
                    ' 1 January of year 1, is never written. Because day and month are both 1, the
                    ' literal parses the same in day-first and month-first cultures.
                    Consulta_sql += IIf(Dmv_Parameters_Old.Dt_Install.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_Old.Dt_Install, True) & "'" & vbCrLf, "")
                    ' dt_retirado follows the same rule: a date on or before 1 January 1900 drops
                    ' the column from the SET list.
                    Consulta_sql += IIf(Dmv_Parameters_Old.Dt_Retired.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_Old.Dt_Retired, True) & "'" & vbCrLf, "")
                    ' Lengths, weights and grid kilometres that are 0 or below are written as 0,
                    ' not NULL. For example, a Vl_Length of -3 stores 0, and 12.5 stores 12.5
                    ' after Set_Double_MySql formats it.
                    Consulta_sql += ", `vl_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_Old.Vl_Length > 0, Dmv_Parameters_Old.Vl_Length, 0)) & vbCrLf
                    Consulta_sql += ", `vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_Old.Vl_Total_Length > 0, Dmv_Parameters_Old.Vl_Total_Length, 0)) & vbCrLf
                    Consulta_sql += ", `vl_comprimento_extra` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_Old.Vl_Length_Extra > 0, Dmv_Parameters_Old.Vl_Length_Extra, 0)) & vbCrLf
                    Consulta_sql += ", `vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_Old.Vl_Total_Kilo_Phase > 0, Dmv_Parameters_Old.Vl_Total_Kilo_Phase, 0)) & vbCrLf
                    Consulta_sql += ", `vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_Old.Vl_Total_Kilo_Neutral > 0, Dmv_Parameters_Old.Vl_Total_Kilo_Neutral, 0)) & vbCrLf
                    Consulta_sql += ", `km_rede` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_Old.Vl_Kilometer_Grid > 0, Dmv_Parameters_Old.Vl_Kilometer_Grid, 0)) & vbCrLf
                    ' The phase and neutral material ids follow the NULL rule. Their descriptions
                    ' pass False as the last argument of Set_String_MySql_Id.
                    Consulta_sql += ", `id_material_almox_fase` = " & IIf(Dmv_Parameters_Old.Id_Material_Warehouse_Phase > 0, Dmv_Parameters_Old.Id_Material_Warehouse_Phase, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_material_almox_fase` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Material_Warehouse_Phase, IIf(IsNothing(Dmv_Parameters_Old.Ds_Material_Warehouse_Phase), "", Dmv_Parameters_Old.Ds_Material_Warehouse_Phase), False) & vbCrLf
                    Consulta_sql += ", `id_material_almox_neutro` = " & IIf(Dmv_Parameters_Old.Id_Material_Warehouse_Neutral > 0, Dmv_Parameters_Old.Id_Material_Warehouse_Neutral, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_material_almox_neutro` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Material_Warehouse_Neutral, IIf(IsNothing(Dmv_Parameters_Old.Ds_Material_Warehouse_Neutral), "", Dmv_Parameters_Old.Ds_Material_Warehouse_Neutral), False) & vbCrLf
                    Consulta_sql += ", `id_segmento_condutor` = " & IIf(Dmv_Parameters_Old.Id_Segment_Conductor > 0, Dmv_Parameters_Old.Id_Segment_Conductor, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_segmento_condutor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Segment_Conductor, IIf(IsNothing(Dmv_Parameters_Old.Sg_Segment_Conductor), "", Dmv_Parameters_Old.Sg_Segment_Conductor), False) & vbCrLf
                    Consulta_sql += ", `ds_segmento_condutor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Segment_Conductor, IIf(IsNothing(Dmv_Parameters_Old.Ds_Segment_Conductor), "", Dmv_Parameters_Old.Ds_Segment_Conductor), False) & vbCrLf
                    ' qt_fios and qt_fases fall back to 0 rather than NULL when they are not
                    ' positive.
                    Consulta_sql += ", `qt_fios` = " & IIf(Dmv_Parameters_Old.Amount_Yarn > 0, Dmv_Parameters_Old.Amount_Yarn, 0) & vbCrLf
                    Consulta_sql += ", `qt_fases` = " & IIf(Dmv_Parameters_Old.Amount_Phases > 0, Dmv_Parameters_Old.Amount_Phases, 0) & vbCrLf
                    ' The Boolean Deactivates is stored as 1 or 0.
                    Consulta_sql += ", `desativa` = " & IIf(Dmv_Parameters_Old.Deactivates, 1, 0) & vbCrLf
                    ' zlc joins zone, book and account with no separator, using empty text for any
                    ' part that is Nothing. Backslashes and single quotes are then doubled so the
                    ' value stays inside its quotes. For example, zone 12, book Nothing and
                    ' account 345 give '12345'.
                    Consulta_sql += ", `zlc` = '" & CStr(IIf(Not IsNothing(Dmv_Parameters_Old.Identifier_Zone), Dmv_Parameters_Old.Identifier_Zone, "") & IIf(Not IsNothing(Dmv_Parameters_Old.Identifier_Book), Dmv_Parameters_Old.Identifier_Book, "") & IIf(Not IsNothing(Dmv_Parameters_Old.Identifier_Account), Dmv_Parameters_Old.Identifier_Account, "")).Replace("\", "\\").Replace("'", "''") & "'" & vbCrLf
                    ' Unlike zlc, a missing zone, book or account is written as SQL NULL.
                    Consulta_sql += ", `zona` = " & If(IsNothing(Dmv_Parameters_Old.Identifier_Zone), "NULL", "'" & Dmv_Parameters_Old.Identifier_Zone.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Consulta_sql += ", `livro` = " & If(IsNothing(Dmv_Parameters_Old.Identifier_Book), "NULL", "'" & Dmv_Parameters_Old.Identifier_Book.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Consulta_sql += ", `conta` = " & If(IsNothing(Dmv_Parameters_Old.Identifier_Account), "NULL", "'" & Dmv_Parameters_Old.Identifier_Account.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    ' ctrl_par is 1 only when Validation contains text other than whitespace.
                    ' Nothing, an empty string or "  " all give 0.
                    Consulta_sql += ", `ctrl_par` = " & IIf(IIf(IsNothing(Dmv_Parameters_Old.Validation), "", Dmv_Parameters_Old.Validation).Trim.Length > 0, 1, 0) & vbCrLf
                    ' Every header is stored with padrao 0 and ativo 1.
                    Consulta_sql += ", `padrao` = 0" & vbCrLf
                    Consulta_sql += ", `ativo` = 1" & vbCrLf
                    ' The output of Set_User_Table_Name is appended as the last part of the SET
                    ' list, after ativo.
                    Consulta_sql += Mod_Head.Set_User_Table_Name("", "")
                    ' Runs on the shared ADODB connection. A database error raises an exception
                    ' here, which skips the rest of the method and reaches the Catch.
                    Clas_MySQL.Adodb_Connection.Execute(Consulta_sql)
                    'SETA ID DMV NULO
                    If Id_Ramal_Ligacao_Dmv = 0 Then
                        ' Read immediately after the header insert, before any other statement
                        ' runs on the connection, so the id fetched is the old header's. From here
                        ' on, every row written points to it as id_parent.
                        Id_Ramal_Ligacao_Dmv = Mod_Hand.Get_Last_Insert_ID(Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv, Clas_Main.Integracao.BD_Falcon)
                    End If

                    ' The extension's situation is changed only when Amount_Unity is 1 or less.
                    ' With 2 or more the call is skipped, but the consumer update below still
                    ' runs. The consumer update passes 0 as the extension id for the old side.
                    If Dmv_Parameters_Old.Amount_Unity <= 1 Then

                        'ATUALIZA OLD SITUÇÃO RAMAL LIGADO
                        Resultado = Upd_Call_Extension_Situation(Dmv_Parameters_Old.Id_Table,
                                                                 Mod_Business_Rules.Id_Call_Extension_Situation_Retired,
                                                                 Dmv_Parameters_Old.Dt_Moviment,
                                                                 0,
                                                                 False)

                    End If
                    'ATUALIZA DADOS NO CONSUMIDOR
                    Resultado = Upd_Un_Consumer_Call_Extension(0, Dmv_Parameters_Old.Id_Unity)


                End If

                'IDENTIFICA SE EXISTE ITENS PLANILHA DE BAIXAS ALMOXARIFADO
                If Not IsNothing(DataGridView_Owner_Report) Then

                    ' Each qualifying row of the write-off grid becomes one row in
                    ' CO_Table_Ramal_Ligacao_Laudo_Dmv. A grid that is Nothing, or has no rows,
                    ' writes nothing.
                    With DataGridView_Owner_Report
                        If .Rows.Count > 0 Then
                            For Each Linha As DataGridViewRow In .Rows
                                With Linha
                                    ' Cells are read by column name. A value that IsNumeric
                                    ' rejects, such as Nothing or non-numeric text, becomes 0; a
                                    ' numeric string is converted to Double. A column name missing
                                    ' from the grid raises an exception and goes to the Catch.
                                    Id_Laudo_Almox = IIf(IsNumeric(.Cells("id_laudo_almox").Value), .Cells("id_laudo_almox").Value, 0)
                                    Id_Material = IIf(IsNumeric(.Cells("id_material_origem").Value), .Cells("id_material_origem").Value, 0)
                                    Id_Prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)

                                    'INSERE OS BAIXAS ALMOX NA TABELA DMV LAUDO BAIXA
                                    If Id_Laudo_Almox > 0 Then
                                        ' A row is saved only when both its report id and its
                                        ' source material id are positive. For example, report 77
                                        ' with material 0, or a blank report cell, is skipped
                                        ' without any message.
                                        If Id_Material > 0 Then
                                            'INSERE ITENS DMV ALMOX
                                            Consulta_sql = "" & _
                                                "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & Clas_Objetos.CO_Table_Ramal_Ligacao_Laudo_Dmv.Replace("`", "") & "` SET " & vbCrLf
                                            ' dt_cadastro is taken from the server clock, as it is
                                            ' in every insert in this method.
                                            Consulta_sql += "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf
                                            ' Write-off rows point at the first header of this
                                            ' change. If the old parameters had no positive
                                            ' Id_Table, no header has been inserted yet: these
                                            ' rows get id_parent 0 until the new header links them.
                                            Consulta_sql += ", `id_parent` = " & Id_Ramal_Ligacao_Dmv & vbCrLf
                                            ' The project id comes from the current row, not from
                                            ' the header parameters. It is NULL when the cell is
                                            ' not a positive number.
                                            Consulta_sql += ", `id_prj` = " & IIf(Id_Prj > 0, Id_Prj, "NULL") & vbCrLf
                                            ' A cell whose Value is Nothing is passed as empty
                                            ' text. The text is keyed by the row's project id.
                                            Consulta_sql += ", `sg_prj` = " & Clas_Main.Set_String_MySql_Id(Id_Prj, IIf(Not IsNothing(.Cells("sg_prj").Value), .Cells("sg_prj").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `ds_prj` = " & Clas_Main.Set_String_MySql_Id(Id_Prj, IIf(Not IsNothing(.Cells("ds_prj").Value), .Cells("ds_prj").Value, ""), True) & vbCrLf
                                            ' Id_Laudo_Almox is already positive here, so the NULL
                                            ' branch is never reached. The same holds for
                                            ' id_material_origem two lines below.
                                            Consulta_sql += ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & vbCrLf
                                            Consulta_sql += ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Laudo_Almox, IIf(Not IsNothing(.Cells("ds_laudo_almox").Value), .Cells("ds_laudo_almox").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `id_material_origem` = " & IIf(Id_Material > 0, Id_Material, "NULL") & vbCrLf
                                            ' The source material description, unit and warehouse
                                            ' text are all keyed by Id_Material.
                                            Consulta_sql += ", `descr_material_origem` = " & Clas_Main.Set_String_MySql_Id(Id_Material, IIf(Not IsNothing(.Cells("descr_material_origem").Value), .Cells("descr_material_origem").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `unidade_origem` = " & Clas_Main.Set_String_MySql_Id(Id_Material, IIf(Not IsNothing(.Cells("unidade_origem").Value), .Cells("unidade_origem").Value, ""), True) & vbCrLf
                                            ' A source quantity that is not numeric is written as
                                            ' 0.
                                            Consulta_sql += ", `quantidade_origem` = " & Clas_Main.Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_origem").Value), .Cells("quantidade_origem").Value, 0)) & vbCrLf
                                            Consulta_sql += ", `almox_origem` = " & Clas_Main.Set_String_MySql_Id(Id_Material, IIf(Not IsNothing(.Cells("almox_origem").Value), .Cells("almox_origem").Value, ""), True) & vbCrLf
                                            ' The destination fields are keyed by the same source
                                            ' material id as the origin fields.
                                            Consulta_sql += ", `destino` = " & Clas_Main.Set_String_MySql_Id(Id_Material, IIf(Not IsNothing(.Cells("destino").Value), .Cells("destino").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `unidade_destino` = " & Clas_Main.Set_String_MySql_Id(Id_Material, IIf(Not IsNothing(.Cells("unidade_destino").Value), .Cells("unidade_destino").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `quantidade_destino` = " & Clas_Main.Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_destino").Value), .Cells("quantidade_destino").Value, 0)) & vbCrLf
                                            Consulta_sql += ", `almox_destino` = " & Clas_Main.Set_String_MySql_Id(Id_Material, IIf(Not IsNothing(.Cells("almox_destino").Value), .Cells("almox_destino").Value, ""), True) & vbCrLf
                                            ' The conversion factor is rounded to 5 decimals
                                            ' before formatting. For example, 1.234567 becomes
                                            ' 1.23457, and a non-numeric cell gives 0.
                                            Consulta_sql += ", `vl_fator_conversao` = " & Clas_Main.Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_fator_conversao").Value), .Cells("vl_fator_conversao").Value, 0)), 5)) & vbCrLf
                                            ' The total length is rounded to 2 decimals; for
                                            ' example, 12.3456 becomes 12.35.
                                            Consulta_sql += ", `vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)), 2)) & vbCrLf
                                            ' The total weight is rounded to 5 decimals, like the
                                            ' conversion factor.
                                            Consulta_sql += ", `vl_total_kg` = " & Clas_Main.Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_kg").Value), .Cells("vl_total_kg").Value, 0)), 5)) & vbCrLf
                                            Consulta_sql += ", `padrao` = 0" & vbCrLf
                                            Consulta_sql += ", `ativo` = 1" & vbCrLf
                                            ' This is the same trailing fragment that the header
                                            ' inserts use.
                                            Consulta_sql += Mod_Head.Set_User_Table_Name("", "")
                                            Clas_MySQL.Adodb_Connection.Execute(Consulta_sql)
                                            ' While no header exists yet, this row's id is
                                            ' appended after a comma. Two such rows with ids 41
                                            ' and 42 leave ",41,42". The list is used only if a
                                            ' new header is inserted later in this call.
                                            If Id_Ramal_Ligacao_Dmv = 0 Then Id_Report_Orphans &= "," & Mod_Hand.Get_Last_Insert_ID(Clas_Objetos.CO_Table_Ramal_Ligacao_Laudo_Dmv, Clas_Main.Integracao.BD_Falcon)
                                        End If
                                    End If

                                End With
                            Next
                        End If
                    End With
                End If

            End If

            '************************************************
            '*******************OLD-END**********************
            '************************************************

            '************************************************
            '******************NEW-BEGIN*********************
            '************************************************

            If Not IsNothing(Dmv_Parameters_New) Then

                ' The new header and its two updates are skipped when Id_Table is 0 or below, but
                ' the issue grid is still processed.
                If Dmv_Parameters_New.Id_Table > 0 Then

                    'SETA NEW DMV
                    Id_Ramal_Ligacao_Dmv_New = Dmv_Parameters_New.Id_Table


                    'NEW DMV
                    Consulta_sql = "" & _
                               "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv.Replace("`", "") & "` SET "
                    ' This statement mirrors the old header column for column, with every value
                    ' taken from Dmv_Parameters_New.
                    Consulta_sql += "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                    ' Holds the old header's id when one was inserted, which links the new header
                    ' under it. For example, an old header saved as 500 gives this header
                    ' id_parent 500. Without an old header the value is 0.
                    Consulta_sql += ", `id_parent` = " & CStr(Id_Ramal_Ligacao_Dmv) & vbCrLf
                    Consulta_sql += ", `id_ramal_ligacao` = " & IIf(Dmv_Parameters_New.Id_Table > 0, Dmv_Parameters_New.Id_Table, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Table, IIf(IsNothing(Dmv_Parameters_New.Sg_Table), "", Dmv_Parameters_New.Sg_Table), True) & vbCrLf
                    Consulta_sql += ", `ds_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Table, IIf(IsNothing(Dmv_Parameters_New.Ds_Table), "", Dmv_Parameters_New.Ds_Table), True) & vbCrLf
                    ' id_un_consumidor takes the new Id_Unity, the same unit that the consumer
                    ' update after this insert receives.
                    Consulta_sql += ", `id_un_consumidor` = " & IIf(Dmv_Parameters_New.Id_Unity > 0, Dmv_Parameters_New.Id_Unity, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Table, IIf(IsNothing(Dmv_Parameters_New.Ds_Unity), "", Dmv_Parameters_New.Ds_Unity), True) & vbCrLf
                    Consulta_sql += ", `dt_movimento` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_New.Dt_Moviment, True) & "'" & vbCrLf
                    Consulta_sql += ", `id_tipo_eq_movimento` = " & IIf(Dmv_Parameters_New.Id_Type_Eq_Movement > 0, Dmv_Parameters_New.Id_Type_Eq_Movement, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Eq_Movement, IIf(IsNothing(Dmv_Parameters_New.Sg_Type_Eq_Movement), "", Dmv_Parameters_New.Sg_Type_Eq_Movement), True) & vbCrLf
                    Consulta_sql += ", `ds_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Eq_Movement, IIf(IsNothing(Dmv_Parameters_New.Ds_Type_Eq_Movement), "", Dmv_Parameters_New.Ds_Type_Eq_Movement), True) & vbCrLf
                    Consulta_sql += ", `id_tipo_motivo_movimento` = " & IIf(Dmv_Parameters_New.Id_Type_Motive_Moviment > 0, Dmv_Parameters_New.Id_Type_Motive_Moviment, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Motive_Moviment, IIf(IsNothing(Dmv_Parameters_New.Sg_Type_Motive_Moviment), "", Dmv_Parameters_New.Sg_Type_Motive_Moviment), True) & vbCrLf
                    Consulta_sql += ", `ds_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Motive_Moviment, IIf(IsNothing(Dmv_Parameters_New.Ds_Type_Motive_Moviment), "", Dmv_Parameters_New.Ds_Type_Motive_Moviment), True) & vbCrLf
                    Consulta_sql += ", `observacao` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Dmv_Parameters_New.Observation), "", Dmv_Parameters_New.Observation), True) & "'" & vbCrLf
                    Consulta_sql += ", `validacao` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Dmv_Parameters_New.Validation), "", Dmv_Parameters_New.Validation), True) & "'" & vbCrLf
                    Consulta_sql += ", `id_pat` = " & IIf(Dmv_Parameters_New.Id_Pat > 0, Dmv_Parameters_New.Id_Pat, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_pat` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Pat, IIf(IsNothing(Dmv_Parameters_New.Ds_Pat), "", Dmv_Parameters_New.Ds_Pat), False) & vbCrLf
                    Consulta_sql += ", `id_pat_det` = " & IIf(Dmv_Parameters_New.Id_Pat_Det > 0, Dmv_Parameters_New.Id_Pat_Det, "NULL") & vbCrLf
                    Consulta_sql += ", `modelo` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_New.Pat_Model), "", Dmv_Parameters_New.Pat_Model), False) & vbCrLf
                    Consulta_sql += ", `ordem` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_New.Pat_Orden), "", Dmv_Parameters_New.Pat_Orden), False) & vbCrLf
                    Consulta_sql += ", `sub_ordem` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_New.Pat_Sub_Orden), "", Dmv_Parameters_New.Pat_Sub_Orden), False) & vbCrLf
                    Consulta_sql += ", `id_prj` = " & IIf(Dmv_Parameters_New.Id_Prj > 0, Dmv_Parameters_New.Id_Prj, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_prj` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Prj, IIf(IsNothing(Dmv_Parameters_New.Sg_Prj), "", Dmv_Parameters_New.Sg_Prj), True) & vbCrLf
                    Consulta_sql += ", `ds_prj` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Prj, IIf(IsNothing(Dmv_Parameters_New.Ds_Prj), "", Dmv_Parameters_New.Ds_Prj), True) & vbCrLf
                    Consulta_sql += ", `id_seq_fatd` = " & IIf(Dmv_Parameters_New.Id_Sequence_Os > 0, Dmv_Parameters_New.Id_Sequence_Os, "NULL") & vbCrLf
                    Consulta_sql += ", `id_os_fatd` = " & IIf(Dmv_Parameters_New.Protocol > 0, Dmv_Parameters_New.Protocol, "NULL") & vbCrLf
                    Consulta_sql += ", `id_sub_os_fatd` = " & IIf(Dmv_Parameters_New.SubProtocol > 0, Dmv_Parameters_New.SubProtocol, "NULL") & vbCrLf
                    Consulta_sql += ", `id_regiao` = " & IIf(Dmv_Parameters_New.Id_Region > 0, Dmv_Parameters_New.Id_Region, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_regiao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Region, IIf(IsNothing(Dmv_Parameters_New.Sg_Region), "", Dmv_Parameters_New.Sg_Region), True) & vbCrLf
                    Consulta_sql += ", `ds_regiao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Region, IIf(IsNothing(Dmv_Parameters_New.Ds_Region), "", Dmv_Parameters_New.Ds_Region), True) & vbCrLf
                    Consulta_sql += ", `id_tipo_situacao_dmv` = " & IIf(Dmv_Parameters_New.Id_Type_Situation_Dmv > 0, Dmv_Parameters_New.Id_Type_Situation_Dmv, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Situation_Dmv, IIf(IsNothing(Dmv_Parameters_New.Sg_Type_Situation_Dmv), "", Dmv_Parameters_New.Sg_Type_Situation_Dmv), True) & vbCrLf
                    Consulta_sql += ", `ds_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Situation_Dmv, IIf(IsNothing(Dmv_Parameters_New.Ds_Type_Situation_Dmv), "", Dmv_Parameters_New.Ds_Type_Situation_Dmv), True) & vbCrLf
                    Consulta_sql += ", `id_laudo_almox` = " & IIf(Dmv_Parameters_New.Id_Report_Warehouse > 0, Dmv_Parameters_New.Id_Report_Warehouse, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Report_Warehouse, IIf(IsNothing(Dmv_Parameters_New.Ds_Report_Warehouse), "", Dmv_Parameters_New.Ds_Report_Warehouse), True) & vbCrLf
                    Consulta_sql += ", `id_saida_almox` = " & IIf(Dmv_Parameters_New.Id_Out_Warehouse > 0, Dmv_Parameters_New.Id_Out_Warehouse, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Out_Warehouse, IIf(IsNothing(Dmv_Parameters_New.Ds_Out_Warehouse), "", Dmv_Parameters_New.Ds_Out_Warehouse), True) & vbCrLf
                    Consulta_sql += ", `id_situacao_ramal_ligacao` = " & IIf(Dmv_Parameters_New.Id_Situation_Table > 0, Dmv_Parameters_New.Id_Situation_Table, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Situation_Table, IIf(IsNothing(Dmv_Parameters_New.Sg_Situation_Table), "", Dmv_Parameters_New.Sg_Situation_Table), True) & vbCrLf
                    Consulta_sql += ", `ds_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Situation_Table, IIf(IsNothing(Dmv_Parameters_New.Ds_Situation_Table), "", Dmv_Parameters_New.Ds_Situation_Table), True) & vbCrLf
                    ' As with the old header, a date on or before 1 January 1900 leaves
                    ' dt_instalacao, and on the next line dt_retirado, out of the statement.
                    Consulta_sql += IIf(Dmv_Parameters_New.Dt_Install.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_New.Dt_Install, True) & "'" & vbCrLf, "")
                    Consulta_sql += IIf(Dmv_Parameters_New.Dt_Retired.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_New.Dt_Retired, True) & "'" & vbCrLf, "")
                    Consulta_sql += ", `vl_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_New.Vl_Length > 0, Dmv_Parameters_New.Vl_Length, 0)) & vbCrLf
                    Consulta_sql += ", `vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_New.Vl_Total_Length > 0, Dmv_Parameters_New.Vl_Total_Length, 0)) & vbCrLf
                    Consulta_sql += ", `vl_comprimento_extra` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_New.Vl_Length_Extra > 0, Dmv_Parameters_New.Vl_Length_Extra, 0)) & vbCrLf
                    Consulta_sql += ", `vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_New.Vl_Total_Kilo_Phase > 0, Dmv_Parameters_New.Vl_Total_Kilo_Phase, 0)) & vbCrLf
                    Consulta_sql += ", `vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_New.Vl_Total_Kilo_Neutral > 0, Dmv_Parameters_New.Vl_Total_Kilo_Neutral, 0)) & vbCrLf
                    Consulta_sql += ", `km_rede` = " & Clas_Main.Set_Double_MySql(IIf(Dmv_Parameters_New.Vl_Kilometer_Grid > 0, Dmv_Parameters_New.Vl_Kilometer_Grid, 0)) & vbCrLf
                    Consulta_sql += ", `id_material_almox_fase` = " & IIf(Dmv_Parameters_New.Id_Material_Warehouse_Phase > 0, Dmv_Parameters_New.Id_Material_Warehouse_Phase, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_material_almox_fase` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Material_Warehouse_Phase, IIf(IsNothing(Dmv_Parameters_New.Ds_Material_Warehouse_Phase), "", Dmv_Parameters_New.Ds_Material_Warehouse_Phase), False) & vbCrLf
                    Consulta_sql += ", `id_material_almox_neutro` = " & IIf(Dmv_Parameters_New.Id_Material_Warehouse_Neutral > 0, Dmv_Parameters_New.Id_Material_Warehouse_Neutral, "NULL") & vbCrLf
                    Consulta_sql += ", `ds_material_almox_neutro` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Material_Warehouse_Neutral, IIf(IsNothing(Dmv_Parameters_New.Ds_Material_Warehouse_Neutral), "", Dmv_Parameters_New.Ds_Material_Warehouse_Neutral), False) & vbCrLf
                    Consulta_sql += ", `id_segmento_condutor` = " & IIf(Dmv_Parameters_New.Id_Segment_Conductor > 0, Dmv_Parameters_New.Id_Segment_Conductor, "NULL") & vbCrLf
                    Consulta_sql += ", `sg_segmento_condutor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Segment_Conductor, IIf(IsNothing(Dmv_Parameters_New.Sg_Segment_Conductor), "", Dmv_Parameters_New.Sg_Segment_Conductor), False) & vbCrLf
                    Consulta_sql += ", `ds_segmento_condutor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Segment_Conductor, IIf(IsNothing(Dmv_Parameters_New.Ds_Segment_Conductor), "", Dmv_Parameters_New.Ds_Segment_Conductor), False) & vbCrLf
                    Consulta_sql += ", `qt_fios` = " & IIf(Dmv_Parameters_New.Amount_Yarn > 0, Dmv_Parameters_New.Amount_Yarn, 0) & vbCrLf
                    Consulta_sql += ", `qt_fases` = " & IIf(Dmv_Parameters_New.Amount_Phases > 0, Dmv_Parameters_New.Amount_Phases, 0) & vbCrLf
                    Consulta_sql += ", `desativa` = " & IIf(Dmv_Parameters_New.Deactivates, 1, 0) & vbCrLf
                    ' zlc, zona, livro and conta are built from the new identifiers, with the same
                    ' joining and escaping as in the old header.
                    Consulta_sql += ", `zlc` = '" & CStr(IIf(Not IsNothing(Dmv_Parameters_New.Identifier_Zone), Dmv_Parameters_New.Identifier_Zone, "") & IIf(Not IsNothing(Dmv_Parameters_New.Identifier_Book), Dmv_Parameters_New.Identifier_Book, "") & IIf(Not IsNothing(Dmv_Parameters_New.Identifier_Account), Dmv_Parameters_New.Identifier_Account, "")).Replace("\", "\\").Replace("'", "''") & "'" & vbCrLf
                    Consulta_sql += ", `zona` = " & If(IsNothing(Dmv_Parameters_New.Identifier_Zone), "NULL", "'" & Dmv_Parameters_New.Identifier_Zone.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Consulta_sql += ", `livro` = " & If(IsNothing(Dmv_Parameters_New.Identifier_Book), "NULL", "'" & Dmv_Parameters_New.Identifier_Book.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Consulta_sql += ", `conta` = " & If(IsNothing(Dmv_Parameters_New.Identifier_Account), "NULL", "'" & Dmv_Parameters_New.Identifier_Account.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    ' ctrl_par again reflects whether the new Validation contains non-whitespace
                    ' text.
                    Consulta_sql += ", `ctrl_par` = " & IIf(IIf(IsNothing(Dmv_Parameters_New.Validation), "", Dmv_Parameters_New.Validation).Trim.Length > 0, 1, 0) & vbCrLf
                    Consulta_sql += ", `padrao` = 0" & vbCrLf
                    Consulta_sql += ", `ativo` = 1" & vbCrLf
                    Consulta_sql += Mod_Head.Set_User_Table_Name("", "")
                    ' A failure here goes to the Catch. Write-off rows already saved with
                    ' id_parent 0 then stay unlinked, unless the ROLLBACK undoes them.
                    Clas_MySQL.Adodb_Connection.Execute(Consulta_sql)
                    'SETA ID DMV NULO
                    If Id_Ramal_Ligacao_Dmv = 0 Then
                        ' When an old header was inserted, the value already holds that header's
                        ' id and is kept. The issue rows below then hang off the old header, not
                        ' this one. Only when no old header was written does this take the new
                        ' header's id, which the write-off rows stored before it then take.
                        Id_Ramal_Ligacao_Dmv = Mod_Hand.Get_Last_Insert_ID(Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv, Clas_Main.Integracao.BD_Falcon)
                        ' Receives the write-off table, the new header id and the comma-led id
                        ' list collected while no header existed. It is reached only in the branch
                        ' where the new header is the first one.
                        Link_Report_Rows(Clas_Objetos.CO_Table_Ramal_Ligacao_Laudo_Dmv, Id_Ramal_Ligacao_Dmv, Id_Report_Orphans)
                    End If

                    ' Same Amount_Unity rule as for the old header, but here the situation passed
                    ' is Id_Call_Extension_Situation_Installed. The consumer update that follows
                    ' passes Id_Table, where the old block passed 0.
                    If Dmv_Parameters_New.Amount_Unity <= 1 Then

                        'ATUALIZA SITUÇÃO RAMAL LIGADO
                        Resultado = Upd_Call_Extension_Situation(Dmv_Parameters_New.Id_Table,
                                                                 Mod_Business_Rules.Id_Call_Extension_Situation_Installed,
                                                                 Dmv_Parameters_New.Dt_Moviment,
                                                                 0,
                                                                 False)

                    End If
                    'ATUALIZA DADOS NO CONSUMIDOR
                    Resultado = Upd_Un_Consumer_Call_Extension(Dmv_Parameters_New.Id_Table, Dmv_Parameters_New.Id_Unity)


                End If

                'IDENTIFICA SE EXISTE ITENS PLANILHA DE SAIDA ALMOXARIFADO
                If Not IsNothing(DataGridView_Owner_Out) Then

                    ' Each qualifying row of the issue grid becomes one row in
                    ' CO_Table_Ramal_Ligacao_Saida_Dmv. This grid reads its material id from the
                    ' id_material column, while the write-off grid uses id_material_origem.
                    With DataGridView_Owner_Out
                        If .Rows.Count > 0 Then
                            For Each Linha As DataGridViewRow In .Rows
                                With Linha

                                    ' As in the write-off grid, a non-numeric or Nothing cell
                                    ' becomes 0 and the row is then skipped below.
                                    Id_Saida_Almox = IIf(IsNumeric(.Cells("id_saida_almox").Value), .Cells("id_saida_almox").Value, 0)
                                    Id_Material = IIf(IsNumeric(.Cells("id_material").Value), .Cells("id_material").Value, 0)
                                    Id_Prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)

                                    'INSERE AS SAIDAS ALMOX NA TABELA DMV SAIDA
                                    If Id_Saida_Almox > 0 Then
                                        ' Rows without both a positive issue id and a positive
                                        ' material id are skipped.
                                        If Id_Material > 0 Then
                                            'INSERE ITENS DMV ALMOX
                                            Consulta_sql = "" & _
                                                "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & Clas_Objetos.CO_Table_Ramal_Ligacao_Saida_Dmv.Replace("`", "") & "` SET " & vbCrLf
                                            ' Every issue row is timestamped by the server when it
                                            ' is inserted.
                                            Consulta_sql += "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf
                                            ' The parent is the old header when one was inserted,
                                            ' otherwise the new header, and 0 when neither was
                                            ' written. Unlike write-off rows, issue rows saved
                                            ' with id_parent 0 are not collected for later
                                            ' linking.
                                            Consulta_sql += ", `id_parent` = " & Id_Ramal_Ligacao_Dmv & vbCrLf
                                            Consulta_sql += ", `id_prj` = " & IIf(Id_Prj > 0, Id_Prj, "NULL") & vbCrLf
                                            Consulta_sql += ", `sg_prj` = " & Clas_Main.Set_String_MySql_Id(Id_Prj, IIf(Not IsNothing(.Cells("sg_prj").Value), .Cells("sg_prj").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `ds_prj` = " & Clas_Main.Set_String_MySql_Id(Id_Prj, IIf(Not IsNothing(.Cells("ds_prj").Value), .Cells("ds_prj").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & vbCrLf
                                            Consulta_sql += ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Saida_Almox, IIf(Not IsNothing(.Cells("ds_saida_almox").Value), .Cells("ds_saida_almox").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `id_material` = " & IIf(Id_Material > 0, Id_Material, "NULL") & vbCrLf
                                            ' The description and unit text are keyed by the row's
                                            ' material id.
                                            Consulta_sql += ", `descricao` = " & Clas_Main.Set_String_MySql_Id(Id_Material, IIf(Not IsNothing(.Cells("descricao").Value), .Cells("descricao").Value, ""), True) & vbCrLf
                                            Consulta_sql += ", `unidade` = " & Clas_Main.Set_String_MySql_Id(Id_Material, IIf(Not IsNothing(.Cells("unidade").Value), .Cells("unidade").Value, ""), True) & vbCrLf
                                            ' The requested, issued and returned quantities each
                                            ' fall back to 0 when their cell is not numeric.
                                            Consulta_sql += ", `quantidade_requisitada` = " & Clas_Main.Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_requisitada").Value), .Cells("quantidade_requisitada").Value, 0)) & vbCrLf
                                            Consulta_sql += ", `quantidade_saida` = " & Clas_Main.Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_saida").Value), .Cells("quantidade_saida").Value, 0)) & vbCrLf
                                            Consulta_sql += ", `quantidade_devolvida` = " & Clas_Main.Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_devolvida").Value), .Cells("quantidade_devolvida").Value, 0)) & vbCrLf
                                            ' Same rounding as the write-off rows: 5 decimals for
                                            ' the factor and weight, 2 for the length.
                                            Consulta_sql += ", `vl_fator_conversao` = " & Clas_Main.Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_fator_conversao").Value), .Cells("vl_fator_conversao").Value, 0)), 5)) & vbCrLf
                                            Consulta_sql += ", `vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)), 2)) & vbCrLf
                                            Consulta_sql += ", `vl_total_kg` = " & Clas_Main.Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_kg").Value), .Cells("vl_total_kg").Value, 0)), 5)) & vbCrLf
                                            Consulta_sql += ", `padrao` = 0" & vbCrLf
                                            Consulta_sql += ", `ativo` = 1" & vbCrLf
                                            Consulta_sql += Mod_Head.Set_User_Table_Name("", "")
                                            ' No id is read back after this insert, because no
                                            ' later step refers to these rows.
                                            Clas_MySQL.Adodb_Connection.Execute(Consulta_sql)
                                        End If
                                    End If

                                End With
                            Next
                        End If
                    End With
                End If

            End If


            ' Reached only when no exception occurred. Resultado holds the outcome of the last
            ' situation or consumer update that ran, so an earlier False can be replaced by a
            ' later True.
            Return Resultado

            '************************************************
            '******************NEW-END***********************
            '************************************************

        Catch ex As Exception

            'IDENTIFICA A EXISTENCIA DE ERRO NO BANCO DE DADOS
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then
                ' Shows the most recent entry of the connection's Errors collection, found at
                ' index Count - 1.
                MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors.Item(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' ROLLBACK is sent on the same connection. It undoes this call's inserts and
                ' updates only if a transaction was open on that connection.
                Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
            Else
                ' Errors that the connection did not record, such as a grid column name that does
                ' not exist, are shown with the exception's own message, and no ROLLBACK is sent.
                MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Every exception path returns False, whatever rows were already written before the
            ' failure.
            Return False

        End Try

    End Function

#End Region

End Module
