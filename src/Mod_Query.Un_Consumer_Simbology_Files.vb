' Keeps a consumer unit's situation and position codes and their cached labels in step, and fills
' a form's consumer-unit text boxes from a view row. It also resolves symbology file names for
' network elements from per-element configuration tables, each lookup keyed by that element's type
' ids and falling back to a fixed file name. All reads go through Mod_Hand.Get_Value_Field_Table
' and all writes go through the shared Clas_MySQL.Adodb_Connection against the configured
' database. The transformer and regulator update methods first read the element's type ids, then
' call the matching Get_Simbology_File_* function. They store its result in `arquivo_simbologia`,
' raising `ctrl_upd` to 1 for that write and lowering it back to 0 afterwards.
Imports System.Windows.Forms
Imports ADODB
Imports Falcon_Sup

Partial Public Module Mod_Query

    ''' <summary>
    ''' ATUALIZAR CÓDIGO DA SITUAÇÃO DA UNIDADE CONSUMIDORA
    ''' </summary>
    ''' <param name="Id_Un_Consumer"></param>
    ''' <param name="Id_Situation"></param>
    ''' <param name="Id_Position"></param>
    ''' <param name="Date_Value"></param>
    ''' <returns></returns>
    Public Function Upd_Un_Consumer_Situation(ByVal Id_Un_Consumer As Double,
                                             ByVal Id_Situation As Long,
                                             ByVal Id_Position As Long,
                                             Optional ByVal Date_Value As Date = #12:00:00 AM#) As Boolean
        Dim Sql As String = String.Empty
        Dim Sg_Situation As String = String.Empty
        Dim Ds_Situation As String = String.Empty
        Dim Sg_Position As String = String.Empty
        Dim Ds_Position As String = String.Empty

        ' Sigla and description are fetched in four separate single-field reads keyed only by id,
        ' so an id with no row yields whatever fallback Get_Value_Field_Table gives for an empty
        ' fourth argument.
        Try
            'CAMPOS
            Sg_Situation = CStr(Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                Clas_Objetos.CO_Table_Situacao_Un_Consumidor,
                                                "`id` = " & Id_Situation, "",
                                                Clas_Main.Integracao.BD_Falcon, False, False))
            Ds_Situation = CStr(Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                    Clas_Objetos.CO_Table_Situacao_Un_Consumidor,
                                                    "`id` = " & Id_Situation, "",
                                                    Clas_Main.Integracao.BD_Falcon, False, False))
            Sg_Position = CStr(Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                Clas_Objetos.CO_Table_Posicao_Un_Consumidor,
                                                "`id` = " & Id_Position, "",
                                                Clas_Main.Integracao.BD_Falcon, False, False))
            Ds_Position = CStr(Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                   Clas_Objetos.CO_Table_Posicao_Un_Consumidor,
                                                    "`id` = " & Id_Position, "",
                                                    Clas_Main.Integracao.BD_Falcon, False, False))
            ' Builds a two-table UPDATE where `t1` is the unit table and `t2` is the same name
            ' plus "_dlo" in the same database. Only `t1` columns are assigned here, so `t2` acts
            ' as a join partner plus whatever the user fragments add for it. Backticks are
            ' stripped from the configured names before re-quoting so an already quoted name is
            ' not double-wrapped.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" &
                                Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "` `t1`, " & vbNewLine &
                  "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" &
                                Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "_dlo` `t2` SET" & vbNewLine &
                  "  `t1`.`id_situacao_un_consumidor` = " & Id_Situation & vbNewLine &
                  ", `t1`.`sg_situacao_un_consumidor` = " &
                                    Clas_Main.Set_String_MySql_Id(Id_Situation, Sg_Situation, True) & vbNewLine &
                  ", `t1`.`ds_situacao_un_consumidor` = " &
                                    Clas_Main.Set_String_MySql_Id(Id_Situation, Ds_Situation, True) & vbNewLine &
                  ", `t1`.`id_posicao_un_consumidor` = " & Id_Position & vbNewLine &
                  ", `t1`.`sg_posicao_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Id_Position, Sg_Position, True) & vbNewLine &
                  ", `t1`.`ds_posicao_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Id_Position, Ds_Position, True) & vbNewLine
            ' Turn_On writes no date. Turn_Off and Temporarily_Off set `dt_desligamento`. Disable sets both
            ' `dt_desligamento` and `dt_desativacao` to the same Date_Value. Any other situation
            ' id leaves both date columns as they are. When Date_Value is omitted, the default
            ' Date value (midnight of 1/1/0001) is what gets formatted.
            Select Case Id_Situation
                Case Mod_Business_Rules.Id_Un_Consumer_Situation_Turn_On
                Case Mod_Business_Rules.Id_Un_Consumer_Situation_Turn_Off, Mod_Business_Rules.Id_Un_Consumer_Situation_Temporarily_Off
                    Sql = Sql & ", `t1`.`dt_desligamento` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbNewLine
                Case Mod_Business_Rules.Id_Un_Consumer_Situation_Disable
                    Sql = Sql & ", `t1`.`dt_desligamento` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbNewLine &
                      ", `t1`.`dt_desativacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbNewLine
            End Select
            ' The user fragments for both aliases are appended after the SET list and before
            ' WHERE, so the situation Select Case above must finish first. The WHERE ties `t2` to
            ' `t1` by id, so a unit without a matching "_dlo" row gets no update at all.
            Sql = Sql &
                  Mod_Head.Set_User_Table_Name("", "`t1`") & vbNewLine &
                  Mod_Head.Set_User_Table_Name("", "`t2`") & vbNewLine &
                  " WHERE `t2`.`id` = `t1`.`id`" & vbNewLine &
                  "   AND `t1`.`id` = " & Id_Un_Consumer

            ' Success here means only that the statement ran. A unit id that matches no row still
            ' returns True.
            Clas_MySQL.Adodb_Connection.Execute(Sql)
            Return True
        Catch ex As Exception
            ' When the connection holds provider errors, the most recent one (index Count - 1) is
            ' shown in preference to the .NET exception message. Either way the caller just gets
            ' False.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            Return False
        End Try
    End Function

    ''' <summary>
    ''' RETORNA VALORES DA DMV
    ''' </summary>
    ''' <param name="Form_Owner"></param>
    ''' <param name="Id"></param>
    ''' <param name="Criterion"></param>
    ''' <param name="Alias_Value"></param>
    ''' <returns></returns>
    Public Function Set_Dmv_Un_Consumer(ByVal Form_Owner As Form,
                                        ByVal Id As Double,
                                        Optional ByVal Criterion As String = "",
                                        Optional ByVal Alias_Value As String = "") As Boolean
        ' Found starts True and becomes False only when an open recordset has zero rows. With an
        ' empty Criterion and Id <= 0 no query runs and True is returned with nothing written to
        ' the form.
        Dim Found As Boolean = True
        Dim Id_Data As Double = 0
        Dim Zona As String = String.Empty
        Dim Livro As String = String.Empty
        Dim Conta As String = String.Empty
        Dim Ds As String = String.Empty
        Dim Sql As String = String.Empty
        Dim Rst As New ADODB.Recordset

        Try
            ' A positive Id is joined to Criterion with AND.
            If Id > 0 Then Criterion &= IIf(Criterion.Trim.Length > 0, " AND ", "") & "`id` = " & Id
            ' Example: Id = 25 with Criterion "`zona` = '3'" gives "WHERE `zona` = '3' AND `id` =
            ' 25". Id = 25 with no Criterion gives "WHERE `id` = 25". Criterion is inserted as raw
            ' SQL text.
            If Criterion.Trim.Length > 0 Then
                Sql = "SELECT `id`, `zona`, `livro`, `conta`, `descricao` FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Un_Consumidor.Replace("`", "") & "` " & vbNewLine &
                      "WHERE " & Criterion
                ' If Query_Consult reports failure or the recordset is not open, Found stays True
                ' and Id_Data stays 0, so the form is left untouched but the result is still True.
                If Clas_MySQL.Query_Consult(Sql, Rst, True, True) Then
                    With Rst
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            ' Only the current (first) row is read; further rows matched by a
                            ' broad Criterion are ignored. DBNull is mapped to 0 for the id and to
                            ' an empty string for the text columns.
                            If .RecordCount > 0 Then
                                Id_Data = CDbl(IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value))
                                Zona = CStr(IIf(IsDBNull(.Fields("zona").Value), "", .Fields("zona").Value))
                                Livro = CStr(IIf(IsDBNull(.Fields("livro").Value), "", .Fields("livro").Value))
                                Conta = CStr(IIf(IsDBNull(.Fields("conta").Value), "", .Fields("conta").Value))
                                Ds = CStr(IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value))
                            Else
                                Found = False
                            End If
                            .Close()
                        End If
                    End With
                End If
            End If
            ' Every form write is gated on Id_Data > 0, so a row whose `id` is NULL or 0 counts as
            ' found yet fills nothing. The control names must exist on Form_Owner under exactly
            ' these names.
            If Id_Data > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Un_Consumidor", Id_Data)
            If Id_Data > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Zona", Zona)
            If Id_Data > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Livro", Livro)
            If Id_Data > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Conta", Conta)
            If Id_Data > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Un_Consumidor", Ds)
            Return Found
        Catch ex As Exception
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            Return False
        Finally
            ' Rst is closed only on the open-recordset path; here the reference is merely
            ' released.
            Rst = Nothing
        End Try
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE A UNIDADE CONSUMIDORA
    ''' </summary>
    ''' <param name="Id_Padrao_Medicao"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Consumer_Unit(ByVal Id_Padrao_Medicao As Long) As String
        ' Each Get_Simbology_File_* function reads `arq_simb_atv` from its own configuration table
        ' and passes a file name as the fourth argument, which is what comes back when no
        ' configuration row matches. Here the key is the measurement pattern type, with
        ' "Consumidor.svg" as that fallback.
        Return CStr(Mod_Hand.Get_Value_Field_Table("`arq_simb_atv`",
                                "`cnf_user_obj_unc`",
                                "`id_tipo_padrao_medicao` = " & Id_Padrao_Medicao, "Consumidor.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE A PONTO DE ILUMINAÇÃO
    ''' </summary>
    ''' <param name="Id_Tipo_Eq_Partida_Iluminacao"></param>
    ''' <param name="Id_Tipo_Lampada"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Lighting_Point(ByVal Id_Tipo_Eq_Partida_Iluminacao As Long,
                                                      ByVal Id_Tipo_Lampada As Long) As String
        ' Both ids must match the same configuration row. Example: starter type 4 and lamp type 7
        ' give "`id_tipo_eq_partida_iluminacao` = 4 AND `id_tipo_lampada` = 7".
        Return CStr(Mod_Hand.Get_Value_Field_Table("`arq_simb_atv`",
                                "`cnf_user_obj_pip`",
                                "`id_tipo_eq_partida_iluminacao` = " & Id_Tipo_Eq_Partida_Iluminacao & " AND" &
                                " `id_tipo_lampada` = " & Id_Tipo_Lampada, "Lampada.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE A PONTO NOTÁVEL
    ''' </summary>
    ''' <param name="Id_Tipo_Ponto_Notavel"></param>
    ''' <param name="Id_Estrutura_Tipo"></param>
    ''' <param name="Id_Estrutura_Material"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Notable_Point(ByVal Id_Tipo_Ponto_Notavel As Double,
                                                     ByVal Id_Estrutura_Tipo As Double,
                                                     ByVal Id_Estrutura_Material As Double,
                                                     Optional ByVal Type_Situation As String = "arq_simb_atv") As String
        ' Type_Situation selects which column is returned, defaulting to `arq_simb_atv`; backticks
        ' are stripped and the name re-wrapped.
        Dim Type_Situation_Valid As String = Type_Situation
        ' IFNULL maps NULL structure type or material to 0, so callers pass 0 to match rows where
        ' those columns are empty. The ids are Doubles, so whole numbers concatenate without a
        ' decimal part, e.g. 3 becomes "3".
        Return CStr(Mod_Hand.Get_Value_Field_Table("`" & Type_Situation.Replace("`", "") & "`",
                                "`cnf_user_obj_pnt`",
                                "`id_tipo_ponto_notavel` = " & Id_Tipo_Ponto_Notavel & " AND" &
                                " IFNULL(`id_estrutura_tipo`,0) = " & Id_Estrutura_Tipo & " AND" &
                                " IFNULL(`id_estrutura_material`,0) = " & Id_Estrutura_Material, "Concreto Circular.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE A PONTO NOTÁVEL
    ''' </summary>
    ''' <param name="Id_Pn_Estrutura_Protecao"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Notable_Point_Protected(ByVal Id_Pn_Estrutura_Protecao As Long) As String
        ' Keyed by the protection structure id alone, falling back to "Terra.svg".
        Return CStr(Mod_Hand.Get_Value_Field_Table("`arq_simb_atv`",
                                "`cnf_user_obj_ppt`",
                                "`id_pn_estrutura_protecao` = " & Id_Pn_Estrutura_Protecao, "Terra.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE A SUBESTAÇÃO
    ''' </summary>
    ''' <param name="Id_Tipo_Subestacao"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Substation(ByVal Id_Tipo_Subestacao As Long) As String
        ' Keyed by `id_tipo_subestacao` only, with "Tomada_de_Energia.svg" as the fallback when no
        ' row matches.
        Return CStr(Mod_Hand.Get_Value_Field_Table("`arq_simb_atv`",
                                "`cnf_user_obj_unc`",
                                "`id_tipo_subestacao` = " & Id_Tipo_Subestacao, "Tomada_de_Energia.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE AO COMPENSADOR REATIVO
    ''' </summary>
    ''' <param name="Id_Tipo_Compensador_Reativo"></param>
    ''' <param name="Id_Tipo_Unidade"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Compensator_Reactive(ByVal Id_Tipo_Compensador_Reativo As Long,
                                                            ByVal Id_Tipo_Unidade As Long) As String
        ' The compensator type and unit type must both match one row, otherwise "Capacitor.svg" is
        ' returned.
        Return CStr(Mod_Hand.Get_Value_Field_Table("`arq_simb_atv`",
                                "`cnf_user_obj_ucr`",
                                "`id_tipo_compensador_reativo` = " & Id_Tipo_Compensador_Reativo & " AND" &
                                " `id_tipo_unidade` = " & Id_Tipo_Unidade, "Capacitor.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE AO REGULADOR
    ''' </summary>
    ''' <param name="Id_Tipo_Unidade"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Regulator(ByVal Id_Tipo_Unidade As Long) As String
        ' The regulator's file depends only on its unit type. Upd_Simbology_File_Regulator feeds
        ' this from the regulator view.
        Return CStr(Mod_Hand.Get_Value_Field_Table("`arq_simb_atv`",
                                "`cnf_user_obj_ure`",
                                "`id_tipo_unidade` = " & Id_Tipo_Unidade, "Regulador_2°Quadrante.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE AO SECCIONADOR
    ''' </summary>
    ''' <param name="Id_Tipo_Unidade"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Disconnector(ByVal Id_Tipo_Unidade As Long) As String
        ' Same single-key pattern as the regulator, reading `cnf_user_obj_usc` with its own
        ' fallback file.
        Return CStr(Mod_Hand.Get_Value_Field_Table("`arq_simb_atv`",
                                "`cnf_user_obj_usc`",
                                "`id_tipo_unidade` = " & Id_Tipo_Unidade, "Chave_Faca_1° Quadrante.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' RETORNA ARQUIVO DE SIMBOLOGIA REFERENTE AO TRANSFORMADOR
    ''' </summary>
    ''' <param name="Id_Un_Transformer"></param>
    ''' <param name="Id_Tipo_Unidade_Transformador"></param>
    ''' <param name="Id_Tipo_Posto_Transformacao"></param>
    ''' <param name="Cia"></param>
    ''' <returns></returns>
    Public Function Get_Simbology_File_Transformer(ByVal Id_Un_Transformer As Long,
                                                   ByVal Id_Tipo_Unidade_Transformador As Long,
                                                   ByVal Id_Tipo_Posto_Transformacao As Long,
                                                   ByVal Cia As Boolean) As String
        ' Equip comes from Count_Registry_Table over the equipment table filtered by this
        ' transformer unit's id column. Its Boolean result picks which `equipamento` variant of
        ' the symbol is looked up.
        Dim Equip As Boolean = Mod_Hand.Count_Registry_Table(Clas_Objetos.CO_Table_Eq_Transformador,
                                                            Clas_Objetos.CO_Column_Id_Un_Transformador & "=" & Id_Un_Transformer,
                                                            Clas_Main.Integracao.BD_Falcon)
        ' All four conditions must hold on one row, with the Booleans written as 1 or 0. Example:
        ' unit type 2, post type 5, Cia True, no equipment gives "... = 2 AND ... = 5 AND `cia` =
        ' 1 AND `equipamento` = 0".
        Return CStr(Mod_Hand.Get_Value_Field_Table("`arq_simb_atv`",
                                "`cnf_user_obj_utr`",
                                CStr("`id_tipo_unidade_transformador` = " & Id_Tipo_Unidade_Transformador & " AND" &
                                " `id_tipo_posto_transformacao` = " & Id_Tipo_Posto_Transformacao & " AND" &
                                " `cia` = " & IIf(Cia, 1, 0) & " AND" &
                                " `equipamento` = " & IIf(Equip, 1, 0)), "IT_Poste_com_eq_sem_cia.svg",
                                Clas_Main.Integracao.BD_Falcon, False, False))
    End Function

    ''' <summary>
    ''' ATUALIZAR O CÓDIGO DO ARQUIVO DE SIMBOLOGIA DO TRANSFORMADOR
    ''' </summary>
    ''' <param name="Id_Un_Transformer"></param>
    ''' <returns></returns>
    Public Function Upd_Simbology_File_Transformer(ByVal Id_Un_Transformer As Long) As Boolean
        Dim Id_Tipo_Unidade_Transformador As Long = 0
        Dim Id_Tipo_Posto_Transformacao As Long = 0
        Dim Cia As Boolean = False

        Dim Sql As String = String.Empty

        Try
            ' The three attributes are read separately from the transformer view with 0 as
            ' fallback. An unknown id therefore yields type ids 0 and Cia False, and the lookup
            ' below usually falls back to the default file.
            Id_Tipo_Unidade_Transformador = CLng(Mod_Hand.Get_Value_Field_Table("`id_tipo_unidade_transformador`",
                                                                                 Clas_Objetos.CO_View_Un_Transformador,
                                                                                 "`id` = " & Id_Un_Transformer, 0,
                                                                                 Clas_Main.Integracao.BD_Falcon, False, False))
            Id_Tipo_Posto_Transformacao = CLng(Mod_Hand.Get_Value_Field_Table("`id_tipo_posto_transformacao`",
                                                                              Clas_Objetos.CO_View_Un_Transformador,
                                                                              "`id` = " & Id_Un_Transformer, 0,
                                                                              Clas_Main.Integracao.BD_Falcon, False, False))
            Cia = CBool(Mod_Hand.Get_Value_Field_Table("`cia`",
                                                       Clas_Objetos.CO_View_Un_Transformador,
                                                       "`id` = " & Id_Un_Transformer, 0,
                                                       Clas_Main.Integracao.BD_Falcon, False, False))
            ' The symbology lookup is evaluated while the SQL string is built, so its database
            ' reads happen before the transaction starts. The file name passes through
            ' Set_String_MySql before being put between quotes.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Transformador.Replace("`", "") &
                  "` SET `ctrl_upd` = 1," &
                  "`arquivo_simbologia` = '" & Clas_Main.Set_String_MySql(Get_Simbology_File_Transformer(Id_Un_Transformer, Id_Tipo_Unidade_Transformador, Id_Tipo_Posto_Transformacao, Cia), False) &
                  "'  WHERE `id` = " & Id_Un_Transformer

            ' Only the write of `arquivo_simbologia` with `ctrl_upd` = 1 is inside the explicit
            ' transaction. Once COMMIT runs, that state is stored before the flag is lowered.
            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")
            Clas_MySQL.Adodb_Connection.Execute(Sql)
            Clas_MySQL.Adodb_Connection.Execute("COMMIT")

            ' The reset is filtered on `ctrl_upd` = 1 and runs after the commit on its own. It
            ' lowers the flag only on the row that the committed update raised.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Transformador.Replace("`", "") &
                  "` SET `ctrl_upd` = 0  WHERE `ctrl_upd` = 1 AND `id` = " & Id_Un_Transformer
            Clas_MySQL.Adodb_Connection.Execute(Sql)
            Return True
        Catch ex As Exception
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' ROLLBACK is sent in both error branches, whichever message is shown. It
                    ' undoes work only if the failure happened while the transaction was open.
                    .Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    .Execute("ROLLBACK")
                End If
            End With
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ATUALIZAR O CÓDIGO DO ARQUIVO DE SIMBOLOGIA DO REGULADOR
    ''' </summary>
    ''' <param name="Id_Un_Regulator"></param>
    ''' <returns></returns>
    Public Function Upd_Simbology_File_Regulator(ByVal Id_Un_Regulator As Long) As Boolean
        Dim Id_Tipo_Unidade As Long = 0

        Dim Sql As String = String.Empty

        Try
            ' The regulator view supplies the unit type, falling back to 0, which the symbology
            ' lookup then uses as its single key.
            Id_Tipo_Unidade = CLng(Mod_Hand.Get_Value_Field_Table("`id_tipo_unidade`",
                                                                  Clas_Objetos.CO_View_Un_Regulador,
                                                                  "`id` = " & Id_Un_Regulator, 0,
                                                                  Clas_Main.Integracao.BD_Falcon, False, False))
            ' Same shape as the transformer update: mark `ctrl_upd` = 1 and store the looked-up
            ' file name for this regulator id.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") &
                  "` SET `ctrl_upd` = 1," &
                  "`arquivo_simbologia` = '" & Clas_Main.Set_String_MySql(Get_Simbology_File_Regulator(Id_Tipo_Unidade), False) &
                  "'  WHERE `id` = " & Id_Un_Regulator
            ' START TRANSACTION and COMMIT bracket just the one UPDATE, keeping the flag and file
            ' name write together.
            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")
            Clas_MySQL.Adodb_Connection.Execute(Sql)
            Clas_MySQL.Adodb_Connection.Execute("COMMIT")

            ' Clears the flag after the commit, touching only this regulator's row and only if it
            ' still holds 1.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") &
                  "` SET `ctrl_upd` = 0  WHERE `ctrl_upd` = 1 AND `id` = " & Id_Un_Regulator
            Clas_MySQL.Adodb_Connection.Execute(Sql)
            Return True
        Catch ex As Exception
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' The rollback runs in either branch and is sent on the same shared connection
                    ' used for the writes.
                    .Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    .Execute("ROLLBACK")
                End If
            End With
            Return False
        End Try
    End Function

End Module
