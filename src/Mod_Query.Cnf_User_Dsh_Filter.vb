' Stores per-user dashboard display settings and per-user saved filters in the MySQL schema named
' by Integracao.BD_Falcon, using the shared Adodb_Connection. The dashboard settings live in the
' global User_Table. Default_Cnf_User_Dsh fills it with starting values in memory, and
' Save_Cnf_User_Dsh writes it out, choosing INSERT or UPDATE from User_Table.Id. Filters are keyed
' by the current Usuario.Id and a table name: Load_Cnf_User_Filter fills a ComboBox with them, and
' the save and delete routines change single rows by id. Each write runs between START TRANSACTION
' and COMMIT, shows a message box with the outcome, and issues ROLLBACK when any exception occurs.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos
Partial Public Module Mod_Query

    ''' <summary>
    ''' Builds one statement in MySQL's INSERT ... SET form, which takes the same column list as
    ''' UPDATE ... SET, so only the verb and the trailing WHERE differ between the two cases. With
    ''' User_Table.Id = 0 the text begins "INSERT INTO `schema`.`cnf_user_dsh` SET" and has no
    ''' WHERE. With Id = 12 it begins "UPDATE" and ends "WHERE `id` = 12". Errors are shown to the
    ''' user and not rethrown.
    ''' </summary>
    Public Sub Save_Cnf_User_Dsh()
        Dim _StringBuilder As String = String.Empty
        Try
            ' Backticks are removed from the schema name so it cannot end the quoted identifier
            ' early. Numeric and boolean values are joined in unquoted; a Boolean becomes True or
            ' False in the text, which MySQL reads as 1 and 0. `ativo` is always written as 1, and
            ' whatever Set_User_Table_Name returns is placed after it and before the WHERE clause.
            _StringBuilder = _
                "" & _
                "" & IIf(User_Table.Id > 0, "UPDATE ", "INSERT INTO ") _
                    & "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_user_dsh` SET " & _
                "" & _
                "" & _
                "  `id_user` = " & Usuario.Id & _
                ", `ds_user` = '" & Set_String_MySql(Usuario.Name, False) & "'" & _
                ", `vd_backcolor` = '" & Set_String_MySql(User_Table.Vd_backcolor, False) & "'" & _
                ", `vd_font_name` = '" & Set_String_MySql(User_Table.Vd_font_name, False) & "'" & _
                ", `vd_selectioncolor` = '" & Set_String_MySql(User_Table.Vd_selectioncolor, False) & "'" & _
                ", `vd_selectionoutlineonly` = " & User_Table.Vd_selectionoutlineonly & _
                ", `vd_seleciontransparency` = " & User_Table.Vd_seleciontransparency & _
                ", `vd_selectionwidth` = " & User_Table.Vd_selectionwidth & _
                ", `na_backcolor` = '" & Set_String_MySql(User_Table.Na_backcolor, False) & "'" & _
                ", `na_rose_backcolor` = '" & Set_String_MySql(User_Table.Na_rose_backcolor, False) & "'" & _
                ", `na_rose_bordercolor` = '" & Set_String_MySql(User_Table.Na_rose_bordercolor, False) & "'" & _
                ", `na_font_name` = '" & Set_String_MySql(User_Table.Na_font_name, False) & "'" & _
                ", `na_font_size` = " & User_Table.Na_font_size & _
                ", `na_font_bold` = " & User_Table.Na_font_bold & _
                ", `na_font_italic` = " & User_Table.Na_font_italic & _
                ", `na_font_strikeout` = " & User_Table.Na_font_strikeout & _
                ", `na_font_underline` = " & User_Table.Na_font_underline & _
                ", `na_forecolor` = '" & Set_String_MySql(User_Table.Na_forecolor, False) & "'" & _
                ", `na_style` = " & User_Table.Na_style & _
                ", `na_transparent` = " & User_Table.Na_transparent & _
                ", `sc_backcolor` = '" & Set_String_MySql(User_Table.Sc_backcolor, False) & "'" & _
                ", `sc_dividercolor1` = '" & Set_String_MySql(User_Table.Sc_dividercolor1, False) & "'" & _
                ", `sc_dividercolor2` = '" & Set_String_MySql(User_Table.Sc_dividercolor2, False) & "'" & _
                ", `sc_font_name` = '" & Set_String_MySql(User_Table.Sc_font_name, False) & "'" & _
                ", `sc_font_size` = " & User_Table.Sc_font_size & _
                ", `sc_font_bold` = " & User_Table.Sc_font_bold & _
                ", `sc_font_italic` = " & User_Table.Sc_font_italic & _
                ", `sc_font_strikeout` = " & User_Table.Sc_font_strikeout & _
                ", `sc_font_underline` = " & User_Table.Sc_font_underline & _
                ", `sc_forecolor` = '" & Set_String_MySql(User_Table.Sc_forecolor, False) & "'" & _
                ", `sc_transparent` = " & User_Table.Sc_transparent & _
                ", `ativo` = " & 1 & _
                "" & _
                Set_User_Table_Name("", "") & _
                "" & _
                "" & IIf(User_Table.Id > 0, "WHERE `id` = " & User_Table.Id, "") & _
                ""
            'Executando
            Adodb_Connection.Execute("START TRANSACTION")
            Adodb_Connection.Execute(_StringBuilder)
            ' Reads the new key before COMMIT, while the transaction is still open. Storing it in
            ' User_Table.Id means the next call to this routine builds an UPDATE of the same row
            ' instead of inserting another one.
            If User_Table.Id <= 0 Then User_Table.Id = Get_Last_Insert_ID("cnf_user_dsh", Integracao.BD_Falcon)
            Adodb_Connection.Execute("COMMIT")
            'Mensaguem de sucesso...
            MessageBox.Show("Registro salvo com sucesso.", _
                Default_MessageBox_System, _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Asterisk)
            'Se houve erro...
        Catch ex As Exception
            ' The provider's own message is preferred: when the connection's Errors collection has
            ' entries, the Description of the last one is shown, otherwise the .NET exception
            ' text. In both branches ROLLBACK then undoes the statement that was not committed.
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & Adodb_Connection.Errors.Item(Adodb_Connection.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Call Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Call Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sets starting values on the in-memory User_Table only; nothing reaches the database until
    ''' Save_Cnf_User_Dsh runs. Id is left untouched, so applying these defaults to a loaded record
    ''' and then saving overwrites that row rather than adding a new one.
    ''' </summary>
    Public Sub Default_Cnf_User_Dsh()
        With User_Table
            ' Colours are kept as names, or as a hex string for the selection colour, and
            ' Save_Cnf_User_Dsh writes them back as quoted text.
            .Vd_backcolor = "Black"
            .Vd_font_name = "Courier New"
            .Vd_selectioncolor = "ff0000ff"
            .Vd_selectionoutlineonly = False
            .Vd_seleciontransparency = 30
            .Vd_selectionwidth = 110

            .Na_backcolor = "Black"
            .Na_rose_backcolor = "Gainsboro"
            .Na_rose_bordercolor = "White"
            .Na_font_name = "Segoe UI"
            .Na_font_size = 9
            .Na_font_bold = 1
            .Na_font_italic = False
            .Na_font_strikeout = False
            .Na_font_underline = False
            .Na_forecolor = "ControlText"
            .Na_style = 6
            .Na_transparent = 1

            .Sc_backcolor = "Black"
            .Sc_dividercolor1 = "White"
            .Sc_dividercolor2 = "Black"
            .Sc_font_name = "Segoe UI"
            .Sc_font_size = 9
            .Sc_font_bold = 1
            .Sc_font_italic = False
            .Sc_font_strikeout = False
            .Sc_font_underline = False
            .Sc_forecolor = "Window"
            .Sc_transparent = 1
        End With
    End Sub

    ''' <summary>
    ''' Lists the current user's saved filters for one table. ComboBox_Owner is cleared first, so
    ''' calling this again replaces the list instead of appending to it. Each row becomes a
    ''' Clas_ComboBox_DDS built from its id, key_user, filter_user and filter_system. There is no
    ''' Catch, so a failure passes up to the caller after the Finally block runs.
    ''' </summary>
    Public Sub Load_Cnf_User_Filter(Table_Name As String, ByRef ComboBox_Owner As ComboBox)
        Dim _Id As Long = 0
        Dim _Key_User As String = String.Empty
        Dim _Filter_User As String = String.Empty
        Dim _Filter_System As String = String.Empty
        Dim _StringBuilder As String = String.Empty
        Dim _Recordset As New ADODB.Recordset
        Try
            ComboBox_Owner.Items.Clear()
            _StringBuilder = _
                "SELECT *  " & _
                " FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_user_filter` " & _
                " WHERE `id_user` = " & Usuario.Id & "  " & _
                " AND `table_name` = '" & Set_String_MySql(Table_Name.Replace("`", ""), False) & "'" & _
                ""
            ' Items are added only when the query reports success, the recordset is open and it
            ' has at least one row; in every other case the ComboBox stays empty.
            If Query_Consult(_StringBuilder, _Recordset, True, True) Then
                With _Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                ' NULL columns are replaced with 0 or an empty string. IIf
                                ' evaluates both branches, which does no harm here because reading
                                ' Value on a NULL field yields DBNull.
                                _Id = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                _Key_User = IIf(IsDBNull(.Fields("key_user").Value), "", .Fields("key_user").Value)
                                _Filter_User = IIf(IsDBNull(.Fields("filter_user").Value), "", .Fields("filter_user").Value)
                                _Filter_System = IIf(IsDBNull(.Fields("filter_system").Value), "", .Fields("filter_system").Value)
                                ComboBox_Owner.Items.Add(New Clas_ComboBox_DDS(_Id, _Key_User, _Filter_User, _Filter_System))
                                .MoveNext()
                            End While
                        End If
                        ' Close is reached only for an open recordset, whether or not it held any
                        ' rows.
                        .Close()
                    End If
                End With
            End If
        Finally
            ComboBox_Owner.SelectedItem = -1
            ''Liberando Objeto da memória...
            _Recordset = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes one filter row for the current user, switching between INSERT ... SET and UPDATE ...
    ''' SET on Id in the same way as Save_Cnf_User_Dsh. Returns True after COMMIT and False when any
    ''' step throws. No new id is read back after an insert, so a caller that needs the new row's id
    ''' must reload, for example through Load_Cnf_User_Filter.
    ''' </summary>
    Public Function Save_Cnf_User_Filter(Id As Long, Key_User As String, Table_Name As String, Filter_User As String, Filter_System As String) As Boolean
        Dim _StringBuilder As String = String.Empty
        Try
            ' The table name has its backticks removed before it is quoted, the same way
            ' Load_Cnf_User_Filter treats it in its WHERE clause. A filter saved under a name is
            ' therefore found again under that same name.
            _StringBuilder = _
                "" & _
                "" & IIf(Id > 0, "UPDATE ", "INSERT INTO ") _
                    & "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_user_filter` SET " & _
                "" & _
                "" & _
                "  `id_user` = " & Usuario.Id & _
                ", `ds_user` = '" & Set_String_MySql(Usuario.Name, False) & "'" & _
                ", `key_user` = '" & Set_String_MySql(Key_User, False) & "'" & _
                ", `table_name` = '" & Set_String_MySql(Table_Name.Replace("`", ""), False) & "'" & _
                ", `filter_user` = '" & Set_String_MySql(Filter_User, False) & "'" & _
                ", `filter_system` = '" & Set_String_MySql(Filter_System, False) & "'" & _
                ", `ativo` = " & 1 & _
                "" & _
                Set_User_Table_Name("", "") & _
                "" & _
                "" & IIf(Id > 0, " WHERE `id` = " & Id, "") & _
                ""
            'Executando
            Adodb_Connection.Execute("START TRANSACTION")
            Adodb_Connection.Execute(_StringBuilder)
            Adodb_Connection.Execute("COMMIT")
            'Mensaguem de sucesso...
            MessageBox.Show("Registro salvo com sucesso.", _
                Default_MessageBox_System, _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Asterisk)
            ' Assigning to the function name sets the return value. The Finally block is empty, so
            ' this is the value the caller receives.
            Save_Cnf_User_Filter = True
        Catch ex As Exception
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & Adodb_Connection.Errors.Item(Adodb_Connection.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Call Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Call Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
            Save_Cnf_User_Filter = False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Deletes one filter row by primary key. An id that matches no row still commits and reports
    ''' success, because a DELETE that affects zero rows raises no error.
    ''' </summary>
    Public Function Delete_Cnf_User_Filter(Id As Long) As Boolean
        Try
            'Executando
            Adodb_Connection.Execute("START TRANSACTION")
            Adodb_Connection.Execute("DELETE FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_user_filter` WHERE `id` = " & Id)
            Adodb_Connection.Execute("COMMIT")
            'Mensaguem de sucesso...
            MessageBox.Show("Registro apagado com sucesso.", _
                Default_MessageBox_System, _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Asterisk)
            Delete_Cnf_User_Filter = True
        Catch ex As Exception
            With Adodb_Connection
                ' Error reporting matches the other writes: the provider's last error if there is
                ' one, otherwise the exception message, followed by ROLLBACK and a False result.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & Adodb_Connection.Errors.Item(Adodb_Connection.Errors.Count - 1).Description.ToString, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Call Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, _
                                    Default_MessageBox_System, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Call Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
            Delete_Cnf_User_Filter = False
        Finally
        End Try
    End Function


End Module
