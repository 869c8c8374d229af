' Creates a one-shot MySQL event that, two seconds later, calls two stored procedures for one
' reactive compensator id, so the update runs on the server after this method returns.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Eq_Compensador_Reativo"

    ''' <summary>
    ''' The id goes into the event name through CLng (12.0 gives _12) and into both CALL arguments
    ''' as is; the default 0 is used the same way.
    ''' </summary>
    Public Sub Create_Job_Upd_Eq_Compensator_Reactive(Optional ByVal Id_Eq_Compensator_Reactive As Double = 0)
        Dim Sql As String = String.Empty

        Try

            ' The event name is unique per user, second and equipment. A failure is shown in a
            ' message.
            Sql = "CREATE DEFINER=`" & Clas_MySQL.MySql_User_Name.Replace("`", "") & "`@`%` " & _
               "EVENT `job_tup_" & Clas_Objetos.CO_Table_Eq_Compensador_Reativo.ToLower.Replace("`", "") & "_" & Format(Now(), "yyyyMMddHHmmss") & "_" & Clas_Main.Usuario.Id & "_" & CLng(Id_Eq_Compensator_Reactive) & "` " & _
              "ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine & _
              "DO BEGIN " & vbNewLine & _
              "  CALL `upd_eq_compensator_reactive_dlo`(" & Id_Eq_Compensator_Reactive & ");" & vbNewLine & _
              "  CALL `upd_eq_compensator_reactive_type_install`(" & Id_Eq_Compensator_Reactive & ");" & vbNewLine & _
              "END;"


            ' Execute only creates the event, so errors inside the procedures surface later on the
            ' server, not in this Catch.
            Clas_MySQL.Adodb_Connection.Execute(Sql)


        Catch EX As Exception

            ' The error is shown but not rethrown, so callers cannot tell whether the event was
            ' created.
            MessageBox.Show("Erro: " & EX.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

End Module
