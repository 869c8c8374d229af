''' <summary>C1, C2: the search window, its call-back, and configuring a table's search columns.</summary>
Public Class SearchTests

    ''' <summary>An owner form with the call-back the lookups name (CO_Method_Search_Default_Sub_Tables).</summary>
    Public Class Owner_Form
        Inherits Form
        Public Chosen_Id As Double = -1
        Public Chosen_Table As String = ""
        Public Sub Localizar_Sub_Tabelas(ByVal Id As Double, ByVal Table_Name As String)
            Chosen_Id = Id
            Chosen_Table = Table_Name
            Controls("Txt_Id_Srch_Regiao").Text = CStr(Id)
        End Sub
    End Class

    Public Sub New()
        Db.Open()
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`srch_regiao` (`id` INT PRIMARY KEY, `nome` VARCHAR(40) NOT NULL, `sigla` VARCHAR(5) NULL, `ativo` TINYINT NOT NULL DEFAULT 1) COMMENT 'Regiões'")
        Db.Exec("DELETE FROM `falcon`.`srch_regiao`")
        Db.Exec("INSERT INTO `falcon`.`srch_regiao` VALUES (1, 'Norte', 'N', 1), (2, 'Sul', 'S', 1), (3, 'Leste', 'L', 0)")
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` LIKE 'srch\_%'")
    End Sub

    Private Shared Sub Configure(ByVal Table As String)
        Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `column_friend`, `type`, `alignment`, `filter`, `order`, `visible_grid`, `visible_search`) VALUES " &
                "('falcon', '" & Table & "', 'id', 'Código', 'txt', 'D', 0, 1, 1, 1), ('falcon', '" & Table & "', 'nome', 'Nome', 'txt', 'E', 1, 2, 1, 1), ('falcon', '" & Table & "', 'ativo', 'Ativo', 'chk', 'C', 0, 3, 0, 0)")
        Mod_Search_Setting.Init_Search_Setting()
    End Sub

    Private Shared Function New_Owner() As Owner_Form
        Dim Owner As New Owner_Form With {.Name = "Frm_Cadastro_Srch_Poste"}
        Owner.Controls.Add(New TextBox With {.Name = "Txt_Id_Srch_Regiao"})
        Owner.Controls.Add(New Button With {.Name = "Btn_Localiza_Srch_Regiao"})
        Owner.Show()
        Return Owner
    End Function

    Private Shared Function Open_Form(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    <Fact>
    Public Sub C1_Search_Sub_Table_Click_Lists_Active_Rows_And_Hands_Chosen_Id_To_Owner()
        Configure("srch_regiao")
        Dim Owner As Owner_Form = New_Owner()
        Try
            Ui.Run_Answering(Sub() Clas_Objetos.Search_Sub_Table_Click(Owner, Owner.Controls("Btn_Localiza_Srch_Regiao")))
            Assert.Empty(Ui.Messages)
            Dim Search As Frm_Pesquisa_Simples = Open_Form(Of Frm_Pesquisa_Simples)()
            Assert.NotNull(Search)
            Dim Grid As DataGridView = CType(Search.Controls.Find("dgv_Search", True)(0), DataGridView)
            Assert.Equal(New String() {"Código", "Nome"}, Grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(C) C.Visible).Select(Function(C) C.HeaderText).ToArray())
            Assert.Equal(DataGridViewContentAlignment.MiddleRight, Grid.Columns(0).DefaultCellStyle.Alignment)
            Assert.Equal(2, Search.Rows_Shown.Count)
            Assert.True(Search.Choose_Row(1))
            Assert.Equal(2, Owner.Chosen_Id)
            Assert.Equal("srch_regiao", Owner.Chosen_Table)
            Assert.Equal("2", Owner.Controls("Txt_Id_Srch_Regiao").Text)
        Finally
            Owner.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub C2_Unconfigured_Table_Opens_Setup_Whose_Saved_Rows_Make_The_Search_Work()
        Mod_Search_Setting.Init_Search_Setting()
        Dim Owner As Owner_Form = New_Owner()
        Try
            Ui.Run_Answering(Sub() Clas_Pesquisa.Search_Table_Dinamic(Owner, "Localizar_Sub_Tabelas", "srch_regiao", "`ativo` = 1", "", "srch_regiao", "falcon", 0, False, False))
            Assert.Single(Ui.Messages)
            Assert.Null(Open_Form(Of Frm_Pesquisa_Simples)())
            Dim Setup As Frm_Cadastro_Tabela_Pesquisa = Open_Form(Of Frm_Cadastro_Tabela_Pesquisa)()
            Assert.NotNull(Setup)
            Dim Tables As ComboBox = CType(Setup.Controls.Find("cbo_Table", True)(0), ComboBox)
            Tables.SelectedItem = "srch_regiao"
            Assert.True(Setup.Save())
            Setup.Close()
            Assert.Equal(4L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`search_setting` WHERE `schema_name` = 'falcon' AND `table_name` = 'srch_regiao' AND `visible_search` = 1")))

            Mod_Search_Setting.Init_Search_Setting()
            Ui.Run_Answering(Sub() Clas_Pesquisa.Search_Table_Dinamic(Owner, "Localizar_Sub_Tabelas", "srch_regiao", "`ativo` = 1", "", "srch_regiao", "falcon", 0, False, False))
            Assert.Empty(Ui.Messages)
            Dim Search As Frm_Pesquisa_Simples = Open_Form(Of Frm_Pesquisa_Simples)()
            Assert.Equal(2, Search.Rows_Shown.Count)
            Assert.True(Search.Choose_Row(0))
            Assert.Equal(1, Owner.Chosen_Id)
        Finally
            Owner.Dispose()
        End Try
    End Sub

End Class
