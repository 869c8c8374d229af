' Changes a notable point's situation and records it on both the point table and its companion
' "_pat" table. It first reads the point's type and characteristic, then the characteristic's
' structure type and material, to pick a symbology file. It also reads the situation's
' abbreviation and description. All of these reads run before the transaction opens. One
' multi-table UPDATE is then built and run between START TRANSACTION and COMMIT. On any exception
' it shows a message box, issues ROLLBACK and returns False.
Imports ADODB
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Clas_Main

Partial Public Module Mod_Query
#Region "Pontos Notaveis"
    ''' <summary>
    ''' The default Date_Value is a time-only literal, so it holds midnight of the first day of year
    ''' 1.
    ''' </summary>
    Public Function Upd_Notable_Point_Situation(Id_Notable_Point As Double, Id_Situation As Long, Optional Date_Value As Date = #12:00:00 AM#) As Boolean
        Dim Sql As String = String.Empty
        Dim Sigla As String = String.Empty
        Dim Descricao As String = String.Empty
        Dim Id_Caracteristica As Long = 0
        Dim Id_Tipo_Ponto_Notavel As Long = 0
        Dim Id_Estrutura_Tipo As Long = 0
        Dim Id_Estrutura_Material As Long = 0
        Dim Simbologia As String = String.Empty

        Try
            ' These lookups pass 0 as the fallback value, so a missing point or characteristic
            ' leaves later lookups filtering on id 0.
            Id_Tipo_Ponto_Notavel = Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Tipo_Ponto_Notavel, Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point, 0, Integracao.BD_Falcon, False, False)
            Id_Caracteristica = Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Caracteristica, Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point, 0, Integracao.BD_Falcon, False, False)
            Id_Estrutura_Tipo = Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Estrutura_Tipo, Clas_Objetos.CO_Table_Caracteristica, "`id` = " & Id_Caracteristica, 0, Integracao.BD_Falcon, False, False)
            Id_Estrutura_Material = Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Estrutura_Material, Clas_Objetos.CO_Table_Caracteristica, "`id` = " & Id_Caracteristica, 0, Integracao.BD_Falcon, False, False)
            ' The symbology kind depends on the target situation, so the same point can get a
            ' different file for each situation.
            Simbologia = Get_Simbology_File_Notable_Point(Id_Tipo_Ponto_Notavel, Id_Estrutura_Tipo, Id_Estrutura_Material, Clas_Objetos.Get_Type_Simbology_Notable_Point(Id_Situation))
            Sigla = Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Situacao_Ponto_Notavel, "`id` = " & Id_Situation, "", Integracao.BD_Falcon, False, False)
            Descricao = Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Situacao_Ponto_Notavel, "`id` = " & Id_Situation, "", Integracao.BD_Falcon, False, False)

            Adodb_Connection.Execute("START TRANSACTION")

            ' Backticks are stripped from the configured names and added back, so a name stored
            ' quoted or unquoted yields the same `db`.`table` form. The companion table's name is
            ' the point table's name plus "_pat". For Id_Situation 0 or below, the situation id
            ' column is set to NULL.
            Sql = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t1`, " & vbCrLf &
                  "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "_pat` `t3` SET" & vbCrLf &
                  "  `t1`.`id_situacao_ponto_notavel` = " & IIf(Id_Situation > 0, Id_Situation, "NULL") & vbCrLf &
                  ", `t1`.`sg_situacao_ponto_notavel` = " & Set_String_MySql_Id(Id_Situation, Sigla, True) & vbCrLf &
                  ", `t1`.`ds_situacao_ponto_notavel` = " & Set_String_MySql_Id(Id_Situation, Descricao, True) & vbCrLf &
                  ", `t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, True) & "'" & vbCrLf
            ' When no symbology file is found, the stored file name is left unchanged rather than
            ' cleared.
            If Simbologia.Trim.Length > 0 Then
                Sql &= ", `t1`.`arquivo_simbologia` = " & Set_String_MySql_Id(Id_Situation, Simbologia, True) & vbCrLf
            End If

            ' Only these three situations stamp dates on both tables. Retired and deactivated
            ' write the same two columns, and any other id changes only the fields set above.
            Select Case Id_Situation
                Case Mod_Business_Rules.Id_Notable_Point_Situation_Installed
                    Sql &= ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                           ", `t3`.`dt_imobilizacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf
                Case Mod_Business_Rules.Id_Notable_Point_Situation_Retired
                    Sql &= ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                          ", `t3`.`dt_desativacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf
                Case Mod_Business_Rules.Id_Notable_Point_Situation_Deactive
                    Sql &= ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf &
                            ", `t3`.`dt_desativacao` = '" & Set_Date_MySql(Date_Value, False) & "'" & vbCrLf
            End Select

            ' The join on matching ids means that, if the point has no "_pat" row, neither table
            ' is updated.
            Sql &= Set_User_Table_Name("", "`t1`") & vbCrLf &
                   " WHERE `t3`.`id` = `t1`.`id`" & vbCrLf &
                   "   AND `t1`.`id` = " & Id_Notable_Point

            Adodb_Connection.Execute(Sql)

            Adodb_Connection.Execute("COMMIT")

            ' True is set only once COMMIT has been issued without error.
            Upd_Notable_Point_Situation = True
        Catch ex As Exception
            ' ROLLBACK runs after either message. When the connection has reported errors, the last
            ' one is shown.
            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString,
                                Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Adodb_Connection.Execute("ROLLBACK")
            Else
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Adodb_Connection.Execute("ROLLBACK")
            End If
            ' False is returned for a failure at any step, including the lookups that run before
            ' START TRANSACTION.
            Upd_Notable_Point_Situation = False
        End Try
    End Function
#End Region
End Module
