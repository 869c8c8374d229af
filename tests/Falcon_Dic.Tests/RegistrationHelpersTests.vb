''' <summary>
''' Registration helpers: copying a lookup row into the tables that reference it,
''' toolbar and status bar rules, the address (CEP) cascade, the audit history window, patrimony
''' codes and the criterion of a dependent table.
''' </summary>
Public Class RegistrationHelpersTests

    Public Sub New()
        Db.Open()
    End Sub

    ''' <summary>A form holding a text box for each name, with its text (name=text).</summary>
    Friend Shared Function Form_With(ByVal Name As String, ParamArray Boxes() As String) As Form
        ' Boxes go into a panel named pnl_Dados, not straight onto the form. The text is only the
        ' part between the first and second '=', so a text holding '=' is cut there, and a bare
        ' name gets empty text.
        Dim Owner As New Form With {.Name = Name}
        Dim Panel As New Panel With {.Name = "pnl_Dados"}
        Owner.Controls.Add(Panel)
        For Each Box As String In Boxes
            Dim Parts() As String = Box.Split("="c)
            Panel.Controls.Add(New TextBox With {.Name = Parts(0), .Text = If(Parts.Length > 1, Parts(1), "")})
        Next
        Return Owner
    End Function

#Region "Copy a lookup row into the tables that reference it"

    Private Sub Make_Lookup_Tables()
        ' Referencing tables are dropped before the ones they point at, so foreign keys do not
        ' block the drops.
        Db.Exec("DROP TABLE IF EXISTS `falcon`.`t_copy_viagem`, `falcon`.`t_copy_item`, `falcon`.`t_copy_a_chave`")
        Db.Exec("DROP TABLE IF EXISTS `falcon`.`t_copy_cidade`, `falcon`.`t_copy_tipo`")
        ' The tests expect the copy columns of a referencing table to be named id_, sg_, ds_, in_
        ' or vl_ plus the lookup table name. They are filled from id, sigla, descricao, instalacao
        ' and valor.
        Db.Exec("CREATE TABLE `falcon`.`t_copy_tipo` (`id` INT PRIMARY KEY, `sigla` VARCHAR(10), `descricao` VARCHAR(60), `instalacao` VARCHAR(20), `valor` DOUBLE)")
        Db.Exec("CREATE TABLE `falcon`.`t_copy_item` (`id` INT PRIMARY KEY, `id_t_copy_tipo` INT NULL, `sg_t_copy_tipo` VARCHAR(10), `ds_t_copy_tipo` VARCHAR(60), " &
                "`in_t_copy_tipo` VARCHAR(20), `vl_t_copy_tipo` DOUBLE, FOREIGN KEY (`id_t_copy_tipo`) REFERENCES `t_copy_tipo` (`id`))")
        Db.Exec("CREATE TABLE `falcon`.`t_copy_cidade` (`id` INT PRIMARY KEY, `sigla` VARCHAR(10), `descricao` VARCHAR(60))")
        Db.Exec("CREATE TABLE `falcon`.`t_copy_viagem` (`id` INT PRIMARY KEY, " &
                "`id_t_copy_cidade_origem` INT NULL, `sg_t_copy_cidade_origem` VARCHAR(10), `ds_t_copy_cidade_origem` VARCHAR(60), " &
                "`id_t_copy_cidade_destino` INT NULL, `sg_t_copy_cidade_destino` VARCHAR(10), `ds_t_copy_cidade_destino` VARCHAR(60), `ctrl_upd` TINYINT NOT NULL DEFAULT 0, " &
                "FOREIGN KEY (`id_t_copy_cidade_origem`) REFERENCES `t_copy_cidade` (`id`), FOREIGN KEY (`id_t_copy_cidade_destino`) REFERENCES `t_copy_cidade` (`id`))")
        Db.Exec("INSERT INTO `falcon`.`t_copy_tipo` VALUES (1, 'PAS', 'Passeio', 'I-1', 1.5), (2, 'CRG', 'Carga d''água', '', 7.25)")
        ' Item 10 references type 2 but holds stale copies 'x', 'velho', 'I-9' and 0. Item 11
        ' references type 1 and already matches it.
        Db.Exec("INSERT INTO `falcon`.`t_copy_item` VALUES (10, 2, 'x', 'velho', 'I-9', 0), (11, 1, 'PAS', 'Passeio', 'I-1', 1.5)")
        Db.Exec("INSERT INTO `falcon`.`t_copy_cidade` VALUES (1, 'POA', 'Porto Alegre'), (2, 'CXS', 'Caxias do Sul')")
        ' Trip 20's destination copies are '?', so the update from city 2 can be seen.
        Db.Exec("INSERT INTO `falcon`.`t_copy_viagem` VALUES (20, 1, 'POA', 'Porto Alegre', 2, '?', '?', 0)")
        ' Both initializers run after the tables exist, so the new foreign keys are known.
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Mod_Structure_Table.Init_Thread_Table_Referenced()
    End Sub

    <Fact>
    Public Sub De_Para_Sub_Tabelas_Copies_The_Lookup_Row_Into_Rows_That_Reference_It()
        Make_Lookup_Tables()
        ' A referencing table with no copy columns is skipped, not an error that stops the loop.
        Db.Exec("CREATE TABLE `falcon`.`t_copy_a_chave` (`id` INT PRIMARY KEY, `id_t_copy_tipo` INT NULL, FOREIGN KEY (`id_t_copy_tipo`) REFERENCES `t_copy_tipo` (`id`))")
        ' Arguments: source schema, referencing schema, lookup table t_copy_tipo and lookup id 2.
        Mod_Principal.De_Para_Sub_Tabelas("falcon", "falcon", "t_copy_tipo", 2)
        Dim Row As String = CStr(Db.Scalar("SELECT CONCAT_WS('|', `sg_t_copy_tipo`, `ds_t_copy_tipo`, `in_t_copy_tipo`, `vl_t_copy_tipo`) FROM `falcon`.`t_copy_item` WHERE `id` = 10"))
        ' A blank lookup text (instalacao) leaves the copy as it was; valor is always copied.
        Assert.Equal("CRG|Carga d'água|I-9|7.25", Row)
        ' Item 11 references type 1, not type 2, so it must stay 'PAS'.
        Assert.Equal("PAS", CStr(Db.Scalar("SELECT `sg_t_copy_tipo` FROM `falcon`.`t_copy_item` WHERE `id` = 11")))
        ' A copy column too short for the code makes the UPDATE fail, and the failure is shown.
        Db.Exec("ALTER TABLE `falcon`.`t_copy_a_chave` ADD `sg_t_copy_tipo` VARCHAR(2)")
        ' Row 30 references type 2, and its two-character copy column cannot hold 'CRG'.
        Db.Exec("INSERT INTO `falcon`.`t_copy_a_chave` VALUES (30, 2, NULL)")
        Ui.Run_Answering(Sub() Mod_Principal.De_Para_Sub_Tabelas("falcon", "falcon", "t_copy_tipo", 2))
        ' At least one report containing 'Erro' is expected.
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Erro"))
    End Sub

    <Fact>
    Public Sub Update_Registry_Dependecy_Copies_Each_Reference_From_Its_Own_Row_Through_An_Event()
        Make_Lookup_Tables()
        ' City 2 is renamed after trip 20 already copied its old texts.
        Db.Exec("UPDATE `falcon`.`t_copy_cidade` SET `sigla` = 'CXA', `descricao` = 'Caxias' WHERE `id` = 2")
        ' Returns True at once; the destination copies change only later.
        Assert.True(Mod_Query.Update_Registry_Dependecy("t_copy_cidade", 2, ""))
        ' The copy runs as a one-time event two seconds later.
        Assert.Equal("CXA|Caxias", Wait_For("SELECT CONCAT_WS('|', `sg_t_copy_cidade_destino`, `ds_t_copy_cidade_destino`) FROM `falcon`.`t_copy_viagem` WHERE `id` = 20", "CXA|Caxias"))
        Threading.Thread.Sleep(500)
        ' The origin copies belong to city 1, not to the updated city 2.
        Assert.Equal("POA|Porto Alegre|0", CStr(Db.Scalar("SELECT CONCAT_WS('|', `sg_t_copy_cidade_origem`, `ds_t_copy_cidade_origem`, `ctrl_upd`) FROM `falcon`.`t_copy_viagem` WHERE `id` = 20")))
    End Sub

