' Moves a consumer unit to a new notable point and records movement dates for notable point
' protections, structures and mutual uses, all through the shared Adodb_Connection. The transfer
' reads the unit's current substation, feeder, transformer and disconnector, keeps only the
' requested ids that differ from them, and looks up their acronyms and descriptions. It then sends
' a single UPDATE that writes to the unit table and its "_dlo" companion together. The three
' movement functions share one pattern: start a transaction, set the movement date plus an install
' or retire date chosen by situation, then commit, or roll back on error. Every function shows
' failures in a message box and returns False instead of rethrowing.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

#Region "Transferência pontos notáveis"

    ''' <summary>
    ''' Returns True once the UPDATE runs without an exception, even if no row matched. The WHERE
    ''' clause requires the unit to still be linked to Id_Notable_Point_Old, so a stale old id makes
    ''' the call a silent no-op that still returns True.
    ''' </summary>
    Public Function Trf_Notable_Point_Consumer_Unit(Id_Notable_Point_Old As Double, Id_Notable_Point_New As Double, Id_Consumer_Unit As Double, Id_Substation As Double, Id_Feeder As Double, Id_Unity_Disconnector As Double, Id_Unity_Transformer As Double) As Boolean

        Dim Ln_Sql As String = String.Empty

        Dim Notable_Point_Acronym_New As String = String.Empty
        Dim Notable_Point_Description_New As String = String.Empty
        Dim Notable_Point_Nox_New As Double = 0
        Dim Notable_Point_Noy_New As Double = 0

        Dim Id_Substation_Current As Double = 0
        Dim Id_Feeder_Consumer_Unit As Double = 0
        Dim Id_Un_Transformador_Consumer_Unit As Double = 0
        Dim Id_Un_Seccionador_Consumer_Unit As Double = 0

        Dim Substation_Acronym_New As String = String.Empty
        Dim Substation_Description_New As String = String.Empty
        Dim Feeder_Acronym_New As String = String.Empty
        Dim Feeder_Description_New As String = String.Empty

        Dim UN_Transformer_Acronym_New As String = String.Empty
        Dim UN_Transformer_Description_New As String = String.Empty

        Dim UN_Isolator_Disconnector_Acronym_New As String = String.Empty
        Dim UN_Isolator_Disconnector_Description_New As String = String.Empty

        Try

            ' Reads the unit's current assignments from the consumer unit view, one query per
            ' column, with the unit id concatenated into each filter. These values are the
            ' baseline for deciding which parts of the network assignment really change.
            Id_Substation_Current = Get_Value_Field_Table(CO_Column_Id_Subestacao, CO_View_Un_Consumidor, "`id` = " & Id_Consumer_Unit, 0, Integracao.BD_Falcon, False, True)
            Id_Feeder_Consumer_Unit = Get_Value_Field_Table(CO_Column_Id_Alimentador, CO_View_Un_Consumidor, "`id` = " & Id_Consumer_Unit, 0, Integracao.BD_Falcon, False, True)
            Id_Un_Transformador_Consumer_Unit = Get_Value_Field_Table(CO_Column_Id_Un_Transformador, CO_View_Un_Consumidor, "`id` = " & Id_Consumer_Unit, 0, Integracao.BD_Falcon, False, True)
            Id_Un_Seccionador_Consumer_Unit = Get_Value_Field_Table(CO_Column_Id_Un_Seccionador, CO_View_Un_Consumidor, "`id` = " & Id_Consumer_Unit, 0, Integracao.BD_Falcon, False, True)

            ' A substation is written only if it is positive and differs from the current one. For
            ' example, a current substation of 5 and a request for 5 resets the parameter to 0, so
            ' no substation columns enter the SET list. A request for 7 fetches the acronym and
            ' description of 7 for writing. Zero or negative input is treated as no change. The
            ' reassignment is local, because the parameter is passed by value.
            If Id_Substation > 0 AndAlso Id_Substation <> Id_Substation_Current Then

                Substation_Acronym_New = Get_Value_Field_Table("`sigla`", CO_Table_Subestacao, "`id` = " & Id_Substation, "", Integracao.BD_Falcon, False, True)
                Substation_Description_New = Get_Value_Field_Table("`descricao`", CO_Table_Subestacao, "`id` = " & Id_Substation, "", Integracao.BD_Falcon, False, True)

            Else
                Id_Substation = 0
            End If

            ' Same rule as the substation: the feeder columns are written only when a positive,
            ' different feeder id is requested.
            If Id_Feeder > 0 AndAlso Id_Feeder <> Id_Feeder_Consumer_Unit Then

                Feeder_Acronym_New = Get_Value_Field_Table("`sigla`", CO_Table_Alimentador, "`id` = " & Id_Feeder, "", Integracao.BD_Falcon, False, True)
                Feeder_Description_New = Get_Value_Field_Table("`descricao`", CO_Table_Alimentador, "`id` = " & Id_Feeder, "", Integracao.BD_Falcon, False, True)

            Else
                Id_Feeder = 0
            End If

            ' For transformer units the `instalacao` column plays the role of the acronym. It is
            ' later written to `in_un_transformador`, not to a `sg_` column.
            If Id_Unity_Transformer > 0 AndAlso Id_Unity_Transformer <> Id_Un_Transformador_Consumer_Unit Then

                UN_Transformer_Acronym_New = Get_Value_Field_Table("`instalacao`", CO_Table_Un_Transformador, "`id` = " & Id_Unity_Transformer, "", Integracao.BD_Falcon, False, True)
                UN_Transformer_Description_New = Get_Value_Field_Table("`descricao`", CO_Table_Un_Transformador, "`id` = " & Id_Unity_Transformer, "", Integracao.BD_Falcon, False, True)

            Else
                Id_Unity_Transformer = 0
            End If

            ' Same rule for the disconnector unit. Its `instalacao` value goes to
            ' `in_un_seccionador`.
            If Id_Unity_Disconnector > 0 AndAlso Id_Unity_Disconnector <> Id_Un_Seccionador_Consumer_Unit Then

                UN_Isolator_Disconnector_Acronym_New = Get_Value_Field_Table("`instalacao`", CO_Table_Un_Seccionador, "`id` = " & Id_Unity_Disconnector, "", Integracao.BD_Falcon, False, True)
                UN_Isolator_Disconnector_Description_New = Get_Value_Field_Table("`descricao`", CO_Table_Un_Seccionador, "`id` = " & Id_Unity_Disconnector, "", Integracao.BD_Falcon, False, True)

            Else
                Id_Unity_Disconnector = 0
            End If

            ' The new notable point is always read, even when no other assignment changes. Its
            ' acronym and description go to the `_dlo` table, and its `r_nox`/`r_noy` coordinates
            ' go to the unit's `f_nox`/`f_noy`.
            Notable_Point_Acronym_New = Get_Value_Field_Table("`sigla`", CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, "", Integracao.BD_Falcon, False, False)
            Notable_Point_Description_New = Get_Value_Field_Table("`descricao`", CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, "", Integracao.BD_Falcon, False, False)
            Notable_Point_Nox_New = Get_Value_Field_Table("`r_nox`", CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, 0, Integracao.BD_Falcon, False, False)
            Notable_Point_Noy_New = Get_Value_Field_Table("`r_noy`", CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, 0, Integracao.BD_Falcon, False, False)

            ' Multi-table UPDATE: `t1` is the unit table and `t3` is the table with the same name
            ' plus "_dlo", joined on `id`. Backticks are stripped from the configured names and
            ' added back, so names stored with or without quoting give the same SQL. Each IIf line
            ' adds a SET item only for ids left positive above. IIf evaluates both branches, so
            ' the string helpers run even when the id is 0 and their result is simply dropped. The
            ' unit is matched by id and by its current notable point in `t3`.
            Ln_Sql = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Consumidor.Replace("`", "") & "` `t1`, " & vbCrLf &
                     Space(7) & "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Consumidor.Replace("`", "") & "_dlo` `t3` SET " & vbCrLf &
                     Space(5) & "  `t3`.`id_ponto_notavel` = " & Id_Notable_Point_New & vbCrLf &
                     Space(5) & ", `t3`.`sg_ponto_notavel` = " & Set_String_MySql_Id(Id_Notable_Point_New, Notable_Point_Acronym_New, False) & vbCrLf &
                     Space(5) & ", `t3`.`ds_ponto_notavel` = " & Set_String_MySql_Id(Id_Notable_Point_New, Notable_Point_Description_New, False) & vbCrLf &
                     Space(5) & ", `t1`.`f_nox` = " & Set_Double_MySql(Notable_Point_Nox_New) & vbCrLf &
                     Space(5) & ", `t1`.`f_noy` = " & Set_Double_MySql(Notable_Point_Noy_New) & vbCrLf &
                     IIf(Id_Substation > 0, Space(5) & ", `t3`.`id_subestacao` = " & Id_Substation & vbCrLf, "") &
                     IIf(Id_Substation > 0, Space(5) & ", `t3`.`sg_subestacao` = " & Set_String_MySql_Id(Id_Substation, Substation_Acronym_New, False) & vbCrLf, "") &
                     IIf(Id_Substation > 0, Space(5) & ", `t3`.`ds_subestacao` = " & Set_String_MySql_Id(Id_Substation, Substation_Description_New, False) & vbCrLf, "") &
                     IIf(Id_Feeder > 0, Space(5) & ", `t3`.`id_alimentador` = " & Id_Feeder & vbCrLf, "") &
                     IIf(Id_Feeder > 0, Space(5) & ", `t3`.`sg_alimentador` = " & Set_String_MySql_Id(Id_Feeder, Feeder_Acronym_New, False) & vbCrLf, "") &
                     IIf(Id_Feeder > 0, Space(5) & ", `t3`.`ds_alimentador` = " & Set_String_MySql_Id(Id_Feeder, Feeder_Description_New, False) & vbCrLf, "") &
                     IIf(Id_Unity_Disconnector > 0, Space(5) & ", `t3`.`id_un_seccionador` = " & Id_Unity_Disconnector & vbCrLf, "") &
                     IIf(Id_Unity_Disconnector > 0, Space(5) & ", `t3`.`in_un_seccionador` = " & Set_String_MySql_Id(Id_Unity_Disconnector, UN_Isolator_Disconnector_Acronym_New, False) & vbCrLf, "") &
                     IIf(Id_Unity_Disconnector > 0, Space(5) & ", `t3`.`ds_un_seccionador` = " & Set_String_MySql_Id(Id_Unity_Disconnector, UN_Isolator_Disconnector_Description_New, False) & vbCrLf, "") &
                     IIf(Id_Unity_Transformer > 0, Space(5) & ", `t3`.`id_un_transformador` = " & Id_Unity_Transformer & vbCrLf, "") &
                     IIf(Id_Unity_Transformer > 0, Space(5) & ", `t3`.`in_un_transformador` = " & Set_String_MySql_Id(Id_Unity_Transformer, UN_Transformer_Acronym_New, False) & vbCrLf, "") &
                     IIf(Id_Unity_Transformer > 0, Space(5) & ", `t3`.`ds_un_transformador` = " & Set_String_MySql_Id(Id_Unity_Transformer, UN_Transformer_Description_New, False) & vbCrLf, "") &
                     Set_User_Table_Name("", "`t1`") & vbCrLf &
                     Set_User_Table_Name("", "`t3`") & vbCrLf &
                     " WHERE `t1`.`id` = `t3`.`id`" & vbCrLf &
                     " AND `t3`.`" & CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old &
                     " AND `t1`.`id` = " & Id_Consumer_Unit

            ' Runs as one statement with no explicit transaction, unlike the movement functions
            ' below.
            Adodb_Connection.Execute(Ln_Sql)

            Return True

        Catch ex As Exception

            ' Prefers the description of the most recent ADODB provider error, which usually
            ' carries the database's own message, and falls back to the .NET exception text.
            With Adodb_Connection

                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            End With

            Return False

        End Try

    End Function

#End Region

#Region "Movimentação ponto notável proteções"

    ''' <summary>
    ''' Updates every protections row of the given notable point. It always sets `dt_movimentacao`,
    ''' plus a situation date: the Installed situation sets `dt_instalacao`, while Retired and
    ''' Deactive both set `dt_retirado`. Any other situation updates only the movement date. Returns
    ''' True after COMMIT, or False after the error is shown and the transaction rolled back.
    ''' </summary>
    Public Function Upd_Notable_Point_Protected_Movement(Id_Notable_Point As Double, Id_Situation As Int64, Date_Value As Date) As Boolean

        Dim Ln_Sql As String = String.Empty

        Try

            ' The transaction is opened before the SQL is built. Any exception raised afterwards,
            ' including one from the date helpers, reaches the Catch that issues ROLLBACK.
            Adodb_Connection.Execute("START TRANSACTION")

            ' The movement date and the situation date are formatted by Set_Date_MySql with
            ' different flag values, so the two columns may receive differently formatted text.
            Ln_Sql = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel_Protecoes.Replace("`", "") & "` `t1` SET " &
                     "`t1`.`dt_movimentacao` = '" & Set_Date_MySql(Date_Value, False) & "'"

            Select Case Id_Situation

                Case Id_Notable_Point_Situation_Installed

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, True) & "'"

                Case Id_Notable_Point_Situation_Retired

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'"

                Case Id_Notable_Point_Situation_Deactive

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'"

            End Select

            ' The result of Set_User_Table_Name for `t1` is appended straight after the SET items.
            ' The filter is on `id_ponto_notavel` only, so all rows of that point are affected,
            ' not a single record.
            Ln_Sql = Ln_Sql & Set_User_Table_Name("", "`t1`") & vbCrLf &
                              " WHERE `t1`.`id_ponto_notavel` = " & Id_Notable_Point

            Adodb_Connection.Execute(Ln_Sql)

            ' The commit is reached only if the UPDATE did not throw. Zero matched rows still
            ' commit and return True.
            Adodb_Connection.Execute("COMMIT")

            Return True

        Catch ex As Exception

            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Both branches roll back after the message box closes. If ROLLBACK itself
                    ' fails, that exception leaves the function instead of returning False.
                    Adodb_Connection.Execute("ROLLBACK")

                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If

            End With

            Return False

        End Try

    End Function

#End Region

#Region "Movimentação ponto notável estruturas"

    ''' <summary>
    ''' Same flow as the protections movement, applied to the structures table. The movement column
    ''' here is `dt_movimento` rather than `dt_movimentacao`. Retired and Deactive again share
    ''' `dt_retirado`.
    ''' </summary>
    Public Function Upd_Notable_Point_Structure_Movement(Id_Notable_Point As Double, Id_Situation As Int64, Date_Value As Date) As Boolean

        Dim Ln_Sql As String = String.Empty

        Try

            ' Opening the transaction first ensures that the Catch block's ROLLBACK always has a
            ' transaction to end, whichever later step fails.
            Adodb_Connection.Execute("START TRANSACTION")

            Ln_Sql = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel_Estruturas.Replace("`", "") & "` `t1` SET " &
                     "`t1`.`dt_movimento` = '" & Set_Date_MySql(Date_Value, False) & "'"

            Select Case Id_Situation

                Case Id_Notable_Point_Situation_Installed

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, True) & "'"

                Case Id_Notable_Point_Situation_Retired

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'"

                Case Id_Notable_Point_Situation_Deactive

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'"

            End Select

            ' Filters only by notable point, so every structure row linked to that point gets the
            ' same dates.
            Ln_Sql = Ln_Sql & Set_User_Table_Name("", "`t1`") & vbCrLf &
                              " WHERE `t1`.`id_ponto_notavel` = " & Id_Notable_Point

            Adodb_Connection.Execute(Ln_Sql)

            Adodb_Connection.Execute("COMMIT")

            Return True

        Catch ex As Exception

            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' The rollback runs after the user dismisses the error dialog, so the
                    ' transaction stays open while the message is shown.
                    Adodb_Connection.Execute("ROLLBACK")

                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If

            End With

            Return False

        End Try

    End Function

