' Records one notable-point movement as a set of linked rows, then queues follow-up updates for
' the points involved. Add_Notable_Point_Dmv reads four grids in a fixed order: removed points,
' reports, installed points and exits. For each valid grid row it inserts one row into the
' movement, report or exit table, and each insert runs at once on the shared Adodb_Connection. The
' first point row inserted becomes the parent, and its id goes into id_parent of every row stored
' after it; report rows stored before a parent exists are linked afterwards through
' Link_Report_Rows. Status updates for each point, plus transfer queries when the form rule is a
' replacement, are only collected as text and run together by Execute_Job after all inserts have
' gone through.
Imports System.Reflection
Imports ADODB
Imports GemBox.Spreadsheet
Imports Falcon_Sup
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL

Partial Public Module Mod_Query

    ''' <summary>
    ''' Returns True once every insert and the final Execute_Job call finish without an exception,
    ''' and False after an error message otherwise. The grids are read as DataGridView_Owner_Old,
    ''' DataGridView_Owner_Report, DataGridView_Owner_New, then DataGridView_Owner_Out, and that
    ''' order decides which row becomes the parent and which id_parent each later row gets.
    ''' Parameters_Forms may be Nothing, and then no transfer queries are built.
    ''' </summary>
    Public Function Add_Notable_Point_Dmv(ByRef DataGridView_Owner_New As DataGridView, ByRef DataGridView_Owner_Old As DataGridView, ByRef DataGridView_Owner_Report As DataGridView, ByRef DataGridView_Owner_Out As DataGridView, Parameters_Forms As Clas_Forms.Call_Forms) As Boolean

        ' Collects the transfer queries for a replacement; the final Execute_Job call runs them
        ' before sql_pos_job.
        Dim sql As String = String.Empty
        ' Collects one status update per removed or installed point, joined by line breaks, so
        ' they run only after all inserts are done.
        Dim sql_pos_job As String = String.Empty
        ' Reused for each single INSERT: rebuilt from scratch for every grid row and executed
        ' straight away.
        Dim sql_pre_job As String = String.Empty
        ' Stays 0 until the first point row is inserted. From then on it holds that row's
        ' generated id, which is written into id_parent of every later row. The parent row itself
        ' is stored with id_parent 0.
        Dim id_parent As Double = 0
        ' Ids of report rows stored while id_parent was still 0, each after a comma.
        Dim id_report_orphans As String = String.Empty
        Dim id_eq_mov As Long = 0
        Dim id_notable_point As Double = 0
        ' Holds the id of the last valid removed row, because each valid row overwrites it; the
        ' replacement transfer uses this value.
        Dim id_replaced_notable_point As Double = 0
        ' Holds the id of the last valid installed row, overwritten in the same way.
        Dim id_installed_notable_point As Double = 0
        Dim id_notable_point_location As Long = 0
        Dim id_notable_point_movement As Long = 0
        Dim id_notable_point_movement_class As Long = 0
        Dim id_tipo_pnt_causas As Long = 0
        Dim id_prj As Double = 0
        Dim id_pat As Double = 0
        Dim id_pat_det As Double = 0
        Dim id_seq_fatd As Double = 0
        Dim id_os_fatd As Double = 0
        Dim id_sub_os_fatd As Integer = 0
        Dim id_regiao As Long = 0
        Dim id_notable_point_situation_dmv As Long = 0
        Dim id_notable_point_situation As Double = 0
        Dim id_caracteristica As Double = 0
        Dim dt_instalacao As DateTime = Nothing
        Dim dt_retirado As DateTime = Nothing
        Dim desativa As Boolean = False
        ' Left as Nothing, which for a Date means year 1, unless a valid installed row sets it.
        ' The replacement check near the end needs a year after 1900.
        Dim dt_movimento As Date = Nothing
        Dim id_material_almox As Double = 0
        Dim id_laudo_almox As Double = 0
        Dim id_material_origem As Double = 0
        Dim id_saida_almox As Double = 0
        Dim id_material As Double = 0

        ' Inserts run one at a time through Adodb_Connection.Execute. An exception partway through
        ' leaves the earlier inserts already sent and skips Execute_Job entirely.
        Try

            With DataGridView_Owner_Old

                If .Rows.Count > 0 Then

                    For Each row As DataGridViewRow In .Rows

                        With row

                            ' A blank or non-numeric cell gives 0, which skips the row, for
                            ' example an empty new row at the bottom of the grid.
                            id_notable_point = IIf(IsNumeric(.Cells("id_ponto_notavel").Value), .Cells("id_ponto_notavel").Value, 0)

                            If id_notable_point > 0 Then

                                id_replaced_notable_point = id_notable_point
                                ' Every value below comes from the same row with the same
                                ' fallback: a missing or non-numeric cell becomes 0, and later
                                ' NULL in the statement.
                                id_notable_point_movement = IIf(IsNumeric(.Cells("id_tipo_pnt_movimento").Value), .Cells("id_tipo_pnt_movimento").Value, 0)
                                id_tipo_pnt_causas = IIf(IsNumeric(.Cells("id_tipo_pnt_causas").Value), .Cells("id_tipo_pnt_causas").Value, 0)
                                id_notable_point_movement_class = IIf(IsNumeric(.Cells("id_tipo_pnt_mov_clas").Value), .Cells("id_tipo_pnt_mov_clas").Value, 0)
                                id_eq_mov = IIf(IsNumeric(.Cells("id_tipo_eq_movimento").Value), .Cells("id_tipo_eq_movimento").Value, 0)
                                ' CLng rounds to a whole number with banker's rounding before the
                                ' value is stored in a Double, so 2.5 becomes 2 and 3.5 becomes 4.
                                id_material_almox = CLng(IIf(IsNumeric(.Cells("id_material_almox").Value), .Cells("id_material_almox").Value, 0))
                                id_prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)
                                id_pat = IIf(IsNumeric(.Cells("id_pat").Value), .Cells("id_pat").Value, 0)
                                id_pat_det = IIf(IsNumeric(.Cells("id_pat_det").Value), .Cells("id_pat_det").Value, 0)
                                id_seq_fatd = IIf(IsNumeric(.Cells("id_seq_fatd").Value), .Cells("id_seq_fatd").Value, 0)
                                id_os_fatd = IIf(IsNumeric(.Cells("id_os_fatd").Value), .Cells("id_os_fatd").Value, 0)
                                id_sub_os_fatd = IIf(IsNumeric(.Cells("id_sub_os_fatd").Value), .Cells("id_sub_os_fatd").Value, 0)
                                id_regiao = IIf(IsNumeric(.Cells("id_regiao").Value), .Cells("id_regiao").Value, 0)
                                id_notable_point_situation_dmv = IIf(IsNumeric(.Cells("id_tipo_situacao_dmv").Value), .Cells("id_tipo_situacao_dmv").Value, 0)
                                id_notable_point_situation = CLng(IIf(IsNumeric(.Cells("id_situacao_ponto_notavel").Value), .Cells("id_situacao_ponto_notavel").Value, 0))
                                id_caracteristica = CLng(IIf(IsNumeric(.Cells("id_caracteristica").Value), .Cells("id_caracteristica").Value, 0))
                                ' A cell that is not a date gives the string 01/01/1900, converted
                                ' to DateTime. That date serves as the "no date" marker tested
                                ' when the date columns are written.
                                dt_instalacao = IIf(IsDate(.Cells("dt_instalacao").Value), .Cells("dt_instalacao").Value, "01/01/1900")
                                dt_retirado = IIf(IsDate(.Cells("dt_retirado").Value), .Cells("dt_retirado").Value, "01/01/1900")
                                ' Decides whether the status update queued for this point uses the
                                ' deactivated or the retired situation.
                                desativa = IIf(.Cells("desativa").Value = 1, True, False)

                                ' Backticks are stripped from the schema and table names so they
                                ' cannot close the quoted identifier early. The columns follow as
                                ' SET assignments, and only the first has no leading comma.
                                sql_pre_job = "INSERT INTO `" + Clas_Main.Integracao.BD_Falcon.Replace("`", "") + "`.`" + Clas_Objetos.CO_Table_Ponto_Notavel_Dmv.Replace("`", "") + "` SET "
                                sql_pre_job &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                                sql_pre_job &= ", `id_parent` = " + CStr(id_parent) + vbCrLf
                                ' Each id column follows one pattern: a positive id is written as
                                ' a number, and 0 or a negative value becomes NULL. IIf returns
                                ' Object, so & turns either branch into text.
                                sql_pre_job &= ", `id_ponto_notavel` = " & IIf(id_replaced_notable_point > 0, id_replaced_notable_point, "NULL") & vbCrLf
                                ' The sg_ and ds_ text columns pass Set_String_MySql_Id the id
                                ' they belong to together with the cell value.
                                sql_pre_job &= ", `sg_ponto_notavel` = " + Set_String_MySql_Id(id_replaced_notable_point, .Cells("sg_ponto_notavel").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_ponto_notavel` = " + Set_String_MySql_Id(id_replaced_notable_point, .Cells("ds_ponto_notavel").Value, True) + vbCrLf
                                ' The movement date here is read straight from the cell, not from
                                ' a checked variable.
                                sql_pre_job &= ", `dt_movimento` = '" + Set_Date_MySql(.Cells("dt_movimento").Value, True) + "'" + vbCrLf
                                sql_pre_job &= ", `id_tipo_eq_movimento` = " & IIf(id_eq_mov > 0, id_eq_mov, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_eq_movimento` = " + Set_String_MySql_Id(id_eq_mov, .Cells("sg_tipo_eq_movimento").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_eq_movimento` = " + Set_String_MySql_Id(id_eq_mov, .Cells("ds_tipo_eq_movimento").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_tipo_pnt_movimento` = " & IIf(id_notable_point_movement > 0, id_notable_point_movement, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_pnt_movimento` = " + Set_String_MySql_Id(id_notable_point_movement, .Cells("sg_tipo_pnt_movimento").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_pnt_movimento` = " + Set_String_MySql_Id(id_notable_point_movement, .Cells("ds_tipo_pnt_movimento").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_tipo_pnt_mov_clas` = " & IIf(id_notable_point_movement_class > 0, id_notable_point_movement_class, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_pnt_mov_clas` = " + Set_String_MySql_Id(id_notable_point_movement_class, .Cells("sg_tipo_pnt_mov_clas").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_pnt_mov_clas` = " + Set_String_MySql_Id(id_notable_point_movement_class, .Cells("ds_tipo_pnt_mov_clas").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_tipo_pnt_causas` = " & IIf(id_tipo_pnt_causas > 0, id_tipo_pnt_causas, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_pnt_causas` = " + Set_String_MySql_Id(id_tipo_pnt_causas, .Cells("sg_tipo_pnt_causas").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_pnt_causas` = " + Set_String_MySql_Id(id_tipo_pnt_causas, .Cells("ds_tipo_pnt_causas").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_prj` = " & IIf(id_prj > 0, id_prj, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_prj` = " + Set_String_MySql_Id(id_prj, row.Cells("sg_prj").Value.ToString, True) + vbCrLf
                                sql_pre_job &= ", `ds_prj` = " + Set_String_MySql_Id(id_prj, .Cells("ds_prj").Value, True) + vbCrLf
                                sql_pre_job &= ", `observacao` = '" + Set_String_MySql(.Cells("observacao").Value, True) + "'" + vbCrLf
                                sql_pre_job &= ", `validacao` = '" + Set_String_MySql(.Cells("validacao").Value, True) + "'" + vbCrLf
                                sql_pre_job &= ", `id_pat` = " & IIf(id_pat > 0, id_pat, "NULL") & vbCrLf
                                ' The pattern fields pass False as the last argument, where the
                                ' other text columns pass True.
                                sql_pre_job &= ", `ds_pat` = " + Set_String_MySql_Id(id_pat, .Cells("ds_pat").Value, False) + vbCrLf
                                sql_pre_job &= ", `id_pat_det` = " & IIf(id_pat_det > 0, id_pat_det, "NULL") & vbCrLf
                                sql_pre_job &= ", `modelo` = " + Set_String_MySql_Id(id_pat_det, .Cells("modelo").Value, False) + vbCrLf
                                sql_pre_job &= ", `ordem` = " + Set_String_MySql_Id(id_pat_det, .Cells("ordem").Value, False) + vbCrLf
                                sql_pre_job &= ", `sub_ordem` = " + Set_String_MySql_Id(id_pat_det, .Cells("sub_ordem").Value, False) + vbCrLf
                                sql_pre_job &= ", `id_seq_fatd` = " & IIf(id_seq_fatd > 0, id_seq_fatd, "NULL") & vbCrLf
                                sql_pre_job &= ", `id_os_fatd` = " & IIf(id_os_fatd > 0, id_os_fatd, "NULL") & vbCrLf
                                sql_pre_job &= ", `id_sub_os_fatd` = " & IIf(id_sub_os_fatd > 0, id_sub_os_fatd, "NULL") & vbCrLf
                                sql_pre_job &= ", `id_regiao` = " & IIf(id_regiao > 0, id_regiao, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_regiao` = " + Set_String_MySql_Id(id_regiao, .Cells("sg_regiao").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_regiao` = " + Set_String_MySql_Id(id_regiao, .Cells("ds_regiao").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_tipo_situacao_dmv` = " & IIf(id_notable_point_situation_dmv > 0, id_notable_point_situation_dmv, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_situacao_dmv` = " + Set_String_MySql_Id(id_notable_point_situation_dmv, .Cells("sg_tipo_situacao_dmv").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_situacao_dmv` = " + Set_String_MySql_Id(id_notable_point_situation_dmv, .Cells("ds_tipo_situacao_dmv").Value, True) + vbCrLf
                                ' Removed and installed rows always store no report and no exit.
                                ' Those are kept in their own tables and tied to the movement
                                ' through id_parent.
                                sql_pre_job &= ", `id_laudo_almox` = NULL" + vbCrLf
                                sql_pre_job &= ", `ds_laudo_almox` = ''" + vbCrLf
                                sql_pre_job &= ", `id_saida_almox` = NULL" + vbCrLf
                                sql_pre_job &= ", `ds_saida_almox` = ''" + vbCrLf
                                sql_pre_job &= ", `id_situacao_ponto_notavel` = " & IIf(id_notable_point_situation > 0, id_notable_point_situation, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_situacao_ponto_notavel` = " + Set_String_MySql_Id(id_notable_point_situation, .Cells("sg_situacao_ponto_notavel").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_situacao_ponto_notavel` = " + Set_String_MySql_Id(id_notable_point_situation, .Cells("ds_situacao_ponto_notavel").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_caracteristica` = " & IIf(id_caracteristica > 0, id_caracteristica, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_caracteristica` = " + Set_String_MySql_Id(id_caracteristica, .Cells("sg_caracteristica").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_caracteristica` = " + Set_String_MySql_Id(id_caracteristica, .Cells("ds_caracteristica").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_material_almox` = " & IIf(id_material_almox > 0, id_material_almox, "NULL") & vbCrLf
                                sql_pre_job &= ", `ds_material_almox` = " + Set_String_MySql_Id(id_material_almox, .Cells("ds_material_almox").Value, True) + vbCrLf
                                ' A non-numeric quantity is stored as 0.
                                sql_pre_job &= ", `quantidade` = " + Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade").Value), .Cells("quantidade").Value, 0)) + vbCrLf
                                ' IIf evaluates both branches, so Set_Date_MySql runs even for the
                                ' 1900 marker. The column is added only when the date is after 1
                                ' January 1900, so a 1900-01-01 value leaves dt_instalacao out of
                                ' the INSERT.
                                sql_pre_job &= IIf(dt_instalacao.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" + Set_Date_MySql(dt_instalacao, True) + "'" + vbCrLf, "")
                                sql_pre_job &= IIf(dt_retirado.Date > CDate("01/01/1900"), ", `dt_retirado` = '" + Set_Date_MySql(dt_retirado, True) + "'" + vbCrLf, "")
                                sql_pre_job &= ", `desativa` = " & IIf(.Cells("desativa").Value, 1, 0) & vbCrLf
                                ' ctrl_par is 1 when the validation text has any non-space
                                ' character, so " x " gives 1 and "   " gives 0.
                                sql_pre_job &= ", `ctrl_par` = " & IIf(.Cells("validacao").Value.Trim.Length > 0, 1, 0) & vbCrLf
                                sql_pre_job &= ", `padrao` = 0" + vbCrLf
                                sql_pre_job &= ", `ativo` = 1" + vbCrLf
                                sql_pre_job &= Set_User_Table_Name("", "")

                                ' Runs now, before the next row is read, so that
                                ' Get_Last_Insert_ID just below returns this row's id.
                                Adodb_Connection.Execute(sql_pre_job)

                                ' Only the first valid removed row becomes the parent. Example:
                                ' with ids 0, 57 and 60 in the grid, the 0 row is skipped and 57
                                ' is stored with id_parent 0. Its new id, say 900, is then written
                                ' into row 60 and every row after it.
                                If id_parent = 0 Then
                                    id_parent = Get_Last_Insert_ID(Clas_Objetos.CO_Table_Ponto_Notavel_Dmv, Integracao.BD_Falcon)
                                End If

                                ' Queues the status update for the removed point. A line break is
                                ' added only when the list already holds text, so one point gives
                                ' one statement and three give three statements joined by two
                                ' breaks.
                                sql_pos_job &= IIf(sql_pos_job.Trim.Length > 0, vbCrLf, "") & Get_Query_Job_Upd_Notable_Point(id_replaced_notable_point, IIf(desativa, Id_Notable_Point_Situation_Deactive, Id_Notable_Point_Situation_Retired), .Cells("dt_movimento").Value)

                            End If

                        End With

                    Next

                End If

            End With

            ' Runs after the removed points so that id_parent is already set when one of them was
            ' valid. If none was, these rows are stored with id_parent 0 and their ids are kept, so
            ' the installed row that becomes the parent links them.
            With DataGridView_Owner_Report

                If .Rows.Count > 0 Then

                    For Each row As DataGridViewRow In .Rows

                        With row

                            ' Only rows with both a positive report id and a positive
                            ' source-material id are stored; any other row is skipped without
                            ' error.
                            id_laudo_almox = IIf(IsNumeric(.Cells("id_laudo_almox").Value), .Cells("id_laudo_almox").Value, 0)
                            id_material_origem = IIf(IsNumeric(.Cells("id_material_origem").Value), .Cells("id_material_origem").Value, 0)

                            ' id_prj is re-read from each report row, replacing the value left by
                            ' the removed rows.
                            id_prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)

                            If id_laudo_almox > 0 AndAlso id_material_origem > 0 Then

                                ' Report rows go to the report table with the same backtick
                                ' stripping and NULL rules as the point rows.
                                sql_pre_job = "INSERT INTO `" + Clas_Main.Integracao.BD_Falcon.Replace("`", "") + "`.`" + Clas_Objetos.CO_Table_Ponto_Notavel_Laudo_Dmv.Replace("`", "") + "` SET " & vbCrLf
                                sql_pre_job &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf
                                sql_pre_job &= ", `id_parent` = " + CStr(id_parent) + vbCrLf
                                sql_pre_job &= ", `id_prj` = " & IIf(id_prj > 0, id_prj, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_prj` = " + Set_String_MySql_Id(id_prj, .Cells("sg_prj").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_prj` = " + Set_String_MySql_Id(id_prj, .Cells("ds_prj").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_laudo_almox` = " & IIf(id_laudo_almox > 0, id_laudo_almox, "NULL") & vbCrLf
                                sql_pre_job &= ", `ds_laudo_almox` = " + Set_String_MySql_Id(id_laudo_almox, .Cells("ds_laudo_almox").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_material_origem` = " & IIf(id_material_origem > 0, id_material_origem, "NULL") & vbCrLf
                                sql_pre_job &= ", `descr_material_origem` = " + Set_String_MySql_Id(id_material_origem, .Cells("descr_material_origem").Value, True) + vbCrLf
                                sql_pre_job &= ", `unidade_origem` = " + Set_String_MySql_Id(id_material_origem, .Cells("unidade_origem").Value, True) + vbCrLf
                                ' A non-numeric quantity is written as 0 through Set_Double_MySql,
                                ' here and for the destination quantity.
                                sql_pre_job &= ", `quantidade_origem` = " + Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_origem").Value), .Cells("quantidade_origem").Value, 0)) + vbCrLf
                                sql_pre_job &= ", `almox_origem` = " + Set_String_MySql_Id(id_material_origem, .Cells("almox_origem").Value, True) + vbCrLf
                                sql_pre_job &= ", `destino` = " + Set_String_MySql_Id(id_material_origem, .Cells("destino").Value, True) + vbCrLf
                                sql_pre_job &= ", `unidade_destino` = " + Set_String_MySql_Id(id_material_origem, .Cells("unidade_destino").Value, True) + vbCrLf
                                sql_pre_job &= ", `quantidade_destino` = " + Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_destino").Value), .Cells("quantidade_destino").Value, 0)) + vbCrLf
                                sql_pre_job &= ", `almox_destino` = " + Set_String_MySql_Id(id_material_origem, .Cells("almox_destino").Value, True) + vbCrLf
                                sql_pre_job &= ", `padrao` = 0" + vbCrLf
                                sql_pre_job &= ", `ativo` = 1" + vbCrLf
                                sql_pre_job &= Set_User_Table_Name("", "")

                                Adodb_Connection.Execute(sql_pre_job)
                                ' Runs right after the insert so the id read belongs to this row.
                                ' With no parent yet and two report rows given ids 31 and 32, the
                                ' list becomes ",31,32".
                                If id_parent = 0 Then id_report_orphans &= "," & Get_Last_Insert_ID(Clas_Objetos.CO_Table_Ponto_Notavel_Laudo_Dmv, Integracao.BD_Falcon)

                            End If

                        End With

                    Next

                End If

            End With

            ' If no removed row was valid, the first installed row becomes the parent instead, and
            ' the report rows above, stored before any parent existed, are linked to it.
            With DataGridView_Owner_New

                If .Rows.Count > 0 Then

                    For Each row As DataGridViewRow In .Rows

                        With row

                            ' Rows are chosen as in the removed grid: a blank or non-numeric id
                            ' gives 0 and the row is skipped.
                            id_notable_point = IIf(IsNumeric(.Cells("id_ponto_notavel").Value), .Cells("id_ponto_notavel").Value, 0)

                            If id_notable_point > 0 Then

                                id_installed_notable_point = id_notable_point
                                ' The movement date of the last valid installed row wins, and it
                                ' later decides whether replacement transfers are queued.
                                dt_movimento = IIf(IsDate(.Cells("dt_movimento").Value), .Cells("dt_movimento").Value, "01/01/1900")
                                id_notable_point_movement = IIf(IsNumeric(.Cells("id_tipo_pnt_movimento").Value), .Cells("id_tipo_pnt_movimento").Value, 0)
                                id_tipo_pnt_causas = IIf(IsNumeric(.Cells("id_tipo_pnt_causas").Value), .Cells("id_tipo_pnt_causas").Value, 0)
                                id_notable_point_movement_class = IIf(IsNumeric(.Cells("id_tipo_pnt_mov_clas").Value), .Cells("id_tipo_pnt_mov_clas").Value, 0)
                                id_eq_mov = IIf(IsNumeric(.Cells("id_tipo_eq_movimento").Value), .Cells("id_tipo_eq_movimento").Value, 0)
                                id_material_almox = CLng(IIf(IsNumeric(.Cells("id_material_almox").Value), .Cells("id_material_almox").Value, 0))
                                id_prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)
                                id_pat = IIf(IsNumeric(.Cells("id_pat").Value), .Cells("id_pat").Value, 0)
                                id_pat_det = IIf(IsNumeric(.Cells("id_pat_det").Value), .Cells("id_pat_det").Value, 0)
                                id_seq_fatd = IIf(IsNumeric(.Cells("id_seq_fatd").Value), .Cells("id_seq_fatd").Value, 0)
                                id_os_fatd = IIf(IsNumeric(.Cells("id_os_fatd").Value), .Cells("id_os_fatd").Value, 0)
                                id_sub_os_fatd = IIf(IsNumeric(.Cells("id_sub_os_fatd").Value), .Cells("id_sub_os_fatd").Value, 0)
                                id_regiao = IIf(IsNumeric(.Cells("id_regiao").Value), .Cells("id_regiao").Value, 0)
                                id_notable_point_situation_dmv = IIf(IsNumeric(.Cells("id_tipo_situacao_dmv").Value), .Cells("id_tipo_situacao_dmv").Value, 0)
                                id_notable_point_situation = CLng(IIf(IsNumeric(.Cells("id_situacao_ponto_notavel").Value), .Cells("id_situacao_ponto_notavel").Value, 0))
                                id_caracteristica = CLng(IIf(IsNumeric(.Cells("id_caracteristica").Value), .Cells("id_caracteristica").Value, 0))
                                dt_instalacao = IIf(IsDate(.Cells("dt_instalacao").Value), .Cells("dt_instalacao").Value, "01/01/1900")
                                dt_retirado = IIf(IsDate(.Cells("dt_retirado").Value), .Cells("dt_retirado").Value, "01/01/1900")
                                ' Installed rows are never stored as deactivated, so desativa is
                                ' forced to False and written as 0 below.
                                desativa = False

                                sql_pre_job = "INSERT INTO `" + Clas_Main.Integracao.BD_Falcon.Replace("`", "") + "`.`" + Clas_Objetos.CO_Table_Ponto_Notavel_Dmv.Replace("`", "") + "` SET " & vbCrLf
                                sql_pre_job &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf
                                ' id_parent here is the first removed row's id when one existed,
                                ' or 0 when this row is about to become the parent.
                                sql_pre_job &= ", `id_parent` = " + CStr(id_parent) & vbCrLf
                                sql_pre_job &= ", `id_ponto_notavel` = " & IIf(id_installed_notable_point > 0, id_installed_notable_point, "NULL") & vbCrLf
                                ' This statement lists the same columns in the same order as the
                                ' removed-row statement. Only id_parent, desativa and the source
                                ' of the ids differ.
                                sql_pre_job &= ", `sg_ponto_notavel` = " + Set_String_MySql_Id(id_installed_notable_point, .Cells("sg_ponto_notavel").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_ponto_notavel` = " + Set_String_MySql_Id(id_installed_notable_point, .Cells("ds_ponto_notavel").Value, True) + vbCrLf
                                sql_pre_job &= ", `dt_movimento` = '" + Set_Date_MySql(.Cells("dt_movimento").Value, True) + "'" & vbCrLf
                                sql_pre_job &= ", `id_tipo_eq_movimento` = " & IIf(id_eq_mov > 0, id_eq_mov, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_eq_movimento` = " + Set_String_MySql_Id(id_eq_mov, .Cells("sg_tipo_eq_movimento").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_eq_movimento` = " + Set_String_MySql_Id(id_eq_mov, .Cells("ds_tipo_eq_movimento").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_tipo_pnt_movimento` = " & IIf(id_notable_point_movement > 0, id_notable_point_movement, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_pnt_movimento` = " + Set_String_MySql_Id(id_notable_point_movement, .Cells("sg_tipo_pnt_movimento").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_pnt_movimento` = " + Set_String_MySql_Id(id_notable_point_movement, .Cells("ds_tipo_pnt_movimento").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_tipo_pnt_mov_clas` = " & IIf(id_notable_point_movement_class > 0, id_notable_point_movement_class, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_pnt_mov_clas` = " + Set_String_MySql_Id(id_notable_point_movement_class, .Cells("sg_tipo_pnt_mov_clas").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_pnt_mov_clas` = " + Set_String_MySql_Id(id_notable_point_movement_class, .Cells("ds_tipo_pnt_mov_clas").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_tipo_pnt_causas` = " & IIf(id_tipo_pnt_causas > 0, id_tipo_pnt_causas, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_pnt_causas` = " + Set_String_MySql_Id(id_tipo_pnt_causas, .Cells("sg_tipo_pnt_causas").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_pnt_causas` = " + Set_String_MySql_Id(id_tipo_pnt_causas, .Cells("ds_tipo_pnt_causas").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_prj` = " & IIf(id_prj > 0, id_prj, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_prj` = " + Set_String_MySql_Id(id_prj, .Cells("sg_prj").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_prj` = " + Set_String_MySql_Id(id_prj, .Cells("ds_prj").Value, True) + vbCrLf
                                sql_pre_job &= ", `observacao` = '" + Set_String_MySql(.Cells("observacao").Value, True) + "'" & vbCrLf
                                sql_pre_job &= ", `validacao` = '" + Set_String_MySql(.Cells("validacao").Value, True) + "'" & vbCrLf
                                sql_pre_job &= ", `id_pat` = " & IIf(id_pat > 0, id_pat, "NULL") & vbCrLf
                                sql_pre_job &= ", `ds_pat` = " + Set_String_MySql_Id(id_pat, .Cells("ds_pat").Value, False) + vbCrLf
                                sql_pre_job &= ", `id_pat_det` = " & IIf(id_pat_det > 0, id_pat_det, "NULL") & vbCrLf
                                sql_pre_job &= ", `modelo` = " + Set_String_MySql_Id(id_pat_det, .Cells("modelo").Value, False) + vbCrLf
                                sql_pre_job &= ", `ordem` = " + Set_String_MySql_Id(id_pat_det, .Cells("ordem").Value, False) + vbCrLf
                                sql_pre_job &= ", `sub_ordem` = " + Set_String_MySql_Id(id_pat_det, .Cells("sub_ordem").Value, False) + vbCrLf
                                sql_pre_job &= ", `id_seq_fatd` = " & IIf(id_seq_fatd > 0, id_seq_fatd, "NULL") & vbCrLf
                                sql_pre_job &= ", `id_os_fatd` = " & IIf(id_os_fatd > 0, id_os_fatd, "NULL") & vbCrLf
                                sql_pre_job &= ", `id_sub_os_fatd` = " & IIf(id_sub_os_fatd > 0, id_sub_os_fatd, "NULL") & vbCrLf
                                sql_pre_job &= ", `id_regiao` = " & IIf(id_regiao > 0, id_regiao, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_regiao` = " + Set_String_MySql_Id(id_regiao, .Cells("sg_regiao").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_regiao` = " + Set_String_MySql_Id(id_regiao, .Cells("ds_regiao").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_tipo_situacao_dmv` = " & IIf(id_notable_point_situation_dmv > 0, id_notable_point_situation_dmv, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_tipo_situacao_dmv` = " + Set_String_MySql_Id(id_notable_point_situation_dmv, .Cells("sg_tipo_situacao_dmv").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_tipo_situacao_dmv` = " + Set_String_MySql_Id(id_notable_point_situation_dmv, .Cells("ds_tipo_situacao_dmv").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_laudo_almox` = NULL" + vbCrLf
                                sql_pre_job &= ", `ds_laudo_almox` = ''" + vbCrLf
                                sql_pre_job &= ", `id_saida_almox` = NULL" + vbCrLf
                                sql_pre_job &= ", `ds_saida_almox` = ''" + vbCrLf
                                sql_pre_job &= ", `id_situacao_ponto_notavel` = " & IIf(id_notable_point_situation > 0, id_notable_point_situation, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_situacao_ponto_notavel` = " + Set_String_MySql_Id(id_notable_point_situation, .Cells("sg_situacao_ponto_notavel").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_situacao_ponto_notavel` = " + Set_String_MySql_Id(id_notable_point_situation, .Cells("ds_situacao_ponto_notavel").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_caracteristica` = " & IIf(id_caracteristica > 0, id_caracteristica, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_caracteristica` = " + Set_String_MySql_Id(id_caracteristica, .Cells("sg_caracteristica").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_caracteristica` = " + Set_String_MySql_Id(id_caracteristica, .Cells("ds_caracteristica").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_material_almox` = " & IIf(id_material_almox > 0, id_material_almox, "NULL") & vbCrLf
                                sql_pre_job &= ", `ds_material_almox` = " + Set_String_MySql_Id(id_material_almox, .Cells("ds_material_almox").Value, True) + vbCrLf
                                sql_pre_job &= ", `quantidade` = " + Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade").Value), .Cells("quantidade").Value, 0)) + vbCrLf
                                sql_pre_job &= IIf(dt_instalacao.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" + Set_Date_MySql(dt_instalacao, True) + "'" + vbCrLf, "")
                                sql_pre_job &= IIf(dt_retirado.Date > CDate("01/01/1900"), ", `dt_retirado` = '" + Set_Date_MySql(dt_retirado, True) + "'" + vbCrLf, "")
                                sql_pre_job &= ", `desativa` = 0" + vbCrLf
                                sql_pre_job &= ", `ctrl_par` = " & IIf(.Cells("validacao").Value.Trim.Length > 0, 1, 0) & vbCrLf
                                sql_pre_job &= ", `padrao` = 0" + vbCrLf
                                sql_pre_job &= ", `ativo` = 1" + vbCrLf
                                sql_pre_job &= Set_User_Table_Name("", "")

                                ' Executed before Get_Last_Insert_ID for the same reason as in the
                                ' removed grid.
                                Adodb_Connection.Execute(sql_pre_job)

                                ' Reached only when no removed row was valid. The first installed
                                ' row gets a new id, say 905, which becomes id_parent. The ids
                                ' collected in id_report_orphans, such as ",31,32", are then
                                ' passed with 905 to Link_Report_Rows together with the report
                                ' table name.
                                If id_parent = 0 Then
                                    id_parent = Get_Last_Insert_ID(Clas_Objetos.CO_Table_Ponto_Notavel_Dmv, Integracao.BD_Falcon)
                                    Link_Report_Rows(Clas_Objetos.CO_Table_Ponto_Notavel_Laudo_Dmv, id_parent, id_report_orphans)
                                End If

                                ' Queues the installed status for this point after the removed
                                ' points' updates, using the same line-break joining.
                                sql_pos_job &= IIf(sql_pos_job.Trim.Length > 0, vbCrLf, "") & Get_Query_Job_Upd_Notable_Point(id_installed_notable_point, Mod_Business_Rules.Id_Notable_Point_Situation_Installed, .Cells("dt_movimento").Value)

                            End If

                        End With

                    Next

                End If

            End With

            ' Handled last, so every exit row gets the final id_parent. When neither point grid
            ' held a valid row, these rows and the report rows keep id_parent 0.
            With DataGridView_Owner_Out

                If .Rows.Count > 0 Then

                    For Each row As DataGridViewRow In .Rows

                        With row

                            id_saida_almox = IIf(IsNumeric(.Cells("id_saida_almox").Value), .Cells("id_saida_almox").Value, 0)
                            id_material = IIf(IsNumeric(.Cells("id_material").Value), .Cells("id_material").Value, 0)

                            id_prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)

                            ' Both the exit id and the material id must be positive, otherwise the
                            ' row is skipped.
                            If id_saida_almox > 0 AndAlso id_material > 0 Then

                                sql_pre_job = "INSERT INTO `" + Clas_Main.Integracao.BD_Falcon.Replace("`", "") + "`.`" + Clas_Objetos.CO_Table_Ponto_Notavel_Saida_Dmv.Replace("`", "") + "` SET " & vbCrLf
                                sql_pre_job &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf
                                sql_pre_job &= ", `id_parent` = " + CStr(id_parent) & vbCrLf
                                sql_pre_job &= ", `id_prj` = " & IIf(id_prj > 0, id_prj, "NULL") & vbCrLf
                                sql_pre_job &= ", `sg_prj` = " + Set_String_MySql_Id(id_prj, .Cells("sg_prj").Value, True) + vbCrLf
                                sql_pre_job &= ", `ds_prj` = " + Set_String_MySql_Id(id_prj, .Cells("ds_prj").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_saida_almox` = " & IIf(id_saida_almox > 0, id_saida_almox, "NULL") & vbCrLf
                                sql_pre_job &= ", `ds_saida_almox` = " + Set_String_MySql_Id(id_saida_almox, .Cells("ds_saida_almox").Value, True) + vbCrLf
                                sql_pre_job &= ", `id_material` = " & IIf(id_material > 0, id_material, "NULL") & vbCrLf
                                sql_pre_job &= ", `descricao` = " + Set_String_MySql_Id(id_material, .Cells("descricao").Value, True) + vbCrLf
                                sql_pre_job &= ", `unidade` = " + Set_String_MySql_Id(id_material, .Cells("unidade").Value, True) + vbCrLf
                                ' Each of the three quantities falls back to 0 when its cell is
                                ' not numeric.
                                sql_pre_job &= ", `quantidade_requisitada` = " + Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_requisitada").Value), .Cells("quantidade_requisitada").Value, 0)) + vbCrLf
                                sql_pre_job &= ", `quantidade_saida` = " + Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_saida").Value), .Cells("quantidade_saida").Value, 0)) + vbCrLf
                                sql_pre_job &= ", `quantidade_devolvida` = " + Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_devolvida").Value), .Cells("quantidade_devolvida").Value, 0)) + vbCrLf
                                sql_pre_job &= ", `padrao` = 0" + vbCrLf
                                sql_pre_job &= ", `ativo` = 1" + vbCrLf
                                sql_pre_job &= Set_User_Table_Name("", "")

                                Adodb_Connection.Execute(sql_pre_job)

                            End If

                        End With

                    Next

                End If

            End With

            ' Transfer queries are built only when form parameters were passed in.
            If Not IsNothing(Parameters_Forms) Then

                If Parameters_Forms.Rule_Mov = Clas_Objetos.CO_Rule_Mov_Eq_Replace Then

                    ' dt_movimento keeps year 1 unless a valid installed row had a date, and the
                    ' 1900 marker also fails this test. A replacement without a real movement date
                    ' therefore queues no transfers.
                    If dt_movimento.Year > 1900 Then

                        ' Needs at least one valid removed and one valid installed point. With
                        ' several of each, only the last of each is used.
                        If id_installed_notable_point > 0 AndAlso id_replaced_notable_point > 0 Then
                            ' Each Get_Query_Trf_ call gets the installed id first and the
                            ' replaced id second, and its query text is appended in this order
                            ' with line breaks. Only the first three also take the movement date.
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Mutual_Use(id_installed_notable_point, id_replaced_notable_point, dt_movimento)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Protected(id_installed_notable_point, id_replaced_notable_point, dt_movimento)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Structure(id_installed_notable_point, id_replaced_notable_point, dt_movimento)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Feeder(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Substation(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Unity_Compensator_Reactive(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Unity_Regulator(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Unity_Diconnector(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Segment_Medium_Voltage(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Segment_Lower_Voltage(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Unity_Transformer(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Ligthing_Point(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Call_Extension(id_installed_notable_point, id_replaced_notable_point)
                            sql &= IIf(sql.Trim.Length > 0, vbCrLf, "") & Get_Query_Trf_Notable_Point_Unity_Consumer(id_installed_notable_point, id_replaced_notable_point)
                        End If

                    End If

                End If

            End If

            ' Transfer queries come first, then the status updates. The break between them is
            ' added only when sql is non-empty, so with no replacement only sql_pos_job is passed,
            ' along with Clas_Objetos.CO_Table_Ponto_Notavel.
            Execute_Job(sql & IIf(sql.Trim.Length > 0, vbCrLf, "") & sql_pos_job, Clas_Objetos.CO_Table_Ponto_Notavel)

            ' Reached only when no insert and no Execute_Job call raised an exception.
            Return True

        Catch ex As Exception

            ' When the ADO connection has recorded errors, the last entry in its Errors collection
            ' is shown, and ROLLBACK is then sent on the same connection.
            If Adodb_Connection.Errors.Count > 0 Then

                MessageBox.Show("Erro: " + Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Adodb_Connection.Execute("ROLLBACK")

            Else

                ' With no ADO errors, the .NET exception message is shown instead and no ROLLBACK
                ' is sent.
                MessageBox.Show("Erro: " + ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            ' The caller gets False from both error branches after the message box is closed.
            Return False

        End Try

    End Function

End Module
