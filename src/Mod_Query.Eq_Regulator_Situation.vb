' Updates a regulator equipment's situation and position and, for install or removal movements,
' its regulating unit and movement dates. It can also queue deferred stored-procedure work for an
' equipment. Upd_Eq_Regulator_Situation reads code and description text for the given unit,
' situation and position ids. It writes them into the main equipment table and three companion
' tables (suffixes _del, _dlo, _pat) with one multi-table UPDATE, inside an explicit transaction
' on the shared Adodb_Connection. Create_Job_Upd_Eq_Regulator separately creates a one-time MySQL
' event that calls two stored procedures for an equipment id.
Imports System.Reflection
Imports ADODB
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos
Partial Public Module Mod_Query
  ''' <summary>
  ''' Returns False after showing a message on any exception. Otherwise it returns True, or the
  ''' result of Upd_Simbology_File_Regulator when the unit id is positive. Type_Mov_Eq chooses the
  ''' extra columns: install sets unit fields and dates, remove clears unit fields and sets dates,
  ''' and any other value changes only situation and position.
  ''' </summary>
  Public Function Upd_Eq_Regulator_Situation(Id_Eq_Regulator As Double, Id_Un_Regulator As Double, Type_Mov_Eq As String _
                                              , Id_Situation_Eq_Regulator As Long, Id_Position_Eq_Regulator As Long _
                                              , Optional [Date_Value] As Date = #12:00:00 AM#) As Boolean
    Dim sql As String = String.Empty, Res As Boolean = True
    Dim Ds_Un_Regulador As String = String.Empty, In_Un_Regulador As String = String.Empty
    Dim Sg_Situacao As String = String.Empty, Ds_SituAcao As String = String.Empty
    Dim Sg_Posicao As String = String.Empty, Ds_Posicao As String = String.Empty
    Try
      ' For unit ids of zero or less the lookups are skipped and the texts stay empty; unit text
      ' is written only on install.
      If Id_Un_Regulator > 0 Then
        In_Un_Regulador = Get_Value_Field_Table("`instalacao`", CO_Table_Un_Regulador,
                                  "`id` = " & Id_Un_Regulator, "", Integracao.BD_Falcon, False, False)
        Ds_Un_Regulador = Get_Value_Field_Table("`descricao`", CO_Table_Un_Regulador,
                                  "`id` =" & Id_Un_Regulator, "", Integracao.BD_Falcon, False, False)
      End If
      ' Situation and position lookups run even for id 0; in that case IIf writes NULL into the id
      ' column, e.g. id 3 gives "= 3" and id 0 gives "= NULL".
      Sg_Situacao = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Regulador,
                                  "`id` = " & Id_Situation_Eq_Regulator, "", Integracao.BD_Falcon, False, False)
      Ds_SituAcao = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Regulador,
                                  "`id` = " & Id_Situation_Eq_Regulator, "", Integracao.BD_Falcon, False, False)
      Sg_Posicao = Get_Value_Field_Table("`sigla`", CO_Table_Posicao_Eq_Regulador,
                                  "`id` = " & Id_Position_Eq_Regulator, "", Integracao.BD_Falcon, False, False)
      Ds_Posicao = Get_Value_Field_Table("`descricao`", CO_Table_Posicao_Eq_Regulador,
                                  "`id` = " & Id_Position_Eq_Regulator, "", Integracao.BD_Falcon, False, False)

      ' The lookups run before the transaction opens, so they are not part of it.
      Adodb_Connection.Execute("START TRANSACTION")
      ' Backticks are stripped before the names are rewrapped, so names that already carry them
      ' are not double-quoted. Because all four tables are joined on id, a row missing from any of
      ' them means no table is updated.
      sql = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Regulador.Replace("`", "") & "` `t1`, 
