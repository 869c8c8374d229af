''' <summary>The search window, its call-back, and configuring a table's search columns.</summary>
Public Class SearchTests

    ''' <summary>An owner form with the call-back the lookups name (CO_Method_Search_Default_Sub_Tables).</summary>
    Public Class Owner_Form
        Inherits Form
        ''' <summary>
        ''' -1 and "" mark that the call-back has not run yet.
        ''' </summary>
        Public Chosen_Id As Double = -1
        Public Chosen_Table As String = ""
        ''' <summary>
        ''' The search window calls this by name with the chosen row's id and a table name, so the
        ''' name and parameters must stay as they are.
        ''' </summary>
        Public Sub Localizar_Sub_Tabelas(ByVal Id As Double, ByVal Table_Name As String)
            Chosen_Id = Id
            Chosen_Table = Table_Name
        End Sub
    End Class

    Public Sub New()
        Db.Open()
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`srch_regiao` (`id` INT PRIMARY KEY, `nome` VARCHAR(40) NOT NULL, `ativo` TINYINT NOT NULL DEFAULT 1) COMMENT 'Regiões'")
        Db.Exec("DELETE FROM `falcon`.`srch_regiao`")
        ' Leste has ativo 0, so searches that keep only active rows list two of the three rows.
        Db.Exec("INSERT INTO `falcon`.`srch_regiao` VALUES (1, 'Norte', 1), (2, 'Sul', 1), (3, 'Leste', 0)")
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` LIKE 'srch\_%' OR `schema_name` LIKE 'srch\_%'")
        Close_Windows()
    End Sub

    ''' <summary>Closes the search and setup windows a test left open.</summary>
    Friend Shared Sub Close_Windows()
        ' ToList takes a copy first, because closing a form removes it from OpenForms while the
        ' loop would still be enumerating it.
        For Each Open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(F) TypeOf F Is Frm_Pesquisa_Simples OrElse TypeOf F Is Frm_Cadastro_Tabela_Pesquisa).ToList()
            Open.Close()
        Next
    End Sub

    ''' <summary>Search settings of a table: id and nome shown (nome filtered), ativo configured but hidden.</summary>
    Friend Shared Sub Configure(ByVal Table As String, Optional ByVal Schema As String = "falcon")
        ' {0} is the schema and {1} the table. Values follow the column list. Id is right-aligned
        ' ('D') and shown. Nome ('E') is both filter and combo filter. Ativo is a 'chk' column
        ' with order 3 and both visibility flags at 0.
        Dim Rows As String = "('{0}', '{1}', 'id', 'Código', 'txt', 'D', 0, 1, 1, 1, 0), ('{0}', '{1}', 'nome', 'Nome', 'txt', 'E', 1, 2, 1, 1, 1), ('{0}', '{1}', 'ativo', 'Ativo', 'chk', 'C', 0, 3, 0, 0, 0)"
        Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `column_friend`, `type`, `alignment`, `filter`, `order`, `visible_grid`, `visible_search`, `combo_filter`) VALUES " &
                String.Format(Rows, Schema, Table))
        ' The settings are reloaded after the insert so later lookups in the test see these rows.
        Mod_Search_Setting.Init_Search_Setting()
    End Sub

    Friend Shared Function New_Owner(ByVal Name As String) As Owner_Form
        Dim Owner As New Owner_Form With {.Name = Name}
        Owner.Show()
        Return Owner
    End Function

    Friend Shared Function Open_Form(Of T As Form)() As T
        ' DoEvents runs pending window messages so a form opened by the preceding call is listed.
        ' LastOrDefault returns the newest form of type T, or Nothing if none is open.
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Private Shared Function Headers(ByVal Search As Frm_Pesquisa_Simples) As String()
        ' Passing True searches nested containers; indexing (0) throws if no grid has that name.
        Dim Grid As DataGridView = CType(Search.Controls.Find("dgv_Search", True)(0), DataGridView)
        Return Grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(C) C.Visible).Select(Function(C) C.HeaderText).ToArray()
    End Function

    <Fact>
    Public Sub Search_Sub_Table_Click_Lists_Active_Rows_And_Hands_Chosen_Id_To_Owner()
        Configure("srch_regiao")
        ' The comment cache supplies the table comment "Regiões" that appears in the window title.
        Mod_Structure_Table.Init_Thread_Table_Comment()
        Dim Owner As Owner_Form = New_Owner("Frm_Cadastro_Srch_Poste")
        Dim Button As New Button With {.Name = "Btn_Localiza_Srch_Regiao"}
        Owner.Controls.Add(Button)
        Try
            Ui.Run_Answering(Sub() Clas_Objetos.Search_Sub_Table_Click(Owner, Button))
            Assert.Empty(Ui.Messages)
            Dim Search As Frm_Pesquisa_Simples = Open_Form(Of Frm_Pesquisa_Simples)()
            Assert.Equal("Pesquisar: Regiões", Search.Text)
            Assert.Equal(New String() {"Código", "Nome", "Ativo"}, Headers(Search))
            Dim Grid As DataGridView = CType(Search.Controls.Find("dgv_Search", True)(0), DataGridView)
            ' The 'D' alignment configured for id becomes MiddleRight.
            Assert.Equal(DataGridViewContentAlignment.MiddleRight, Grid.Columns(0).DefaultCellStyle.Alignment)
            ' Leste, the inactive row, is not listed.
            Assert.Equal(2, Search.Rows_Shown.Count)
            ' Index 1 is Sul, whose id 2 is handed to the owner's call-back.
            Assert.True(Search.Choose_Row(1))
            Assert.Equal(2, Owner.Chosen_Id)
            Assert.Equal("srch_regiao", Owner.Chosen_Table)
        Finally
            Owner.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Dda_Search_Button_Searches_Its_Own_Table_In_The_Dda_Schema()
        Db.Exec("CREATE DATABASE IF NOT EXISTS `srch_dda`")
        Db.Exec("CREATE TABLE IF NOT EXISTS `srch_dda`.`tuni` (`id` INT PRIMARY KEY, `nome` VARCHAR(40) NOT NULL, `ativo` TINYINT NOT NULL DEFAULT 1)")
        Db.Exec("DELETE FROM `srch_dda`.`tuni`")
        Db.Exec("INSERT INTO `srch_dda`.`tuni` VALUES (7, 'kWh', 1), (8, 'kVA', 0)")
        Configure("tuni", "srch_dda")
        Dim Saved As String = Clas_Main.Integracao.BD_Dda_Nss
        ' The global schema name is changed for the test and restored in Finally, so other tests
        ' keep the original.
        Clas_Main.Integracao.BD_Dda_Nss = "srch_dda"
        Dim Owner As Owner_Form = New_Owner("frm_Cadastro_Tuni")
        Try
            Ui.Run_Answering(Sub() Clas_Dda.btn_Localiza_Sub_Tabelas_Click(Owner, New Button With {.Name = "btn_Localiza_Tuni"}))
            Assert.Empty(Ui.Messages)
            Dim Search As Frm_Pesquisa_Simples = Open_Form(Of Frm_Pesquisa_Simples)()
            ' Unlike the Search_Sub_Table_Click path, this one shows no Ativo column.
            Assert.Equal(New String() {"Código", "Nome"}, Headers(Search))
            ' kVA is inactive, so only kWh is listed.
            Assert.Equal(1, Search.Rows_Shown.Count)
            Assert.True(Search.Choose_Row(0))
            Assert.Equal(7, Owner.Chosen_Id)
            ' On this path the call-back receives the table name in backticks.
            Assert.Equal("`tuni`", Owner.Chosen_Table)
        Finally
            Clas_Main.Integracao.BD_Dda_Nss = Saved
            Owner.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Unconfigured_Table_Opens_Setup_Whose_Saved_Rows_Make_The_Search_Work()
        ' The reload leaves no srch_regiao settings, so the first search cannot find any.
        Mod_Search_Setting.Init_Search_Setting()
        Dim Owner As Owner_Form = New_Owner("Frm_Cadastro_Srch_Poste")
        ' The same search runs twice, before and after the setup save.
        Dim Search_Regiao As Action = Sub() Clas_Pesquisa.Search_Table_Dinamic(Owner, "Localizar_Sub_Tabelas", "srch_regiao", "`ativo` = 1", "", "srch_regiao", "falcon", 0, False, False)
        Try
            Ui.Run_Answering(Search_Regiao)
            ' Without settings, the call shows one message and opens the setup window instead of
            ' the search.
            Assert.Single(Ui.Messages)
            Assert.Null(Open_Form(Of Frm_Pesquisa_Simples)())
            Dim Setup As Frm_Cadastro_Tabela_Pesquisa = Open_Form(Of Frm_Cadastro_Tabela_Pesquisa)()
            Assert.NotNull(Setup)
            ' Choosing the table in the setup combo loads its columns before the save.
            CType(Setup.Controls.Find("cbo_Table", True)(0), ComboBox).SelectedItem = "srch_regiao"
            Assert.True(Setup.Save())
            Setup.Close()
            ' Each of the three columns is saved with visible_search 1.
            Assert.Equal(3L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`search_setting` WHERE `schema_name` = 'falcon' AND `table_name` = 'srch_regiao' AND `visible_search` = 1")))

            ' The saved rows reach the search at once, with no reload of the settings by the caller.
            Ui.Run_Answering(Search_Regiao)
            Assert.Empty(Ui.Messages)
            Dim Search As Frm_Pesquisa_Simples = Open_Form(Of Frm_Pesquisa_Simples)()
            ' The headers are now the plain column names, not the friendly ones that Configure
            ' would set.
            Assert.Equal(New String() {"id", "nome", "ativo"}, Headers(Search))
            Assert.Equal(2, Search.Rows_Shown.Count)
            Assert.True(Search.Choose_Row(0))
            ' Row 0 is Norte, id 1; inactive Leste is again left out.
            Assert.Equal(1, Owner.Chosen_Id)
        Finally
            Owner.Dispose()
        End Try
    End Sub

End Class