#End Region

#Region "Movimentação ponto notável usos mútuos"

    ''' <summary>
    ''' Same flow as the structures movement, applied to the mutual-use table, also with
    ''' `dt_movimento` as the movement column. Installed writes `dt_instalacao`; Retired and
    ''' Deactive write `dt_retirado`.
    ''' </summary>
    Public Function Upd_Notable_Point_Mutual_Use_Movement(Id_Notable_Point As Double, Id_Situation As Int64, Date_Value As Date) As Boolean

        Dim Ln_Sql As String = String.Empty

        Try

            ' Starting the transaction before any statement lets a failure anywhere below be
            ' undone as a whole.
            Adodb_Connection.Execute("START TRANSACTION")

            Ln_Sql = "UPDATE `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel_Usuo_Mutuo.Replace("`", "") & "` `t1` SET " &
                     "`t1`.`dt_movimento` = '" & Set_Date_MySql(Date_Value, False) & "'"

            Select Case Id_Situation

                Case Id_Notable_Point_Situation_Installed

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_instalacao` = '" & Set_Date_MySql(Date_Value, True) & "'"

                Case Id_Notable_Point_Situation_Retired

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'"

                Case Id_Notable_Point_Situation_Deactive

                    Ln_Sql = Ln_Sql & ", `t1`.`dt_retirado` = '" & Set_Date_MySql(Date_Value, True) & "'"

            End Select

            ' Every mutual-use row of the notable point receives the same movement and situation
            ' dates.
            Ln_Sql = Ln_Sql & Set_User_Table_Name("", "`t1`") & vbCrLf &
                              " WHERE `t1`.`id_ponto_notavel` = " & Id_Notable_Point

            Adodb_Connection.Execute(Ln_Sql)

            Adodb_Connection.Execute("COMMIT")

            Return True

        Catch ex As Exception

            With Adodb_Connection

                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Both error branches end in ROLLBACK and then return False, matching the
                    ' other two movement functions.
                    Adodb_Connection.Execute("ROLLBACK")

                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If

            End With

            Return False

        End Try

    End Function

#End Region

End Module
