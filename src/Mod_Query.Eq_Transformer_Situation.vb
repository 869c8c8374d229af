' Fills form controls from a notable-point view row, updates a transformer equipment's situation,
' position and installation data across four related tables in one transaction, and schedules a
' delayed job on the server. All three routines use the shared Clas_MySQL.Adodb_Connection and
' show failures in a message box. Upd_Eq_Transformer_Situation reads its label values with
' Get_Value_Field_Table before the transaction starts, commits, then refreshes the unit's
' symbology file. Create_Job_Upd_Eq_Transformer is independent and queues stored procedure calls
' that the server runs two seconds later.
Imports Falcon_Sup
Imports ADODB
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Falcon_Dic.Clas_Main_Enums
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query
  ''' <summary>
  ''' 	Seleciona, na tabela principal, o Ponto Notável, através do seu identificador.
  ''' </summary>
  ''' <param name="Form_Owner">Formulário de origem.</param>
  ''' <param name="Id">Identificador (id) do Ponto Notável a ser selecionado</param>
  Sub Set_FromTo_Notable_Point(ByVal Form_Owner As Form, ByVal Id As Double, Optional ByVal Alias_Value As String = "")
    Dim Sql As String = String.Empty
    Dim Resultado_Sql As New Recordset
    Try
      ' An Id of zero or less does nothing, so the form's controls keep their current values.
      If Id > 0 Then
        Sql = "SELECT `id`, `sigla`, `descricao`, `dt_instalacao`, `id_regiao`, `sg_regiao`, `ds_regiao` FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_View_Ponto_Notavel.Replace("`", "") & "` " & vbNewLine &
          "WHERE `id` = " & Id
        ' The query is run only when Query_Consult reports success; on False the controls are left
        ' unchanged with no message here.
        If Clas_MySQL.Query_Consult(Sql, Resultado_Sql, True, True) Then
          With Resultado_Sql
            If .State = ADODB.ObjectStateEnum.adStateOpen Then
              ' An empty result leaves every control untouched, so an unknown id does not clear
              ' the form.
              If .RecordCount > 0 Then
                ' Control names get the alias as a suffix, so Alias_Value "Origem" targets
                ' "Txt_Id_Ponto_Notavel_Origem"; a blank or whitespace-only alias uses the bare
                ' name. Only the emptiness check trims, so the suffix keeps any surrounding
                ' spaces.
                Set_Value_Field_Id(Form_Owner, "Txt_Id_Ponto_Notavel" & IIf(Alias_Value.Trim().Length > 0, "_" & Alias_Value, ""), IIf(IsDBNull(.Fields!id.Value), 0, .Fields!id.Value))
                Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Ponto_Notavel" & IIf(Alias_Value.Trim().Length > 0, "_" & Alias_Value, ""), IIf(IsDBNull(.Fields!sigla.Value), "", .Fields!sigla.Value))
                Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Ponto_Notavel" & IIf(Alias_Value.Trim().Length > 0, "_" & Alias_Value, ""), IIf(IsDBNull(.Fields!descricao.Value), "", .Fields!descricao.Value))
                ' A NULL installation date is shown as 01/01/1900, the no-date value.
                Set_Value_Field_Value_DateTimePicker(Form_Owner, "Dtp_Dt_Instalacao" & IIf(Alias_Value.Trim().Length > 0, "_" & Alias_Value, ""), IIf(IsDBNull(.Fields!dt_instalacao.Value), "01/01/1900", .Fields!Dt_Instalacao.Value))
                Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao" & IIf(Alias_Value.Trim().Length > 0, "_" & Alias_Value, ""), IIf(IsDBNull(.Fields!id_regiao.Value), 0, .Fields!id_regiao.Value))
                Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao" & IIf(Alias_Value.Trim().Length > 0, "_" & Alias_Value, ""), IIf(IsDBNull(.Fields!sg_regiao.Value), "", .Fields!sg_regiao.Value))
                Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao" & IIf(Alias_Value.Trim().Length > 0, "_" & Alias_Value, ""), IIf(IsDBNull(.Fields!ds_regiao.Value), "", .Fields!ds_regiao.Value))
              End If
              ' The recordset is closed only when it was opened; the Finally just drops the
              ' reference.
              .Close()
            End If
          End With
        End If
      End If
    Catch ex As Exception
      ' The last ADO error on the connection is preferred because it carries the server's text,
      ' while ex.Message is often a generic COM message.
      With Clas_MySQL.Adodb_Connection
        If .Errors.Count > 0 Then
          MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
          MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
      End With
    Finally
      Resultado_Sql = Nothing
    End Try
  End Sub
  Function Upd_Eq_Transformer_Situation(ByVal Id_Eq_Transformer As Double,
                                        ByVal Id_Un_Transformer As Double,
                                        ByVal Type_Mov_Eq As String,
                                        ByVal Id_Situation_Eq_Transformer As Long,
                                        ByVal Id_Position_Eq_Transformer As Long,
                                        Optional ByVal Date_Value As Date = Nothing) As Boolean
    Dim Sql As String = String.Empty
    Dim In_Un_Transformador As String = String.Empty
    Dim Ds_Un_Transformador As String = String.Empty
    Dim Sg_Situacao_Eq_Transformador As String = String.Empty
    Dim Ds_Situacao_Eq_Transformador As String = String.Empty
    Dim X1 As String = String.Empty
    Dim X2 As String = String.Empty
    Dim X3 As String = String.Empty
    Dim Sg_Posicao_Eq_Transformador As String = String.Empty
    Dim Ds_Posicao_Eq_Transformador As String = String.Empty
    Dim Res As Boolean = True

    Try

      ' Without a unit id, the unit description and x1 to x3 strings stay empty; they are only
      ' written on install.
      If Id_Un_Transformer > 0 Then
        In_Un_Transformador = Get_Value_Field_Table("`instalacao`", CO_Table_Un_Transformador, "`id` = " & Id_Un_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Ds_Un_Transformador = Get_Value_Field_Table("`descricao`", CO_Table_Un_Transformador, "`id` =" & Id_Un_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
        X1 = Get_Value_Field_Table("`x1`", CO_View_Un_Transformador, "`id` = " & Id_Un_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
        X2 = Get_Value_Field_Table("`x2`", CO_View_Un_Transformador, "`id` = " & Id_Un_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
        X3 = Get_Value_Field_Table("`x3`", CO_View_Un_Transformador, "`id` = " & Id_Un_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
      End If
      ' Situation and position labels are read even for ids of zero. The Set_String_MySql_Id calls
      ' below get both the id and the label.
      Sg_Situacao_Eq_Transformador = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Transformador, "`id` = " & Id_Situation_Eq_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
      Ds_Situacao_Eq_Transformador = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Transformador, "`id` = " & Id_Situation_Eq_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
      Sg_Posicao_Eq_Transformador = Get_Value_Field_Table("`sigla`", CO_Table_Posicao_Eq_Transformador, "`id` = " & Id_Position_Eq_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
      Ds_Posicao_Eq_Transformador = Get_Value_Field_Table("`descricao`", CO_Table_Posicao_Eq_Transformador, "`id` = " & Id_Position_Eq_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)

      With Clas_MySQL.Adodb_Connection
        ' The lookups above run outside this transaction. Only the UPDATE below is inside it.
        .Execute("START TRANSACTION")
        ' One multi-table UPDATE touches the main table and its _del, _dlo and _pat tables. The
        ' WHERE ties each alias to t1.id, so a row changes only when the equipment id exists in
        ' all four tables.
        Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Transformador.Replace("`", "") & "` `t1`, " & vbNewLine &
          "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Transformador.Replace("`", "") & "_del` `t2`, " & vbNewLine &
          "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Transformador.Replace("`", "") & "_dlo` `t3`, " & vbNewLine &
          "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Transformador.Replace("`", "") & "_pat` `t4` SET " & vbNewLine &
          "  `t1`.`id_situacao_eq_transformador` = " & IIf(Id_Situation_Eq_Transformer > 0, Id_Situation_Eq_Transformer, "NULL") & vbNewLine &
          ", `t1`.`sg_situacao_eq_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Situation_Eq_Transformer, Sg_Situacao_Eq_Transformador, True) & vbNewLine &
          ", `t1`.`ds_situacao_eq_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Situation_Eq_Transformer, Ds_Situacao_Eq_Transformador, True) & vbNewLine &
          ", `t1`.`id_posicao_eq_transformador` = " & IIf(Id_Position_Eq_Transformer > 0, Id_Position_Eq_Transformer, "NULL") & vbNewLine &
          ", `t1`.`sg_posicao_eq_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Position_Eq_Transformer, Sg_Posicao_Eq_Transformador, True) & vbNewLine &
          ", `t1`.`ds_posicao_eq_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Position_Eq_Transformer, Ds_Posicao_Eq_Transformador, True) & vbNewLine
        ' An install links the unit, stamps the installation and capitalisation dates with
        ' Date_Value, and copies the unit view's x1 to x3 into the _del table.
        If Type_Mov_Eq = CO_Rule_Mov_Eq_Install Then
          Sql = Sql & ", `t1`.`id_un_transformador` = " & IIf(Id_Un_Transformer > 0, Id_Un_Transformer, "NULL") & vbNewLine &
              ", `t1`.`in_un_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Transformer, In_Un_Transformador, True) & vbNewLine &
              ", `t1`.`ds_un_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Transformer, Ds_Un_Transformador, True) & vbNewLine &
              ", `t3`.`dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, True) & "'" & vbNewLine &
              ", `t4`.`dt_imobilizacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, True) & "'" & vbNewLine &
              ", `t2`.`x1` = '" & X1.ToUpper.Replace("\", "\\").Replace("'", "''") & "'" & vbNewLine &
              ", `t2`.`x2` = '" & X2.ToUpper.Replace("\", "\\").Replace("'", "''") & "'" & vbNewLine &
              ", `t2`.`x3` = '" & X3.ToUpper.Replace("\", "\\").Replace("'", "''") & "'" & vbNewLine
        ElseIf Type_Mov_Eq = CO_Rule_Mov_Eq_Remove Or Type_Mov_Eq = CO_Rule_Mov_Eq_Replace Then
          Sql = Sql & ", `t1`.`id_un_transformador` = NULL " & vbNewLine &
              ", `t1`.`in_un_transformador` = NULL" & vbNewLine &
              ", `t1`.`ds_un_transformador` = NULL" & vbNewLine &
              ", `t3`.`dt_retirado` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbNewLine &
              ", `t3`.`dt_movimentacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbNewLine &
              ", `t4`.`dt_desativacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, True) & "'" & vbNewLine
        End If

        ' Whatever Set_User_Table_Name returns is appended for t1, t2 and t3 only; t4 gets nothing
        ' from it.
        Sql = Sql & Set_User_Table_Name("", "`t1`") & vbNewLine
        Sql = Sql & Set_User_Table_Name("", "`t2`") & vbNewLine
        Sql = Sql & Set_User_Table_Name("", "`t3`") & vbNewLine
        Sql = Sql & " WHERE `t2`.`id` = `t1`.`id`" &
          "   AND `t3`.`id` = `t1`.`id`" &
          "   AND `t4`.`id` = `t1`.`id`" &
          "   AND `t1`.`id` = " & Id_Eq_Transformer
        ' If Execute throws, the Catch rolls back, so neither the situation nor the movement
        ' columns are partly saved.
        .Execute(Sql)
        .Execute("COMMIT")
        ' The symbology refresh runs after COMMIT, so a False result is returned even though the
        ' update is already saved.
        If Id_Un_Transformer > 0 Then
          Res = Upd_Simbology_File_Transformer(CLng(Id_Un_Transformer))
        End If
        ' Without a unit id, Res keeps its initial True.
        Upd_Eq_Transformer_Situation = Res
      End With
    Catch ex As Exception
      With Clas_MySQL.Adodb_Connection
        If .Errors.Count > 0 Then
          MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
          MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ' ROLLBACK is issued after the message, whether or not the connection reports an ADO
        ' error.
        .Execute("ROLLBACK")
      End With
      ' Any exception in the Try, including one from the symbology refresh after COMMIT, makes the
      ' function return False.
      Upd_Eq_Transformer_Situation = False
    End Try
  End Function
  ''' <summary>
  ''' Creates a one-shot MySQL event that, two seconds later, calls upd_eq_transformer_dlo and then
  ''' upd_eq_transformer_type_install for the given equipment id. The work happens on the server
  ''' after this Sub returns, and only if the server's event scheduler runs it. The default id of
  ''' zero is passed through unchanged.
  ''' </summary>
  Sub Create_Job_Upd_Eq_Transformer(Optional ByVal Id_Eq_Transformer As Double = 0)
    Dim Sql As String = String.Empty
    Try
      ' The event name combines the table name, the current time to the second, the user id and
      ' the equipment id. If CREATE EVENT fails, the Catch shows the error.
      Sql = "CREATE DEFINER=`" & Clas_MySQL.MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" & CO_Table_Eq_Transformador.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & Clas_Main.Usuario.Id & "_" & CLng(Id_Eq_Transformer) & "` " &
        "ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine &
        "DO BEGIN " & vbNewLine &
        "  CALL `upd_eq_transformer_dlo`(" & Id_Eq_Transformer & ");" & vbNewLine &
        "  CALL `upd_eq_transformer_type_install`(" & Id_Eq_Transformer & ");" & vbNewLine &
        "END;"
      ' Any failure here is shown in a message.
      Clas_MySQL.Adodb_Connection.Execute(Sql)
    Catch ex As Exception
      ' Unlike the routines above, only ex.Message is shown, not the connection's ADO error list.
      MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

End Module
