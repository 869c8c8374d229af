' Builds MySQL statements for a notable point in the Falcon schema named by Integracao.BD_Falcon,
' and also runs one of them. One function assembles a script that records a situation change on
' the point, its "_pat" companion row and its protection, mutual-use and structure rows, and
' returns it as text without running it. The other creates and runs, through Adodb_Connection, a
' one-time server event that calls a stored procedure. The two methods do not call each other.
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL

Partial Public Module Mod_Query
    ''' <summary>
    ''' Returns one string of statements separated by CrLf: a two-table UPDATE, a CALL to
    ''' upd_notable_point_arq_simb, then one UPDATE each on the protections, mutual-use and
    ''' structures tables. Date_Value defaults to midnight of the default date when omitted. Any
    ''' exception yields String.Empty, so callers must treat an empty result as failure.
    ''' </summary>
    Private Function Get_Query_Job_Upd_Notable_Point(ByVal Id_Notable_Point As Double, _
                                                     ByVal Id_Situation As Long, _
                                                     Optional ByVal Date_Value As Date = #12:00:00 AM#) As Object
        ' Objetivo: Gerar uma querie de update 

        Dim _Ret As String = String.Empty

        ' Both values are looked up by the situation id and passed to Set_String_MySql_Id together
        ' with that id.
        Dim _Value As String = String.Empty
        Dim _Value_Name As String = String.Empty

        Try
            ' Sigla
            _Value = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Ponto_Notavel, "`id` = " & Id_Situation, "", Integracao.BD_Falcon, False, False)
            ' Nome
            _Value_Name = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Ponto_Notavel, "`id` = " & Id_Situation, "", Integracao.BD_Falcon, False, False)
            ' Querie de update
            _Ret = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`." _
                              & "`" & CO_Table_Ponto_Notavel.Replace("`", "") & "` `t1`, " & vbCrLf _
                 & Space(7) & "`" & Integracao.BD_Falcon.Replace("`", "") & "`." _
                                  & "`" & CO_Table_Ponto_Notavel.Replace("`", "") & "_pat` `t2` SET " & vbCrLf _
                 & Space(5) & "  `t1`.`id_situacao_ponto_notavel` = " & IIf(Id_Situation > 0, Id_Situation, "NULL") & vbCrLf _
                 & Space(5) & ", `t1`.`sg_situacao_ponto_notavel` = " & Set_String_MySql_Id(Id_Situation, _Value, True) & vbCrLf _
                 & Space(5) & ", `t1`.`ds_situacao_ponto_notavel` = " & Set_String_MySql_Id(Id_Situation, _Value_Name, True) & vbCrLf

            ' Only the three listed situations add date columns, and any other id leaves just the
            ' situation columns. For example, Retired writes dt_retirado and dt_movimentacao on t1
            ' only, while Deactive also writes t2.dt_desativacao and Installed writes
            ' t2.dt_imobilizacao.
            Select Case Id_Situation
                Case Id_Notable_Point_Situation_Installed
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf & _
                           Space(5) & ", `t2`.`dt_imobilizacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf & _
                           Space(5) & ", `t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

                Case Id_Notable_Point_Situation_Retired
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf & _
                           Space(5) & ", `t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

                Case Id_Notable_Point_Situation_Deactive
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf & _
                           Space(5) & ", `t2`.`dt_desativacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf & _
                           Space(5) & ", `t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf
            End Select

            ' The output of Set_User_Table_Name goes after the last SET item and before WHERE. The
            ' t2 = t1 id join makes the "_pat" row updated the one sharing the point's id.
            ' Id_Notable_Point is a Double concatenated as text, so 123 renders as "123".
            _Ret = _Ret & _
                   Set_User_Table_Name("", "`t1`") & vbCrLf & _
                   " WHERE `t2`.`id` = `t1`.`id`" & vbCrLf & _
                   "   AND `t1`.`id` = " & Id_Notable_Point & "; "

            ' Upd do arq simb
            _Ret = _Ret & _
                   IIf(_Ret.Trim.Length > 0, vbCrLf, "") & "CALL `upd_notable_point_arq_simb`(" & Id_Notable_Point & ");"

            ' Protecoes
            _Ret = _Ret & _
                   IIf(_Ret.Trim.Length > 0, vbCrLf, "") & _
                   "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & _
                                CO_Table_Ponto_Notavel_Protecoes.Replace("`", "") & "` `t1` SET" & vbCrLf & _
                   Space(5) & "  `t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

            ' In the child tables, installation and retirement dates use Set_Date_MySql with True,
            ' while movement dates use False. Deactive writes dt_retirado here because these
            ' tables get no deactivation column.
            Select Case Id_Situation
                Case Id_Notable_Point_Situation_Installed
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf & _
                           Space(5) & ", `t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

                Case Id_Notable_Point_Situation_Retired
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf & _
                           Space(5) & ", `t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

                Case Id_Notable_Point_Situation_Deactive
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf & _
                           Space(5) & ", `t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf
            End Select

            ' The filter is on id_ponto_notavel, so every protection row of the point is updated,
            ' not a single row.
            _Ret = _Ret & _
                   Set_User_Table_Name("", "`t1`") & vbCrLf & _
                   " WHERE `t1`.`id_ponto_notavel` = " & Id_Notable_Point & ";"

            ' Usos mutuos
            _Ret = _Ret & _
                   IIf(_Ret.Trim.Length > 0, vbCrLf, "") & _
                   "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & _
                                CO_Table_Ponto_Notavel_Usuo_Mutuo.Replace("`", "") & "` `t1` SET" & vbCrLf & _
                   Space(5) & "  `t1`.`dt_movimento` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

            ' This table's movement column is dt_movimento, not dt_movimentacao as in the tables
            ' above.
            Select Case Id_Situation
                Case Id_Notable_Point_Situation_Installed
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf

                Case Id_Notable_Point_Situation_Retired
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf

                Case Id_Notable_Point_Situation_Deactive
                    _Ret = _Ret &
                           Space(5) & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf
            End Select


            _Ret = _Ret & _
                   Set_User_Table_Name("", "`t1`") & vbCrLf & _
                   " WHERE `t1`.`id_ponto_notavel` = " & Id_Notable_Point & ";"

            ' Estruturas
            _Ret = _Ret & _
                   IIf(_Ret.Trim.Length > 0, vbCrLf, "") & _
                   "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & _
                                CO_Table_Ponto_Notavel_Estruturas.Replace("`", "") & "` `t1` SET" & vbCrLf & _
                   Space(5) & "  `t1`.`dt_movimento` = '" & Set_Date_MySql(Date_Value, False) & "'"

            ' The structures table follows the mutual-use pattern: dt_movimento first, then one
            ' situation date.
            Select Case Id_Situation
                Case Id_Notable_Point_Situation_Installed
                    _Ret = _Ret & _
                           Space(5) & ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf

                Case Id_Notable_Point_Situation_Retired
                    _Ret = _Ret & _
                           Space(5) & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf

                Case Id_Notable_Point_Situation_Deactive
                    _Ret = _Ret & _
                           Space(5) & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf
            End Select

            _Ret = _Ret & _
                   Set_User_Table_Name("", "`t1`") & vbCrLf & _
                   " WHERE `t1`.`id_ponto_notavel` = " & Id_Notable_Point & ";"

            ' ***************
            Return _Ret

        Catch ex As Exception
            ' The exception is discarded, so a failed lookup gives the same empty result as a
            ' failure while building the text.
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Id defaults to 0, and in that case the procedure is called with no argument list. For a
    ''' positive Id such as 57, the event name ends in "_57" and its body is "CALL
    ''' upd_notable_point_nickname_mod_01(57);". Execute only creates the event. The procedure then
    ''' runs on the server about two seconds later, apart from this call, so its errors never reach
    ''' the catch block below.
    ''' </summary>
    Public Sub Create_Job_Notable_Point(Optional ByVal Id As Double = 0)
        ' Objetivo: Criar o job

        Dim _Query As String = String.Empty

        Try
            ' Backticks are stripped from the user and table names before they are wrapped, so a
            ' name stored with or without quotes gives exactly one pair. The event name carries a
            ' 14-digit timestamp, the user id and the point id; a failure is shown to the user.
            _Query = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" &
                     CO_Table_Ponto_Notavel.ToLower.Replace("`", "") & "_" &
                     Format(Now(), "yyyyMMddHHmmss") & "_" & Usuario.Id & "_" & CLng(Id) & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbCrLf &
                     "DO BEGIN " & vbCrLf &
                     "  CALL upd_notable_point_nickname_mod_01" & IIf(Id > 0, "(" & Id & ")", "") & ";" & vbCrLf &
                     "END;"

            ' Executa
            Adodb_Connection.Execute(_Query)

        Catch ex As Exception
            MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


End Module
