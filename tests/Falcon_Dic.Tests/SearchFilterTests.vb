''' <summary>Lookup criteria, filter combos and saved user filters.</summary>
Public Class SearchFilterTests

    Public Sub New()
        Db.Open()
        ' The backslash escapes the underscore, which LIKE would otherwise match as any one
        ' character, so only settings whose table or schema name literally begins with "srch_" are
        ' removed. Each test then starts with no such rows, and a Configure call inside a test
        ' adds the only settings for its table.
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` LIKE 'srch\_%' OR `schema_name` LIKE 'srch\_%'")
        ' Search or setup windows left open by an earlier test would otherwise be found by
        ' Open_Form in this one.
        SearchTests.Close_Windows()
    End Sub

    ''' <summary>
    ''' Boxes is read as name/text pairs, so ("Txt_A", "5", "Txt_B", "x") adds two text boxes. An
    ''' odd count indexes past the end on the last pair. The form is not shown; callers show it when
    ''' the lookup needs it.
    ''' </summary>
    Private Shared Function Form_With(ByVal Name As String, ParamArray Boxes() As String) As SearchTests.Owner_Form
        Dim Owner As New SearchTests.Owner_Form With {.Name = Name}
        For Index As Integer = 0 To Boxes.Length - 1 Step 2
            Owner.Controls.Add(New TextBox With {.Name = Boxes(Index), .Text = Boxes(Index + 1)})
        Next
        Return Owner
    End Function

    <Fact>
    Public Sub Lighting_Point_Feeder_Lookup_Lists_Only_Feeders_Of_The_Chosen_Substation()
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`srch_alimentador` (`id` INT PRIMARY KEY, `nome` VARCHAR(40) NOT NULL, `id_subestacao` INT NOT NULL, `ativo` TINYINT NOT NULL DEFAULT 1)")
        Db.Exec("DELETE FROM `falcon`.`srch_alimentador`")
        ' Rows 1 and 3 belong to substation 5 and row 2 to substation 6. A criterion built from
        ' the box value 5 must therefore keep ids 1 and 3 only.
        Db.Exec("INSERT INTO `falcon`.`srch_alimentador` VALUES (1, 'AL-01', 5, 1), (2, 'AL-02', 6, 1), (3, 'AL-03', 5, 1)")
        SearchTests.Configure("srch_alimentador")
        Dim Owner As SearchTests.Owner_Form = Form_With("Frm_Cadastro_Ponto_Iluminacao", "Txt_Id_Subestacao", "5")
        Owner.Show()
        Try
            ' The button name picks which lookup the criterion is built for. Here it gives an
            ' equality on the substation column, using the box value.
            Dim Criterion As String = Mod_Business_Rules.Get_Criterion_Ponto_Iluminacao_Search_Sub_Tables(Owner, New Button With {.Name = "Btn_Localiza_Alimentador"})
            Assert.Equal("`id_subestacao` = 5", Criterion)
            ' The criterion is passed unchanged as the search filter, and "Localizar_Sub_Tabelas"
            ' is the call-back method that Owner_Form defines.
            Ui.Run_Answering(Sub() Clas_Pesquisa.Search_Table_Dinamic(Owner, "Localizar_Sub_Tabelas", "srch_alimentador", Criterion, "", "srch_alimentador", "falcon", 0, False, False))
            Dim Search As Frm_Pesquisa_Simples = SearchTests.Open_Form(Of Frm_Pesquisa_Simples)()
            ' Row 2 is missing, which shows that the criterion reached the query the search window
            ' runs.
            Assert.Equal(New Object() {1, 3}, Search.Rows_Shown.Cast(Of DataRowView)().Select(Function(R) R("id")).ToArray())
        Finally
            ' Disposing in Finally means a failing assertion still leaves no shown owner form
            ' behind.
            Owner.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Criteria_Of_Phase_Connections_Formations_And_Neutral_Run_As_Sql()
        ' Deleting before inserting lets the test be rerun without duplicating rule rows.
        Db.Exec("DELETE FROM `falcon`.`rule_phase_type_transformer` WHERE `id_type_transformer` = 904")
        ' Type 904 allows primary 2 with secondary 7, and primary 3 with secondary 8. The form
        ' chooses primary 3, so the primary lookup lists 2 and 3 while the secondary lookup
        ' narrows to 8.
        Db.Exec("INSERT INTO `falcon`.`rule_phase_type_transformer` (`id_type_transformer`, `id_type_phase_connection_primary`, `id_type_phase_connection_secondary`) VALUES (904, 2, 7), (904, 3, 8)")
        Db.Exec("DELETE FROM `falcon`.`rule_geometry_formation` WHERE `id_geometry` = 909")
        Db.Exec("INSERT INTO `falcon`.`rule_geometry_formation` (`id_geometry`, `id_formation`) VALUES (909, 11), (909, 12)")
        ' The form is never shown; these criteria are built from its text boxes alone.
        Using Owner As SearchTests.Owner_Form = Form_With("Frm_Cadastro_Un_Transformador", "Txt_Id_Tipo_Transformador", "904", "Txt_Id_Tipo_Fase_Conexao_Primaria", "3", "Txt_Id_Condutor_Geometria", "909")
            Assert.Equal("`id` IN(2,3)", Mod_Business_Rules.Get_Criterion_Un_Transformador_Search_Sub_Tables(Owner, New Button With {.Name = "Btn_Localiza_Tipo_Fase_Conexao_Primaria"}))
            Assert.Equal("`id` IN(8)", Mod_Business_Rules.Get_Criterion_Eq_Transformador_Search_Sub_Tables(Owner, New Button With {.Name = "Btn_Localiza_Tipo_Fase_Conexao_Secundaria"}))
            Assert.Equal("`id` IN(11,12)", Mod_Business_Rules.Get_Criterion_Segmento_Condutor_Search_Sub_Table(Owner, New Button With {.Name = "Btn_Localiza_Condutor_Formacao"}))
            ' With the extra True argument the neutral criterion is checked by running it. It must
            ' be valid SQL that keeps the single row where `neutro` is 0.
            Dim Neutral As String = Mod_Business_Rules.Get_Criterion_Segmento_Media_Tensao_Search_Sub_Tables(Owner, New Button With {.Name = "Btn_Localiza_Tipo_Fase_Conexao"}, True)
            Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM (SELECT 0 AS `neutro`) AS `t` WHERE " & Neutral)))
            ' Without that flag, the same button gives an empty criterion.
            Assert.Equal("", Mod_Business_Rules.Get_Criterion_Segmento_Media_Tensao_Search_Sub_Tables(Owner, New Button With {.Name = "Btn_Localiza_Tipo_Fase_Conexao"}))
        End Using
    End Sub

    <Fact>
    Public Sub Filter_Combo_Lists_Filter_Columns_And_Finds_Them_By_Order()
        SearchTests.Configure("srch_regiao")
        Dim Combo As New ComboBox With {.Name = "Cmb_Srch_Regiao"}
        Mod_Principal.Load_ComboBoxFilter(Combo, "falcon", "falcon", False)
        Assert.Equal(New String() {"Todos os campos", "Nome"}, Combo.Items.Cast(Of Object)().Select(Function(I) I.ToString).ToArray())
        Assert.Equal(0, CInt(Mod_Principal.GetKey_ComboBoxFilter(Combo)))
        ' 2 is nome's order value in Configure, and it maps to combo index 1.
        Combo.SelectedIndex = CInt(Mod_Principal.GetSelectedIndex_ComboBoxFilter(Combo, 2))
        Assert.Equal(1, Combo.SelectedIndex)
        Assert.Equal(2, CInt(Mod_Principal.GetKey_ComboBoxFilter(Combo)))
        Assert.Equal("nome", Mod_Principal.GetColumnName_ComboBoxFilter(Combo))
        Assert.Equal("Nome", Mod_Principal.GetColumnFriend_ComboBoxFilter(Combo))
        ' An order that no item has, such as 99, falls back to index 0.
        Assert.Equal(0, CInt(Mod_Principal.GetSelectedIndex_ComboBoxFilter(Combo, 99)))
        ' Loading again, with another schema and True, still leaves two items, so the reload
        ' replaces the list rather than appending to it.
        Mod_Principal.Load_ComboBoxFilter(Combo, "falcon", "falcon_outro", True)
        Assert.Equal(2, Combo.Items.Count)
    End Sub

    <Fact>
    Public Sub User_Filters_Are_Saved_Listed_Per_User_And_Table_And_Deleted()
        Db.Exec("DELETE FROM `falcon`.`cnf_user_filter` WHERE `table_name` LIKE 'srch\_%'")
        ' This row belongs to user 99 on the same table and must not show in the current user's
        ' list.
        Db.Exec("INSERT INTO `falcon`.`cnf_user_filter` (`id_user`, `key_user`, `table_name`) VALUES (99, 'De outro', 'srch_regiao')")
        Dim Saved As Boolean
        ' Id 0 saves a new filter. The table is given in backticks here and without them in the
        ' update below, and both land in the same list. The fourth argument is the display text
        ' and the last is the SQL condition.
        Ui.Run_Answering(Sub() Saved = Mod_Query.Save_Cnf_User_Filter(0, "Só o norte", "`srch_regiao`", "Nome = Norte", "`nome` = 'Norte'"))
        Assert.True(Saved)
        Assert.Single(Ui.Messages)
        ' The text "antigo" checks that loading leaves no item selected.
        Dim Combo As New ComboBox With {.Text = "antigo"}
        Mod_Query.Load_Cnf_User_Filter("srch_regiao", Combo)
        Assert.Equal(New String() {"Só o norte"}, Combo.Items.Cast(Of Object)().Select(Function(I) I.ToString).ToArray())
        Assert.Equal(-1, Combo.SelectedIndex)
        Dim Item As Clas_ComboBox_DDS = CType(Combo.Items(0), Clas_ComboBox_DDS)
        Assert.Equal("`nome` = 'Norte'", Item.Filter_System)
        ' The stored user description is the test user's name, and its apostrophe checks that the
        ' save quotes the value.
        Assert.Equal("Tester O'Neil", CStr(Db.Scalar("SELECT `ds_user` FROM `falcon`.`cnf_user_filter` WHERE `id` = " & Item.Id)))

        ' Passing the saved id updates that row in place: the list still holds one item, now named
        ' "Norte".
        Ui.Run_Answering(Sub() Saved = Mod_Query.Save_Cnf_User_Filter(Item.Id, "Norte", "srch_regiao", "Nome = Norte", "`nome` = 'Norte'"))
        Mod_Query.Load_Cnf_User_Filter("srch_regiao", Combo)
        Assert.Equal(New String() {"Norte"}, Combo.Items.Cast(Of Object)().Select(Function(I) I.ToString).ToArray())
        ' Saved is reused here for the delete's result.
        Ui.Run_Answering(Sub() Saved = Mod_Query.Delete_Cnf_User_Filter(Item.Id))
        Assert.True(Saved)
        Mod_Query.Load_Cnf_User_Filter("srch_regiao", Combo)
        Assert.Empty(Combo.Items)
    End Sub

    <Fact>
    Public Sub Operation_Table_Name_Drops_The_Toolbar_Prefix_In_Any_Case()
        ' The mixed-case toolbar prefix is removed and the rest lower-cased, so "..._Poste" gives
        ' "poste".
        Assert.Equal("poste", Mod_Principal.Normaliza_Table_Name_Operacao("Ts_Barra_Inferior_Tsddb_Projeto_Poste"))
    End Sub

End Class
