' Writes DMV status changes and Linkcenter pending-client, extension and meter flags into MySQL
' through the shared ADODB connection, building each statement as text. The two DMV functions
' first look up labels for the situation, reverse type and PAT ids, then copy the ids and labels
' into a control row (inserted or updated) or into the DMV table itself, and return a success
' flag. The pending subs do not update rows directly. Each creates a one-shot MySQL event that
' runs its UPDATEs about two seconds later, so they return before the rows change. Each method
' catches exceptions and shows the error in a message box; only the DMV functions also send
' ROLLBACK and return False.
Imports System.Windows.Forms
Imports ADODB
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Dmv"

    ''' <summary>
    ''' Records the current situation of one DMV row in the control table, keyed by the pair
    ''' (Id_Dmv, table name), so repeated calls for the same pair update the row found instead of
    ''' adding another. Ids of zero or less are stored as NULL: Id_Pat left at its default 0 writes
    ''' `id_pat` = NULL, while Id_Situation = 3 writes `id_tipo_situacao_dmv` = 3. Returns True once
    ''' the statement has executed, or False after an error has been shown.
    ''' </summary>
    Public Function Add_Control_Dmv(ByVal Id_Dmv As Double, _
                                    ByVal Table_Name As String, _
                                    ByVal Id_Situation As Double, _
                                    ByVal Id_Type_Reverse As Double, _
                                    Optional ByVal Observation As String = "", _
                                    Optional ByVal Id_Pat As Double = 0) As Boolean

        Dim Id_Dmv_Control As Double = 0
        Dim Where As String = String.Empty
        Dim Sql As String = String.Empty
        Dim Ds_Pat As String = String.Empty
        Dim Sg_Situation As String = String.Empty
        Dim Ds_Situation As String = String.Empty
        Dim Ds_Type_Reverse As String = String.Empty

        Try

            ' Both situation labels are read from the same row of the situation-type table, and
            ' this happens even when Id_Situation is 0. Each label is later passed together with
            ' its id to Set_String_MySql_Id when the column values are built.
            Sg_Situation = Get_Value_Field_Table("`sigla`", _
                                                 Clas_Objetos.CO_Table_Tipo_Situacao_Dmv, _
                                                 "`id` = " & Id_Situation, _
                                                 "", _
                                                 Integracao.BD_Falcon, _
                                                 False, _
                                                 False)

            Ds_Situation = Get_Value_Field_Table("`descricao`", _
                                                 Clas_Objetos.CO_Table_Tipo_Situacao_Dmv, _
                                                 "`id` = " & Id_Situation, _
                                                 "", _
                                                 Integracao.BD_Falcon, _
                                                 False, _
                                                 False)

            Ds_Type_Reverse = Get_Value_Field_Table("`descricao`", _
                                                    Clas_Objetos.CO_Table_Tipo_Estorno_Dmv, _
                                                    "`id` = " & Id_Type_Reverse, _
                                                    "", _
                                                    Integracao.BD_Falcon, _
                                                    False, _
                                                    False)

            ' The PAT label is queried with `id` = Id_Pat even when the optional id was left at 0.
            Ds_Pat = Get_Value_Field_Table("`descricao`", _
                                           Clas_Objetos.CO_Table_Pat, _
                                           "`id` = " & Id_Pat, _
                                           "", _
                                           Integracao.BD_Falcon, _
                                           False, _
                                           False)

            ' Backticks are stripped before the compare, so a table name passed as "`abc`" or as
            ' "abc" matches a control row whose `ds_dmv` is 'abc'. The statement below strips them
            ' the same way when it stores the name, keeping the lookup and the stored value
            ' consistent.
            Where = "`id_dmv` = " & Id_Dmv & _
                    " AND `ds_dmv` = '" & Set_String_MySql(Table_Name.Replace("`", ""), False) & "'"

            ' Finds the control row already kept for this pair. Any result that is not above 0 is
            ' treated as "no row" and leads to an INSERT.
            Id_Dmv_Control = Get_Value_Field_Table("`id`", _
                                                   Clas_Objetos.CO_Table_Controle_Dmv, _
                                                   Where, _
                                                   0, _
                                                   Integracao.BD_Falcon, _
                                                   False, _
                                                   True)

            If Id_Dmv_Control > 0 Then
                Sql = "UPDATE "
            Else
                Sql = "INSERT INTO "
            End If

            ' MySQL accepts the SET column form for both INSERT and UPDATE, so one column list
            ' serves both branches. Only the prefix chosen above and the tail added below differ
            ' between them.
            Sql &= "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Controle_Dmv.Replace("`", "") & "` SET " & vbNewLine & _
                   "  `id_dmv` = " & Id_Dmv & vbNewLine & _
                   ", `ds_dmv` = " & Set_String_MySql_Id(Id_Dmv, Table_Name.Replace("`", ""), False) & vbNewLine & _
                   ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & vbNewLine & _
                   ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, Ds_Pat, False) & vbNewLine & _
                   ", `id_tipo_situacao_dmv` = " & IIf(Id_Situation > 0, Id_Situation, "NULL") & vbNewLine & _
                   ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Situation, Sg_Situation, True) & vbNewLine & _
                   ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Situation, Ds_Situation, True) & vbNewLine & _
                   ", `id_tipo_estorno_dmv` = " & IIf(Id_Type_Reverse > 0, Id_Type_Reverse, "NULL") & vbNewLine & _
                   ", `ds_tipo_estorno_dmv` = " & Set_String_MySql_Id(Id_Type_Reverse, Ds_Type_Reverse, True) & vbNewLine & _
                   ", `observacao` = '" & Set_String_MySql(Observation, False) & "'" & vbNewLine

            ' An update targets the control row found above by its id. An insert instead ends with
            ' the text returned by Set_User_Table_Name.
            If Id_Dmv_Control > 0 Then
                Sql &= "WHERE `id` = " & Id_Dmv_Control
            Else
                Sql &= Set_User_Table_Name("", "")
            End If

            Adodb_Connection.Execute(Sql)

            Return True

        Catch ex As Exception

            ' Provider errors collected on the shared connection take precedence. The last one is
            ' shown and ROLLBACK is sent, which ends whatever transaction is open on that
            ' connection, not only this statement. When there are none, the .NET exception message
            ' is shown instead.
            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Adodb_Connection.Execute("ROLLBACK")

                Else

                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Writes a situation id, code and description straight into row Id_Dmv of the DMV table named
    ''' by the caller in the Falcon database. These are the same three situation columns that
    ''' Add_Control_Dmv writes into the control row. An Id_situation of 0 or less stores NULL in
    ''' `id_tipo_situacao_dmv`. Returns True whenever the statement executes, even if no row had
    ''' that id.
    ''' </summary>
    Public Function Upd_Situation_Tables_Dmv(ByVal Table_Name_Dmv As String, _
                                             ByVal Id_Dmv As Double, _
                                             ByVal Id_situation As Double) As Boolean

        Dim Sql As String = String.Empty
        Dim Sg_Situation As String = String.Empty
        Dim Ds_Situation As String = String.Empty

        Try

            Sg_Situation = Get_Value_Field_Table("`sigla`", _
                                                 Clas_Objetos.CO_Table_Tipo_Situacao_Dmv, _
                                                 "`id` = " & Id_situation, _
                                                 "", _
                                                 Integracao.BD_Falcon, _
                                                 False, _
                                                 False)

            Ds_Situation = Get_Value_Field_Table("`descricao`", _
                                                 Clas_Objetos.CO_Table_Tipo_Situacao_Dmv, _
                                                 "`id` = " & Id_situation, _
                                                 "", _
                                                 Integracao.BD_Falcon, _
                                                 False, _
                                                 False)

            ' The caller's table name has its backticks removed so it can be wrapped in backticks
            ' after the database name, whether or not it arrived quoted.
            Sql = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Table_Name_Dmv.Replace("`", "") & "` SET " & vbNewLine & _
                  "  `id_tipo_situacao_dmv` = " & IIf(Id_situation > 0, Id_situation, "NULL") & vbNewLine & _
                  ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_situation, Sg_Situation, True) & vbNewLine & _
                  ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_situation, Ds_Situation, True) & vbNewLine & _
                  " WHERE `id` = " & Id_Dmv

            Adodb_Connection.Execute(Sql)

            Return True

        Catch ex As Exception

            ' Reporting and ROLLBACK follow the same rule as in Add_Control_Dmv.
            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Adodb_Connection.Execute("ROLLBACK")

                Else

                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

            Return False

        End Try

    End Function

