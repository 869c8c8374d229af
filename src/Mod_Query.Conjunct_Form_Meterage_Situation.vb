' Reads and writes metering data in the MySQL database named by Clas_Main.Integracao.BD_Falcon,
' all through the shared connection Clas_MySQL.Adodb_Connection. One update copies a metering
' set's code and description onto a consumer unit, another loads a metering set's details into a
' form's text fields, a third changes a meter's situation and its date columns, and the last
' schedules a one-time server event. SQL is built by string concatenation, and each schema or
' table name has its backticks stripped before it is wrapped in new ones. Failures are shown in a
' MessageBox rather than thrown; Boolean functions then return False.
Imports ADODB
Imports Falcon_Sup

Partial Public Module Mod_Query


#Region "Upd"

#Region "Un_Consumidor"

    ''' <summary>
    ''' Função para atualizar o conjunto de medição desta unidade consumidora.
    ''' </summary>
    ''' <param name="Id_Meterage">Id do conjunto de medição.</param>
    ''' <param name="Id_Un_Consumer">Id da unidade consumidora.</param>
    Public Function Upd_Un_Consumer_Conjunct_Meterage(Id_Meterage As Double,
                                                      Id_Un_Consumer As Double) As Boolean

        ' The result stays False unless every statement, including COMMIT, completes without an
        ' exception.
        Upd_Un_Consumer_Conjunct_Meterage = False

        Dim Strcmd As String = String.Empty
        Dim Sg_Meterage As String = String.Empty
        Dim Ds_Meterage As String = String.Empty

        Try

            ' The transaction is opened before the two lookups, so the reads and the UPDATE all
            ' run inside it on the shared connection.
            Call Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")

            ' Code and description are copied from the metering set's own row into the
            ' consumer row. The copied text then matches the id written beside it.
            Sg_Meterage = Get_Value_Field_Table("`sigla`",
                                                Clas_Objetos.CO_Table_Conjunto_Medicao,
                                                "`id` = " & Id_Meterage,
                                                "",
                                                Clas_Main.Integracao.BD_Falcon,
                                                False,
                                                False)

            ' This reads the same row as the lookup above, through the same `id` filter, so an
            ' Id_Meterage of 0 or less is still queried here even though the UPDATE writes NULL
            ' for it.
            Ds_Meterage = Get_Value_Field_Table("`descricao`",
                                                Clas_Objetos.CO_Table_Conjunto_Medicao,
                                                "`id` = " & Id_Meterage,
                                                "",
                                                Clas_Main.Integracao.BD_Falcon,
                                                False,
                                                False)

            ' A multi-table UPDATE that joins the consumer table (t1) to its "_dlo" table (t2) on
            ' id and changes only t2 columns. IIf picks the id text: Id_Meterage 7 gives "= 7",
            ' and 0 or a negative value gives "= NULL". The Set_User_Table_Name output for t1 and
            ' t2 sits between the SET list and WHERE, so whatever it returns has to fit at that
            ' point of the statement.
            Strcmd = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "` `t1`, " & vbNewLine &
                     "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "_dlo` `t2` SET" & vbNewLine &
                     "  `t2`.`id_conjunto_medicao` = " & IIf(Id_Meterage > 0, Id_Meterage, "NULL") & vbNewLine &
                     ", `t2`.`sg_conjunto_medicao` = " & Clas_Main.Set_String_MySql_Id(Id_Meterage, Sg_Meterage, True) & vbNewLine &
                     ", `t2`.`ds_conjunto_medicao` = " & Clas_Main.Set_String_MySql_Id(Id_Meterage, Ds_Meterage, True) & vbNewLine &
                     Set_User_Table_Name("", "`t1`") & vbNewLine &
                     Set_User_Table_Name("", "`t2`") & vbNewLine &
                     " WHERE `t2`.`id` = `t1`.`id`" & vbNewLine &
                     "   AND `t1`.`id` =" & Id_Un_Consumer


            ' If Id_Un_Consumer matches no row, or t2 has no row with that id, the statement
            ' changes nothing and raises no error, so the function still reports True.
            Call Clas_MySQL.Adodb_Connection.Execute(Strcmd)

            ' COMMIT makes both the UPDATE and the reads above it final, and it must come before
            ' the result is set to True.
            Call Clas_MySQL.Adodb_Connection.Execute("COMMIT")

            ' Reached only when no statement raised, so True means the statements ran, not that a
            ' row changed.
            Upd_Un_Consumer_Conjunct_Meterage = True

        Catch ex As Exception

            ' The last ADODB provider error is shown when there is one, since it carries the
            ' database's own message. ROLLBACK is issued on both branches.
            With Clas_MySQL.Adodb_Connection

                ' ADO keeps provider errors in the connection's Errors collection, and the last
                ' entry is the one shown.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString(),
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)

                    Call Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")

                Else

                    MessageBox.Show("Erro: " & ex.Message,
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Call Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")

                End If

            End With

            ' The caller sees only False; the message shown above is the only detail given.
            Return False

        End Try

    End Function

#End Region

#Region "Eq_Medidor"

    ''' <summary>
    ''' Coloca os dados referentes no conjunto de medição nos campos.
    ''' </summary>
    ''' <param name="Form_Owner">Form que possui o campo alias.</param>
    ''' <param name="Id">Valor Id que será utilizado para pesquisa.</param>
    ''' <param name="Alias_Value">Alias que pode conter em um ou mais campos.</param>
    Public Sub Set_Dmv_Conjunct_Meterage(ByVal Form_Owner As Form,
                                         ByVal Id As Double,
                                         Optional ByVal Alias_Value As String = "")

        ' Each value starts empty or zero. When no row is found, or a column is NULL, it keeps
        ' that default, and the checks below then skip the matching control.
        Dim Nr_Serie As String = String.Empty

        Dim Id_Tipo_Conjunct_Meterage As Double = 0
        Dim Sg_Tipo_Conjunct_Meterage As String = String.Empty
        Dim Ds_Tipo_Conjunct_Meterage As String = String.Empty

        Dim Id_Eq_Meterage_Relation_Current As Double = 0
        Dim Ds_Eq_Meterage_Relation_Current As String = String.Empty

        Dim Id_Manufacturer As Double = 0
        Dim Sg_Manufacturer As String = String.Empty
        Dim Ds_Manufacturer As String = String.Empty

        Dim Id_Materia_Almox As Double = 0
        Dim Ds_Materia_Almox As String = String.Empty

        Dim Str As String = String.Empty
        ' The recordset is created here, filled by Query_Consult, closed inside the With block and
        ' released in Finally.
        Dim Adoq As Recordset = New Recordset

        Try

            ' Ids of zero or less leave the form untouched. Exit Sub inside Try still runs the
            ' Finally block.
            If Id <= 0 Then Exit Sub

            ' Reads a single row by id from the view named by CO_View_Conjunto_Medicao.
            Str = "SELECT `id`, `nr_serie`" & vbNewLine &
                  ", `id_tipo_conjunto_medicao`, `sg_tipo_conjunto_medicao`, `ds_tipo_conjunto_medicao`" & vbNewLine &
                  ", `id_relacao_corrente`, `ds_relacao_corrente`" & vbNewLine &
                  ", `id_fabricante`, `sg_fabricante`, `ds_fabricante`" & vbNewLine &
                  ", `id_material_almox`, `ds_material_almox`" & vbNewLine &
                  "FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Conjunto_Medicao.Replace("`", "") & "` " & vbNewLine &
                  "WHERE `id` = " & Id

            ' When Query_Consult returns False, nothing is read, all values keep their defaults
            ' and no control is written.
            If Clas_MySQL.Query_Consult(Str, Adoq, True, True) Then

                With Adoq

                    ' Fields are read and Close is called only on an open recordset, since Close
                    ' on a closed ADO recordset raises an error.
                    If .State = ObjectStateEnum.adStateOpen Then

                        ' Only the current (first) row is read. The filter is on `id`, so at most
                        ' one row is expected.
                        If .RecordCount > 0 Then

                            ' Every column follows the same pattern: DBNull becomes "" for text or
                            ' 0 for ids. IIf evaluates both branches, which is harmless here
                            ' because each branch only reads the field.
                            Nr_Serie = IIf(IsDBNull(.Fields("nr_serie").Value),
                                           "",
                                           .Fields("nr_serie").Value)

                            ' The type id, read from this row, later decides whether all three
                            ' type controls are written.
                            Id_Tipo_Conjunct_Meterage = IIf(IsDBNull(.Fields("id_tipo_conjunto_medicao").Value),
                                                                0,
                                                                .Fields("id_tipo_conjunto_medicao").Value)
                            Sg_Tipo_Conjunct_Meterage = IIf(IsDBNull(.Fields("sg_tipo_conjunto_medicao").Value),
                                                            "",
                                                            .Fields("sg_tipo_conjunto_medicao").Value)
                            Ds_Tipo_Conjunct_Meterage = IIf(IsDBNull(.Fields("ds_tipo_conjunto_medicao").Value),
                                                            "",
                                                            .Fields("ds_tipo_conjunto_medicao").Value)

                            Id_Eq_Meterage_Relation_Current = IIf(IsDBNull(.Fields("id_relacao_corrente").Value),
                                                                       0,
                                                                       .Fields("id_relacao_corrente").Value)
                            Ds_Eq_Meterage_Relation_Current = IIf(IsDBNull(.Fields("ds_relacao_corrente").Value),
                                                                  "",
                                                                  .Fields("ds_relacao_corrente").Value)

                            Id_Manufacturer = IIf(IsDBNull(.Fields("id_fabricante").Value),
                                                       0,
                                                       .Fields("id_fabricante").Value)
                            Sg_Manufacturer = IIf(IsDBNull(.Fields("sg_fabricante").Value),
                                                  "",
                                                  .Fields("sg_fabricante").Value)
                            Ds_Manufacturer = IIf(IsDBNull(.Fields("ds_fabricante").Value),
                                                  "",
                                                  .Fields("ds_fabricante").Value)

                            Id_Materia_Almox = IIf(IsDBNull(.Fields("id_material_almox").Value),
                                                       0,
                                                       .Fields("id_material_almox").Value)
                            Ds_Materia_Almox = IIf(IsDBNull(.Fields("ds_material_almox").Value),
                                                   "",
                                                   .Fields("ds_material_almox").Value)

                        End If

                        ' The recordset is closed as soon as its values are copied, before any
                        ' control is touched.
                        Call .Close()

                    End If

                End With

            End If

            ' The serial control is written only for a non-blank value. A blank serial leaves
            ' whatever the control already held.
            If Nr_Serie.Trim.Length > 0 Then
                ' The control name gets "_" plus the alias when the alias is not blank. For
                ' example, alias "B" targets "Txt_Nr_Serie_B", and an empty alias targets
                ' "Txt_Nr_Serie". The blank test trims the alias, but the suffix uses it
                ' untrimmed.
                Call Clas_Objetos.Set_Value_Field_Value_String(CObj(Form_Owner),
                                                  "Txt_Nr_Serie" & IIf(Alias_Value.Trim.Length > 0,
                                                                       "_" & Alias_Value,
                                                                       ""),
                                                  Nr_Serie)
            End If

            ' The type id, code and description are written as a group keyed on the id. With an id
            ' above 0, an empty code or description is still written and clears that control.
            If Id_Tipo_Conjunct_Meterage > 0 Then
                Call Clas_Objetos.Set_Value_Field_Id(CObj(Form_Owner),
                                        "Txt_Id_Tipo_conjunto_medicao" & IIf(Alias_Value.Trim.Length > 0,
                                                                             "_" & Alias_Value,
                                                                             ""),
                                        Id_Tipo_Conjunct_Meterage)
            End If

            ' The same guard as above is repeated for each control. A missing type therefore
            ' leaves all three type controls as they were, instead of clearing them.
            If Id_Tipo_Conjunct_Meterage > 0 Then
                Call Clas_Objetos.Set_Value_Field_Value_String(CObj(Form_Owner),
                                                  "Txt_Sg_Tipo_conjunto_medicao" & IIf(Alias_Value.Trim.Length > 0,
                                                                                       "_" & Alias_Value,
                                                                                       ""),
                                                  Sg_Tipo_Conjunct_Meterage)
            End If

            If Id_Tipo_Conjunct_Meterage > 0 Then
                Call Clas_Objetos.Set_Value_Field_Value_String(CObj(Form_Owner),
                                                  "Txt_Ds_Tipo_conjunto_medicao" & IIf(Alias_Value.Trim.Length > 0,
                                                                                       "_" & Alias_Value,
                                                                                       ""),
                                                  Ds_Tipo_Conjunct_Meterage)
            End If

            ' The current-relation id and description follow the same rule as the type group,
            ' keyed on id_relacao_corrente.
            If Id_Eq_Meterage_Relation_Current > 0 Then
                Call Clas_Objetos.Set_Value_Field_Id(CObj(Form_Owner),
                                        "Txt_Id_Relacao_Corrente" & IIf(Alias_Value.Trim.Length > 0,
                                                                        "_" & Alias_Value,
                                                                        ""),
                                        Id_Eq_Meterage_Relation_Current)
            End If

            If Id_Eq_Meterage_Relation_Current > 0 Then
                Call Clas_Objetos.Set_Value_Field_Value_String(CObj(Form_Owner),
                                                  "Txt_Ds_Relacao_Corrente" & IIf(Alias_Value.Trim.Length > 0,
                                                                                  "_" & Alias_Value,
                                                                                  ""),
                                                  Ds_Eq_Meterage_Relation_Current)
            End If

            ' The manufacturer id, code and description are written only when id_fabricante is
            ' above 0.
            If Id_Manufacturer > 0 Then
                Call Clas_Objetos.Set_Value_Field_Id(CObj(Form_Owner),
                                        "Txt_Id_Fabricante" & IIf(Alias_Value.Trim.Length > 0,
                                                                  "_" & Alias_Value,
                                                                  ""),
                                        Id_Manufacturer)
            End If

            If Id_Manufacturer > 0 Then
                Call Clas_Objetos.Set_Value_Field_Value_String(CObj(Form_Owner),
                                                  "Txt_Sg_Fabricante" & IIf(Alias_Value.Trim.Length > 0,
                                                                            "_" & Alias_Value,
                                                                            ""),
                                                  Sg_Manufacturer)
            End If

            If Id_Manufacturer > 0 Then
                Call Clas_Objetos.Set_Value_Field_Value_String(CObj(Form_Owner),
                                                  "Txt_Ds_Fabricante" & IIf(Alias_Value.Trim.Length > 0,
                                                                            "_" & Alias_Value,
                                                                            ""),
                                                  Ds_Manufacturer)
            End If

            ' The warehouse material id and description are written only when id_material_almox is
            ' above 0.
            If Id_Materia_Almox > 0 Then
                Call Clas_Objetos.Set_Value_Field_Id(CObj(Form_Owner),
                                        "Txt_Id_Material_Almox" & IIf(Alias_Value.Trim.Length > 0,
                                                                      "_" & Alias_Value,
                                                                      ""),
                                        Id_Materia_Almox)
            End If

            If Id_Materia_Almox > 0 Then
                Call Clas_Objetos.Set_Value_Field_Value_String(CObj(Form_Owner),
                                                  "Txt_Ds_Material_Almox" & IIf(Alias_Value.Trim.Length > 0,
                                                                                "_" & Alias_Value,
                                                                                ""),
                                                  Ds_Materia_Almox)
            End If

        Catch ex As Exception

            ' No ROLLBACK is sent here, because this method only reads from the database.
            With Clas_MySQL.Adodb_Connection

                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString(),
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message,
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                End If

            End With

        Finally
            ' The reference is dropped even if the recordset was never opened. Closing happens
            ' only on the success path above.
            Adoq = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Atualiza a situação do medidor.
    ''' </summary>
    ''' <param name="Id_Eq_Meterage">Medidor para atualizar.</param>
    ''' <param name="Id_Situation">Nova Situação para o medidor ser gravada.</param>
    Public Function Upd_Eq_Meterage_Situation(Id_Eq_Meterage As Long,
                                              Id_Situation As Long,
                                              Optional Date_Value As Date = Nothing,
                                              Optional ByVal Id_Un_Consumidor As Double = 0,
                                              Optional ByVal Reverse As Boolean = False) As Boolean

        ' True is set only after the UPDATE and COMMIT both run without raising.
        Upd_Eq_Meterage_Situation = False

        Dim Strcmd As String = String.Empty

        Dim Sg_Situation As String = String.Empty
        Dim Ds_Situation As String = String.Empty

        Try

            ' pega as informações do objeto
            ' ################################################################
            Sg_Situation = Get_Value_Field_Table("`sigla`",
                                                 Clas_Objetos.CO_Table_Situacao_Eq_Medidor,
                                                 "`id` = " & Id_Situation,
                                                 "",
                                                 Clas_Main.Integracao.BD_Falcon,
                                                 False,
                                                 False)

            ' pega as informações do objeto
            ' ################################################################
            Ds_Situation = Get_Value_Field_Table("`descricao`",
                                                 Clas_Objetos.CO_Table_Situacao_Eq_Medidor,
                                                 "`id` = " & Id_Situation,
                                                 "",
                                                 Clas_Main.Integracao.BD_Falcon,
                                                 False,
                                                 False)


            ' The meter table (t1) is joined to its "_del", "_dlo" and "_pat" tables (t2, t3, t4).
            ' The situation id, code and description go on t1; the Case branches below add the
            ' date columns on t3 and t4.
            Strcmd = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Eq_Medidor.Replace("`", "") & "` `t1`, " &
                     "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Eq_Medidor.Replace("`", "") & "_del` `t2`, " &
                     "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Eq_Medidor.Replace("`", "") & "_dlo` `t3`, " &
                     "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Eq_Medidor.Replace("`", "") & "_pat` `t4` " &
                     "SET" &
                     "  `t1`.`id_situacao_eq_medidor` = " & Id_Situation &
                     ", `t1`.`sg_situacao_eq_medidor` = '" & Clas_Main.Set_String_MySql(Sg_Situation, True) & "'" &
                     ", `t1`.`ds_situacao_eq_medidor` = '" & Clas_Main.Set_String_MySql(Ds_Situation, True) & "'"


            ' Only the three listed situations add date columns. Any other Id_Situation updates
            ' just the three situation fields on t1.
            Select Case Id_Situation

                Case Id_Eq_Meterage_Situation_Installed

                    ' Installation sets the install date, the movement date and the t4
                    ' `dt_imobilizacao` all to the same Date_Value.
                    Strcmd = Strcmd & ", `t3`.`dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" &
                                     ", `t3`.`dt_movimentacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" &
                                     ", `t4`.`dt_imobilizacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'"

                    ' With Reverse set, the removal and deactivation dates are reset to the fixed
                    ' value 1900-01-01 (midnight for the datetime column) in the same statement as
                    ' the install dates.
                    If Reverse Then
                        Strcmd = Strcmd & ", `t3`.`dt_retirado` = '1900-01-01'" & vbNewLine &
                                          ", `t4`.`dt_desativacao` = '1900-01-01 00:00:00'" & vbNewLine
                    End If

                ' Going to the warehouse sets the removal date, the movement date and t4
                ' `dt_desativacao` to Date_Value.
                Case Id_Eq_Meterage_Situation_In_Warehouse

                    Strcmd = Strcmd & ", `t3`.`dt_retirado` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" &
                                     ", `t3`.`dt_movimentacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" &
                                     ", `t4`.`dt_desativacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'"

                ' Deactivation writes the same three columns as the warehouse case, so the two
                ' situations differ only in the situation fields on t1.
                Case Id_Eq_Meterage_Situation_Deactive

                    Strcmd = Strcmd & ", `t3`.`dt_retirado` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" &
                                     ", `t3`.`dt_movimentacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" &
                                     ", `t4`.`dt_desativacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'"


            End Select

            ' Set_User_Table_Name output is added for t1, t2 and t3 but not for t4. The WHERE
            ' clause requires a row with the same id in all four tables; if any one lacks it,
            ' nothing is updated and no error is raised.
            Strcmd = Strcmd &
                     Set_User_Table_Name("", "`t1`") & vbNewLine &
                     Set_User_Table_Name("", "`t2`") & vbNewLine &
                     Set_User_Table_Name("", "`t3`") & vbNewLine &
                     " WHERE `t2`.`id` = `t1`.`id` " &
                     "  AND `t3`.`id` = `t1`.`id` " &
                     "  AND `t4`.`id` = `t1`.`id` " &
                     "  AND `t1`.`id` = " & Id_Eq_Meterage


            ' This function sends no START TRANSACTION of its own. The COMMIT that follows acts on
            ' whatever transaction state the shared connection has.
            Call Clas_MySQL.Adodb_Connection.Execute(Strcmd)
            ' After COMMIT the change is final. The ROLLBACK in the Catch block can only undo work
            ' when an error is raised before this point.
            Call Clas_MySQL.Adodb_Connection.Execute("COMMIT")

            Upd_Eq_Meterage_Situation = True

        Catch ex As Exception

            ' ROLLBACK is sent only when the provider recorded an error.
            With Clas_MySQL.Adodb_Connection

                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString(),
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)

                    ' A failure without provider errors sends no ROLLBACK at all.
                    Call Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")

                Else

                    MessageBox.Show("Erro: " & ex.Message,
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)

                End If

            End With

            ' The caller gets False; the message shown above is the only detail given.
            Return False


        End Try

    End Function

