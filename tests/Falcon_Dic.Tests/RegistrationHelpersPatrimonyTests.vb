''' <summary>
''' Patrimony codes of an asset form: the settings of cnf_pat_* lead from the asset's type
''' box to its TUC, UAR, TI, attribute and characteristic codes in the MCPSE schema.
''' </summary>
Public Class RegistrationHelpersPatrimonyTests

    ''' <summary>
    ''' Points the MCPSE schema setting at 'mcpse', then seeds MCPSE codes 10 to 40 and the
    ''' cnf_pat_* settings for un_transformador, tipo_transformador and t_pat_ramal. Both
    ''' initializers run last so they read these rows.
    ''' </summary>
    Public Sub New()
        Db.Open()
        Clas_Main.Integracao.BD_Mcpse_Nss = "mcpse"
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`t_pat_ramal` (`id` INT PRIMARY KEY, `id_tipo_transformador` INT, `tuc_fase` VARCHAR(3), `ds_tuc_fase` VARCHAR(100), `tuc_neutro` VARCHAR(3), `ds_tuc_neutro` VARCHAR(100))")
        ' Rows 10, 20, 30 and 40 are deleted before the plain INSERTs below, so reruns do not
        ' collide on primary keys.
        For Each Table As String In {"tuc", "uar", "ti", "atributo"}
            Db.Exec("DELETE FROM `mcpse`.`" & Table & "` WHERE `id` IN (10, 20, 30, 40)")
        Next
        Db.Exec("INSERT INTO `mcpse`.`tuc` (`id`, `id_aneel`, `descricao`) VALUES (10, '345', 'Transformador de distribuição')")
        Db.Exec("INSERT INTO `mcpse`.`uar` (`id`, `id_tuc`, `id_aneel`, `descricao`) VALUES (20, 10, '12', 'Trifásico')")
        Db.Exec("INSERT INTO `mcpse`.`ti` (`id`, `id_aneel`, `descricao`) VALUES (30, '7', 'Aéreo')")
        Db.Exec("INSERT INTO `mcpse`.`atributo` (`id`, `id_aneel`, `descricao`) VALUES (40, '3', '15 kV')")
        For Each Table As String In {"tuc", "tuc_det", "uar", "uar_det", "ti", "atr", "atr_det", "cm"}
            ' Settings of the three tables are cleared in every cnf_pat_* table before reseeding,
            ' so no row from an earlier run changes the codes found.
            Db.Exec("DELETE FROM `falcon`.`cnf_pat_" & Table & "` WHERE `table_name` IN ('un_transformador', 'tipo_transformador', 't_pat_ramal')")
        Next
        ' Both un_transformador and t_pat_ramal take their TUC from the id_tipo_transformador box,
        ' with no default id.
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_tuc` (`table_name`, `table_mcpse`, `column_name`, `id_default`) VALUES " &
                "('un_transformador', 'tuc', 'id_tipo_transformador', 0), ('t_pat_ramal', 'tuc', 'id_tipo_transformador', 0)")
        ' Type 3 of tipo_transformador maps to TUC 10 here and to UAR 20 under TUC 10 below. TI
        ' maps type 3 straight to 30 in cnf_pat_ti.
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_tuc_det` (`table_name`, `id_table_name`, `table_mcpse`, `id_tuc`) VALUES ('tipo_transformador', 3, 'tuc', 10)")
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_uar` (`table_name`, `table_mcpse`, `column_name`, `id_default`, `id_tuc`) VALUES ('un_transformador', 'uar', 'id_tipo_transformador', 0, 0)")
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_uar_det` (`table_name`, `id_table_name`, `table_mcpse`, `id_uar`, `id_tuc`) VALUES ('tipo_transformador', 3, 'uar', 20, 10)")
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_ti` (`table_name`, `table_mcpse`, `column_name`, `id_table_name`, `id_ti`) VALUES ('un_transformador', 'ti', 'id_tipo_transformador', 3, 30)")
        ' The other attribute and characteristic settings read boxes the form has not got; a5 and a6 share a2's and a3's MCPSE table and TUC.
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_atr` (`table_name`, `table_mcpse`, `column_name`, `id_tuc`, `type_attribute`, `value_default`, `rule`) VALUES " &
                "('un_transformador', 'atributo', 'id_tipo_transformador', 10, 'a2', '', ''), ('un_transformador', 'atributo_b', 'id_material_almox', 10, 'a4', '', ''), ('un_transformador', 'atributo', 'id_tipo_ligacao_interna_transformador', 10, 'a5', '', '')")
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_atr_det` (`table_name`, `id_table_name`, `table_mcpse`, `id_atr`, `id_tuc`, `rule`) VALUES ('tipo_transformador', 3, 'atributo', 40, 10, '')")
        ' Characteristics a3 and a6 carry default values '999' and '100'. Neither has a detail row
        ' for type 3.
        Db.Exec("INSERT INTO `falcon`.`cnf_pat_cm` (`table_name`, `table_mcpse`, `column_name`, `id_tuc`, `type_attribute`, `value_default`, `rule`) VALUES ('un_transformador', 'atributo', 'id_tipo_transformador', 10, 'a3', '999', ''), ('un_transformador', 'atributo', 'id_tipo_potencia_aparente', 10, 'a6', '100', '')")
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Clas_Patrimony.Init_Thread_Cnf_Patrimony()
    End Sub

    Private Shared Function Texts(ByVal Owner As Control, ParamArray Names() As String) As String
        ' Joins the texts of the named boxes with '|' so one assertion checks several boxes in a
        ' given order.
        Return String.Join("|", Names.Select(Function(n) Text_Of(Owner, n)))
    End Function

    <Fact>
    Public Sub Set_Field_Mcpse_Fills_Every_Patrimony_Code_Of_The_Asset_Type()
        Dim Owner As Form = RegistrationHelpersTests.Form_With("Frm_Un_Transformador", "Txt_Id_Tipo_Transformador=3", "Txt_Tuc", "Txt_Ds_Tuc", "Txt_Uar", "Txt_Ds_Uar",
                                                               "Txt_Ti", "Txt_Ds_Ti", "Txt_A2", "Txt_Ds_A2", "Txt_A3", "Txt_Ds_A3", "Txt_A4=77", "Txt_Ds_A4=setenta")
        ' Expected: TUC 345 and UAR 12 as stored, while TI '7' and attribute '3' come out padded
        ' to two digits as '07' and '03'. Characteristic a3 has no detail, so it takes its default
        ' '999' with description 'NA'.
        Clas_Patrimony.Set_Field_Mcpse(Owner, "`un_transformador`")
        Assert.Equal("345|Transformador de distribuição|12|Trifásico|07|Aéreo|03|15 kV|999|NA",
                     Texts(Owner, "Txt_Tuc", "Txt_Ds_Tuc", "Txt_Uar", "Txt_Ds_Uar", "Txt_Ti", "Txt_Ds_Ti", "Txt_A2", "Txt_Ds_A2", "Txt_A3", "Txt_Ds_A3"))
        ' An attribute whose box is not on the form is left alone.
        Assert.Equal("77|setenta", Texts(Owner, "Txt_A4", "Txt_Ds_A4"))
    End Sub

    <Fact>
    Public Sub Set_Field_Tuc_Of_Phase_And_Neutral_Follows_The_Connection_Type_Or_The_Material()
        Dim Owner As Form = RegistrationHelpersTests.Form_With("Frm_Ramal", "Txt_Id_Tipo_Transformador=3", "Txt_Tuc_Fase", "Txt_Ds_Tuc_Fase", "Txt_Tuc_Neutro=111", "Txt_Ds_Tuc_Neutro",
                                                               "Txt_Id_Material_Almox_Fase=5")
        Dim Box As Control = Owner.Controls.Find("Txt_Id_Tipo_Transformador", True)(0)
        ' Without a connection type box the materials decide: a phase material, no neutral one.
        Assert.Equal(10, Clas_Patrimony.Set_Field_Tuc(Owner, Box, "t_pat_ramal"))
        Assert.Equal("345|111", Texts(Owner, "Txt_Tuc_Fase", "Txt_Tuc_Neutro"))
        ' The connection type box goes into the panel, where the other boxes are, so that the next
        ' call finds it.
        Owner.Controls(0).Controls.Add(New TextBox With {.Name = "Txt_Sg_Tipo_Fase_Conexao", .Text = "AB"})
        Clas_Patrimony.Set_Field_Tuc(Owner, Box, "t_pat_ramal")
        ' With connection type 'AB' the neutral TUC becomes '000' and its description is emptied,
        ' while the phase keeps 345.
        Assert.Equal("345|000|", Texts(Owner, "Txt_Tuc_Fase", "Txt_Tuc_Neutro", "Txt_Ds_Tuc_Neutro"))
        ' A box that no setting names is not a TUC field.
        Assert.Equal(0, Clas_Patrimony.Set_Field_Tuc(Owner, Owner.Controls.Find("Txt_Tuc_Fase", True)(0), "t_pat_ramal"))
    End Sub

    <Fact>
    Public Sub Set_Field_Ti_Without_Loaded_Settings_Leaves_The_Form()
        Dim Owner As Form = RegistrationHelpersTests.Form_With("Frm_Un_Transformador", "Txt_Id_Tipo_Transformador=3", "Txt_Ti=xx")
        Dim Box As Control = Owner.Controls.Find("Txt_Id_Tipo_Transformador", True)(0)
        Try
            ' With the TI settings unloaded, the call must neither throw nor touch Txt_Ti. Finally
            ' reloads them for the call below and for other tests.
            Clas_Patrimony.Table_Cnf_Pat_Ti = Nothing
            Clas_Patrimony.Set_Field_Ti(Owner, Box, "un_transformador", "id_tipo_transformador")
            Assert.Equal("xx", Text_Of(Owner, "Txt_Ti"))
        Finally
            Clas_Patrimony.Init_Thread_Cnf_Patrimony_Ti()
        End Try
        ' With the settings back, TI 30's code 7 is written padded as '07'.
        Clas_Patrimony.Set_Field_Ti(Owner, Box, "un_transformador", "id_tipo_transformador")
        Assert.Equal("07", Text_Of(Owner, "Txt_Ti"))
    End Sub

End Class
