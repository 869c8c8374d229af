' Rebuilds two shared in-memory lists of layer rules from MySQL. Both lists are emptied first. One
' query then fills the header list and a second query fills the detail list, one object per row.
' Both queries join up to the layer table and sort by its ordem column, so each list follows layer
' order. While the load runs the lists can be empty or partly filled.
Imports Falcon_Sup

Partial Public Module Mod_Query
    '=================Layer Rules=====================
    Public Sub Load_Cnf_Layer_Rules()
        ' These working variables are reused across both loops. Every one read in a loop is
        ' reassigned for each row, so no value carries over from a previous row.
        Dim _Id As Double = 0
        Dim _Description As String = String.Empty
        Dim _Id_Cnf_Layer As Double = 0
        Dim _Ds_Cnf_Layer As String = String.Empty
        Dim _Id_Cnf_Layer_Rules As Double = 0
        Dim _Ds_Cnf_Layer_Rules As String = String.Empty
        Dim _Id_Column_Name As Double = 0
        Dim _Column_Name As String = String.Empty
        Dim _Math_Operator As String = String.Empty
        Dim SQL As String = String.Empty
        ' One recordset serves both queries, so it is closed after the first loop before
        ' Query_Consult fills it again.
        Dim Rs As New ADODB.Recordset

        Try
            ' Clearing both lists first means that calling this again replaces the contents rather
            ' than appending duplicates.
            Clas_Objetos.Layer_Rules.Clear() : Clas_Objetos.Layer_Rules_Det.Clear()
            ' Backticks are stripped from the schema and table names before they are wrapped in
            ' backticks, so a name cannot end the quoting early. The comma join with the WHERE
            ' acts as an inner join, so a rule whose id_cnf_layer matches no layer row is not
            ' loaded.
            SQL = "SELECT `t1`.* " &
                " FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Cnf_Layer_Rules.Replace("`", "") & "` `t1`," &
                "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Cnf_Layer.Replace("`", "") & "` `t2`" &
                " WHERE `t1`.`id_cnf_layer` = `t2`.`id` ORDER BY `t2`.`ordem` ASC"
            ' When Query_Consult returns False, the header list stays empty and the detail query
            ' below still runs.
            If Clas_MySQL.Query_Consult(SQL, Rs, True, True) Then
                With Rs
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            Do While Not .EOF
                                ' A NULL field becomes 0 or an empty string. For example, a NULL
                                ' descricao gives Description = "".
                                _Id = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                _Description = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)
                                _Id_Cnf_Layer = IIf(IsDBNull(.Fields("id_cnf_layer").Value), 0, .Fields("id_cnf_layer").Value)
                                _Ds_Cnf_Layer = IIf(IsDBNull(.Fields("ds_cnf_layer").Value), "", .Fields("ds_cnf_layer").Value)

                                ' Rows are appended to the list emptied above.
                                With Clas_Objetos.Layer_Rules
                                    Dim _Data As New Clas_Layer_Rules
                                    _Data.Id = _Id
                                    _Data.Description = _Description
                                    _Data.Id_Cnf_Layer = _Id_Cnf_Layer
                                    _Data.Ds_Cnf_Layer = _Ds_Cnf_Layer
                                    .Add(_Data)
                                End With
                                .MoveNext()
                            Loop
                        End If
                    End If
                    .Close()
                End With
            End If

            ' A detail row is loaded only if its rule exists and that rule's layer exists. The
            ' sort is by layer order only, so details within one layer keep whatever order MySQL
            ' returns.
            SQL = "SELECT `t1`.*, `t2`.`id_cnf_layer`, `t2`.`ds_cnf_layer` " &
            " FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Cnf_Layer_Rules_Det.Replace("`", "") & "` `t1`," &
            "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Cnf_Layer_Rules.Replace("`", "") & "` `t2`," &
            "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Cnf_Layer.Replace("`", "") & "` `t3`" &
            " WHERE `t1`.`id_cnf_layer_rules` = `t2`.`id`" &
            " AND `t2`.`id_cnf_layer` = `t3`.`id`" &
            " ORDER BY `t3`.`ordem` ASC"
            If Clas_MySQL.Query_Consult(SQL, Rs, True, True) Then
                With Rs
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            Do While Not .EOF
                                _Id = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                _Id_Cnf_Layer = IIf(IsDBNull(.Fields("id_cnf_layer").Value), 0, .Fields("id_cnf_layer").Value)
                                _Ds_Cnf_Layer = IIf(IsDBNull(.Fields("ds_cnf_layer").Value), "", .Fields("ds_cnf_layer").Value)
                                _Id_Cnf_Layer_Rules = IIf(IsDBNull(.Fields("id_cnf_layer_rules").Value), 0, .Fields("id_cnf_layer_rules").Value)
                                _Ds_Cnf_Layer_Rules = IIf(IsDBNull(.Fields("ds_cnf_layer_rules").Value), "", .Fields("ds_cnf_layer_rules").Value)
                                _Column_Name = IIf(IsDBNull(.Fields("column_name").Value), "", .Fields("column_name").Value)
                                _Id_Column_Name = IIf(IsDBNull(.Fields("id_column_name").Value), 0, .Fields("id_column_name").Value)
                                _Math_Operator = IIf(IsDBNull(.Fields("operador").Value), "", .Fields("operador").Value)

                                ' Each detail row also carries its layer's id and description, so
                                ' consumers can group details by layer without looking up the
                                ' header list.
                                With Clas_Objetos.Layer_Rules_Det
                                    Dim _Data As New Clas_Layer_Rules_Det
                                    _Data.Id = _Id
                                    _Data.Id_Cnf_Layer = _Id_Cnf_Layer
                                    _Data.Ds_Cnf_Layer = _Ds_Cnf_Layer
                                    _Data.Id_Cnf_Layer_Rules = _Id_Cnf_Layer_Rules
                                    _Data.Ds_Cnf_Layer_Rules = _Ds_Cnf_Layer_Rules
                                    _Data.Column_Name = _Column_Name
                                    _Data.Id_Column_Name = _Id_Column_Name
                                    _Data.Math_Operator = _Math_Operator
                                    .Add(_Data)
                                End With
                                .MoveNext()
                            Loop
                        End If
                        .Close()
                    End If
                End With
            End If
        Finally
            ' If an exception is thrown mid-loop, for example a Fields lookup on a column the
            ' query did not return, the recordset is still closed here before the exception
            ' propagates.
            If Rs IsNot Nothing AndAlso Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
            Rs = Nothing
        End Try
    End Sub

End Module
