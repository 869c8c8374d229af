' Checks and maintains rows that other tables point at, by building MySQL text for the shared
' ADODB connection. For a given table, helper lookups find the tables and columns that refer to
' it. One statement is then built for each referring column. Either a UNION of SELECTs tests
' whether an id is still referenced, or multi-table UPDATEs copy the parent row's sigla,
' instalacao, valor and descricao into the referring rows. The copying UPDATEs are not run at
' once: they go into a one-shot MySQL event, followed by statements that clear the ctrl_upd flags.
' Backticks are stripped from spliced table and column names.
Imports ADODB
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Clas_MySQL

Partial Public Module Mod_Query

#Region "Query Special"

    Private Function Except_Tables_Dependecy() As String

        Return ""

    End Function

    Private Function Except_Tables() As String

        Return ""

    End Function

    ''' <summary>
    ''' Gives Id_Parent to the report rows of a movement that were stored before its parent row
    ''' existed. Ids holds their ids, each one after a comma; when it is empty nothing runs.
    ''' </summary>
    Private Sub Link_Report_Rows(Table_Name As String, Id_Parent As Double, Ids As String)

        ' Returning here also keeps Substring(1) below from throwing on an empty Ids.
        If Ids.Length = 0 Then Return

        ' The schema name comes from the integration settings, not the connection's default
        ' schema. FIND_IN_SET matches each row id against the comma-separated list, so one
        ' statement links every listed row.
        Dim Link As New Command With {.ActiveConnection = Adodb_Connection, .CommandText = "UPDATE `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "` SET `id_parent` = ? WHERE FIND_IN_SET(`id`, ?)"}
        ' ADODB binds the ? markers by position, so Id_Parent must be appended before the id list.
        Link.Parameters.Append(Link.CreateParameter(Value:=Id_Parent))
        ' Substring(1) drops the leading comma, e.g. ",12,15" becomes "12,15".
        Link.Parameters.Append(Link.CreateParameter(Value:=Ids.Substring(1)))
        Link.Execute()

    End Sub

    ''' <summary>
    ''' Builds a condition that is true when any SET value before `id_usuario` differs from the
    ''' stored one, and hands it to Count_Registry_Table. `id_usuario` must follow the compared
    ''' columns, and the WHERE clause must come after it.
    ''' </summary>
    Public Function Valid_Registry_Update(Table_Name As String, Query_Details As String,
                                          Optional Schema_Name As String = "") As Boolean

        Dim Res As Boolean = True
        Dim Str_Exec As String = String.Empty

        Dim Idx As Integer = 0

        Idx = Query_Details.IndexOf("`id_usuario`")

        ' When `id_usuario` is missing (-1) or at index 0, nothing is checked and True is
        ' returned.
        If Idx > 0 Then

            Str_Exec = Query_Details.Substring(0, Idx).Trim()

            ' If the text before `id_usuario` has no trailing comma, that raw text is passed on
            ' unchanged as the condition.
            If Str_Exec.EndsWith(",") Then

                ' Turns the SET list into a "some value differs" test, e.g. "`cd`='A',
                ' `ds`='B'," becomes "`cd`<>'A' OR `ds`<>'B'". Quoted values are kept as they
                ' are, so a comma or equals sign inside one is not rewritten.
                Str_Exec = System.Text.RegularExpressions.Regex.Replace(Str_Exec.Substring(0, (Str_Exec.Length - 1)), "'(?:[^'\\]|\\.|'')*'|, ?|=",
                        Function(Part) If(Part.Value.StartsWith("'"), Part.Value, If(Part.Value = "=", "<>", " OR ")))

                ' IndexOf("WHERE") + 5 skips the keyword, e.g. "... WHERE `id` = 7" gives
                ' "(`cd`<>'A' OR `ds`<>'B') AND  `id` = 7". The search is case-sensitive and takes
                ' the first match.
                Str_Exec = "(" & Str_Exec & ") AND " & Query_Details.Substring((Query_Details.IndexOf("WHERE") + 5))

            End If

            Res = Count_Registry_Table(Table_Name, Str_Exec, Schema_Name)

        End If

        Return Res

    End Function

    ''' <summary>
    ''' Returns True when any referring column of any referring table holds Id. One SELECT DISTINCT
    ''' is built per column, all are joined with UNION, and the result is checked for at least one
    ''' row.
    ''' </summary>
    Public Function Valid_Registry_In_Use(Table_Name As String, Id As Double, Optional Except_Tables As String() = Nothing,
                                          Optional Schema_Name As String = "", Optional Block_Tables As Boolean = False) _
                                          As Boolean

        Valid_Registry_In_Use = False

        Dim Rst As New Recordset
        Dim Str_Exec As String = String.Empty

        Dim Arr_Table As String() = Nothing
        Dim Arr_Column As String() = Nothing

        Try

            ' The exclusion list is passed with a leading comma, e.g. {"a","b"} becomes ",a,b";
            ' Nothing becomes "".
            Arr_Table = Get_Referenced_Tables(Table_Name, Schema_Name, If(Except_Tables Is Nothing, "", "," & Join(Except_Tables, ",")), Block_Tables)

            For Each Table As String In Arr_Table

                If Table.Trim.Length > 0 Then

                    Arr_Column = Get_Referenced_Columns(Table_Name, Table.ToString(), "", "")

                    For Each Column As String In Arr_Column

                        ' Id is concatenated as a numeric literal. UNION merges the per-column
                        ' results, so a single matching row anywhere is enough.
                        If Column.Trim.Length > 0 Then _
                            Str_Exec &= IIf(Str_Exec.Trim().Length > 0,
                                            " UNION ", "") &
                                        "SELECT DISTINCT " &
                                            "`" & Column.Replace("`", "") & "`" & " " &
                                        " FROM `" & Table.Replace("`", "") & "`" &
                                        " WHERE `" & Column.Replace("`", "") & "`" & " = " & Id
                    Next

                End If

            Next

            If Str_Exec.Trim.Length > 0 Then
                If Query_Consult(Str_Exec, Rst, True, True) Then
                    With Rst
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            If .RecordCount > 0 Then _
                                Valid_Registry_In_Use = True
                            .Close()
                        End If
                    End With
                End If
            End If

        Catch ex As Exception

            ' An error in a lookup or in the query makes the registry count as not in use.
            Return False

        Finally

            Rst = Nothing

        End Try

    End Function

    ''' <summary>
    ''' For each referring column, builds a joined UPDATE that copies descriptive fields from row Id
    ''' of Table_Name. All UPDATEs are placed in a MySQL event that runs two seconds later, so the
    ''' copies happen after this method has returned.
    ''' </summary>
    Public Function Update_Registry_Dependecy(Table_Name As String, Id As Double, Optional Schema_Name As String = "") _
         As Boolean

        Update_Registry_Dependecy = False

        Dim Rst As New Recordset
        Dim Str_Exec As String = String.Empty
        Dim Str_Update As String = String.Empty
        Dim Str_Reset As String = String.Empty

        Dim Arr_Table As String() = Nothing
        Dim Arr_Column As String() = Nothing
        Dim Arr_Values As String() = Nothing

        Dim Tabela_Joined As Boolean = False
        Dim Valid_Ctrl_Upd As Boolean = False
        Dim Valid_Ctrl_Upd_Del As Boolean = False
        Dim Valid_Ctrl_Upd_Dlo As Boolean = False
        Dim Str_Reset_Aux As String = String.Empty

        Try

            Arr_Table = Get_Referenced_Tables(Table_Name, Schema_Name, "", False)

            For Each Table As String In Arr_Table

                Arr_Column = Get_Referenced_Columns(Table_Name, Table.ToString(), "", "")

                For Each Column As String In Arr_Column

                    Str_Exec = ""
                    Str_Update = ""

                    ' The column name without "id_" (e.g. id_cliente gives cliente) is used to
                    ' fetch the related column names in the referring table.
                    Arr_Values = Get_Columns_Name_In_Column_Name(Table.ToString(), Column.ToString().Replace("id_", ""), True, Schema_Name)

                    For Each Col_Update As String In Arr_Values

                        Tabela_Joined = False

                        ' Mid(..., 4) drops the three-character prefix, e.g. sg_estado gives
                        ' estado. If that names an existing table other than Table_Name, the
                        ' column is skipped.
                        If Mid(Col_Update, 4).ToLower().Replace("`", "") <> Table_Name.ToLower().Replace("`", "") Then _
                            Tabela_Joined = Valid_Table_Exists(Mid(Col_Update, 4), Schema_Name)

                        If Not Tabela_Joined Then

                            ' The prefix picks the source column. An id_ column becomes the join
                            ' condition, and a later id_ column overwrites an earlier one. sg_,
                            ' in_, vl_ and ds_ columns are added to the SET list.
                            If Left(Col_Update.Replace("`", ""), 3) = "id_" Then
                                Str_Exec = "`tb1`.`" & Col_Update.Replace("`", "") & "`" & " = `tb2`.`id`"
                            ElseIf Left(Col_Update.Replace("`", ""), 3) = "sg_" Then
                                Str_Update &= IIf(Str_Update.Trim().Length > 0, ",", "") &
                                                  "`tb1`.`" & Col_Update.Replace("`", "") & "`" & " = `tb2`.`sigla`"
                            ElseIf Left(Col_Update.Replace("`", ""), 3) = "in_" Then
                                Str_Update &= IIf(Str_Update.Trim().Length > 0, ",", "") &
                                                  "`tb1`.`" & Col_Update.Replace("`", "") & "`" & " = `tb2`.`instalacao`"
                            ElseIf Left(Col_Update.Replace("`", ""), 3) = "vl_" Then
                                Str_Update &= IIf(Str_Update.Trim().Length > 0, ",", "") &
                                                  "`tb1`.`" & Col_Update.Replace("`", "") & "`" & " = `tb2`.`valor`"
                            ElseIf Left(Col_Update.Replace("`", ""), 3) = "ds_" Then
                                Str_Update &= IIf(Str_Update.Trim().Length > 0, ",", "") &
                                                  "`tb1`.`" & Col_Update.Replace("`", "") & "`" & " = `tb2`.`descricao`"
                            End If

                        End If

                    Next

                    ' A statement is written only when both a join column and at least one
                    ' copy column were found for this column.
                    If Str_Exec.Trim().Length > 0 And Str_Update.Trim().Length > 0 Then

                        'realiza update
                        '-----------------------------------------------
                        Valid_Ctrl_Upd = Valid_Exist_Column_Name(Schema_Name, Table, "ctrl_upd")
                        ' Each flag column the referring table has is set to 1 in the same UPDATE.
                        Valid_Ctrl_Upd_Del = Valid_Exist_Column_Name(Schema_Name, Table, "ctrl_upd_del")
                        Valid_Ctrl_Upd_Dlo = Valid_Exist_Column_Name(Schema_Name, Table, "ctrl_upd_dlo")

                        ' Statements are separated by newlines and each ends with ";", as the
                        ' event body needs.
                        Str_Reset &= IIf(Str_Reset.Trim().Length > 0, vbNewLine, "")
                        Str_Reset &= "UPDATE `" & Table.Replace("`", "") & "` `tb1`, " &
                                        "`" & Table_Name.Replace("`", "") & "` `tb2`" &
                                        " SET " & Str_Update

                        If Valid_Ctrl_Upd Then
                            Str_Reset &= ", `tb1`.`ctrl_upd` = 1"
                        End If

                        If Valid_Ctrl_Upd_Del Then
                            Str_Reset &= ", `tb1`.`ctrl_upd_del` = 1"
                        End If

                        If Valid_Ctrl_Upd_Dlo Then
                            Str_Reset &= ", `tb1`.`ctrl_upd_dlo` = 1"
                        End If

                        ' Example for referring table pedido, Table_Name cliente and Id 5: "UPDATE
                        ' `pedido` `tb1`, `cliente` `tb2` SET `tb1`.`sg_cliente` = `tb2`.`sigla`
                        ' WHERE `tb1`.`id_cliente` = `tb2`.`id` AND `tb2`.`id` = 5;".
                        Str_Reset &= " WHERE " & Str_Exec & " AND `tb2`.`id` = " & Id & ";"

                        'realiza reset dos ctrl updates
                        '-----------------------------------------------
                        Str_Reset_Aux &= IIf(Str_Reset_Aux.Trim().Length > 0, vbNewLine, "")

                        ' These resets are added after all copy UPDATEs in the event body, so each
                        ' flag goes back to 0 after every copy has run.
                        If Valid_Ctrl_Upd Then _
                           Str_Reset_Aux &= "UPDATE `" & Table.Replace("`", "") & "` `tb1` SET `tb1`.`ctrl_upd` = 0 " &
                                            " WHERE `tb1`.`ctrl_upd` = 1" & ";"

                        If Valid_Ctrl_Upd_Del Then _
                             Str_Reset_Aux &= "UPDATE `" & Table.Replace("`", "") & "` `tb1` SET `tb1`.`ctrl_upd_del` = 0" &
                                            " WHERE `tb1`.`ctrl_upd_del` = 1" & ";"

                        If Valid_Ctrl_Upd_Dlo Then _
                             Str_Reset_Aux &= "UPDATE `" & Table.Replace("`", "") & "` `tb1` SET `tb1`.`ctrl_upd_dlo` = 0" &
                                            " WHERE `tb1`.`ctrl_upd_dlo` = 1" & ";"

                    End If

                Next

            Next

            If Str_Reset.Trim.Length > 0 Then

                ' The event name joins the lowercased table name with the current time to the
                ' second. The definer is the configured MySQL user at any host. MySQL runs the
                ' event only while its event scheduler is on.
                Str_Reset = "CREATE DEFINER=`" &
                            Falcon_Sup.Clas_MySQL.MySql_User_Name.Replace("`", "") &
                            "`@`%` EVENT " &
                            "`jobu_" & Table_Name.ToLower().Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "`" &
                            " ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine &
                            "DO BEGIN " & vbNewLine &
                            Str_Reset & vbNewLine & IIf(Str_Reset_Aux.Trim().Length > 0, Str_Reset_Aux, "") &
                            vbNewLine & "END;"

                ' Only the CREATE EVENT runs here; the UPDATEs inside it run later on the server.
                Adodb_Connection.Execute(Str_Reset)

            End If

            ' True is also returned when no referring column had both a join column and a copy
            ' column.
            Update_Registry_Dependecy = True

        Catch ex As Exception

            ' An error in a lookup or in creating the event returns False.
            Return False

        Finally

            Rst = Nothing

        End Try

    End Function

#End Region

End Module
