' Reads one reactive compensator record from a database view and writes its fields into named
' controls on a form. It also sets a measurement set's situation across four related tables inside
' one transaction, and schedules a one-shot MySQL event that runs a stored procedure on the
' server. All three routines share Adodb_Connection, the Integracao.BD_Falcon schema name and the
' Clas_Objetos table names. Errors are shown in a MessageBox, using the last ADODB connection
' error when one exists and the exception or Err text otherwise.
Imports ADODB
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports System.Windows.Forms

Partial Public Module Mod_Query

    ''' <summary>
    ''' An Id of zero or less exits before any query, so the form is left untouched. Each control
    ''' name is the base name plus "_" and the alias when the trimmed alias is non-empty. For
    ''' example, Alias_Value "A" targets "Txt_Nr_Serie_A", while "" or "  " targets "Txt_Nr_Serie".
    ''' The normal path also falls into Trata_Erro, where Err.Number is 0, so no message appears.
    ''' </summary>
    Public Sub Set_Dmv_Eq_Compensator_Reactive(ByVal Form_Owner As Form, ByVal Id As Double, Optional ByVal Alias_Value As String = "")
        '
        On Error GoTo Trata_Erro
        '
        Dim Rst As New ADODB.Recordset
        '
        Dim Txt_Nr_Serie As String = String.Empty
        ' The zero and empty defaults double as "not found" markers: a missing row or NULL column
        ' keeps them, and the writes below skip such fields.
        Dim Id_Tipo_Compensador_Reativo As Double = 0
        Dim Sg_Compensador_Reativo As String = String.Empty
        Dim Ds_Compensador_Reativo As String = String.Empty
        Dim Id_Tipo_Potencia_Aparente As Double = 0
        Dim Vl_Tipo_Potencia_Aparente As Double = 0
        Dim Ds_Tipo_Potencia_Aparente As String = String.Empty
        Dim Id_Tipo_Capacidade_Elo_Fusivel As Double = 0
        ' This value is kept as a String, unlike the Double apparent power value, and is later
        ' written with the string setter.
        Dim Vl_Tipo_Capacidade_Elo_Fusivel As String = String.Empty
        Dim Ds_Tipo_Capacidade_Elo_Fusivel As String = String.Empty
        Dim Id_Material_Almox As Double = 0
        Dim Ds_Material_Almox As String = String.Empty
        '
        Dim Query As String = String.Empty
        '
        If Id <= 0 Then Exit Sub
        '
        Query = "SELECT `id`, `nr_serie`" & vbCrLf &
                ", `id_tipo_compensador_reativo`, `sg_tipo_compensador_reativo`, `ds_tipo_compensador_reativo`" & vbCrLf &
                ", `id_tipo_potencia_aparente`, `vl_tipo_potencia_aparente`, `ds_tipo_potencia_aparente`" & vbCrLf &
                ", `id_tipo_capacidade_elo_fusivel`, `vl_tipo_capacidade_elo_fusivel`, `ds_tipo_capacidade_elo_fusivel`" & vbCrLf &
                ", `id_material_almox`, `ds_material_almox`" & vbCrLf &
                "FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Eq_Compensador_Reativo.Replace("`", "") & "` " & vbCrLf &
                "WHERE `id` = " & Id
        '
        If Query_Consult(Query, Rst, True, True) Then
            ' If the recordset is not open or has no rows, every local keeps its default and no
            ' control is written.
            With Rst
                If .State = ObjectStateEnum.adStateOpen Then
                    If .RecordCount > 0 Then
                        '
                        Txt_Nr_Serie = IIf(IsDBNull(.Fields("nr_serie").Value), "", .Fields("nr_serie").Value)
                        ' IIf evaluates both branches, so Value is read even when it is DBNull;
                        ' only the returned choice maps DBNull to 0 or "".
                        Id_Tipo_Compensador_Reativo = IIf(IsDBNull(.Fields("id_tipo_compensador_reativo").Value), 0, .Fields("id_tipo_compensador_reativo").Value)
                        Sg_Compensador_Reativo = IIf(IsDBNull(.Fields("sg_tipo_compensador_reativo").Value), "", .Fields("sg_tipo_compensador_reativo").Value)
                        Ds_Compensador_Reativo = IIf(IsDBNull(.Fields("ds_tipo_compensador_reativo").Value), "", .Fields("ds_tipo_compensador_reativo").Value)
                        Id_Tipo_Potencia_Aparente = IIf(IsDBNull(.Fields("id_tipo_potencia_aparente").Value), 0, .Fields("id_tipo_potencia_aparente").Value)
                        Vl_Tipo_Potencia_Aparente = IIf(IsDBNull(.Fields("vl_tipo_potencia_aparente").Value), 0, .Fields("vl_tipo_potencia_aparente").Value)
                        Ds_Tipo_Potencia_Aparente = IIf(IsDBNull(.Fields("ds_tipo_potencia_aparente").Value), "", .Fields("ds_tipo_potencia_aparente").Value)
                        Id_Tipo_Capacidade_Elo_Fusivel = IIf(IsDBNull(.Fields("id_tipo_capacidade_elo_fusivel").Value), 0, .Fields("id_tipo_capacidade_elo_fusivel").Value)
                        Vl_Tipo_Capacidade_Elo_Fusivel = IIf(IsDBNull(.Fields("vl_tipo_capacidade_elo_fusivel").Value), "", .Fields("vl_tipo_capacidade_elo_fusivel").Value)
                        Ds_Tipo_Capacidade_Elo_Fusivel = IIf(IsDBNull(.Fields("ds_tipo_capacidade_elo_fusivel").Value), "", .Fields("ds_tipo_capacidade_elo_fusivel").Value)
                        Id_Material_Almox = IIf(IsDBNull(.Fields("id_material_almox").Value), 0, .Fields("id_material_almox").Value)
                        Ds_Material_Almox = IIf(IsDBNull(.Fields("ds_material_almox").Value), "", .Fields("ds_material_almox").Value)
                        '
                    End If
                    '
                    .Close()
                    '
                End If
            End With
        End If
        ' Every call below passes Form_Owner explicitly; nothing inside this With block uses its
        ' implicit member access.
        With Form_Owner
            ' In VB, True converts to -1, so negating gives 1 and the test passes exactly when the
            ' trimmed serial is non-empty; an empty serial gives -(False) = 0.
            If -(Txt_Nr_Serie.Trim.Length > 0) > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Nr_Serie" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Txt_Nr_Serie)
            ' The id, sigla and description of each type are gated together on the id. A row whose
            ' type id is 0 or NULL therefore leaves all three controls unchanged, even if a sigla
            ' or description came back.
            If Id_Tipo_Compensador_Reativo > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Compensador_Reativo" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Compensador_Reativo)
            If Id_Tipo_Compensador_Reativo > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Compensador_Reativo" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Compensador_Reativo)
            If Id_Tipo_Compensador_Reativo > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Compensador_Reativo" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Compensador_Reativo)
            If Id_Tipo_Potencia_Aparente > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Potencia_Aparente)
            ' The apparent power value goes through the decimal setter, while its id and
            ' description use the id and string setters.
            If Id_Tipo_Potencia_Aparente > 0 Then Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Tipo_Potencia_Aparente)
            If Id_Tipo_Potencia_Aparente > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Tipo_Potencia_Aparente)
            If Id_Tipo_Capacidade_Elo_Fusivel > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Capacidade_Elo_Fusivel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Capacidade_Elo_Fusivel)
            If Id_Tipo_Capacidade_Elo_Fusivel > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Vl_Tipo_Capacidade_Elo_Fusivel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Tipo_Capacidade_Elo_Fusivel)
            If Id_Tipo_Capacidade_Elo_Fusivel > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_capacidade_elo_fusivel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Tipo_Capacidade_Elo_Fusivel)
            ' The warehouse material id and description are written only when the id is positive.
            If Id_Material_Almox > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Material_Almox)
            If Id_Material_Almox > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Material_Almox)
        End With
        '
