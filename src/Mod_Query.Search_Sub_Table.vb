Imports ADODB
Imports Falcon_Sup

Partial Public Module Mod_Query

    ''' <summary>
    ''' Search register in sub table
    ''' </summary>

    Public Sub Search_Sub_Table_Default(ByVal Id As Double,
                                        ByVal Table_Name As String,
                                        ByRef Fields() As Control,
                                        Optional ByVal Criterion_Owner As String = "",
                                        Optional ByVal Navigate_Type As String = "Geral",
                                        Optional ByVal Schema_Name As String = "",
                                        Optional ByVal Referenced_Table_Name As String = "",
                                        Optional ByVal Form_Owner As Form = Nothing)
        ' Fills the Fields array of TextBoxes from one lookup table or its vw_ view. Each control
        ' name is reduced to a prefix (id_, sg_, in_, vl_, ds_) or to a column name, which becomes
        ' one entry in the select list. A SELECT is then built with the navigation filter, the
        ' `ativo` filter and the ordering, and the row values are copied back to the controls by
        ' position.
        Dim Table_Name_Default As String = Normalize_Table_Name(Table_Name)
        Dim Form_Owner_Name As String = String.Empty
        ' When a table named vw_<table> exists (checked with an empty schema argument), that view
        ' is queried instead of the table. Unknown column names are also checked against the view.
        Dim Sub_View_Name As String = IIf(Valid_Table_Exists("vw_" + Table_Name_Default.Replace("`", ""), ""), "vw_" + Table_Name_Default.Replace("`", ""), "")
        Dim has_Status As Boolean = True
        Dim Query As String = String.Empty
        Dim rs As New Recordset
        Dim Order_Field_Name As String = "`id`"
        Dim Fields_Name() As String = Nothing
        Dim Fields_List As String = String.Empty
        Dim Field_Sigla As String = String.Empty

        Try
            If Not IsNothing(Form_Owner) Then Form_Owner_Name = Normalize_Table_Name(Form_Owner.Name)

            ' The ordering column is the configured order-id field for that one table, plain "id"
            ' for names carrying the warehouse marker, and `id` for all others.
            If Table_Name = Clas_Objetos.Integration_Config_Other_Database.DB_Vida_Table_Ordem Then
                Order_Field_Name = Clas_Objetos.Integration_Config_Other_Database.DB_Vida_Table_Field_Id_Order
            ElseIf Table_Name.ToLower.Contains(Clas_Objetos.CO_Schema_Warehouse.ToLower) Then
                Order_Field_Name = "id"
            End If

            ' Each control adds exactly one entry, so Fields_Name stays aligned by index with
            ' Fields. For example, sigla values "id_", "ds_" and "cor" give "id,descricao,cor", or
            ' "id,descricao,NULL" when cor is not a column. Schemas containing "patrimonio" use
            ' the configured id and descricao column names instead.
            For Each ctrl As Control In Fields
                If ctrl.Name.ToLower.Contains("_" + Clas_Objetos.CO_Schema_Meterage) Then
                    Field_Sigla = Normalize_Column_Name(Normalize_Column_Name_Special(ctrl.Name.ToLower.Replace(Table_Name_Default.Replace("`", ""), "")))
                ElseIf ctrl.Name.ToLower.Contains("_" + Clas_Objetos.CO_Schema_Life) Then
                    Field_Sigla = Normalize_Column_Name(Normalize_Column_Name_Special(ctrl.Name.ToLower.Replace(Table_Name_Default.Replace("`", ""), ""))).Replace("_" + Clas_Objetos.CO_Schema_Life.Replace("`", ""), "")
                ElseIf ctrl.Name.ToLower.Contains("_" + Clas_Objetos.CO_Schema_Warehouse) Then
                    Field_Sigla = Normalize_Column_Name(Normalize_Column_Name_Special(ctrl.Name.ToLower.Replace(Table_Name_Default.Replace("`", ""), ""))).Replace("_" + Clas_Objetos.CO_Schema_Warehouse.Replace("`", ""), "")
                Else
                    Field_Sigla = Normalize_Column_Name(Normalize_Column_Name_Special(ctrl.Name).Replace(Table_Name_Default.Replace("`", ""), ""))
                End If

                Select Case Field_Sigla
                    Case "id_"
                        Fields_List &= IIf(Fields_List.Trim.Length > 0, ",", "") & IIf(Schema_Name.ToLower.Contains("patrimonio"), Clas_Main.Integracao.TB_Imob_Col_Id, "id")

                    Case "sg_"
                        Fields_List &= IIf(Fields_List.Trim.Length > 0, ",", "") & "sigla"

                    Case "in_"
                        Fields_List &= IIf(Fields_List.Trim.Length > 0, ",", "") & "instalacao"

                    Case "vl_"
                        Fields_List &= IIf(Fields_List.Trim.Length > 0, ",", "") & "valor"

                    Case "ds_"
                        Fields_List &= IIf(Fields_List.Trim.Length > 0, ",", "") & IIf(Schema_Name.ToLower.Contains("patrimonio"), Clas_Main.Integracao.TB_Imob_Col_Descricao, "descricao")

                    Case Else
                        ' The column checks in this loop use Schema_Name as passed. The default
                        ' schema and the cep_ schema are applied only after the loop.
                        If Valid_Column_Exists(IIf(Sub_View_Name.Trim.Length = 0, Table_Name_Default, Sub_View_Name), Field_Sigla, Schema_Name) Then
                            Fields_List &= IIf(Fields_List.Trim.Length > 0, ",", "") & Field_Sigla
                        Else
                            ' A missing column is selected as a literal NULL so the positions do
                            ' not shift. The matching control then receives "" or 0.
                            Fields_List &= IIf(Fields_List.Trim.Length > 0, ",", "") & "NULL"
                        End If

                End Select
            Next

            Fields_Name = Split(Fields_List, ",")

            If Schema_Name.Trim.Length = 0 Then Schema_Name = Clas_MySQL.MySql_Schema_Name
            ' Any table name containing cep_ forces the schema to Integracao.BD_Cep_Nss. "cep_" is
            ' also removed from the name used in FROM.
            If Table_Name_Default.ToLower.Contains("cep_") Then Schema_Name = Clas_Main.Integracao.BD_Cep_Nss

            ' When a form is given, its name differs from the table, and the referenced table
            ' given does not exist, the referencing table is searched for. The code looks for a
            ' table whose column id_<table> references this one, first under <form>_del and then
            ' under <form>_dlo.
            If Not Form_Owner Is Nothing Then
                If Not Table_Name_Default = Form_Owner_Name Then
                    If Not Valid_Table_Exists(Referenced_Table_Name, Schema_Name) Then
                        Referenced_Table_Name = Get_Referenced_Table_Name_In_Column_Name(Form_Owner_Name + "_del", "id_" + Table_Name_Default, Schema_Name, Schema_Name)
                        If Referenced_Table_Name.Trim.Length = 0 Then Referenced_Table_Name = Get_Referenced_Table_Name_In_Column_Name(Form_Owner_Name + "_dlo", "id_" + Table_Name_Default, Schema_Name, Schema_Name)
                    End If
                End If
            End If

            If Referenced_Table_Name.Trim.Length > 0 Then Table_Name_Default = Referenced_Table_Name

            ' The `ativo` check runs on the referenced table name, before the meterage suffix is
            ' stripped or the warehouse name is replaced.
            has_Status = Valid_Column_Exists(Table_Name_Default, "ativo", Schema_Name)

            If Table_Name_Default.ToLower.Contains("_" + Clas_Objetos.CO_Schema_Meterage) Then
                Table_Name_Default = Table_Name_Default.ToLower.Replace("_" + Clas_Objetos.CO_Schema_Meterage, "")
            ElseIf Table_Name_Default.ToLower.Contains(Clas_Objetos.CO_Schema_Warehouse) Then
                Table_Name_Default = Clas_Objetos.Integration_Config_Other_Database.DB_Almox_Table_Material
            End If
            ' An existing vw_ view is used in FROM even when a referenced table replaced
            ' Table_Name_Default.
            Query = "SELECT " _
                    & Fields_List _
                    & " FROM `" & Schema_Name.Replace("`", "") & "`.`" & IIf(Sub_View_Name.Trim.Length = 0, Table_Name_Default, Sub_View_Name).ToString.Replace("`", "").Replace("cep_", "") & "`" _
                    & IIf(Criterion_Owner.Trim.Length > 0, " WHERE " & Criterion_Owner, "")

            ' Previous filters the order column below Id, Next filters it above Id, and Broad
            ' filters it equal to Id. Combined with the ordering below, Previous with Id 20 gives
            ' "... `id` < 20 ... ORDER BY `id` DESC LIMIT 0, 1", which is the nearest lower active
            ' row. First and Last get no Id filter, only ordering and LIMIT 1.
            If Navigate_Type = Clas_Objetos.CO_Navigate_Previous Or Navigate_Type = Clas_Objetos.CO_Navigate_Broad Or Navigate_Type = Clas_Objetos.CO_Navigate_Next Then
                Query &= IIf(Criterion_Owner.Trim.Length > 0, " AND ", " WHERE ")
                Query &= Order_Field_Name & " " & IIf(Navigate_Type = Clas_Objetos.CO_Navigate_Previous, " < ", IIf(Navigate_Type = Clas_Objetos.CO_Navigate_Next, " > ", " = ")) & Id
            End If
            ' The WHERE test searches the whole query text, so "WHERE" appearing inside
            ' Criterion_Owner also makes the `ativo` filter be joined with AND.
            If has_Status Then Query &= IIf(Query.Trim.Contains("WHERE"), " AND ", " WHERE ") & "`ativo` = 1 "
            If Navigate_Type = Clas_Objetos.CO_Navigate_Previous Or Navigate_Type = Clas_Objetos.CO_Navigate_Last Then
                Query &= " ORDER BY " & Order_Field_Name & " DESC LIMIT 0, 1"
            ElseIf Navigate_Type = Clas_Objetos.CO_Navigate_Next Or Navigate_Type = Clas_Objetos.CO_Navigate_First Then
                Query &= " ORDER BY " & Order_Field_Name & " ASC LIMIT 0, 1"
            Else
                ' Any other navigation type, such as the default "Geral", returns every row in
                ' ascending order, and the controls are filled from the first one.
                Query &= " ORDER BY " & Order_Field_Name & " ASC"
            End If


            If Clas_MySQL.Query_Consult(Query, rs, True, True) Then
                With rs
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            For I As Integer = Fields.GetLowerBound(0) To Fields.GetUpperBound(0)
                                ' The data type is read from the final table name and the I-th
                                ' column. Numeric types show 0 for NULL, and all other types show
                                ' an empty string. Every control is cast to TextBox, so a control
                                ' of another type throws and ends in the error message.
                                Select Case Get_Type(Get_Data_Type(Table_Name_Default, Fields_Name(I), Schema_Name))
                                    Case "double", "integer"
                                        DirectCast(Fields(I), TextBox).Text = IIf(IsDBNull(.Fields(Fields_Name(I)).Value), 0, .Fields(Fields_Name(I)).Value)
                                    Case Else
                                        DirectCast(Fields(I), TextBox).Text = IIf(IsDBNull(.Fields(Fields_Name(I)).Value), "", .Fields(Fields_Name(I)).Value)
                                End Select
                            Next
                        Else
                            ' When no row is found, only Broad navigation reacts. It warns, then
                            ' clears the enabled boxes and sets the first one, the id slot, to
                            ' "0". Next past the last row leaves the controls unchanged.
                            If Navigate_Type = Clas_Objetos.CO_Navigate_Broad Then
                                MessageBox.Show("Registro inválido, tente outro!", Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                For I As Integer = Fields.GetLowerBound(0) To Fields.GetUpperBound(0)
                                    If DirectCast(Fields(I), TextBox).Enabled Then
                                        If I = 0 Then
                                            DirectCast(Fields(I), TextBox).Text = "0"
                                        Else
                                            DirectCast(Fields(I), TextBox).Clear()
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        .Close()
                    End If
                End With
            End If

        Catch ex As Exception
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes a recordset still left open, for example after an exception in the middle of
            ' the fill.
            If rs IsNot Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            rs = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Search register in sub table
    ''' </summary>

    Public Sub Search_Sub_Table(ByRef Form_Owner As Control,
                                ByRef Ctrl_Fields() As Control,
                                ByVal Table_Name As String,
                                ByVal Criterion_Owner As String,
                                Optional ByVal Schema_Name As String = "")
        'Declaration
        Dim Field_Name As String = String.Empty
        ' Loads the first row of a SELECT * filtered by Criterion_Owner and copies it into the
        ' controls. Each control's column name comes from its control name, and the handling
        ' depends on the control type. An empty criterion reads the whole table and uses its first
        ' row.
        Dim Data_Type As String = String.Empty
        Dim Date_Test As Date = Nothing
        Dim Sql As String = String.Empty
        Dim rs As New Recordset

        Try
            If Schema_Name.Trim.Length = 0 Then Schema_Name = Clas_MySQL.MySql_Schema_Name

            Sql = "SELECT * FROM `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "`" _
                & IIf(Criterion_Owner.Trim.Length > 0, " WHERE " & Criterion_Owner, "")

            If Clas_MySQL.Query_Consult(Sql, rs, True, True) Then
                With rs
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            If Ctrl_Fields IsNot Nothing Then

                                For Each ctrl As Control In Ctrl_Fields
                                    ' "_cep_" in the name becomes "_". The column type comes from
                                    ' Get_Data_Type on the given table.
                                    Field_Name = Normalize_Column_Name(ctrl.Name.ToString).Replace("_cep_", "_")
                                    Data_Type = Get_Type(Get_Data_Type(Table_Name.Replace("`", ""), Field_Name, Schema_Name))

                                    If TypeOf ctrl Is DateTimePicker Then
                                        If Field_Name.ToLower = "dt_cadastro" Then
                                            ' A NULL date becomes 1900-01-01 through the implicit
                                            ' conversion of a string to Date. The dt_cadastro
                                            ' control always reads that fixed column.
                                            Date_Test = IIf(IsDBNull(.Fields("dt_cadastro").Value), "1900-01-01", .Fields("dt_cadastro").Value)
                                            DirectCast(ctrl, DateTimePicker).Value = Date_Test
                                        Else
                                            DirectCast(ctrl, DateTimePicker).Value = IIf(IsDBNull(.Fields(Field_Name).Value), "1900-01-01", .Fields(Field_Name).Value)
                                        End If
                                    ElseIf TypeOf ctrl Is TextBox Then
                                        If Field_Name.ToLower = "id" Then
                                            DirectCast(ctrl, TextBox).Text = IIf(IsDBNull(.Fields("id").Value), "0", .Fields("id").Value)
                                        Else
                                            Select Case Data_Type.ToLower
                                                Case "integer"
                                                    DirectCast(ctrl, TextBox).Text = IIf(IsDBNull(.Fields(Field_Name).Value), "0", .Fields(Field_Name).Value)

                                                Case "double"
                                                    DirectCast(ctrl, TextBox).Text = IIf(IsDBNull(.Fields(Field_Name).Value), "0", .Fields(Field_Name).Value)
                                                    ' Double values are reformatted through
                                                    ' Format_Number_Tag only when the TextBox has a Tag.
                                                    If Not DirectCast(ctrl, TextBox).Tag Is Nothing Then Format_Number_Tag(DirectCast(ctrl, TextBox))

                                                Case Else
                                                    DirectCast(ctrl, TextBox).Text = IIf(IsDBNull(.Fields(Field_Name).Value), "", .Fields(Field_Name).Value)

                                            End Select
                                        End If
                                    ElseIf TypeOf ctrl Is ComboBox Then
                                        ' For grupo, a NULL value matches the item "B". Matching
                                        ' ignores case, and when nothing matches the current
                                        ' selection is left unchanged.
                                        If Field_Name.ToLower = "grupo" Then
                                            For I As Integer = 0 To DirectCast(ctrl, ComboBox).Items.Count - 1
                                                If IIf(IsDBNull(.Fields(Field_Name).Value), "B", .Fields(Field_Name).Value).ToString.ToUpper = DirectCast(ctrl, ComboBox).Items.Item(I).ToString.ToUpper Then
                                                    DirectCast(ctrl, ComboBox).SelectedIndex = I
                                                    Exit For
                                                End If
                                            Next
                                        ElseIf Field_Name.ToLower = "imagem_key" Then
                                            For I As Integer = 0 To DirectCast(ctrl, ComboBox).Items.Count - 1
                                                ' For imagem_key, the stored value is passed through
                                                ' Clas_Main.Crypt and compared with the item text
                                                ' exactly, case included.
                                                If DirectCast(ctrl, ComboBox).Items.Item(I).ToString = Clas_Main.Crypt(IIf(IsDBNull(.Fields(Field_Name).Value), "", .Fields(Field_Name).Value)) Then
                                                    DirectCast(ctrl, ComboBox).SelectedIndex = I
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            For I As Integer = 0 To DirectCast(ctrl, ComboBox).Items.Count - 1
                                                If IIf(IsDBNull(.Fields(Field_Name).Value), "", .Fields(Field_Name).Value).ToString.ToUpper = DirectCast(ctrl, ComboBox).Items.Item(I).ToString.ToUpper Then
                                                    DirectCast(ctrl, ComboBox).SelectedIndex = I
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    ElseIf TypeOf ctrl Is CheckBox Then
                                        ' A NULL or 0 value unchecks the box, and any other value
                                        ' checks it.
                                        DirectCast(ctrl, CheckBox).Checked = IIf(IIf(IsDBNull(.Fields(Field_Name).Value), 0, .Fields(Field_Name).Value) = 0, False, True)
                                    End If
                                Next
                            End If
                        Else
                            ' When no row is found, a warning is shown and every control keeps its
                            ' current value.
                            MessageBox.Show("Registro não localizado, tente outro!", Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                        .Close()
                    End If
                End With
            End If

        Catch ex As Exception
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If rs IsNot Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            rs = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Execute routine Mysql
    ''' </summary>
    ''' <param name="Query"></param>

    Public Sub Execute_Job(ByVal Query As String,
                           ByVal Table_Name As String)
        ' Wraps the statements in a one-off MySQL EVENT scheduled two seconds later, so they run
        ' on the server after this call returns. The event runs only when the server's event
        ' scheduler is on. The name joins the table name, the current time to the second and the
        ' user id, as in job_tup_pedido_<yyyyMMddHHmmss>_7. A second call for the same table and
        ' user within the same second repeats that name, so its CREATE fails. Errors here reflect
        ' only creating the event, never running it. An empty query does nothing.
        Dim Query_Formated_Declaration As String = String.Empty

        Try
            If Query.Trim.Length > 0 Then
                Query_Formated_Declaration = "CREATE DEFINER=`" & Clas_MySQL.MySql_User_Name.Replace("`", "") & "`@`%` " &
                    "EVENT `job_tup_" & Table_Name.ToLower.Replace("`", "") & "_" & Format(Now, "yyyyMMddHHmmss") & "_" & Clas_Main.Usuario.Id & "` " &
                    "ON SCHEDULE AT CURRENT_TIMESTAMP + INTERVAL 2 SECOND " & vbCrLf &
                    "DO BEGIN " & vbCrLf &
                    Query & vbCrLf &
                    "END;"
                Clas_MySQL.Adodb_Connection.Execute(Query_Formated_Declaration)
            End If

        Catch ex As Exception
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Let Factor Conversion
    ''' </summary>
    ''' <param name="Id"></param>

    Public Sub Let_Factor_conversion(ByVal Id As Double,
                                     ByRef Factor_Phase As Double,
                                     ByRef Factor_Neutral As Double)
        ' Reads the phase and neutral conversion factors for one segment id into the ByRef
        ' arguments. A NULL factor gives 0. When no row is found, the caller's values stay
        ' unchanged. Any error sets both factors to 0.
        Dim Query As String = String.Empty
        Dim rs As New Recordset

        Try
            Query = "SELECT `id`, `vl_fator_conversao_fase`, `vl_fator_conversao_neutro` " _
                    & "FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Condutor.Replace("`", "") & "` WHERE `id` = " & Id

            If Clas_MySQL.Query_Consult(Query, rs, True, True) Then
                With rs
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            Factor_Phase = IIf(IsDBNull(.Fields("vl_fator_conversao_fase").Value), 0, .Fields("vl_fator_conversao_fase").Value)
                            Factor_Neutral = IIf(IsDBNull(.Fields("vl_fator_conversao_neutro").Value), 0, .Fields("vl_fator_conversao_neutro").Value)
                        End If
                        .Close()
                    End If
                End With
            End If

        Catch ex As Exception
            Factor_Phase = 0.0
            Factor_Neutral = 0.0
        Finally
            rs = Nothing
        End Try

    End Sub

End Module
