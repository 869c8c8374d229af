''' <summary>
''' The grid data every Grid test works on: a line-segment table with its view, their search
''' settings, and the caches the grids read (search settings and table structure).
''' </summary>
Friend Module GridData

    ''' <summary>
    ''' Each call rebuilds the table, its view and their search settings, then reloads both caches.
    ''' The caches must be reloaded after the inserts, or they would hold the old settings.
    ''' </summary>
    Public Sub Prepare()
        Db.Open()
        ' The view depends on the table, so it is dropped first.
        Db.Exec("DROP VIEW IF EXISTS `falcon`.`vw_grid_trecho`")
        Db.Exec("DROP TABLE IF EXISTS `falcon`.`grid_trecho`")
        ' The four rows split 2 and 2 on region (UB/RU), owner (PD/OUT) and tension (MT/BT). Row 3
        ' has a NULL date, and the view maps UB to 'Urbana' and anything else to 'Rural'.
        Db.Exec("CREATE TABLE `falcon`.`grid_trecho` (`id` INT PRIMARY KEY, `descricao` VARCHAR(60) NULL, `sg_regiao` CHAR(2) NULL, `sg_proprietario` VARCHAR(5) NULL, " &
                "`sg_tipo_grupo_tensao` CHAR(2) NULL, `vl_comprimento` DOUBLE NULL, `qt_postes` MEDIUMINT NULL, `dt_cadastro` DATETIME NULL)")
        Db.Exec("INSERT INTO `falcon`.`grid_trecho` VALUES " &
                "(1, 'Trecho norte', 'UB', 'PD', 'MT', 1500, 12, '2024-05-15 10:20:30'), " &
                "(2, 'Trecho sul', 'RU', 'PD', 'BT', 250, 3, '2024-02-03 08:00:00'), " &
                "(3, 'Ramal norte', 'RU', 'OUT', 'MT', 1000, 7, NULL), " &
                "(4, 'Ramal leste', 'UB', 'OUT', 'BT', 750, 5, '2023-11-20 17:45:00')")
        Db.Exec("CREATE VIEW `falcon`.`vw_grid_trecho` AS SELECT `id`, `descricao`, IF(`sg_regiao` = 'UB', 'Urbana', 'Rural') AS `ds_regiao`, `vl_comprimento` FROM `falcon`.`grid_trecho`")
        ' Old settings for both names are deleted first, so the loaders see exactly these rows.
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` IN ('grid_trecho', 'vw_grid_trecho')")
        ' The filter flag is 1 only on descricao, which the word searches match against, and on
        ' sg_regiao. Alignment D, E or C and the type 'dtp' for the date shape the grid columns.
        Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `column_friend`, `type`, `alignment`, `filter`, `order`, `visible_grid`, `visible_search`) VALUES " &
                "('falcon', 'grid_trecho', 'id', 'Código', 'txt', 'D', 0, 1, 1, 1), " &
                "('falcon', 'grid_trecho', 'descricao', 'Descrição', 'txt', 'E', 1, 2, 1, 1), " &
                "('falcon', 'grid_trecho', 'sg_regiao', 'Região', 'txt', 'C', 1, 3, 1, 1), " &
                "('falcon', 'grid_trecho', 'sg_proprietario', 'Proprietário', 'txt', 'C', 0, 4, 1, 1), " &
                "('falcon', 'grid_trecho', 'sg_tipo_grupo_tensao', 'Tensão', 'txt', 'C', 0, 5, 1, 1), " &
                "('falcon', 'grid_trecho', 'vl_comprimento', 'Comprimento', 'txt', 'D', 0, 6, 1, 1), " &
                "('falcon', 'grid_trecho', 'qt_postes', 'Postes', 'txt', 'D', 0, 7, 1, 1), " &
                "('falcon', 'grid_trecho', 'dt_cadastro', 'Cadastro', 'dtp', 'C', 0, 8, 1, 1), " &
                "('falcon', 'vw_grid_trecho', 'id', 'Código', 'txt', 'D', 0, 1, 1, 1), " &
                "('falcon', 'vw_grid_trecho', 'descricao', 'Descrição', 'txt', 'E', 1, 2, 1, 1), " &
                "('falcon', 'vw_grid_trecho', 'ds_regiao', 'Nome da região', 'txt', 'E', 0, 3, 1, 1), " &
                "('falcon', 'vw_grid_trecho', 'vl_comprimento', 'Comprimento', 'txt', 'D', 0, 4, 1, 1)")
        Mod_Search_Setting.Init_Search_Setting()
        Mod_Structure_Table.Init_Thread_Table_Structure()
    End Sub

    ''' <summary>
    ''' A form holding the controls given, its grids read-only lists as on the host's forms (under
    ''' Mono a bound grid that offers a new row misses the rows added to its table afterwards).
    ''' </summary>
    Public Function Form_With_Controls(ByVal ParamArray Controls() As Control) As Form
        ' The owner is a Grid_Form, so loaders that call a totalling method by name find Totaliza
        ' on it.
        Dim Owner As New Grid_Form With {.Name = "Frm_Grid_Teste"}
        Owner.Controls.AddRange(Controls)
        For Each Grid As DataGridView In Controls.OfType(Of DataGridView)()
            ' Grids get no new-row placeholder, so row counts match the table.
            Grid.AllowUserToAddRows = False
        Next
        Return Owner
    End Function

    Public Function Values(ByVal Grid As DataGridView, ByVal Column As String) As List(Of String)
        ' Skips any new-row placeholder. Convert.ToString turns DBNull and Nothing into "".
        Return Grid.Rows.Cast(Of DataGridViewRow)().Where(Function(R) Not R.IsNewRow).Select(Function(R) Convert.ToString(R.Cells(Column).Value)).ToList()
    End Function

End Module

''' <summary>The owner form of the grids; the loaders call its totalling method by name.</summary>
Public Class Grid_Form
    Inherits Form
    ''' <summary>
    ''' Set by Totaliza so a test can check which grid the loader totalled.
    ''' </summary>
    Public Totalled As DataGridView
    Public Sub Totaliza(ByVal Grid As DataGridView)
        Totalled = Grid
    End Sub
End Class

''' <summary>Grids loaded from the search settings.</summary>
Public Class GridLoadTests

    Public Sub New()
        GridData.Prepare()
    End Sub

    <Fact>
    Public Sub Load_Sub_Tables_DataGridView_Fills_The_Named_Grid_With_Typed_Rows_And_Calls_The_Totals()
        ' "Dwg_Poste" does not match grid_trecho, so it must stay empty with no columns.
        Dim Other As New DataGridView With {.Name = "Dwg_Poste"}
        Dim Grid As New DataGridView With {.Name = "Dwg_Grid_Trecho"}
        Dim Owner As Grid_Form = CType(GridData.Form_With_Controls(Other, Grid), Grid_Form)
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The load runs under en-US, and Finally restores the thread's culture even if the load
        ' fails.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            ' "norte" matches rows 1 and 3 through descricao, and "Totaliza" names the owner
            ' method called after loading.
            Mod_DataGrid.Load_Sub_Tables_DataGridView("grid_trecho", {Other, Grid}, "norte", "Totaliza", False)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
        Assert.Equal(0, Other.ColumnCount)
        Assert.Equal({"Trecho norte", "Ramal norte"}, GridData.Values(Grid, "descricao").ToArray())
        Assert.Equal("Descrição", Grid.Columns("descricao").HeaderText)
        ' Alignment 'D' in search_setting becomes MiddleRight.
        Assert.Equal(DataGridViewContentAlignment.MiddleRight, Grid.Columns("id").DefaultCellStyle.Alignment)
        ' Cell values keep their SQL types: the DATETIME comes back as a Date and the DOUBLE as
        ' 1500.0.
        Assert.Equal(New Date(2024, 5, 15, 10, 20, 30), Grid.Rows(0).Cells("dt_cadastro").Value)
        Assert.Equal(1500.0, Grid.Rows(0).Cells("vl_comprimento").Value)
        Assert.Same(Grid, Owner.Totalled)
    End Sub

    <Fact>
    Public Sub Load_Tables_DataGridView_Matches_Every_Word_And_Takes_A_Direct_Criterion_With_Several_Ands()
        Dim Grid As New DataGridView With {.Name = "Dwg_Grid_Trecho"}
        GridData.Form_With_Controls(Grid)
        Dim Friends(,) As String = Nothing, Names() As String = Nothing, Filters() As String = Nothing
        ' Returns the friendly names, column names and filter columns of the grid-visible settings
        ' through the ByRef arguments.
        Assert.True(Clas_Pesquisa.Assemble_Columns_Search_Setting("grid_trecho", Friends, Names, Filters, "falcon", Mod_Search_Setting.SS_Visible_Grid, False, False, Nothing, False, False))
        ' Every word must match, so "norte ramal" leaves only "Ramal norte".
        Mod_DataGrid.Load_Tables_DataGridView(Grid, "grid_trecho", "norte ramal", Friends, Names, Filters, False)
        Assert.Equal({"Ramal norte"}, GridData.Values(Grid, "descricao").ToArray())
        ' Text starting with " AND" is passed as an SQL criterion. Both conditions hold only for
        ' id 2 (RU and PD).
        Mod_DataGrid.Load_Tables_DataGridView(Grid, "grid_trecho", " AND `sg_regiao` = 'RU' AND `sg_proprietario` = 'PD'", Friends, Names, Filters, False, Nothing, "", False, True)
        Assert.Equal({"Trecho sul"}, GridData.Values(Grid, "descricao").ToArray())
    End Sub

    <Fact>
    Public Sub Load_Tables_DataGridView_Not_DataSource_Builds_The_View_Columns_Visible_And_Typed()
        Dim Grid As New DataGridView With {.Name = "Dwg_Grid_Trecho"}
        GridData.Form_With_Controls(Grid)
        ' The columns built are those of the view vw_grid_trecho (ds_regiao exists only there),
        ' with headers from the view's settings.
        Mod_DataGridView_Not_DataSource.Load_Tables_DataGridView_Not_DataSource(Grid, "grid_trecho", True)
        Assert.Equal({"id", "descricao", "ds_regiao", "vl_comprimento"}, Grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(C) C.Name).ToArray())
        Assert.Equal("Nome da região", Grid.Columns("ds_regiao").HeaderText)
        Assert.True(Grid.Columns.Cast(Of DataGridViewColumn)().All(Function(C) C.Visible))
        ' Column ValueType follows the SQL type: INT becomes Integer and DOUBLE becomes Double.
        Assert.Equal(GetType(Integer), Grid.Columns("id").ValueType)
        Assert.Equal(GetType(Double), Grid.Columns("vl_comprimento").ValueType)
    End Sub

    <Fact>
    Public Sub Carrega_Sub_Tabelas_DataGridView_Loads_The_Table_Columns_With_Nulls_And_Other_Types()
        Dim Grid As New DataGridView With {.Name = "Dwg_Grid_Trecho"}
        Dim Owner As Grid_Form = CType(GridData.Form_With_Controls(Grid), Grid_Form)
        ' The older loader takes two schema names and the table, matches "norte" (ids 1 and 3),
        ' and calls Totaliza. Id 3's NULL date stays DBNull in row 1.
        Mod_DataGrid.Carrega_Sub_Tabelas_DataGridVIew(Grid, "falcon", "falcon", "grid_trecho", "norte", "Totaliza")
        Assert.Equal({"Trecho norte", "Ramal norte"}, GridData.Values(Grid, "descricao").ToArray())
        Assert.Equal("Postes", Grid.Columns("qt_postes").HeaderText)
        Assert.True(IsDBNull(Grid.Rows(1).Cells("dt_cadastro").Value))
        Assert.Same(Grid, Owner.Totalled)
    End Sub

    <Fact>
    Public Sub Carrega_DataGrid_Fill_Reads_The_Table_Columns_Through_The_Recordset()
        Dim Grid As New DataGridView With {.Name = "Dwg_Grid_Trecho"}
        GridData.Form_With_Controls(Grid)
        ' "leste" matches only id 4, whose length reaches the grid as the number 750.
        Ui.Run_Answering(Sub() Mod_DataGrid.Carrega_DataGrid_Fill(Grid, "falcon", "falcon", "grid_trecho", "leste"))
        Assert.Empty(Ui.Messages)
        Assert.Equal({"Ramal leste"}, GridData.Values(Grid, "descricao").ToArray())
        Assert.Equal("Comprimento", Grid.Columns("vl_comprimento").HeaderText)
        Assert.Equal(750.0, Grid.Rows(0).Cells("vl_comprimento").Value)
    End Sub

    <Fact>
    Public Sub Fill_DataGridView_Then_Replace_Headers_Names_And_Types_The_Columns()
        Dim Grid As New DataGridView With {.Name = "Dwg_Grid_Trecho"}
        GridData.Form_With_Controls(Grid)
        ' The SQL runs as given, and columns are named after the selected fields before their
        ' headers are replaced.
        Ui.Run_Answering(Sub() Mod_DataGrid.Fill_DataGridView("SELECT `id`, `descricao`, `dt_cadastro` FROM `falcon`.`grid_trecho` ORDER BY `id`", Grid))
        Assert.Empty(Ui.Messages)
        Assert.Equal({"Trecho norte", "Trecho sul", "Ramal norte", "Ramal leste"}, GridData.Values(Grid, "descricao").ToArray())
        Mod_DataGrid.Fill_DataGrigView_Replace_Headers(Grid, Nothing, {"grid_trecho"}, {"falcon"}, {""})
        Assert.Equal({"Código", "Descrição", "Cadastro"}, Grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(C) C.HeaderText).ToArray())
        Assert.Equal(GetType(Date), Grid.Columns("dt_cadastro").ValueType)
        ' Aliased columns are named from their alias's table, with only the leading alias taken off; a column of no alias keeps its own header.
        Ui.Run_Answering(Sub() Mod_DataGrid.Fill_DataGridView("SELECT `t`.`id` AS `t_id`, `t`.`dt_cadastro` AS `t_dt_cadastro`, 1 AS `total` FROM `falcon`.`grid_trecho` `t`", Grid))
        Mod_DataGrid.Fill_DataGrigView_Replace_Headers(Grid, {"t_"}, {"grid_trecho"}, {"falcon"}, {""})
        Assert.Equal({"Código", "Cadastro", "total"}, Grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(C) C.HeaderText).ToArray())
        ' The column keeps its alias as its Name; only its header and type come from the settings.
        Assert.Equal(GetType(Date), Grid.Columns("t_dt_cadastro").ValueType)
    End Sub

End Class
