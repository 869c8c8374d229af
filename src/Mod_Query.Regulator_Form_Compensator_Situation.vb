' Two routines in the Mod_Query module read and write equipment data in the Falcon database over
' the shared ADODB connection. Set_Dmv_Eq_Regulator reads one regulator row from a view and copies
' its serial number, type, nominal power, current and material values into named fields on a form.
' Upd_Eq_Compensator_Reactive_Situation first looks up the text for a unit, a situation and a
' position. It then updates a reactive compensator and its three companion tables in one
' transaction, and afterwards refreshes that unit's symbology. Both methods report errors in a
' message box and do not rethrow them.
Imports Falcon_Sup

Partial Public Module Mod_Query


#Region "Equipamento Regulador"
    ''' <summary>
    ''' Loads one regulator by Id from the regulator view and writes its values into form fields.
    ''' Each field name is built from a fixed prefix plus an optional "_" &amp; Alias_Value suffix,
    ''' so one form can hold several regulators. Nothing is returned, and fields are only written,
    ''' never cleared.
    ''' </summary>
    Public Sub Set_Dmv_Eq_Regulator(Form_Owner As Form,
                                     Id As Double,
                                     Optional Alias_Value As String = "")

        Dim Query As String
        ' These defaults (empty text, zero ids) remain when no row is found, and the checks below
        ' treat them as "do not write".
        Dim Serie_Value As String = String.Empty
        Dim Id_Tipo_Eq_Regulador_Value As Double = 0
        Dim Sg_Tipo_Eq_Regulador_Value As String = String.Empty
        Dim Ds_Tipo_Eq_Regulador_Value As String = String.Empty
        Dim Id_Tipo_Pot_Nominal_Value As Double = 0
        Dim Vl_Tipo_Pot_Nominal_Value As Double = 0
        Dim Ds_Tipo_Pot_Nominal_Value As String = String.Empty
        Dim Id_Tipo_Corrente_Value As Double = 0
        Dim Vl_Tipo_Corrente_Value As Double = 0
        Dim Ds_Tipo_Corrente_Value As String = String.Empty
        Dim Id_Material_Value As Double = 0
        Dim Ds_Material_Value As String = String.Empty

        Dim Rst_Aux As New ADODB.Recordset

        Try

            ' A zero or negative Id skips the query and every field write, but the Finally block
            ' still runs.
            If Id <= 0 Then
                Exit Try
            End If

            'Dados do Equipamento

            Query = "SELECT `id`, `nr_serie`
                         , `id_tipo_eq_regulador`, `sg_tipo_eq_regulador`, `ds_tipo_eq_regulador`
                         , `id_tipo_potencia_aparente`, `vl_tipo_potencia_aparente`, `ds_tipo_potencia_aparente`
                         , `id_tipo_corrente`, `vl_tipo_corrente`, `ds_tipo_corrente`
                         , `id_material_almox`, `ds_material_almox`
                        FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_View_Eq_Regulador.Replace("`", "") & "` " & vbNewLine &
                        "WHERE `id` = " & Id

            ' Backticks are stripped from the schema and view names before they are wrapped in
            ' backticks, so the identifiers stay quoted. Id is concatenated straight into the
            ' WHERE clause.
            If Clas_MySQL.Query_Consult(Query, Rst_Aux, True, True) Then
                With Rst_Aux
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        ' With no matching row the locals keep their defaults, so no form field is
                        ' touched.
                        If .RecordCount > 0 Then

                            Serie_Value = IIf(IsDBNull(.Fields("nr_serie").Value), "", .Fields("nr_serie").Value)
                            Id_Tipo_Eq_Regulador_Value = IIf(IsDBNull(.Fields("id_tipo_eq_regulador").Value), 0, .Fields("id_tipo_eq_regulador").Value)
                            Sg_Tipo_Eq_Regulador_Value = IIf(IsDBNull(.Fields("sg_tipo_eq_regulador").Value), "", .Fields("sg_tipo_eq_regulador").Value)
                            Ds_Tipo_Eq_Regulador_Value = IIf(IsDBNull(.Fields("ds_tipo_eq_regulador").Value), "", .Fields("ds_tipo_eq_regulador").Value)

                            Id_Tipo_Pot_Nominal_Value = IIf(IsDBNull(.Fields("id_tipo_potencia_aparente").Value), 0, .Fields("id_tipo_potencia_aparente").Value)
                            Vl_Tipo_Pot_Nominal_Value = IIf(IsDBNull(.Fields("vl_tipo_potencia_aparente").Value), 0, .Fields("vl_tipo_potencia_aparente").Value)
                            Ds_Tipo_Pot_Nominal_Value = IIf(IsDBNull(.Fields("ds_tipo_potencia_aparente").Value), "", .Fields("ds_tipo_potencia_aparente").Value)

                            Id_Tipo_Corrente_Value = IIf(IsDBNull(.Fields("id_tipo_corrente").Value), 0, .Fields("id_tipo_corrente").Value)
                            Vl_Tipo_Corrente_Value = IIf(IsDBNull(.Fields("vl_tipo_corrente").Value), 0, .Fields("vl_tipo_corrente").Value)
                            Ds_Tipo_Corrente_Value = IIf(IsDBNull(.Fields("ds_tipo_corrente").Value), "", .Fields("ds_tipo_corrente").Value)

                            Id_Material_Value = IIf(IsDBNull(.Fields("id_material_almox").Value), 0, .Fields("id_material_almox").Value)
                            Ds_Material_Value = IIf(IsDBNull(.Fields("ds_material_almox").Value), "", .Fields("ds_material_almox").Value)

                        End If
                        ' The recordset is closed only when it was opened; Finally then drops the
                        ' reference.
                        .Close()
                    End If
                End With
            End If

            ' The serial number is written only when it is non-blank after trimming.
            If Serie_Value.Trim.Length > 0 Then
                ' For example, Alias_Value "A" targets "Txt_Nr_Serie_A", while "" or "  " targets
                ' plain "Txt_Nr_Serie".
                Set_Value_Field_Value_String(Form_Owner, "Txt_Nr_Serie" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Serie_Value)
            End If

            ' Each group of id, code or value, and description is written only when that group's
            ' id is positive, so a missing type leaves all three of its fields untouched.
            If Id_Tipo_Eq_Regulador_Value > 0 Then Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Eq_Regulador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Eq_Regulador_Value)
            If Id_Tipo_Eq_Regulador_Value > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Eq_Regulador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Tipo_Eq_Regulador_Value)
            If Id_Tipo_Eq_Regulador_Value > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Eq_Regulador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Tipo_Eq_Regulador_Value)

            If Id_Tipo_Pot_Nominal_Value > 0 Then Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Pot_Nominal_Value)
            If Id_Tipo_Pot_Nominal_Value > 0 Then Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Tipo_Pot_Nominal_Value)
            If Id_Tipo_Pot_Nominal_Value > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Tipo_Pot_Nominal_Value)

            If Id_Tipo_Corrente_Value > 0 Then Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Corrente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Corrente_Value)
            If Id_Tipo_Corrente_Value > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Vl_Tipo_Corrente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Tipo_Corrente_Value)
            If Id_Tipo_Corrente_Value > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Corrente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Tipo_Corrente_Value)

            If Id_Material_Value > 0 Then Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Material_Value)
            If Id_Material_Value > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Material_Value)

        Catch ex As Exception
            ' The last error in the connection's Errors collection is preferred over the .NET
            ' exception text, because it carries the provider's message.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Finally
            Rst_Aux = Nothing
        End Try

    End Sub

    'Alterar Situação do Equipamento Compensador Reativo
    Public Function Upd_Eq_Compensator_Reactive_Situation(Id_Eq_Compensator_Reactive As Double,
                                  Id_Un_Compensator_Reactive As Double,
                                    Type_Mov_Eq As String,
                                    Id_Situation_Eq_Compensator_Reactive As Long,
                                    Id_Position_Eq_Compensator_Reactive As Long,
                                  Optional Date_Value As Date = #12:00:00 AM#) As Boolean

        ' Boo_Result stays True unless the symbology update runs and returns False. The function
        ' returns True when it succeeds and False after any exception.
        Dim Boo_Result As Boolean = True
        Dim Query As String = String.Empty
        Dim Sg_Un_Regulator_Value As String = String.Empty
        Dim Ds_Un_Regulator_Value As String = String.Empty
        Dim Sg_Situacao_Eq_Compensador_Reativo As String = String.Empty
        Dim Ds_Situacao_Eq_Compensador_Reativo As String = String.Empty
        Dim Sg_Posicao_Eq_Compensador_Reativo As String = String.Empty
        Dim Ds_Posicao_Eq_Compensador_Reativo As String = String.Empty

        Try

            'Bucar Dados da UN

            If Id_Un_Compensator_Reactive > 0 Then

                ' Unit text is looked up only for a positive unit id; otherwise both strings stay
                ' empty. The `instalacao` column supplies the value that is later written to
                ' `in_un_compensador_reativo`.
                Sg_Un_Regulator_Value = Get_Value_Field_Table("`instalacao`",
                                                          CO_Table_Un_Compensador_Reativo,
                                                          "`id` = " & Id_Un_Compensator_Reactive,
                                                          "", Clas_Main.Integracao.BD_Falcon, False, False)

                Ds_Un_Regulator_Value = Get_Value_Field_Table("`descricao`",
                                                          CO_Table_Un_Compensador_Reativo,
                                                          "`id` =" & Id_Un_Compensator_Reactive,
                                                          "", Clas_Main.Integracao.BD_Falcon, False, False)

            End If

            'Buscar Estados

            Sg_Situacao_Eq_Compensador_Reativo = Get_Value_Field_Table("`sigla`",
                                                            CO_Table_Situacao_Eq_Compensador_Reativo,
                                                            "`id` = " & Id_Situation_Eq_Compensator_Reactive,
                                                            "", Clas_Main.Integracao.BD_Falcon, False, False)

            ' Situation and position text are looked up for any id, including zero, and each id
            ' appears in both the sigla and descricao lookups.
            Ds_Situacao_Eq_Compensador_Reativo = Get_Value_Field_Table("`descricao`",
                                                            CO_Table_Situacao_Eq_Compensador_Reativo,
                                                            "`id` = " & Id_Situation_Eq_Compensator_Reactive,
                                                            "", Clas_Main.Integracao.BD_Falcon, False, False)

            Sg_Posicao_Eq_Compensador_Reativo = Get_Value_Field_Table("`sigla`",
                                                            CO_Table_Posicao_Eq_Compensador_Reativo,
                                                            "`id` = " & Id_Position_Eq_Compensator_Reactive,
                                                            "", Clas_Main.Integracao.BD_Falcon, False, False)

            Ds_Posicao_Eq_Compensador_Reativo = Get_Value_Field_Table("`descricao`",
                                                            CO_Table_Posicao_Eq_Compensador_Reativo,
                                                            "`id` = " & Id_Position_Eq_Compensator_Reactive,
                                                            "", Clas_Main.Integracao.BD_Falcon, False, False)

            ' Every change below runs inside one explicit transaction on the shared connection, so
            ' all four tables are committed together or rolled back in the Catch block.
            With Clas_MySQL.Adodb_Connection
                .Execute("START TRANSACTION")

                ' A multi-table UPDATE joins the main table with its _del, _dlo and _pat tables on
                ' `id`. If any of them lacks a row with that id, the join matches nothing and no
                ' column changes. A non-positive id is written as NULL: for example, a situation
                ' id of 3 gives "= 3", and 0 gives "= NULL".
                Query = "UPDATE " &
                           "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Compensador_Reativo.Replace("`", "") & "` `t1`" & ", " & vbNewLine &
                           "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Compensador_Reativo.Replace("`", "") & "_del` `t2`" & ", " & vbNewLine &
                           "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Compensador_Reativo.Replace("`", "") & "_dlo` `t3`" & ", " & vbNewLine &
                           "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Compensador_Reativo.Replace("`", "") & "_pat` `t4`" & " SET " & vbNewLine &
                           "  `t1`.`id_situacao_eq_compensador_reativo` = " & IIf(Id_Situation_Eq_Compensator_Reactive > 0, Id_Situation_Eq_Compensator_Reactive, "NULL") & vbNewLine &
                           ", `t1`.`sg_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situation_Eq_Compensator_Reactive, Sg_Situacao_Eq_Compensador_Reativo, True) & vbNewLine &
                           ", `t1`.`ds_situacao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Situation_Eq_Compensator_Reactive, Ds_Situacao_Eq_Compensador_Reativo, True) & vbNewLine &
                           ", `t1`.`id_posicao_eq_compensador_reativo` = " & IIf(Id_Position_Eq_Compensator_Reactive > 0, Id_Position_Eq_Compensator_Reactive, "NULL") & vbNewLine &
                           ", `t1`.`sg_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Position_Eq_Compensator_Reactive, Sg_Posicao_Eq_Compensador_Reativo, True) & vbNewLine &
                           ", `t1`.`ds_posicao_eq_compensador_reativo` = " & Set_String_MySql_Id(Id_Position_Eq_Compensator_Reactive, Ds_Posicao_Eq_Compensador_Reativo, True) & vbNewLine

                'Se for instalação

                If Type_Mov_Eq = CO_Rule_Mov_Eq_Install Then

                    ' For an installation, the unit id, code and description go on the equipment.
                    ' The same Date_Value becomes the install date in _dlo and the capitalisation
                    ' date in _pat. An omitted Date_Value is midnight of the minimum date.
                    Query &= ", `t1`.`id_un_compensador_reativo` = " & IIf(Id_Un_Compensator_Reactive > 0, Id_Un_Compensator_Reactive, "NULL") & vbNewLine &
                            ", `t1`.`in_un_compensador_reativo` = " & Set_String_MySql_Id(Id_Un_Compensator_Reactive, Sg_Un_Regulator_Value, True) & vbNewLine &
                            ", `t1`.`ds_un_compensador_reativo` = " & Set_String_MySql_Id(Id_Un_Compensator_Reactive, Ds_Un_Regulator_Value, True) & vbNewLine &
                            ", `t3`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbNewLine &
                            ", `t4`.`dt_imobilizacao` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbNewLine

                    'Se for Retirada
                ElseIf Type_Mov_Eq = CO_Rule_Mov_Eq_Remove Then

                    ' For a removal, the unit columns are cleared. The date is written as removal
                    ' and movement date in _dlo and as deactivation date in _pat. Any other
                    ' Type_Mov_Eq value changes only situation and position.
                    Query &= ", `t1`.`id_un_compensador_reativo` = null " & vbNewLine &
                                        ", `t1`.`in_un_compensador_reativo` = null" & vbNewLine &
                                        ", `t1`.`ds_un_compensador_reativo` = null" & vbNewLine &
                                        ", `t3`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbNewLine &
                                        ", `t3`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbNewLine &
                                        ", `t4`.`dt_desativacao` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbNewLine

                End If

                'Continuar a query

                Query &= Set_User_Table_Name("", "`t1`") & vbNewLine &
                       Set_User_Table_Name("", "`t2`") & vbNewLine &
                       Set_User_Table_Name("", "`t3`") & vbNewLine &
                       " WHERE `t2`.`id` = `t1`.`id` " &
                       "  AND `t3`.`id` = `t1`.`id` " &
                       "  AND `t4`.`id` = `t1`.`id` " &
                       "  AND `t1`.`id` = " & Id_Eq_Compensator_Reactive

                ' If Execute throws, COMMIT is skipped and control goes straight to the Catch
                ' block, which issues ROLLBACK.
                .Execute(Query)
                .Execute("COMMIT")
            End With

            'Update do simbolo - Ref:15874

            If Id_Un_Compensator_Reactive > 0 Then Boo_Result = Upd_Simbology_File_Compensator_Reactive(Id_Un_Compensator_Reactive)

            Upd_Eq_Compensator_Reactive_Situation = Boo_Result
        Catch ex As Exception
            ' Each error path shows a message and then sends ROLLBACK, so a transaction still open
            ' after a failed UPDATE is discarded.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    .Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    .Execute("ROLLBACK")
                End If
            End With
            ' Any exception makes the function return False, whether it comes from a lookup, the
            ' UPDATE or the symbology refresh.
            Upd_Eq_Compensator_Reactive_Situation = False

        End Try

    End Function

#End Region

End Module
