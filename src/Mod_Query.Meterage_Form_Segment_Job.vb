' Reads and writes consumer-unit meter data and medium-voltage segment data in MySQL through the
' shared ADODB connection, building each statement as a string. The consumer-unit update looks up
' the meter's code and description first and then writes all three values into the companion
' `_dlo` table. The meter-details routine reads one row from the meter view and copies its type,
' measured quantity, phase/pole type and stock material into named form controls. The segment code
' builds a three-table situation update string and schedules a one-shot server event that calls a
' stored procedure. The public methods report failures in a message box, preferring the last ADODB
' provider error over the .NET exception message.
Imports ADODB
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Head
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

#Region "Un Consumidor"

#Region "Atualizar Medidor"

    ''' <summary>
    ''' Returns True as soon as the UPDATE runs without an exception and False after showing the
    ''' error. The affected row count is not checked, so an unknown consumer id still returns True.
    ''' </summary>
    Public Function Upd_Un_Consumer_Eq_Meterage(ByVal Id_Meterage As Double, ByVal Id_Un_Consumer As Double) As Boolean

        Dim Sg_Eq_Medidor As String = String.Empty
        Dim Ds_Eq_Medidor As String = String.Empty
        Dim SQLD As String = String.Empty

        Try

            ' Code and description come from two separate lookups on the meter table by id. Their
            ' results go through Set_String_MySql_Id together with the id, so an id of 0 reaches
            ' that helper unchanged.
            Sg_Eq_Medidor = Get_Value_Field_Table("`sigla`", CO_Table_Eq_Medidor, "`id` = " & CStr(Id_Meterage), "", Integracao.BD_Falcon, False, False)

            Ds_Eq_Medidor = Get_Value_Field_Table("`descricao`", CO_Table_Eq_Medidor, "`id` = " & CStr(Id_Meterage), "", Integracao.BD_Falcon, False, False)

            ' Multi-table UPDATE: `t1` is the consumer-unit table, used only to pick the row, and
            ' `t2` is its `_dlo` table, the one actually changed; they are joined on equal id.
            ' Backticks are stripped from the database and table names before they are wrapped
            ' again. Example: Id_Meterage 12 gives "`t2`.`id_eq_medidor` = 12", while 0 or a
            ' negative id gives "= NULL". Whatever Set_User_Table_Name returns for each alias
            ' lands between the SET list and WHERE, so it must be valid SQL at that spot.
            SQLD = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Consumidor.Replace("`", "") & "` `t1`, " & vbNewLine &
            "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Consumidor.Replace("`", "") & "_dlo` `t2` SET" & vbNewLine &
            "  `t2`.`id_eq_medidor` = " & IIf(Id_Meterage > 0, Id_Meterage, "NULL") & vbNewLine &
            ", `t2`.`sg_eq_medidor` = " & Set_String_MySql_Id(Id_Meterage, Sg_Eq_Medidor, True) & vbNewLine &
            ", `t2`.`ds_eq_medidor` = " & Set_String_MySql_Id(Id_Meterage, Ds_Eq_Medidor, True) & vbNewLine &
            Set_User_Table_Name("", "`t1`") & vbNewLine &
            Set_User_Table_Name("", "`t2`") & vbNewLine &
            " WHERE `t2`.`id` = `t1`.`id`" & vbNewLine &
            "   AND `t1`.`id` =" & Id_Un_Consumer

            Adodb_Connection.Execute(SQLD)

            Return True

        Catch ex As Exception

            ' The provider's Errors collection holds the more specific database message, so its
            ' last entry is shown when present; otherwise the exception text is shown.
            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors.Item(Adodb_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Return False

        End Try

    End Function

#End Region

#Region "Informações do Medidor"

    ''' <summary>
    ''' Does nothing when Id is 0 or less. Otherwise it fills form controls whose names are a fixed
    ''' base plus "_" and Alias_Value when the alias is not blank. The alias is trimmed only for
    ''' that test and is appended untrimmed, so " A " produces "Txt_Id_Tipo_Eq_Medidor_ A ".
    ''' </summary>
    Public Sub Set_Dmv_Eq_Meterage(ByVal Form_Owner As Form, ByVal Id As Double, Optional ByVal Alias_Value As String = "")

        Dim Id_Eq_Meterage_Type As Double = 0
        Dim SG_Eq_Meterage_Type As String = String.Empty
        Dim DS_Eq_Meterage_Type As String = String.Empty
        Dim Id_Eq_Big_Measured_Meterage As Double = 0
        Dim SG_Eq_Big_Measured_Meterage As String = String.Empty
        Dim DS_Eq_Big_Measured_Meterage As String = String.Empty
        Dim Id_Segment_Poles_Type As Double = 0
        Dim SG_Segment_Poles_Type As String = String.Empty
        Dim DS_Segment_Poles_Type As String = String.Empty
        Dim Id_Inputs_Material As Double = 0
        Dim DS_Inputs_Material As String = String.Empty

        Dim SQLS As String = String.Empty
        Dim RS_Data As New Recordset

        Try

            If Id > 0 Then

                SQLS = "SELECT `id`" & vbNewLine &
               ", `id_tipo_eq_medidor`, `sg_tipo_eq_medidor`, `ds_tipo_eq_medidor`" & vbNewLine &
               ", `id_grandeza_medida_eq_medidor`, `sg_grandeza_medida_eq_medidor`, `ds_grandeza_medida_eq_medidor`" & vbNewLine &
               ", `id_tipo_fases_polos`, `sg_tipo_fases_polos`, `ds_tipo_fases_polos`" & vbNewLine &
               ", `id_material_almox`, `ds_material_almox`" & vbNewLine &
               "FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_View_Eq_Medidor.Replace("`", "") & "` " & vbNewLine &
               "WHERE `id` = " & CStr(Id)

                ' If the query fails or returns no row, every local keeps its 0 or empty default,
                ' so no control is written below.
                If Query_Consult(SQLS, RS_Data, True, True) Then

                    With RS_Data

                        If .State = ADODB.ObjectStateEnum.adStateOpen Then

                            ' Only the current (first) row is read; the WHERE on id should yield
                            ' at most one. A RecordCount of -1, which ADODB reports when it cannot
                            ' count rows, also skips the read.
                            If .RecordCount > 0 Then

                                ' Null columns become 0 for ids and an empty string for texts, so
                                ' a null id later counts as absent.
                                Id_Eq_Meterage_Type = IIf(IsDBNull(.Fields("id_tipo_eq_medidor").Value), 0, .Fields("id_tipo_eq_medidor").Value)
                                SG_Eq_Meterage_Type = IIf(IsDBNull(.Fields("sg_tipo_eq_medidor").Value), "", .Fields("sg_tipo_eq_medidor").Value)
                                DS_Eq_Meterage_Type = IIf(IsDBNull(.Fields("ds_tipo_eq_medidor").Value), "", .Fields("ds_tipo_eq_medidor").Value)
                                Id_Eq_Big_Measured_Meterage = IIf(IsDBNull(.Fields("id_grandeza_medida_eq_medidor").Value), 0, .Fields("id_grandeza_medida_eq_medidor").Value)
                                SG_Eq_Big_Measured_Meterage = IIf(IsDBNull(.Fields("sg_grandeza_medida_eq_medidor").Value), "", .Fields("sg_grandeza_medida_eq_medidor").Value)
                                DS_Eq_Big_Measured_Meterage = IIf(IsDBNull(.Fields("ds_grandeza_medida_eq_medidor").Value), "", .Fields("ds_grandeza_medida_eq_medidor").Value)
                                Id_Segment_Poles_Type = IIf(IsDBNull(.Fields("id_tipo_fases_polos").Value), 0, .Fields("id_tipo_fases_polos").Value)
                                SG_Segment_Poles_Type = IIf(IsDBNull(.Fields("sg_tipo_fases_polos").Value), "", .Fields("sg_tipo_fases_polos").Value)
                                DS_Segment_Poles_Type = IIf(IsDBNull(.Fields("ds_tipo_fases_polos").Value), "", .Fields("ds_tipo_fases_polos").Value)
                                Id_Inputs_Material = IIf(IsDBNull(.Fields("id_material_almox").Value), 0, .Fields("id_material_almox").Value)
                                DS_Inputs_Material = IIf(IsDBNull(.Fields("ds_material_almox").Value), "", .Fields("ds_material_almox").Value)

                            End If

                            ' The recordset is closed only inside the open-state check; the
                            ' Finally block just drops the reference.
                            .Close()

                        End If

                    End With

                End If

                ' Each group of id, code and description controls is written only when that
                ' group's id is positive. A missing or zero id leaves the controls' current
                ' contents untouched rather than clearing them.
                If Id_Eq_Meterage_Type > 0 Then
                    Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Eq_Medidor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Eq_Meterage_Type)
                End If
                If Id_Eq_Meterage_Type > 0 Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Eq_Medidor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), SG_Eq_Meterage_Type)
                End If
                If Id_Eq_Meterage_Type > 0 Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Eq_Medidor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), DS_Eq_Meterage_Type)
                End If
                If Id_Eq_Big_Measured_Meterage > 0 Then
                    Set_Value_Field_Id(Form_Owner, "Txt_Id_Grandeza_Medida_Eq_Medidor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Eq_Big_Measured_Meterage)
                End If
                If Id_Eq_Big_Measured_Meterage > 0 Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Grandeza_Medida_Eq_Medidor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), SG_Eq_Big_Measured_Meterage)
                End If
                If Id_Eq_Big_Measured_Meterage > 0 Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Grandeza_Medida_Eq_Medidor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), DS_Eq_Big_Measured_Meterage)
                End If
                If Id_Segment_Poles_Type > 0 Then
                    Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fases_Polos" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Segment_Poles_Type)
                End If
                If Id_Segment_Poles_Type > 0 Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Fases_Polos" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), SG_Segment_Poles_Type)
                End If
                If Id_Segment_Poles_Type > 0 Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Fases_Polos" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), DS_Segment_Poles_Type)
                End If
                If Id_Inputs_Material > 0 Then
                    Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Inputs_Material)
                End If
                If Id_Inputs_Material > 0 Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), DS_Inputs_Material)
                End If

            End If

        Catch ex As Exception

            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors.Item(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Finally

            RS_Data = Nothing

        End Try

    End Sub

#End Region

#Region "Criar Job - Atualizar a Situação no Segmento Redes Trifásicas"

    ''' <summary>
    ''' Has no declared return type, so it returns Object holding the SQL text, or an empty string
    ''' if any step throws; callers must check for empty. Date_Value defaults to Nothing, which for
    ''' Date is its minimum value, and it is used only for the installed and retired situations.
    ''' </summary>
    Private Function Get_Query_Job_Upd_Segment_Medium_Voltage(ByVal Id_Segment_Medium_Voltage As Double, ByVal Id_Situation As Long, Optional ByVal Date_Value As Date = Nothing)

        Dim SQLI As String = String.Empty
        Dim Sg_Situacao As String = String.Empty
        Dim Ds_Situacao As String = String.Empty

        Try

            ' The situation code and description are looked up by id before the statement is
            ' built, one query each.
            Sg_Situacao = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Segmento_Media_Tensao, "`id` = " & CStr(Id_Situation), "", Integracao.BD_Falcon, False, False)

            Ds_Situacao = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Segmento_Media_Tensao, "`id` = " & CStr(Id_Situation), "", Integracao.BD_Falcon, False, False)

            ' Updates the segment table (`t1`) together with its `_dlo` (`t2`) and `_pat` (`t3`)
            ' tables in one statement; the situation id, code and description are set on `t1`. A
            ' situation id of 0 or less writes NULL as the id.
            SQLI = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` `t1`, " & vbNewLine &
                                                                    Space(7) & "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` `t2`, " & vbNewLine &
                                                                    Space(7) & "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_pat` `t3` SET " & vbNewLine &
                                                                    "  `t1`.`id_situacao_segmento_media_tensao` = " & IIf(Id_Situation > 0, Id_Situation, "NULL") & vbNewLine &
                                                                    ", `t1`.`sg_situacao_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Situation, Sg_Situacao, True) & vbNewLine &
                                                                    ", `t1`.`ds_situacao_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Situation, Ds_Situacao, True) & vbNewLine

            ' An installed situation stamps the same date as installation date on `t1` and
            ' immobilisation date on `t3`. A retired situation stamps it as removal date on `t1`
            ' and deactivation date on `t3`. Any other situation changes no date column.
            Select Case Id_Situation

                Case Id_Segment_Medium_Voltage_Situation_Installed
                    SQLI = SQLI & ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbNewLine &
                        ", `t3`.`dt_imobilizacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbNewLine

                Case Id_Segment_Medium_Voltage_Situation_Retired
                    SQLI = SQLI & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbNewLine &
                        ", `t3`.`dt_desativacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbNewLine

            End Select

            ' `t2` and `t3` are joined to `t1` by id, so a segment that lacks either companion row
            ' is not updated at all. The string ends with a semicolon, unlike the consumer-unit
            ' update.
            SQLI = SQLI &
                    Set_User_Table_Name("", "`t1`") & vbNewLine &
                    Set_User_Table_Name("", "`t2`") & vbNewLine &
                    " WHERE `t2`.`id` = `t1`.`id`" & vbNewLine &
                    "   AND `t3`.`id` = `t1`.`id`" & vbNewLine &
                    "   AND `t1`.`id` = " & CStr(Id_Segment_Medium_Voltage) & ";"

            Return SQLI

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Creates a one-shot MySQL event that fires two seconds after creation and calls the stored
    ''' procedure on the server. The call finishes before the procedure runs, so errors inside the
    ''' procedure are never seen here.
    ''' </summary>
    Public Sub Create_Job_Segment_Medium_Voltage(Optional ByVal Id As Double = 0, Optional ByVal Alias_Execute As String = "")

        Dim SQL As String = String.Empty

        Try

            ' Event name is "job_tup_", the lowercased table name, the current time as
            ' yyyyMMddHHmmss, the user id and an optional "_alias". For user 7 with alias "X",
            ' that gives job_tup_<table>_<timestamp>_7_X. Two calls by the same user with the same
            ' alias in the same second produce the same name, and MySQL rejects the second CREATE.
            ' An Id above 0 is passed as the procedure's single argument; otherwise the CALL has
            ' no argument list. The event's definer is MySql_User_Name at any host ('%').
            SQL = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" & CO_Table_Segmento_Media_Tensao.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & CStr(Usuario.Id) & IIf(Alias_Execute.Trim.Length > 0, "_" & Alias_Execute.Replace("`", ""), "") & "`" & " ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine &
            "DO BEGIN " & vbNewLine &
            "  CALL upd_segment_medium_voltage_nickname_mod_01" & IIf(Id > 0, "(" & CStr(Id) & ")", "") & ";" & vbNewLine &
            "END;"

            ' Any error here is shown to the user, so a job that was not created does not pass
            ' unnoticed.
            Adodb_Connection.Execute(SQL)

        Catch ex As Exception

            ' Uses the same error reporting as the other public methods; nothing is returned, so
            ' callers cannot tell whether the event was created.
            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors.Item(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End Try

    End Sub

#End Region

#End Region

End Module