Trata_Erro:
        '
        If Err.Number <> 0 Then
            '
            If Adodb_Connection.Errors.Count > 0 Then
                ' The provider's latest message, the last entry in the connection's Errors
                ' collection, is preferred over Err.Description.
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & Err.Description, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            '
        End If
        '
        Rst = Nothing
        '
    End Sub

    ''' <summary>
    ''' The sigla and descricao for Id_Situation are looked up first; one multi-table UPDATE then
    ''' copies them into the main table (t1) and sets dates in t3 and t4. The tables are joined by
    ''' equal id. Because the WHERE clause is an inner join, the statement changes no rows if any of
    ''' the four tables lacks that id, yet it still commits and returns True. Date_Value defaults to
    ''' the Date minimum, midnight on 1/1/0001.
    ''' </summary>
    Public Function Upd_Conjunct_Meterage_Situation(ByVal Id_Conjunct_Meterage As Long, ByVal Id_Situation As Long, Optional ByVal Date_Value As Date = #12:00:00 AM#, Optional ByVal Id_Un_Consumidor As Double = 0) As Boolean
        '
        Dim Query As String = String.Empty
        '
        Dim Sg_Situation As String = String.Empty
        ' The descricao value is filled from the situation table and written into t1 alongside the
        ' sigla.
        Dim Ds_Situation As String = String.Empty
        '
        Try
            '
            Sg_Situation = Mod_Hand.Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Situacao_Conjunto_Medicao, "`id` = " & Id_Situation, "", Integracao.BD_Falcon, False, False)
            ' Both lookups run before START TRANSACTION, so they are not part of the transaction
            ' that the UPDATE uses.
            Ds_Situation = Mod_Hand.Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Situacao_Conjunto_Medicao, "`id` = " & Id_Situation, "", Integracao.BD_Falcon, False, False)
            '
            Adodb_Connection.Execute("START TRANSACTION")
            '
            Query = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Conjunto_Medicao.Replace("`", "") & "` `t1`, `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Conjunto_Medicao.Replace("`", "") & "_del` `t2`, `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Conjunto_Medicao.Replace("`", "") & "_dlo` `t3`, `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Conjunto_Medicao.Replace("`", "") & "_pat` `t4` SET " & " `t1`.`id_situacao_conjunto_medicao` = " & Id_Situation & ", `t1`.`sg_situacao_conjunto_medicao` = '" & Set_String_MySql(Sg_Situation, True) & "', `t1`.`ds_situacao_conjunto_medicao` = '" & Set_String_MySql(Ds_Situation, True) & "'"
            '
            Select Case Id_Situation
                ' For "installed", the installation, movement and immobilization dates are all set
                ' to Date_Value.
                Case Mod_Business_Rules.Id_Conjunct_Meterage_Situation_Installed
                    Query &= ", `t3`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, False) & "', `t3`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "', `t4`.`dt_imobilizacao` = '" & Set_Date_MySql(Date_Value, False) & "'"
                ' For "retired", the retired and movement dates in t3 and the deactivation date in
                ' t4 are set.
                Case Mod_Business_Rules.Id_Conjunct_Meterage_Situation_Retired
                    Query &= ", `t3`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "', `t3`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "', `t4`.`dt_desativacao` = '" & Set_Date_MySql(Date_Value, False) & "'"
                ' "Deactive" writes the same three columns as "retired". Any other situation id
                ' changes only the three situation columns in t1.
                Case Mod_Business_Rules.Id_Conjunct_Meterage_Situation_Deactive
                    Query &= ", `t3`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "', `t3`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "', `t4`.`dt_desativacao` = '" & Set_Date_MySql(Date_Value, False) & "'"
            End Select
            '
            Query &= Set_User_Table_Name("", "`t1`") & vbCrLf &
                     Set_User_Table_Name("", "`t2`") & vbCrLf &
                     Set_User_Table_Name("", "`t3`") & vbCrLf &
                     " WHERE `t2`.`id` = `t1`.`id`" &
                     "   AND `t3`.`id` = `t1`.`id`" &
                     "   AND `t4`.`id` = `t1`.`id`" &
                     "   AND `t1`.`id` = " & Id_Conjunct_Meterage
            '
            Adodb_Connection.Execute(Query)
            '
            Adodb_Connection.Execute("COMMIT")
            '
            Upd_Conjunct_Meterage_Situation = True
            '
        Catch ex As Exception
            '
            If Adodb_Connection.Errors.Count > 0 Then
                ' When ADODB recorded provider errors, the last one is shown.
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                '
                Adodb_Connection.Execute("ROLLBACK")
                '
            Else
                ' Without provider errors, the .NET exception text is shown instead.
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' ROLLBACK is also sent when the failure happened before START TRANSACTION, for
                ' example in a lookup.
                Adodb_Connection.Execute("ROLLBACK")
            End If
            '
            Upd_Conjunct_Meterage_Situation = False
            '
        End Try
        '
    End Function

    ''' <summary>
    ''' Creates a MySQL EVENT that fires once, 2 seconds after creation, and calls the stored
    ''' procedure upd_conjunto_medicao_tipo_instalacao on the server, so this Sub returns without
    ''' waiting for it. The event name is job_tup_, then the lowercased table name, then Now
    ''' formatted as yyyyMMddHHmmss, then the user id. Two calls by the same user within one second
    ''' therefore produce the same name and the second CREATE fails. By MySQL default, a one-shot
    ''' event is dropped after it runs.
    ''' </summary>
    Public Sub Create_Job_Upd_Conjunct_Meterage()
        '
        Dim Query As String = String.Empty
        '
        Try
            '
            Query = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" & Clas_Objetos.CO_Table_Conjunto_Medicao.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & Usuario.Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbCrLf &
                    "DO BEGIN " & vbCrLf &
                    "  CALL upd_conjunto_medicao_tipo_instalacao;" & vbCrLf &
                    "END;"
            '
            Adodb_Connection.Execute(Query)
            '
        Catch ex As Exception
            ' Failure is only reported on screen; as a Sub, it gives the caller no result to test.
            MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '
    End Sub

End Module
