''' <summary>The start-up settings and the catalogue caches the registration forms read.</summary>
Public Class StartupTests

    ''' <summary>
    ''' Each test opens the database before it starts, because every test reads or writes rows in
    ''' the shared `falcon` and `mcpse` schemas.
    ''' </summary>
    Public Sub New()
        Db.Open()
    End Sub

    <Fact>
    Public Sub Initializers_Load_Schema_Names_Tables_Codes_Layers_And_Gps_From_Settings()
        ' REPLACE overwrites any earlier value of these keys, so the test can run again on the
        ' same database without a duplicate-key failure.
        Db.Exec("REPLACE INTO `falcon`.`configuracoes` (`chave`, `valor`) VALUES ('tabela.material.almox', 'material_st'), ('codigo.grupo_tipo_unidade.rele', '17'), ('bd.integracao.faturamento', 'fat_old')")
        ' Removing these two keys makes the asserts show what the initializers fall back to:
        ' BD_FatWin comes from 'bd.integracao.faturamento' ("fat_old"), and the substation layer
        ' index comes out as 1.
        Db.Exec("DELETE FROM `falcon`.`configuracoes` WHERE `chave` IN ('integracao.bd.fatwin', 'layer.subestacao')")
        ' These initializers fill static members of Clas_Main and Clas_Objetos from the settings
        ' table, and they must run before the asserts that read those members.
        Clas_Config.Initialize_Schema_Name_Integration()
        Clas_Config.Initialize_Integration_Tables()
        Clas_Config.Initialize_Criterions_Group_Unity()
        Clas_Config.Initialize_Layer_Index()
        Clas_Config.Intialize_Gps()
        ' This test does not write the falcon, audit and mcpse schema names, so these values come
        ' from rows already in the settings table or from what the initializers keep when no row
        ' is found.
        Assert.Equal("falcon", Clas_Main.Integracao.BD_Falcon)
        Assert.Equal("falcon_audit", Clas_Main.Integracao.BD_Audit_Nss)
        Assert.Equal("mcpse", Clas_Main.Integracao.BD_Mcpse_Nss)
        Assert.Equal("fat_old", Clas_Main.Integracao.BD_FatWin)
        Assert.Equal("material_st", Clas_Objetos.Integration_Config_Other_Database.DB_Almox_Table_Material)
        ' The code is stored as the text '17' and is compared here as a number after CInt.
        Assert.Equal(17, CInt(Clas_Objetos.Criterion_Group_Unity.Id_tipo_unidade_grupo_rele))
        ' The implementation date is also left untouched by this test, so the expected 2023-01-01
        ' must already be configured.
        Assert.Equal(CDate("2023-01-01"), Clas_Objetos.CO_Criterion_Date_Implemented_System)
        Assert.Equal(22, CInt(Clas_Objetos.Layer_Index.Layer_Ponto_Notavel))
        Assert.Equal(1, CInt(Clas_Objetos.Layer_Index.Layer_Subestacao))
        ' Both GPS values are set by Intialize_Gps, which is called with the name spelled as it
        ' stands.
        Assert.Equal(2.5, Clas_Main.Gps.Precision)
        Assert.Equal(31982, Clas_Main.Gps.Epsg)
    End Sub

    <Fact>
    Public Sub Caches_Load_Structure_References_Search_Settings_Patrimony_And_Teams()
        ' IF NOT EXISTS lets the test run again on the same database. The table gives each cache
        ' something to find: a decimal column, a table comment, and a foreign key to `regiao`.
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`t_st_ref` (`id` INT PRIMARY KEY, `valor` DECIMAL(9,3) NULL, `id_regiao` INT NULL, CONSTRAINT `fk_t_st_ref_regiao` FOREIGN KEY (`id_regiao`) REFERENCES `regiao` (`id`)) COMMENT = 'Tabela de teste'")
        ' Emptying the whole table makes the Count asserted below equal exactly the one row
        ' inserted here.
        Db.Exec("DELETE FROM `falcon`.`cnf_pat_tuc_det`")
        ' Deleting tuc 501 before inserting it keeps the insert repeatable.
        Db.Exec("DELETE FROM `mcpse`.`tuc` WHERE `id` = 501")
        Db.Exec("INSERT INTO `mcpse`.`tuc` (`id`, `id_aneel`, `descricao`) VALUES (501, '345', 'Poste')")
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_tuc_det` (`table_name`, `id_table_name`, `table_mcpse`, `id_tuc`) VALUES ('ponto_notavel', 3, 'tuc', 501)")
        Db.Exec("DELETE FROM `falcon`.`equipe_col` WHERE `id_equipe` = 77")
        Db.Exec("INSERT INTO `falcon`.`equipe_col` (`id_equipe`, `id_colaborador`, `sg_colaborador`, `ds_colaborador`) VALUES (77, 5, 'JS', 'João Silva')")
        ' The schema name is set before the patrimony cache loads, because the tuc row it links to
        ' lives in `mcpse`.
        Clas_Main.Integracao.BD_Mcpse_Nss = "mcpse"

        ' The caches load only after all the rows above exist; if they loaded earlier they would
        ' miss t_st_ref and team 77.
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Mod_Structure_Table.Init_Thread_Table_Comment()
        Mod_Structure_Table.Init_Thread_Table_Referenced()
        Mod_Search_Setting.Init_Search_Setting()
        Clas_Patrimony.Init_Thread_Cnf_Patrimony()
        Mod_Equipe_Colaborador.Init_Equipe_Colaborador()

        Assert.True(Mod_Structure_Table.Valid_Table_Exists("t_st_ref"))
        Assert.Equal("decimal", Mod_Structure_Table.Get_Data_Type("t_st_ref", "valor"))
        Assert.Equal("valor", Mod_Structure_Table.Get_Columns_Name_Decimal("t_st_ref"))
        Assert.Equal("Tabela de teste", Mod_Structure_Table.Get_Table_Comment("t_st_ref"))
        Assert.Contains("t_st_ref", Mod_Structure_Table.Get_Referenced_Tables("regiao"))
        ' The expected list shows control names built from the regiao columns, with a txt_ or chk_
        ' prefix.
        Assert.Equal("txt_id,txt_sigla,txt_descricao,chk_ativo", Mod_Search_Setting.Get_Columns_Name_Table_Name("regiao", Mod_Search_Setting.SS_Control, "", True, True))
        Assert.Equal(1, Clas_Patrimony.Table_Cnf_Pat_Tuc_Det.Count)
        Assert.NotNull(Clas_Patrimony.Table_Type_Property)
        Assert.Contains(Mod_Equipe_Colaborador.Dados_Equipe_Colaborador, Function(E) E.idbl_Id_Equipe = 77 AndAlso E.istr_Ds_Colaborador = "João Silva")
    End Sub

    <Fact>
    Public Sub Structure_Lookups_Of_The_Main_Schema_Do_Not_Depend_On_Unset_Linked_Schemas()
        ' The structure cache is loaded while the linked schema names still hold their values;
        ' only the lookups below run with them blank.
        Mod_Structure_Table.Init_Thread_Table_Structure()
        ' Both names are saved so the Finally block can restore them for the other tests.
        Dim Medicao As String = Clas_Main.Integracao.BD_Medicao
        Dim Vida As String = Clas_Main.Integracao.BD_Vida
        Try
            Clas_Main.Integracao.BD_Medicao = ""
            Clas_Main.Integracao.BD_Vida = ""
            ' With BD_Medicao and BD_Vida empty, a lookup in the main schema must still find the
            ' regiao.sigla column.
            Assert.True(Mod_Structure_Table.Valid_Column_Exists("regiao", "sigla", "falcon"))
            ' A table whose name lies inside a name listed before it is listed too.
            Assert.Contains("un_seccionador", Mod_Structure_Table.Get_Tables_Name_Contains("un_seccionador", "_dmv"))
        Finally
            Clas_Main.Integracao.BD_Medicao = Medicao
            Clas_Main.Integracao.BD_Vida = Vida
        End Try
    End Sub

End Class
