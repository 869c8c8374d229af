Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

    ''' <summary>
    ''' Método padrão para atualização de valor.
    ''' </summary>
    ''' <param name="Table_Name">Nome da tabela.</param>
    ''' <param name="Id">Número de identificação.</param>
    ''' <param name="Schema_Name">Nome do banco de dados a ser consultado.</param>
    Public Sub Set_Default_Registry(ByVal Table_Name As String, ByVal Id As Double, Optional ByVal Schema_Name As String = "", Optional ByVal Criterion_Save As String = "")
        ' Makes row Id the table's default by clearing `padrao` on every other flagged row and
        ' then setting it on Id. Both updates run inside one transaction, so they commit together.
        ' Criterion_Save limits both updates to the same subset of rows, so each subset can keep
        ' its own default.
        Try
            Dim SQL_Texto As String = String.Empty
            ' The permission check comes before any SQL, so a user without Rule_Default only sees
            ' a message. The confirmation dialog's default button is No, so pressing Enter
            ' cancels.
            If Usuario.Rule_Default Then
                If MessageBox.Show("Deseja definir este registro como padrão?", Default_MessageBox_System, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' A blank Schema_Name falls back to MySql_Schema_Name.
                    If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name
                    Adodb_Connection.Execute("START TRANSACTION")
                    ' Backticks are stripped from the schema and table names so each name stays
                    ' inside its own quoting. For example, Id 15 gives "... SET `padrao` = 0 WHERE
                    ' `padrao` = 1 AND `id` <> 15".
                    SQL_Texto = "UPDATE `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "` SET `padrao` = 0 WHERE `padrao` = 1 AND `id` <> " & Id
                    If Criterion_Save.Trim.Length > 0 Then
                        ' The criterion is appended after an existing WHERE, so a leading "WHERE"
                        ' is turned into AND. For example, "WHERE grupo = 'A'" becomes "AND grupo
                        ' = 'A'". The check is case-sensitive, and Replace changes every "WHERE"
                        ' in the text, not only the first.
                        If Left(Criterion_Save.Trim, 5) = "WHERE" Then Criterion_Save = Criterion_Save.Replace("WHERE", "AND")
                        SQL_Texto &= " " & Criterion_Save
                    End If
                    Adodb_Connection.Execute(SQL_Texto)
                    SQL_Texto = "UPDATE `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "` SET `padrao` = 1 WHERE `id` = " & Id
                    If Criterion_Save.Trim.Length > 0 Then
                        ' Criterion_Save was already rewritten for the first update, so this check
                        ' finds nothing left to change and the same criterion is reused.
                        If Left(Criterion_Save.Trim, 5) = "WHERE" Then Criterion_Save = Criterion_Save.Replace("WHERE", "AND")
                        SQL_Texto &= " " & Criterion_Save
                    End If
                    Adodb_Connection.Execute(SQL_Texto)
                    Adodb_Connection.Execute("COMMIT")
                    ' The success message is shown only after COMMIT has returned.
                    MessageBox.Show("Registro definido como padrão realizado com sucesso!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Sem permissão para definição de padrão!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' When the ADODB connection recorded an error, its last entry supplies the message;
            ' otherwise the .NET exception text is shown. ROLLBACK is sent in both cases, after
            ' the user closes the dialog.
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString(), Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
        End Try
    End Sub

    ''' <summary>
    ''' Busca os valores registrados.
    ''' </summary>
    ''' <param name="Form_Owner">Formulário proprietário.</param>
    ''' <param name="Ctrl_Fields">Elementos a serem carregados.</param>   
    ''' <param name="Table_Name">Nome da tabela.</param>
    ''' <param name="Id">Número de identificação.</param>
    ''' <param name="Schema_Name">Nome do banco de dados a ser consultado.</param>
    Public Function Search(ByRef Form_Owner As Form, ByRef Ctrl_Fields() As Control, ByVal Table_Name As String, ByVal Id As Double, ByVal Criterion_Owner As String, Optional ByVal Navigate_Type As String = "Geral", Optional ByVal Schema_Name As String = "", Optional ByVal New_Record As Boolean = False) As Integer
        ' Builds a SELECT from Criterion_Owner and Navigate_Type, then copies the first returned
        ' row into Ctrl_Fields, choosing how to fill each control by its type. It returns 1 when a
        ' row is loaded, 0 when a broad search finds nothing, and -1 otherwise or on error.
        Dim Field_Name As String = String.Empty
        Dim Field_Type As String = String.Empty
        Dim Field_Value_Date As Date
        ' The result stays -1 when Query_Consult fails, when the recordset is not open, or when a
        ' previous, next, first or last search finds no row; that last case shows no message.
        Dim Search_Result As Integer = -1
        Dim Field_Value_Number As Date
        Dim SQL_Texto As String = String.Empty
        Dim Recordset_Temporary As New ADODB.Recordset
        ' The wait form is owned by Form_Owner and is closed in Finally on every path.
        Dim Frm_Aguarde As New Frm_Aguarde("Aguarde! Carregando: " & Form_Owner.Text)
        Frm_Aguarde.Show(Form_Owner)
        Try
            ' A blank Navigate_Type falls back to CO_Navigate_Broad.
            If Navigate_Type.Trim.Length = 0 Then Navigate_Type = CO_Navigate_Broad
            If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name
            SQL_Texto = "SELECT * FROM `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "`" & IIf(Criterion_Owner.Trim.Length > 0, " WHERE " & Criterion_Owner, "")
            If Navigate_Type = CO_Navigate_Previous Or Navigate_Type = CO_Navigate_Broad Or Navigate_Type = CO_Navigate_Next Then
                ' Only previous, next and broad searches filter by id. For example,
                ' Criterion_Owner "ativo = 1" with next and Id 10 gives "... WHERE ativo = 1 AND
                ' `id`  >  10 ORDER BY `id` ASC LIMIT 0, 1".
                SQL_Texto &= IIf(Criterion_Owner.Trim.Length > 0, " AND ", " WHERE ")
                SQL_Texto &= "`id` " & IIf(Navigate_Type = CO_Navigate_Previous, " < ", IIf(Navigate_Type = CO_Navigate_Next, " > ", " = ")) & Id
            End If
            ' First and last have no id filter, so they return the lowest or highest id among the
            ' rows that match the criterion. Any other value returns every row in ascending order,
            ' and only the first row is read.
            If Navigate_Type = CO_Navigate_Previous Or Navigate_Type = CO_Navigate_Last Then
                SQL_Texto &= " ORDER BY `id` DESC LIMIT 0, 1"
            ElseIf Navigate_Type = CO_Navigate_Next Or Navigate_Type = CO_Navigate_First Then
                SQL_Texto &= " ORDER BY `id` ASC LIMIT 0, 1"
            Else
                SQL_Texto &= " ORDER BY `id` ASC"
            End If
            ' Only a broad search clears the form first, so a previous or next search that finds
            ' no row leaves the current values on screen.
            If Navigate_Type = CO_Navigate_Broad Then Form_Clear(Form_Owner)
            If Query_Consult(SQL_Texto, Recordset_Temporary, True, True) Then
                With Recordset_Temporary
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            If Not Ctrl_Fields Is Nothing Then
                                For Each Ctrl_Item As Control In Ctrl_Fields
                                    ' The column name comes from the control's name, with "_cep_"
                                    ' collapsed to "_". Each control must therefore map to a
                                    ' column of the result, or reading .Fields fails and the catch
                                    ' returns -1.
                                    Field_Name = Normalize_Column_Name(Ctrl_Item.Name.ToString).Replace("_cep_", "_")
                                    ' The data type is looked up once per control, and it is used
                                    ' only by the TextBox branch.
                                    Field_Type = Get_Type(Get_Data_Type(Table_Name.Replace("`", ""), Field_Name, Schema_Name))
                                    If TypeOf Ctrl_Item Is DateTimePicker Then
                                        If Field_Name.ToLower = "dt_cadastro" Then
                                            ' A NULL date shows as 1900-01-01.
                                            Field_Value_Date = IIf(IsDBNull(.Fields("dt_cadastro").Value), "1900-01-01", .Fields("dt_cadastro").Value)
                                            DirectCast(Ctrl_Item, DateTimePicker).Value = Field_Value_Date
                                        Else
                                            DirectCast(Ctrl_Item, DateTimePicker).Value = IIf(IsDBNull(.Fields(Field_Name).Value), "1900-01-01", .Fields(Field_Name).Value)
                                        End If
                                    ElseIf TypeOf Ctrl_Item Is TextBox Then
                                        If Field_Name.ToLower = "id" Then
                                            ' When New_Record is True the id box is left
                                            ' untouched, while the other fields are still copied
                                            ' from the row.
                                            If Not New_Record Then DirectCast(Ctrl_Item, TextBox).Text = IIf(IsDBNull(.Fields("id").Value), "0", .Fields("id").Value)
                                        Else
                                            Select Case Field_Type.ToLower
                                                Case "integer"
                                                    DirectCast(Ctrl_Item, TextBox).Text = IIf(IsDBNull(.Fields(Field_Name).Value), "0", .Fields(Field_Name).Value)
                                                Case "double"
                                                    DirectCast(Ctrl_Item, TextBox).Text = IIf(IsDBNull(.Fields(Field_Name).Value), "0", .Fields(Field_Name).Value)
                                                    ' A double value is formatted by Format_Number_Tag
                                                    ' only when the text box has a Tag.
                                                    If Not DirectCast(Ctrl_Item, TextBox).Tag Is Nothing Then Format_Number_Tag(DirectCast(Ctrl_Item, TextBox))
                                                Case Else
                                                    DirectCast(Ctrl_Item, TextBox).Text = IIf(IsDBNull(.Fields(Field_Name).Value), "", .Fields(Field_Name).Value)
                                            End Select
                                        End If
                                    ElseIf TypeOf Ctrl_Item Is ComboBox Then
                                        If Field_Name.ToLower = "grupo" Then
                                            For Index_Element As Integer = 0 To DirectCast(Ctrl_Item, ComboBox).Items.Count - 1
                                                ' A NULL group is treated as "B", and the comparison
                                                ' ignores case. If no item matches, the selection
                                                ' stays as it was.
                                                If IIf(IsDBNull(.Fields(Field_Name).Value), "B", .Fields(Field_Name).Value).ToString.ToUpper = DirectCast(Ctrl_Item, ComboBox).Items(Index_Element).ToString.ToUpper Then
                                                    DirectCast(Ctrl_Item, ComboBox).SelectedIndex = Index_Element
                                                    Exit For
                                                End If
                                            Next
                                        ElseIf Field_Name.ToLower = "imagem_key" Then
                                            For Index_Element As Integer = 0 To DirectCast(Ctrl_Item, ComboBox).Items.Count - 1
                                                ' The stored key is passed through Crypt before it
                                                ' is compared, and the match is exact and
                                                ' case-sensitive.
                                                If DirectCast(Ctrl_Item, ComboBox).Items(Index_Element).ToString = Crypt(IIf(IsDBNull(.Fields(Field_Name).Value), "", .Fields(Field_Name).Value)) Then
                                                    DirectCast(Ctrl_Item, ComboBox).SelectedIndex = Index_Element
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            For Index_Element As Integer = 0 To DirectCast(Ctrl_Item, ComboBox).Items.Count - 1
                                                If IIf(IsDBNull(.Fields(Field_Name).Value), "", .Fields(Field_Name).Value).ToString.ToUpper = DirectCast(Ctrl_Item, ComboBox).Items(Index_Element).ToString.ToUpper Then
                                                    DirectCast(Ctrl_Item, ComboBox).SelectedIndex = Index_Element
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    ElseIf TypeOf Ctrl_Item Is CheckBox Then
                                        ' Any nonzero value checks the box, and NULL counts as 0,
                                        ' so it leaves the box unchecked.
                                        DirectCast(Ctrl_Item, CheckBox).Checked = IIf(IIf(IsDBNull(.Fields(Field_Name).Value), 0, .Fields(Field_Name).Value) = 0, False, True)
                                    End If
                                Next
                            End If
                            ' The status bar is refreshed from this recordset only when a row was
                            ' found.
                            Call Set_StatusBars_ToolStripStatusLabel(Form_Owner, Recordset_Temporary)
                            Search_Result = 1
                        Else
                            ' Only a broad search warns and returns 0. A navigation search with no
                            ' row returns -1 silently, so callers can tell "no further row" apart
                            ' from "not found".
                            If Navigate_Type = CO_Navigate_Broad Then
                                MessageBox.Show("Registro não localizado, tente outro!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Search_Result = 0
                            End If
                        End If
                        .Close()
                    End If
                End With
            End If
            Return Search_Result
        Catch ex As Exception
            ' Any exception shows its message and returns -1, and Finally still closes the
            ' recordset and the wait form.
            MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        Finally
            ' The open-state check avoids closing again a recordset that was already closed inside
            ' the With block.
            If Recordset_Temporary IsNot Nothing AndAlso Recordset_Temporary.State = ADODB.ObjectStateEnum.adStateOpen Then Recordset_Temporary.Close()
            Recordset_Temporary = Nothing
            Frm_Aguarde.Close()
            Frm_Aguarde = Nothing
        End Try
    End Function

End Module
