''' <summary>Search settings and catalogue queries.</summary>
Public Class SearchSettingTests

    Public Sub New()
        Db.Open()
        ' Only the table's columns and comment matter to these tests, so its rows are left as they
        ' are.
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`srch_regiao` (`id` INT PRIMARY KEY, `nome` VARCHAR(40) NOT NULL, `ativo` TINYINT NOT NULL DEFAULT 1) COMMENT 'Regiões'")
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` LIKE 'srch\_%' OR `schema_name` LIKE 'srch\_%'")
    End Sub

    <Fact>
    Public Sub Assemble_Columns_Gives_Prefixed_Search_Columns_With_Their_Headers_Filters_And_Combos()
        SearchTests.Configure("srch_regiao")
        ' The structure cache is loaded after Configure; the "varchar" in the combo row below
        ' comes from it.
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Dim Friend_Alignment(,) As String = Nothing, Names() As String = Nothing, Filters() As String = Nothing, Combos(,) As String = Nothing
        ' On success, each output array is filled from the configured columns in order.
        Assert.True(Clas_Pesquisa.Assemble_Columns_Search_Setting("srch_regiao", Friend_Alignment, Names, Filters, Columns_Filters_ComboBox:=Combos))
        ' Names get a "txt_" prefix. Ativo is absent because Configure gives it visible_grid 0.
        Assert.Equal(New String() {"txt_id", "txt_nome"}, Names)
        ' The two-dimensional array is read row by row: each column's friend name followed by its
        ' alignment code.
        Assert.Equal(New String() {"Código", "D", "Nome", "E"}, Friend_Alignment.Cast(Of String)().ToArray())
        Assert.Equal(New String() {"txt_nome"}, Filters)
        ' The combo row holds the prefixed name, the friend name and the data type. The type is
        ' "varchar", the column's SQL type, not the 'txt' stored in search_setting.
        Assert.Equal(New String() {"txt_nome", "Nome", "varchar"}, Combos.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub Monta_Colunas_Keeps_A_Blank_Alignment_Of_The_First_Column()
        ' Only id has an empty alignment.
        Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `column_friend`, `alignment`, `order`, `visible_grid`, `filter`) VALUES " &
                "('falcon', 'srch_alinha', 'id', 'Código', '', 1, 1, 0), ('falcon', 'srch_alinha', 'nome', 'Nome', 'E', 2, 1, 1)")
        Dim Friend_Alignment(,) As String = Nothing, Names() As String = Nothing, Filters() As String = Nothing
        Assert.True(Clas_Pesquisa.Monta_Colunas_Search_Setting("falcon", "falcon", "srch_alinha", Friend_Alignment, Names, Filters))
        ' The blank alignment stays blank rather than taking a default code.
        Assert.Equal(New String() {"Código", "", "Nome", "E"}, Friend_Alignment.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub Assemble_Columns_Of_An_Unconfigured_Table_Returns_False()
        ' Reloading after the constructor's delete leaves no srch_regiao settings in memory.
        Mod_Search_Setting.Init_Search_Setting()
        Dim Friend_Alignment(,) As String = Nothing, Names() As String = Nothing, Filters() As String = Nothing
        Assert.False(Clas_Pesquisa.Assemble_Columns_Search_Setting("srch_regiao", Friend_Alignment, Names, Filters, "falcon", 0, False, False))
        ' On False the out arrays are left as they were passed, here Nothing.
        Assert.Null(Names)
    End Sub

    <Fact>
    Public Sub Setting_Lookups_Give_Order_And_Life_Schema_Suffix()
        SearchTests.Configure("srch_regiao")
        ' The same table is configured twice, once under schema falcon and once under
        ' srch_bd_vida.
        SearchTests.Configure("srch_regiao", "srch_bd_vida")
        ' 3 is ativo's order value in Configure.
        Assert.Equal(3, Mod_Search_Setting.Get_Ordinal_Position("srch_regiao", "ativo"))
        ' Names are joined by commas in configured order; for the srch_bd_vida configuration each
        ' gets "_bd_vida" appended.
        Assert.Equal("id_bd_vida,nome_bd_vida,ativo_bd_vida", Mod_Search_Setting.Get_Columns_Name_Table_Name("srch_regiao", 0, "srch_bd_vida", False, True))
        Assert.Equal("id,nome,ativo", Mod_Search_Setting.Get_Columns_Name_Table_Name("srch_regiao", 0, "falcon", False, True))
    End Sub

    <Fact>
    Public Sub Dependency_Columns_Match_Address_Tables_And_Id_Boxes_In_Any_Case()
        ' id_cidade and id_srch_regiao are marked as dependencies and nome is not, so only the
        ' first two can be returned.
        Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `type`, `order`, `dependency`) VALUES " &
                "('falcon', 'srch_poste', 'id_cidade', 'txt', 1, 1), ('falcon', 'srch_poste', 'id_srch_regiao', 'txt', 2, 1), ('falcon', 'srch_poste', 'nome', 'txt', 3, 0)")
        Mod_Search_Setting.Init_Search_Setting()
        ' The table name cep_cidade is matched to id_cidade even though the two share only
        ' "cidade".
        Assert.Equal("id_cidade", Mod_Search_Setting.Get_Columns_Dependency("srch_poste", "cep_cidade", "falcon", False, False, True, ""))
        ' Here the match also has the id text box name, whose column part equals the dependency
        ' column.
        Assert.Equal("id_srch_regiao", Mod_Search_Setting.Get_Columns_Dependency("srch_poste", "srch_regiao", "falcon", False, True, False, "txt_id_srch_regiao"))
    End Sub

    <Fact>
    Public Sub Catalogue_Lists_Each_Referencing_Table_And_Column_Once()
        ' Children are listed before the parent, because the foreign keys would block dropping
        ' srch_pai first.
        Db.Exec("DROP TABLE IF EXISTS `falcon`.`srch_filho_a`, `falcon`.`srch_filho_b`, `falcon`.`srch_pai`")
        Db.Exec("CREATE TABLE `falcon`.`srch_pai` (`id` INT PRIMARY KEY)")
        ' Two keys from one child to the same parent give two columns but only one referencing
        ' table.
        Db.Exec("CREATE TABLE `falcon`.`srch_filho_a` (`id` INT PRIMARY KEY, `id_pai_1` INT, `id_pai_2` INT, " &
                "FOREIGN KEY (`id_pai_1`) REFERENCES `srch_pai` (`id`) ON DELETE CASCADE, FOREIGN KEY (`id_pai_2`) REFERENCES `srch_pai` (`id`))")
        Db.Exec("CREATE TABLE `falcon`.`srch_filho_b` (`id` INT PRIMARY KEY, `id_pai` INT, FOREIGN KEY (`id_pai`) REFERENCES `srch_pai` (`id`))")
        ' Both caches are reloaded after the tables are created, so they include the new keys and
        ' columns.
        Mod_Structure_Table.Init_Thread_Table_Referenced()
        Mod_Structure_Table.Init_Thread_Table_Structure()
        ' The results are sorted because the cache's order is not part of the contract tested.
        Assert.Equal(New String() {"id_pai_1", "id_pai_2"}, Mod_Structure_Table.Get_Referenced_Columns("srch_pai", "srch_filho_a").OrderBy(Function(C) C).ToArray())
        Assert.Equal(New String() {"srch_filho_a", "srch_filho_b"}, Mod_Structure_Table.Get_Referenced_Tables("srch_pai").OrderBy(Function(T) T).ToArray())
        Assert.True(Mod_Structure_Table.Valid_Column_Exists("srch_filho_b", "id_pai", "falcon"))
        Assert.False(Mod_Structure_Table.Valid_Column_Exists("srch_filho_b", "nada", "falcon"))
    End Sub

    <Fact>
    Public Sub Get_Table_Name_Gives_The_View_For_A_View_Key()
        Assert.Equal("`ponto_iluminacao`", Clas_Pad_Pesq.Get_Table_Name("ponto_iluminacao"))
        ' A key ending in "_visao" maps to the table name with a "vw_" prefix and that suffix
        ' dropped. Both results come back in backticks.
        Assert.Equal("`vw_ponto_iluminacao`", Clas_Pad_Pesq.Get_Table_Name("ponto_iluminacao_visao"))
    End Sub

End Class
