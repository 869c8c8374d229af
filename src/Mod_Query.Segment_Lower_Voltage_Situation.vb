Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Windows.Forms
Imports Falcon_Sup

Partial Public Module Mod_Query

    ''' <summary>
    ''' Builds the same three-table UPDATE that Upd_Segment_Lower_Voltage_Situation runs, but
    ''' returns it as text instead of executing it. The text has no Reverse branch and ends with a
    ''' semicolon. The result is typed Object but always holds a String: either the statement or
    ''' String.Empty.
    ''' </summary>
    Private Function Get_Query_Job_Upd_Segment_Lower_Voltage(Id_Segment_Lower_Voltage As Double,
                                                            Id_Situation As Long,
                                                            Optional Date_Value As DateTime = Nothing) As Object

        ' Collects the statement piece by piece. It is returned only when every lookup and
        ' concatenation succeeds.
        Dim _Sql As String = String.Empty
        Dim __Sg_Situation As String = String.Empty
        Dim __Ds_Situation As String = String.Empty

        ' A failure in either lookup or in any formatting helper lands in the Catch below, so a
        ' partly built statement is never returned.
        Try

            ' The sigla and description are looked up separately from the id and are written into
            ' the segment row next to it.
            __Sg_Situation = Falcon_Sup.Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                                       Clas_Objetos.CO_Table_Situacao_Segmento_Baixa_Tensao,
                                                                       "`id` = " & Id_Situation,
                                                                       "",
                                                                       Falcon_Sup.Clas_Main.Integracao.BD_Falcon,
                                                                       False,
                                                                       False)

            ' Uses the same filter as the sigla lookup, so each call makes two separate reads of
            ' the situation table for one id.
            __Ds_Situation = Falcon_Sup.Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                                       Clas_Objetos.CO_Table_Situacao_Segmento_Baixa_Tensao,
                                                                       "`id` = " & Id_Situation,
                                                                       "",
                                                                       Falcon_Sup.Clas_Main.Integracao.BD_Falcon,
                                                                       False,
                                                                       False)

            ' This is a three-table UPDATE joined on the same id. If the `_dlo` or `_pat` table
            ' has no row for this segment, MySQL updates nothing, not even `t1`. Callers must not
            ' assume a partial write.
            _Sql = "UPDATE `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "` `t1`, " & vbCrLf &
                   Space(7) & "`" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "_dlo` `t2`, " & vbCrLf &
                   Space(7) & "`" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "_pat` `t3` SET " & vbCrLf &
                   "  `t1`.`id_situacao_segmento_baixa_tensao` = " & IIf(Id_Situation > 0,
                                                                         Id_Situation,
                                                                         "NULL") & vbCrLf &
                   ", `t1`.`sg_situacao_segmento_baixa_tensao` = " & Falcon_Sup.Clas_Main.Set_String_MySql_Id(Id_Situation,
                                                                                                             __Sg_Situation,
                                                                                                             True) & vbCrLf &
                   ", `t1`.`ds_situacao_segmento_baixa_tensao` = " & Falcon_Sup.Clas_Main.Set_String_MySql_Id(Id_Situation,
                                                                                                             __Ds_Situation,
                                                                                                             True) & vbCrLf

            ' Situations other than installed and retired add no date columns. Because there is no
            ' Reverse branch here, reinstalling through this text keeps any earlier retirement
            ' dates.
            Select Case Id_Situation

                Case Mod_Business_Rules.Id_Segment_Lower_Voltage_Situation_Installed
                    ' Both columns receive the same formatted Date_Value. When Date_Value is
                    ' omitted it is the DateTime default (Nothing), and that value is what gets
                    ' formatted.
                    _Sql &= ", `t1`.`dt_instalacao` = '" & Falcon_Sup.Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                            ", `t3`.`dt_imobilizacao` = '" & Falcon_Sup.Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

                Case Mod_Business_Rules.Id_Segment_Lower_Voltage_Situation_Retired
                    ' The retirement date goes to `t1`.`dt_retirado` and the deactivation date in
                    ' `_pat` (`t3`), again from the single Date_Value.
                    _Sql &= ", `t1`.`dt_retirado` = '" & Falcon_Sup.Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                            ", `t3`.`dt_desativacao` = '" & Falcon_Sup.Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

            End Select

            ' The WHERE clause ties `t2` and `t3` to `t1` by id and then narrows to one segment.
            ' The Double id is concatenated with default formatting, so 4521 becomes "4521".
            _Sql &= Falcon_Sup.Mod_Head.Set_User_Table_Name("", "`t1`") & vbCrLf &
                    Falcon_Sup.Mod_Head.Set_User_Table_Name("", "`t2`") & vbCrLf &
                    " WHERE `t2`.`id` = `t1`.`id`" & vbCrLf &
                    "   AND `t3`.`id` = `t1`.`id`" & vbCrLf &
                    "   AND `t1`.`id` = " & Id_Segment_Lower_Voltage & ";"

            ' The trailing semicolon is kept so the text can stand as one statement among others.
            ' The direct version in Upd_Segment_Lower_Voltage_Situation omits it.
            Get_Query_Job_Upd_Segment_Lower_Voltage = _Sql

        Catch ex As Exception

            ' An empty string means the query could not be built. Callers must check for it before
            ' use.
            Get_Query_Job_Upd_Segment_Lower_Voltage = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Schedules a one-shot MySQL event that fires 2 seconds after it is created and calls
    ''' upd_segment_lower_voltage_nickname_mod_01. When Id is above 0 it is passed as the single
    ''' argument, so Id 4521 gives "CALL upd_segment_lower_voltage_nickname_mod_01(4521);". When Id
    ''' is omitted it defaults to 0, and the procedure is called with no argument list. Errors are
    ''' shown here and not raised, so the caller cannot tell whether the event was created.
    ''' </summary>
    Public Sub Create_Job_Segment_Lower_Voltage(Optional Id As Double = Nothing,
                                                Optional ByVal Alias_Execute As String = "")

        Dim Sql As String = String.Empty

        ' Building the event name and executing it both sit inside this Try, so any failure ends
        ' in the message below.
        Try

            ' The event name is made unique by the current second, the user id and the optional
            ' alias. If the same user creates two jobs with the same alias within one second, the
            ' second CREATE EVENT fails. That failure is shown below.
            Sql = "CREATE DEFINER=`" & Falcon_Sup.Clas_MySQL.MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & Falcon_Sup.Clas_Main.Usuario.Id & IIf(Alias_Execute.Trim.Length > 0, "_" & Alias_Execute.Replace("`", ""), "") & "`" &
                  " ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbCrLf &
                  "DO BEGIN " & vbCrLf &
                  "  CALL upd_segment_lower_voltage_nickname_mod_01" & IIf(Id > 0, "(" & Id & ")", "") & ";" & vbCrLf &
                  "END;"

            ' Any failure, including a name clash, is shown to the user.
            Falcon_Sup.Clas_MySQL.Adodb_Connection.Execute(Sql)

        Catch ex As Exception

            ' The sub returns normally after the message, so code after the call continues as
            ' though the job had been scheduled.
            MessageBox.Show("Erro: " & ex.Message, Falcon_Sup.Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the situation UPDATE immediately. It returns True whenever Execute does not throw,
    ''' whatever the number of rows changed. It returns False on any exception, including a failed
    ''' sigla or description lookup. Reverse only has an effect when Id_Situation is the installed
    ''' situation.
    ''' </summary>
    Public Function Upd_Segment_Lower_Voltage_Situation(Id_Segment_Lower_Voltage As Double,
                                                        Id_Situation As Long,
                                                        Optional Date_Value As DateTime = Nothing,
                                                        Optional Reverse As Boolean = False) As Boolean

        Dim _Sql As String = String.Empty
        Dim __Sg_Situation As String = String.Empty
        Dim __Ds_Situation As String = String.Empty

        ' Everything from the two lookups to Execute is covered, so no exception leaves this
        ' function.
        Try

            ' The sigla and description are read once per call, before the statement is built. A
            ' situation id with no row still lets the UPDATE run, using whatever the lookup
            ' returned.
            __Sg_Situation = Falcon_Sup.Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                                       Clas_Objetos.CO_Table_Situacao_Segmento_Baixa_Tensao,
                                                                       "`id` = " & Id_Situation,
                                                                       "",
                                                                       Falcon_Sup.Clas_Main.Integracao.BD_Falcon,
                                                                       False,
                                                                       False)

            __Ds_Situation = Falcon_Sup.Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                                       Clas_Objetos.CO_Table_Situacao_Segmento_Baixa_Tensao,
                                                                       "`id` = " & Id_Situation,
                                                                       "",
                                                                       Falcon_Sup.Clas_Main.Integracao.BD_Falcon,
                                                                       False,
                                                                       False)

            ' This is a three-table UPDATE joined on the same id. If the `_dlo` or `_pat` row is
            ' missing for this segment, no table is updated, not even `t1`. Execute still
            ' succeeds, so the function returns True without any change.
            _Sql = "UPDATE `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "` `t1`, " & vbCrLf &
                   Space(7) & "`" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "_dlo` `t2`, " & vbCrLf &
                   Space(7) & "`" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "_pat` `t3` SET " & vbCrLf &
                   "  `t1`.`id_situacao_segmento_baixa_tensao` = " & IIf(Id_Situation > 0,
                                                                         Id_Situation,
                                                                         "NULL") & vbCrLf &
                   ", `t1`.`sg_situacao_segmento_baixa_tensao` = " & Falcon_Sup.Clas_Main.Set_String_MySql_Id(Id_Situation,
                                                                                                             __Sg_Situation,
                                                                                                             True) & vbCrLf &
                   ", `t1`.`ds_situacao_segmento_baixa_tensao` = " & Falcon_Sup.Clas_Main.Set_String_MySql_Id(Id_Situation,
                                                                                                             __Ds_Situation,
                                                                                                             True) & vbCrLf

            ' Only the installed and retired situations touch date columns. Any other situation
            ' changes just the id, sigla and description.
            Select Case Id_Situation

                ' The installed branch is the only place where Reverse is checked.
                Case Mod_Business_Rules.Id_Segment_Lower_Voltage_Situation_Installed

                    ' The installation date and the immobilisation date in `_pat` are set to the
                    ' same value.
                    _Sql &= ", `t1`.`dt_instalacao` = '" & Falcon_Sup.Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                            ", `t3`.`dt_imobilizacao` = '" & Falcon_Sup.Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

                    ' Reinstalling a retired segment resets its retirement dates to the 1900-01-01
                    ' placeholder. `t1` gets a date-only literal and `t3` gets a datetime literal,
                    ' matching the two column types.
                    If Reverse Then
                        _Sql &= ", `t1`.`dt_retirado` = '1900-01-01'" & vbCrLf &
                                ", `t3`.`dt_desativacao` = '1900-01-01 00:00:00'" & vbCrLf
                    End If

                ' Reverse is ignored here. A retirement always writes the new date to both
                ' retirement columns.
                Case Mod_Business_Rules.Id_Segment_Lower_Voltage_Situation_Retired
                    _Sql &= ", `t1`.`dt_retirado` = '" & Falcon_Sup.Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                            ", `t3`.`dt_desativacao` = '" & Falcon_Sup.Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

            End Select

            ' Set_User_Table_Name is applied to `t1` and `t2` only. `t3` receives nothing from it.
            _Sql &= Falcon_Sup.Mod_Head.Set_User_Table_Name("", "`t1`") & vbCrLf &
                    Falcon_Sup.Mod_Head.Set_User_Table_Name("", "`t2`") & vbCrLf &
                    " WHERE `t2`.`id` = `t1`.`id`" & vbCrLf &
                    "   AND `t3`.`id` = `t1`.`id`" & vbCrLf &
                    "   AND `t1`.`id` = " & Id_Segment_Lower_Voltage

            ' The statement has no trailing semicolon and is sent as one command on the shared
            ' ADODB connection.
            Falcon_Sup.Clas_MySQL.Adodb_Connection.Execute(_Sql)

            Upd_Segment_Lower_Voltage_Situation = True

        Catch ex As Exception

            ' The exception is swallowed without a message, unlike the Create_Job subs. The
            ' Boolean is the caller's only signal.
            Upd_Segment_Lower_Voltage_Situation = False

        End Try

    End Function

    ''' <summary>
    ''' Sets the active flag of one project–segment link. The table name is the segment table name
    ''' with "prj_" in front, in the same schema. The WHERE clause requires both the segment id and
    ''' the project id to match.
    ''' </summary>
    Public Function Upd_Prj_Segment_Lower_Voltage_Active(Id_Prj As Double,
                                                         Id_Segment_Lower_Voltage As Double,
                                                         Active As Boolean) As Boolean

        Dim _Sql As String = String.Empty

        Try

            ' `ativo` is stored as 1 or 0. If no row matches this project and segment, nothing
            ' changes and the function still returns True.
            _Sql = "UPDATE `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`prj_" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "`" &
                   " SET `ativo` = " & IIf(Active,
                                           1,
                                           0) &
                   " WHERE `id_segmento_baixa_tensao` = " & Id_Segment_Lower_Voltage &
                   " AND `id_prj`  = " & Id_Prj

            ' Runs on the shared connection. Its effect depends on that connection's transaction
            ' state, which is not managed here.
            Falcon_Sup.Clas_MySQL.Adodb_Connection.Execute(_Sql)

            Upd_Prj_Segment_Lower_Voltage_Active = True

        Catch ex As Exception

            ' The exception is swallowed and False is returned, with no message shown.
            Upd_Prj_Segment_Lower_Voltage_Active = False

        End Try

    End Function

    ''' <summary>
    ''' Schedules a one-shot event that runs 2 seconds later and calls two procedures in order for
    ''' the same segment: `upd_segment_lower_voltage_dlo` first, then
    ''' `upd_segment_lower_voltage_type_install`. An omitted id defaults to 0, so both procedures
    ''' receive 0.
    ''' </summary>
    Public Sub Create_Job_Upd_Segment_Lower_Voltage(Optional Id_Segment_Lower_Voltage As Double = Nothing)

        Dim Sql As String = String.Empty

        Try

            ' The event name ends with the segment id converted by CLng, so 4521 gives "_4521". A
            ' fractional id is rounded in the name, while the CALL arguments use the Double text
            ' unchanged. For example, 4521.6 gives "_4522" in the name and "4521.6" in the calls.
            ' Two jobs for the same segment by the same user within one second produce the same
            ' name.
            Sql = "CREATE DEFINER=`" & Falcon_Sup.Clas_MySQL.MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & Falcon_Sup.Clas_Main.Usuario.Id & "_" & CLng(Id_Segment_Lower_Voltage) & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbCrLf &
                  "DO BEGIN " & vbCrLf &
                  "  CALL `upd_segment_lower_voltage_dlo`(" & Id_Segment_Lower_Voltage & ");" & vbCrLf &
                  "  CALL `upd_segment_lower_voltage_type_install`(" & Id_Segment_Lower_Voltage & ");" & vbCrLf &
                  "END;"

            ' Executes the CREATE EVENT statement. The procedures themselves run later inside the
            ' database, so a failure in them is not reported here.
            Falcon_Sup.Clas_MySQL.Adodb_Connection.Execute(Sql)

        Catch ex As Exception

            ' Only errors in creating the event reach this message. The sub returns normally
            ' afterwards.
            MessageBox.Show("Erro: " & ex.Message, Falcon_Sup.Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


End Module
