' Copies a connection extension's `sigla` and `descricao` onto consumer-unit detail rows in the
' `_dlo` table, either for one consumer unit or for every unit that currently points at a given
' extension. Both functions read the two text values first with Mod_Hand.Get_Value_Field_Table,
' then run one multi-table UPDATE on the shared Clas_MySQL.Adodb_Connection. Both return True on
' success. On failure they show a message box and return False. Only the group version wraps its
' work in an explicit transaction and rolls back on error.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Upd_Un_Consumer_Call_Extension"
    ''' <summary>
    ''' Sets the extension fields on the `_dlo` row of one consumer unit, joined to the main table
    ''' by equal `id`. Passing an extension id of 0 or less writes NULL into `id_ramal_ligacao`.
    ''' </summary>
    Public Function Upd_Un_Consumer_Call_Extension(Id_Call_Extension As Double, _
                                                   Id_Un_Consumer As Double) As Boolean
        Dim Ds_Call_Extension As String = String.Empty
        Dim Sg_Call_Extension As String = String.Empty
        Dim Sql As String = String.Empty
        Try
            ' The variable names are crossed with their contents: Ds_ holds `sigla`, which goes to
            ' `sg_ramal_ligacao`, and Sg_ holds `descricao`, which goes to `ds_ramal_ligacao`.
            ' Keep that pairing if either is renamed.
            Ds_Call_Extension = CStr(Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                                    Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                                    "`id` = " & Id_Call_Extension,
                                                                    "",
                                                                    Clas_Main.Integracao.BD_Falcon,
                                                                    False,
                                                                    False))
            Sg_Call_Extension = CStr(Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                                    Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                                    "`id` = " & Id_Call_Extension,
                                                                    "",
                                                                    Clas_Main.Integracao.BD_Falcon,
                                                                    False,
                                                                    False))
            ' Backticks are stripped from the schema and table names before they are wrapped in
            ' backticks again, so names stored with or without quoting give the same SQL. Only
            ' `t2` columns are listed in SET. The Set_User_Table_Name output for each alias is
            ' appended after that list. IIf evaluates both branches and yields an Object: an id of
            ' 7 concatenates as "7", while 0 gives the literal NULL.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "` `t1`, " & vbNewLine & _
                  Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "_dlo` `t2` SET" & vbNewLine & _
                  "  `t2`.`id_ramal_ligacao` = " & IIf(Id_Call_Extension > 0, Id_Call_Extension, "NULL") & vbNewLine & _
                  ", `t2`.`sg_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension, Ds_Call_Extension, True) & vbNewLine & _
                  ", `t2`.`ds_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension, Sg_Call_Extension, True) & vbNewLine & _
                  Mod_Head.Set_User_Table_Name("", "`t1`") & vbNewLine & _
                  Mod_Head.Set_User_Table_Name("", "`t2`") & vbNewLine & _
                  " WHERE `t2`.`id` = `t1`.`id`" & vbNewLine & _
                  "   AND `t1`.`id` =" & Id_Un_Consumer
            ' Runs without an explicit transaction, so the single UPDATE is its own unit of work.
            Clas_MySQL.Adodb_Connection.Execute(Sql)
            Return True
        Catch Ex As Exception
            ' Prefers the last ADO provider error over the .NET message, because the driver's
            ' description is usually the more specific text.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString,
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & Ex.Message,
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                End If
            End With
            Return False
        End Try
    End Function

#End Region

#Region "Upd_Un_Consumer_Group_Call_Extension"
    ''' <summary>
    ''' Re-points every `_dlo` row whose `id_ramal_ligacao` equals the old id so that it carries the
    ''' new extension's id and text. An old id of 0 matches no NULL rows, because SQL equality never
    ''' matches NULL.
    ''' </summary>
    Public Function Upd_Un_Consumer_Group_Call_Extension(Id_Call_Extension_Old As Double,
                                                         Id_Call_Extension_New As Double) As Boolean
        Dim Ds_Call_Extension As String = String.Empty
        Dim Sg_Call_Extension As String = String.Empty
        Dim Sql As String = String.Empty
        Try
            ' The transaction is opened before the lookups, so the reads and the UPDATE run on the
            ' same connection inside it.
            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")
            Ds_Call_Extension = CStr(Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                                    Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                                    "`id` = " & Id_Call_Extension_New,
                                                                    "",
                                                                    Clas_Main.Integracao.BD_Falcon,
                                                                    False,
                                                                    False))
            Sg_Call_Extension = CStr(Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                                    Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                                    "`id` = " & Id_Call_Extension_New,
                                                                    "",
                                                                    Clas_Main.Integracao.BD_Falcon,
                                                                    False,
                                                                    False))
            ' The SQL matches the single-unit version except for the WHERE filter, which selects
            ' by the current extension id instead of the unit id.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "` `t1`, " & vbNewLine & _
                  "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "_dlo` `t2` SET" & vbNewLine & _
                  "  `t2`.`id_ramal_ligacao` = " & IIf(Id_Call_Extension_New > 0, Id_Call_Extension_New, "NULL") & vbNewLine & _
                  ", `t2`.`sg_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension_New, Ds_Call_Extension, True) & vbNewLine & _
                  ", `t2`.`ds_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension_New, Sg_Call_Extension, True) & vbNewLine & _
                  Mod_Head.Set_User_Table_Name("", "`t1`") & vbNewLine & _
                  Mod_Head.Set_User_Table_Name("", "`t2`") & vbNewLine & _
                  " WHERE `t2`.`id` = `t1`.`id`" & vbNewLine & _
                  "   AND `t2`.`id_ramal_ligacao` =" & Id_Call_Extension_Old
            Clas_MySQL.Adodb_Connection.Execute(Sql)
            ' COMMIT is reached only when the UPDATE did not throw. Any exception before this
            ' point goes to the ROLLBACK in the handler.
            Clas_MySQL.Adodb_Connection.Execute("COMMIT")
            Return True
        Catch Ex As Exception
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString,
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    ' Rollback is issued in both branches, after the message box, so the
                    ' transaction opened above is closed whichever error source is reported.
                    .Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & Ex.Message,
                                    Clas_Main.Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    .Execute("ROLLBACK")
                End If
            End With
            ' Returns False after the rollback, so callers can tell that no rows were changed.
            Return False
        End Try
    End Function

#End Region

End Module