#End Region

#Region "Linkcenter - Clientes"

    ''' <summary>
    ''' Marks a pending client as checked and links it to Id_Falcon in two places: the pending row
    ''' in the Falcon database, and the `uc` row with the same Id in the LinkCenter database. The
    ''' work is deferred to a scheduled event, so the sub returns as soon as the event exists.
    ''' Callers cannot tell from here whether the updates later succeed.
    ''' </summary>
    Public Sub Upd_Clients_Pending(ByVal Id As Double, _
                                   ByVal Id_Falcon As Double)

        Dim Sql As String = String.Empty

        Try

            ' The event name includes the user identifier and the client Id, so each user has at
            ' most one such event pending per client. Creating it again for the same client before
            ' the previous one has run and been dropped fails,
            ' because an event with that name already exists. Events run only while the MySQL
            ' event scheduler is on, and with the privileges of the DEFINER account.
            Sql = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_cp_" & Usuario.Identify & "_" & Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine & _
                  "DO BEGIN " & vbNewLine

            ' Both UPDATEs sit inside one BEGIN...END body, each ended by a semicolon as a
            ' compound statement requires. The whole CREATE EVENT is still sent to the server in a
            ' single Execute.
            Sql &= "  UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Clientes_Pendentes.Replace("`", "") & "` SET `verifica` = 1, `id_falcon` = " & Id_Falcon & " WHERE `id` = " & Id & ";"

            Sql &= "  UPDATE `" & Integracao.BD_LinkCenter.Replace("`", "") & "`.`uc` SET `id_falcon` = " & Id_Falcon & " WHERE `id` = " & Id & ";"

            Sql &= "END;"

            Adodb_Connection.Execute(Sql)

        Catch ex As Exception

            ' Unlike the DMV functions, no ROLLBACK is sent and nothing is returned; the error is
            ' only displayed.
            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else

                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

        End Try

    End Sub

    ''' <summary>
    ''' Handles a pending-connection row. The Falcon row must match both Id and Id_Seq_Fatd, but the
    ''' LinkCenter `uc` row is matched on Id alone. Calls for different Id_Seq_Fatd values of the
    ''' same Id therefore write to the same `uc` row.
    ''' </summary>
    Public Sub Upd_Clients_Pending_New_Connection(ByVal Id As Double, _
                                                  ByVal Id_Falcon As Double, _
                                                  ByVal Id_Seq_Fatd As Double)

        Dim Sql As String = String.Empty

        Try

            ' Each sub uses its own name prefix, so events of different kinds for the same user
            ' and Id can exist side by side. Two calls here for the same Id with different
            ' Id_Seq_Fatd values still produce the same event name.
            Sql = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_cpl_" & Usuario.Identify & "_" & Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine & _
                  "DO BEGIN " & vbNewLine

            Sql &= "  UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Clientes_Pendentes_Ligacao.Replace("`", "") & "` SET `verifica` = 1, `id_falcon` = " & Id_Falcon & " WHERE `id` = " & Id & " AND `id_seq_fatd` = " & Id_Seq_Fatd & ";"

            Sql &= "  UPDATE `" & Integracao.BD_LinkCenter.Replace("`", "") & "`.`uc` SET `id_falcon` = " & Id_Falcon & " WHERE `id` = " & Id & ";"

            Sql &= "END;"

            Adodb_Connection.Execute(Sql)

        Catch ex As Exception

            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else

                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

        End Try

    End Sub

    ''' <summary>
    ''' Only flags the matching row as checked. No Falcon id is written, and the LinkCenter database
    ''' is not touched.
    ''' </summary>
    Public Sub Upd_Clients_Pending_Others(ByVal Id As Double, _
                                          ByVal Id_Seq_Fatd As Double)

        Dim Sql As String = String.Empty

        Try

            Sql = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_cpo_" & Usuario.Identify & "_" & Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine & _
                  "DO BEGIN " & vbNewLine

            ' The row is matched on both Id and Id_Seq_Fatd, so other sequences of the same Id
            ' keep their current `verifica` value.
            Sql &= "  UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Clientes_Pendentes_Outros.Replace("`", "") & "` SET `verifica` = 1 WHERE `id` = " & Id & " AND `id_seq_fatd` = " & Id_Seq_Fatd & ";"

            Sql &= "END;"

            Adodb_Connection.Execute(Sql)

        Catch ex As Exception

            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else

                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

        End Try

    End Sub

    ''' <summary>
    ''' The row is identified by three values: Id, Id_Seq_Fatd and Id_Seq_Sub_Fatd. The event name
    ''' carries only Id, so calls for two sub-sequences of one Id by the same user share a name
    ''' until the first event has run.
    ''' </summary>
    Public Sub Upd_Clients_Pending_Change(ByVal Id As Double, _
                                          ByVal Id_Seq_Fatd As Double, _
                                          ByVal Id_Seq_Sub_Fatd As Double)

        Dim Sql As String = String.Empty

        Try

            Sql = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_cpc_" & Usuario.Identify & "_" & Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine & _
                  "DO BEGIN " & vbNewLine

            ' Only `verifica` is set, and only on the row matching all three key values.
            Sql &= "  UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Clientes_Pendentes_Troca.Replace("`", "") & "` SET `verifica` = 1 WHERE `id` = " & Id & " AND `id_seq_fatd` = " & Id_Seq_Fatd & " AND `id_seq_sub_fatd` = " & Id_Seq_Sub_Fatd & ";"

            Sql &= "END;"

            Adodb_Connection.Execute(Sql)

        Catch ex As Exception

            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else

                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

        End Try

    End Sub

    ''' <summary>
    ''' Flags a pending extension row as checked, matched on Id and Id_Seq_Fatd. Its own event
    ''' prefix keeps it apart from the pending-client events for the same Id.
    ''' </summary>
    Public Sub Upd_Clients_Call_Extension_Pending(ByVal Id As Double, _
                                                  ByVal Id_Seq_Fatd As Double)

        Dim Sql As String = String.Empty

        Try

            Sql = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_crp_" & Usuario.Identify & "_" & Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine & _
                  "DO BEGIN " & vbNewLine

            Sql &= "  UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Clientes_Ramal_Pendentes.Replace("`", "") & "` SET `verifica` = 1 WHERE `id` = " & Id & " AND `id_seq_fatd` = " & Id_Seq_Fatd & ";"

            Sql &= "END;"

            Adodb_Connection.Execute(Sql)

        Catch ex As Exception

            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else

                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

        End Try

    End Sub

