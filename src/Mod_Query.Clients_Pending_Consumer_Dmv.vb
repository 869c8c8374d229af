' Query helpers for pending meter and client movements and for consumer-unit DMV records. Each
' builds MySQL text by string concatenation and runs it through the shared Adodb_Connection or the
' Get_Value_Field_Table lookup. One function reads back the stored timestamp of a pending meter
' swap within a calendar day, and one schedules a one-shot server event that later marks a pending
' deactivation as checked. Another looks for an earlier unchecked movement on the same meter,
' first among meter swaps and then among new connections, and returns a Portuguese warning text or
' an empty string. The last inserts a DMV row and then updates the consumer unit's situation and
' position according to the movement rule.
Imports ADODB
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_Mask
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos
Imports Falcon_Dic.Clas_Acess
Imports Falcon_Dic.Mod_Business_Rules
Imports Falcon_Dic.Clas_Dmv

Partial Public Module Mod_Query

    ''' <summary>
    ''' Finds the stored dt_movimento of a pending meter swap that matches the id and the new/old
    ''' meter pair and falls anywhere on the same calendar day as Dt_Moviment. Dt_Moviment itself
    ''' goes in the argument slot where the other lookups in this module pass "" or "1900-01-01".
    ''' </summary>
    Public Function Get_Clients_Meterage_Pending_Dt_Moviment(ByVal Id As Double, ByVal Id_Meterage_New As Long, ByVal Id_Meterage_Old As Long, ByVal Dt_Moviment As Date) As Date
        ' The time of day is dropped and the bounds are rebuilt as text and converted back to
        ' Date. A movement given at 14:30 yields a range from 00:00:00 to 23:59:59 of that day, so
        ' the time that comes back is the stored one, not the caller's.
        Dim Dt_Begin As Date = Format(Dt_Moviment, "dd/MM/yyyy") & " 00:00:00"
        Dim Dt_End As Date = Format(Dt_Moviment, "dd/MM/yyyy") & " 23:59:59"
        Return Get_Value_Field_Table("dt_movimento", CO_Table_Clientes_Medidores_Pendentes, "`id` = " & Id & " AND `id_eq_medidor_new` = " & Id_Meterage_New & " AND `id_eq_medidor_old` = " & Id_Meterage_Old & " AND `dt_movimento` BETWEEN '" & Set_Date_MySql(Dt_Begin, True) & "' AND '" & Set_Date_MySql(Dt_End, True) & "'", Dt_Moviment, Integracao.BD_Falcon, False, True)
    End Function

    ''' <summary>
    ''' Does not update the row directly. It creates a one-time MySQL event that runs the update on
    ''' the server two seconds later, so the row still has verifica = 0 when this sub returns, and a
    ''' failure inside the event body is never reported here.
    ''' </summary>
    Public Sub Upd_Clients_Pending_Disable(ByVal Id As Double, ByVal Id_Meterage As Long, ByVal Id_Call_Extension As Long, ByVal Dt_Moviment As Date)
        Dim Sql_App As String = String.Empty
        Try
            ' The event name is fixed per Usuario.Identify and client Id, so a second call for the
            ' same client within the two seconds fails because an event of that name already
            ' exists. Backticks are stripped so the names cannot end the quoted identifier.
            Sql_App = "CREATE DEFINER=`" & MySql_User_Name.Replace("`", "") & "`@`%` EVENT `job_tup_cpd_" & Usuario.Identify & "_" & Id & "` ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbNewLine & "DO BEGIN " & vbNewLine
            ' Unlike the day range in Get_Clients_Meterage_Pending_Dt_Moviment, the row is matched
            ' by equality on dt_movimento, together with id, meter and call extension.
            Sql_App = Sql_App & "  UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Clientes_Pendentes_Desativacao.Replace("`", "") & "` SET `verifica` = 1 WHERE `id` = " & Id & " AND `id_eq_medidor` = " & Id_Meterage & " AND `id_ramal_ligacao` = " & Id_Call_Extension & " AND `dt_movimento` = '" & Set_Date_MySql(Dt_Moviment, True) & "';"
            Sql_App = Sql_App & "END;"
            Adodb_Connection.Execute(Sql_App)
        Catch ex As Exception
            ' Errors are only shown to the user, and the sub returns nothing, so the caller cannot
            ' tell whether the event was created. The latest provider error on the connection,
            ' when there is one, is shown in preference to the .NET exception text.
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        End Try
    End Sub

    ''' <summary>
    ''' Returns a warning text when an earlier unchecked movement uses the same meter, or an empty
    ''' string when there is none. Meter swaps are searched first, and pending new connections are
    ''' searched only if no swap is found.
    ''' </summary>
    Public Function Get_Clients_Pending_Eq_Medidor_Dependent(ByVal Id_Eq_Medidor As Double, ByVal Dt_Moviment_Previous As Date) As String
        Dim Retorno As String = String.Empty
        Dim Zlc As String = String.Empty
        Dim Dt_Moviment As Date = Nothing
        Dim Sql As String = String.Empty
        ' The meter matches whether it is the incoming or the outgoing one. Only movements
        ' strictly earlier than Dt_Moviment_Previous that are still unchecked (verifica = 0)
        ' qualify.
        Sql = "`dt_movimento` < '" & Set_Date_MySql(Dt_Moviment_Previous, False) & "' AND `verifica` = 0 AND " & Id_Eq_Medidor & " IN(`id_eq_medidor_new`, `id_eq_medidor_old`)"
        ' zlc and the date come from two separate lookups with the same filter. An empty zlc is
        ' what signals that nothing matched.
        Zlc = Get_Value_Field_Table("`zlc`", CO_Table_Clientes_Medidores_Pendentes, Sql, "", Integracao.BD_Falcon, False, True)
        Dt_Moviment = Get_Value_Field_Table("`dt_movimento`", CO_Table_Clientes_Medidores_Pendentes, Sql, "1900-01-01", Integracao.BD_Falcon, False, True)
        If Zlc.Trim.Length = 0 Then
            ' New connections count only from CO_Criterion_Date_Implemented_System onward and
            ' strictly before Dt_Moviment_Previous. Here the meter must be the connection's own
            ' id_eq_medidor.
            Sql = "`dt_conexao` >= '" & Set_Date_MySql(CO_Criterion_Date_Implemented_System.Date, False) & "' AND `verifica` = 0 AND `id_eq_medidor` = " & Id_Eq_Medidor & " AND `dt_conexao` < '" & Set_Date_MySql(Dt_Moviment_Previous, False) & "'"
            Zlc = Get_Value_Field_Table("`zlc`", CO_Table_Clientes_Pendentes, Sql, "", Integracao.BD_Falcon, False, True)
            Dt_Moviment = Get_Value_Field_Table("`dt_conexao`", CO_Table_Clientes_Pendentes, Sql, "1900-01-01", Integracao.BD_Falcon, False, True)
            ' The zlc is printed in 3.2.6 groups, so it must hold at least 11 characters or
            ' Substring throws, and nothing here catches that. For example, 12345678901 prints as
            ' 123.45.678901.
            If Zlc.Trim.Length > 0 Then Retorno = "Existe uma movimentação de ligação nova pendente anterior a essa que utiliza o mesmo medidor." & vbNewLine & "Z.L.C.: " & Zlc.Substring(0, 3) & "." & Zlc.Substring(3, 2) & "." & Zlc.Substring(5, 6) & vbNewLine & "Data: " & Format(Dt_Moviment.Date, "dd/MM/yyyy")
        Else
            ' Reached only when the meter-swap lookup found a zlc, so the date shown is that
            ' swap's dt_movimento. The same 11-character requirement applies.
            Retorno = "Existe uma movimentação de medidor pendente anterior a essa que utiliza o mesmo medidor." & vbNewLine & "Z.L.C.: " & Zlc.Substring(0, 3) & "." & Zlc.Substring(3, 2) & "." & Zlc.Substring(5, 6) & vbNewLine & "Data: " & Format(Dt_Moviment.Date, "dd/MM/yyyy")
        End If
        Return Retorno
    End Function

    ''' <summary>
    ''' Inserts one DMV record for a consumer unit, then moves the unit's situation and position
    ''' according to Rule_Mov, and returns the result of that update. False comes back for a Nothing
    ''' argument, after any exception, and for a rule other than install or remove even when the
    ''' insert succeeded.
    ''' </summary>
    Public Function Add_Un_consumer_Dmv(ByVal Dmv_Parameters As Dmv_Parameters) As Boolean
        Dim Retorno As Boolean = False
        Dim Sql As String = String.Empty
        Try
            If Not IsNothing(Dmv_Parameters) Then
                Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Consumidor_Dmv.Replace("`", "") & "` SET " & vbNewLine
                Sql = Sql & "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbNewLine
                Sql = Sql & ", `id_un_consumidor` = " & Dmv_Parameters.Id_Table & vbNewLine
                Sql = Sql & ", `ds_un_consumidor` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Table, Dmv_Parameters.Ds_Table, True) & vbNewLine
                Sql = Sql & ", `dt_movimento` = '" & Set_Date_MySql(Dmv_Parameters.Dt_Moviment, True) & "'" & vbNewLine
                Sql = Sql & ", `id_tipo_unc_movimento` = " & Dmv_Parameters.Id_Type_Unc_Movement & vbNewLine
                Sql = Sql & ", `sg_tipo_unc_movimento` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Type_Unc_Movement, Dmv_Parameters.Sg_Type_Unc_Movement, True) & vbNewLine
                Sql = Sql & ", `ds_tipo_unc_movimento` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Type_Unc_Movement, Dmv_Parameters.Ds_Type_Unc_Movement, True) & vbNewLine
                Sql = Sql & ", `observacao` = '" & Set_String_MySql(Dmv_Parameters.Observation, True) & "'" & vbNewLine
                ' Optional ids follow one pattern: a positive id is written as a number, and zero
                ' or a negative value becomes NULL. The matching descriptive columns go through
                ' Set_String_MySql_Id with that same id.
                Sql = Sql & ", `id_pat` = " & IIf(Dmv_Parameters.Id_Pat > 0, Dmv_Parameters.Id_Pat, "NULL") & vbNewLine
                Sql = Sql & ", `ds_pat` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Pat, Dmv_Parameters.Ds_Pat, False) & vbNewLine
                Sql = Sql & ", `id_pat_det` = " & IIf(Dmv_Parameters.Id_Pat_Det > 0, Dmv_Parameters.Id_Pat_Det, "NULL") & vbNewLine
                Sql = Sql & ", `modelo` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Pat_Det, Dmv_Parameters.Pat_Model, False) & vbNewLine
                Sql = Sql & ", `ordem` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Pat_Det, Dmv_Parameters.Pat_Orden, False) & vbNewLine
                Sql = Sql & ", `sub_ordem` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Pat_Det, Dmv_Parameters.Pat_Sub_Orden, False) & vbNewLine
                Sql = Sql & ", `id_seq_fatd` = " & IIf(Dmv_Parameters.Id_Sequence_Os > 0, Dmv_Parameters.Id_Sequence_Os, "NULL") & vbNewLine
                Sql = Sql & ", `id_os_fatd` = " & IIf(Dmv_Parameters.Protocol > 0, Dmv_Parameters.Protocol, "NULL") & vbNewLine
                Sql = Sql & ", `id_sub_os_fatd` = " & IIf(Dmv_Parameters.SubProtocol > 0, Dmv_Parameters.SubProtocol, "NULL") & vbNewLine
                Sql = Sql & ", `id_regiao` = " & IIf(Dmv_Parameters.Id_Region > 0, Dmv_Parameters.Id_Region, "NULL") & vbNewLine
                Sql = Sql & ", `sg_regiao` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Region, Dmv_Parameters.Sg_Region, True) & vbNewLine
                Sql = Sql & ", `ds_regiao` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Region, Dmv_Parameters.Ds_Region, True) & vbNewLine
                Sql = Sql & ", `id_tipo_situacao_dmv` = " & IIf(Dmv_Parameters.Id_Type_Situation_Dmv > 0, Dmv_Parameters.Id_Type_Situation_Dmv, "NULL") & vbNewLine
                Sql = Sql & ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Type_Situation_Dmv, Dmv_Parameters.Sg_Type_Situation_Dmv, True) & vbNewLine
                Sql = Sql & ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Type_Situation_Dmv, Dmv_Parameters.Ds_Type_Situation_Dmv, True) & vbNewLine
                Sql = Sql & ", `id_laudo_almox` = " & IIf(Dmv_Parameters.Id_Report_Warehouse > 0, Dmv_Parameters.Id_Report_Warehouse, "NULL") & vbNewLine
                Sql = Sql & ", `ds_laudo_almox` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Report_Warehouse, Dmv_Parameters.Ds_Report_Warehouse, True) & vbNewLine
                Sql = Sql & ", `id_saida_almox` = " & IIf(Dmv_Parameters.Id_Out_Warehouse > 0, Dmv_Parameters.Id_Out_Warehouse, "NULL") & vbNewLine
                Sql = Sql & ", `ds_saida_almox` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Out_Warehouse, Dmv_Parameters.Ds_Out_Warehouse, True) & vbNewLine
                Sql = Sql & ", `id_situacao_un_consumidor` = " & IIf(Dmv_Parameters.Id_Situation_Table > 0, Dmv_Parameters.Id_Situation_Table, "NULL") & vbNewLine
                Sql = Sql & ", `sg_situacao_un_consumidor` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Situation_Table, Dmv_Parameters.Sg_Situation_Table, True) & vbNewLine
                Sql = Sql & ", `ds_situacao_un_consumidor` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Situation_Table, Dmv_Parameters.Ds_Situation_Table, True) & vbNewLine
                Sql = Sql & ", `id_posicao_un_consumidor` = " & IIf(Dmv_Parameters.Id_Position_Table > 0, Dmv_Parameters.Id_Position_Table, "NULL") & vbNewLine
                Sql = Sql & ", `sg_posicao_un_consumidor` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Position_Table, Dmv_Parameters.Sg_Position_Table, True) & vbNewLine
                Sql = Sql & ", `ds_posicao_un_consumidor` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Position_Table, Dmv_Parameters.Ds_Position_Table, True) & vbNewLine
                ' zlc is stored as zone, book and account joined with no separator, and each of
                ' the three parts also gets its own column.
                Sql = Sql & ", `zlc` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Table, Dmv_Parameters.Identifier_Zone & Dmv_Parameters.Identifier_Book & Dmv_Parameters.Identifier_Account, True) & vbNewLine
                Sql = Sql & ", `zona` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Table, Dmv_Parameters.Identifier_Zone, True) & vbNewLine
                Sql = Sql & ", `livro` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Table, Dmv_Parameters.Identifier_Book, True) & vbNewLine
                Sql = Sql & ", `conta` = " & Set_String_MySql_Id(Dmv_Parameters.Id_Table, Dmv_Parameters.Identifier_Account, True) & vbNewLine
                ' Each date column is written only when its date is after 1900-01-01. An unset
                ' Date (year 1) or the 1900 value leaves the column out of the INSERT entirely.
                ' The literal reads the same whether it is parsed as day/month or month/day.
                Sql = Sql & IIf(Dmv_Parameters.Dt_Conection.Date > CDate("01/01/1900"), ", `dt_conexao` = '" & Set_Date_MySql(Dmv_Parameters.Dt_Conection, True) & "'" & vbNewLine, "")
                Sql = Sql & IIf(Dmv_Parameters.Dt_Turn_Off.Date > CDate("01/01/1900"), ", `dt_desligamento` = '" & Set_Date_MySql(Dmv_Parameters.Dt_Turn_Off, True) & "'" & vbNewLine, "")
                Sql = Sql & IIf(Dmv_Parameters.Dt_Deactivates.Date > CDate("01/01/1900"), ", `dt_desativacao` = '" & Set_Date_MySql(Dmv_Parameters.Dt_Deactivates, True) & "'" & vbNewLine, "")
                Sql = Sql & ", `padrao` = 0" & vbNewLine
                Sql = Sql & ", `ativo` = 1" & vbNewLine
                Sql = Sql & Set_User_Table_Name("", "")
                Adodb_Connection.Execute(Sql)
                ' Install sets the unit to turned on with the turned-on position. Remove sets the
                ' turned-off position and chooses disabled when Deactivates is set, otherwise
                ' temporarily off.
                If Dmv_Parameters.Rule_Mov = CO_Rule_Mov_Eq_Install Then
                    Retorno = Upd_Un_Consumer_Situation(Dmv_Parameters.Id_Table, Id_Un_Consumer_Situation_Turn_On, Id_Un_Consumer_Position_In_Turn_On, Dmv_Parameters.Dt_Moviment)
                ElseIf Dmv_Parameters.Rule_Mov = CO_Rule_Mov_Eq_Remove Then
                    ' IIf returns Object, so CLng converts the chosen situation id back to Long
                    ' before the call.
                    Retorno = Upd_Un_Consumer_Situation(Dmv_Parameters.Id_Table, CLng(IIf(Dmv_Parameters.Deactivates, Id_Un_Consumer_Situation_Disable, Id_Un_Consumer_Situation_Temporarily_Off)), Id_Un_Consumer_Position_In_Turn_Off, Dmv_Parameters.Dt_Moviment)
                End If
            End If
        Catch ex As Exception
            ' ROLLBACK is sent only when the connection reports provider errors; an exception
            ' raised on the .NET side just shows its message. In both cases the function returns
            ' False.
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    .Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            Return False
        End Try
        Return Retorno
    End Function

End Module
