''' <summary>Falcon_Sup rules the jobs rest on: stored names, audit columns, control-name rules.</summary>
Public Class FoundationTests

    Public Sub New()
        ' These tests need only the shared connection and the signed-in test user that Db.Open
        ' sets: id 7, name "Tester O'Neil".
        Db.Open()
    End Sub

    <Fact>
    Public Sub Crypt_Undoes_Itself_So_Stored_Names_Compare()
        ' Crypt applied twice returns the input, so a stored name can be compared by applying
        ' Crypt to either side.
        Dim Stored As String = Clas_Main.Crypt("Frm_Cadastro_Regiao2")
        Assert.NotEqual("Frm_Cadastro_Regiao2", Stored)
        Assert.Equal("Frm_Cadastro_Regiao2", Clas_Main.Crypt(Stored))
    End Sub

    <Fact>
    Public Sub Set_User_Table_Name_Writes_The_User_In_Update_And_Insert()
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`t_user_cols` (`id` INT AUTO_INCREMENT PRIMARY KEY, `nome` VARCHAR(20), `id_usuario` INT, `ds_usuario` VARCHAR(60))")
        Db.Exec("DELETE FROM `falcon`.`t_user_cols`")
        ' Get_User_Column_Name supplies the user columns after `nome`, and Set_User_Table_Name
        ' with User_Table_Insert supplies their values. The stored name keeps its apostrophe.
        Db.Exec("INSERT INTO `falcon`.`t_user_cols` (`nome`" & Mod_Head.Get_User_Column_Name() & ") VALUES ('a'" & Mod_Head.Set_User_Table_Name(Mod_Head.User_Table_Insert, "") & ")")
        Assert.Equal("7|Tester O'Neil", CStr(Db.Scalar("SELECT CONCAT(`id_usuario`, '|', `ds_usuario`) FROM `falcon`.`t_user_cols` WHERE `nome` = 'a'")))
        ' The id is switched to 8 to show which statements write the user. Finally restores 7
        ' because every test shares this user.
        Clas_Main.Usuario.Id = 8
        Try
            ' One UPDATE uses the alias `t1` and an empty mode, the other uses User_Table_Update.
            ' The row ends as nome 'c' with id_usuario 8.
            Db.Exec("UPDATE `falcon`.`t_user_cols` `t1` SET `t1`.`nome` = 'b'" & Mod_Head.Set_User_Table_Name("", "`t1`"))
            Db.Exec("UPDATE `falcon`.`t_user_cols` SET `nome` = 'c'" & Mod_Head.Set_User_Table_Name(Mod_Head.User_Table_Update, ""))
        Finally
            Clas_Main.Usuario.Id = 7
        End Try
        Assert.Equal("c|8", CStr(Db.Scalar("SELECT CONCAT(`nome`, '|', `id_usuario`) FROM `falcon`.`t_user_cols`")))
    End Sub

    <Fact>
    Public Sub Normalize_Rules_Give_Tables_And_Columns_Of_Form_Controls()
        ' The control type prefix and words such as Id, Ds, Localiza and Reg_Pri are removed, and
        ' the rest is lower-cased. The plain rule also drops a trailing "_Fase_1", which the
        ' Special rule keeps.
        Assert.Equal("regiao", Mod_Head.Normalize_Table_Name("Txt_Id_Regiao"))
        Assert.Equal("regiao", Mod_Head.Normalize_Table_Name("Btn_Localiza_Regiao"))
        Assert.Equal("regiao", Mod_Head.Normalize_Table_Name("Btn_Reg_Pri_Regiao"))
        Assert.Equal("cep_bairro", Mod_Head.Normalize_Table_Name("txt_ds_cep_bairro"))
        Assert.Equal("poste", Mod_Head.Normalize_Table_Name("Txt_Id_Poste_Fase_1"))
        Assert.Equal("poste_fase_1", Mod_Head.Normalize_Table_Name_Special("Btn_Localiza_Poste_Fase_1"))
        ' Column rules keep the id_/dt_ word and drop only the control prefix.
        ' Normalize_Table_Name_In_Column_Name does the reverse and takes id_ off a column name.
        Assert.Equal("id_regiao", Mod_Head.Normalize_Column_Name("txt_id_regiao"))
        Assert.Equal("dt_instalacao", Mod_Head.Normalize_Column_Name("Dtp_Dt_Instalacao"))
        Assert.Equal("regiao", Mod_Head.Normalize_Table_Name_In_Column_Name("id_regiao"))
    End Sub

End Class