#End Region

#Region "Medidores Falcon e LinkCenter"

    ''' <summary>
    ''' Sets `verifica` on a pending meter-change row to 1 when Check is True (the default) or to 0
    ''' when it is False, so the same sub can also clear the flag. The row must match the client Id,
    ''' the new and old meter ids, and the movement date. The date is compared against the quoted
    ''' text that Set_Date_MySql(Dt_Moviment, True) produces.
    ''' </summary>
    Public Sub Upd_Clients_Meterage_Pending(ByVal Id As Double, _
                                            ByVal Id_Meterage_New As Long, _
                                            ByVal Id_Meterage_Old As Long, _
                                            ByVal Dt_Moviment As Date, _
                                            Optional ByVal Check As Boolean = True)

        Dim Sql As String = String.Empty

        Try

            Sql = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_cmp_" & Usuario.Identify & "_" & Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine & _
                  "DO BEGIN " & vbNewLine

            ' IIf yields 1 or 0 here, so Check = False builds "`verifica` = 0". Every one of the
            ' four conditions must hold, or the event runs without changing any row.
            Sql &= "  UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Clientes_Medidores_Pendentes.Replace("`", "") & "` SET `verifica` = " & IIf(Check, 1, 0) & " WHERE `id` = " & Id & " AND `id_eq_medidor_new` = " & Id_Meterage_New & " AND `id_eq_medidor_old` = " & Id_Meterage_Old & " AND `dt_movimento` = '" & Set_Date_MySql(Dt_Moviment, True) & "';"

            Sql &= "END;"

            Adodb_Connection.Execute(Sql)

        Catch ex As Exception

            ' As in the other pending subs, the error is only shown. Nothing is rolled back, and
            ' the caller gets no result.
            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else

                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

        End Try

    End Sub


#End Region

End Module
