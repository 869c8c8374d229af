' Refreshes the stored symbology file name of disconnector and reactive compensator unit rows, and
' looks up positions, substation ids and feeder ids for notable points in the medium-voltage
' segment, low-voltage segment and connection branch views. Reads go through
' Mod_Hand.Get_Value_Field_Table against the database named by Clas_Main.Integracao.BD_Falcon, and
' writes go through Clas_MySQL.Adodb_Connection. Each update reads type ids from a view, computes
' the file name from them, writes it with `ctrl_upd` raised to 1 inside a transaction, then lowers
' the flag again. The lookups treat a 0 result as "not found" and move on to the next endpoint
' column or view.
Imports Falcon_Dic.Clas_Objetos
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Update"
    ''' <summary>
    ''' Returns True once both statements have run; any exception shows a message box and returns
    ''' False, so callers get no exception, only the flag.
    ''' </summary>
    Public Function Upd_Simbology_File_Disconnector(ByVal Id_Un_Disconnector As Long) As Boolean

        Dim Id As Long = 0
        Dim Cmd As String = ""

        Try

            ' The unit type id is read from the disconnector view, not the table, and is the only
            ' input used to compute the symbology file name.
            Id = Mod_Hand.Get_Value_Field_Table("`id_tipo_unidade`", CO_View_Un_Seccionador, "`id` = " & Id_Un_Disconnector, 0, Clas_Main.Integracao.BD_Falcon, False, False)

            ' Backticks are stripped from the database and table names before they are wrapped
            ' again, so a constant stored with or without its own backticks yields the same
            ' `db`.`table` text. The file name is passed through Clas_Main.Set_String_MySql before
            ' being placed between single quotes.
            Cmd = "UPDATE " &
                  "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & CO_Table_Un_Seccionador.Replace("`", "") & "`" & " SET " &
                  "`ctrl_upd` = 1" & "," &
                  "`arquivo_simbologia` = '" & Clas_Main.Set_String_MySql(Get_Simbology_File_Disconnector(Id), False) & "'" &
                  " " &
                  " WHERE " &
                  "`id` = " & Id_Un_Disconnector

            ' The transaction covers only the first statement, so the new file name and `ctrl_upd`
            ' = 1 are committed together.
            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")
            Clas_MySQL.Adodb_Connection.Execute(Cmd)
            Clas_MySQL.Adodb_Connection.Execute("COMMIT")

            ' The second statement touches only the same row and only while its flag is still 1,
            ' returning `ctrl_upd` to 0 after the committed change.
            Cmd = "UPDATE " &
                  "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & CO_Table_Un_Seccionador.Replace("`", "") & "`" & " SET " &
                  "`ctrl_upd` = 0" & " " &
                  " WHERE " &
                  "`ctrl_upd` = 1 AND " &
                  "`id` = " & Id_Un_Disconnector

            ' This statement runs after COMMIT, outside the explicit transaction, so a failure
            ' here leaves the new file name in place with the flag still at 1.
            Clas_MySQL.Adodb_Connection.Execute(Cmd)

            Upd_Simbology_File_Disconnector = True

        Catch ex As Exception

            With Clas_MySQL.Adodb_Connection

                ' ADO collects provider errors on the connection. When any exist, the last one is
                ' shown instead of the .NET exception text because it usually carries the
                ' database's own message.
                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    ' ROLLBACK is issued in both branches, undoing the first update only if the
                    ' failure happened before COMMIT.
                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")

                Else

                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")

                End If

            End With

            ' False tells the caller that the file name may not have been saved.
            Upd_Simbology_File_Disconnector = False

        End Try

    End Function
    ''' <summary>
    ''' Follows the same write, commit and flag-reset sequence as the disconnector update. The file
    ''' name is derived from two ids read from the same view row instead of one.
    ''' </summary>
    Public Function Upd_Simbology_File_Compensator_Reactive(ByVal Id_Un_Compensator_Reactive As Long) As Boolean

        Dim Id As Long = 0
        Dim Id_Phases As Long = 0
        Dim Cmd As String = ""

        Try

            ' Two separate lookups on the same row: the compensator type column feeds Id_Phases
            ' and the unit type column feeds Id. They are passed in that order to
            ' Get_Simbology_File_Compensator_Reactive.
            Id_Phases = Mod_Hand.Get_Value_Field_Table("`id_tipo_compensador_reativo`", CO_View_Un_Compensador_Reativo, "`id` = " & Id_Un_Compensator_Reactive, 0, Clas_Main.Integracao.BD_Falcon, False, False)
            Id = Mod_Hand.Get_Value_Field_Table("`id_tipo_unidade`", CO_View_Un_Compensador_Reativo, "`id` = " & Id_Un_Compensator_Reactive, 0, Clas_Main.Integracao.BD_Falcon, False, False)

            ' The file name computed from Id_Phases and Id is stored with `ctrl_upd` = 1, and the
            ' same backtick handling is applied to the database and table names.
            Cmd = "UPDATE " &
                  "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & CO_Table_Un_Compensador_Reativo.Replace("`", "") & "`" & " SET " &
                  "`ctrl_upd` = 1" & "," &
                  "`arquivo_simbologia` = '" & Clas_Main.Set_String_MySql(Get_Simbology_File_Compensator_Reactive(Id_Phases, Id), False) & "'" &
                  " " &
                  " WHERE " &
                  "`id` = " & Id_Un_Compensator_Reactive

            ' The commit covers only the statement that sets the file name and raises the flag.
            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")
            Clas_MySQL.Adodb_Connection.Execute(Cmd)
            Clas_MySQL.Adodb_Connection.Execute("COMMIT")

            Cmd = "UPDATE " &
                  "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & "`" & CO_Table_Un_Compensador_Reativo.Replace("`", "") & "`" & " SET " &
                  "`ctrl_upd` = 0" & " " &
                  " WHERE " &
                  "`ctrl_upd` = 1 AND " &
                  "`id` = " & Id_Un_Compensator_Reactive

            ' The flag is cleared outside the explicit transaction, just as in the disconnector
            ' update.
            Clas_MySQL.Adodb_Connection.Execute(Cmd)

            Upd_Simbology_File_Compensator_Reactive = True

        Catch ex As Exception

            With Clas_MySQL.Adodb_Connection

                ' When the connection has provider errors, the last one is shown; otherwise the
                ' .NET exception message is shown. Both paths roll back.
                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")

                Else

                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")

                End If

            End With

            ' False signals that the compensator row may still hold its previous file name.
            Upd_Simbology_File_Compensator_Reactive = False

        End Try

    End Function
#End Region

#Region "Get"
    ''' <summary>
    ''' This overload takes a Double and matches the notable point on either end of a medium-voltage
    ''' segment. The overload below that takes a Long pair also filters by disconnector unit.
    ''' </summary>
    Public Function Get_Position_Medium_Voltage_Segment(ByVal Id_Notable_Point As Double) As Integer

        Get_Position_Medium_Voltage_Segment = 0

        ' First checks the segment's first endpoint column; a match returns that end's position.
        Get_Position_Medium_Voltage_Segment = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao_1, _
                                                                             CO_View_Segmento_Media_Tensao, _
                                                                             CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point, _
                                                                             0, _
                                                                             Clas_Main.Integracao.BD_Falcon, False, True)

        ' A 0 result means either no segment starts at this point or the stored position is 0, and
        ' then the second endpoint is tried. Example: a segment with first point 7 and second
        ' point 9 gives nothing at end 1 for point 9, so its `posicao_2` is returned.
        If Get_Position_Medium_Voltage_Segment = 0 Then

            Get_Position_Medium_Voltage_Segment = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao_2, _
                                                                                 CO_View_Segmento_Media_Tensao, _
                                                                                 CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point, _
                                                                                 0, _
                                                                                 Clas_Main.Integracao.BD_Falcon, False, True)

        End If

    End Function
    ''' <summary>
    ''' Low-voltage counterpart of the Double overload above. It looks at end 1 first, then end 2,
    ''' with no filter by transformer unit.
    ''' </summary>
    Public Function Get_Position_Low_Voltage_Segment(ByVal Id_Notable_Point As Double) As Integer

        Get_Position_Low_Voltage_Segment = 0

        ' First-endpoint lookup in the low-voltage segment view.
        Get_Position_Low_Voltage_Segment = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao_1, _
                                                                          CO_View_Segmento_Baixa_Tensao, _
                                                                          CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point, _
                                                                          0, _
                                                                          Clas_Main.Integracao.BD_Falcon, False, True)

        ' The second endpoint is tried only when the first lookup returned 0.
        If Get_Position_Low_Voltage_Segment = 0 Then

            Get_Position_Low_Voltage_Segment = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao_2, _
                                                                              CO_View_Segmento_Baixa_Tensao, _
                                                                              CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point, _
                                                                              0, _
                                                                              Clas_Main.Integracao.BD_Falcon, False, True)

        End If

    End Function
    ''' <summary>
    ''' Overload resolution picks this version only for a Double argument. Example:
    ''' Get_Position_Transformer_Unit(CDbl(5)) filters by notable point 5, while
    ''' Get_Position_Transformer_Unit(5L) filters by unit `id` 5.
    ''' </summary>
    Public Function Get_Position_Transformer_Unit(ByVal Id_Notable_Point As Double) As Integer

        Get_Position_Transformer_Unit = 0

        ' Only one position column exists on the transformer view, so there is no fallback; 0
        ' comes back when nothing matches.
        Get_Position_Transformer_Unit = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao, CO_View_Un_Transformador, CO_Column_Id_Ponto_Notavel & "= " & Id_Notable_Point, 0, Clas_Main.Integracao.BD_Falcon, False, True)

    End Function
    ''' <summary>
    ''' A Long argument selects this version, which finds the transformer unit by its own `id`
    ''' rather than by notable point.
    ''' </summary>
    Public Function Get_Position_Transformer_Unit(ByVal Id_Transformer_Unit As Long) As Integer

        Get_Position_Transformer_Unit = 0

        Get_Position_Transformer_Unit = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao, CO_View_Un_Transformador, "`id` = " & Id_Transformer_Unit, 0, Clas_Main.Integracao.BD_Falcon, False, True)

    End Function
    ''' <summary>
    ''' Narrows the low-voltage segment lookup to one transformer unit, so a point shared by
    ''' segments of different transformers resolves to the segment belonging to the given one.
    ''' </summary>
    Public Function Get_Position_Low_Voltage_Segment(ByVal Id_Transformer_Unit As Long, _
                                                     ByVal Id_Notable_Point As Long) As Integer

        Get_Position_Low_Voltage_Segment = 0

        ' The transformer filter and the endpoint filter are joined with AND, so both must hold on
        ' the same row.
        Get_Position_Low_Voltage_Segment = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao_1, _
                                                                          CO_View_Segmento_Baixa_Tensao, _
                                                                          CO_Column_Id_Un_Transformador & " = " & Id_Transformer_Unit & " AND " & _
                                                                          CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point, _
                                                                          0, _
                                                                          Clas_Main.Integracao.BD_Falcon, False, True)

        ' Falls back to the second endpoint with the same transformer filter when end 1 gave 0.
        If Get_Position_Low_Voltage_Segment = 0 Then

            Get_Position_Low_Voltage_Segment = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao_2, _
                                                                              CO_View_Segmento_Baixa_Tensao, _
                                                                              CO_Column_Id_Un_Transformador & " = " & Id_Transformer_Unit & " AND " & _
                                                                              CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point, _
                                                                              0, _
                                                                              Clas_Main.Integracao.BD_Falcon, False, True)

        End If

    End Function
    ''' <summary>
    ''' Medium-voltage counterpart of the overload above, scoped to one disconnector unit instead of
    ''' a transformer.
    ''' </summary>
    Public Function Get_Position_Medium_Voltage_Segment(ByVal Id_Disconnector_Unit As Long, _
                                                        ByVal Id_Notable_Point As Long) As Integer

        Get_Position_Medium_Voltage_Segment = 0

        Get_Position_Medium_Voltage_Segment = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao_1, _
                                                                             CO_View_Segmento_Media_Tensao, _
                                                                             CO_Column_Id_Un_Seccionador & " = " & Id_Disconnector_Unit & " AND " & _
                                                                             CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point, _
                                                                             0, _
                                                                             Clas_Main.Integracao.BD_Falcon, False, True)

        ' The end-2 lookup keeps the disconnector filter, so a match on another disconnector's
        ' segment is never returned.
        If Get_Position_Medium_Voltage_Segment = 0 Then

            Get_Position_Medium_Voltage_Segment = Mod_Hand.Get_Value_Field_Table(CO_Column_Posicao_2, _
                                                                                 CO_View_Segmento_Media_Tensao, _
                                                                                 CO_Column_Id_Un_Seccionador & " = " & Id_Disconnector_Unit & " AND " & _
                                                                                 CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point, _
                                                                                 0, _
                                                                                 Clas_Main.Integracao.BD_Falcon, False, True)


        End If

    End Function
    ''' <summary>
    ''' Reads the transformer type column of the unit with the given `id`, returning whatever
    ''' default Get_Value_Field_Table yields when no row matches.
    ''' </summary>
    Public Function Get_Id_Transformer_Type(ByVal Id As Long) As Long

        Return Mod_Hand.Get_Value_Field_Table(CO_Column_Id_Tipo_Transformador, CO_View_Un_Transformador, "`id` = " & Id, 0, Clas_Main.Integracao.BD_Falcon, False, False)

    End Function
    ''' <summary>
    ''' Searches medium-voltage segments, then low-voltage segments, then connection branches, and
    ''' the first non-zero substation id wins. A Position of 0 or less drops the position test and
    ''' matches any end.
    ''' </summary>
    Public Function Get_Id_Substation_In_Notable_Point(ByVal Id_Notable_Point As Long, _
                                                       ByVal Position As Integer) As Long

        Get_Id_Substation_In_Notable_Point = 0

        ' The filter accepts the point at either end. Example: point 12 with Position 3 gives
        ' ((point1 = 12 AND `posicao_1` = 3) OR (point2 = 12 AND `posicao_2` = 3)); Position 0
        ' gives ((point1 = 12) OR (point2 = 12)).
        Get_Id_Substation_In_Notable_Point = Mod_Hand.Get_Value_Field_Table(CO_Column_Id_Subestacao, CO_View_Segmento_Media_Tensao, _
                                                                            "((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & _
                                                                            IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & _
                                                                            ") " & _
                                                                            "OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & _
                                                                            IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & _
                                                                            "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)

        ' Only when no medium-voltage segment matched is the low-voltage view searched with the
        ' same filter.
        If Get_Id_Substation_In_Notable_Point = 0 Then

            Get_Id_Substation_In_Notable_Point = Mod_Hand.Get_Value_Field_Table(CO_Column_Id_Subestacao, CO_View_Segmento_Baixa_Tensao, _
                                                                                "((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & _
                                                                                IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & _
                                                                                ") " & _
                                                                                "OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & _
                                                                                IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & _
                                                                                "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)

        End If

        ' The connection branch view is the last resort; 0 is returned if it also finds nothing.
        If Get_Id_Substation_In_Notable_Point = 0 Then

            Get_Id_Substation_In_Notable_Point = Mod_Hand.Get_Value_Field_Table(CO_Column_Id_Subestacao, CO_View_Ramal_Ligacao, _
                                                                                "((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & _
                                                                                IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & _
                                                                                ") " & _
                                                                                "OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & _
                                                                                IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & _
                                                                                "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)

        End If

    End Function
    ''' <summary>
    ''' Same three-view search as the substation lookup, but every view also requires the row's
    ''' substation to equal Id_Substation.
    ''' </summary>
    Public Function Get_Id_Feeder_In_Notable_Point(ByVal Id_Notable_Point As Long, _
                                                   ByVal Position As Integer, _
                                                   ByVal Id_Substation As Long) As Long

        Get_Id_Feeder_In_Notable_Point = 0

        ' The outer parentheses keep the endpoint OR inside the substation test. Example:
        ' substation 4, point 12, Position 0 gives substation = 4 AND ((point1 = 12) OR (point2 =
        ' 12)).
        Get_Id_Feeder_In_Notable_Point = Mod_Hand.Get_Value_Field_Table(CO_Column_Id_Alimentador, CO_View_Segmento_Media_Tensao, _
                                                                        CO_Column_Id_Subestacao & " = " & Id_Substation & _
                                                                        " AND " & _
                                                                        "((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & _
                                                                        IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & _
                                                                        ")" & _
                                                                        " OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & _
                                                                        IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & _
                                                                        "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)

        ' Falls through to low-voltage segments only if no medium-voltage segment of that
        ' substation touches the point.
        If Get_Id_Feeder_In_Notable_Point = 0 Then

            Get_Id_Feeder_In_Notable_Point = Mod_Hand.Get_Value_Field_Table(CO_Column_Id_Alimentador, CO_View_Segmento_Baixa_Tensao, _
                                                                            CO_Column_Id_Subestacao & " = " & Id_Substation & _
                                                                            " AND " & _
                                                                            "((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & _
                                                                            IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & _
                                                                            ")" & _
                                                                            " OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & _
                                                                            IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & _
                                                                            "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)

        End If

        ' Connection branches are tried last; a 0 result means no view had a feeder for this point
        ' under the given substation.
        If Get_Id_Feeder_In_Notable_Point = 0 Then

            Get_Id_Feeder_In_Notable_Point = Mod_Hand.Get_Value_Field_Table(CO_Column_Id_Alimentador, CO_View_Ramal_Ligacao, _
                                                                            CO_Column_Id_Subestacao & " = " & Id_Substation & _
                                                                            " AND " & _
                                                                            "((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & _
                                                                            IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & _
                                                                            ")" & _
                                                                            " OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & _
                                                                            IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & _
                                                                            "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)

        End If

    End Function
#End Region

End Module