#End Region

#Region "Toolbar and status bar"

    Private Shared Function Toolbar(ByVal Owner As Form) As ToolStrip
        ' Buttons sit at fixed indexes: 0 New, 1 Save, 2 Delete, 3 Search and 4 Close, then
        ' separator2 at 5. The tests address them by these indexes.
        Dim Bar As New ToolStrip With {.Name = "Ts_Barra"}
        For Each Caption As String In {"&Novo", "&Salvar", "&Excluir", "&Localizar", "&Fechar"}
            Bar.Items.Add(New ToolStripButton(Caption))
        Next
        Bar.Items.Add(New ToolStripSeparator With {.Name = "separator2"})
        Owner.Controls.Add(Bar)
        Return Bar
    End Function

    Private Shared Function Button(ByVal Bar As ToolStrip, ByVal Index As Integer) As ToolStripButton
        Return CType(Bar.Items(Index), ToolStripButton)
    End Function

    <Fact>
    Public Sub Rule_Button_Registration_Default_Toggles_New_And_Cancel_With_Matching_Tooltip()
        ' New, save and search are allowed and delete is denied, which the Delete expectation
        ' below depends on.
        Clas_Main.Usuario.Rule_New = True : Clas_Main.Usuario.Rule_Save = True
        Clas_Main.Usuario.Rule_Search = True : Clas_Main.Usuario.Rule_Delete = False
        Dim Owner As Form = Form_With("Frm_Regiao", "Txt_Id=15", "Txt_Ds_Regiao=Sul")
        ' Chk_Ativo is on the form itself, outside pnl_Dados. Controls.Find with True still finds
        ' it.
        Owner.Controls.Add(New CheckBox With {.Name = "Chk_Ativo"})
        Dim Bar As ToolStrip = Toolbar(Owner)

        ' Expected after New: id '0', other boxes blank and the active box checked. The first
        ' button turns into Cancel with its tooltip, and Save is enabled. Search and Close are
        ' disabled, and Delete is hidden because it is denied.
        Clas_Objetos.Rule_Button_Registration_Default(Owner, Bar, "&Novo")
        Assert.Equal("0", Text_Of(Owner, "Txt_Id"))
        Assert.Equal("", Text_Of(Owner, "Txt_Ds_Regiao"))
        Assert.True(CType(Owner.Controls.Find("Chk_Ativo", True)(0), CheckBox).Checked)
        Assert.Equal("&Cancelar", Button(Bar, 0).Text)
        Assert.Equal("Cancelar (Alt + C ou ESC)", Button(Bar, 0).ToolTipText)
        Assert.True(Button(Bar, 1).Enabled)
        Assert.False(Button(Bar, 3).Enabled)
        Assert.False(Button(Bar, 4).Enabled)
        Assert.False(Button(Bar, 2).Available)

        ' The lowercase 'cancelar' is accepted and restores New, its tooltip, a disabled Save and
        ' an enabled Search.
        Clas_Objetos.Rule_Button_Registration_Default(Owner, Bar, "cancelar")
        Assert.Equal("&Novo", Button(Bar, 0).Text)
        Assert.Equal("Novo (Alt + N ou F2)", Button(Bar, 0).ToolTipText)
        Assert.False(Button(Bar, 1).Enabled)
        Assert.True(Button(Bar, 3).Enabled)
        ' A fresh user object replaces the one whose permission flags were set above, so those
        ' flags remain only on the discarded object.
        Clas_Main.Usuario = New Clas_Main.Clas_Usuario With {.Id = 7, .Name = "Tester O'Neil", .Identify = "tester"}
    End Sub

    <Fact>
    Public Sub Rule_Button_Registration_Default_After_Save_Or_Search_Enables_By_Stored_Id()
        Dim Owner As Form = Form_With("Frm_Regiao", "Txt_Id=0")
        Dim Bar As ToolStrip = Toolbar(Owner)
        Button(Bar, 0).Text = "&Cancelar"
        ' After save with stored id 0, New returns, and Save and Delete are disabled.
        Clas_Objetos.Rule_Button_Registration_Default(Owner, Bar, "salvar")
        Assert.Equal("&Novo", Button(Bar, 0).Text)
        Assert.False(Button(Bar, 1).Enabled)
        Assert.False(Button(Bar, 2).Enabled)
        CType(Owner.Controls.Find("Txt_Id", True)(0), TextBox).Text = "8"
        ' With stored id 8, search enables Save and Delete.
        Clas_Objetos.Rule_Button_Registration_Default(Owner, Bar, "localizar")
        Assert.True(Button(Bar, 1).Enabled)
        Assert.True(Button(Bar, 2).Enabled)
    End Sub

    <Fact>
    Public Sub Regras_Botoes_Cadastro_Padrao_Starts_And_Cancels_A_New_Record()
        Dim Owner As Form = Form_With("Frm_Regiao", "Txt_Id=4", "Txt_Ds_Regiao=Norte")
        Dim Bar As ToolStrip = Toolbar(Owner)
        Dim Id As TextBox = CType(Owner.Controls.Find("Txt_Id", True)(0), TextBox)
        ' The same 'Novo' action toggles. While the first button reads '&Novo' it starts a record:
        ' id '0', boxes cleared, id box disabled. While it reads '&Cancelar' it cancels.
        Mod_Principal.Regras_Botoes_Cadastro_Padrao(Owner, "Novo", Button(Bar, 0), Button(Bar, 1), Button(Bar, 2), Button(Bar, 3), Button(Bar, 4), Id)
        Assert.Equal("0", Id.Text)
        Assert.Equal("", Text_Of(Owner, "Txt_Ds_Regiao"))
        Assert.Equal("&Cancelar", Button(Bar, 0).Text)
        Assert.True(Button(Bar, 1).Enabled)
        Assert.False(Button(Bar, 3).Enabled)
        Assert.False(Id.Enabled)
        Mod_Principal.Regras_Botoes_Cadastro_Padrao(Owner, "Novo", Button(Bar, 0), Button(Bar, 1), Button(Bar, 2), Button(Bar, 3), Button(Bar, 4), Id)
        Assert.Equal("&Novo", Button(Bar, 0).Text)
        Assert.False(Button(Bar, 1).Enabled)
        Assert.True(Id.Enabled)
    End Sub

    <Fact>
    Public Sub Rule_Inicialize_Tools_Bars_Keeps_Only_The_New_Record_Buttons_Or_Shows_For_A_Blank_Owner()
        Using Owner As New Form With {.ShowInTaskbar = False}
        Dim Bar As ToolStrip = Toolbar(Owner)
        ' The form is shown before the rules run, and the expected visibility of the items is then
        ' checked through Available.
        Owner.Show()
        Clas_Objetos.Rule_Inicialize_Tools_Bars_Set_New(Bar)
        ' Expected: New, Save and Close are available; Delete, Search and separator2 are hidden.
        Assert.Equal({True, True, False, False, True, False}, Bar.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Available).ToArray())
        Button(Bar, 1).Enabled = False
        ' With a blank criterion all five buttons come back and Save is re-enabled, even though it
        ' was disabled just above.
        Clas_Objetos.Rule_Inicialize_Tools_Bars_Criterion_Onwer(Bar, "")
        Assert.Equal({True, True, True, True, True}, Bar.Items.Cast(Of ToolStripItem)().Take(5).Select(Function(i) i.Available).ToArray())
        Assert.True(Button(Bar, 1).Enabled)
        Assert.True(Bar.Items(5).Available)
        End Using
    End Sub

    <Fact>
    Public Sub Set_StatusBars_ToolStripStatusLabel_Writes_Registration_Date_And_Last_User()
        ' The table is kept between runs and emptied, so both rows below are the only ones.
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`t_status_bar` (`id` INT PRIMARY KEY, `dt_cadastro` DATETIME NULL, `ds_usuario` VARCHAR(60) NULL)")
        Db.Exec("DELETE FROM `falcon`.`t_status_bar`")
        Db.Exec("INSERT INTO `falcon`.`t_status_bar` VALUES (1, '2024-03-09 10:20:00', 'Maria'), (2, NULL, NULL)")
        Dim Owner As New Form
        Dim Status As New StatusStrip With {.Name = "Sts_Barra_Situacao"}
        Status.Items.Add(New ToolStripStatusLabel With {.Name = "Tssl_Data_Cadastro"})
        Status.Items.Add(New ToolStripStatusLabel With {.Name = "Tssl_Usuario_Data"})
        Owner.Controls.Add(Status)
        Dim Rs As New ADODB.Recordset
        Assert.True(Clas_MySQL.Query_Consult("SELECT * FROM `falcon`.`t_status_bar` ORDER BY `id`", Rs))
        ' Reads the row the recordset is on: id 1 first.
        Clas_Objetos.Set_StatusBars_ToolStripStatusLabel(Owner, Rs)
        ' The registration date is shown as dd/MM/yyyy after the label 'Cadastrado em: '.
        Assert.Equal("Cadastrado em: 09/03/2024", Status.Items(0).Text)
        Assert.Equal("Último movimento: Maria", Status.Items(1).Text)
        Rs.MoveNext()
        Clas_Objetos.Set_StatusBars_ToolStripStatusLabel(Owner, Rs)
        ' Row 2 has NULL date and user. The date label then shows a default date instead of
        ' failing.
        Assert.Equal("Cadastrado em: 01/01/1900", Status.Items(0).Text)
    End Sub