#End Region

#End Region

#Region "Cria Job"

    ''' <summary>
    ''' Procedimento para criação do Job.
    ''' </summary>
    Public Sub Create_Job_Upd_Eq_Meterage()

        ' The statement creates a server-side event rather than running the update directly, so
        ' this Sub returns before the procedure runs.
        Dim Strcmd As String = String.Empty

        Try

            ' The event name is "job_tup_", then the lowercased table name, the 14-digit
            ' yyyyMMddHHmmss time and the user id. Two calls by the same user within one second
            ' produce the same name, so the second CREATE EVENT fails. The event runs
            ' upd_eq_medidor_tipo_instalacao once, about two seconds later, only if the MySQL
            ' event scheduler is on. It runs with the definer set to the configured user at any
            ' host.
            Strcmd = "CREATE DEFINER=`" & Clas_MySQL.MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" & Clas_Objetos.CO_Table_Eq_Medidor.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & Clas_Main.Usuario.Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine &
                     "DO BEGIN " & vbNewLine &
                     "  CALL upd_eq_medidor_tipo_instalacao;" & vbNewLine &
                     "END;"

            ' A failure is shown in a message.
            Call Clas_MySQL.Adodb_Connection.Execute(Strcmd)

        Catch ex As Exception
            ' Only failures in creating the event reach this message. Errors raised later by the
            ' scheduled procedure run on the server and are never reported here.
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

End Module
