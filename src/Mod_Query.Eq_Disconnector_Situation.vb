' Records a disconnector's new situation and position and, for an install or a removal, its unit
' links and movement dates, then can schedule follow-up work as a database event.
' Upd_Eq_Disconnector_Situation first reads codes and descriptions by id from lookup tables. It
' then writes them in one multi-table UPDATE over the equipment table and its _del, _dlo and _pat
' companions, joined on the same id, between START TRANSACTION and COMMIT. After the commit, a
' positive disconnector unit id triggers Upd_Simbology_File_Disconnector, whose result becomes the
' return value. Create_Job_Upd_Eq_Disconnector builds a one-shot MySQL event that calls two stored
' procedures for the equipment two seconds later.
Imports Falcon_Sup
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

  ''' <summary>
  ''' Atualiza a situação, a posição e a unidade do equipamento seccionador
  ''' </summary>
  ''' <param name="Id_Situation_Eq_Disconnector">Identificador da situação a ser gravada</param>
  ''' <param name="Date_Value">Valor da data</param>
  ''' <returns>True se a atualização foi concluída</returns>
  Public Function Upd_Eq_Disconnector_Situation(ByVal Id_Eq_Disconnector As Double,
                                                ByVal Id_Un_Disconnector As Double,
                                                ByVal Id_Un_Transformer As Double,
                                                ByVal Id_Un_Regulator As Double,
                                                ByVal Id_Un_Compensator_Reactive As Double,
                                                ByVal Type_Mov_Eq As String,
                                                ByVal Id_Situation_Eq_Disconnector As Long,
                                                ByVal Id_Position_Eq_Disconnector As Long,
                                                Optional ByVal Date_Value As Date = Nothing) As Boolean
    '----------------------------------------------------------------------------------------------------
    Dim Ok As Boolean = True
    ' Ok stays True unless the symbology refresh after the commit returns False. StrSQL collects
    ' the UPDATE text in pieces, and each SET piece appended below begins with a comma so it
    ' continues the list.
    Dim StrSQL As String = String.Empty
    '----------------------------------------------------------------------------------------------------
    Dim Sigla_Un As String = String.Empty
    ' Installation code and description of the disconnector unit, filled only when
    ' Id_Un_Disconnector is positive and otherwise left empty.
    Dim Desc_Un As String = String.Empty
    '----------------------------------------------------------------------------------------------------
    Dim Nome_SitEqTran As String = String.Empty
    ' Hold the installation code and description read from the transformer unit table, filled only
    ' when the transformer id is the first positive unit id.
    Dim Desc_SitEqTran As String = String.Empty
    '----------------------------------------------------------------------------------------------------
    Dim Nome_SitEqReg As String = String.Empty
    ' Hold the regulator unit's installation code and description, filled only when the
    ' disconnector and transformer ids are both zero or negative.
    Dim Desc_SitEqReg As String = String.Empty
    '----------------------------------------------------------------------------------------------------
    Dim Nome_SitEqCapSerie As String = String.Empty
    ' Hold the reactive compensator unit's installation code and description, filled only when the
    ' three unit ids checked before it are all non-positive.
    Dim Desc_SitEqCapSerie As String = String.Empty
    '----------------------------------------------------------------------------------------------------
    Dim Sigla_SitEqSec As String = String.Empty
    ' Code and description of the requested situation, written to the situation columns of the
    ' main table.
    Dim Desc_SitEqSec As String = String.Empty
    '----------------------------------------------------------------------------------------------------
    Dim Sigla_PosSec As String = String.Empty
    ' Code and description of the requested position, fetched even when the position id is zero.
    Dim Desc_PosSec As String = String.Empty
    '----------------------------------------------------------------------------------------------------
    Try
      'Retorno da unidade
      '----------------------------------------------------------------------------------------------------
      If (Id_Un_Disconnector > 0) Then
        ' The ElseIf chain reads at most one unit: the first with a positive id, in the order
        ' disconnector, transformer, regulator, compensator. For example, with disconnector 0 and
        ' transformer 12, only transformer row 12 is read. Any later positive ids keep empty names
        ' when the install branch writes them.
        Sigla_Un = Get_Value_Field_Table("`instalacao`", CO_Table_Un_Seccionador, "`id` = " & Id_Un_Disconnector, "", Clas_Main.Integracao.BD_Falcon, False, False)
        ' A separate Get_Value_Field_Table call on the same row fetches its description.
        Desc_Un = Get_Value_Field_Table("`descricao`", CO_Table_Un_Seccionador, "`id` =" & Id_Un_Disconnector, "", Clas_Main.Integracao.BD_Falcon, False, False)
        '----------------------------------------------------------------------------------------------------
      ElseIf (Id_Un_Transformer > 0) Then
        ' Reached only when the disconnector unit id is zero or negative.
        Nome_SitEqTran = Get_Value_Field_Table("`instalacao`", CO_Table_Un_Transformador, "`id` = " & Id_Un_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Desc_SitEqTran = Get_Value_Field_Table("`descricao`", CO_Table_Un_Transformador, "`id` =" & Id_Un_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, False)
        '----------------------------------------------------------------------------------------------------
      ElseIf (Id_Un_Regulator > 0) Then
        ' Reached only when the disconnector and transformer unit ids are both non-positive.
        Nome_SitEqReg = Get_Value_Field_Table("`instalacao`", CO_Table_Un_Regulador, "`id` = " & Id_Un_Regulator, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Desc_SitEqReg = Get_Value_Field_Table("`descricao`", CO_Table_Un_Regulador, "`id` =" & Id_Un_Regulator, "", Clas_Main.Integracao.BD_Falcon, False, False)
        '----------------------------------------------------------------------------------------------------
      ElseIf (Id_Un_Compensator_Reactive > 0) Then
        ' This is the last alternative. If all four unit ids are non-positive, no unit lookup
        ' happens and every unit name stays empty.
        Nome_SitEqCapSerie = Get_Value_Field_Table("`instalacao`", CO_Table_Un_Compensador_Reativo, "`id` = " & Id_Un_Compensator_Reactive, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Desc_SitEqCapSerie = Get_Value_Field_Table("`descricao`", CO_Table_Un_Compensador_Reativo, "`id` =" & Id_Un_Compensator_Reactive, "", Clas_Main.Integracao.BD_Falcon, False, False)
        '----------------------------------------------------------------------------------------------------
      End If
      '----------------------------------------------------------------------------------------------------
      Sigla_SitEqSec = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Eq_Seccionador, "`id` = " & Id_Situation_Eq_Disconnector, "", Clas_Main.Integracao.BD_Falcon, False, False)
      ' The situation and position lookups run whatever the unit ids are, even for an id of zero,
      ' whose id column the IIf checks later set to NULL.
      Desc_SitEqSec = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Eq_Seccionador, "`id` = " & Id_Situation_Eq_Disconnector, "", Clas_Main.Integracao.BD_Falcon, False, False)
      '----------------------------------------------------------------------------------------------------
      Sigla_PosSec = Get_Value_Field_Table("`sigla`", CO_Table_Posicao_Eq_Seccionador, "`id` = " & Id_Position_Eq_Disconnector, "", Clas_Main.Integracao.BD_Falcon, False, False)
      ' All lookups finish before START TRANSACTION, so these reads are not part of the
      ' transaction that holds the UPDATE.
      Desc_PosSec = Get_Value_Field_Table("`descricao`", CO_Table_Posicao_Eq_Seccionador, "`id` = " & Id_Position_Eq_Disconnector, "", Clas_Main.Integracao.BD_Falcon, False, False)
      '----------------------------------------------------------------------------------------------------
      'Inicia a transação
      '----------------------------------------------------------------------------------------------------
      Adodb_Connection.Execute("START TRANSACTION")
      '----------------------------------------------------------------------------------------------------
      'Update da tabela em DIC 
      '----------------------------------------------------------------------------------------------------
      StrSQL = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Seccionador.Replace("`", "") & "` `t1`, " & vbCrLf _
               & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Seccionador.Replace("`", "") & "_del` `t2`, " & vbCrLf _
               & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Seccionador.Replace("`", "") & "_dlo` `t3`, " & vbCrLf _
               & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Eq_Seccionador.Replace("`", "") & "_pat` `t4` SET " & vbCrLf _
               & "  `t1`.`id_situacao_eq_seccionador` = " & IIf(Id_Situation_Eq_Disconnector > 0, Id_Situation_Eq_Disconnector, "NULL") & vbCrLf _
               & ", `t1`.`sg_situacao_eq_seccionador` = " & Clas_Main.Set_String_MySql_Id(Id_Situation_Eq_Disconnector, Sigla_SitEqSec, True) & vbCrLf _
               & ", `t1`.`ds_situacao_eq_seccionador` = " & Clas_Main.Set_String_MySql_Id(Id_Situation_Eq_Disconnector, Desc_SitEqSec, True) & vbCrLf _
               & ", `t1`.`id_posicao_eq_seccionador` = " & IIf(Id_Position_Eq_Disconnector > 0, Id_Position_Eq_Disconnector, "NULL") & vbCrLf _
               & ", `t1`.`sg_posicao_eq_seccionador` = " & Clas_Main.Set_String_MySql_Id(Id_Position_Eq_Disconnector, Sigla_PosSec, True) & vbCrLf _
               & ", `t1`.`ds_posicao_eq_seccionador` = " & Clas_Main.Set_String_MySql_Id(Id_Position_Eq_Disconnector, Desc_PosSec, True) & vbCrLf
      '----------------------------------------------------------------------------------------------------
      'instalacao
      If (Type_Mov_Eq = CO_Rule_Mov_Eq_Install) Then
        ' In the install branch, each unit id column gets its id when positive and NULL otherwise.
        ' With transformer 12 and the other ids 0, id_un_transformador becomes 12 and the other
        ' three id columns become NULL. The same Date_Value, formatted with the True flag, goes to
        ' dt_instalacao in _dlo and dt_imobilizacao in _pat.
        StrSQL += ", `t1`.`id_un_seccionador` = " & IIf(Id_Un_Disconnector > 0, Id_Un_Disconnector, "NULL") & vbCrLf _
                  & ", `t1`.`in_un_seccionador` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Disconnector, Sigla_Un, True) & vbCrLf _
                  & ", `t1`.`ds_un_seccionador` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Disconnector, Desc_Un, True) & vbCrLf _
                  & ", `t1`.`id_un_transformador` = " & IIf(Id_Un_Transformer > 0, Id_Un_Transformer, "NULL") & vbCrLf _
                  & ", `t1`.`in_un_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Transformer, Nome_SitEqTran, True) & vbCrLf _
                  & ", `t1`.`ds_un_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Transformer, Desc_SitEqTran, True) & vbCrLf _
                  & ", `t1`.`id_un_regulador` = " & IIf(Id_Un_Regulator > 0, Id_Un_Regulator, "NULL") & vbCrLf _
                  & ", `t1`.`in_un_regulador` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Regulator, Nome_SitEqReg, True) & vbCrLf _
                  & ", `t1`.`ds_un_regulador` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Regulator, Desc_SitEqReg, True) & vbCrLf _
                  & ", `t1`.`id_un_compensador_reativo` = " & IIf(Id_Un_Compensator_Reactive > 0, Id_Un_Compensator_Reactive, "NULL") & vbCrLf _
                  & ", `t1`.`in_un_compensador_reativo` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Compensator_Reactive, Nome_SitEqCapSerie, True) & vbCrLf _
                  & ", `t1`.`ds_un_compensador_reativo` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Compensator_Reactive, Desc_SitEqCapSerie, True) & vbCrLf _
                  & ", `t3`.`dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, True) & "'" & vbCrLf _
                  & ", `t4`.`dt_imobilizacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, True) & "'" & vbCrLf
        '----------------------------------------------------------------------------------------------------
        'remocao
      ElseIf (Type_Mov_Eq = CO_Rule_Mov_Eq_Remove) Then
        ' The removal branch clears every unit column whatever ids were passed. It stamps
        ' dt_retirado and dt_movimentacao with Date_Value formatted using the False flag, but
        ' dt_desativacao using True. Any other Type_Mov_Eq value skips both branches, so only the
        ' situation and position columns change.
        StrSQL += ", `t1`.`id_un_seccionador` = null " & vbCrLf _
                  & ", `t1`.`in_un_seccionador` = null" & vbCrLf _
                  & ", `t1`.`ds_un_seccionador` = null" & vbCrLf _
                  & ", `t1`.`id_un_transformador` = null " & vbCrLf _
                  & ", `t1`.`in_un_transformador` = null" & vbCrLf _
                  & ", `t1`.`ds_un_transformador` = null" & vbCrLf _
                  & ", `t1`.`id_un_regulador` = null " & vbCrLf _
                  & ", `t1`.`in_un_regulador` = null" & vbCrLf _
                  & ", `t1`.`ds_un_regulador` = null" & vbCrLf _
                  & ", `t1`.`id_un_compensador_reativo` = null " & vbCrLf _
                  & ", `t1`.`in_un_compensador_reativo` = null" & vbCrLf _
                  & ", `t1`.`ds_un_compensador_reativo` = null" & vbCrLf _
                  & ", `t3`.`dt_retirado` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf _
                  & ", `t3`.`dt_movimentacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbCrLf _
                  & ", `t4`.`dt_desativacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, True) & "'" & vbCrLf
      End If
      '----------------------------------------------------------------------------------------------------
      StrSQL += Set_User_Table_Name("", "`t1`") & vbCrLf
      ' The fragments returned by Set_User_Table_Name for aliases t1, t2 and t3 are placed after
      ' the SET list and before WHERE.
      StrSQL += Set_User_Table_Name("", "`t2`") & vbCrLf
      ' No fragment is added for t4, so the _pat row gets only the date set by the install or
      ' remove branch. The WHERE that follows needs a row with the equipment id in all four
      ' tables. If any is missing, the join matches nothing and no row changes, yet COMMIT still
      ' runs and the method can still return True.
      StrSQL += Set_User_Table_Name("", "`t3`") & vbCrLf
      '----------------------------------------------------------------------------------------------------
      StrSQL += " WHERE `t2`.`id` = `t1`.`id` " _
              & "  AND `t3`.`id` = `t1`.`id` " _
              & "  AND `t4`.`id` = `t1`.`id` " _
              & "  AND `t1`.`id` = " & Id_Eq_Disconnector
      '----------------------------------------------------------------------------------------------------
      Adodb_Connection.Execute(StrSQL)
      '----------------------------------------------------------------------------------------------------
      'Finaliza a transação
      '----------------------------------------------------------------------------------------------------
      Adodb_Connection.Execute("COMMIT")
      '----------------------------------------------------------------------------------------------------
      If (Id_Un_Disconnector > 0) Then Ok = Upd_Simbology_File_Disconnector(CLng(Id_Un_Disconnector))
      '----------------------------------------------------------------------------------------------------
      Return Ok
      '----------------------------------------------------------------------------------------------------
    Catch Ex As Exception
      '----------------------------------------------------------------------------------------------------
      With Adodb_Connection
        '----------------------------------------------------------------------------------------------------
        If (.Errors.Count > 0) Then
          '----------------------------------------------------------------------------------------------------
          MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
          '----------------------------------------------------------------------------------------------------
          Adodb_Connection.Execute("ROLLBACK")
          '----------------------------------------------------------------------------------------------------
        Else
          '----------------------------------------------------------------------------------------------------
          MessageBox.Show("Erro: " & Ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
          ' Both branches show an error and roll back. The message is the last entry of the ADO
          ' Errors collection when it has any, otherwise the exception message. ROLLBACK is sent
          ' even when the failure came from a lookup before START TRANSACTION, and the method then
          ' returns False. A False from the symbology refresh after COMMIT leaves the committed
          ' update in place.
          Adodb_Connection.Execute("ROLLBACK")
          '----------------------------------------------------------------------------------------------------
        End If
        '----------------------------------------------------------------------------------------------------
      End With
      '----------------------------------------------------------------------------------------------------
      Return False
      '----------------------------------------------------------------------------------------------------
    End Try
    '----------------------------------------------------------------------------------------------------
  End Function
  ''' <summary>
  ''' Cria um job para executar as consulta em segundo plano
  ''' </summary>
  Public Sub Create_Job_Upd_Eq_Disconnector(Optional ByVal Id_Eq_Disconnector As Double = 0)
    '----------------------------------------------------------------------------------------------------
    Dim StrSQL As String = String.Empty
    '----------------------------------------------------------------------------------------------------
    Try
      '----------------------------------------------------------------------------------------------------
      StrSQL = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` " _
               & "EVENT `job_tup_" & _
               CO_Table_Eq_Seccionador.ToLower.Replace("`", "") _
               & "_" & Format(Now(), "yyyyMMddHHmmss") _
               & "_" & Usuario.Id & "_" & CLng(Id_Eq_Disconnector) & "` ON SCHEDULE " _
               & "AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbCrLf _
               & "DO BEGIN " & vbCrLf _
               & "  CALL `upd_eq_disconnector_dlo`(" & Id_Eq_Disconnector & ");" & vbCrLf _
               & "  CALL `upd_eq_disconnector_type_install`(" & Id_Eq_Disconnector & ");" & vbCrLf _
               & "END;"
      '----------------------------------------------------------------------------------------------------
      Adodb_Connection.Execute(StrSQL)
      '----------------------------------------------------------------------------------------------------
    Catch Ex As Exception
      '----------------------------------------------------------------------------------------------------
      MessageBox.Show("Erro: " & Ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
      '----------------------------------------------------------------------------------------------------
    End Try
    '----------------------------------------------------------------------------------------------------
  End Sub

End Module
