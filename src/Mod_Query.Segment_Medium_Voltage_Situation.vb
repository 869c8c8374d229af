' Changes the situation of a medium-voltage segment in the database and can schedule a one-shot
' MySQL event that runs follow-up stored procedures for a segment. The update function reads the
' situation's `sigla` and `descricao`, then builds a single multi-table UPDATE over the segment
' table and its `_dlo` and `_pat` companions. That UPDATE adds installation or retirement dates
' only for two specific situations. The job routine creates an event that fires two seconds later
' and calls two procedures with the segment id. Both routines run their SQL on the shared
' `Clas_MySQL.Adodb_Connection`.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Situação Segmento MT"

  ''' <summary>
  ''' Atualiza a situação do segmento de media tensão
  ''' </summary>
  ''' <param name="Id_Segment_Medium_Voltage">Id segmento de media tensão</param>
  ''' <param name="Id_Situation">Id situação</param>
  ''' <returns>True ou False em caso de erro</returns>
  ''' <remarks>
  ''' <para>+===============================================================================================================================+</para>
  ''' <para>| Tabela                     | Atributo                                    | Ação                                                 |</para>
  ''' <para>|===============================================================================================================================|</para>
  ''' <para>| segmento_media_tensao      | id_situacao_segmento_media_tensao           | update(&lt;Id_Situation&gt;)                         |</para>
  ''' <para>|                            | sg_situacao_segmento_media_tensao           | update(&lt;sg_situacao_segmento_media_tensao&gt;)    |</para>
  ''' <para>|                            | ds_situacao_segmento_media_tensao           | update(&lt;ds_situacao_segmento_media_tensao&gt;)    |</para>
  ''' <para>|                            | dt_instalacao                               | update(&lt;Date_Value&gt;)                           |</para>
  ''' <para>|                            | dt_retirado                                 | update(&lt;Date_Value&gt;)                           |</para>
  ''' <para>| segmento_media_tensao_pat  | dt_imobilizacao                             | update(&lt;Date_Value&gt;)                           |</para>
  ''' <para>|                            | dt_desativacao                              | update(&lt;Date_Value&gt;)                           |</para>
  ''' <para>+===============================================================================================================================+</para>
  ''' </remarks>
  Function Upd_Segment_Medium_Voltage_Situation(Id_Segment_Medium_Voltage As Double, Id_Situation As Long, Optional Date_Value As Date = #00:00:00#, Optional Reverse As Boolean = False) As Boolean
    Dim Query = String.Empty
    Dim Sg_Situacao = String.Empty
    Dim Ds_Situacao = String.Empty

    Try
      ' The situation's abbreviation and description are copied into the segment row, so each is
      ' read from the situation table by its id before the UPDATE is built.
      Sg_Situacao = Mod_Hand.Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Situacao_Segmento_Media_Tensao, "`id` = " & Id_Situation, "", Clas_Main.Integracao.BD_Falcon, False, False)
      Ds_Situacao = Mod_Hand.Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Situacao_Segmento_Media_Tensao, "`id` = " & Id_Situation, "", Clas_Main.Integracao.BD_Falcon, False, False)

      ' Backticks are stripped from the database and table names, then the names are re-wrapped.
      ' The three aliases are `t1` for the segment table, `t2` for `_dlo` and `t3` for `_pat`.
      Query = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` `t1`, " & vbCrLf &
              Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` `t2`, " & vbCrLf &
              Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_pat` `t3` SET " & vbCrLf &
              "  `t1`.`id_situacao_segmento_media_tensao` = " & IIf(Id_Situation > 0, Id_Situation, "NULL") & vbCrLf &
              ", `t1`.`sg_situacao_segmento_media_tensao` = " & Clas_Main.Set_String_MySql_Id(Id_Situation, Sg_Situacao, True) & vbCrLf &
              ", `t1`.`ds_situacao_segmento_media_tensao` = " & Clas_Main.Set_String_MySql_Id(Id_Situation, Ds_Situacao, True) & vbCrLf

      ' Only the installed and retired situations touch date columns. Any other id changes just
      ' the three situation fields.
      Select Case Id_Situation
        Case Id_Segment_Medium_Voltage_Situation_Installed
          Query = Query &
                  ", `t1`.`dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                  ", `t3`.`dt_imobilizacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf

          ' When Reverse is set while marking a segment installed, the retirement and deactivation
          ' dates are overwritten with the fixed '1900-01-01' values.
          If Reverse Then
            Query = Query &
                    ", `t1`.`dt_retirado` = '1900-01-01'" & vbCrLf &
                    ", `t3`.`dt_desativacao` = '1900-01-01 00:00:00'" & vbCrLf
          End If

        ' Retiring writes the same Date_Value to both `t1`.`dt_retirado` and
        ' `t3`.`dt_desativacao`.
        Case Id_Segment_Medium_Voltage_Situation_Retired
          Query = Query &
                  ", `t1`.`dt_retirado` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                  ", `t3`.`dt_desativacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf
      End Select


      ' The user-column text is added for `t1` and `t2` only, not for `t3`. The WHERE clause joins
      ' the three tables on the same id, so a segment missing from either companion table is not
      ' updated.
      Query = Query &
              Set_User_Table_Name("", "`t1`") & vbCrLf &
              Set_User_Table_Name("", "`t2`") & vbCrLf &
              " WHERE `t2`.`id` = `t1`.`id`" & vbCrLf &
              "   AND `t3`.`id` = `t1`.`id`" & vbCrLf &
              "   AND `t1`.`id` = " & Id_Segment_Medium_Voltage

      ' An UPDATE that matches no rows raises no error here, so the function still returns True in
      ' that case.
      Clas_MySQL.Adodb_Connection.Execute(Query)

      Return True
    Catch ex As Exception
      ' Any failure, whether in the lookups or in the UPDATE, is swallowed and reported only as
      ' False.
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Cria o job para realizar atualizações de segmentos de media tensão
  ''' </summary>
  Sub Create_Job_Upd_Segment_Medium_Voltage(Optional Id_Segment_Medium_Voltage As Double = Nothing)
    Dim Query = String.Empty

    ' The segment id defaults to Nothing, which for a Double is 0. Called without an argument, the
    ' event name ends in `_0` and both procedures receive 0.
    Try
      ' The event name carries the time to the second, the user id and the segment id; a failure
      ' is shown below.
      Query = "CREATE DEFINER=`" & Clas_MySQL.MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & Clas_Main.Usuario.Id & "_" & CLng(Id_Segment_Medium_Voltage) & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbCrLf &
              "DO BEGIN " & vbCrLf &
              "  CALL `upd_segment_medium_voltage_dlo`(" & Id_Segment_Medium_Voltage & ");" & vbCrLf &
              "  CALL `upd_segment_medium_voltage_type_install`(" & Id_Segment_Medium_Voltage & ");" & vbCrLf &
              "END;"

      ' The event runs once at its scheduled time, calling `upd_segment_medium_voltage_dlo` and
      ' then `upd_segment_medium_voltage_type_install` for the same id.
      Clas_MySQL.Adodb_Connection.Execute(Query)
    Catch ex As Exception
      ' An event name that already exists makes creation fail, and that error reaches this message
      ' box. This happens with the same user, segment and second.
      MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

#End Region

End Module
