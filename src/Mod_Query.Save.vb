Imports ADODB

Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Clas_Main

Partial Public Module Mod_Query

    'Salvar registro
    'Retorno -1 - Erro, retorno 0 - Registro já possui movimentação, retorno 1 - Ok, retorno 2 - Registro não encontrado
    Public Function Save(ByRef Form_Owner As Form, _
                         ByVal Table_Name As String, _
                         ByVal Id As Double, _
                         Optional ByVal Lock_Registry_In_Use As Boolean = True, _
                         Optional ByRef Image_List() As ImageList = Nothing, _
                         Optional ByVal Image_Field() As String = Nothing, _
                         Optional ByVal Picture_Box() As PictureBox = Nothing, _
                         Optional ByRef List_View() As ListView = Nothing, _
                         Optional ByVal Schema_Name As String = "", _
                         Optional ByVal Criterion_Save As String = "", _
                         Optional ByVal Show_Message_Save As Boolean = True _
                         ) As Integer

        ' Index of the control in _CtrlFields that receives the generated id after an insert; it
        ' stays 0 here, so the first control returned for the main table is the one used.
        Dim _State As Integer = 0
        ' Holds the id of the saved row, whether updated or newly inserted, so the image saves
        ' after the commit can link files to that row.
        Dim _Last_Insert_ID As Double = 0

        ''Declarações
        Dim _CtrlFields() As Control = Nothing
        ' The Del_, Dlo_ and Pat_ arrays hold the controls for the companion tables named
        ' Table_Name plus "_del", "_dlo" or "_pat"; the underscore-prefixed ones are used only for
        ' the required-field check, and the *Dependency ones feed Mount_Minor.
        Dim Del_CtrlFields() As Control = Nothing
        Dim _Del_CtrlFields() As Control = Nothing
        Dim Del_CtrlFieldsDependency() As Control = Nothing
        Dim Dlo_CtrlFields() As Control = Nothing
        Dim _Dlo_CtrlFields() As Control = Nothing
        Dim Dlo_CtrlFieldsDependency() As Control = Nothing
        Dim Pat_CtrlFields() As Control = Nothing
        Dim _Pat_CtrlFields() As Control = Nothing
        Dim Pat_CtrlFieldsDependency() As Control = Nothing
        ' Dependency controls of the main table, collected with SS_Dependency and turned into SET
        ' pairs by Mount_Minor instead of Mount_Major.
        Dim CtrlFieldsDependency() As Control = Nothing

        Dim Mount_sqlMajor As String = String.Empty
        Dim Mount_sqlMinor As String = String.Empty
        ' Holds the statement head ("UPDATE ... SET " or "INSERT INTO ... SET ..."), which is
        ' later joined to the column list in Mount_sqlMajor.
        Dim Save_Complement As String = String.Empty

        Dim Valid_Registry As Boolean = False
        Dim Valid_Saved As Boolean = False

        ' Reused for each companion table to decide whether its INSERT should also set
        ' `dt_cadastro`.
        Dim Valid_Set_Date_MySql As Boolean = True
        ' Starts as Nothing and is filled by reference in Mount_Major when a control maps to the
        ' column imagem_key; the ImageList save after the commit runs only when it was filled.
        Dim Combobox_Image_Key As ComboBox = Nothing

        ' Starts at -1 and is overwritten with 0, 1 or 2 by the branches below; an exception
        ' returns -1 directly from the Catch block.
        Dim _ReturnSaved As Integer = -1

        Dim Valid_Commit As Boolean = True

        Try

            ''Normaliza o Schema name
            If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name

            ''Campos que fazem parte do sql attr
            ''Controla campos required
            ''Compoe um sql com as string do error para campos required
            Dim Required As Boolean = True
            ' Collects the required-field messages from the main table and from each companion
            ' table, separated by a blank line. An empty result means nothing is missing.
            Dim Error_Required As String = String.Empty

            '========================REQUIRED==========================
            _CtrlFields = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", ""), Mod_Search_Setting.SS_Required, "", False)
            ' Fields_Required returns message text for the required controls; a non-empty string
            ' stops the save before anything is written.
            Error_Required = Clas_Objetos.Fields_Required(_CtrlFields, Table_Name, Schema_Name, True)

            ' Companion tables are checked only when they exist in the schema, so a form without a
            ' "_del" table skips that block entirely.
            If Mod_Structure_Table.Valid_Table_Exists(Table_Name.Replace("`", "") & "_del", Schema_Name) Then

                _Del_CtrlFields = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_del", Mod_Search_Setting.SS_Required, "", False)
                ' IIf adds the two newlines only when earlier text is already present, so the
                ' combined message never starts with a blank line.
                Error_Required &= IIf(Error_Required.Trim.Length > 0, ControlChars.NewLine & ControlChars.NewLine, "") & Clas_Objetos.Fields_Required(_Del_CtrlFields, Table_Name.Replace("`", "") & "_del", Schema_Name, True)

            End If

            If Mod_Structure_Table.Valid_Table_Exists(Table_Name.Replace("`", "") & "_dlo", Schema_Name) Then

                _Dlo_CtrlFields = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_dlo", Mod_Search_Setting.SS_Required, "", False)
                Error_Required &= IIf(Error_Required.Trim.Length > 0, ControlChars.NewLine & ControlChars.NewLine, "") & Clas_Objetos.Fields_Required(_Dlo_CtrlFields, Table_Name.Replace("`", "") & "_dlo", Schema_Name, True)

            End If

            If Mod_Structure_Table.Valid_Table_Exists(Table_Name.Replace("`", "") & "_pat", Schema_Name) Then

                _Pat_CtrlFields = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_pat", Mod_Search_Setting.SS_Required, "", False)
                Error_Required &= IIf(Error_Required.Trim.Length > 0, ControlChars.NewLine & ControlChars.NewLine, "") & Clas_Objetos.Fields_Required(_Pat_CtrlFields, Table_Name.Replace("`", "") & "_pat", Schema_Name, True)

            End If

            ' Returning here happens before START TRANSACTION, so nothing has been written and
            ' there is nothing to roll back.
            If Error_Required.Length > 0 Then
                MessageBox.Show(Error_Required, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Return -1
            End If

            '============================VALID==============================
            'Compoe um sql para validar se o registro já foi alterado por outro usuário
            ''Valida ID
            If Microsoft.VisualBasic.Left(Criterion_Save.Trim, 5) = "WHERE" Then Criterion_Save = Criterion_Save.Replace("WHERE", "AND")
            ' "WHERE" in Criterion_Save has just been turned into "AND" so it can follow the id
            ' test. For example, "WHERE `x` = 1" gives "`id` = 5 AND `x` = 1 AND `ativo` = 1".
            ' Because of the Or, Id = 0 always counts as valid, so new records skip the lookup.
            Valid_Registry = Falcon_Sup.Mod_Hand.Valid_Registry_Table("`id`", Table_Name, "`id` = " & Id & " " & Criterion_Save & " AND `ativo` = 1", Schema_Name) Or Id = 0

            ' When the lookup fails for a non-zero Id, the method returns 2 without writing
            ' anything.
            If Valid_Registry Then

                ''Verifica se o registro esta em uso
                If Lock_Registry_In_Use Then

                    ' A True result means the record is in use, and the save is refused with
                    ' return code 0. When locking is off, Valid_Saved stays False and the save
                    ' goes ahead.
                    Valid_Saved = Mod_Query.Valid_Registry_In_Use(Table_Name, Id, Nothing, Schema_Name, False)

                End If

                ''Save, já se encontra bloqueado para edição, nada será executado por esta função, a mesma se encontra como falsa
                If Not Valid_Saved Then

                    '=====================MAJOR/MINOR==========================
                    ''Compoe os objetos e os attr para sql de update/insert
                    _CtrlFields = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", ""), Mod_Search_Setting.SS_Control, "", False)
                    ' The controls are fetched again with SS_Control, replacing the required-only
                    ' set in _CtrlFields. The same array is later used to write the new id back to
                    ' the form.
                    CtrlFieldsDependency = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", ""), Mod_Search_Setting.SS_Dependency, "", False)

                    If Mod_Structure_Table.Valid_Table_Exists(Table_Name.Replace("`", "") & "_del", Schema_Name) Then

                        Del_CtrlFields = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_del", Mod_Search_Setting.SS_Control, "", False)
                        Del_CtrlFieldsDependency = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_del", Mod_Search_Setting.SS_Dependency, "", False)

                    End If

                    If Mod_Structure_Table.Valid_Table_Exists(Table_Name.Replace("`", "") & "_dlo", Schema_Name) Then

                        Dlo_CtrlFields = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_dlo", Mod_Search_Setting.SS_Control, "", False)
                        Dlo_CtrlFieldsDependency = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_dlo", Mod_Search_Setting.SS_Dependency, "", False)

                    End If

                    If Mod_Structure_Table.Valid_Table_Exists(Table_Name.Replace("`", "") & "_pat", Schema_Name) Then

                        Pat_CtrlFields = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_pat", Mod_Search_Setting.SS_Control, "", False)
                        Pat_CtrlFieldsDependency = Clas_Objetos.Get_Fields_Control(Form_Owner, Table_Name.Replace("`", "") & "_pat", Mod_Search_Setting.SS_Dependency, "", False)

                    End If

                    If Id > 0 Then
                        ' A positive Id means an UPDATE, and any other value means an INSERT. Only
                        ' the INSERT sets `dt_cadastro`, and the trailing comma expects the column
                        ' list to follow.
                        Save_Complement = "UPDATE `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "` SET "
                    Else
                        Save_Complement = "INSERT INTO `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "` SET `dt_cadastro` = CURRENT_TIMESTAMP(),"
                    End If

                    ' Combobox_Image_Key is passed by reference, so after this call it points to
                    ' the imagem_key combo if the form has one.
                    Mount_sqlMajor = Mount_Major(Table_Name, _CtrlFields, Combobox_Image_Key, Schema_Name)
                    If Not CtrlFieldsDependency Is Nothing Then
                        ' The comma is added only if Mount_Major produced pairs, so a form with
                        ' only dependency controls still yields valid SET syntax.
                        Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim.Length > 0, ", ", "")
                        Mount_sqlMajor &= Mount_Minor(CtrlFieldsDependency, Schema_Name)
                    End If

                    ' Whatever Set_User_Table_Name returns is appended after the column list and
                    ' before any WHERE clause; that order must be kept so the text stays inside
                    ' the SET part.
                    Mount_sqlMajor &= Set_User_Table_Name("", "")

                    ''Adiciona clausula where para Update
                    If Id > 0 Then
                        ' Id is concatenated directly as a number, and any extra criterion is
                        ' appended after it with AND.
                        Mount_sqlMajor &= " WHERE `id` = " & Id

                        ''Acrescenta criterion clause adicional
                        If Criterion_Save.Trim.Length > 0 Then
                            If Microsoft.VisualBasic.Left(Criterion_Save.Trim, 5) = "WHERE" Then Criterion_Save = Criterion_Save.Replace("WHERE", "AND")
                            Mount_sqlMajor &= " " & Criterion_Save
                        End If

                        ' For updates the row id is already known; inserts read it from the
                        ' database after the statement runs.
                        _Last_Insert_ID = Id

                    End If

                    ''Ini. Transation
                    Adodb_Connection.Execute("START TRANSACTION")

                    ''Executa Query Major
                    If Valid_Commit Then Adodb_Connection.Execute(Save_Complement & Mount_sqlMajor)

                    If Id = 0 Then
                        ' This is read after the INSERT on the same connection and inside the open
                        ' transaction, so it returns the id just generated for this row.
                        _Last_Insert_ID = Falcon_Sup.Mod_Hand.Get_Last_Insert_ID(Table_Name, Schema_Name)

                        ''Atualiza Caso Seja um novo registro, o Textbox do Id
                        If Not _CtrlFields Is Nothing Then
                            ' Writes the new id back to the form so later saves of the same screen
                            ' become updates. The DirectCast requires the control at _State to be
                            ' a TextBox.
                            DirectCast(_CtrlFields(_State), TextBox).Text = _Last_Insert_ID
                        End If
                    End If


                    ' Cleared so each companion block below builds its own column list from
                    ' scratch.
                    Mount_sqlMajor = String.Empty

                    '=========================MAJOR/MINOR=================================
                    ''Grava no Log_
                    ''Complementa para caso seja updoDelate, update na tabela Log_ , Caso seja insert, grava dt_cadastro
                    If Not Del_CtrlFields Is Nothing Or Not Del_CtrlFieldsDependency Is Nothing Then

                        ' The companion INSERT includes `dt_cadastro` only when that column exists
                        ' in the "_del" table; the UPDATE branch never touches it.
                        Valid_Set_Date_MySql = Mod_Structure_Table.Valid_Column_Exists(Table_Name.Replace("`", "") & "_del`", "dt_cadastro", Schema_Name.Replace("`", ""))
                        If Id > 0 Then
                            Save_Complement = "UPDATE `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "_del` SET "
                        Else
                            Save_Complement = "INSERT INTO `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "_del` SET " & IIf(Valid_Set_Date_MySql, "`dt_cadastro` = CURRENT_TIMESTAMP()," _
                                                                                                                                                                                          , "")
                        End If

                        If Not Del_CtrlFields Is Nothing Then
                            ' The table name is passed with the "_del" suffix; Mount_Major strips
                            ' backticks before looking up column types, so the types come from the
                            ' companion table.
                            Mount_sqlMajor = Mount_Major(Table_Name.Replace("`", "") & "_del`", Del_CtrlFields, Combobox_Image_Key, Schema_Name)
                        End If

                        If Not Del_CtrlFieldsDependency Is Nothing Then
                            ' Same separator rule as for the main table: the comma is added only
                            ' when Mount_Major produced pairs.
                            Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim.Length > 0, ", ", "")
                            Mount_sqlMajor &= Mount_Minor(Del_CtrlFieldsDependency, Schema_Name)

                        End If

                        Mount_sqlMajor &= Set_User_Table_Name("", "")

                        ''Adiciona clausula where para Update
                        If Id > 0 Then
                            ' On update the companion row is matched by the same id as the main
                            ' row. Unlike the main UPDATE, Criterion_Save is not applied here.
                            Mount_sqlMajor &= " WHERE `id` = " & Id
                        End If

                        ''Executa Query Major
                        Adodb_Connection.Execute(Save_Complement & Mount_sqlMajor)

                    End If

                    ' Reset before the "_dlo" block, which repeats the "_del" steps for its own
                    ' table.
                    Mount_sqlMajor = String.Empty

                    ''Grava no Log
                    ''Complementa para caso seja updoDelate, update na tabela Log , Caso seja insert, grava dt_cadastro
                    If Not Dlo_CtrlFields Is Nothing _
                    Or Not Dlo_CtrlFieldsDependency Is Nothing Then

                        ' Checks whether the "_dlo" table has `dt_cadastro` before including it in
                        ' the INSERT.
                        Valid_Set_Date_MySql = Mod_Structure_Table.Valid_Column_Exists(Table_Name.Replace("`", "") & "_dlo`", "dt_cadastro", Schema_Name.Replace("`", ""))
                        If Id > 0 Then
                            Save_Complement = "UPDATE `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "_dlo` SET "
                        Else
                            Save_Complement = "INSERT INTO `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "_dlo` SET " & IIf(Valid_Set_Date_MySql, "`dt_cadastro` = CURRENT_TIMESTAMP()," _
                                                                                                                                                                                            , "")
                        End If

                        If Not Dlo_CtrlFields Is Nothing Then
                            Mount_sqlMajor = Mount_Major(Table_Name.Replace("`", "") & "_dlo`", Dlo_CtrlFields, Combobox_Image_Key, Schema_Name)
                        End If

                        If Not Dlo_CtrlFieldsDependency Is Nothing Then
                            Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim.Length > 0, ", ", "")
                            Mount_sqlMajor &= Mount_Minor(Dlo_CtrlFieldsDependency, Schema_Name)
                        End If

                        Mount_sqlMajor &= Set_User_Table_Name("", "")

                        ''Adiciona clausula where para Update
                        If Id > 0 Then
                            Mount_sqlMajor &= " WHERE `id` = " & Id
                        End If

                        ''Executa Query Major
                        Adodb_Connection.Execute(Save_Complement & Mount_sqlMajor)

                    End If

                    ' Reset before the "_pat" block, which follows the same pattern as the other
                    ' companion tables.
                    Mount_sqlMajor = String.Empty

                    ''Grava no Log_
                    ''Complementa para caso seja updoDelate, update na tabela Log , Caso seja insert, grava dt_cadastro
                    If Not Pat_CtrlFields Is Nothing _
                    Or Not Pat_CtrlFieldsDependency Is Nothing Then

                        ' Checks whether the "_pat" table has `dt_cadastro` before including it in
                        ' the INSERT.
                        Valid_Set_Date_MySql = Mod_Structure_Table.Valid_Column_Exists(Table_Name.Replace("`", "") & "_pat`", "dt_cadastro", Schema_Name.Replace("`", ""))
                        If Id > 0 Then
                            Save_Complement = "UPDATE `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "_pat` SET "
                        Else
                            Save_Complement = "INSERT INTO `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "_pat` SET " & IIf(Valid_Set_Date_MySql, "`dt_cadastro` = CURRENT_TIMESTAMP()," _
                                                                                                                                                                                            , "")
                        End If

                        If Not Pat_CtrlFields Is Nothing Then
                            Mount_sqlMajor = Mount_Major(Table_Name.Replace("`", "") & "_pat`", Pat_CtrlFields, Combobox_Image_Key, Schema_Name)
                        End If

                        If Not Pat_CtrlFieldsDependency Is Nothing Then
                            Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim.Length > 0, ", ", "")
                            Mount_sqlMajor &= Mount_Minor(Pat_CtrlFieldsDependency, Schema_Name)
                        End If

                        ''Adiciona clausula where para Update
                        If Id > 0 Then
                            ' The "_pat" row is matched on the same id as the main row, just like
                            ' the other companion tables.
                            Mount_sqlMajor &= " WHERE `id` = " & Id
                        End If

                        ''Executa Query Major
                        Adodb_Connection.Execute(Save_Complement & Mount_sqlMajor)

                    End If

                    ''Commit
                    Adodb_Connection.Execute("COMMIT")

                    ''Sves Images_Picture_Box and Image List in hdd
                    If Not Image_List Is Nothing And Not Combobox_Image_Key Is Nothing And Not Image_Field Is Nothing Then

                        ' Image_Field, Image_List and the selected imagem_key are used as parallel
                        ' arrays indexed by x, so Image_List must have at least as many entries as
                        ' Image_Field. These saves run after COMMIT and are outside the
                        ' transaction.
                        For x As Integer = Image_Field.GetLowerBound(0) To Image_Field.GetUpperBound(0)
                            Falcon_Sup.Mod_Hand.Save_Image_Image_List(_Last_Insert_ID, Image_List(x), Convert.ToString(DirectCast(Combobox_Image_Key, ComboBox).SelectedItem), Image_Field(x), Table_Name, Schema_Name)
                        Next

                    End If

                    ' Picture boxes are saved whether or not an imagem_key combo was found; they
                    ' only need Image_Field and Picture_Box.
                    If Not Picture_Box Is Nothing And Not Image_Field Is Nothing Then

                        ' Picture_Box(x) is paired with Image_Field(x) by index, and each image is
                        ' stored against _Last_Insert_ID.
                        For x As Integer = Image_Field.GetLowerBound(0) To Image_Field.GetUpperBound(0)
                            Falcon_Sup.Mod_Hand.Save_Image_Picture_Box(_Last_Insert_ID, Picture_Box(x), Image_Field(x), Table_Name, Schema_Name)
                        Next

                    End If

                    If Not List_View Is Nothing Then

                        For x As Integer = List_View.GetLowerBound(0) To List_View.GetUpperBound(0)

                        Next

                    End If

                    ''Desbloqueia Registro
                    If Not Lock_Registry_In_Use And Id > 0 Then
                        ' Runs only for updates made without the in-use check; inserts and locked
                        ' saves skip it.
                        Update_Registry_Dependecy(Table_Name, Id, Schema_Name)
                    End If

                    ' The success message can be suppressed by callers that save several records
                    ' in a row.
                    If Show_Message_Save Then MessageBox.Show("Registro salvo com sucesso.", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' Code 1 is reached only after COMMIT and after the image and dependency steps
                    ' complete without an exception.
                    _ReturnSaved = 1

                Else

                    ' Code 0 is returned when Valid_Registry_In_Use reported the record as in use.
                    ' No transaction was opened on this path.
                    _ReturnSaved = 0
                    MessageBox.Show("Não será possível alterar este registro, já possui movimentação!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                End If

            Else

                ' Code 2 is returned when no active row matches the id and criterion. This path
                ' shows no message.
                _ReturnSaved = 2

            End If


            ' Every non-exception path ends here; exceptions return -1 from the Catch block
            ' instead.
            Return _ReturnSaved

        Catch ex As Exception

            ''Obtem o erro que veio da conexão
            With Adodb_Connection

                ' A non-empty ADO Errors collection means the failure came from the database. The
                ' last entry in the collection is the one shown.
                If .Errors.Count > 0 Then

                    ' Only the provider's description is shown, not ex.Message.
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    ''Ini. Transation
                    Adodb_Connection.Execute("ROLLBACK")

                    ''Caso ocorra algum erro, no saved, retorna o auto increment para o último last_insert_id' in the table
                    Save_Complement = "ALTER TABLE `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "` AUTO_INCREMENT = 1 "

                    ' This runs after the ROLLBACK. MySQL does not set AUTO_INCREMENT below the
                    ' highest existing id plus one, so asking for 1 moves the counter back to just
                    ' after the last stored row.
                    Adodb_Connection.Execute(Save_Complement)

                Else

                    ' This path covers exceptions raised in .NET code, such as a failed
                    ' DirectCast. It can also run when no transaction was started yet.
                    Adodb_Connection.Execute("ROLLBACK")

                    ' Here ex.Message is shown, because the connection has no provider error to
                    ' report.
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End With

            ' Every failure path returns -1, the same code used for the required-field failure.
            Return -1

        End Try

    End Function

    ''Mount Fields Major,
    ''Aceita dois tipos de tabelas, as principais ta_tabela e tabelas por auto relacionamento tb_tabela
    Private Function Mount_Major(ByVal Table_Name As String, _
                                 ByRef Ctrl_Fields() As Control, _
                                 Optional ByRef Cbx_Imagem_Key As ComboBox = Nothing, _
                                 Optional ByVal Schema_Name As String = "" _
                                 ) As String

        ' Filled once per control; _Type_Name comes from the schema's data type for that column
        ' and decides how the value is formatted.
        Dim _Column_Name As String = String.Empty
        Dim _Type_Name As String = String.Empty
        ' Built up as a comma-separated list of "`column` = value" pairs without a leading SET;
        ' the caller adds the statement head.
        Dim Mount_sqlMajor As String = String.Empty

        ''Normaliza o Schema name
        If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name

        ' A Nothing array gives an empty string, which callers use to decide whether a separator
        ' is needed.
        If Not Ctrl_Fields Is Nothing Then

            ''Percorre os Controles
            For Each x As Control In Ctrl_Fields

                ''Controla os Valor Default da Coluna
                ''Controla a Coluna de Id normalmente a primeira dos campos, incrementada pelo AI para cada registro salvo
                _Column_Name = Normalize_Column_Name(x.Name.ToString).Replace("_cep_", "_")

                ''Lista os Tipos
                _Type_Name = Mod_Structure_Table.Get_Type(Mod_Structure_Table.Get_Data_Type(Table_Name.Replace("`", ""), _Column_Name, Schema_Name))

                ''Caso o Control a ser lido for do tipo Datetimepicker
                If TypeOf x Is DateTimePicker Then

                    ' Disabled DateTimePickers are skipped entirely, so on update the column keeps
                    ' its stored value, and on insert it gets the table default.
                    If DirectCast(x, DateTimePicker).Enabled Then
                        ' The second argument to Set_Date_MySql is True only when the column type
                        ' is "datetime", so date-only columns get a date-only value.
                        Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim <> "", ", ", "") & "`" & _Column_Name.Replace("`", "") & "` = '" & Set_Date_MySql(DirectCast(x, DateTimePicker).Value, IIf(_Type_Name.ToLower = "datetime", True, False)) & "'"
                    End If

                    ''Caso o Control a ser lido for do tipo Textbox
                ElseIf TypeOf x Is TextBox Then

                    ' The type name is compared in lower case, and any type other than integer or
                    ' double is written as a quoted string.
                    Select Case _Type_Name.ToLower

                        Case "integer"

                            ' Non-numeric text becomes 0. Numeric text is converted to Double and
                            ' then to Int64, which rounds to the nearest even value on .5: "2.5"
                            ' gives 2, "3.7" gives 4.
                            Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim <> "", ", ", "") & "`" & _Column_Name & "` = " & Convert.ToInt64(Convert.ToDouble(IIf(IsNumeric(DirectCast(x, TextBox).Text), DirectCast(x, TextBox).Text, 0)))

                        Case "double"

                            ' Non-numeric text becomes 0. Numeric text is passed through
                            ' Set_Double_MySql to produce the number literal.
                            Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim <> "", ", ", "") & "`" & _Column_Name & "` = " & Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(x, TextBox).Text), DirectCast(x, TextBox).Text, 0)))

                        Case Else

                            ' Other column types take the raw text, pass it through
                            ' Set_String_MySql and wrap it in single quotes.
                            Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim <> "", ", ", "") & "`" & _Column_Name & "` = '" & Set_String_MySql(DirectCast(x, TextBox).Text, False) & "'"

                    End Select

                ElseIf TypeOf x Is ComboBox Then

                    ' The imagem_key column is matched in lower case, so the control name's case
                    ' does not matter.
                    If _Column_Name.ToLower = "imagem_key" Then

                        ' The selected item is escaped, then passed through Crypt, before being
                        ' quoted. The combo is also handed back through Cbx_Imagem_Key so Save can
                        ' store the related images after the commit.
                        Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim <> "", ", ", "") & "`" & _Column_Name & "` = '" & Crypt(Set_String_MySql(Convert.ToString(DirectCast(x, ComboBox).SelectedItem), False)) & "'"
                        Cbx_Imagem_Key = DirectCast(x, ComboBox)

                    Else

                        ' Convert.ToString returns an empty string when nothing is selected, so
                        ' the column is set to ''.
                        Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim <> "", ", ", "") & "`" & _Column_Name & "` = '" & Set_String_MySql(Convert.ToString(DirectCast(x, ComboBox).SelectedItem), False) & "'"

                    End If

                ElseIf TypeOf x Is CheckBox Then

                    ''Caso o Control a ser lido for do tipo CheckBox
                    Mount_sqlMajor &= IIf(Mount_sqlMajor.Trim <> "", ", ", "") & "`" & _Column_Name & "` = " & IIf(DirectCast(x, CheckBox).Checked, 1, 0)

                End If

            Next

        End If

        ' Example result: "`nome` = 'Ana', `valor` = 10.5, `ativo` = 1", with no leading comma
        ' because the separator is added only when text already exists.
        Return Mount_sqlMajor

    End Function


End Module
