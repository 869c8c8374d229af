''' <summary>
''' The registration forms. A form is built with its controls named as search_setting says
''' (regiao, and t_reg_poste with its _del companion and a regiao lookup group).
''' </summary>
Public Class RegistrationTests

    Private Shared Prepared As Boolean

    Public Sub New()
        Db.Open()
        If Not Prepared Then
            Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`t_reg_poste` (`id` INT AUTO_INCREMENT PRIMARY KEY, `descricao` VARCHAR(60) NOT NULL DEFAULT '', `ds_logradouro` VARCHAR(60) NULL, " &
                    "`id_regiao` INT NULL, `sg_regiao` VARCHAR(10) NULL, `ds_regiao` VARCHAR(100) NULL, `ativo` TINYINT(1) NOT NULL DEFAULT 1, `dt_cadastro` DATETIME NULL, `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL, " &
                    "CONSTRAINT `fk_t_reg_poste_regiao` FOREIGN KEY (`id_regiao`) REFERENCES `regiao` (`id`))")
            Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`t_reg_poste_del` (`id` INT AUTO_INCREMENT PRIMARY KEY, `altura` DECIMAL(10,2) NULL, `dt_cadastro` DATETIME NULL, `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL)")
            ' The backslashes make each underscore literal in LIKE, so only settings whose table
            ' name starts with t_reg_ are dropped, not names where those places hold some other
            ' character.
            Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` LIKE 't\_reg\_%'")
            ' Each column gets its order and control flags; id_regiao alone is marked control 0
            ' and dependency 1, and t_reg_poste_del gets only id and altura.
            Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `type`, `order`, `control`, `dependency`) VALUES " &
                    "('falcon', 't_reg_poste', 'id', 'txt', 1, 1, 0), ('falcon', 't_reg_poste', 'descricao', 'txt', 2, 1, 0), ('falcon', 't_reg_poste', 'ds_logradouro', 'txt', 3, 1, 0), " &
                    "('falcon', 't_reg_poste', 'id_regiao', 'txt', 4, 0, 1), ('falcon', 't_reg_poste', 'ativo', 'chk', 5, 1, 0), " &
                    "('falcon', 't_reg_poste_del', 'id', 'txt', 1, 1, 0), ('falcon', 't_reg_poste_del', 'altura', 'txt', 2, 1, 0)")
            ' The two integration schema names are set before the caches are built; the DDA and
            ' MCPSE lookup test later reads tables from the dda and mcpse schemas.
            Clas_Main.Integracao.BD_Mcpse_Nss = "mcpse"
            Clas_Main.Integracao.BD_Dda_Nss = "dda"
            ' The structure, referenced-table and search-setting caches are built after the tables
            ' and settings above exist, so they see them; tests that add their own settings call
            ' these again.
            Mod_Structure_Table.Init_Thread_Table_Structure()
            Mod_Structure_Table.Init_Thread_Table_Referenced()
            Mod_Search_Setting.Init_Search_Setting()
            ' xUnit builds a new instance for each test, so this constructor runs before every
            ' test; the shared flag keeps the setup block above to the first instance only.
            Prepared = True
        End If
        ' t_reg_poste is emptied before regiao rows are deleted because its foreign key points at
        ' regiao, and a leftover referencing row would block the regiao delete.
        Db.Exec("DELETE FROM `falcon`.`t_reg_poste`")
        Db.Exec("DELETE FROM `falcon`.`t_reg_poste_del`")
        ' Test rows in regiao live at id 900 and up, so lower ids are left untouched.
        Db.Exec("DELETE FROM `falcon`.`regiao` WHERE `id` >= 900")
        ' Each test starts from the same fixtures: 901 and 902 active, 903 inactive, none of them
        ' default; tests that change, delete or deactivate these rows get them back here.
        Db.Exec("INSERT INTO `falcon`.`regiao` (`id`, `sigla`, `descricao`, `padrao`, `ativo`) VALUES (901, 'LES', 'Leste', 0, 1), (902, 'OES', 'Oeste', 0, 1), (903, 'SUL', 'Sul', 0, 0)")
        ' Grants the default-record right; the test that revokes it relies on this line to restore
        ' it for the next test.
        Clas_Main.Usuario.Rule_Default = True
    End Sub

    ''' <summary>The registration form of regiao.</summary>
    Private Shared Function Regiao_Form() As Form
        ' Box names are the regiao column names with a type prefix, which is how the tests expect
        ' Save and Search to match boxes to columns.
        Dim F As New Form With {.Name = "Frm_Regiao", .Text = "Regiões"}
        For Each Name As String In {"Txt_Id", "Txt_Sigla", "Txt_Descricao"}
            F.Controls.Add(New TextBox With {.Name = Name})
        Next
        F.Controls.Add(New CheckBox With {.Name = "Chk_Ativo", .Checked = True})
        Dim Bar As New ToolStrip With {.Name = "Tsp_Cadastro"}
        For Each Caption As String In {"&Novo", "&Salvar", "&Excluir", "&Localizar", "&Fechar"}
            Bar.Items.Add(New ToolStripButton(Caption))
        Next
        F.Controls.Add(Bar)
        Return F
    End Function

    ''' <summary>The registration form of t_reg_poste: its own boxes, its _del box and a regiao lookup group in a panel.</summary>
    Private Shared Function Poste_Form() As Form
        Dim F As New Form With {.Name = "Frm_T_Reg_Poste"}
        ' Txt_Ds_Cep_Logradouro does not spell its column, yet the save test expects its text in
        ' ds_logradouro; Txt_Altura has no column in t_reg_poste and belongs to the _del table.
        For Each Name As String In {"Txt_Id", "Txt_Descricao", "Txt_Ds_Cep_Logradouro", "Txt_Altura"}
            F.Controls.Add(New TextBox With {.Name = Name})
        Next
        F.Controls.Add(New CheckBox With {.Name = "Chk_Ativo", .Checked = True})
        ' The lookup boxes sit inside a panel, not directly on the form, so any code that looks
        ' them up must search nested controls, as Box does.
        Dim Group As New Panel With {.Name = "Pnl_Regiao"}
        For Each Name As String In {"Txt_Id_Regiao", "Txt_Sg_Regiao", "Txt_Ds_Regiao"}
            Group.Controls.Add(New TextBox With {.Name = Name})
        Next
        F.Controls.Add(Group)
        Return F
    End Function

    Private Shared Function Box(ByVal Owner As Control, ByVal Name As String) As Control
        ' Find with True searches every nested level, so boxes inside Pnl_Regiao are found; taking
        ' the first match throws IndexOutOfRangeException when no control has the name, which
        ' fails the test at once.
        Return Owner.Controls.Find(Name, True)(0)
    End Function

    Private Shared Function Group_Regiao(ByVal Owner As Control) As Control()
        ' The order matters: index 0 is the id box, 1 the sigla, 2 the description, and the lookup
        ' tests read Group(0) to Group(2) in that order.
        Return {Box(Owner, "Txt_Id_Regiao"), Box(Owner, "Txt_Sg_Regiao"), Box(Owner, "Txt_Ds_Regiao")}
    End Function

    ''' <summary>Answers Yes to a question (the dialog ends with that result before Ui closes it).</summary>
    Private Shared Sub Answer_Yes(ByVal Open As Form)
        Open.DialogResult = DialogResult.Yes
        Open.Hide()
    End Sub

    ' ---------------- Save ----------------

    <Fact>
    Public Sub Save_Inserts_The_Form_As_A_New_Row_And_Shows_Its_Id()
        Dim F As Form = Regiao_Form()
        ' An id of 0 marks the form as a new record; after the save the test reads the generated
        ' id back from this same box.
        Box(F, "Txt_Id").Text = "0"
        Box(F, "Txt_Sigla").Text = "NOR"
        ' The apostrophe in the description checks that the value is quoted in the generated SQL
        ' and stored unchanged.
        Box(F, "Txt_Descricao").Text = "Norte d'Oeste"
        Dim Result As Integer
        Ui.Run_Answering(Sub() Result = Mod_Query.Save(F, "regiao", 0))
        Assert.Equal(1, Result)
        Dim Id As Long = CLng(Box(F, "Txt_Id").Text)
        Assert.True(Id > 0)
        Assert.Equal("Norte d'Oeste", CStr(Db.Scalar("SELECT `descricao` FROM `falcon`.`regiao` WHERE `id` = " & Id)))
        ' Save fills the audit columns itself: a registration date, an active flag of 1 and the
        ' user name, which also holds an apostrophe.
        Assert.Equal("Tester O'Neil", CStr(Db.Scalar("SELECT `ds_usuario` FROM `falcon`.`regiao` WHERE `id` = " & Id & " AND `dt_cadastro` IS NOT NULL AND `ativo` = 1")))
        Assert.Contains(Ui.Messages, Function(M) M.Contains("salvo com sucesso"))
        ' The generated id is not guaranteed to be 900 or above, so the constructor's reset would
        ' not remove it; the row is deleted here.
        Db.Exec("DELETE FROM `falcon`.`regiao` WHERE `id` = " & Id)
    End Sub

    <Fact>
    Public Sub Save_Refuses_A_Form_With_A_Required_Field_Empty()
        Dim F As Form = Regiao_Form()
        Box(F, "Txt_Id").Text = "0"
        ' Sigla is left empty, so Save is expected to return -1, name that field in its message
        ' and write no row.
        Box(F, "Txt_Descricao").Text = "Sem sigla"
        Dim Result As Integer
        Ui.Run_Answering(Sub() Result = Mod_Query.Save(F, "regiao", 0))
        Assert.Equal(-1, Result)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("O campo abaixo é obrigatório") AndAlso M.Contains("Sigla"))
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`regiao` WHERE `descricao` = 'Sem sigla'")))
    End Sub

    <Fact>
    Public Sub Save_Updates_Only_Under_A_Criterion_Given_With_Where()
        Dim F As Form = Regiao_Form()
        Box(F, "Txt_Id").Text = "901"
        Box(F, "Txt_Sigla").Text = "LES"
        Box(F, "Txt_Descricao").Text = "Leste novo"
        Dim Result As Integer
        ' The criterion is given here with a leading space and below with none; the test expects
        ' both forms to update row 901.
        Ui.Run_Answering(Sub() Result = Mod_Query.Save(F, "regiao", 901, True, Nothing, Nothing, Nothing, Nothing, "", " WHERE `sigla` = 'LES'", False))
        Assert.Equal(1, Result)
        Assert.Equal("Leste novo", CStr(Db.Scalar("SELECT `descricao` FROM `falcon`.`regiao` WHERE `id` = 901")))
        Box(F, "Txt_Descricao").Text = "Leste"
        Ui.Run_Answering(Sub() Result = Mod_Query.Save(F, "regiao", 901, True, Nothing, Nothing, Nothing, Nothing, "", "WHERE `sigla` = 'LES'", False))
        Assert.Equal(1, Result)
        Assert.Equal("Leste", CStr(Db.Scalar("SELECT `descricao` FROM `falcon`.`regiao` WHERE `id` = 901")))
        ' Against the inactive row 903, with no criterion and the form still holding sigla LES,
        ' Save is expected to return 2 instead of 1.
        Ui.Run_Answering(Sub() Result = Mod_Query.Save(F, "regiao", 903, True, Nothing, Nothing, Nothing, Nothing, "", "", False))
        Assert.Equal(2, Result)
    End Sub

    <Fact>
    Public Sub Save_Stores_An_Empty_Text_For_A_Combo_With_Nothing_Selected()
        ' This test builds its own table and settings and then rebuilds the caches, because the
        ' constructor's one-time setup does not know t_reg_cbx.
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`t_reg_cbx` (`id` INT AUTO_INCREMENT PRIMARY KEY, `grupo` VARCHAR(10) NULL, `ativo` TINYINT(1) NOT NULL DEFAULT 1, `dt_cadastro` DATETIME NULL, `id_usuario` INT NULL, `ds_usuario` VARCHAR(100) NULL)")
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` = 't_reg_cbx'")
        Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `type`, `order`, `control`) VALUES ('falcon', 't_reg_cbx', 'id', 'txt', 1, 1), ('falcon', 't_reg_cbx', 'grupo', 'cbx', 2, 1)")
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Mod_Search_Setting.Init_Search_Setting()
        Dim F As New Form
        F.Controls.Add(New TextBox With {.Name = "Txt_Id", .Text = "0"})
        Dim Combo As New ComboBox With {.Name = "Cbx_Grupo"}
        ' Items are added but none is selected; the test expects an empty string in grupo, not
        ' NULL.
        Combo.Items.AddRange({"A", "B"})
        F.Controls.Add(Combo)
        Dim Result As Integer
        Ui.Run_Answering(Sub() Result = Mod_Query.Save(F, "t_reg_cbx", 0, True, Nothing, Nothing, Nothing, Nothing, "", "", False))
        Assert.Equal(1, Result)
        Assert.Equal("", CStr(Db.Scalar("SELECT `grupo` FROM `falcon`.`t_reg_cbx` WHERE `id` = " & Box(F, "Txt_Id").Text)))
    End Sub

    <Fact>
    Public Sub Save_Writes_Companion_Address_And_Lookup_Columns_And_Clears_An_Emptied_Lookup()
        Dim F As Form = Poste_Form()
        Box(F, "Txt_Id").Text = "0"
        Box(F, "Txt_Descricao").Text = "Poste 1"
        Box(F, "Txt_Ds_Cep_Logradouro").Text = "Rua A"
        ' Txt_Altura goes to t_reg_poste_del under the same id as the main row, which the second
        ' assertion checks.
        Box(F, "Txt_Altura").Text = "11.5"
        ' Only the region id is typed; the test expects its sigla and description (OES and Oeste
        ' for 902) to be copied into sg_regiao and ds_regiao.
        Box(F, "Txt_Id_Regiao").Text = "902"
        Dim Result As Integer
        Ui.Run_Answering(Sub() Result = Mod_Query.Save(F, "t_reg_poste", 0, True, Nothing, Nothing, Nothing, Nothing, "", "", False))
        Assert.Equal(1, Result)
        Dim Id As String = Box(F, "Txt_Id").Text
        Assert.Equal("OES|Oeste|Rua A", CStr(Db.Scalar("SELECT CONCAT(`sg_regiao`, '|', `ds_regiao`, '|', `ds_logradouro`) FROM `falcon`.`t_reg_poste` WHERE `id` = " & Id & " AND `id_regiao` = 902")))
        Assert.Equal(11.5, CDbl(Db.Scalar("SELECT `altura` FROM `falcon`.`t_reg_poste_del` WHERE `id` = " & Id)))

        ' An id of 0 in the lookup counts as an emptied lookup: after this update both id_regiao
        ' and sg_regiao are expected to be NULL.
        Box(F, "Txt_Id_Regiao").Text = "0"
        ' CDbl because Save takes the record id as a Double; the fourth argument is False on this
        ' second save.
        Ui.Run_Answering(Sub() Result = Mod_Query.Save(F, "t_reg_poste", CDbl(Id), False, Nothing, Nothing, Nothing, Nothing, "", "", False))
        Assert.Equal(1, Result)
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`t_reg_poste` WHERE `id` = " & Id & " AND `id_regiao` IS NULL AND `sg_regiao` IS NULL")))
    End Sub

    <Fact>
    Public Sub Save_Det_Inserts_A_Row_From_The_Controls_Of_A_Container()
        ' Save_Det works on any container, not only a form; with id 0 it inserts and fills
        ' ds_usuario, which the query matches by doubling the apostrophe inside the SQL literal.
        Dim Pnl As New Panel With {.Name = "Pnl_Det"}
        Pnl.Controls.Add(New TextBox With {.Name = "Txt_Altura", .Text = "9.25"})
        Dim Result As Integer
        Ui.Run_Answering(Sub() Result = Mod_Query.Save_Det(Pnl, "t_reg_poste_del", 0))
        Assert.Equal(1, Result)
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`t_reg_poste_del` WHERE `altura` = 9.25 AND `ds_usuario` = 'Tester O''Neil'")))
    End Sub

    <Fact>
    Public Sub Save_Updates_An_Asset_And_Inserts_A_Code_Row_With_Their_Audit_Columns()
        ' The settings for these two tables exist for this test only; they are removed and the
        ' cache reloaded at the end, so later tests see the usual settings.
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` IN ('eq_seccionador', 'proprietario')")
        Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `type`, `order`, `control`) VALUES " &
                "('falcon', 'eq_seccionador', 'id', 'txt', 1, 1), ('falcon', 'eq_seccionador', 'descricao', 'txt', 2, 1), ('falcon', 'proprietario', 'id', 'txt', 1, 1), ('falcon', 'proprietario', 'descricao', 'txt', 2, 1)")
        Mod_Search_Setting.Init_Search_Setting()
        ' REPLACE makes row 903 exist with a known description whether or not an earlier run left
        ' it behind.
        Db.Exec("REPLACE INTO `falcon`.`eq_seccionador` (`id`, `descricao`) VALUES (903, 'Chave')")
        Dim F As Form = Form_With("Txt_Id", "Txt_Descricao")
        Box(F, "Txt_Id").Text = "903"
        Box(F, "Txt_Descricao").Text = "Chave nova"
        Dim Results As New List(Of Integer)
        Ui.Run_Answering(Sub() Results.Add(Mod_Query.Save(F, "eq_seccionador", 903, True, Nothing, Nothing, Nothing, Nothing, "", "", False)))
        ' Reusing the form with id 0 turns the second save into an insert into proprietario, whose
        ' new id comes back in Txt_Id.
        Box(F, "Txt_Id").Text = "0"
        Ui.Run_Answering(Sub() Results.Add(Mod_Query.Save(F, "proprietario", 0, True, Nothing, Nothing, Nothing, Nothing, "", "", False)))
        ' Both saves are expected to return 1, joined in call order.
        Assert.Equal("1,1", String.Join(",", Results))
        Assert.Equal("Chave nova|Tester O'Neil", Str("SELECT CONCAT(`descricao`, '|', `ds_usuario`) FROM `falcon`.`eq_seccionador` WHERE `id` = 903"))
        Assert.Equal("Chave nova|Tester O'Neil", Str("SELECT CONCAT(`descricao`, '|', `ds_usuario`) FROM `falcon`.`proprietario` WHERE `ativo` = 1 AND `dt_cadastro` IS NOT NULL AND `id` = " & Box(F, "Txt_Id").Text))
        Db.Exec("DELETE FROM `falcon`.`proprietario` WHERE `id` = " & Box(F, "Txt_Id").Text)
        Db.Exec("DELETE FROM `falcon`.`eq_seccionador` WHERE `id` = 903")
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` IN ('eq_seccionador', 'proprietario')")
        Mod_Search_Setting.Init_Search_Setting()
    End Sub

    ' ---------------- Delete, deactivate, reactivate ----------------

    <Fact>
    Public Sub Exclude_Deletes_A_Free_Record_And_Deactivates_A_Referenced_One()
        ' This row references region 902, so 902 is in use while 901 is free.
        Db.Exec("INSERT INTO `falcon`.`t_reg_poste` (`id`, `descricao`, `id_regiao`) VALUES (1, 'P', 902)")
        Dim F As Form = Regiao_Form()
        Dim Result As Boolean
        Assert.False(Mod_Query.Valid_Registry_In_Use("regiao", 901, Nothing, "", True))
        Assert.True(Mod_Query.Valid_Registry_In_Use("regiao", 902, Nothing, "", True))
        ' With t_reg_poste passed in the third argument, the test expects 902 to be reported as
        ' free.
        Assert.False(Mod_Query.Valid_Registry_In_Use("regiao", 902, {"t_reg_poste"}, "", True))
        ' An update is a change only when a value differs, a comma or equals sign inside a value included.
        Db.Exec("UPDATE `falcon`.`regiao` SET `descricao` = 'Sul, a=b' WHERE `id` = 903")
        ' With sigla and description equal to the stored ones, no change is reported even though
        ' id_usuario = 7 is in the list; changing only the description to Sul reports one.
        Assert.False(Mod_Query.Valid_Registry_Update("regiao", "`sigla`='SUL', `descricao`='Sul, a=b', `id_usuario` = 7 WHERE `id` = 903"))
        Assert.True(Mod_Query.Valid_Registry_Update("regiao", "`sigla`='SUL', `descricao`='Sul', `id_usuario` = 7 WHERE `id` = 903"))

        ' Row 901 has no references and is deleted outright once the question is answered Yes.
        Ui.Run_Answering(Sub() Result = Mod_Query.Exclude(F, "regiao", 901), AddressOf Answer_Yes)
        Assert.True(Result)
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`regiao` WHERE `id` = 901")))

        ' Row 902 is referenced, so the same call keeps the row, sets ativo to 0 and reports a
        ' deactivation.
        Ui.Run_Answering(Sub() Result = Mod_Query.Exclude(F, "regiao", 902), AddressOf Answer_Yes)
        Assert.True(Result)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("desativado com sucesso"))
        Assert.Equal(0, CInt(Db.Scalar("SELECT `ativo` FROM `falcon`.`regiao` WHERE `id` = 902")))

        ' Reactivation takes an array of table names and sets ativo back to 1 for the id.
        Ui.Run_Answering(Sub() Result = Mod_Query.Save_Reactivate({"regiao"}, 902))
        Assert.True(Result)
        Assert.Equal(1, CInt(Db.Scalar("SELECT `ativo` FROM `falcon`.`regiao` WHERE `id` = 902")))
    End Sub

    <Fact>
    Public Sub Exclude_Reactivate_And_Default_Take_A_Criterion_Given_With_Where()
        Dim Result As Boolean
        Db.Exec("UPDATE `falcon`.`regiao` SET `ativo` = 0 WHERE `id` = 902")
        ' The criterion is passed with its WHERE keyword; the message list goes into the assertion
        ' text so that a failure shows what was reported.
        Ui.Run_Answering(Sub() Result = Mod_Query.Save_Reactivate({"regiao"}, 902, "", "WHERE `sigla` = 'OES'"))
        Assert.True(Result, String.Join(" | ", Ui.Messages))
        Assert.Equal(1, CInt(Db.Scalar("SELECT `ativo` FROM `falcon`.`regiao` WHERE `id` = 902")))
        Ui.Run_Answering(Sub() Result = Mod_Query.Exclude(Regiao_Form(), "regiao", 901, "", "WHERE `sigla` = 'LES'"), AddressOf Answer_Yes)
        Assert.True(Result, String.Join(" | ", Ui.Messages))
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`regiao` WHERE `id` = 901")))
        ' The criterion limits which rows Set_Default_Registry works on; afterwards exactly one
        ' row, 902, has padrao = 1, since GROUP_CONCAT would list more ids otherwise.
        Ui.Run_Answering(Sub() Mod_Query.Set_Default_Registry("regiao", 902, "", "WHERE `ativo` = 1"), AddressOf Answer_Yes)
        Assert.Equal("902", CStr(Db.Scalar("SELECT GROUP_CONCAT(`id`) FROM `falcon`.`regiao` WHERE `padrao` = 1")))
    End Sub

    <Fact>
    Public Sub Exclude_Answered_No_Keeps_The_Record()
        ' Result starts True, so a False afterwards proves that Exclude ran and returned it.
        Dim Result As Boolean = True
        ' Answering No in the dialog leaves row 901 in place.
        Ui.Run_Answering(Sub() Result = Mod_Query.Exclude(Regiao_Form(), "regiao", 901), Sub(Open) Open.DialogResult = DialogResult.No)
        Assert.False(Result)
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`regiao` WHERE `id` = 901")))
    End Sub

    ' ---------------- Default record ----------------

    <Fact>
    Public Sub Set_Default_Registry_Moves_The_Default_Flag_And_Needs_The_Right()
        ' GROUP_CONCAT over padrao = 1 returning just "902" shows that the flag moved to one row
        ' and was not added to another.
        Ui.Run_Answering(Sub() Mod_Query.Set_Default_Registry("regiao", 902), AddressOf Answer_Yes)
        Assert.Equal("902", CStr(Db.Scalar("SELECT GROUP_CONCAT(`id`) FROM `falcon`.`regiao` WHERE `padrao` = 1")))
        ' This second entry point takes the table name already in backquotes and moves the flag to
        ' 901 the same way.
        Ui.Run_Answering(Sub() Clas_Pad_Pesq.Define_Registro_Favorito("`regiao`", 901), AddressOf Answer_Yes)
        Assert.Equal("901", CStr(Db.Scalar("SELECT GROUP_CONCAT(`id`) FROM `falcon`.`regiao` WHERE `padrao` = 1")))

        ' Without the right, the call only shows a no-permission message, and 901 stays the
        ' default.
        Clas_Main.Usuario.Rule_Default = False
        Ui.Run_Answering(Sub() Mod_Query.Set_Default_Registry("regiao", 902), AddressOf Answer_Yes)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Sem permissão"))
        Assert.Equal("901", CStr(Db.Scalar("SELECT GROUP_CONCAT(`id`) FROM `falcon`.`regiao` WHERE `padrao` = 1")))
    End Sub

    ' ---------------- Load and step ----------------

    <Fact>
    Public Sub Search_Loads_A_Record_Steps_To_The_Next_And_Reports_A_Missing_One()
        Dim F As Form = Regiao_Form()
        ' Fields are the controls that the search settings mark as controlled for regiao, found by
        ' name on the form.
        Dim Fields() As Control = Clas_Objetos.Get_Fields_Control(F, "regiao", Mod_Search_Setting.SS_Control)
        Dim Result As Integer
        Ui.Run_Answering(Sub() Result = Mod_Query.Search(F, Fields, "regiao", 901, ""))
        Assert.Equal(1, Result)
        ' Sigla and description come from row 901, and the check box reflects its ativo column.
        Assert.Equal("LES|Leste|True", Box(F, "Txt_Sigla").Text & "|" & Box(F, "Txt_Descricao").Text & "|" & CType(Box(F, "Chk_Ativo"), CheckBox).Checked)
        ' Navigating next from 901 lands on 902, the next test row.
        Ui.Run_Answering(Sub() Result = Mod_Query.Search(F, Fields, "regiao", 901, "", Clas_Objetos.CO_Navigate_Next))
        Assert.Equal("902", Box(F, "Txt_Id").Text)
        ' An id with no row returns 0 and reports the record as not found.
        Ui.Run_Answering(Sub() Result = Mod_Query.Search(F, Fields, "regiao", 999, ""))
        Assert.Equal(0, Result)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Registro não localizado"))
    End Sub

    <Fact>
    Public Sub Search_Sub_Table_And_Load_Dinamic_Dice_Fill_Controls_From_The_Row()
        Db.Exec("INSERT INTO `falcon`.`t_reg_poste` (`id`, `descricao`, `ds_logradouro`, `ativo`) VALUES (5, 'P5', 'Rua B', 1)")
        Dim F As Form = Poste_Form()
        Dim Fields() As Control = Clas_Objetos.Get_Fields_Control(F, "t_reg_poste", Mod_Search_Setting.SS_Control)
        ' The criterion is a bare condition without WHERE, and the row's ds_logradouro is expected
        ' to reach Txt_Ds_Cep_Logradouro.
        Ui.Run_Answering(Sub() Mod_Query.Search_Sub_Table(F, Fields, "t_reg_poste", "`id` = 5"))
        Assert.Equal("5|P5|Rua B", Box(F, "Txt_Id").Text & "|" & Box(F, "Txt_Descricao").Text & "|" & Box(F, "Txt_Ds_Cep_Logradouro").Text)

        Dim R As Form = Regiao_Form()
        ' A NULL date reaches its picker as the no-date value, and the boxes after it are filled.
        Db.Exec("UPDATE `falcon`.`regiao` SET `dt_cadastro` = NULL WHERE `id` = 902")
        Dim Picker As New DateTimePicker With {.Name = "Dtp_Dt_Cadastro"}
        ' The picker comes first in the target list, so a failure on the NULL date would leave the
        ' sigla and description boxes empty; the test expects year 1900 on the picker and no
        ' messages.
        Ui.Run_Answering(Sub() Mod_Principal.Load_Dinamic_Dice(New TextBox With {.Name = "Txt_Id_Regiao"}, {Picker, Box(R, "Txt_Sigla"), Box(R, "Txt_Descricao")}, "`id` = 902"))
        Assert.Empty(Ui.Messages)
        Assert.Equal("OES|Oeste|1900", Box(R, "Txt_Sigla").Text & "|" & Box(R, "Txt_Descricao").Text & "|" & Picker.Value.Year)
    End Sub

    ' ---------------- Lookup groups ----------------

    <Fact>
    Public Sub Lookup_Group_Fills_By_Id_Default_Navigation_And_Lost_Focus()
        ' A MySQL comparison yields 1 or 0, so this sets padrao to 1 on row 902 and to 0 on every
        ' other row.
        Db.Exec("UPDATE `falcon`.`regiao` SET `padrao` = (`id` = 902)")
        Dim F As Form = Poste_Form()
        Dim Group() As Control = Group_Regiao(F)
        ' Fills the group from row 901: id, sigla and description.
        Ui.Run_Answering(Sub() Mod_Query.Search_Sub_Table_Default(901, "regiao", Group))
        Assert.Equal("901|LES|Leste", Group(0).Text & "|" & Group(1).Text & "|" & Group(2).Text)

        Group(0).Text = ""
        ' With the id box empty, the group is filled from the default row, 902.
        Ui.Run_Answering(Sub() Clas_Objetos.Fill_Fields_Value_Default(Group(0), Group))
        Assert.Equal("902|OES|Oeste", Group(0).Text & "|" & Group(1).Text & "|" & Group(2).Text)

        ' The button name carries the direction (Ant, previous) and the table suffix; from 902 it
        ' steps back to 901.
        Ui.Run_Answering(Sub() Clas_Objetos.Navigate_Sub_Tables(New Button With {.Name = "Btn_Reg_Ant_Regiao"}, Group, "", "", F))
        Assert.Equal("901", Group(0).Text)

        ' Row 903 is inactive; leaving its id is expected to report an invalid record and reset
        ' the group to id 0 with empty texts.
        Group(0).Text = "903"
        Ui.Run_Answering(Sub() Clas_Objetos.Search_Sub_Table_LostFocus(F, Group(0), Group))
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Registro inválido"))
        Assert.Equal("0||", Group(0).Text & "|" & Group(1).Text & "|" & Group(2).Text)
    End Sub

    <Fact>
    Public Sub Search_Sub_Table_Default_Keeps_Each_Box_On_Its_Own_Column()
        ' The middle box names no regiao column; it stays empty while the third box still gets the
        ' description, so boxes are matched by name rather than by position, and no error message
        ' appears.
        Dim Group() As Control = {New TextBox With {.Name = "Txt_Id_Regiao"}, New TextBox With {.Name = "Txt_Nota_Regiao"}, New TextBox With {.Name = "Txt_Ds_Regiao"}}
        Ui.Run_Answering(Sub() Mod_Query.Search_Sub_Table_Default(901, "regiao", Group))
        Assert.DoesNotContain(Ui.Messages, Function(M) M.Contains("Erro"))
        Assert.Equal("901||Leste", Group(0).Text & "|" & Group(1).Text & "|" & Group(2).Text)
    End Sub

    <Fact>
    Public Sub Pad_Pesq_Fills_The_Group_And_Its_Extra_Boxes_From_The_Default_Row()
        ' Makes 901 the only default row.
        Db.Exec("UPDATE `falcon`.`regiao` SET `padrao` = (`id` = 901)")
        ' Besides the three lookup boxes, txt_padrao and chk_ativo take the padrao and ativo
        ' columns of the default row.
        Dim Group() As Control = {New TextBox With {.Name = "Txt_Id_Regiao"}, New TextBox With {.Name = "Txt_Sg_Regiao"}, New TextBox With {.Name = "Txt_Ds_Regiao"}, New TextBox With {.Name = "txt_padrao"}, New CheckBox With {.Name = "chk_ativo"}}
        Ui.Run_Answering(Sub() Clas_Pad_Pesq.Preenche_Campos_Valor_Padrao(Group(0), Group))
        Assert.Equal("901|LES|Leste|1", Group(0).Text & "|" & Group(1).Text & "|" & Group(2).Text & "|" & Group(3).Text)
        Assert.True(CType(Group(4), CheckBox).Checked)
        ' Looking up the inactive 903 clears every box, unchecks the check box and resets the id
        ' to 0.
        Ui.Run_Answering(Sub() Clas_Pad_Pesq.Localizar_Tabela_Padrao_1(903, "regiao", Group))
        Assert.Equal("0|||", Group(0).Text & "|" & Group(1).Text & "|" & Group(2).Text & "|" & Group(3).Text)
        Assert.False(CType(Group(4), CheckBox).Checked)
    End Sub

    <Fact>
    Public Sub Pad_Pesq_Fills_The_Unit_Situation_Groups_That_The_Plot_Criteria_Filter_On()
        ' The same steps run for both unit kinds, with the table and box names built from the
        ' kind.
        For Each Unit As String In {"transformador", "seccionador"}
            Db.Exec("REPLACE INTO `falcon`.`situacao_un_" & Unit & "` (`id`, `sigla`, `descricao`) VALUES (1, 'LIG', 'Ligado')")
            Db.Exec("REPLACE INTO `falcon`.`un_" & Unit & "` (`id`, `id_situacao_un_" & Unit & "`) VALUES (904, 1)")
            Dim Group() As Control = {New TextBox With {.Name = "txt_id_situacao_un_" & Unit, .Text = "1"}, New TextBox With {.Name = "txt_sg_situacao_un_" & Unit}, New TextBox With {.Name = "txt_ds_situacao_un_" & Unit}}
            ' Leaving the id box fills sigla and description from situation row 1.
            Ui.Run_Answering(Sub() Clas_Pad_Pesq.Id_Sub_Tabelas_LostFocus(Group(0), 0, Group))
            Assert.Equal("1|LIG|Ligado", Group(0).Text & "|" & Group(1).Text & "|" & Group(2).Text)
        Next
        ' Each plot criterion is appended after AND to a count over the unit's view; a count of 1
        ' shows that unit 904, with its situation, meets the criterion.
        Assert.Equal("1", Str("SELECT COUNT(*) FROM `falcon`.`vw_un_transformador` WHERE `id` = 904 AND " & Mod_Business_Rules.Get_Criterion_Plot_Unity_Transformer_Turn_OnOff()))
        Assert.Equal("1", Str("SELECT COUNT(*) FROM `falcon`.`vw_un_seccionador` WHERE `id` = 904 AND " & Mod_Business_Rules.Get_Criterion_Plot_Unity_Diconnector_Turn_On()))
        Db.Exec("DELETE FROM `falcon`.`un_transformador` WHERE `id` = 904")
        Db.Exec("DELETE FROM `falcon`.`un_seccionador` WHERE `id` = 904")
    End Sub

    ' ---------------- DDA and MCPSE code tables ----------------

    <Fact>
    Public Sub Dda_And_Mcpse_Lookups_Fill_Id_Aneel_Code_And_Description()
        ' Rows are deleted before they are inserted so the fixed ids can be reused across runs.
        Db.Exec("DELETE FROM `dda`.`tuni` WHERE `id` IN (61, 62)")
        Db.Exec("INSERT INTO `dda`.`tuni` (`id`, `id_aneel`, `descricao`) VALUES (61, 'UN1', 'Unidade 1'), (62, 'UN2', 'Unidade 2')")
        Db.Exec("DELETE FROM `dda`.`tten` WHERE `id` = 71")
        Db.Exec("INSERT INTO `dda`.`tten` (`id`, `id_aneel`, `descricao`, `valor`) VALUES (71, '13', '13,8 kV', 13.8)")
        Db.Exec("DELETE FROM `mcpse`.`tuc` WHERE `id` IN (81, 82, 84)")
        Db.Exec("INSERT INTO `mcpse`.`tuc` (`id`, `id_aneel`, `descricao`) VALUES (81, '105', 'Chave'), (82, '110', 'Condutor'), (84, '120', 'Poste')")
        ' The DDA group has four boxes and only the first is named; index 3 receives the valor
        ' column in the Geral lookup below.
        Dim Dda() As Control = {New TextBox With {.Name = "txt_IdTuni"}, New TextBox, New TextBox, New TextBox}
        Dim Mcpse() As Control = {New TextBox With {.Name = "txt_IdTuc"}, New TextBox, New TextBox}

        ' The table name is taken from the last part of the button name and returned in
        ' backquotes: btn_Reg_Prox_Tuni gives `tuni`.
        Assert.Equal("`tuni`", Clas_Dda.Get_Table_Name(New Button With {.Name = "btn_Reg_Prox_Tuni"}))
        Ui.Run_Answering(Sub() Clas_Dda.Localizar_Tabelas(61, "`tuni`", Dda))
        Assert.Equal("61|UN1|Unidade 1", Dda(0).Text & "|" & Dda(1).Text & "|" & Dda(2).Text)
        ' Prox steps from 61 to the next row, 62.
        Ui.Run_Answering(Sub() Clas_Dda.btn_Reg_Navega_Sub_Tabelas_Click(New Button With {.Name = "btn_Reg_Prox_Tuni"}, Dda))
        Assert.Equal("62|UN2", Dda(0).Text & "|" & Dda(1).Text)
        ' The extra arguments select the Geral lookup in the dda schema, which fills the fourth
        ' box with valor 13.8.
        Ui.Run_Answering(Sub() Clas_Dda.Localizar_Tabela_Padrao_1(71, "`tten`", Dda, "Geral", "dda"))
        Assert.Equal(13.8, CDbl(Dda(3).Text))

        ' A Localiza button works the same way: btn_Localiza_Tuc gives `tuc`.
        Assert.Equal("`tuc`", Clas_Mcpse.Get_Table_Name(New Button With {.Name = "btn_Localiza_Tuc"}))
        Mcpse(0).Text = "82"
        Ui.Run_Answering(Sub() Clas_Mcpse.Id_Sub_Tabelas_LostFocus(Mcpse(0), 0, Mcpse))
        Assert.Equal("82|110|Condutor", Mcpse(0).Text & "|" & Mcpse(1).Text & "|" & Mcpse(2).Text)
        Db.Exec("DELETE FROM `mcpse`.`ti` WHERE `id` = 83")
        Db.Exec("INSERT INTO `mcpse`.`ti` (`id`, `id_aneel`, `descricao`) VALUES (83, '15', 'Transformador')")
        ' A second MCPSE table, ti, is looked up through the same method from the txt_IdTi box.
        Dim Ti() As Control = {New TextBox With {.Name = "txt_IdTi", .Text = "83"}, New TextBox, New TextBox}
        Ui.Run_Answering(Sub() Clas_Mcpse.Id_Sub_Tabelas_LostFocus(Ti(0), 0, Ti))
        Assert.Equal("83|15|Transformador", Ti(0).Text & "|" & Ti(1).Text & "|" & Ti(2).Text)
        ' Ant steps back from 82 to 81.
        Ui.Run_Answering(Sub() Clas_Mcpse.btn_Reg_Navega_Sub_Tabelas_Click(New Button With {.Name = "btn_Reg_Ant_Tuc"}, Mcpse))
        Assert.Equal("81|105|Chave", Mcpse(0).Text & "|" & Mcpse(1).Text & "|" & Mcpse(2).Text)
        ' The extra criterion is added to the step query: from 81, the next row with id_aneel 120
        ' is 84, so 82 is skipped.
        Ui.Run_Answering(Sub() Clas_Mcpse.btn_Reg_Navega_Sub_Tabelas_Click(New Button With {.Name = "btn_Reg_Prox_Tuc"}, Mcpse, " AND `id_aneel` = '120'"))
        Assert.Equal("84|120", Mcpse(0).Text & "|" & Mcpse(1).Text)
        ' An id with no row reports an invalid record and resets the group to 0 and empty texts;
        ' the DDA lookup below clears the same way.
        Ui.Run_Answering(Sub() Clas_Mcpse.Localizar_Tabelas(999, "`tuc`", Mcpse))
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Registro inválido"))
        Assert.Equal("0||", Mcpse(0).Text & "|" & Mcpse(1).Text & "|" & Mcpse(2).Text)
        Ui.Run_Answering(Sub() Clas_Dda.Localizar_Tabelas(999, "`tuni`", Dda))
        Assert.Equal("0||", Dda(0).Text & "|" & Dda(1).Text & "|" & Dda(2).Text)
    End Sub

    ' ---------------- Required fields and decimal formats ----------------

    <Fact>
    Public Sub Fields_Required_Lists_The_Empty_Required_Boxes_And_Accepts_No_Boxes()
        Dim F As Form = Regiao_Form()
        Box(F, "Txt_Id").Text = "0"
        ' Sigla holds 000 and still counts as empty: the expected message lists both Sigla and
        ' Descrição, while Txt_Id holding 0 is not listed.
        Box(F, "Txt_Sigla").Text = "000"
        Dim Required() As Control = Clas_Objetos.Get_Fields_Control(F, "regiao", Mod_Search_Setting.SS_Required)
        ' The message starts with a marker line and a blank line, then gives one field label per
        ' line.
        Assert.Equal(" * Os campos abaixo são obrigatórios: " & vbNewLine & vbNewLine & "Sigla" & vbNewLine & "Descrição",
                     Clas_Objetos.Fields_Required(Required, "regiao"))
        ' t_reg_poste has no required fields in its settings, so the lookup returns Nothing;
        ' Fields_Required accepts Nothing and returns an empty string.
        Assert.Null(Clas_Objetos.Get_Fields_Control(F, "t_reg_poste", Mod_Search_Setting.SS_Required))
        Assert.Equal("", Clas_Objetos.Fields_Required(Nothing, "t_reg_poste"))
    End Sub

    <Fact>
    Public Sub Set_Format_Field_Decimal_Puts_Precision_And_Scale_In_The_Tag()
        Dim F As Form = Poste_Form()
        ' Given a form and a table, the precision and scale of each decimal column go into the Tag
        ' of the matching box: altura, DECIMAL(10,2), gives "10;2".
        Clas_Objetos.Set_Format_Field_Decimal(F, "t_reg_poste_del")
        Assert.Equal("10;2", CStr(Box(F, "Txt_Altura").Tag))
        Dim Single_Box As New TextBox With {.Name = "Txt_Altura"}
        ' The single-control form takes the column name directly; CObj passes the box as Object.
        Clas_Objetos.Set_Format_Field_Decimal(CObj(Single_Box), "t_reg_poste_del", "altura")
        Assert.Equal("10;2", CStr(Single_Box.Tag))
    End Sub

End Class