`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Regulador.Replace("`", "") & "_del` `t2`, 
`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Regulador.Replace("`", "") & "_dlo` `t3`, 
`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Regulador.Replace("`", "") & "_pat` `t4` SET 
" & "  `t1`.`id_situacao_eq_regulador` = " & IIf(Id_Situation_Eq_Regulator > 0, Id_Situation_Eq_Regulator, "NULL") & "
" & ", `t1`.`sg_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Situation_Eq_Regulator, Sg_Situacao, True) & "
" & ", `t1`.`ds_situacao_eq_regulador` = " & Set_String_MySql_Id(Id_Situation_Eq_Regulator, Ds_SituAcao, True) & "
" & ", `t1`.`id_posicao_eq_regulador` = " & IIf(Id_Position_Eq_Regulator > 0, Id_Position_Eq_Regulator, "NULL") & "
" & ", `t1`.`sg_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Position_Eq_Regulator, Sg_Posicao, True) & "
" & ", `t1`.`ds_posicao_eq_regulador` = " & Set_String_MySql_Id(Id_Position_Eq_Regulator, Ds_Posicao, True) & "
"
      ' Type_Mov_Eq is compared with the rule constants exactly, so a value matching neither adds
      ' no unit or date columns.
      If Type_Mov_Eq = CO_Rule_Mov_Eq_Install Then
        sql &= ", `t1`.`id_un_regulador` = " & IIf(Id_Un_Regulator > 0, Id_Un_Regulator, "NULL") & "
, `t1`.`in_un_regulador` = " & Set_String_MySql_Id(Id_Un_Regulator, In_Un_Regulador, True) & "
, `t1`.`ds_un_regulador` = " & Set_String_MySql_Id(Id_Un_Regulator, Ds_Un_Regulador, True) & "
, `t3`.`dt_instalacao` = '" & Set_Date_MySql([Date_Value], True) & "'
, `t4`.`dt_imobilizacao` = '" & Set_Date_MySql([Date_Value], True) & "'
"
      Else
        If Type_Mov_Eq = CO_Rule_Mov_Eq_Remove Then
          sql &= ", `t1`.`id_un_regulador` = NULL 
, `t1`.`in_un_regulador` = NULL
, `t1`.`ds_un_regulador` = NULL
, `t3`.`dt_retirado` = '" & Set_Date_MySql([Date_Value], False) & "'
, `t3`.`dt_movimentacao` = '" & Set_Date_MySql([Date_Value], False) & "'
, `t4`.`dt_desativacao` = '" & Set_Date_MySql([Date_Value], True) & "'
"
        End If
      End If
      ' Per-table text from Set_User_Table_Name is appended to the SET list for t1 through t3
      ' before the WHERE clause.
      sql &= Set_User_Table_Name("", "`t1`") & vbNewLine
      sql &= Set_User_Table_Name("", "`t2`") & vbNewLine
      sql &= Set_User_Table_Name("", "`t3`") & vbNewLine
      ' Id_Eq_Regulator is a Double concatenated as text, so 15 yields "`t1`.`id` = 15".
      sql &= " WHERE `t2`.`id` = `t1`.`id` " &
             "  AND `t3`.`id` = `t1`.`id` " &
             "  AND `t4`.`id` = `t1`.`id` " &
             "  AND `t1`.`id` = " & Id_Eq_Regulator

      Adodb_Connection.Execute(sql)
      Adodb_Connection.Execute("COMMIT")
      ' The symbology refresh runs after COMMIT, so a False result from it is returned while the
      ' update stays committed.
      If Id_Un_Regulator > 0 Then
        Res = Upd_Simbology_File_Regulator(CLng(Id_Un_Regulator))
      End If
      Return Res
    Catch ex As Exception
      ' ROLLBACK is issued whether or not the connection reports an error.
      If Adodb_Connection.Errors.Count > 0 Then
        MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Adodb_Connection.Execute("ROLLBACK")
      Else
        MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Adodb_Connection.Execute("ROLLBACK")
      End If
      Return False
    End Try
  End Function
  ''' <summary>
  ''' Schedules a one-time MySQL event that runs both procedures about 2 seconds later. The event
  ''' name carries the time to the second, the user id and the equipment id. A failure is shown
  ''' in a message.
  ''' </summary>
  Public Sub Create_Job_Upd_Eq_Regulator(Optional Id_Eq_Regulator As Double = 0)
    Dim sql As String = String.Empty
    Try
      ' The event name holds the lowercased table name, a yyyyMMddHHmmss timestamp, the user id
      ' and the equipment id as CLng. The CALL arguments use the raw Double, so 7 gives "_7" in
      ' the name and "(7)" in both calls. A repeat within the same second by the same user for the
      ' same id reuses the name, so CREATE EVENT fails and the error is shown.
      sql = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `" &
        "job_tup_" & CO_Table_Eq_Regulador.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & Usuario.Id & "_" & CLng(Id_Eq_Regulator) &
        "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine &
        "DO BEGIN " & vbNewLine &
        "  CALL `upd_eq_regulator_dlo`(" & Id_Eq_Regulator & ");" & vbNewLine &
        "  CALL `upd_eq_regulator_type_install`(" & Id_Eq_Regulator & ");" & vbNewLine &
        "END;"
      Adodb_Connection.Execute(sql)
    Catch ex As Exception
      MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub
End Module