#End Region

#Region "Address cascade"

    Private Shared Function Address_Form() As Form
        ' The seeded state is UF 43, city 12, district 0, neighbourhood 'abc' (not a number) and
        ' street 9. Each level below UF gets locate, first, previous, next, last and register
        ' buttons.
        Dim Owner As Form = Form_With("Frm_Ponto_Notavel",
                                      "Txt_Id_Cep_Uf=43", "Txt_Sg_Cep_Uf", "Txt_Ds_Cep_Uf=Rio Grande do Sul",
                                      "Txt_Id_Cep_Cidade=12", "Txt_Ds_Cep_Cidade=Cidade", "Txt_Id_Cep_Distrito=0", "Txt_Ds_Cep_Distrito=Distrito",
                                      "Txt_Id_Cep_Bairro=abc", "Txt_Ds_Cep_Bairro=Bairro", "Txt_Id_Cep_Logradouro=9", "Txt_Ds_Cep_Logradouro=Rua")
        For Each Level As String In {"Cidade", "Distrito", "Bairro", "Logradouro"}
            For Each Kind As String In {"Btn_Localiza_Cep_", "Btn_Reg_Pri_Cep_", "Btn_Reg_Ant_Cep_", "Btn_Reg_Prox_Cep_", "Btn_Reg_Ult_Cep_", "Btn_Cadastro_Cep_"}
                Owner.Controls(0).Controls.Add(New Button With {.Name = Kind & Level})
            Next
        Next
        Return Owner
    End Function

    <Fact>
    Public Sub Copy_Address_Notable_Point_Fills_The_Address_Boxes_From_The_Point()
        Db.Exec("DELETE FROM `falcon`.`ponto_notavel` WHERE `id` = 9001")
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel` (`id`, `id_uf`, `sg_uf`, `ds_uf`, `id_cidade`, `ds_cidade`, `id_distrito`, `ds_distrito`, `id_bairro`, `ds_bairro`, `id_logradouro`, `ds_logradouro`) " &
                "VALUES (9001, 35, 'SP', 'São Paulo', 120, 'Campinas', 7, 'Sede', 55, 'Centro', 901, 'Rua Treze')")
        Dim Owner As Form = Address_Form()
        Dim Point As New TextBox With {.Name = "Txt_Id_Ponto_Notavel", .Text = "9001"}
        ' All eleven address boxes come from landmark 9001, including the UF sigla box, which
        ' starts empty.
        Mod_Query.Copy_Address_Notable_Point(Owner, Point)
        Assert.Equal("35|SP|São Paulo|120|Campinas|7|Sede|55|Centro|901|Rua Treze",
                     String.Join("|", {"Txt_Id_Cep_Uf", "Txt_Sg_Cep_Uf", "Txt_Ds_Cep_Uf", "Txt_Id_Cep_Cidade", "Txt_Ds_Cep_Cidade", "Txt_Id_Cep_Distrito", "Txt_Ds_Cep_Distrito",
                                        "Txt_Id_Cep_Bairro", "Txt_Ds_Cep_Bairro", "Txt_Id_Cep_Logradouro", "Txt_Ds_Cep_Logradouro"}.Select(Function(n) Text_Of(Owner, n))))
        ' A code that is no number leaves the form as it was and says so.
        Point.Text = "x"
        Ui.Run_Answering(Sub() Mod_Query.Copy_Address_Notable_Point(Owner, Point))
        Assert.Single(Ui.Messages)
        ' The UF box still holds 35 from the first copy.
        Assert.Equal("35", Text_Of(Owner, "Txt_Id_Cep_Uf"))
    End Sub

    <Fact>
    Public Sub Address_Levels_Clear_Below_And_Filter_By_The_Levels_Above()
        Dim Owner As Form = Address_Form()
        ' District 4 is now chosen, so it appears in the street criterion.
        CType(Owner.Controls.Find("Txt_Id_Cep_Distrito", True)(0), TextBox).Text = "4"
        ' Expected: each level is filtered by the ids of the levels above it, joined with AND. The
        ' street criterion has UF, city and district, with no neighbourhood term. UF has no level
        ' above it, so its criterion is empty.
        Assert.Equal("`id_uf` = 43 AND `id_cidade` = 12", Clas_Objetos.Get_Criterion_Query_Address(Owner, "Txt_Id_Cep_Distrito"))
        Assert.Equal("`id_uf` = 43 AND `id_cidade` = 12 AND `id_distrito` = 4", Clas_Objetos.Get_Criterion_Query_Address(Owner, "Txt_Id_Cep_Logradouro"))
        Assert.Equal("", Clas_Objetos.Get_Criterion_Query_Address(Owner, "Txt_Id_Cep_Uf"))
        ' Clearing from city keeps UF 43 and city 12, and resets district, neighbourhood and
        ' street to 0.
        Clas_Objetos.Set_Clear_Fields_Address(Owner, "Txt_Id_Cep_Cidade")
        Assert.Equal("43|12|0|0|0", String.Join("|", {"Uf", "Cidade", "Distrito", "Bairro", "Logradouro"}.Select(Function(n) Text_Of(Owner, "Txt_Id_Cep_" & n))))
    End Sub

    <Fact>
    Public Sub Set_Enable_Clear_Address_Works_On_A_Form_Without_Registration_Buttons()
        Dim Owner As Form = Address_Form()
        For Each Level As String In {"Cidade", "Distrito", "Bairro", "Logradouro"}
            Owner.Controls(0).Controls.RemoveByKey("Btn_Cadastro_Cep_" & Level)
        Next
        ' The registration buttons are gone, yet the call must not throw. District locate is
        ' enabled and the neighbourhood id is read-only.
        Clas_Objetos.Set_Enable_Clear_Address(Owner)
        Assert.True(Owner.Controls.Find("Btn_Localiza_Cep_Distrito", True)(0).Enabled)
        Assert.True(CType(Owner.Controls.Find("Txt_Id_Cep_Bairro", True)(0), TextBox).ReadOnly)
    End Sub

    <Fact>
    Public Sub Set_Enable_Clear_Address_Unlocks_Each_Level_Below_A_Chosen_One_And_Clears_Unchosen_Descriptions()
        Dim Owner As Form = Address_Form()
        ' UF 43 and city 12 count as chosen, so city and district are editable. District 0 is not
        ' chosen, so neighbourhood and street are locked and their buttons disabled.
        Clas_Objetos.Set_Enable_Clear_Address(Owner)
        Dim Id = Function(n As String) CType(Owner.Controls.Find("Txt_Id_Cep_" & n, True)(0), TextBox)
        Dim Btn = Function(n As String) Owner.Controls.Find(n, True)(0)
        Assert.False(Id("Cidade").ReadOnly)
        Assert.False(Id("Distrito").ReadOnly)
        Assert.True(Id("Bairro").ReadOnly)
        Assert.True(Id("Logradouro").ReadOnly)
        Assert.True(Btn("Btn_Localiza_Cep_Distrito").Enabled)
        Assert.False(Btn("Btn_Reg_Prox_Cep_Bairro").Enabled)
        Assert.False(Btn("Btn_Cadastro_Cep_Logradouro").Enabled)
        ' The district and neighbourhood descriptions are cleared because their ids, 0 and 'abc',
        ' are not chosen. 'Rua' stays with street 9.
        Assert.Equal("Rio Grande do Sul|Cidade|||Rua", String.Join("|", {"Uf", "Cidade", "Distrito", "Bairro", "Logradouro"}.Select(Function(n) Text_Of(Owner, "Txt_Ds_Cep_" & n))))
    End Sub

    <Fact>
    Public Sub Set_Fields_Distrito_Fills_The_District_Of_The_Chosen_State_And_City()
        ' The CEP schema is pointed at falcon_cep before Init_Thread_Cep_Structure reads it.
        Clas_Main.Integracao.BD_Cep_Nss = "falcon_cep"
        Db.Exec("DELETE FROM `falcon_cep`.`distrito` WHERE `id` IN (501, 502)")
        ' Both districts are in UF 43, but only 502 is in city 12.
        Db.Exec("INSERT INTO `falcon_cep`.`distrito` (`id`, `id_uf`, `id_cidade`, `descricao`) VALUES (501, 43, 11, 'Outro'), (502, 43, 12, 'Vila Seca')")
        Mod_Structure_Table.Init_Thread_Cep_Structure()
        Dim Owner As Form = Address_Form()
        Dim Fields As Control() = {Owner.Controls.Find("Txt_Id_Cep_Distrito", True)(0), Owner.Controls.Find("Txt_Ds_Cep_Distrito", True)(0)}
        Ui.Run_Answering(Sub() Clas_Objetos.Set_Fields_Distrito(Owner, Fields))
        Assert.Empty(Ui.Messages)
        ' UF 43 and city 12 pick district 502, although its box held 0 before.
        Assert.Equal("502|Vila Seca", Text_Of(Owner, "Txt_Id_Cep_Distrito") & "|" & Text_Of(Owner, "Txt_Ds_Cep_Distrito"))
    End Sub

#End Region

#Region "Audit history"

    <Fact>
    Public Sub Visualiza_Situacao_Auditoria_Shows_The_Audit_Rows_Of_The_Record()
        Clas_Main.Integracao.BD_Audit_Nss = "falcon_audit"
        Db.Exec("DELETE FROM `falcon_audit`.`auditoria` WHERE `table_name` = 'regiao' AND `id_registro` IN (5, 6)")
        Db.Exec("INSERT INTO `falcon_audit`.`auditoria` (`schema_name`, `table_name`, `id_registro`, `operacao`, `dt_operacao`, `id_usuario`, `ds_usuario`, `ds_alteracao`) VALUES " &
                "('falcon', 'regiao', 5, 'INSERT', '2024-01-02 08:00:00', 7, 'Tester', 'criado'), ('falcon', 'regiao', 5, 'UPDATE', '2024-01-03 09:00:00', 7, 'Tester', 'descricao'), " &
                "('falcon', 'regiao', 6, 'INSERT', '2024-01-02 08:00:00', 7, 'Tester', 'outro')")
        ' The form name is expected to lead to table 'regiao'.
        Dim Owner As New Form With {.Name = "frm_Cadastro_Regiao"}
        Dim Shown As Frm_Visualiza_Auditoria = Nothing
        Dim Operations As String = ""
        ' The second lambda receives the form that opens and reads its rows while it is open.
        Ui.Run_Answering(Sub() Clas_Pad_Pesq.Visualiza_Situacao_Auditoria(Owner, 5),
                         Sub(f)
                             Shown = TryCast(f, Frm_Visualiza_Auditoria)
                             If Shown IsNot Nothing Then Operations = String.Join(",", Shown.Audit_Rows.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("operacao"))))
                         End Sub)
        Assert.NotNull(Shown)
        Assert.Equal("regiao", Shown.Table_Name)
        ' Only record 5's rows, in the order INSERT then UPDATE; record 6's row is left out.
        Assert.Equal("INSERT,UPDATE", Operations)
    End Sub

#End Region

#Region "Criterion of a dependent table"

    <Fact>
    Public Sub Get_Criterion_Sub_Table_Dependecy_Restricts_To_The_Owner_Record()
        ' Seeds search columns for t_dep_foto and t_dep_troca; Finally removes them and reloads,
        ' so other tests do not see them.
        Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` LIKE 't_dep_%'")
        Db.Exec("INSERT INTO `falcon`.`search_setting` (`schema_name`, `table_name`, `column_name`, `order`) VALUES " &
                "('falcon', 't_dep_foto', 'id', 1), ('falcon', 't_dep_foto', 'id_poste', 2), ('falcon', 't_dep_foto', 'ds_poste', 3), " &
                "('falcon', 't_dep_troca', 'id_poste', 1), ('falcon', 't_dep_troca', 'id_poste_anterior', 2)")
        Mod_Search_Setting.Init_Search_Setting()
        Dim Owner As Form = Form_With("Frm_Poste", "Txt_Id=42")
        Try
            ' t_dep_troca ORs both of its id_ columns against the owner id 42. For t_dep_foto only
            ' id_poste is used, so the plain 'id' column and ds_poste are left out.
            Assert.Equal("(`id_poste` = 42 OR `id_poste_anterior` = 42)", Mod_Criterios.Get_Criterion_Sub_Table_Dependecy(Owner, "t_dep_troca"))
            Assert.Equal("(`id_poste` = 42)", Mod_Criterios.Get_Criterion_Sub_Table_Dependecy(Owner, "t_dep_foto"))
            ' With one column or none the owner's own key column is used.
            Assert.Equal("`id_poste` = 42", Mod_Criterios.Get_Criterion_Sub_Table_Dependecy(Owner, "t_dep_nada"))
            CType(Owner.Controls.Find("Txt_Id", True)(0), TextBox).Text = "novo"
            ' An id box that is not a number yields 0 in the criterion.
            Assert.Equal("`id_poste` = 0", Mod_Criterios.Get_Criterion_Sub_Table_Dependecy(Owner, "t_dep_nada"))
        Finally
            Db.Exec("DELETE FROM `falcon`.`search_setting` WHERE `table_name` LIKE 't_dep_%'")
            Mod_Search_Setting.Init_Search_Setting()
        End Try
    End Sub

#End Region

End Class
