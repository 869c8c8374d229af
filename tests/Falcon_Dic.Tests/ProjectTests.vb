''' <summary>
''' Projects and patrimony: project situations, copies of assets into project
''' tables, patrimony choice, unit headers and commercial service orders shown on a form.
''' </summary>
Public Class ProjectTests

    ''' <summary>
    ''' The tests read and write the live schemas, so each instance opens the connection first. The
    ''' link-center schema name is set to 'linkcenter' because the commercial order test seeds
    ''' `linkcenter`.`os` and expects the lookup to read it under that name.
    ''' </summary>
    Public Sub New()
        Db.Open()
        Clas_Main.Integracao.BD_LinkCenter = "linkcenter"
    End Sub

    ''' <summary>A form with one TextBox per name; Text of the box by name.</summary>
    ' ---- project situation history ----

    <Fact>
    Public Sub Situation_History_Is_Written_With_Its_Texts_And_Given_Or_Current_Date()
        ' Situation 2 is upserted so its sigla and description are known. The test expects the
        ' insert to copy both by id into the history rows, giving 'APR' and 'Aprovado'.
        Db.Exec("REPLACE INTO `falcon`.`situacao_projeto` (`id`, `sigla`, `descricao`) VALUES (2, 'APR', 'Aprovado')")
        ' Old history rows of project 8101 are removed from both history tables. This keeps the
        ' single-row scalar and the count of one below about this run only.
        Db.Exec("DELETE FROM `falcon`.`projeto_sit` WHERE `id_projeto` = 8101")
        Db.Exec("DELETE FROM `falcon`.`prj_sit` WHERE `id_prj` = 8101")
        ' With an explicit moment, dt_situacao is expected to equal it exactly. The observation
        ' holds an apostrophe, and the expectation reads it back unchanged.
        Mod_Query.Insert_Situation_Project(8101, 2, #2024-06-01 10:00:00#, "ok d'água")
        ' No date is given here, so the check below accepts any dt_situacao within the last
        ' minute, which means the current time is used.
        Mod_Query.Insert_Prj_Situation(8101, 2)
        ' Project 0 without a date must run without throwing. Nothing is asserted about the row it
        ' writes, and it cannot touch project 8101.
        Mod_Query.Insert_Situation_Project(0, 2)
        ' CONCAT_WS joins five columns with '|', so one string checks the copied sigla and
        ' description, the observation, the given moment and the current user's name together.
        Assert.Equal("APR|Aprovado|ok d'água|2024-06-01 10:00:00|Tester O'Neil", CStr(Db.Scalar("SELECT CONCAT_WS('|', `sg_situacao_projeto`, `ds_situacao_projeto`, `observacao`, `dt_situacao`, `ds_usuario`) FROM `falcon`.`projeto_sit` WHERE `id_projeto` = 8101")))
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`prj_sit` WHERE `id_prj` = 8101 AND `sg_situacao_projeto` = 'APR' AND `dt_situacao` > NOW() - INTERVAL 1 MINUTE")))
    End Sub

    ' ---- copy assets into project tables ----

    Private Shared Function Forms(ByVal Table_Name As String) As Clas_Forms.Call_Forms
        ' Builds the call context shared by the copy tests: project 8201 'P1', PAT 3 and movement
        ' type 1 'INS' for new items. The _X fields carry type 2 'RET', which the expectations
        ' show goes to old items. Table_Name picks the source table for the DMV copy and may be
        ' empty where it is not read.
        Return New Clas_Forms.Call_Forms With {.Id_Project = 8201, .Sg_Project = "P1", .Ds_Project = "Projeto 1", .Id_Pat = 3, .Ds_Pat = "X",
            .Id_Tipo_Prj_Movto_Item = 1, .Sg_Tipo_Prj_Movto_Item = "INS", .Ds_Tipo_Prj_Movto_Item = "Instalar",
            .Id_Tipo_Prj_Movto_Item_X = 2, .Sg_Tipo_Prj_Movto_Item_X = "RET", .Ds_Tipo_Prj_Movto_Item_X = "Retirar", .Table_Name = Table_Name}
    End Function

    ''' <summary>
    ''' Clears project 8201's pole copies, then upserts poles 8201 and 8202 and a poste_dlo row for
    ''' 8201 only. Init_Thread_Table_Structure runs after every table change, so it describes the
    ''' tables as they now stand.
    ''' </summary>
    Private Shared Sub New_Poles()
        Db.Exec("DELETE FROM `falcon`.`prj_poste` WHERE `id_prj` = 8201")
        Db.Exec("DELETE FROM `falcon`.`prj_poste_dlo` WHERE `id_prj` = 8201")
        Db.Exec("REPLACE INTO `falcon`.`poste` (`id`, `sigla`, `descricao`) VALUES (8201, 'P-1', 'Poste 1'), (8202, 'P-2', 'Poste 2')")
        Db.Exec("REPLACE INTO `falcon`.`poste_dlo` (`id`, `vl_altura`) VALUES (8201, 11.5)")
        Mod_Structure_Table.Init_Thread_Table_Structure()
    End Sub

    <Fact>
    Public Sub Insert_Prj_Tables_Dmv_Copies_New_And_Old_Records_With_Their_Movement_Types()
        New_Poles()
        ' The title is expected to list project id, sigla and description, then PAT id and
        ' description, then movement type 1 with its sigla and description. The _X type does not
        ' appear in it.
        Assert.Equal(" ( Projeto ID: 8201 - P1 - Projeto 1 / Patrimônio: 3 - X / Tipo: 1 - INS - Instalar ) ", Clas_Objetos.Get_Title_Project_In_Form(Forms("")))
        ' The first parameter is the new asset (8201) and the second the old one (8202). The table
        ' name is passed already backquoted.
        Ui.Run_Answering(Sub() Mod_Query.Insert_Prj_Tables_Dmv(New Clas_Dmv.Dmv_Parameters With {.Id_Table = 8201}, New Clas_Dmv.Dmv_Parameters With {.Id_Table = 8202}, Forms("`poste_dmv`")))
        Assert.Empty(Ui.Messages)
        ' Expected: 8201 stored with INS and 8202 with RET. Each row carries the pole's own sigla,
        ' the project description and the current user's name.
        Assert.Equal("8201 INS P-1 Tester O'Neil,8202 RET P-2 Tester O'Neil", CStr(Db.Scalar("SELECT GROUP_CONCAT(CONCAT_WS(' ', `id_poste`, `sg_tipo_prj_movto_item`, `sigla`, `ds_usuario`) ORDER BY `id_poste`) FROM `falcon`.`prj_poste` WHERE `id_prj` = 8201 AND `ds_prj` = 'Projeto 1'")))
        ' Only pole 8201 has a poste_dlo row, so only its height 11.5 reaches prj_poste_dlo. Pole
        ' 8202 adds nothing there.
        Assert.Equal("8201 11.5", CStr(Db.Scalar("SELECT GROUP_CONCAT(CONCAT_WS(' ', `id_poste`, `vl_altura`)) FROM `falcon`.`prj_poste_dlo` WHERE `id_prj` = 8201")))
    End Sub

    <Fact>
    Public Sub Insert_Prj_Tables_Dwg_Copies_The_Grid_Rows_By_Grid_Name()
        New_Poles()
        ' The grid name is expected to select the table and the movement. 'Poste' leads to id
        ' column id_poste, while 'Instalar' and 'Retirar' lead to INS and RET.
        Dim Installed As New DataGridView With {.Name = "Dwg_Poste_Instalar"}
        Dim Removed As New DataGridView With {.Name = "Dwg_Poste_Retirar"}
        Installed.Columns.Add("id_poste", "id")
        Removed.Columns.Add("id_poste", "id")
        Installed.Rows.Add("8201")
        ' The row 'x' is not a number. The expectation below holds only 8201 and 8202, so it must
        ' add no row and raise no report.
        Installed.Rows.Add("x")
        Removed.Rows.Add("8202")
        Ui.Run_Answering(Sub() Mod_Query.Insert_Prj_Tables_Dwg(Installed, Removed, Forms("")))
        Assert.Empty(Ui.Messages)
        Assert.Equal("8201 INS,8202 RET", CStr(Db.Scalar("SELECT GROUP_CONCAT(CONCAT_WS(' ', `id_poste`, `sg_tipo_prj_movto_item`) ORDER BY `id_poste`) FROM `falcon`.`prj_poste` WHERE `id_prj` = 8201")))
        ' A grid without the id column its name asks for is reported and stops the copy.
        Dim Cables As New DataGridView With {.Name = "Dwg_Cabo_Instalar"}
        Cables.Columns.Add("id_poste", "id")
        Cables.Rows.Add("8201")
        Ui.Run_Answering(Sub() Mod_Query.Insert_Prj_Tables_Dwg(Cables, Removed, Forms("")))
        ' Exactly one report is expected. Project 8201 still has only its two pole rows, so
        ' nothing came from the cable grid.
        Assert.Single(Ui.Messages)
        Assert.Equal(2L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`prj_poste` WHERE `id_prj` = 8201")))
        ' A row whose copy fails rolls back the caller's transaction and ends the copy: no later row is stored outside it.
        Db.Exec("DROP TABLE IF EXISTS `falcon`.`t_prj_row`, `falcon`.`prj_t_prj_row`")
        ' A source table plus its prj_ copy whose sigla column is only VARCHAR(2). Row 1's
        ' five-letter 'Longa' cannot fit there, so its insert fails. Row 2's 'Ok' would fit, which
        ' shows the copy stops rather than skipping the bad row.
        Db.Exec("CREATE TABLE `falcon`.`t_prj_row` (`id` INT PRIMARY KEY, `sigla` VARCHAR(20), `id_usuario` INT, `ds_usuario` VARCHAR(100))")
        Db.Exec("CREATE TABLE `falcon`.`prj_t_prj_row` (`id` INT AUTO_INCREMENT PRIMARY KEY, `id_prj` INT, `sg_prj` VARCHAR(20), `ds_prj` VARCHAR(100), `id_tipo_prj_movto_item` INT, `sg_tipo_prj_movto_item` VARCHAR(20), `ds_tipo_prj_movto_item` VARCHAR(100), `id_t_prj_row` INT, `sigla` VARCHAR(2), `id_usuario` INT, `ds_usuario` VARCHAR(100))")
        Db.Exec("INSERT INTO `falcon`.`t_prj_row` (`id`, `sigla`) VALUES (1, 'Longa'), (2, 'Ok')")
        ' Reinitialized so the structure includes the two tables just created.
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Dim Rows As New DataGridView With {.Name = "Dwg_T_Prj_Row_Instalar"}
        Rows.Columns.Add("id_t_prj_row", "id")
        Rows.Rows.Add("1")
        Rows.Rows.Add("2")
        Db.Exec("START TRANSACTION")
        Ui.Run_Answering(Sub() Mod_Query.Insert_Prj_Tables_Dwg(Rows, New DataGridView With {.Name = "Dwg_T_Prj_Row_Retirar"}, Forms("")))
        Db.Exec("COMMIT")
        ' One report and zero rows after COMMIT. Neither row 1 nor the fitting row 2 remains,
        ' because the rollback ended the open transaction and the copy went no further.
        Assert.Single(Ui.Messages)
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`prj_t_prj_row`")))
    End Sub

    ''' <summary>Runs a copy of an asset into a project, with movement type 1 and Vida order 8211 in place and the Vida tables named by the settings.</summary>
    Private Shared Sub Copy_Into_Project(ByVal Copy As Action)
        ' Movement type 1 is upserted so 'INS' and 'Instalar' can be copied into project rows.
        ' Order 8211's doubled quote is read back by the expectations as "Ordem d'obra".
        Db.Exec("REPLACE INTO `falcon`.`tipo_prj_movto_item` (`id`, `sigla`, `descricao`) VALUES (1, 'INS', 'Instalar')")
        Db.Exec("REPLACE INTO `vida`.`ordem` (`id_ordem`, `descricao`) VALUES (8211, 'Ordem d''obra')")
        ' Both initializers run after the seed rows, so they see type 1 and order 8211.
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Clas_Config.Initialize_Integration_Tables()
        ' The current Vida schema name is kept and restored in Finally. Pointing it at 'vida' for
        ' one copy therefore does not carry into other tests, even when the copy throws.
        Dim Vida As String = Clas_Main.Integracao.BD_Vida
        Try
            Clas_Main.Integracao.BD_Vida = "vida"
            Ui.Run_Answering(Copy)
        Finally
            Clas_Main.Integracao.BD_Vida = Vida
        End Try
    End Sub

    <Fact>
    Public Sub Insert_Prj_Point_Notable_Copies_The_Landmark_Once_While_Its_Copy_Is_Active()
        ' Copies of landmarks 8211 and 8219 are removed first, so the rule that allows only one
        ' active copy starts from a clean state.
        Db.Exec("DELETE FROM `falcon`.`prj_ponto_notavel` WHERE `id_ponto_notavel` IN (8211, 8219)")
        Db.Exec("REPLACE INTO `falcon`.`ponto_notavel` (`id`, `sigla`, `descricao`, `ds_regiao`, `apelido`, `id_usuario`, `ds_usuario`, `dt_cadastro`) VALUES (8211, 'PN-1', 'Ponto 1', 'Norte', 'Esquina', 1, 'Outro', '2020-01-01')")
        ' Arguments: landmark 8211, project 8202, movement type 1 and Vida order 8211.
        Copy_Into_Project(Sub() Mod_Query.Insert_Prj_Point_Notable(8211, 8202, 1, 8211))
        Assert.Empty(Ui.Messages)
        ' Expected: the source sigla, region and nickname, ativo 1, the order id and description,
        ' and the current user in place of the source's 'Outro'. The final field is 1 only if
        ' dt_cadastro is within the last minute, so the source's registration date is not kept.
        Assert.Equal("8202 INS Instalar 8211 PN-1 Norte Esquina 1 8211 Ordem d'obra Tester O'Neil 1", CStr(Db.Scalar("SELECT CONCAT_WS(' ', `id_prj`, `sg_tipo_prj_movto_item`, `ds_tipo_prj_movto_item`, `id_ponto_notavel`, `sigla`, `ds_regiao`, `apelido`, `ativo`, `id_ordem_bd_vida`, `ds_ordem_bd_vida`, `ds_usuario`, `dt_cadastro` > NOW() - INTERVAL 1 MINUTE) FROM `falcon`.`prj_ponto_notavel` WHERE `id_ponto_notavel` = 8211")))
        ' An active copy in any project refuses the landmark with a message; an inactive one does not.
        Copy_Into_Project(Sub() Mod_Query.Insert_Prj_Point_Notable(8211, 8203, 1, 0))
        Assert.Contains("ponto notável já foi inserido", Assert.Single(Ui.Messages))
        ' Setting ativo to 0 on the existing copy is what lets the same landmark go to project
        ' 8203 next.
        Db.Exec("UPDATE `falcon`.`prj_ponto_notavel` SET `ativo` = 0 WHERE `id_ponto_notavel` = 8211")
        Copy_Into_Project(Sub() Mod_Query.Insert_Prj_Point_Notable(8211, 8203, 1, 0))
        Assert.Empty(Ui.Messages)
        ' Two copies are now expected. Project 8202 carries the order description; project 8203
        ' has NULL because order 0 was passed.
        Assert.Equal("8202 Ordem d'obra|8203 NULL", CStr(Db.Scalar("SELECT GROUP_CONCAT(CONCAT(`id_prj`, ' ', IFNULL(`ds_ordem_bd_vida`, 'NULL')) ORDER BY `id_prj` SEPARATOR '|') FROM `falcon`.`prj_ponto_notavel` WHERE `id_ponto_notavel` = 8211")))
        ' A landmark that does not exist copies nothing and says nothing.
        Db.Exec("DELETE FROM `falcon`.`ponto_notavel` WHERE `id` = 8219")
        Copy_Into_Project(Sub() Mod_Query.Insert_Prj_Point_Notable(8219, 8202, 1, 0))
        Assert.Empty(Ui.Messages)
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`prj_ponto_notavel` WHERE `id_ponto_notavel` = 8219")))
    End Sub

    <Fact>
    Public Sub Insert_Prj_Un_Seccionador_Copies_The_Switching_Unit_Once_While_Its_Copy_Is_Active()
        Db.Exec("DELETE FROM `falcon`.`prj_un_seccionador` WHERE `id_un_seccionador` = 8212")
        Db.Exec("REPLACE INTO `falcon`.`un_seccionador` (`id`, `instalacao`, `descricao`, `ds_alimentador`, `id_ponto_notavel_1`, `posicao_2`, `ds_usuario`) VALUES (8212, 'CH-8212', 'Chave', 'AL1', 8211, 2, 'Outro')")
        ' Unit 8212 goes to project 8202 with order 8211. The expectation shows ativo 1, the
        ' landmark id and posicao_2 carried over, and the current user instead of 'Outro'.
        Copy_Into_Project(Sub() Mod_Query.Insert_Prj_Un_Seccionador(8212, 8202, 1, 8211))
        Assert.Empty(Ui.Messages)
        Assert.Equal("8202 INS 8212 CH-8212 AL1 1 8211 2 Ordem d'obra Tester O'Neil", CStr(Db.Scalar("SELECT CONCAT_WS(' ', `id_prj`, `sg_tipo_prj_movto_item`, `id_un_seccionador`, `instalacao`, `ds_alimentador`, `ativo`, `id_ponto_notavel_1`, `posicao_2`, `ds_ordem_bd_vida`, `ds_usuario`) FROM `falcon`.`prj_un_seccionador` WHERE `id_un_seccionador` = 8212")))
        ' A second project while the first copy is active. The expectations are one refusal and
        ' still a single copy row.
        Copy_Into_Project(Sub() Mod_Query.Insert_Prj_Un_Seccionador(8212, 8203, 1, 8211))
        Assert.Contains("unidade seccionador já foi inserido", Assert.Single(Ui.Messages))
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`prj_un_seccionador` WHERE `id_un_seccionador` = 8212")))
    End Sub

    ' ---- patrimony choice ----

    <Fact>
    Public Sub Patrimony_And_Its_Order_Details_Are_Chosen_By_Id_Period_Region_And_Model()
        ' PAT 8501 is active and 8502 is inactive; both cover the same fifteen-day window.
        Db.Exec("REPLACE INTO `falcon`.`pat` (`id`, `descricao`, `dt_inicio`, `dt_termino`, `ativo`) VALUES (8501, 'PAT março', '2024-03-01 00:00:00', '2024-03-15 23:59:59', 1), (8502, 'PAT inativo', '2024-03-01', '2024-03-15', 0)")
        Db.Exec("DELETE FROM `falcon`.`pat_det` WHERE `id_pat` = 8501")
        ' Two details of PAT 8501 for region 31, one per order model: ODD is detail 85011 and ODI
        ' is detail 85012.
        Db.Exec("INSERT INTO `falcon`.`pat_det` (`id`, `id_pat`, `id_regiao`, `modelo_ordem_bd_vida`, `cod_ordem_bd_vida`, `sub_ordem_bd_vida`, `descricao_bd_vida`) VALUES (85011, 8501, 31, 'ODD', 'O-1', 'S-1', 'Desativar'), (85012, 8501, 31, 'ODI', 'O-2', 'S-2', 'Investir')")
        ' The id comes back as a Double. Region 32 has no detail, so the result is 0.
        Assert.Equal(85012.0R, Mod_Query.Get_Id_Pat_Det_Movement(8501, 31, "ODI"))
        Assert.Equal(0.0R, Mod_Query.Get_Id_Pat_Det_Movement(8501, 32, "ODI"))
        Using Frm As Form = Form_With("Txt_Id_Pat", "Txt_Ds_Pat", "Txt_Dt_Inicio", "Txt_Dt_Termino", "Txt_Id_Pat_Det_Old", "Txt_Pat_Det_Cod_Ordem_Bd_Vida_Old", "Txt_Id_Pat_Det",
                                        "Txt_Pat_Det_Cod_Ordem_Bd_Vida", "Txt_Id_Pat_Det_ODD", "Txt_Pat_Det_Descricao_Bd_Vida_ODI")
            ' The moment falls inside the window and 8501 is the active PAT there. Its id,
            ' description and both dates fill the boxes, with dates in dd/MM/yyyy form.
            Mod_Query.Set_Pat_Id(Frm, #2024-03-10 12:00:00#)
            Assert.Equal("8501|PAT março|01/03/2024|15/03/2024", String.Join("|", {"Txt_Id_Pat", "Txt_Ds_Pat", "Txt_Dt_Inicio", "Txt_Dt_Termino"}.Select(Function(N) Text_Of(Frm, N))))
            ' Asking for the inactive PAT 8502 with True is expected to reset the boxes: id 0,
            ' empty description and a default start date.
            Mod_Query.Set_Pat_Id(Frm, #2024-03-10#, True, 8502)
            Assert.Equal("0||01/01/1900", Text_Of(Frm, "Txt_Id_Pat") & "|" & Text_Of(Frm, "Txt_Ds_Pat") & "|" & Text_Of(Frm, "Txt_Dt_Inicio"))
            ' Set_Pat_Period with 8502 and both flags False still fills the start date from 8502's
            ' row, so here the inactive flag does not block it.
            Mod_Query.Set_Pat_Period(Frm, 8502, False, False)
            Assert.Equal("01/03/2024", Text_Of(Frm, "Txt_Dt_Inicio"))
            ' The ODD call fills the _Old boxes (85011, O-1) and the ODI call fills the current
            ' ones (85012, O-2). The check reads all four only after both calls.
            Mod_Query.Set_Pat_Det_Movement(Frm, 8501, 31, #2024-03-10#, "ODD")
            Mod_Query.Set_Pat_Det_Movement(Frm, 8501, 31, #2024-03-10#, "ODI")
            Assert.Equal("85011 O-1 85012 O-2", String.Join(" ", {"Txt_Id_Pat_Det_Old", "Txt_Pat_Det_Cod_Ordem_Bd_Vida_Old", "Txt_Id_Pat_Det", "Txt_Pat_Det_Cod_Ordem_Bd_Vida"}.Select(Function(N) Text_Of(Frm, N))))
            ' Boxes suffixed with a model get that model's detail: the ODD id box gets 85011 and
            ' the ODI description box gets 'Investir'.
            Mod_Query.Set_Pat_Det_Rel(Frm, 8501)
            Assert.Equal("85011 Investir", Text_Of(Frm, "Txt_Id_Pat_Det_ODD") & " " & Text_Of(Frm, "Txt_Pat_Det_Descricao_Bd_Vida_ODI"))
        End Using
    End Sub

    ' ---- unit headers ----

    <Fact>
    Public Sub Unit_Headers_Fill_The_Form_From_The_Unit_Views()
        ' The seeds below are plain INSERTs, so rows with id 8601 are deleted first or a rerun
        ' would hit the primary key.
        Db.Exec("DELETE FROM `falcon`.`un_transformador` WHERE `id` = 8601")
        Db.Exec("DELETE FROM `falcon`.`un_seccionador` WHERE `id` = 8601")
        Db.Exec("INSERT INTO `falcon`.`un_transformador` (`id`, `instalacao`, `descricao`, `id_regiao`, `sg_regiao`, `ds_regiao`, `id_subestacao`, `sg_subestacao`, `id_tipo_potencia_aparente`, `vl_tipo_potencia_aparente`, `ds_tipo_potencia_aparente`) VALUES (8601, 'TR-8601', 'Trafo', 31, 'NOR', 'Norte', 5, 'SE5', 4, 75, '75 kVA')")
        Db.Exec("INSERT INTO `falcon`.`un_seccionador` (`id`, `instalacao`, `descricao`, `id_alimentador`, `sg_alimentador`, `ds_alimentador`) VALUES (8601, 'CH-8601', 'Chave', 51, 'AL51', 'Alimentador 51')")
        Using Frm As Form = Form_With("Txt_Id_Un_Transformador", "Txt_In_Un_Transformador", "Txt_Ds_Regiao", "Txt_Sg_Subestacao", "Txt_Vl_Tipo_Potencia_Aparente", "Txt_Id_Alimentador",
                                        "Txt_In_Un_Seccionador", "Txt_Ds_Alimentador")
            ' Expected: id, installation code, region description, substation sigla and power
            ' value 75. Txt_Id_Alimentador stays empty after the transformer call.
            Ui.Run_Answering(Sub() Mod_Query.Set_Fields_Unity_Transformer(Frm, 8601))
            Assert.Equal("8601|TR-8601|Norte|SE5|75|", String.Join("|", {"Txt_Id_Un_Transformador", "Txt_In_Un_Transformador", "Txt_Ds_Regiao", "Txt_Sg_Subestacao", "Txt_Vl_Tipo_Potencia_Aparente", "Txt_Id_Alimentador"}.Select(Function(N) Text_Of(Frm, N))))
            ' The disconnector call fills its installation box and the feeder boxes, and writes 51
            ' into Txt_Id_Alimentador.
            Ui.Run_Answering(Sub() Mod_Query.Set_Fields_Unity_Disconnector(Frm, 8601))
            Assert.Equal("CH-8601|51|Alimentador 51", Text_Of(Frm, "Txt_In_Un_Seccionador") & "|" & Text_Of(Frm, "Txt_Id_Alimentador") & "|" & Text_Of(Frm, "Txt_Ds_Alimentador"))
            Assert.Empty(Ui.Messages)
        End Using
    End Sub

    ' ---- commercial service order ----

    <Fact>
    Public Sub Commercial_Order_Fills_The_Form_And_Gives_Its_Conclusion_Date()
        Db.Exec("REPLACE INTO `linkcenter`.`os` (`sequencia_os`, `id`, `id_sub`, `id_class_comercial`, `descr_class_comercial`, `data_conclusao`, `status`, `status_sub`) VALUES (8701, 870, 2, 'A1', 'Ligação nova', '2024-07-02 15:00:00', 'Concluída', 'Aprovada')")
        Using Frm As Form = Form_With("Txt_Sequencia_Os", "Txt_Id_Os_Comercial", "Txt_Id_Sub_Os_Comercial", "Txt_Class_Comercial", "Txt_Status_Os_Comercial", "Txt_Status_Sub_Os_Comercial",
                                        "Txt_Sequencia_Sub_Os", "Txt_Class_Comercial_Sub")
            ' Looked up by order 870 and sub-order 2 with sequence 0. The return value is the
            ' order's conclusion moment.
            Assert.Equal(#2024-07-02 15:00:00#, Mod_Query.Set_Dmv_Os_Comercial(Frm, 0, 870, 2))
            ' The first six controls are expected to hold sequence, id, sub id, 'class -
            ' description', status and sub status, in that order.
            Assert.Equal("8701|870|2|A1 - Ligação nova|Concluída|Aprovada", String.Join("|", Frm.Controls.Cast(Of Control).Take(6).Select(Function(C) C.Text)))
            ' Looking up by sequence 8701 alone reaches the same order and the same conclusion
            ' moment.
            Assert.Equal(#2024-07-02 15:00:00#, Mod_Query.Set_Dmv_Sub_Os_Comercial(Frm, 8701))
            Assert.Equal("8701|A1 - Ligação nova", Text_Of(Frm, "Txt_Sequencia_Sub_Os") & "|" & Text_Of(Frm, "Txt_Class_Comercial_Sub"))
            ' Sequence 8799 is not seeded, and the returned date is expected to be no earlier than
            ' a second before this moment. The one-second margin absorbs the rounding of Now.
            Dim Before As Date = Now
            Assert.True(Mod_Query.Set_Dmv_Os_Comercial(Frm, 8799, 0, 0) >= Before.AddSeconds(-1))
        End Using
    End Sub

End Class
