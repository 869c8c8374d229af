' Updates a call extension's situation in MySQL through the shared ADODB connection, and schedules
' a one-shot server event. Upd_Call_Extension_Situation reads the situation's sign and
' description, starts a transaction and builds one multi-table UPDATE over the main table and its
' _dlo and _pat companions. It adds date columns chosen by the situation, then commits, or rolls
' back and shows the error. Create_Job_Upd_Call_Extension creates a MySQL event that calls
' upd_ramal_ligacao two seconds later.
#Region " Imports "

Imports ADODB


Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySql

#End Region ' Imports

Partial Public Module Mod_Query

    ''' <summary>
    ''' Atualiza a situação do ramal de ligação.
    ''' </summary>
    Public Function Upd_Call_Extension_Situation(ByVal Id_Call_Extension As Int64, ByVal Id_Situation As Int64, Optional ByVal Date_Value As Date = Nothing, _
                                                 Optional ByVal Id_Un_Consumidor As Double = 0, Optional ByVal Reverse As Boolean = False) As Boolean

        ' The statement is built in stages: the SET list, the date columns for the situation, the
        ' user-stamp fragments, and finally the WHERE clause.
        Dim SQL As String = String.Empty

        Dim Situation_Sign As String = String.Empty
        Dim Situation_Name As String = String.Empty

        Try

            ' Sign and description come from two separate lookups by the same id; because
            ' Id_Situation is Int64, only digits are concatenated into the filter.
            Situation_Sign = CType(Get_Value_Field_Table("`sigla`", _
                                                         CO_Table_Situacao_Ramal_Ligacao, _
                                                         "`id` = " & Id_Situation, "", _
                                                         Integracao.BD_Falcon, False, False), String)

            Situation_Name = CType(Get_Value_Field_Table("`descricao`", _
                                                         CO_Table_Situacao_Ramal_Ligacao, _
                                                         "`id` = " & Id_Situation, "", _
                                                         Integracao.BD_Falcon, False, False), String)

            '
            ' Inicializa a transação.
            '
            Adodb_Connection.Execute( _
                            "START TRANSACTION", _
                            , _
                            -1)

            ' Backticks are stripped from the database and table names before quoting so the names
            ' cannot close the quotes early; the three aliases address the same id in the main,
            ' _dlo and _pat tables.
            SQL = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ramal_Ligacao.Replace("`", "") & "` `t1`, " & vbCrLf & _
                  Space(7) & "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ramal_Ligacao.Replace("`", "") & "_dlo` `t2`, " & vbCrLf & _
                  Space(7) & "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ramal_Ligacao.Replace("`", "") & "_pat` `t3` SET" & vbCrLf & _
                  "  `t1`.`id_situacao_ramal_ligacao` = " & Id_Situation & vbCrLf & _
                  ", `t1`.`sg_situacao_ramal_ligacao` = '" & Set_String_MySql(Situation_Sign, True) & "'" & vbCrLf & _
                  ", `t1`.`ds_situacao_ramal_ligacao` = '" & Set_String_MySql(Situation_Name, True) & "'" & vbCrLf

            '
            ' Atualiza as datas.
            '
            Select Case Id_Situation
                ' Id_Situation is compared with three constants; any other id updates only the
                ' situation columns and leaves every date unchanged.
                Case Id_Call_Extension_Situation_Installed
                    ' Installed writes the same Date_Value to the installation column in t1 and
                    ' the immobilization column in t3.
                    SQL &= ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf & _
                           ", `t3`.`dt_imobilizacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

                    '
                    ' Define data inexistente para data retirada.
                    '
                    If Reverse Then
                        ' With Reverse, the retirement and deactivation dates are reset to the
                        ' 1900-01-01 placeholder that the code uses for "no date"; deactivation
                        ' takes a full datetime literal.
                        SQL &= ", `t1`.`dt_retirado` = '1900-01-01'" & vbCrLf & _
                            ", `t3`.`dt_desativacao` = '1900-01-01 00:00:00'" & vbCrLf
                    End If
                Case Id_Call_Extension_Situation_Retired
                    ' Retired mirrors Date_Value into dt_retirado in t1 and dt_desativacao in t3.
                    SQL &= ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf & _
                        ", `t3`.`dt_desativacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

                ' Inexistent resets all four dates to the 1900-01-01 placeholder and also sets
                ' ativo to 0; this fragment ends without a line break.
                Case Id_Call_Extension_Situation_Inexistent
                    SQL &= ", `t1`.`dt_instalacao` = '1900-01-01'" & vbCrLf & _
                        ", `t3`.`dt_imobilizacao` = '1900-01-01'" & vbCrLf & _
                        ", `t1`.`dt_retirado` = '1900-01-01'" & vbCrLf & _
                        ", `t3`.`dt_desativacao` = '1900-01-01 00:00:00'" & vbCrLf & _
                        ", `ativo` = 0"
            End Select

            ' User-stamp fragments are added for t1 and t2 only; the WHERE joins all three tables
            ' on id, so a missing companion row means no row is updated, yet the function still
            ' returns True.
            SQL &= Set_User_Table_Name("", "`t1`") & vbCrLf & _
                   Set_User_Table_Name("", "`t2`") & vbCrLf & _
                   " WHERE `t2`.`id` = `t1`.`id`" & vbCrLf & _
                   "   AND `t3`.`id` = `t1`.`id`" & vbCrLf & _
                   "   AND `t1`.`id` = " & Id_Call_Extension

            ' The options argument -1 leaves the command type unspecified for ADODB.
            Adodb_Connection.Execute( _
                            SQL, _
                            , _
                            -1)

            '
            ' Finaliza a transação.
            '
            Adodb_Connection.Execute( _
                            "COMMIT", _
                            , _
                            -1)

            ' The function returns True only after COMMIT succeeds; any exception skips this line
            ' and leaves the default False.
            Upd_Call_Extension_Situation = True

        Catch Ex As Exception

            ' The last ADODB provider error is shown in preference to the .NET message when one
            ' exists; both branches roll back the open transaction.
            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, _
                                Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Adodb_Connection.Execute( _
                                 "ROLLBACK", _
                                 , _
                                 -1)

            Else

                MessageBox.Show("Erro: " & Ex.Message, _
                                Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Adodb_Connection.Execute( _
                                 "ROLLBACK", _
                                 , _
                                 -1)

            End If

            ' Leaving here keeps the return value False.
            Exit Function

            '
            ' Fim do bloco de tratamento de erro.
            ' -----------------------------------

        End Try

    End Function

    ' ------------------------------------------------------------------------------------------

    ''' <summary>
    ''' Cria o Job que irá atualizar os dígitos.
    ''' </summary>
    Public Sub Create_Job_Upd_Call_Extension()

        Dim SQL As String = String.Empty

        Try

            ' The event name joins the lowercased table name, the current time to the second and
            ' the user id; ON SCHEDULE AT makes it fire once, two seconds after creation.
            SQL = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" & CO_Table_Ramal_Ligacao.ToLower.Replace("`", "") & _
                    "_" & Format(Now(), "yyyyMMddHHmmss") & "_" & Usuario.Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbCrLf & _
                    "DO BEGIN " & vbCrLf & _
                    "  CALL upd_ramal_ligacao;" & vbCrLf & _
                    "END;"

            ' Execute returns once the event exists; upd_ramal_ligacao runs later on the server,
            ' outside any transaction.
            Adodb_Connection.Execute _
            (SQL, , -1)

        Catch Ex As Exception

            ' Failures are reported to the user with a message.
            MessageBox.Show("Erro: " & Ex.Message, _
                            Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' As a Sub, it reports failure only through the message box, and the caller gets no
            ' result.
            Exit Sub

            '
            ' Fim do bloco de tratamento de erro.
            ' -----------------------------------

        End Try

    End Sub

    ' ------------------------------------------------------------------------------------------

End Module
